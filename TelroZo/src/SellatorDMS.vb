' Plots live pressure curves from a tool's DMS data channels inside a custom control, either as an
' overview of a window of up to six channels or as a detail view of one selected channel with its
' history curves, good/bad bounds and an optional comparison curve. Data-change events only set a
' lock-protected flag; a Windows Forms timer polls that flag and invalidates, so all drawing
' happens on the UI thread. OnPaint draws curves incrementally into a persistent graph bitmap,
' repaints grid and static curves only after InitFullRedraw has set the full-redraw flag, then
' lays legend, axes, I/O markers, zoom box and crosshair over a copy in a second bitmap before
' putting it on screen. A mouse drag over the graph becomes combine/stretch factors and offsets
' through SetZoom, and PrintChannel reads those to map samples to pixel columns. m_DMSData has to
' be bound through SetTool before the first paint, since every paint path reads it.
Partial Public Class SellatorDMS
    Inherits Control

#Region "Constants"

    ''' <summary>
    ''' Number of channel selection buttons that GenerateButtons creates.
    ''' </summary>
    Private Const m_MaxButtons As Integer = 6
    ''' <summary>
    ''' Size of the channel window in overview mode; GeneratePens pads m_PensCurrent to at least
    ''' this many pens, and ChannelCountChanged clamps m_ChannelOffset with it.
    ''' </summary>
    Private Const m_ChannelsToShow As Integer = 6
    ''' <summary>
    ''' Serves both as the minimum drag width and height in pixels for a zoom and as extra seconds
    ''' in the capacity estimate of BuildLines.
    ''' </summary>
    Private Const MaxStretch As Integer = 10

#End Region

#Region "Inner Types"

    ''' <summary>
    ''' Overview draws the current curves of the visible channel window; Details draws only the
    ''' selected channel with history and bounds.
    ''' </summary>
    Public Enum eDisplayMode
        Overview
        Details
    End Enum

    ''' <summary>
    ''' Chosen on mouse down: Crosshair when the press lands in the crosshair square, Graph
    ''' otherwise; only Graph drags draw a zoom box and zoom on release.
    ''' </summary>
    Private Enum eMoveMode
        Graph
        Crosshair
    End Enum

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by ShowRefZone with the selected channel's reference zone and the hysteresis column
    ''' type.
    ''' </summary>
    Public Event ZoneClick(ByVal CurrentZone As Zone, ColumnType As SellatorBase.eColumnType)

#End Region

#Region "Declarations"

#Region "Buttons"

    ''' <summary>
    ''' HandleButtonClick reads the channel index from the clicked button's Tag.
    ''' </summary>
    Private m_Buttons() As SellatorButton

    ''' <summary>
    ''' These buttons shift m_ChannelOffset by one; the right button's Left also anchors the text at
    ''' the top right of the graph.
    ''' </summary>
    Private m_BtnLeft As SellatorButton
    Private m_BtnRight As SellatorButton

#End Region

#Region "ControlAreas"

    ''' <summary>
    ''' MouseDown ignores presses outside this rectangle.
    ''' </summary>
    Private m_TotalArea As Rectangle
    ''' <summary>
    ''' Plotting rectangle: its Width is the number of pixel columns PrintChannel walks, and its
    ''' Bottom and Height map values to pixels.
    ''' </summary>
    Private m_GraphArea As Rectangle
    ''' <summary>
    ''' Graph area plus the label margins; PaintLabels draws both axes from its corner, inset by the
    ''' label width and height.
    ''' </summary>
    Private m_GraphAreaWithLabels As Rectangle

    Private m_LegendArea As Rectangle
    Private m_ButtonArea As Rectangle

#End Region

#Region "Naming"

    ''' <summary>
    ''' Final composition bitmap, created at control size on the first paint and copied to the
    ''' screen at the end of each paint.
    ''' </summary>
    Private m_Buffer As Bitmap
    ''' <summary>
    ''' Keeps the drawn curves between paints so only new segments are added; it is cleared only on
    ''' a full redraw.
    ''' </summary>
    Private m_GraphBuffer As Bitmap
    ''' <summary>
    ''' Label margins; mouse coordinates are shifted by m_GraphLabelWidth into graph-relative
    ''' coordinates.
    ''' </summary>
    Private m_GraphLabelWidth, m_GraphLabelHeight As Integer

#End Region

#Region "Base Control"

    ''' <summary>
    ''' Hardware side: NewConnection triggers CheckGoodBad, and SetDataRef wires its ChangedValues
    ''' to NewData.
    ''' </summary>
    Private WithEvents m_DMSCtrl As DMSCtrl
    ''' <summary>
    ''' Data of the active tool, replaced in SetTool after its old handlers are removed.
    ''' </summary>
    Private WithEvents m_DMSData As DMSData

    Private m_frmQuickSelect As frmDMSQuickSelect


    ''' <summary>
    ''' Switched only in HandleButtonClick.
    ''' </summary>
    Private m_DisplayMode As eDisplayMode
    Public ReadOnly Property DisplayMode() As eDisplayMode
        Get
            Return m_DisplayMode
        End Get
    End Property

    ''' <summary>
    ''' Index of the first channel shown in overview mode.
    ''' </summary>
    Private m_ChannelOffset As Integer
    ''' <summary>
    ''' Channel drawn in Details mode; also the source for crosshair values and the maximum-pressure
    ''' text.
    ''' </summary>
    Private m_SelectedChannel As DMSChannel
    ''' <summary>
    ''' Drawn over the detail view with m_DetailsRefPen when set.
    ''' </summary>
    Private m_ComparisonChannel As DMSChannel
    Private m_SelectedIndex As Integer

    Private AxisPen As Pen

    Private m_DefaultFont
    Private m_12BFont
    Private m_6BFont
    Private m_6Font
    Private m_8BFont
    Private m_BrushBlack As Brush
    Private m_BrushYellow As Brush
    Private m_BrushGreen As Brush
    Private m_BrushRed As Brush
    Private m_BrushOrange As Brush
    ''' <summary>
    ''' Point index up to which the curves are already in m_GraphBuffer; PrintChannel restarts
    ''' drawing five points before it, and a full redraw resets it to 0.
    ''' </summary>
    Private m_LastIndexDrawn As Integer
    ''' <summary>
    ''' Set on a full redraw and cleared once PaintDetailGraph has drawn history and bound curves,
    ''' which do not change between data updates.
    ''' </summary>
    Private m_RedrawStaticCurves As Boolean
    ''' <summary>
    ''' Set to centred alignment in GeneratePens and used for the channel numbers in PaintIOs.
    ''' </summary>
    Private m_StringFormat As StringFormat

#Region "Details"

    ''' <summary>
    ''' Index 0 draws the current curve in Details mode, index i + 1 draws history list i.
    ''' </summary>
    Private m_PensDetails As List(Of Pen)
    Private m_DetailsHistBrushs As List(Of Brush)
    Private m_DetailsRefPen As Pen
    Private m_DetailsRefBrush As Brush
    Private m_RefZoneBackBursh As Brush

    Private m_RefZoneClickRect As Rectangle

#End Region

#Region "Overview"

    ''' <summary>
    ''' Indexed by a channel's position inside the visible window, not by its channel number.
    ''' </summary>
    Private m_PensCurrent As List(Of Pen)
    Private m_BrushCurves As List(Of Brush)

#End Region

    ''' <summary>
    ''' Tick count that NewData compares against for its 15 ms throttle.
    ''' </summary>
    Private m_LastUpdate As Integer

    Private m_PenGreen As Pen
    Private m_PenRed As Pen
    Private m_PenBlack As Pen

    ''' <summary>
    ''' Drag start and end relative to the graph's left and top edges, clamped by LimitMousePoint.
    ''' </summary>
    Private m_MouseStartPoint As Point
    Private m_MouseEndPoint As Point
    Private m_MouseMoveStarted As Boolean

    ''' <summary>
    ''' Tick count of the last mouse release while zoomed; a second release within 300 ms resets the
    ''' zoom.
    ''' </summary>
    Private m_LastMouseUp As Integer
    Private m_DoubleClickStarted As Boolean

    ''' <summary>
    ''' While true, no new zoom box is drawn or applied.
    ''' </summary>
    Private m_ZoomedIn As Boolean
    ''' <summary>
    ''' Number of consecutive samples averaged into one pixel column; above 1 only while
    ''' m_ZoomStretch is 1.
    ''' </summary>
    Private m_ZoomCombine As Integer
    ''' <summary>
    ''' Number of pixel columns per sample; SetBestFactors sets it to 1 whenever samples are
    ''' combined.
    ''' </summary>
    Private m_ZoomStretch As Integer
    ''' <summary>
    ''' Fraction of MaxPressure shown vertically; PrintChannel divides values by it.
    ''' </summary>
    Private m_ZoomFactorY As Double
    ''' <summary>
    ''' First sample index shown on the left edge.
    ''' </summary>
    Private m_ZoomOffsetX As Double
    ''' <summary>
    ''' Pressure subtracted from every value before vertical scaling.
    ''' </summary>
    Private m_ZoomOffsetY As Double
    ''' <summary>
    ''' Width in pixels that the data actually fill at the current zoom; mouse x is clamped to it.
    ''' </summary>
    Private m_EffectiveXAxisPixelsWidth As Integer

    Private m_CrossHairLocation As Point
    Private m_MoveMode As eMoveMode

    ''' <summary>
    ''' Filled by NameAxis: start time in seconds and start pressure of the visible window, followed
    ''' by the visible time and pressure ranges.
    ''' </summary>
    Private m_AxisX As Double
    Private m_AxisY As Integer

    Private m_AxisXRange As Double
    Private m_AxisYRange As Double

    'to control double threaded timer
    Private m_NewData As Boolean
    ''' <summary>
    ''' Guards m_NewData, which data events write and the refresh timer reads and clears.
    ''' </summary>
    Private m_NewDataLock As New Object 'Property to protect


    Private DoubleBufferGX As Graphics
    Private GraphBufferGX As Graphics
    ''' <summary>
    ''' Consumed and cleared by the next OnPaint.
    ''' </summary>
    Private m_FullRedraw As Boolean
    ''' <summary>
    ''' Polls m_NewData on the UI thread and invalidates when it is set.
    ''' </summary>
    Private WithEvents m_RefreshTimer As System.Windows.Forms.Timer
    Private m_Tool As Tool
    ''' <summary>
    ''' Hit rectangles on the axes that open numeric input dialogs in MouseDown.
    ''' </summary>
    Private m_PressureAxisClickRect As Rectangle
    Private m_TimeAxisClickRect As Rectangle
    ''' <summary>
    ''' Where the indicator for digital input 0 is filled.
    ''' </summary>
    Private m_DIRect As Rectangle
#End Region
#End Region

#Region "Methods"
#Region "Sub"

    ''' <summary>
    ''' Sets the flag for the next paint and recomputes the crosshair; Invalidate goes through
    ''' Invoke when called off the UI thread, as from data events.
    ''' </summary>
    Private Sub InitFullRedraw()
        m_FullRedraw = True
        UpdateCrosshairPosition()
        If Me.InvokeRequired Then
            Invoke(New Action(AddressOf Me.Invalidate))
        Else
            Me.Invalidate()
        End If
    End Sub

    Public Property ComparisonChannel() As DMSChannel
        Get
            Return m_ComparisonChannel
        End Get
        Set(ByVal value As DMSChannel)
            m_ComparisonChannel = value
        End Set
    End Property


    ''' <summary>
    ''' 60 by 60 hit square around the crosshair, matching the diameter of its outer black circle.
    ''' </summary>
    Private ReadOnly Property m_CrosshairRect() As Rectangle
        Get
            Return New Rectangle(m_CrossHairLocation.X - 30, m_CrossHairLocation.Y - 30, 60, 60)
        End Get
    End Property

    ''' <summary>
    ''' Converts the crosshair position into a sample index and its raw value, or (0, 0) without a
    ''' selected channel or past the end of the data.
    ''' </summary>
    Private ReadOnly Property m_CrosshairValues() As Point
        Get
            If m_SelectedChannel Is Nothing Then Return New Point(0, 0)
            Dim Index As Integer
            ' Pixel offset times combine over stretch, plus the zoom offset: crosshair x 150,
            ' label width 50, combine 1, stretch 2 and offset 40 give 100 / 2 + 40 = sample 90.
            Index = m_CrossHairLocation.X - m_GraphLabelWidth
            Index = Index * m_ZoomCombine / m_ZoomStretch
            Index += m_ZoomOffsetX
            Index = Math.Max(Index, 0)
            If m_SelectedChannel.CurrentValuesCopy.Count > Index Then
                Return New Point(Index, Convert.ToInt32(m_SelectedChannel.CurrentValuesCopy(Index)))
            Else
                Return New Point(0, 0)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Lock-protected access to m_NewData so the event threads and the timer do not interleave.
    ''' </summary>
    Public Property NewDataProperty() As Boolean
        Get
            Dim bRes As Boolean
            SyncLock m_NewDataLock
                bRes = m_NewData
            End SyncLock
            Return bRes
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_NewDataLock
                m_NewData = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Top of the vertical scale; PointToPixelPoint and PixelPointToPoint map values 0 to YScale -
    ''' 1 onto the graph height.
    ''' </summary>
    Private ReadOnly Property YScale() As Integer
        Get
            Return m_DMSData.MaxPressure
        End Get
    End Property

    ''' <summary>
    ''' Builds nine overview pens, so the padding loop runs zero times while m_ChannelsToShow is 6.
    ''' A solid brush is created per pen in the same order, index for index. The five detail pens
    ''' serve the current curve first and then the history lists.
    ''' </summary>
    Private Sub GeneratePens()
        m_PensCurrent.Add(New Pen(Color.Black))
        m_PensCurrent.Add(New Pen(Color.LightGreen))
        m_PensCurrent.Add(New Pen(Color.Blue))
        m_PensCurrent.Add(New Pen(Color.DarkOrange))
        m_PensCurrent.Add(New Pen(Color.DarkOrchid))
        m_PensCurrent.Add(New Pen(Color.DarkSlateGray))
        m_PensCurrent.Add(New Pen(Color.Silver))
        m_PensCurrent.Add(New Pen(Color.Brown))
        m_PensCurrent.Add(New Pen(Color.Gold))
        For i As Integer = m_PensCurrent.Count To m_ChannelsToShow - 1
            m_PensCurrent.Add(New Pen(Color.DeepPink))
        Next

        For Each p As Pen In m_PensCurrent
            m_BrushCurves.Add(New SolidBrush(p.Color))
        Next


        m_PensDetails.Add(New Pen(Color.Black))
        m_PensDetails.Add(New Pen(Color.DarkBlue))
        m_PensDetails.Add(New Pen(Color.DarkGreen))
        m_PensDetails.Add(New Pen(Color.Pink))
        m_PensDetails.Add(New Pen(Color.Pink))

        For Each p As Pen In m_PensDetails
            m_DetailsHistBrushs.Add(New SolidBrush(p.Color))
        Next

        m_StringFormat.Alignment = StringAlignment.Center


    End Sub

    ''' <summary>
    ''' Creates the channel buttons and the two window-shift buttons; click handlers are attached
    ''' here, so this must run only once per control.
    ''' </summary>
    Private Sub GenerateButtons()

        ReDim m_Buttons(m_MaxButtons - 1)

        For i As Integer = LBound(m_Buttons) To UBound(m_Buttons)
            m_Buttons(i) = New SellatorButton
            m_Buttons(i).ButtonType = SellatorButton.eButtonType.btTempWriterZone
            Me.Controls.Add(m_Buttons(i))
            AddHandler m_Buttons(i).Click, AddressOf HandleButtonClick
            Me.Controls.Add(m_Buttons(i))
        Next

        m_BtnLeft = New SellatorButton
        With m_BtnLeft
            .ButtonType = SellatorButton.eButtonType.btTempWriterZoneLeft
            .Name = "LEFT"
            .Size = New Size(50, 50)
        End With
        AddHandler m_BtnLeft.Click, AddressOf HandleLeft
        Controls.Add(m_BtnLeft)


        m_BtnRight = New SellatorButton
        With m_BtnRight
            .ButtonType = SellatorButton.eButtonType.btTempWriterZoneRight
            .Name = "RIGHT"
            .Size = New Size(50, 50)
        End With
        AddHandler m_BtnRight.Click, AddressOf HandleRight
        Controls.Add(m_BtnRight)

    End Sub


    ''' <summary>
    ''' No bound is checked here; AdaptLayout runs afterwards with the new offset.
    ''' </summary>
    Private Sub HandleRight(ByVal sender As Object, ByVal e As EventArgs)
        m_ChannelOffset += 1
        AdaptLayout()
    End Sub

    Private Sub HandleLeft(ByVal sender As Object, ByVal e As EventArgs)
        m_ChannelOffset -= 1
        AdaptLayout()
    End Sub

    ''' <summary>
    ''' In Overview any button switches to Details for the channel at the button's Tag index. In
    ''' Details, clicking the button of the channel already shown (Tag + 1 equals its No) returns to
    ''' Overview; any other button switches the channel. The select button on the main form is
    ''' visible only in Details.
    ''' </summary>
    Private Sub HandleButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ClickedButton As SellatorButton = CType(sender, SellatorButton)
        Dim Selected As Integer
        Selected = CInt(ClickedButton.Tag)

        Select Case m_DisplayMode

            Case eDisplayMode.Overview
                m_DisplayMode = eDisplayMode.Details
                m_SelectedChannel = clsMain.Base.Tools.ActiveTool.DmsData.Channels(Selected)
                m_SelectedIndex = Selected
            Case eDisplayMode.Details
                If (Selected + 1) = m_SelectedChannel.No Then
                    m_DisplayMode = eDisplayMode.Overview
                Else
                    m_SelectedChannel = clsMain.Base.Tools.ActiveTool.DmsData.Channels(Selected)
                    m_SelectedIndex = Selected
                End If
        End Select
        CType(Me.Parent.Parent, frmMain).btnDMSSelect.Visible = m_DisplayMode = eDisplayMode.Details
        Invalidate()
        AdaptLayout()
    End Sub

    ''' <summary>
    ''' If the window would run past the last channel, it is moved so that it ends there, but never
    ''' below 0. With 8 channels and offset 4: 8 &lt; 10, so offset becomes 2 and channels 2 to 7
    ''' show; with 3 channels it becomes -3 and is clamped to 0.
    ''' </summary>
    Private Sub ChannelCountChanged() Handles m_DMSData.ChannelCountChanged
        If m_DMSData.ChannelCount < m_ChannelOffset + m_ChannelsToShow Then
            m_ChannelOffset = m_DMSData.ChannelCount - m_ChannelsToShow
            If m_ChannelOffset < 0 Then m_ChannelOffset = 0
        End If
    End Sub


    ''' <summary>
    ''' Paint order matters: grid and curves go into the persistent graph bitmap, which is copied
    ''' into the composition bitmap before any overlay is drawn, so moving overlays leave no trails
    ''' in the curves.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Both bitmaps are created once at the control's size at first paint.
        If m_Buffer Is Nothing Then
            m_Buffer = New Bitmap(Me.Width, Me.Height)
            DoubleBufferGX = Graphics.FromImage(m_Buffer)
        End If

        If m_GraphBuffer Is Nothing Then
            m_GraphBuffer = New Bitmap(Me.Width, Me.Height)
            GraphBufferGX = Graphics.FromImage(m_GraphBuffer)
        End If


        Dim DoubleBufferedPE As PaintEventArgs = New PaintEventArgs(DoubleBufferGX, e.ClipRectangle)

        ' A full redraw restarts incremental drawing from point 0 and requests the static detail
        ' curves again before clearing the graph bitmap and repainting the grid.
        If m_FullRedraw Then
            m_LastIndexDrawn = 0
            m_RedrawStaticCurves = True
            m_FullRedraw = False

            GraphBufferGX.Clear(Me.BackColor)
            PaintGridAndAxisLabels(GraphBufferGX)
        End If

        ' Curves are drawn on top of what the graph bitmap already holds; only segments after
        ' m_LastIndexDrawn minus five are added.
        Select Case m_DisplayMode
            Case eDisplayMode.Overview
                PaintOverviewGraph(GraphBufferGX)
            Case eDisplayMode.Details
                PaintDetailGraph(GraphBufferGX)
        End Select

        ' Copy the curves first; legend, labels, I/O markers, zoom box and crosshair are redrawn
        ' over them on each paint.
        DoubleBufferGX.DrawImage(m_GraphBuffer, 0, 0)
        PaintLegend(DoubleBufferedPE.Graphics)
        PaintLabels(DoubleBufferedPE)
        PaintIOs(DoubleBufferedPE.Graphics)
        PaintZoomBox(DoubleBufferGX)

        PaintCrosshairAndTopRightInfos(DoubleBufferGX)


        e.Graphics.DrawImage(m_Buffer, 0, 0)
        MyBase.OnPaint(e)

    End Sub

    ''' <summary>
    ''' Fills the indicator when digital input 0 is set. If a bad curve is defined, draws a strip of
    ''' 15-pixel cells from x 50, one per channel: red for a bad curve, orange for a recent bad one,
    ''' green otherwise, filled only for channels with good/bad checking active. Each number is
    ''' centred on its cell position.
    ''' </summary>
    Private Sub PaintIOs(ByVal graphics As Graphics)
        If m_DMSData.DIs(0) Then
            graphics.FillEllipse(m_BrushGreen, m_DIRect)
        End If

        If m_DMSData.BadCurveDefined Then
            Dim StartXPos As Integer = 50 '50=HMI-Breite
            For Each chan As DMSChannel In m_DMSData.Channels
                If chan.GoodBadIsActive Then
                    If chan.BadCurve Then
                        graphics.FillRectangle(m_BrushRed, StartXPos - 6, 0, 15, 10)
                    Else
                        If m_DMSData.RecentBadCurve(chan.No) Then
                            graphics.FillRectangle(m_BrushOrange, StartXPos - 6, 0, 15, 10)
                        Else
                            graphics.FillRectangle(m_BrushGreen, StartXPos - 6, 0, 15, 10)
                        End If
                    End If
                End If
                graphics.DrawString(chan.No, m_6Font, m_BrushBlack, StartXPos, 0, m_StringFormat)
                StartXPos += 15
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sensitivity / 10 is the divisor from raw values to bar; a zero divisor prints 0. With
    ''' sensitivity 20 and a raw maximum of 500 the text reads max: 250 bar.
    ''' </summary>
    Private Sub PaintCrosshairAndTopRightInfos(ByVal graphics As Graphics)
        If DisplayMode = eDisplayMode.Details And Not m_SelectedChannel Is Nothing Then

            Dim MaxMulti As Decimal = m_SelectedChannel.Settings.Sensitivity / 10
            graphics.DrawString("max: " & If(MaxMulti = Decimal.Zero, 0, CInt(m_SelectedChannel.MaximumPressure / MaxMulti)) & " bar", m_12BFont, m_BrushBlack, m_BtnRight.Left - 58, 8)

        End If


        ' Red circles of radius 10 and 20, a black circle of radius 30 with a cross, and a
        ' vertical line over the full graph height, only in Details with the crosshair enabled.
        If DisplayMode = eDisplayMode.Details AndAlso m_DMSData.ShowCrosshair Then

            graphics.DrawEllipse(m_PenRed, m_CrossHairLocation.X - 10, m_CrossHairLocation.Y - 10, 20, 20)
            graphics.DrawEllipse(m_PenRed, m_CrossHairLocation.X - 20, m_CrossHairLocation.Y - 20, 40, 40)

            graphics.DrawEllipse(m_PenBlack, m_CrossHairLocation.X - 30, m_CrossHairLocation.Y - 30, 60, 60)
            graphics.DrawLine(m_PenBlack, m_CrossHairLocation.X - 30, m_CrossHairLocation.Y, m_CrossHairLocation.X + 30, m_CrossHairLocation.Y)
            graphics.DrawLine(m_PenBlack, m_CrossHairLocation.X, m_CrossHairLocation.Y - 30, m_CrossHairLocation.X, m_CrossHairLocation.Y + 30)
            graphics.DrawLine(m_PenBlack, m_CrossHairLocation.X, m_GraphArea.Bottom, m_CrossHairLocation.X, m_GraphArea.Top)

            ' Time is the sample index over ValuesPerSecond; pressure uses the same sensitivity
            ' divisor as the maximum.
            graphics.DrawString(String.Format("{0:0.# sec}", (m_CrosshairValues.X / DMSData.ValuesPerSecond)), m_12BFont, m_BrushBlack, m_BtnRight.Left - 12, 40)
            Dim SensorMulti As Decimal = m_SelectedChannel.Settings.Sensitivity / 10
            graphics.DrawString(String.Format("{0:0.# bar}", If(SensorMulti = Decimal.Zero, 0D, m_CrosshairValues.Y / SensorMulti)), m_12BFont, m_BrushBlack, m_BtnRight.Left - 12, 65)

        End If
    End Sub


    ''' <summary>
    ''' Drag points are stored relative to the graph, so x gets the label width back and y gets the
    ''' graph top back before drawing.
    ''' </summary>
    Private Sub PaintZoomBox(ByVal g As Graphics)
        Dim r As Rectangle
        If m_MouseMoveStarted And Not m_ZoomedIn And m_MoveMode = eMoveMode.Graph Then
            r = New Rectangle(Math.Min(m_MouseStartPoint.X, m_MouseEndPoint.X) + m_GraphLabelWidth, _
                Math.Min(m_MouseStartPoint.Y + m_GraphArea.Top, m_MouseEndPoint.Y + m_GraphArea.Top), _
                Math.Abs(m_MouseStartPoint.X - m_MouseEndPoint.X), _
                Math.Abs(m_MouseStartPoint.Y - m_MouseEndPoint.Y))
            g.DrawRectangle(m_PenGreen, r)
        End If
    End Sub

    'Deactivate background paint, otherwise flickering
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' History lists and bounds are drawn only on the first paint after a full redraw; the
    ''' comparison and current curves are drawn on every paint.
    ''' </summary>
    Private Sub PaintDetailGraph(ByVal graphics As Graphics)
        Dim HistoricCount As Integer
        Dim VSection As List(Of List(Of Decimal))
        VSection = m_SelectedChannel.HistoryValuesCopy

        If m_RedrawStaticCurves Then

            HistoricCount = 0
            ' Walks the history lists from the last one backwards and stops after two, drawing
            ' those whose ShowHistoric flag is set; the counter advances even for hidden lists.
            For i As Integer = VSection.Count - 1 To 0 Step -1
                If HistoricCount > 1 Then
                    Exit For
                End If
                If m_SelectedChannel.Settings.ShowHistoric(i) Then
                    PrintChannel(VSection(i), m_SelectedChannel.Settings.Sensitivity / 10, m_PensDetails(i + 1), graphics)
                End If
                HistoricCount += 1
            Next
            ' Bounds share one red pen that Using disposes after both are drawn.
            If m_SelectedChannel.GoodBadIsActive Then
                Using BoundPen As New Pen(Color.Red)
                    PrintChannel(m_SelectedChannel.LowerBound, m_SelectedChannel.Settings.Sensitivity / 10, BoundPen, graphics)
                    PrintChannel(m_SelectedChannel.UpperBound, m_SelectedChannel.Settings.Sensitivity / 10, BoundPen, graphics)
                End Using
            End If

            m_RedrawStaticCurves = False
        End If

        If Not m_ComparisonChannel Is Nothing Then
            PrintChannel(m_ComparisonChannel.CurrentValuesCopy, m_ComparisonChannel.Settings.Sensitivity / 10, m_DetailsRefPen, graphics)
        End If

        ' The current curve's return value sets the point from which the next paint resumes.
        m_LastIndexDrawn = PrintChannel(m_SelectedChannel.CurrentValuesCopy, m_SelectedChannel.Settings.Sensitivity / 10, m_PensDetails(0), graphics)
    End Sub

    ''' <summary>
    ''' j counts positions in the visible window to pick the pen; n keeps the return value of the
    ''' last channel drawn, and stays 0 if no channel shows its current curve.
    ''' </summary>
    Private Sub PaintOverviewGraph(ByVal graphics As Graphics)
        Dim j As Integer = 0
        Dim n As Integer = 0
        For i As Integer = m_ChannelOffset To m_ChannelOffset + m_ChannelsToShow - 1
            If i >= m_DMSData.ChannelCount Then Exit For
            Dim Channel As DMSChannel = m_DMSData.Channels(i)
            If i > m_DMSData.ChannelCount Then Exit For
            Dim VSection As List(Of Decimal) = Channel.CurrentValuesCopy
            If Channel.Settings.ShowCurrent Then
                n = PrintChannel(VSection, Channel.Settings.Sensitivity / 10, m_PensCurrent(j), graphics)
            End If
            j += 1
        Next
        m_LastIndexDrawn = n
    End Sub

    ''' <summary>
    ''' Two passes: the first builds points in value units, one per pixel column or per stretch
    ''' step; the second joins consecutive points with lines via PointToPixelPoint. Returns the
    ''' index of the last point when the points end before the graph width. Returns 0 when they fill
    ''' the whole width or sensitivity is zero, so the next paint starts again from the first point.
    ''' </summary>
    Private Function PrintChannel(ByVal Values As List(Of Decimal), ByVal SensorMulti As Decimal, ByVal p As Pen, ByVal g As Graphics, Optional ByVal offset As Integer = 0) As Integer
        Dim PixelPoints As New List(Of Point)
        If SensorMulti = Decimal.Zero Then Return 0

        ' Sampling starts at the whole-sample zoom offset.
        Dim Index As Double = Math.Floor(m_ZoomOffsetX)

        Dim stretchcounter As Integer = 0
        Dim Screenposition As Integer
        For i As Integer = 0 To m_GraphArea.Width - 1
            ' Columns past the end of the data get no point.
            If Index >= Values.Count Then Continue For


            ' Averages a full group of samples per column and stops when one is incomplete.
            ' Combine 3, raw 30, 36 and 42, divisor 2, offset 0 and factor 1: sum 108, /2 = 54, /3
            ' = 18. AvarageValue is an Integer, so each division rounds.
            If m_ZoomCombine > 1 Then 'Dann verdichten
                If Index + m_ZoomCombine > Values.Count Then Exit For
                Dim AvarageValue As Integer = 0
                For j As Integer = 0 To m_ZoomCombine - 1
                    AvarageValue += Values(Index + j)
                Next

                AvarageValue /= SensorMulti
                AvarageValue /= m_ZoomCombine
                AvarageValue -= m_ZoomOffsetY
                AvarageValue /= m_ZoomFactorY
                Index += m_ZoomCombine
                PixelPoints.Add(New Point(i, AvarageValue))

            ElseIf m_ZoomStretch > 1 Then

                If stretchcounter <= 0 Then
                    Screenposition = Values(Index) / SensorMulti
                    Screenposition -= m_ZoomOffsetY
                    Screenposition /= m_ZoomFactorY
                    PixelPoints.Add(New Point(i, Screenposition))
                    stretchcounter = m_ZoomStretch - 1
                    Index += 1
                Else
                    stretchcounter -= 1
                End If
            Else
                Screenposition = Values(Index) / SensorMulti
                Screenposition -= m_ZoomOffsetY
                Screenposition /= m_ZoomFactorY

                Index += 1
                PixelPoints.Add(New Point(i, Screenposition))
            End If
        Next

        Dim ap1 As Point
        Dim ap2 As Point
        ' Jumps ahead to five points before the previous end to join new segments to the old ones;
        ' segments whose two ends both lie below the vertical offset are skipped.
        For i As Integer = 0 To m_GraphArea.Width - 1

            If PixelPoints.Count <= i + 1 Then Return i

            If i < m_LastIndexDrawn - 5 Then
                i = m_LastIndexDrawn - 5
            Else
                If PixelPoints(i).Y >= 0 Or PixelPoints(i + 1).Y >= 0 Then
                    ap1 = PointToPixelPoint(PixelPoints(i).X, PixelPoints(i).Y + offset)
                    ap2 = PointToPixelPoint(PixelPoints(i + 1).X, PixelPoints(i + 1).Y + offset)
                    g.DrawLine(p, ap1.X, ap1.Y, ap2.X, ap2.Y)
                End If
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Skips the work when the clip rectangle touches neither label strip. adjust moves the axes
    ''' half a pen width plus half a pixel outward from the graph area; an axis pen of width 3 gives
    ''' 2.
    ''' </summary>
    Private Sub PaintLabels(ByVal e As PaintEventArgs)
        If Not (e.ClipRectangle.IntersectsWith(New Rectangle(0, 0, m_GraphLabelWidth, Me.Height)) Or e.ClipRectangle.IntersectsWith(New Rectangle(Me.Height, 0, Me.Width, m_GraphLabelHeight))) Then Exit Sub
        Dim adjust As Single = (AxisPen.Width + 1) / 2
        Dim OriginPoint As New Point(CInt(m_GraphAreaWithLabels.Left + m_GraphLabelWidth - adjust), CInt(m_GraphAreaWithLabels.Bottom - m_GraphLabelHeight + adjust))
        Dim TopPoint As New Point(CInt(m_GraphAreaWithLabels.Left + m_GraphLabelWidth - adjust), m_GraphAreaWithLabels.Top)
        Dim RightPoint As New Point(m_GraphAreaWithLabels.Right, CInt(m_GraphAreaWithLabels.Bottom - m_GraphLabelHeight + adjust))

        'XAxis
        e.Graphics.DrawLine(AxisPen, OriginPoint.X, OriginPoint.Y, RightPoint.X, RightPoint.Y)

        'YAxis
        e.Graphics.DrawLine(AxisPen, OriginPoint.X, OriginPoint.Y, TopPoint.X, TopPoint.Y)
        ' Axis values are recomputed here from the current zoom state.
        NameAxis()
    End Sub

    Private Function PointToPixelPoint(ByVal x As Integer, ByVal y As Integer) As Point
        Return PointToPixelPoint(New Point(x, y))
    End Function
    ''' <summary>
    ''' Graph y grows upward: y times height, integer-divided by YScale - 1, measured from Bottom.
    ''' Height 300, MaxPressure 1001 and y 500 give 500 * 300 \ 1000 = 150 pixels above the bottom.
    ''' </summary>
    Private Function PointToPixelPoint(ByVal RealPoint As Point) As Point
        Dim NewX As Integer = m_GraphArea.Left + RealPoint.X
        Dim NewY As Integer = m_GraphArea.Bottom - RealPoint.Y * m_GraphArea.Height \ (YScale - 1)
        Return New Point(NewX, NewY)
    End Function

    ''' <summary>
    ''' Inverse of PointToPixelPoint, mapping a pixel back to graph x and value units.
    ''' </summary>
    Private Function PixelPointToPoint(ByVal CurvePoint As Point) As Point
        Dim NewX As Integer = CurvePoint.X - m_GraphArea.Left
        Dim NewY As Double = (m_GraphArea.Bottom - CurvePoint.Y) * (YScale - 1) / m_GraphArea.Height
        Return New Point(NewX, NewY)
    End Function

    ''' <summary>
    ''' Draws 2-pixel dashes every 6 pixels: horizontal when Y1 equals Y2 (stepping from X1 upward),
    ''' otherwise vertical at X1 with the ends ordered first. From 0 to 20 the dashes start at 0, 6
    ''' and 12.
    ''' </summary>
    Private Sub DrawDottedLine(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal Pen As Pen, ByVal g As Graphics)
        Dim Stretch As Integer = 3
        Dim tmp, endpos, startpos As Integer
        If Y1 = Y2 Then
            For tmp = X1 To X2 - Stretch Step 2 * Stretch
                g.DrawLine(Pen, tmp, Y1, tmp + 1, Y1)
            Next

        Else
            startpos = Y1
            endpos = Y2

            If startpos > endpos Then
                startpos = Y2
                endpos = Y1
            End If
            For tmp = startpos To endpos - Stretch Step 2 * Stretch

                g.DrawLine(Pen, X1, tmp, X1, tmp + 1)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Setup-level users who click an axis edit the cycle time (1 to 600 s) or the maximum pressure
    ''' (100 to 2000 bar); on OK the value is stored in the active tool, which is saved before
    ''' relayout and a full redraw. A drag then starts only inside the graph area: a crosshair hit
    ''' comes first, otherwise only within the width the data fill.
    ''' </summary>
    Private Sub SellatorDMS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If CInt(clsMain.Base.UserLevel) >= CInt(SellatorBase.eUserLevel.ulSetupMan) Then
            If (m_TimeAxisClickRect.Contains(e.X, e.Y)) Then
                'Achse Zykluszeit selektiert
                Dim frmNumIn As New frmNumberValueInput
                Dim res As DialogResult
                res = frmNumIn.ShowNumberInputDialog(clsMain.Base.Language.GetText("labDMSCycleTime", "Zykluszeit"), clsMain.Base.Tools.ActiveTool.DmsData.CycleTime, "sec", False, 1, 600, False)
                If res = DialogResult.OK Then
                    clsMain.Base.Tools.ActiveTool.DmsData.CycleTime = frmNumIn.Value
                    clsMain.Base.Tools.ActiveTool.Save()
                    AdaptLayout()
                    InitFullRedraw()
                End If
            End If
            If (m_PressureAxisClickRect.Contains(e.X, e.Y)) Then
                Dim frmNumIn As New frmNumberValueInput
                Dim res As DialogResult
                res = frmNumIn.ShowNumberInputDialog(clsMain.Base.Language.GetText("labDMSMaxPressure", "Maximaldruck"), clsMain.Base.Tools.ActiveTool.DmsData.MaxPressure, "bar", False, 100, 2000, False)
                If res = DialogResult.OK Then
                    clsMain.Base.Tools.ActiveTool.DmsData.MaxPressure = frmNumIn.Value
                    clsMain.Base.Tools.ActiveTool.Save()
                    AdaptLayout()
                    InitFullRedraw()
                End If
            End If
        End If

        If Not m_TotalArea.Contains(e.X, e.Y) Then
            Exit Sub
        End If

        If Not m_GraphArea.Contains(e.X, e.Y) Then
            Exit Sub
        End If

        If m_DMSData.ShowCrosshair AndAlso m_CrosshairRect.Contains(e.X, e.Y) Then
            m_MoveMode = eMoveMode.Crosshair
        ElseIf e.X < m_EffectiveXAxisPixelsWidth + m_GraphArea.Left Then
            m_MoveMode = eMoveMode.Graph
        Else
            Exit Sub
        End If

        ' Start and end are the same clamped point, so the zoom box begins empty.
        m_MouseStartPoint = LimitMousePoint(New Point(e.X - m_GraphLabelWidth, e.Y - m_GraphArea.Top))
        m_MouseEndPoint = LimitMousePoint(New Point(e.X - m_GraphLabelWidth, e.Y - m_GraphArea.Top))
        m_MouseMoveStarted = True
    End Sub

    ''' <summary>
    ''' While zoomed, a release within 300 ms of the previous one resets the zoom; a slower release
    ''' only restarts the timing.
    ''' </summary>
    Private Sub SellatorDMS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_ZoomedIn Then
            If m_DoubleClickStarted Then
                If (System.Environment.TickCount - m_LastMouseUp) < 300 Then
                    ResetZoom()
                    m_MouseMoveStarted = False
                    m_DoubleClickStarted = False
                    Exit Sub
                Else
                    m_LastMouseUp = System.Environment.TickCount
                End If
            Else
                m_LastMouseUp = System.Environment.TickCount
                m_DoubleClickStarted = True
            End If
        End If

        ' Only an unzoomed Graph drag is turned into a zoom.
        If m_MouseMoveStarted And Not m_ZoomedIn And m_MoveMode = eMoveMode.Graph Then

            Dim minX As Integer = Math.Min(m_MouseStartPoint.X, m_MouseEndPoint.X)
            Dim maxY As Integer = Math.Max(m_MouseStartPoint.Y, m_MouseEndPoint.Y)
            Dim xWidth As Integer = Math.Abs(m_MouseStartPoint.X - m_MouseEndPoint.X)
            Dim yHeight As Integer = Math.Abs(m_MouseStartPoint.Y - m_MouseEndPoint.Y)
            ' Drags narrower or lower than MaxStretch pixels count as clicks and leave the zoom
            ' unchanged.
            If xWidth < MaxStretch Or yHeight < MaxStretch Then
                CheckButtons()
                m_MouseMoveStarted = False
                InitFullRedraw()
                Exit Sub
            End If

            m_ZoomedIn = True

            SetZoom(minX, maxY, xWidth, yHeight)
            LimitOffset()
            InitFullRedraw()
        End If
        CheckButtons()
        m_MouseMoveStarted = False
        Me.Invalidate()
        clsMain.Base.ResetAutoLogOffProcess()
    End Sub

    ''' <summary>
    ''' Caps both fractions at 1 and maps the focus x proportionally across the effective width to a
    ''' sample position, then centres the window on it and clamps to the data. MaxEntries 2000,
    ''' width 500, fraction 0.25 and focus x 250 give sample 1000, factors 1 and 1, 500 columns and
    ''' offset 1000 - 250 = 750.
    ''' </summary>
    Private Sub SetZoomPercentage(ByVal XPercentage As Double, YPercentage As Double, ByVal Focuspoint As Point)
        XPercentage = Math.Min(XPercentage, 1)
        YPercentage = Math.Min(YPercentage, 1)

        Dim OverviewOffsetXPercentage As Double = Focuspoint.X / m_EffectiveXAxisPixelsWidth
        Dim XOffsetWithoutZoom As Double = OverviewOffsetXPercentage * m_DMSData.MaxEntries 'Values

        Dim ToShowX As Integer = m_DMSData.MaxEntries * XPercentage 'Values
        Dim ToShowY As Integer = m_DMSData.MaxPressure * YPercentage

        SetBestFactors(ToShowX, ToShowY)

        ' When zoomed-out data do not fill the graph, the effective width is smaller than the
        ' graph width.
        m_EffectiveXAxisPixelsWidth = Math.Min((m_DMSData.MaxEntries * m_ZoomStretch) \ m_ZoomCombine, m_GraphArea.Width)
        Dim WidthInPixel = (m_EffectiveXAxisPixelsWidth * m_ZoomCombine) \ m_ZoomStretch
        Dim ShowRange As Double = m_DMSData.MaxPressure * YPercentage

        m_ZoomOffsetX = XOffsetWithoutZoom - WidthInPixel \ 2
        If m_ZoomOffsetX + WidthInPixel > m_DMSData.MaxEntries Then
            m_ZoomOffsetX = m_DMSData.MaxEntries - WidthInPixel
        End If
        m_ZoomOffsetX = Math.Max(m_ZoomOffsetX, 0) 'Values

        ' Converts the focus y (from the top) to a pressure, then subtracts half the visible
        ' range. MaxPressure 1000, height 400, focus y 100 and fraction 0.5 give 1000 * 300 \ 400
        ' - 250 = 500.
        m_ZoomOffsetY = m_DMSData.MaxPressure * (m_GraphArea.Height - Focuspoint.Y) \ m_GraphArea.Height - ShowRange \ 2
        m_ZoomOffsetY = Math.Max(m_ZoomOffsetY, 0)

        NameAxis()
    End Sub

    ''' <summary>
    ''' The box becomes fractions of the effective width and the graph height; the focus is its
    ''' centre, half the height up from its lower edge.
    ''' </summary>
    Private Sub SetZoom(ByVal minX As Integer, ByVal maxY As Integer, ByVal xWidth As Integer, ByVal yHeight As Integer)
        Dim XPercentage As Double = xWidth / m_EffectiveXAxisPixelsWidth
        Dim YPercentage As Double = yHeight / m_GraphArea.Height

        Dim NewFocuspoint As New Point(minX + xWidth \ 2, maxY - yHeight \ 2)
        SetZoomPercentage(XPercentage, YPercentage, NewFocuspoint)
    End Sub

    ''' <summary>
    ''' More samples than columns: combine is the rounded-up ratio; otherwise stretch is the
    ''' rounded-down inverse. With width 500, 1200 samples give 2.4, so combine 3; 120 samples give
    ''' 0.24, so stretch 4.
    ''' </summary>
    Private Sub SetBestFactors(ByVal ToShowX As Double, ByVal ToShowY As Double)
        Dim XPercentage As Double = ToShowX / m_GraphArea.Width
        If XPercentage > 1 Then
            m_ZoomCombine = Math.Ceiling(XPercentage)
            m_ZoomStretch = 1
        Else
            m_ZoomStretch = Math.Floor(1 / XPercentage)
            m_ZoomCombine = 1
        End If
        m_ZoomFactorY = ToShowY / m_DMSData.MaxPressure
    End Sub

    ''' <summary>
    ''' Visible seconds are width times combine over stretch times ValuesPerSecond; width 500,
    ''' combine 2, stretch 1 and 100 values per second give 10 s.
    ''' </summary>
    Private Sub NameAxis()
        m_AxisX = m_ZoomOffsetX / DMSData.ValuesPerSecond
        m_AxisY = m_ZoomOffsetY
        m_AxisXRange = CDbl(m_GraphArea.Width * m_ZoomCombine) / CDbl(m_ZoomStretch * DMSData.ValuesPerSecond)
        m_AxisYRange = m_ZoomFactorY * m_DMSData.MaxPressure
    End Sub

    ''' <summary>
    ''' Clamps a graph-relative point to the data-filled width and the graph height.
    ''' </summary>
    Private Function LimitMousePoint(ByVal p As Point) As Object
        Dim x As Integer = Math.Min(Math.Max(0, p.X), m_EffectiveXAxisPixelsWidth)
        Dim y As Integer = Math.Min(Math.Max(0, p.Y), m_GraphArea.Height)
        Return New Point(x, y)
    End Function

    ''' <summary>
    ''' Keeps the window inside the cycle time and the pressure range, with seconds converted to
    ''' samples for the x limit; both offsets end at 0 or more.
    ''' </summary>
    Private Sub LimitOffset()
        m_ZoomOffsetX = Math.Min(m_ZoomOffsetX, (m_DMSData.CycleTime - m_AxisXRange) * DMSData.ValuesPerSecond)
        m_ZoomOffsetX = Math.Max(m_ZoomOffsetX, 0)
        m_ZoomOffsetY = Math.Min(m_ZoomOffsetY, m_DMSData.MaxPressure - m_AxisYRange)
        m_ZoomOffsetY = Math.Max(m_ZoomOffsetY, 0)
    End Sub

    ''' <summary>
    ''' The main form's back button is enabled only while zoomed.
    ''' </summary>
    Private Sub CheckButtons()
        CType(Me.Parent.Parent, frmMain).btnDMSback.Enabled = m_ZoomedIn
    End Sub

    ''' <summary>
    ''' Runs on the data event's thread and only sets the flag the timer polls, after more than 15
    ''' ms since m_LastUpdate or on reset; a reset also forces a full redraw.
    ''' </summary>
    Private Sub NewData(ByVal reset As Boolean)
        If System.Environment.TickCount - m_LastUpdate > 15 Or reset Then
            NewDataProperty = True
            If reset Then
                InitFullRedraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes each handler before adding it, so repeated calls do not attach NewData or
    ''' CheckGoodBad twice; the controller is handed the current data object.
    ''' </summary>
    Public Sub SetDataRef()
        If m_DMSCtrl IsNot Nothing Then RemoveHandler m_DMSCtrl.ChangedValues, AddressOf NewData
        m_DMSCtrl = clsMain.Base.Hardware.DMSCtrl
        m_DMSCtrl.m_DmsData = m_DMSData
        AddHandler m_DMSCtrl.ChangedValues, AddressOf NewData
        RemoveHandler clsMain.Base.Tools.ActiveTool.DmsData.ChangedValues, AddressOf NewData
        AddHandler clsMain.Base.Tools.ActiveTool.DmsData.ChangedValues, AddressOf NewData
        RemoveHandler m_DMSData.GoodBadChanged, AddressOf CheckGoodBad
        AddHandler m_DMSData.GoodBadChanged, AddressOf CheckGoodBad

        AdaptLayout()
    End Sub

    Public ReadOnly Property GraphAreaWithLabels() As Rectangle
        Get
            Return m_GraphAreaWithLabels
        End Get
    End Property

    ''' <summary>
    ''' Xor lets InvertAlarm flip the output: a bad curve without inversion switches output 1 on,
    ''' and with inversion off. DOs(0) mirrors the state sent to the controller.
    ''' </summary>
    Public Sub CheckGoodBad()
        If m_DMSData.BadCurve Xor m_DMSData.InvertAlarm Then
            m_DMSCtrl.SetDO(1, True)
            m_DMSData.DOs(0) = True
        Else
            m_DMSCtrl.SetDO(1, False)
            m_DMSData.DOs(0) = False
        End If

    End Sub


    ''' <summary>
    ''' The dialog gets true for user levels at or below ulUser; a full redraw follows because the
    ''' selection may have changed.
    ''' </summary>
    Public Sub SelectPressed()
        m_frmQuickSelect.ShowQuickSelectDialog(Me, m_SelectedChannel, CInt(clsMain.Base.UserLevel) <= CInt(SellatorBase.eUserLevel.ulUser))
        InitFullRedraw()
    End Sub

    Public Sub SystemBeat()
    End Sub

    Public Sub Activated()
        AdaptLayout()
    End Sub

    ''' <summary>
    ''' Clears the flag only after invalidating, so data arriving later sets it again for the next
    ''' tick.
    ''' </summary>
    Private Sub m_RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RefreshTimer.Tick
        If NewDataProperty Then
            Me.Invalidate()
            NewDataProperty = False
        End If
    End Sub

    ''' <summary>
    ''' Unhooks the previous data object's events, binds the new tool's data and rewires everything
    ''' through SetDataRef. The data server is started when the active tool has channels and stopped
    ''' otherwise, then the run mode is passed on.
    ''' </summary>
    Public Sub SetTool(ByVal activeTool As Tool)
        m_Tool = activeTool
        If m_DMSData IsNot Nothing Then
            RemoveHandler m_DMSData.ChangedValues, AddressOf NewData
            RemoveHandler m_DMSData.GoodBadChanged, AddressOf CheckGoodBad
        End If
        m_DMSData = m_Tool.DmsData

        SetDataRef()

        m_DMSData.HandleToolChange()
        If clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount > 0 Then
            clsMain.Hardware.DMSCtrl.StartServer(clsMain.Base.SystemSettings.DMSIpAdress, clsMain.Base.SystemSettings.DMSPort)
        Else
            clsMain.Hardware.DMSCtrl.StopServer()
        End If

        clsMain.Hardware.DMSCtrl.ChangedRunMode(clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn, clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0)
    End Sub

    Public Sub ChangedRunMode(ByVal eOperationMode As SellatorBase.eOperationMode)
        m_DMSCtrl.ChangedRunMode(eOperationMode = SellatorBase.eOperationMode.RegulationZonesOn, clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0)
    End Sub

    ''' <summary>
    ''' Prefers the USB stick: with CheckOnly it returns True only when the file does not exist yet,
    ''' otherwise an existing file is deleted and rewritten. Without a stick the same text goes to
    ''' the tool server; any exception yields False.
    ''' </summary>
    Public Overloads Function Export(ByVal CheckOnly As Boolean) As Boolean
        Try
            If clsMain.Base.isUSBStickAvailable Then
                Dim fSavefile As New System.IO.FileInfo(System.IO.Path.Combine(clsMain.Base.GetUSBDirName, m_Tool.Name & "_PRESURE_DATA.CSV"))
                If CheckOnly Then Return Not fSavefile.Exists
                If fSavefile.Exists Then fSavefile.Delete()
                Dim writer As System.IO.StreamWriter
                writer = fSavefile.AppendText()
                Try
                    writer.Write(BuildLines())
                    writer.Flush()
                Finally
                    writer.Close()
                End Try
                Return True

            End If
            If clsMain.Base.Tools.isToolServerAvailable Then
                Return clsMain.Base.ToolClient.SendGraphToServer(m_Tool.Name & "_PRESURE_DATA.CSV", BuildLines())
            End If
            Return False
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds semicolon-separated text: three header rows with three columns per channel, then one
    ''' row per sample index holding the time in ms (index * 1000 \ ValuesPerSecond) and one value
    ''' per series. Rows continue until every series is exhausted; the capacity is only a size
    ''' estimate.
    ''' </summary>
    Private Function BuildLines() As String
        Dim z As New System.Text.StringBuilder(m_DMSData.ChannelCount * 4 * 50 * (m_DMSData.CycleTime + MaxStretch))
        z.Append(";")
        For i As Integer = 1 To m_DMSData.ChannelCount
            z.Append("Channel " & i & ";")
            For k As Integer = 0 To 1
                z.Append(";")
            Next
        Next
        z.AppendLine()
        z.Append(";")

        For i As Integer = 0 To m_DMSData.ChannelCount - 1
            ' RefZoneNo is 1-based; 0 or a number beyond the tool's zones leaves the cell empty.
            If m_DMSData.Channels(i).Settings.RefZoneNo > 0 AndAlso m_Tool.Zones.Count > m_DMSData.Channels(i).Settings.RefZoneNo - 1 Then
                z.Append(m_Tool.Zones(m_DMSData.Channels(i).Settings.RefZoneNo - 1).Caption & ";")
            Else
                z.Append(";")
            End If
            For k As Integer = 0 To 1
                z.Append(";")
            Next
        Next
        z.AppendLine()

        For i As Integer = 1 To m_DMSData.ChannelCount
            z.Append(";Current")
            For k As Integer = 0 To 1
                z.Append(";History " & k)
            Next
        Next
        z.AppendLine()

        ' Series order is each channel's current values followed by all its history lists; the
        ' headers assume two history lists per channel.
        Dim VSections As New List(Of List(Of Decimal))
        For Each chan As DMSChannel In m_DMSData.Channels
            VSections.Add(chan.CurrentValuesCopy)
            VSections.AddRange(chan.HistoryValuesCopy)
        Next

        Dim allempty As Boolean = False
        Dim counter As Integer = 0
        Do Until allempty
            allempty = True
            z.Append(counter * 1000 \ DMSData.ValuesPerSecond & ";")
            For Each vss As List(Of Decimal) In VSections
                If vss.Count > counter Then
                    z.Append(Convert.ToInt32(vss(counter)))
                    allempty = False
                End If
                z.Append(";")
            Next
            If Not allempty Then
                z.AppendLine()
            End If
            counter += 1
        Loop

        Return z.ToString
    End Function

    ''' <summary>
    ''' The effective width is reset to the full graph width before SetZoomPercentage, so focus x 0
    ''' maps to sample 0 and 100 % shows everything; the focus at the bottom edge makes the y offset
    ''' negative, and it is clamped to 0.
    ''' </summary>
    Public Sub ResetZoom()
        m_ZoomedIn = False
        m_EffectiveXAxisPixelsWidth = m_GraphArea.Width
        If Not m_DMSData Is Nothing Then
            SetZoomPercentage(1, 1, New Point(0, m_GraphArea.Height))
        End If
        CheckButtons()
        InitFullRedraw()
    End Sub

    ''' <summary>
    ''' RefZoneNo is 1-based, hence the - 1 into the active tool's zones.
    ''' </summary>
    Public Sub ShowRefZone()
        If DisplayMode = eDisplayMode.Details Then
            RaiseEvent ZoneClick(clsMain.Base.Tools.ActiveTool.Zones(m_SelectedChannel.Settings.RefZoneNo - 1), SellatorBase.eColumnType.tcHysteresis)
        End If
    End Sub

    ''' <summary>
    ''' The event may arrive off the UI thread, so the handler re-invokes itself there before
    ''' resetting the crosshair and redrawing.
    ''' </summary>
    Private Sub m_DMSData_ResetCurrentCurve() Handles m_DMSData.ResetCurrentCurve
        If InvokeRequired Then
            Invoke(New Action(AddressOf m_DMSData_ResetCurrentCurve))
        Else
            ResetCrossHair()
            InitFullRedraw()
        End If
    End Sub

    ''' <summary>
    ''' A new controller connection gets the current good/bad output state again.
    ''' </summary>
    Private Sub m_DMSCtrl_NewConnection() Handles m_DMSCtrl.NewConnection
        CheckGoodBad()
    End Sub


#End Region


#End Region


End Class
