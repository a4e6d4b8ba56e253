' Implements a push button drawn entirely from bitmaps chosen by ButtonType, with optional
' per-state user images, a white frame when Checked, and centred, possibly multi-line text.
' Presses go through OnMouseDownInternal and releases through OnMouseUpInternal into MyMouseUp.
' The base OnClick is suppressed, so Click is raised only in two places: by MyMouseUp when
' ClickDelay is zero, or by m_ClickTimer once the button has been held long enough. Start and stop
' buttons defer their release through m_GraceTimer, so a re-press within 100 ms counts as one
' continuous hold. Start buttons can also bracket a press with the StartCurrentMeasurement and
' StoppCurrentMeasurement events.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Public Class SellatorButton
    Inherits Control

    ''' <summary>
    ''' Each value selects a set of active, passive and disabled bitmaps in the ButtonType setter;
    ''' the active bitmap also fixes the button's size.
    ''' </summary>
    Public Enum eButtonType

        btSmallEmpty
        btBigEmpty
        btBoost
        btReduction
        btStart
        btStop
        btLeft
        btRight
        btMiniEmpty
        btMiniLeft
        btMiniRight
        btPlus
        btMinus
        btDateAdjust
        btTimeAdjust
        btHelp
        btHelpUp
        btHelpDown
        btTempWriterBack
        btTempWriterZoneLeft
        btTempWriterZoneRight
        btTempWriterZone
        btTempWriterBackZoom
        btPlusSquare
        btMinusSquare
        btMonitoringZone
        btSelect
        btSettings
        btSearch
        btDeleteRFID
    End Enum
    Public Delegate Sub StartCurrentMeasurementEventHandler()
    Public Delegate Sub StoppCurrentMeasurementEventHandler()

    ''' <summary>
    ''' Raised on press of a btStart button when SendStartCurrentMeasurementEvent is True, at most
    ''' once per 5 seconds while presses keep coming.
    ''' </summary>
    Public Event StartCurrentMeasurement As StartCurrentMeasurementEventHandler
    ''' <summary>
    ''' Raised on release of such a btStart button when the delayed Click has not fired yet, i.e.
    ''' the hold ended before m_ClickTimer ticked.
    ''' </summary>
    Public Event StoppCurrentMeasurement As StoppCurrentMeasurementEventHandler
    Private m_ButtonType As eButtonType
    Private m_Text As String = ""
    ''' <summary>
    ''' Own enabled flag, separate from Control.Enabled; mouse handling and painting check this one.
    ''' </summary>
    Private m_Enabled As Boolean = True
    Private m_Pressed As Boolean = False
    Private m_Checked As Boolean = False
    ''' <summary>
    ''' Milliseconds; ClickDelay exposes it in seconds. Zero means Click fires on release; otherwise
    ''' Click fires only after holding this long.
    ''' </summary>
    Private m_ClickDelay As Int32
    Private m_PassivImage, m_ActivImage, m_DisableImage As Image
    Private m_UserPassivImage, m_UserActivImage, m_UserDisableImage As Image
    Private m_LastUsedImage As Image
    ''' <summary>
    ''' Target size that OnPaint forces on the control, taken from the active bitmap and possibly
    ''' scaled.
    ''' </summary>
    Private m_ButtonSize As Size
    ''' <summary>
    ''' A new timer is created for every press; WithEvents rebinds the Tick handler to each new
    ''' instance on assignment.
    ''' </summary>
    Private WithEvents m_ClickTimer As Timer
    Private m_SendCurrentMeasurementClick As Boolean = False
    ''' <summary>
    ''' Set together with the send time below, so repeated presses within 5 seconds do not raise
    ''' StartCurrentMeasurement again.
    ''' </summary>
    Private m_CurrentMeasurementClickSended As Boolean
    Private m_CurrentMeasurementClickSendTime As DateTime
    ''' <summary>
    ''' True once m_ClickTimer has raised Click for the current press; MyMouseUp then skips
    ''' StoppCurrentMeasurement.
    ''' </summary>
    Private m_MainClickSended As Boolean = False
    Private WithEvents m_GraceTimer As Timer
    ''' <summary>
    ''' Release arguments held while m_GraceTimer waits, replayed to MyMouseUp on tick.
    ''' </summary>
    Private m_GraceEvent As MouseEventArgs
    ''' <summary>
    ''' Ensures ScaleControl applies its factor to m_ButtonSize only the first time; later
    ''' ButtonType changes use GlobalScale instead.
    ''' </summary>
    Private m_ScaleOnce As Boolean = True

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseDownInternal(e)
    End Sub
    Private Sub OnMouseDownInternal(ByVal e As System.Windows.Forms.MouseEventArgs)

        If m_Enabled Then
            ' A press arriving while a deferred release is still pending cancels that release, so
            ' m_Pressed stays True and any running click timer keeps counting as one hold. Exit
            ' Sub also skips the repaint, which is not needed because the pressed image is still
            ' shown.
            If m_GraceTimer.Enabled And (ButtonType = eButtonType.btStart Or ButtonType = eButtonType.btStop) Then
                m_GraceTimer.Enabled = False
                m_GraceEvent = Nothing
                Exit Sub
            Else
                ' Ignores repeated down events while already pressed, so no second timer or event
                ' is started.
                If Not m_Pressed Then
                    m_MainClickSended = False

                    If m_SendCurrentMeasurementClick And m_ButtonType = eButtonType.btStart Then
                        If m_CurrentMeasurementClickSended Then
                            ' DateDiff order makes the result negative, hence Math.Abs; e.g. a
                            ' press 7 seconds after the last event gives 7 > 5 and allows a new
                            ' one.
                            If Math.Abs(DateDiff(DateInterval.Second, Now, m_CurrentMeasurementClickSendTime)) > 5 Then
                                m_CurrentMeasurementClickSended = False
                            End If
                        End If

                        If Not m_CurrentMeasurementClickSended Then
                            RaiseEvent StartCurrentMeasurement()
                            m_CurrentMeasurementClickSended = True
                            m_CurrentMeasurementClickSendTime = Now
                        End If
                    End If

                    m_Pressed = True
                    If m_ClickDelay <> 0 Then
                        m_ClickTimer = New Timer
                        ' With the measurement events enabled the hold time is doubled; e.g.
                        ' ClickDelay 2 gives m_ClickDelay 2000 and an interval of 4000 ms.
                        m_ClickTimer.Interval = m_ClickDelay * IIf(m_SendCurrentMeasurementClick, 2, 1)
                        m_ClickTimer.Enabled = True
                    End If
                End If
            End If

        End If
        Invalidate()

    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseUpInternal(e)
    End Sub
    Private Sub OnMouseUpInternal(ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_Enabled Then
            ' Only left-button releases on start/stop buttons are deferred by 100 ms; all other
            ' releases are handled at once.
            If e.Button = MouseButtons.Left And (ButtonType = eButtonType.btStart Or ButtonType = eButtonType.btStop) Then
                m_GraceEvent = e
                m_GraceTimer.Enabled = True
            Else
                MyMouseUp(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends a press: clears the pressed state, cancels a pending delayed Click, and raises Click
    ''' directly only in the no-delay mode.
    ''' </summary>
    Private Sub MyMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_Pressed = False
        ' Not m_MainClickSended means the hold was shorter than the timer interval, so the
        ' measurement that started on press is reported as stopped.
        If Not m_MainClickSended And m_SendCurrentMeasurementClick And m_ButtonType = eButtonType.btStart Then
            RaiseEvent StoppCurrentMeasurement()
        End If
        ' The timer may already be Nothing, e.g. after a previous release; the Nothing check
        ' prevents touching a discarded timer.
        If m_ClickDelay <> 0 AndAlso m_ClickTimer IsNot Nothing Then
            m_ClickTimer.Enabled = False
            m_ClickTimer = Nothing
        End If
        Invalidate()
        ' Calls the base implementation because this class's OnClick override is empty; this is
        ' what raises the Click event.
        If m_ClickDelay = 0 Then MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' Fires once per press after the hold interval: disables itself, marks the click as sent and
    ''' shows the released image even while the mouse is still down.
    ''' </summary>
    Private Sub m_ClickTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_ClickTimer.Tick
        m_ClickTimer.Enabled = False
        m_MainClickSended = True
        MyBase.OnClick(New System.EventArgs)
        m_Pressed = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' Runs 100 ms after a deferred start/stop release when no new press cancelled it, and
    ''' completes that release.
    ''' </summary>
    Private Sub m_GraceTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GraceTimer.Tick
        m_GraceTimer.Enabled = False
        MyMouseUp(m_GraceEvent)
        m_GraceEvent = Nothing
    End Sub

    ''' <summary>
    ''' Left empty so the control's own click detection raises no Click; Click comes only from the
    ''' base call in MyMouseUp or m_ClickTimer_Tick.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

    End Sub

    Public Sub New()
        m_Enabled = True
        m_Pressed = False
        m_Text = ""
        ' Loads the small empty bitmaps and sets the initial size through the ButtonType setter.
        ButtonType = eButtonType.btSmallEmpty
        m_GraceTimer = New Timer
        m_GraceTimer.Interval = 100
        ' Goes through the Font setter below, so outside design time the 12 pt size is multiplied
        ' by clsMain.GlobalScale.Width.
        Me.Font = New Font("Arial", 12)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Background painting is skipped; OnPaint stretches the chosen bitmap over the whole control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
    ''' <summary>
    ''' Scales the stored size only on the first call, so repeated scaling does not compound; e.g. a
    ''' 100×40 button with factor 1.5 becomes 150×60 once.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        If m_ScaleOnce Then
            m_ButtonSize.Width *= factor.Width
            m_ButtonSize.Height *= factor.Height
            m_ScaleOnce = False
        End If
        MyBase.ScaleControl(factor, specified)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim l_PassivImage As Image = Nothing
        Dim l_ActivImage As Image = Nothing
        Dim l_DisableImage As Image = Nothing
        Dim l_CurrentImage As Image = Nothing

        ' Any size set from outside is reverted to m_ButtonSize on the next paint.
        If Me.Size.Height <> m_ButtonSize.Height Or Me.Size.Width <> m_ButtonSize.Width Then
            Me.Size = m_ButtonSize
        End If

        ' User images override the type's default bitmaps individually per state; states without a
        ' user image fall back to the defaults below.
        If m_UserPassivImage IsNot Nothing Then
            l_PassivImage = m_UserPassivImage
        End If
        If Me.m_UserDisableImage IsNot Nothing Then
            l_DisableImage = Me.m_UserDisableImage
        End If
        If m_UserActivImage IsNot Nothing Then
            l_ActivImage = m_UserActivImage
        End If

        ' Disabled takes precedence over pressed, and pressed over the resting (passive) image.
        If Not m_Enabled Then
            If l_DisableImage Is Nothing Then l_DisableImage = m_DisableImage
            l_CurrentImage = l_DisableImage
        ElseIf m_Pressed Then
            If l_ActivImage Is Nothing Then l_ActivImage = m_ActivImage
            l_CurrentImage = l_ActivImage
        Else
            If l_PassivImage Is Nothing Then l_PassivImage = m_PassivImage
            l_CurrentImage = l_PassivImage
        End If

        ' The whole source bitmap is stretched to the current control size, so scaled buttons show
        ' scaled images.
        e.Graphics.DrawImage(l_CurrentImage, _
                             New Rectangle(0, 0, Me.Width, Me.Height), _
                             New Rectangle(0, 0, l_CurrentImage.Width, l_CurrentImage.Height), _
                             GraphicsUnit.Pixel)
        If m_Checked Then
            Dim l_pen As New Pen(Color.White, 2)

            With e.Graphics
                .DrawRectangle(l_pen, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
            End With

            l_pen.Dispose()
        End If

        If m_Text <> "" Then
            Dim tSize As SizeF = e.Graphics.MeasureString(Me.Text, Me.Font)
            ' Lines are split on carriage return only; the block is vertically centred using the
            ' height of the whole text, and each line is horizontally centred on its own.
            If Me.Text.Contains(Chr(13)) Then
                Dim lines As String() = Me.Text.Split(Chr(13))
                Dim y As Int32 = (Me.ClientSize.Height - tSize.Height) / 2
                For i = LBound(lines) To UBound(lines)
                    Dim tt As String = lines(i)
                    tSize = e.Graphics.MeasureString(tt, Me.Font)
                    ' Each line is placed below the first at its own measured height times its
                    ' index.
                    e.Graphics.DrawString(tt, Me.Font, Brushes.Black, (Me.ClientSize.Width - tSize.Width) / 2, y + tSize.Height * i)
                Next
            Else
                e.Graphics.DrawString(Me.Text, Me.Font, Brushes.Black, (Me.ClientSize.Width - tSize.Width) / 2, (Me.ClientSize.Height - tSize.Height) / 2)
            End If
        End If

    End Sub
    Private Delegate Sub DelDoInvalidate()
    ''' <summary>
    ''' Target of the delegate used by the Enabled setter to repaint on the UI thread.
    ''' </summary>
    Private Sub doInvalidate()
        Invalidate()
    End Sub
    Public Property SendStartCurrentMeasurementEvent() As Boolean
        Get
            Return m_SendCurrentMeasurementClick
        End Get
        Set(ByVal value As Boolean)
            m_SendCurrentMeasurementClick = value
        End Set
    End Property
    ''' <summary>
    ''' Outside design time, and at design time when GlobalScale equals the default SizeF, the font
    ''' size is multiplied by GlobalScale.Width; e.g. 12 pt with 1.25 gives 15 pt. At design time
    ''' with any other GlobalScale the font is kept as given.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            Dim sz As New SizeF()
            If clsMain.IsDesignTime AndAlso clsMain.GlobalScale <> sz Then
                MyBase.Font = value
            Else
                MyBase.Font = New Font(value.Name, value.Size * clsMain.GlobalScale.Width, value.Style)
            End If
        End Set
    End Property
    Public Property Checked() As Boolean
        Set(ByVal Value As Boolean)
            m_Checked = Value
            Invalidate()
        End Set
        Get
            Return m_Checked
        End Get
    End Property
    ''' <summary>
    ''' Exposed in whole seconds, stored in milliseconds; e.g. 3 stores 3000. The getter's division
    ''' result is converted back to Integer.
    ''' </summary>
    Public Property ClickDelay() As Integer
        Set(ByVal Value As Integer)
            m_ClickDelay = Value * 1000
        End Set
        Get
            Return m_ClickDelay / 1000
        End Get
    End Property
    ''' <summary>
    ''' Setting the type replaces the default bitmaps and resets the size from the active bitmap;
    ''' btPlusSquare and btMinusSquare have no Case and keep the bitmaps loaded before.
    ''' </summary>
    Public Property ButtonType() As eButtonType
        Set(ByVal Value As eButtonType)
            m_ButtonType = Value

            Select Case m_ButtonType
                Case eButtonType.btSearch
                    m_ActivImage = My.Resources.btSearchActive
                    m_PassivImage = My.Resources.btSearchPassiv
                    m_DisableImage = My.Resources.btSearchDisable
                Case eButtonType.btBigEmpty
                    m_ActivImage = My.Resources.BtnBigActive
                    m_PassivImage = My.Resources.BtnBigPassiv
                    m_DisableImage = My.Resources.BtnBigDisabled
                Case eButtonType.btSmallEmpty
                    m_ActivImage = My.Resources.BtnSmallActive
                    m_PassivImage = My.Resources.BtnSmallPassiv
                    m_DisableImage = My.Resources.BtnSmallDisable
                Case eButtonType.btBoost
                    m_ActivImage = My.Resources.BtnBoostActive
                    m_PassivImage = My.Resources.BtnBoostPassiv
                    m_DisableImage = My.Resources.BtnBoostDisable
                Case eButtonType.btReduction
                    m_ActivImage = My.Resources.BtnReductionActiv
                    m_PassivImage = My.Resources.BtnReductionPassiv
                    m_DisableImage = My.Resources.BtnReductionDisable
                Case eButtonType.btStart
                    m_ActivImage = My.Resources.btnStartActiv
                    m_PassivImage = My.Resources.btnStartPassiv
                    m_DisableImage = My.Resources.btnStartDisable
                Case eButtonType.btStop
                    m_ActivImage = My.Resources.btnStopActiv
                    m_PassivImage = My.Resources.btnStopPassiv
                    m_DisableImage = My.Resources.btnStopDisable
                Case eButtonType.btLeft
                    m_ActivImage = My.Resources.btnArrowLeftActiv
                    m_PassivImage = My.Resources.btnArrowLeftPassiv
                    m_DisableImage = My.Resources.btnArrowLeftDisable
                Case eButtonType.btRight
                    m_ActivImage = My.Resources.btnArrowRightActive
                    m_PassivImage = My.Resources.btnArrowRightPassiv
                    m_DisableImage = My.Resources.btnArrowRightDisable
                Case eButtonType.btMiniEmpty
                    m_ActivImage = My.Resources.btnMiniEmptyActiv
                    m_PassivImage = My.Resources.btnMiniEmptyPassiv
                    m_DisableImage = My.Resources.btnMiniEmptyDisable
                Case eButtonType.btMiniLeft
                    m_ActivImage = My.Resources.btnMiniLeftActiv
                    m_PassivImage = My.Resources.btnMiniLeftPassiv
                    m_DisableImage = My.Resources.btnMiniLeftDisable
                Case eButtonType.btMiniRight
                    m_ActivImage = My.Resources.btnMiniRightActiv
                    m_PassivImage = My.Resources.btnMiniRightPassiv
                    m_DisableImage = My.Resources.btnMiniRightDisable
                Case eButtonType.btPlus
                    m_ActivImage = My.Resources.btnPlusActiv
                    m_PassivImage = My.Resources.btnPlusPassiv
                    m_DisableImage = My.Resources.btnPlusPassiv
                Case eButtonType.btMinus
                    m_ActivImage = My.Resources.btnMinusActiv
                    m_PassivImage = My.Resources.btnMinusPassiv
                    m_DisableImage = My.Resources.btnMinusPassiv
                Case eButtonType.btDateAdjust
                    m_ActivImage = My.Resources.DateAdjustActiv
                    m_PassivImage = My.Resources.DateAdjustActiv
                    m_DisableImage = My.Resources.DateAdjustDisable
                Case eButtonType.btTimeAdjust
                    m_ActivImage = My.Resources.TimeAdjustActiv
                    m_PassivImage = My.Resources.TimeAdjustActiv
                    m_DisableImage = My.Resources.TimeAdjustDisable
                Case eButtonType.btHelp
                    m_ActivImage = My.Resources.Help
                    m_PassivImage = My.Resources.Help
                    m_DisableImage = My.Resources.Help
                Case eButtonType.btHelpUp
                    m_ActivImage = My.Resources.btnHelpUpActive
                    m_PassivImage = My.Resources.btnHelpUpPassiv
                    m_DisableImage = My.Resources.btnHelpUpDisabled
                Case eButtonType.btHelpDown
                    m_ActivImage = My.Resources.btnHelpDownActiv
                    m_PassivImage = My.Resources.btnHelpDownPassiv
                    m_DisableImage = My.Resources.btnHelpDownDisable

                Case eButtonType.btTempWriterBack
                    m_ActivImage = My.Resources.TempWriterBackActiv
                    m_PassivImage = My.Resources.TempWriterBackPassiv
                    m_DisableImage = My.Resources.TempWriterBackDisable

                Case eButtonType.btTempWriterZone
                    m_ActivImage = My.Resources.TempWriterZoneActiv
                    m_PassivImage = My.Resources.TempWriterZonePassiv
                    m_DisableImage = My.Resources.TempWriterZoneDisable

                Case eButtonType.btTempWriterZoneLeft
                    m_ActivImage = My.Resources.TempWriterLeftActiv
                    m_PassivImage = My.Resources.TempWriterLeftPassiv
                    m_DisableImage = My.Resources.TempWriterLeftDisable

                Case eButtonType.btTempWriterZoneRight
                    m_ActivImage = My.Resources.TempWriterRightActiv
                    m_PassivImage = My.Resources.TempWriterRightPassiv
                    m_DisableImage = My.Resources.TempWriterRightDisable

                Case eButtonType.btTempWriterBackZoom
                    m_ActivImage = My.Resources.TempWriterBackZoomActiv
                    m_PassivImage = My.Resources.TempWriterBackZoomActiv
                    m_DisableImage = My.Resources.TempWriterBackZoomActiv
                Case eButtonType.btMonitoringZone
                    m_ActivImage = My.Resources.btThermoActive
                    m_PassivImage = My.Resources.btThermoPassive
                    m_DisableImage = My.Resources.btThermoDisabled
                Case eButtonType.btSelect
                    m_ActivImage = My.Resources.btSelect
                    m_PassivImage = My.Resources.btSelect
                    m_DisableImage = My.Resources.btSelect
                Case eButtonType.btSettings
                    m_ActivImage = My.Resources.btnSmallSettingsActive
                    m_PassivImage = My.Resources.btnSmallSettingsPassiv
                    m_DisableImage = My.Resources.btnSmallSettingsDisabled
                Case eButtonType.btDeleteRFID
                    m_ActivImage = My.Resources.btnDeleteRFIDActive
                    m_PassivImage = My.Resources.btnDeleteRFIDPassiv
                    m_DisableImage = My.Resources.btnDeleteRFIDDisabled
            End Select

            ' Size is first applied unscaled; if ScaleControl has already run, the scaled value is
            ' stored in m_ButtonSize and OnPaint applies it on the next paint.
            m_ButtonSize = m_ActivImage.Size()
            Me.Size = m_ButtonSize

            If Not m_ScaleOnce Then
                m_ButtonSize.Width *= clsMain.GlobalScale.Width
                m_ButtonSize.Height *= clsMain.GlobalScale.Height
            End If

            Invalidate()
        End Set
        Get
            Return m_ButtonType
        End Get
    End Property
    ''' <summary>
    ''' The user image setters do not repaint; a new image appears at the next paint.
    ''' </summary>
    Public Property UserPassivImage() As Image
        Set(ByVal Value As Image)
            m_UserPassivImage = Value
        End Set
        Get
            Return m_UserPassivImage
        End Get
    End Property
    Public Property UserActiveImage() As Image
        Set(ByVal Value As Image)
            m_UserActivImage = Value
        End Set
        Get
            Return m_UserActivImage
        End Get
    End Property
    Public Property UserDisableImage() As Image
        Set(ByVal Value As Image)
            m_UserDisableImage = Value
        End Set
        Get
            Return m_UserDisableImage
        End Get
    End Property
    Public Overrides Property Text() As String
        Set(ByVal Value As String)
            m_Text = Value
            Invalidate()
        End Set
        Get
            Return m_Text
        End Get
    End Property
    ''' <summary>
    ''' Shadows Control.Enabled: only the own flag changes, so the control still receives mouse
    ''' input and the handlers filter on m_Enabled.
    ''' </summary>
    Public Property Enabled() As Boolean
        Set(ByVal Value As Boolean)
            m_Enabled = Value
            Try
                ' From another thread the repaint is posted to the UI thread with BeginInvoke;
                ' exceptions from invalidating are discarded.
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New DelDoInvalidate(AddressOf doInvalidate))
                    Return
                End If
                Invalidate()
            Catch ex As Exception
            End Try

        End Set
        Get
            Return m_Enabled
        End Get
    End Property
    ''' <summary>
    ''' Hidden from the property grid; the getter returns 0 and the setter discards the value, as
    ''' does DesignTimeVisible below.
    ''' </summary>
    <Browsable(False)> _
    Public Property DesktopCompatible() As Integer
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    <Browsable(False)> _
    Public Property DesignTimeVisible() As Integer
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
End Class
