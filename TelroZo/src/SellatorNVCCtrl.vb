' Draws a valve chart for an NVS controller, with each channel of the current tool as a horizontal
' lane that shows up to five open/close segments scaled along a way or time axis. A red vertical
' marker shows the current position, and a text row at the bottom shows the readout, the channel
' count and the axis labels. SetHardwareReference creates and hooks the controller, and its Ping
' events update the position fields. A 50 ms timer calls Refresh, which repaints through an
' off-screen bitmap. Painting and clicks rely on m_Tool and the lane height, which SetTool or
' SystemBeat set. Clicking a lane raises Channel_Click.
Imports Sellator.NVSController
Public Class SellatorNVCCtrl
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Raised from MouseUp with the 1-based lane number, and only for lanes that hold a channel of
    ''' the tool.
    ''' </summary>
    Event Channel_Click(ByVal ChannelNo As Integer)
    ''' <summary>
    ''' WithEvents attaches the NVSAction handler as soon as SetHardwareReference assigns the
    ''' controller.
    ''' </summary>
    Private WithEvents m_NVSCtrl As NVSController
    Private m_Tool As Tool = Nothing
    Private m_SystemBeatToggle As Boolean
    Private m_PenBlack As Pen = New Pen(Color.Black, 1)
    ''' <summary>
    ''' The green pens come in two widths: the thin one marks steps not yet reached and the thick
    ''' one marks steps already passed. The thick red pen marks the edge named by a controller
    ''' error.
    ''' </summary>
    Private m_PenValveOpenCloseSET As Pen = New Pen(Color.Green, 2)
    Private m_PenValveOpenCloseSETDone As Pen = New Pen(Color.Green, 5)
    Private m_PenValveOpenCloseError As Pen = New Pen(Color.Red, 5)
    Private m_PenDeactivated As Pen = New Pen(Color.Gray, 1)
    Private m_PenWay As Pen = New Pen(Color.Red, 1)
    Private m_FontHeaderBold As Font = New Font("Arial", 12, FontStyle.Bold)
    Private m_BrushBlack As SolidBrush = New SolidBrush(Color.Black)
    Private m_BrushRed As SolidBrush = New SolidBrush(Color.Red)
    Private m_BrushGray As SolidBrush = New SolidBrush(Color.Gray)
    Private m_StdStringFormat As StringFormat
    ''' <summary>
    ''' Lane height in pixels. Lane i has its baseline at i times this value. It stays 0 until
    ''' SetTool or SystemBeat runs.
    ''' </summary>
    Private m_MainChannelSeperatorHeight As Integer = 0
    ''' <summary>
    ''' Left margin that holds the channel numbers. The plot width is Width minus both margins.
    ''' </summary>
    Private Const m_AxisStartLeft As Integer = 30
    Private Const m_RightBorder As Integer = 30
    ''' <summary>
    ''' Both position fields start at -1, meaning no reading yet. The Ping handler leaves them
    ''' equal.
    ''' </summary>
    Private m_Way As Double = -1
    Private m_LastWayThisCycle As Double = -1
    ''' <summary>
    ''' Number of lanes to draw, capped at clsMain.CONSTMaxNVSChannels.
    ''' </summary>
    Private m_ToPaintChannelCount As Integer
    ''' <summary>
    ''' Kept between paints and rebuilt only when the control size changes.
    ''' </summary>
    Private m_Buffer As Bitmap
    Private WithEvents m_RefreshTimer As Timer
    Private m_isSimulation As Boolean = False

    Public Property IsSimulation() As Boolean
        Get
            Return m_isSimulation
        End Get
        Set(ByVal value As Boolean)
            m_isSimulation = value
        End Set
    End Property

    ''' <summary>
    ''' Rounds the lane count up to a multiple of 4, then caps it. For example, 5 channels give
    ''' Ceiling(1.25)*4 = 8 lanes. With Height 450 the lane height is 450/(8+1) = 50, so the ninth
    ''' slot is left for the bottom text row.
    ''' </summary>
    Public Sub SystemBeat()
        m_SystemBeatToggle = Not m_SystemBeatToggle
        m_ToPaintChannelCount = (Math.Ceiling(m_Tool.NVSChannels.Count / 4) * 4)
        m_ToPaintChannelCount = Math.Min(clsMain.CONSTMaxNVSChannels, m_ToPaintChannelCount)
        m_MainChannelSeperatorHeight = CInt(Me.Size.Height / (m_ToPaintChannelCount + 1))
    End Sub

    ''' <summary>
    ''' Unlike SystemBeat, this sets the lane count to the exact channel count without rounding. The
    ''' server is always stopped first and then restarted with the configured address and port.
    ''' Whether it restarts depends on Base.Tools.ActiveTool, not on T.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool)
        m_Tool = T
        m_ToPaintChannelCount = Math.Min(clsMain.CONSTMaxNVSChannels, T.NVSChannels.Count)
        m_MainChannelSeperatorHeight = CInt(Me.Size.Height / (m_ToPaintChannelCount + 1))
        If Base.Tools.ActiveTool.NVSChannels.Count = 0 Then
            Hardware.NVSController.StopServer()
        Else
            Hardware.NVSController.StopServer()
            Hardware.NVSController.StartServer(Base.SystemSettings.NVSAddress, Base.SystemSettings.NVSPort)
        End If
    End Sub

    ''' <summary>
    ''' IsSimulation must be set before this call, because its value is passed to InitNVSController.
    ''' The server is started only when the active tool has channels.
    ''' </summary>
    Public Sub SetHardwareReference(ByVal HW As Device)
        HW.InitNVSController(Base.SystemSettings.NVSAddress, Base.SystemSettings.NVSPort, clsMain.CONSTMaxNVSChannels, Base.ApplicationPath, m_isSimulation)
        m_NVSCtrl = HW.NVSController
        If Base.Tools.ActiveTool.NVSChannels.Count > 0 Then
            HW.NVSController.StartServer()
        End If
    End Sub
    ''' <summary>
    ''' Left empty so the background is not erased separately. OnPaint clears the buffer instead,
    ''' which avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Lets outside code render the control with PaintEventArgs that it supplies.
    ''' </summary>
    Public Sub MyPaint(ByVal e As PaintEventArgs)
        OnPaint(e)
    End Sub

    ''' <summary>
    ''' Double buffering: the chart is drawn into m_Buffer and then copied to the screen in one
    ''' DrawImage call.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If m_Buffer Is Nothing OrElse m_Buffer.Size <> Me.Size Then
            If m_Buffer IsNot Nothing Then m_Buffer.Dispose()
            m_Buffer = New Bitmap(Me.Width, Me.Height)
        End If
        Dim Gx As Graphics = Graphics.FromImage(m_Buffer)
        Gx.Clear(Me.BackColor)
        PaintNVSCtrl(Gx)
        e.Graphics.DrawImage(m_Buffer, 0, 0)
        Gx.Dispose()
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Draws the bottom readout, then the lanes, then the position marker, then the axis labels.
    ''' Because the marker comes after the lanes, it is drawn over them.
    ''' </summary>
    Private Sub PaintNVSCtrl(ByVal Gx As Graphics)
        Dim FtSize As Single = Gx.MeasureString("1", m_FontHeaderBold).Height
        Dim TextToDisp As String
        ' In time-based mode the last cycle time is shown only while a cycle is running, followed
        ' by the unit in parentheses. In way mode a negative m_Way shows only the unit, and the
        ' analog voltage read from Base.Hardware.NVSController is appended.
        If m_Tool.isNVSTypeTimeBased = True Then
            If m_NVSCtrl.isCycleStarted Then
                TextToDisp = Me.m_LastWayThisCycle.ToString("F1")
            Else
                TextToDisp = ""
            End If
            TextToDisp = TextToDisp & "(" & m_Tool.NVSUnitText & ")"
        Else
            If m_Way >= 0 Then
                TextToDisp = m_Way.ToString("0.0") & m_Tool.NVSUnitText
            Else
                TextToDisp = "(" & m_Tool.NVSUnitText & ")"
            End If
            TextToDisp &= String.Format("    ({0:0.0}V)", Base.Hardware.NVSController.NVSCurrentStatus.WayVoltage)
        End If
        ' x = Width/3 - textWidth/2 centers the text on the first third of the width. y = Height -
        ' font height places it on the last text line.
        Gx.DrawString(TextToDisp, m_FontHeaderBold, m_BrushBlack, CSng((Me.Width / 3) - (Gx.MeasureString(TextToDisp, m_FontHeaderBold).Width / 2)), Me.Height - FtSize)

        ' Shows tool channels against controller channels. For example, "(5/4)" is drawn red
        ' because the tool defines more channels than the controller reports.
        TextToDisp = Base.Language.GetText("labNVSChannels", "Kanäle") & " (" & m_Tool.NVSChannels.Count & "/" & m_NVSCtrl.ChannelCount & ")"
        If m_Tool.NVSChannels.Count <= m_NVSCtrl.ChannelCount Then
            Gx.DrawString(TextToDisp, m_FontHeaderBold, m_BrushBlack, CSng(((Me.Width / 10) * 7) - (Gx.MeasureString(TextToDisp, m_FontHeaderBold).Width / 2)), Me.Height - FtSize)
        Else
            Gx.DrawString(TextToDisp, m_FontHeaderBold, m_BrushRed, CSng(((Me.Width / 10) * 7) - (Gx.MeasureString(TextToDisp, m_FontHeaderBold).Width / 2)), Me.Height - FtSize)
        End If

        ' After SystemBeat's rounding this may draw more lanes than the tool has channels.
        ' PaintNVSChannel shows those extra lanes as dashes.
        For i As Integer = 1 To Me.m_ToPaintChannelCount
            PaintNVSChannel(Gx, i)
        Next
        PaintText(Gx)
        PaintAxis(Gx, FtSize)
    End Sub

    ''' <summary>
    ''' The "0" label is right-aligned to the left margin. The end label is shifted left by the
    ''' width of one "0", not by its own width.
    ''' </summary>
    Private Sub PaintAxis(ByVal Gx As Graphics, ByVal Ft_Height As Single)
        'Nullpunkt
        Gx.DrawString("0", m_FontHeaderBold, m_BrushBlack, m_AxisStartLeft - Gx.MeasureString("0", m_FontHeaderBold).Width, Me.Height - Ft_Height)
        'Endpunkt
        If m_Tool.isNVSTypeTimeBased Then
            Gx.DrawString(m_Tool.NVSCycleTime, m_FontHeaderBold, m_BrushBlack, (Me.Width - m_RightBorder) - Gx.MeasureString("0", m_FontHeaderBold).Width, Me.Height - Ft_Height)
        Else
            Gx.DrawString(m_Tool.NVSMaximumWayTimeEntryToDisplay(), m_FontHeaderBold, m_BrushBlack, (Me.Width - m_RightBorder) - Gx.MeasureString("0", m_FontHeaderBold).Width, Me.Height - Ft_Height)
        End If
    End Sub

    ''' <summary>
    ''' A marker is drawn only for a positive m_Way, so 0 or -1 leaves it out. The factors of 10
    ''' cancel, so x = MaxSize*way/range. For example, Width 660 gives MaxSize 600, and with range 6
    ''' and way 1.5 that is 600/60*15 = 150, so the line is at x = 180. It runs from half a lane
    ''' height down to one lane above the bottom.
    ''' </summary>
    Private Sub PaintText(ByVal Gx As Graphics)
        If m_Way > 0 Then
            Dim MaxSize As Integer = Me.Width - m_AxisStartLeft - m_RightBorder
            Dim PixelZumMittelstrahl As Integer
            If (m_Tool.NVSType = Tool.eNVSType.Time_WithEndContacts) Or (m_Tool.NVSType = Tool.eNVSType.Time_WithoutEndContacts) Then
                PixelZumMittelstrahl = (MaxSize / (m_Tool.NVSCycleTime * 10)) * (m_Way * 10)
            Else
                PixelZumMittelstrahl = (MaxSize / (m_Tool.NVSMaximumWayTimeEntryToDisplay * 10)) * (m_Way * 10)
            End If
            Gx.DrawLine(m_PenWay, PixelZumMittelstrahl + m_AxisStartLeft, CInt(m_MainChannelSeperatorHeight / 2), PixelZumMittelstrahl + m_AxisStartLeft, Me.Height - m_MainChannelSeperatorHeight)
        End If
    End Sub

    ''' <summary>
    ''' The lane for ChNo has its baseline at ChNo*height, and its segments are drawn at half a lane
    ''' above that. The label is red when the channel is beyond the controller's count, gray when
    ''' the channel is inactive, and black otherwise.
    ''' </summary>
    Private Sub PaintNVSChannel(ByVal Gx As Graphics, ByVal ChNo As Integer)
        Dim FtSize As Single = Gx.MeasureString("1", m_FontHeaderBold).Height
        Dim WayPixel As Integer
        Dim MaxSize As Integer = Me.Size.Width - m_AxisStartLeft - m_RightBorder
        Gx.DrawLine(m_PenBlack, m_AxisStartLeft, m_MainChannelSeperatorHeight * ChNo, MaxSize + m_AxisStartLeft, m_MainChannelSeperatorHeight * ChNo)
        If ChNo <= m_Tool.NVSChannels.Count Then
            If ChNo > m_NVSCtrl.ChannelCount Then
                Gx.DrawString(ChNo.ToString, m_FontHeaderBold, m_BrushRed, 3, (m_MainChannelSeperatorHeight * ChNo) - FtSize)
            Else
                If Not m_Tool.NVSChannels(ChNo - 1).IsActive Then
                    Gx.DrawString(ChNo.ToString, m_FontHeaderBold, m_BrushGray, 3, (m_MainChannelSeperatorHeight * ChNo) - FtSize)
                Else
                    Gx.DrawString(ChNo.ToString, m_FontHeaderBold, m_BrushBlack, 3, (m_MainChannelSeperatorHeight * ChNo) - FtSize)
                End If
            End If
            ' Each flank is one open/close pair. The values are scaled by the tool's
            ' pixels-per-unit factor for the plot width.
            For FlankNo As Integer = 1 To 5
                If m_Tool.NVSChannels(ChNo - 1).isOpenCloseStepDefined(FlankNo) Then
                    Dim PixelPerWayOrTimeUnit As Double = m_Tool.NVSGetPixelPerWayOrTimeUnit(MaxSize)
                    Dim StartValue As Integer = Convert.ToDouble(m_Tool.NVSChannels(ChNo - 1).GetOpenValue(FlankNo)) * PixelPerWayOrTimeUnit
                    Dim EndValue As Integer = Convert.ToDouble(m_Tool.NVSChannels(ChNo - 1).GetCloseValue(FlankNo)) * PixelPerWayOrTimeUnit
                    ' A negative open value is clamped to the axis start. A close value of 0 means
                    ' the segment stays open to the axis end.
                    If StartValue < 0 Then StartValue = 0
                    ' While m_LastWayThisCycle is -1, WayPixel is negative, so no step counts as
                    ' passed.
                    WayPixel = m_LastWayThisCycle * PixelPerWayOrTimeUnit
                    If EndValue = 0 Then EndValue = MaxSize
                    ' With 10 px per unit, open 5, close 20 and position 12, the segment spans
                    ' 50..200 and WayPixel is 120. The part 50..120 is thick, as passed, and
                    ' 120..200 is thin.
                    If Not m_Tool.NVSChannels(ChNo - 1).IsActive Then
                        Gx.DrawLine(m_PenDeactivated, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2))
                    ElseIf (WayPixel < EndValue) And (WayPixel > StartValue) Then
                        Gx.DrawLine(m_PenValveOpenCloseSETDone, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + WayPixel, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2))
                        Gx.DrawLine(m_PenValveOpenCloseSET, m_AxisStartLeft + WayPixel, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2))
                    ElseIf (WayPixel >= EndValue) Then
                        Gx.DrawLine(m_PenValveOpenCloseSETDone, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2))
                    Else
                        Gx.DrawLine(m_PenValveOpenCloseSET, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2))
                    End If
                    ' The open edge is a vertical tick from mid-lane down to the baseline. It is
                    ' red when the MissingOpenValve error names this channel and
                    ' CInt(ErrorFlank/2), which rounds half to even, equals FlankNo-1.
                    If Not m_Tool.NVSChannels(ChNo - 1).IsActive Then
                        Gx.DrawLine(m_PenDeactivated, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo))
                    ElseIf (m_NVSCtrl.ErrorType = NVSController.eErrorCode.MissingOpenValve) And (m_NVSCtrl.ErrorChannel = ChNo) And CInt(m_NVSCtrl.ErrorFlank / 2) = (FlankNo - 1) Then
                        Gx.DrawLine(m_PenValveOpenCloseError, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo))
                    ElseIf WayPixel > StartValue Then
                        ' Passed ticks start 2 px above mid-lane and pending ticks start 1 px
                        ' above it, so the thicker pens still reach the segment.
                        Gx.DrawLine(m_PenValveOpenCloseSETDone, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2) - 2, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo))
                    Else
                        Gx.DrawLine(m_PenValveOpenCloseSET, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2) - 1, m_AxisStartLeft + StartValue, (m_MainChannelSeperatorHeight * ChNo))
                    End If
                    ' No close tick is drawn when the segment runs to the axis end. With integer
                    ' division ErrorFlank \ 2, the values 2 and 3 both map to flank 2.
                    If EndValue <> MaxSize Then
                        If Not m_Tool.NVSChannels(ChNo - 1).IsActive Then
                            Gx.DrawLine(m_PenDeactivated, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo))
                        ElseIf (m_NVSCtrl.ErrorType = NVSController.eErrorCode.MissingCloseValve) And (m_NVSCtrl.ErrorChannel = ChNo) And m_NVSCtrl.ErrorFlank \ 2 = (FlankNo - 1) Then
                            Gx.DrawLine(m_PenValveOpenCloseError, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo))
                        ElseIf WayPixel > EndValue Then
                            Gx.DrawLine(m_PenValveOpenCloseSETDone, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2) - 2, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo))
                        Else
                            Gx.DrawLine(m_PenValveOpenCloseSET, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2) - 1, m_AxisStartLeft + EndValue, (m_MainChannelSeperatorHeight * ChNo))
                        End If
                    End If
                End If
            Next
            ' Out-of-position errors mark the lane's left edge for the open valve and its right
            ' edge for the close valve. BothValvesOpen marks both edges.
            If ((m_NVSCtrl.ErrorType = NVSController.eErrorCode.MissingOpenValveOOP) Or (m_NVSCtrl.ErrorType = NVSController.eErrorCode.BothValvesOpen)) And (m_NVSCtrl.ErrorChannel = ChNo) Then
                Gx.DrawLine(m_PenValveOpenCloseError, m_AxisStartLeft, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft, (m_MainChannelSeperatorHeight * ChNo))
            End If
            If ((m_NVSCtrl.ErrorType = NVSController.eErrorCode.MissingCloseValveOOP) Or (m_NVSCtrl.ErrorType = NVSController.eErrorCode.BothValvesOpen)) And (m_NVSCtrl.ErrorChannel = ChNo) Then
                Gx.DrawLine(m_PenValveOpenCloseError, m_AxisStartLeft + MaxSize, (m_MainChannelSeperatorHeight * ChNo) - CInt(m_MainChannelSeperatorHeight / 2), m_AxisStartLeft + MaxSize, (m_MainChannelSeperatorHeight * ChNo))
            End If
        Else
            ' For a lane without a tool channel, the label is a black dash if the controller has
            ' that channel and a red double dash if it does not.
            If ChNo <= m_NVSCtrl.ChannelCount Then
                Gx.DrawString("-", m_FontHeaderBold, m_BrushBlack, 3, (m_MainChannelSeperatorHeight * ChNo) - FtSize)
            Else
                Gx.DrawString("--", m_FontHeaderBold, m_BrushRed, 3, (m_MainChannelSeperatorHeight * ChNo) - FtSize)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer is enabled here, so repaints run about every 50 ms from construction onward.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_StdStringFormat = New StringFormat
        m_StdStringFormat.Alignment = StringAlignment.Center
        m_RefreshTimer = New Timer
        m_RefreshTimer.Interval = 50
        m_RefreshTimer.Enabled = True
        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Events are ignored until a tool is set, and only Ping is handled. When component 0 is
    ''' running, the stored value is Time/100 in time mode (250 gives 2.5) or Way/10 in way mode
    ''' (123 gives 12.3). Otherwise it is 0, which hides the marker. m_Way ends with the same value,
    ''' so the value passed in the event is not kept.
    ''' </summary>
    Private Sub m_NVSCtrl_NVSAction(ByVal EventTyp As NVSController.eCommandIdentifier, ByVal Valve As NVSValve, ByVal WayOrTimeOrChannelCount As Double, ByVal Errorcode As NVSController.eErrorCode) Handles m_NVSCtrl.NVSAction
        If m_Tool Is Nothing Then Exit Sub
        Select Case EventTyp
            Case eCommandIdentifier.Ping
                If m_NVSCtrl.NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Running Then
                    m_Way = WayOrTimeOrChannelCount
                    If (m_Tool.NVSType = Tool.eNVSType.Time_WithEndContacts) Or (m_Tool.NVSType = Tool.eNVSType.Time_WithoutEndContacts) Then
                        m_LastWayThisCycle = m_NVSCtrl.NVSCurrentStatus.Components(0).Time / 100
                    Else
                        m_LastWayThisCycle = m_NVSCtrl.NVSCurrentStatus.Components(0).Way / 10
                    End If
                Else
                    m_LastWayThisCycle = 0
                End If
                m_Way = m_LastWayThisCycle
        End Select
    End Sub

    ''' <summary>
    ''' Shuts the controller down together with the window handle.
    ''' </summary>
    Private Sub SellatorNVCCtrl_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        If m_NVSCtrl IsNot Nothing Then
            m_NVSCtrl.ShutDown()
        End If
    End Sub

    ''' <summary>
    ''' The lane is Ceiling(y/height). With a height of 50, y = 120 gives 2.4, so lane 3, which
    ''' spans y 100..150. The auto log-off is reset on every click, even one outside a lane.
    ''' </summary>
    Private Sub SellatorNVCCtrl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim ChNo As Integer = Math.Ceiling(e.Y / m_MainChannelSeperatorHeight)
        If ChNo >= 1 And ChNo <= m_Tool.NVSChannels.Count Then
            RaiseEvent Channel_Click(ChNo)
        End If
        Base.ResetAutoLogOffProcess()
    End Sub

    ''' <summary>
    ''' Refresh invalidates the control and repaints it at once.
    ''' </summary>
    Private Sub m_RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_RefreshTimer.Tick
        Refresh()
    End Sub
End Class
