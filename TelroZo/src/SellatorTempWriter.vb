' Renders the temperature history of a tool's zones from long-term storage as a scrollable chart.
' It has three views: several zones at once, one highlighted zone over a fixed temperature span,
' and one zone's actual value, set point and rate level under a text header. A background thread
' draws each frame into an off-screen bitmap under m_Lock. OnPaint copies a finished bitmap to the
' screen, hands the current scroll-bar position to that thread and applies the zone-button states
' the thread recorded. Nothing is painted until SetTool supplies a tool; SetTool also creates the
' scroll bar and buttons. Clicks, zoom calls and ToggleDetails change the view or scale, update
' controls on the parent's parent form and invalidate.
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class SellatorTempWriter

    Inherits Control

    ''' <summary>
    ''' Raised only from OnMouseUp in the details view, carrying the focused zone and the
    ''' actual-temperature column type.
    ''' </summary>
    Public Event ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As SellatorBase.eColumnType)

    ''' <summary>
    ''' Set from the parent size on the first SetTool call and again at the start of every frame;
    ''' CreateControls lays out its buttons from it, and the details header spreads its columns
    ''' across its width.
    ''' </summary>
    Private m_WriterSize As Size
    Private m_ButtonsCreated As Boolean

    ''' <summary>
    ''' Stays Nothing until SetTool; OnPaint skips all work while it is Nothing, so the draw thread
    ''' never starts drawing before a tool exists.
    ''' </summary>
    Private m_Tool As Tool
    Private m_GraphicMode As eGraphicMode

    Private m_PenCurves() As Pen
    Private m_BrushCurves() As Brush
    Private m_BruchAxis As Brush

    Private m_PenY2Axis As Pen
    Private m_PenY1Axis As Pen
    Private m_PenXAxis As Pen
    Private m_PenHelpLine As Pen
    Private m_BrushY2Axis As Brush

    Private m_BackBrush As SolidBrush

    Private m_FontAxis As Font
    Private m_FontMenu As Font

    Private m_AxisLeftStart As Point
    Private m_BorderTop As Integer
    Private m_BorderRight As Integer

    ''' <summary>
    ''' One-based number of the zone shown as the first curve; the left and right arrows move it by
    ''' one zone at a time.
    ''' </summary>
    Private m_FirstCurveZoneNo As Integer
    ''' <summary>
    ''' Number of curves drawn and of zone buttons in use, between the zone count and six, set in
    ''' SetTool.
    ''' </summary>
    Private m_MaxCurves As Integer

    Private WithEvents m_TimeScrollBar As HScrollBar
    Private WithEvents m_BtnLeft As SellatorButton
    Private WithEvents m_BtnRight As SellatorButton
    Private m_BtnZone() As SellatorButton

    ''' <summary>
    ''' Width left for the gaps between the arrows and the six zone buttons; divided into seven
    ''' equal steps in CreateControls.
    ''' </summary>
    Private m_ButtonRange As Integer
    ''' <summary>
    ''' Gap between neighbouring buttons; PaintGraph reuses it to place each curve's legend stroke
    ''' under its zone button.
    ''' </summary>
    Private m_ButtonStepSpace As Integer

    ''' <summary>
    ''' Off-screen frame, created on the first paint at the control's size then. The draw thread
    ''' renders into it and OnPaint copies it to the screen.
    ''' </summary>
    Private m_Buffer As Bitmap
    ''' <summary>
    ''' Client rectangle captured together with the buffer. GetScreenPoint and the whole layout use
    ''' this copy, so frames keep the size the buffer was made with.
    ''' </summary>
    Private ClientRectangleCopy As Rectangle

    ''' <summary>
    ''' Zone number focused in the focus and details views; 0 means no zone has focus.
    ''' </summary>
    Private m_FocusZone As Integer

    Private DrawThread As Thread
    ''' <summary>
    ''' Handshake flag between OnPaint and the draw thread, read and written under m_Lock. The
    ''' thread draws only while it is False and sets it when a frame is finished.
    ''' </summary>
    Private DrawingDone As Boolean

    ''' <summary>
    ''' Zone-button text, visibility and enabled state recorded by the draw thread during
    ''' PaintGraph; OnPaint applies them to the real buttons on the UI thread.
    ''' </summary>
    Private m_CopyBtnName() As String
    Private m_CopyBtnVisible() As Boolean
    Private m_CopyBtnEnable() As Boolean
    ''' <summary>
    ''' Scroll position and window width in seconds that the current frame is drawn with, copied
    ''' from the PreCopy pair at the start of each frame.
    ''' </summary>
    Private m_CopyTimeScollBarValue As Integer
    Private m_CopyTimeScollBarLargeChange As Integer

    ''' <summary>
    ''' Scroll position and window width read from the scroll bar by OnPaint on the UI thread, for
    ''' the draw thread to take at its next frame.
    ''' </summary>
    Private m_PreCopyTimeScollBarValue As Integer
    Private m_PreCopyTimeScollBarLargeChange As Integer

    ''' <summary>
    ''' Selectable spans, largest first: degrees for the Y axis and seconds for the time scale. The
    ''' zoom methods step through them by index.
    ''' </summary>
    Private m_TempScaleList As List(Of Integer)
    Private m_TimeScaleList As List(Of Integer)

    Private m_SkipEvent As Boolean

    Private Enum eGraphicMode
        gmMultiZone = 0
        gmFocus = 1
        gmDetails = 2
    End Enum

    ''' <summary>
    ''' Serialises the draw thread's frame with OnPaint's buffer copy and with view-mode changes
    ''' made by button clicks.
    ''' </summary>
    Private m_Lock As New Object()

    ''' <summary>
    ''' Six curves with their pens, brushes and zone buttons; the axes start 60 px from the left and
    ''' 50 px from the bottom, under a 40 px top border and beside a 40 px right border. The draw
    ''' thread renders into the buffer for the life of the control.
    ''' </summary>
    Public Sub New()
        ' Each array has indices 0 to 5, one slot per curve and zone button.
        ReDim m_PenCurves(5), m_BrushCurves(5), m_BtnZone(5), m_CopyBtnName(5), m_CopyBtnVisible(5), m_CopyBtnEnable(5)
        m_TempScaleList = New List(Of Integer)
        m_TimeScaleList = New List(Of Integer)
        CreateDrawingObjects()
        FillScaleList()
        ' Font sizes follow the global vertical scale factor.
        m_FontAxis = New Font("Arial", 8 * clsMain.GlobalScale.Height, FontStyle.Regular)
        m_FontMenu = New Font("Arial", 10 * clsMain.GlobalScale.Height, FontStyle.Bold)
        m_AxisLeftStart = New Point(60, 50)
        m_BorderTop = 40
        m_BorderRight = 40
        ' IsBackground lets the process end while this endless drawing loop is still running.
        DrawThread = New Thread(AddressOf DrawThreadMethod)
        DrawThread.IsBackground = True
        DrawThread.Start()
    End Sub
    ''' <summary>
    ''' Each call triggers a paint, and each paint moves the OnPaint/draw-thread handshake one step
    ''' on, so regular calls keep the chart current.
    ''' </summary>
    Public Sub SystemBeat()
        Invalidate()
    End Sub

    ''' <summary>
    ''' On the first call the control takes its parent's size. CreateControls needs that size to be
    ''' non-empty, so it runs here once, behind m_ButtonsCreated.
    ''' </summary>
    Public Sub SetTool(T As Tool)

        m_Tool = T

        If m_WriterSize.IsEmpty Then
            m_WriterSize = Parent.Size
            Size = m_WriterSize
        End If

        If Not m_ButtonsCreated Then
            CreateControls()
            m_ButtonsCreated = True
        End If

        ' A new tool always starts in the multi-zone view at the first zone.
        m_FirstCurveZoneNo = 1
        m_GraphicMode = eGraphicMode.gmMultiZone

        ' The curve count starts at six, drops to four for four-zone devices, to the zone count
        ' when it is below six, and to at most four on the Picomod7A platform. For example, three
        ' zones on a six-zone device give three curves.
        m_MaxCurves = 6
        If clsMain.Base.SystemSettings.DeviceZoneCount = 4 Then
            m_MaxCurves = 4
        End If
        If m_Tool.Zones.Count < 6 Then m_MaxCurves = m_Tool.Zones.Count

        If clsPlattformDependent.IsPicomod7A Then
            m_MaxCurves = Math.Min(m_MaxCurves, 4)
        End If

        ' CheckButtons reads m_MaxCurves, so the count has to be set before this call.
        CheckButtons()
        CheckZoomButtons()

        ' ChangeScrollBar needs the scroll bar that CreateControls has just built.
        ChangeScrollBar()
        ToggleButtons()

        m_GraphicMode = eGraphicMode.gmMultiZone
        m_FocusZone = 0

    End Sub

    ''' <summary>
    ''' The lists are sorted largest first. Zooming in is disabled at the last, smallest entry and
    ''' zooming out at the first, largest one.
    ''' </summary>
    Private Sub CheckZoomButtons()
        DirectCast(Parent.Parent, frmMain).btnTempWriterZoomInX.Enabled = Not (m_TimeScaleList.Last = clsMain.Base.SystemSettings.TempWriterScaleTimeSec)
        DirectCast(Parent.Parent, frmMain).btnTempWriterZoomOutX.Enabled = Not (m_TimeScaleList.First = clsMain.Base.SystemSettings.TempWriterScaleTimeSec)
        DirectCast(Parent.Parent, frmMain).btnTempWriterZoomInY.Enabled = Not (m_TempScaleList.Last = clsMain.Base.SystemSettings.TempWriterScaleTemp)
        DirectCast(Parent.Parent, frmMain).btnTempWriterZoomOutY.Enabled = Not (m_TempScaleList.First = clsMain.Base.SystemSettings.TempWriterScaleTemp)

    End Sub
    ''' <summary>
    ''' Arrows are shown only when there are more than four zones and the view is not details. Left
    ''' is enabled when the first curve is past zone 1. Right is disabled once the last zone is
    ''' shown: with 8 zones and 6 curves, once the first curve is zone 3.
    ''' </summary>
    Private Sub CheckButtons()

        If m_Tool.Zones.Count <= 4 Or m_GraphicMode = eGraphicMode.gmDetails Then
            m_BtnLeft.Visible = False
            m_BtnRight.Visible = False
        Else
            m_BtnLeft.Visible = True
            m_BtnRight.Visible = True
            If m_FirstCurveZoneNo > 1 Then
                m_BtnLeft.Enabled = True
            Else
                m_BtnLeft.Enabled = False
            End If
            If m_FirstCurveZoneNo >= m_Tool.Zones.Count - m_MaxCurves + 1 Then
                m_BtnRight.Enabled = False
            Else
                m_BtnRight.Enabled = True
            End If
        End If

        ' All six zone buttons are hidden here. The next paint shows them again from the states
        ' that the following frame records.
        For I As Integer = 0 To 5
            m_BtnZone(I).Visible = False
        Next
        Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Curve colours are indexed like the zone buttons. In the details view, indices 0 to 2 pair
    ''' the actual, set point and rate-level curves with header labels of the same colour.
    ''' </summary>
    Private Sub CreateDrawingObjects()

        m_PenCurves(0) = New Pen(Color.Red, 2)
        m_PenCurves(1) = New Pen(Color.Green, 2)
        m_PenCurves(2) = New Pen(Color.Blue, 2)
        m_PenCurves(3) = New Pen(Color.Black, 2)
        m_PenCurves(4) = New Pen(Color.DarkOrange, 2)
        m_PenCurves(5) = New Pen(Color.Magenta, 2)

        m_BrushCurves(0) = New SolidBrush(Color.Red)
        m_BrushCurves(1) = New SolidBrush(Color.Green)
        m_BrushCurves(2) = New SolidBrush(Color.Blue)
        m_BrushCurves(3) = New SolidBrush(Color.Black)
        m_BrushCurves(4) = New SolidBrush(Color.DarkOrange)
        m_BrushCurves(5) = New SolidBrush(Color.Magenta)

        m_BruchAxis = New SolidBrush(Color.Black)

        m_PenXAxis = New Pen(Color.Black, 2)
        m_PenY1Axis = New Pen(Color.Black, 2)
        m_PenY2Axis = New Pen(Color.Blue, 2)

        m_BackBrush = New SolidBrush(Color.White)
        m_BrushY2Axis = New SolidBrush(Color.Blue)

        m_PenHelpLine = New Pen(Color.LightSeaGreen, 1)

    End Sub

    ''' <summary>
    ''' Entries are added largest first, which the zoom methods and CheckZoomButtons rely on.
    ''' </summary>
    Private Sub FillScaleList()
        m_TempScaleList.Add(800)
        m_TempScaleList.Add(500)
        m_TempScaleList.Add(200)
        m_TempScaleList.Add(100)
        m_TempScaleList.Add(50)
        m_TempScaleList.Add(20)
        m_TempScaleList.Add(10)
        m_TempScaleList.Add(5)

        m_TimeScaleList.Add(2 * 60 * 60)
        m_TimeScaleList.Add(1 * 60 * 60)
        m_TimeScaleList.Add(20 * 60)
        m_TimeScaleList.Add(10 * 60)
        m_TimeScaleList.Add(5 * 60)
        m_TimeScaleList.Add(2 * 60)
        m_TimeScaleList.Add(1 * 60)

        ' Snaps the stored time span to the first entry not above it, e.g. 900 s becomes 600 s. If
        ' no entry fits (below 60 s), FirstOrDefault returns 0 and the largest span, 7200 s, is
        ' used. Afterwards the setting is always a list member, so IndexOf finds it in the zoom
        ' methods.
        Dim N As Integer = m_TimeScaleList.FirstOrDefault(Function(x) x <= clsMain.Base.SystemSettings.TempWriterScaleTimeSec)
        If N = 0 Then N = m_TimeScaleList(0)
        If N <> clsMain.Base.SystemSettings.TempWriterScaleTimeSec Then
            clsMain.Base.SystemSettings.TempWriterScaleTimeSec = N
        End If

        ' The same snapping for the temperature span: 300 becomes 200, and 3 falls back to 800.
        N = m_TempScaleList.FirstOrDefault(Function(x) x <= clsMain.Base.SystemSettings.TempWriterScaleTemp)
        If N = 0 Then N = m_TempScaleList(0)
        If N <> clsMain.Base.SystemSettings.TempWriterScaleTemp Then
            clsMain.Base.SystemSettings.TempWriterScaleTemp = N
        End If
    End Sub

    ''' <summary>
    ''' Moving to the next index picks a smaller span, so the Y range narrows. At the last entry
    ''' nothing changes, but the buttons and label are still refreshed.
    ''' </summary>
    Public Sub YZoomIn()
        Dim Index As Integer = m_TempScaleList.IndexOf(clsMain.Base.SystemSettings.TempWriterScaleTemp)
        If Index + 1 < m_TempScaleList.Count Then
            clsMain.Base.SystemSettings.TempWriterScaleTemp = m_TempScaleList(Index + 1)
            Invalidate()
        End If
        CheckZoomButtons()
        DirectCast(Parent.Parent, frmMain).labTempYRange.Text = clsMain.Base.SystemSettings.TempWriterScaleTemp.ToString & "C°"
    End Sub

    ''' <summary>
    ''' Moving to the previous index picks a larger span.
    ''' </summary>
    Public Sub YZoomOut()
        Dim Index As Integer = m_TempScaleList.IndexOf(clsMain.Base.SystemSettings.TempWriterScaleTemp)
        If Index - 1 >= 0 Then
            clsMain.Base.SystemSettings.TempWriterScaleTemp = m_TempScaleList(Index - 1)
            Invalidate()
        End If
        CheckZoomButtons()
        DirectCast(Parent.Parent, frmMain).labTempYRange.Text = clsMain.Base.SystemSettings.TempWriterScaleTemp.ToString & "C°"
    End Sub

    ''' <summary>
    ''' Changes the time span and then rebuilds the scroll bar, which also jumps back to the most
    ''' recent window.
    ''' </summary>
    Public Sub XZoomIn()
        Dim Index As Integer = m_TimeScaleList.IndexOf(clsMain.Base.SystemSettings.TempWriterScaleTimeSec)
        If Index + 1 < m_TimeScaleList.Count Then
            clsMain.Base.SystemSettings.TempWriterScaleTimeSec = m_TimeScaleList(Index + 1)
        End If
        CheckZoomButtons()
        ChangeScrollBar()
    End Sub

    Public Sub XZoomOut()
        Dim Index As Integer = m_TimeScaleList.IndexOf(clsMain.Base.SystemSettings.TempWriterScaleTimeSec)
        If Index - 1 >= 0 Then
            clsMain.Base.SystemSettings.TempWriterScaleTimeSec = m_TimeScaleList(Index - 1)
        End If
        CheckZoomButtons()
        ChangeScrollBar()
    End Sub

    ''' <summary>
    ''' Switches only between focus and details; in the multi-zone view the call changes nothing but
    ''' still refreshes buttons and repaints.
    ''' </summary>
    Public Sub ToggleDetails()
        If m_GraphicMode = eGraphicMode.gmFocus Then
            m_GraphicMode = eGraphicMode.gmDetails
            DirectCast(Parent.Parent, frmMain).btnTempWriterDetails.Text = clsMain.Base.Language.GetText("btnOverview", "Übersicht")
        ElseIf m_GraphicMode = eGraphicMode.gmDetails Then
            m_GraphicMode = eGraphicMode.gmFocus
            DirectCast(Parent.Parent, frmMain).btnTempWriterDetails.Text = clsMain.Base.Language.GetText("btnDetails", "Details")
        End If
        ToggleButtons()
        CheckButtons()
        Invalidate()
    End Sub

    ''' <summary>
    ''' The range 0..3599 covers the 3600 seconds of storage. The visible window, LargeChange, is
    ''' half the selected span, and SmallChange is a tenth of it. For 600 s: LargeChange 300,
    ''' SmallChange 60, Value 3599-300+1 = 3300, so the window shows seconds 3300 to 3599, the right
    ''' end of the range.
    ''' </summary>
    Public Sub ChangeScrollBar()
        With m_TimeScrollBar
            .Minimum = 0
            .Maximum = 3599
            .LargeChange = clsMain.Base.SystemSettings.TempWriterScaleTimeSec / 2
            .SmallChange = clsMain.Base.SystemSettings.TempWriterScaleTimeSec / 10
            .Value = .Maximum - .LargeChange + 1
        End With
        Invalidate()
    End Sub

    ''' <summary>
    ''' Converts a y counted upward from the bottom edge into a screen y counted downward, using the
    ''' captured client height.
    ''' </summary>
    Private Function GetScreenPoint(x As Integer, y As Integer) As Point
        GetScreenPoint = New Point(x, ClientRectangleCopy.Height - y)
    End Function

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' Taps within 80 px of the top (twice the top border) are left to the header and buttons;
        ' lower taps in the details view report the focused zone.
        If e.Y > m_BorderTop * 2 Then
            If m_GraphicMode = eGraphicMode.gmDetails Then
                RaiseEvent ZoneClick(m_Tool.GetZoneByNo(m_FocusZone), SellatorBase.eColumnType.ctTempActualValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scroll seconds are mirrored onto storage indices, so second 3599 reads index 0 and second
    ''' 3300 reads index 299.
    ''' </summary>
    Private Function GetLongAdaptedTermStorageValue(ByRef CurveZone As Zone, ValueTyp As SellatorBase.eLongTermEntryTyp, SecondIdx As Integer) As Double
        Return CurveZone.GetLongTermStorageValue(ValueTyp, 3599 - SecondIdx)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not m_Tool Is Nothing Then

            ' The buffer is created only once, so it keeps the size the control had at its first
            ' paint with a tool.
            If m_Buffer Is Nothing Then
                m_Buffer = New Bitmap(Me.Width, Me.Height)
                ClientRectangleCopy = ClientRectangle
            End If

            ' Zone-button states recorded by the draw thread are applied here on the UI thread,
            ' and only where they differ.
            For I As Integer = 0 To 5
                If m_BtnZone(I).Visible <> m_CopyBtnVisible(I) Then m_BtnZone(I).Visible = m_CopyBtnVisible(I)
                If m_BtnZone(I).Enabled <> m_CopyBtnEnable(I) Then m_BtnZone(I).Enabled = m_CopyBtnEnable(I)
                If m_BtnZone(I).Text <> m_CopyBtnName(I) Then m_BtnZone(I).Text = m_CopyBtnName(I)
            Next


            ' The scroll bar is read on the UI thread and left for the draw thread to take at its
            ' next frame.
            SyncLock m_Lock
                m_PreCopyTimeScollBarValue = m_TimeScrollBar.Value
                m_PreCopyTimeScollBarLargeChange = m_TimeScrollBar.LargeChange
            End SyncLock

            SyncLock m_Lock
                ' When a finished frame is waiting, it is shown and the flag is cleared, which
                ' lets the thread draw the next frame. Otherwise the flag is set, so the thread
                ' stays idle and the next paint shows the buffer as it stands and clears the flag.
                If DrawingDone Then
                    MyBase.OnPaint(e)
                    e.Graphics.DrawImage(m_Buffer, 0, 0)
                    DrawingDone = False
                Else
                    DrawingDone = True
                End If
            End SyncLock
        End If
    End Sub


    ''' <summary>
    ''' Waits until OnPaint has created the buffer, then keeps retrying Graphics.FromImage until it
    ''' succeeds; the one Graphics is reused for every frame.
    ''' </summary>
    Private Sub DrawThreadMethod()

        While m_Buffer Is Nothing
            Thread.Sleep(10)
        End While
        Dim g As Graphics
        While g Is Nothing
            Try
                g = Graphics.FromImage(m_Buffer)
            Catch ex As Exception

            End Try
        End While
        Do
            If Not DrawingDone Then

                ' Take the scroll position captured by the last OnPaint, so each frame is drawn
                ' from one consistent value and window width. The frame is drawn under m_Lock, so
                ' OnPaint never copies a half-drawn buffer and a tap never changes the view mode
                ' and focus zone in the middle of a frame.
                SyncLock m_Lock
                    m_CopyTimeScollBarValue = m_PreCopyTimeScollBarValue
                    m_CopyTimeScollBarLargeChange = m_PreCopyTimeScollBarLargeChange

                    PaintGraph(g, ClientRectangleCopy)

                    DrawingDone = True
                End SyncLock

                ' Requests another paint after every frame, marshalled to the UI thread, so the
                ' handshake keeps running.
                InitFullRedraw()

            End If
            ' Polls every 10 ms; while a frame is waiting to be shown, the loop only sleeps.
            Thread.Sleep(10)
        Loop

    End Sub
    Private Sub InitFullRedraw()
        If InvokeRequired Then
            BeginInvoke(New Action(AddressOf Invalidate))
        Else
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Empty so no background erase runs before the buffer is copied; PaintGraph fills the whole
    ''' rectangle white itself.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Draws 2-pixel dashes every 6 pixels, either along Y1 when the line is horizontal or down X1
    ''' with the ends put in order. Dashes stop 3 pixels short of the end: 60 to 760 gives dashes at
    ''' 60, 66, … 756.
    ''' </summary>
    Private Sub DrawDottedLine(X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, Pen As Pen, g As Graphics)
        Dim i As Integer
        Dim DotSize As Integer = 3
        If Y1 = Y2 Then
            For i = X1 To X2 - DotSize Step DotSize * 2
                g.DrawLine(Pen, i, Y1, i + 1, Y1)
            Next
        Else
            Dim Yo As Integer = Y1
            Dim Yu As Integer = Y2
            If Yo > Yu Then
                Yo = Y2 : Yu = Y1
            End If
            For i = Yo To Yu - DotSize Step DotSize * 2
                g.DrawLine(Pen, X1, i, X1, i + 1)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Lets outside code run the same paint logic with its own PaintEventArgs.
    ''' </summary>
    Public Sub MyPaint(e As PaintEventArgs)
        OnPaint(e)
    End Sub

    ''' <summary>
    ''' Runs on the draw thread under m_Lock. It computes the temperature range, draws the axes,
    ''' grid and labels, then draws the curves for the current view. It reads the scroll values
    ''' copied at the start of the frame, not the scroll bar itself.
    ''' </summary>
    Private Sub PaintGraph(g As Graphics, cr As Rectangle)

        Try
            ' Keeps the control and m_WriterSize at the parent's size on every frame; any
            ' exception from this is ignored.
            Size = Parent.Size
            m_WriterSize = Parent.Size
        Catch ex As Exception

        End Try

        Dim TickC As Integer = Environment.TickCount

        Dim ScrollbarValue As Integer
        Dim ControlRange As Integer
        Dim DevideCount As Integer = 0

        ' The window runs from the scroll value over LargeChange seconds: value 3300 and width 300
        ' give seconds 3300 to 3599.
        Dim GraphicStartSecond As Integer = m_CopyTimeScollBarValue
        Dim GraphicEndSecond As Integer = m_CopyTimeScollBarValue + m_CopyTimeScollBarLargeChange - 1

        Dim MinTemp As Double = Double.NaN
        Dim MaxTemp As Double = 0
        Dim P As Point
        Dim lP As Point
        Dim LastPC As Point

        Dim CalculatedAxisDistance As Double

        Dim ValueTemp As Double
        Dim AuxTemp As Double

        
        CalculateTempBounds(MinTemp, MaxTemp, GraphicStartSecond, GraphicEndSecond)

        g.FillRectangle(m_BackBrush, cr)

        ' The X axis runs 50 px above the bottom, from x = 60 to 40 px short of the right edge, so
        ' XWidth = width − 100.
        P = GetScreenPoint(m_AxisLeftStart.X, m_AxisLeftStart.Y)
        LastPC = GetScreenPoint(ClientRectangleCopy.Width - m_BorderRight, m_AxisLeftStart.Y)
        g.DrawLine(m_PenXAxis, P.X, P.Y, LastPC.X, LastPC.Y)
        Dim XWidth As Integer = LastPC.X - P.X

        ' The Y axis goes up to 40 px below the top. At a height of 480 it ends at screen y 90, so
        ' YHeight = 430 − 90 = 340.
        P = GetScreenPoint(m_AxisLeftStart.X, m_AxisLeftStart.Y)
        LastPC = GetScreenPoint(m_AxisLeftStart.X, ClientRectangleCopy.Height - m_AxisLeftStart.Y - m_BorderTop)
        g.DrawLine(m_PenY1Axis, P.X, P.Y, LastPC.X, LastPC.Y)
        Dim YHeight As Integer = P.Y - LastPC.Y

        ' Eleven vertical grid lines at tenths of XWidth, each labelled with how far it lies from
        ' the end of the 3600-second range.
        For TimeDev As Integer = 0 To 10
            Dim CurrentXPosInPixel As Integer = (XWidth / 10) * TimeDev
            ControlRange = m_CopyTimeScollBarLargeChange / 10

            P = GetScreenPoint(m_AxisLeftStart.X + CurrentXPosInPixel, m_AxisLeftStart.Y)
            LastPC = GetScreenPoint(m_AxisLeftStart.X + CurrentXPosInPixel, ClientRectangleCopy.Height - m_AxisLeftStart.Y - m_BorderTop)
            DrawDottedLine(P.X, P.Y, LastPC.X, LastPC.Y, m_PenHelpLine, g)

            ' With value 3300 and width 300, ControlRange is 30, so the labels run from 300 s ("5′
            ' ") at the left down to 0 at the right. Zero minutes or zero seconds are left out,
            ' and 0 gives an empty label.
            Dim Timer As Integer = 3600 - m_CopyTimeScollBarValue - (TimeDev * ControlRange)
            Dim Minutes As Integer = Math.Floor(Timer / 60)
            Dim Seconds As Integer = Math.Floor(Timer Mod 60)
            Dim Label As String = ""

            If Minutes > 0 Then
                Label &= Minutes.ToString("##′ ")
            End If
            If Seconds > 0 Then
                Label &= Seconds.ToString("#0″")
            End If

            Dim FontSize As SizeF = g.MeasureString(Label, m_FontAxis)
            g.DrawString(Label, m_FontAxis, m_BruchAxis, P.X - FontSize.Width + 1, P.Y + 4)
        Next

        ' Grid step for the range found by CalculateTempBounds; every view except focus computes
        ' it again below.
        CalculatedAxisDistance = CalculateBestAuxDistance(MinTemp, MaxTemp, 10)

        Select Case m_GraphicMode
            ' The multi-zone and details views always start the scale at 0. The step is the
            ' rounded range divided by ten: a maximum of 240 gives 50, so labels run 0, 50, … 450
            ' and the plot top is 500.
            Case eGraphicMode.gmMultiZone, eGraphicMode.gmDetails
                MinTemp = 0
                CalculatedAxisDistance = CalculateBestAuxDistance(MinTemp, MaxTemp, 10)

                For I As Integer = 0 To 9
                    ' The bottom label is MinTemp rounded down to a whole step, then one step per
                    ' line; only ten lines are drawn, so the top edge gets no label.
                    AuxTemp = MinTemp - (MinTemp Mod CalculatedAxisDistance) + (I * CalculatedAxisDistance)
                    Dim CurrentYPosInPixel As Integer = (YHeight / 10) * I
                    P = GetScreenPoint(m_AxisLeftStart.X, m_AxisLeftStart.Y + CurrentYPosInPixel)
                    LastPC = GetScreenPoint(ClientRectangleCopy.Width - m_BorderRight, m_AxisLeftStart.Y + CurrentYPosInPixel)
                    DrawDottedLine(P.X, P.Y, LastPC.X, LastPC.Y, m_PenHelpLine, g)
                    Dim FontSize As SizeF = g.MeasureString(AuxTemp.ToString, m_FontAxis)
                    g.DrawString(AuxTemp.ToString, m_FontAxis, m_BruchAxis, P.X - FontSize.Width - 1, P.Y - 4)
                Next

                ' In the details view of a regulated zone, the right edge gets 10..90 labels for
                ' the rate level in percent, placed at hundredths of YHeight to match the
                ' rate-level curve.
                If m_GraphicMode = eGraphicMode.gmDetails AndAlso m_Tool.GetZoneByNo(m_FocusZone).ZoneTyp <> SellatorBase.eZoneTyp.ztMonitoring Then
                    For I As Integer = 10 To 90 Step 10
                        Dim CurrentYPosInPixel As Integer = (YHeight / 100) * I
                        P = GetScreenPoint(ClientRectangleCopy.Width - m_BorderRight, m_AxisLeftStart.Y + CurrentYPosInPixel)
                        LastPC = GetScreenPoint(ClientRectangleCopy.Width - m_BorderRight, m_AxisLeftStart.Y + CurrentYPosInPixel)
                        Dim FontSize As SizeF = g.MeasureString(I.ToString, m_FontAxis)
                        g.DrawString(I.ToString, m_FontAxis, m_BrushY2Axis, P.X + FontSize.Width / 2, P.Y - 4)
                    Next
                End If


            ' In the focus view the step is a tenth of the selected span, e.g. 50 gives 5. With
            ' MinTemp 75 the labels run 75, 80, … 120 and the plot top is 125.
            Case eGraphicMode.gmFocus
                CalculatedAxisDistance = clsMain.Base.SystemSettings.TempWriterScaleTemp / 10

                For I As Integer = 0 To 9
                    AuxTemp = MinTemp - (MinTemp Mod CalculatedAxisDistance) + (I * CalculatedAxisDistance)
                    Dim CurrentYPosInPixel As Integer = (YHeight / 10) * I
                    P = GetScreenPoint(m_AxisLeftStart.X, m_AxisLeftStart.Y + CurrentYPosInPixel)
                    LastPC = GetScreenPoint(ClientRectangleCopy.Width - m_BorderRight, m_AxisLeftStart.Y + CurrentYPosInPixel)
                    DrawDottedLine(P.X, P.Y, LastPC.X, LastPC.Y, m_PenHelpLine, g)
                    Dim FontSize As SizeF = g.MeasureString(AuxTemp.ToString, m_FontAxis)
                    g.DrawString(AuxTemp.ToString, m_FontAxis, m_BruchAxis, P.X - FontSize.Width - 1, P.Y - 4)
                Next
        End Select


        Dim TempPoints As List(Of Point)
        TempPoints = New List(Of Point)

        ' Multi-zone and focus views draw one curve per shown zone, numbered from
        ' m_FirstCurveZoneNo.
        If m_GraphicMode = eGraphicMode.gmMultiZone Or m_GraphicMode = eGraphicMode.gmFocus Then
            For Curve As Integer = 0 To m_MaxCurves - 1
                TempPoints.Clear()

                Dim CurveZone As Zone = m_Tool.GetZoneByNo(m_FirstCurveZoneNo + Curve)
                ' Records the button text and state for OnPaint to apply; buttons of inactive
                ' zones stay visible but disabled.
                m_CopyBtnName(Curve) = CurveZone.No.ToString
                m_CopyBtnEnable(Curve) = CurveZone.isActiv
                m_CopyBtnVisible(Curve) = True

                If CurveZone.isActiv Then

                    ' A 44 px legend stroke sits under each zone button, 3 px right of the
                    ' button's left edge, at y = 58, scaled by the global factors.
                    P = New Point(m_AxisLeftStart.X + 53 + m_ButtonStepSpace * (Curve + 1) + 60 * Curve, m_BorderTop / 2 + 38)
                    LastPC = New Point(P.X + 44, m_BorderTop / 2 + 38)
                    ' This comparison reduces to m_FirstCurveZoneNo + Curve = m_FocusZone, which
                    ' marks the focused zone: 10 px legend and 3 px curve, against 1 px curves for
                    ' the other zones in the focus view.
                    If m_GraphicMode = eGraphicMode.gmFocus And Curve + 1 = m_FocusZone - m_FirstCurveZoneNo + 1 Then
                        m_PenCurves(Curve).Width = 10
                    Else
                        m_PenCurves(Curve).Width = 2
                    End If
                    g.DrawLine(m_PenCurves(Curve), CInt(P.X * clsMain.GlobalScale.Width), CInt(P.Y * clsMain.GlobalScale.Height), CInt(LastPC.X * clsMain.GlobalScale.Width), CInt(LastPC.Y * clsMain.GlobalScale.Height))

                    If m_GraphicMode = eGraphicMode.gmFocus Then
                        If Curve + 1 = m_FocusZone - m_FirstCurveZoneNo + 1 Then
                            m_PenCurves(Curve).Width = 3
                        Else
                            m_PenCurves(Curve).Width = 1
                        End If
                    Else
                        m_PenCurves(Curve).Width = 2
                    End If

                    Dim LastXPos As Double = Double.NaN
                    Dim LastYPos As Double = Double.NaN
                    Dim OldVisible As Boolean = False

                    ' Starting one second before the window gives a point at XPos 0, so the curve
                    ' reaches the left axis.
                    For Second As Integer = Math.Max(GraphicStartSecond - 1, 0) To GraphicEndSecond

                        Dim T1 As Double = GetLongAdaptedTermStorageValue(CurveZone, SellatorBase.eLongTermEntryTyp.TempActual, Second)

                        ' NaN and values of 0 or below count as gaps; they clear the previous
                        ' point and visibility.
                        If Not Double.IsNaN(T1) AndAlso T1 > 0 Then

                            ' The vertical scale maps Tref..Tref+10 steps onto 0..YHeight, the
                            ' same range the grid labels cover.
                            Dim Tref As Double = MinTemp - (MinTemp Mod CalculatedAxisDistance)
                            Dim T3 As Double = MinTemp - (MinTemp Mod CalculatedAxisDistance) + (10 * CalculatedAxisDistance)
                            Dim TDist As Double = (T3 - Tref)

                            If TDist <> 0 Then
                                ' With XWidth 700 and width 300 each second is 2.33 px. The first
                                ' second of the window lands at 2 px and the last at 700; the
                                ' result is rounded to Integer.
                                Dim XPos As Integer = (XWidth / m_CopyTimeScollBarLargeChange) * (Second - GraphicStartSecond + 1)
                                Dim YPos As Integer = (YHeight * (T1 - Tref)) / TDist
                                ' A point counts as visible only inside the plot rectangle, both
                                ' edges included.
                                Dim NewVisible As Boolean = (YPos >= 0 And YPos <= YHeight And XPos >= 0 And XPos <= XWidth)
                                ' A segment is kept when either end is inside the plot, and
                                ' MoveToBounds moves the outside end along the segment onto the
                                ' top or bottom edge. The first point after a gap only seeds
                                ' LastXPos and LastYPos.
                                If Not (Double.IsNaN(LastXPos) Or Double.IsNaN(LastYPos) Or Double.IsNaN(XPos) Or Double.IsNaN(YPos)) AndAlso (NewVisible Or OldVisible) Then
                                    If Not NewVisible Then MoveToBounds(XPos, YPos, LastXPos, LastYPos, YHeight, True)
                                    If Not OldVisible Then MoveToBounds(XPos, YPos, LastXPos, LastYPos, YHeight, False)

                                    P = GetScreenPoint(m_AxisLeftStart.X + XPos, m_AxisLeftStart.Y + YPos)
                                    TempPoints.Add(P)

                                End If

                                OldVisible = NewVisible
                                LastXPos = XPos
                                LastYPos = YPos
                            End If

                        Else
                            LastXPos = Double.NaN
                            LastYPos = Double.NaN
                            OldVisible = False
                        End If
                    Next

                    ' Counts seconds of span per pixel of width. Above 1 the points are averaged
                    ' in groups of that size: span 7200 at XWidth 700 gives groups of 10. Point 0
                    ' is emitted alone, then each group of 10 as one average; points after the
                    ' last full group are not emitted.
                    Dim DrawPartsCount As Integer = clsMain.Base.SystemSettings.TempWriterScaleTimeSec \ XWidth
                    Dim MyCount As Integer = 0

                    If DrawPartsCount > 1 Then

                        Dim TempPointsToPaint As New List(Of Point)
                        Dim SumX As Integer = 0
                        Dim SumY As Integer = 0
                        For II As Integer = 0 To TempPoints.Count - 1
                            SumX += TempPoints(II).X
                            SumY += TempPoints(II).Y
                            MyCount += 1
                            If II Mod DrawPartsCount = 0 Then
                                TempPointsToPaint.Add(New Point(SumX \ MyCount, SumY \ MyCount))
                                SumX = 0
                                SumY = 0
                                MyCount = 0
                            End If
                        Next

                        If TempPointsToPaint.Count > 0 Then
                            Try
                                ' DrawLines needs at least two points; the exception it throws for
                                ' one is swallowed, so nothing is drawn for that curve.
                                g.DrawLines(m_PenCurves(Curve), TempPointsToPaint.ToArray)
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        If TempPoints.Count > 0 Then
                            Try
                                g.DrawLines(m_PenCurves(Curve), TempPoints.ToArray)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                End If
            Next
        Else
            ' The details view records the zone buttons as hidden, so OnPaint hides them on the
            ' next paint.
            For Curve As Integer = 0 To m_MaxCurves - 1
                m_CopyBtnVisible(Curve) = False
            Next
            Dim CurveZone As Zone = m_Tool.GetZoneByNo(m_FocusZone)
            If CurveZone.isActiv Then
                ' The header splits the plot width into sixths: zone and caption, actual value,
                ' set point, and, for regulated zones, the rate level, each with a name row and a
                ' value row.
                Dim Diff As Integer = m_WriterSize.Width - m_AxisLeftStart.X - m_BorderRight
                g.DrawString(clsMain.Base.Language.GetText("labGraphicZone", "Zone:") & " " & CurveZone.No.ToString, m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 0, m_BorderTop / 2)
                g.DrawString(CurveZone.Caption, m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 0, m_BorderTop + 5)

                g.DrawString(clsMain.Base.Language.GetText("colTempActual", "T-ist") & " [" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontMenu, m_BrushCurves(0), m_AxisLeftStart.X + (Diff / 6) * 1, m_BorderTop / 2)
                ' The actual value reads "---" while the zone reports a sensor error.
                If Not CurveZone.hasSensorError Then
                    g.DrawString(CurveZone.TempActualValueDisplay.ToString("##0"), m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 1, m_BorderTop + 5)
                Else
                    g.DrawString("---", m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 1, m_BorderTop + 5)
                End If

                g.DrawString(clsMain.Base.Language.GetText("colTempSetPoint", "T-soll") & " [" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontMenu, m_BrushCurves(1), m_AxisLeftStart.X + (Diff / 6) * 2, m_BorderTop / 2)
                g.DrawString(CurveZone.TempSetPointDisplay.ToString(), m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 2, m_BorderTop + 5)

                If CurveZone.ZoneTyp <> SellatorBase.eZoneTyp.ztMonitoring Then
                    g.DrawString(clsMain.Base.Language.GetText("colRateLevel", "Y") & " [%]", m_FontMenu, m_BrushCurves(2), m_AxisLeftStart.X + (Diff / 6) * 3, m_BorderTop / 2)
                    g.DrawString(CurveZone.RateLevelActual.ToString, m_FontMenu, m_BruchAxis, m_AxisLeftStart.X + (Diff / 6) * 3, m_BorderTop + 5)
                End If

                ' Draws three series with pens 0 to 2, matching the header colours; monitoring
                ' zones skip the third, as their header has no rate-level column.
                For LT As Integer = 0 To 2
                    If CurveZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring And LT = 2 Then
                        Continue For
                    End If
                    Dim LTEntry As SellatorBase.eLongTermEntryTyp = LT
                    Dim LastXPos As Double = Double.NaN
                    Dim LastYPos As Double = Double.NaN

                    For Second As Integer = Math.Max(GraphicStartSecond - 1, 0) To GraphicEndSecond
                        Dim Temp As Double = GetLongAdaptedTermStorageValue(CurveZone, LTEntry, Second)

                        Dim Tref As Double = MinTemp - (MinTemp Mod CalculatedAxisDistance)
                        Dim T3 As Double = MinTemp - (MinTemp Mod CalculatedAxisDistance) + (10 * CalculatedAxisDistance)
                        Dim TDist As Double = (T3 - Tref)

                        ' In this view, NaN is the only gap; values at or below zero are still
                        ' drawn.
                        If TDist <> 0 And Not Double.IsNaN(Temp) Then
                            Dim XPos As Integer = (XWidth / m_CopyTimeScollBarLargeChange) * (Second - GraphicStartSecond + 1)
                            Dim YPos As Integer = 0

                            Select Case LTEntry
                                Case SellatorBase.eLongTermEntryTyp.TempActual, SellatorBase.eLongTermEntryTyp.TempSetPoint
                                    ' Temperatures use the grid scale, while the rate level is
                                    ' mapped from 0..100 percent onto the full plot height.
                                    YPos = (YHeight * (Temp - Tref)) / TDist
                                Case SellatorBase.eLongTermEntryTyp.RateLevelActual
                                    YPos = (YHeight / 100) * Temp
                            End Select

                            ' The first sample after a gap starts from itself, so its line has
                            ' zero length and the series resumes from the next sample.
                            If Double.IsNaN(LastXPos) Then
                                LastXPos = XPos
                            End If
                            If Double.IsNaN(LastYPos) Then
                                LastYPos = YPos
                            End If

                            m_PenCurves(LT).Width = 2
                            P = GetScreenPoint(m_AxisLeftStart.X + LastXPos, m_AxisLeftStart.Y + LastYPos)
                            lP = GetScreenPoint(m_AxisLeftStart.X + XPos, m_AxisLeftStart.Y + YPos)
                            g.DrawLine(m_PenCurves(LT), P.X, P.Y, lP.X, lP.Y)
                            LastXPos = XPos
                            LastYPos = YPos
                        Else
                            LastXPos = Double.NaN
                            LastYPos = Double.NaN
                        End If

                    Next

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Divides the range into auxLineCount parts and rounds each part up to 0.5, 1, 2, 5, 10, 20,
    ''' 50 or 100. A range of 0 to 240 in ten parts gives 24, which becomes 50. The Double arguments
    ''' are converted to Integer when passed.
    ''' </summary>
    Private Function CalculateBestAuxDistance(minTemp As Integer, maxTemp As Integer, auxLineCount As Integer) As Double

        Dim d As Double = CDbl(maxTemp - minTemp) / (auxLineCount)
        Select Case d
            Case Is <= 0.5
                Return 0.5
            Case Is <= 1
                Return 1
            Case Is <= 2
                Return 2
            Case Is <= 5
                Return 5
            Case Is <= 10
                Return 10
            Case Is <= 20
                Return 20
            Case Is <= 50
                Return 50
            Case Else
                Return 100
        End Select
    End Function

    ''' <summary>
    ''' Moves one end of the segment along its line onto Y = 0 or Y = Y_Range. With the last point
    ''' at (100, 300), the new one at (110, 360) and Y_Range 340: slope 6, intercept −300, so X
    ''' becomes 640/6 ≈ 106.7, rounded to 107, and Y becomes 340.
    ''' </summary>
    Private Sub MoveToBounds(ByRef X As Integer, ByRef Y As Integer, ByRef X_Last As Integer, ByRef Y_Last As Integer, Y_Range As Integer, MoveFirstPoint As Boolean)
        Dim YMax As Integer = Y_Range
        Dim m As Double
        Dim t As Double

        ' Integer ends with equal X form a vertical segment with no finite slope, so they are left
        ' unchanged.
        If Math.Abs(X - X_Last) < 0.1 Then Exit Sub

        m = (Y - Y_Last) / (X - X_Last)
        t = Y - m * X

        If MoveFirstPoint Then
            If Y < 0 Then
                X = (0 - t) / m
                Y = 0
            ElseIf Y > YMax Then
                X = (YMax - t) / m
                Y = YMax
            End If
        Else
            If Y_Last < 0 Then
                X_Last = (0 - t) / m
                Y_Last = 0
            ElseIf Y_Last > YMax Then
                X_Last = (YMax - t) / m
                Y_Last = YMax
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts the minimum at the tool's maximum temperature and the maximum at 0. Samples then
    ''' widen them, and NaN samples fail every comparison, so they are skipped.
    ''' </summary>
    Private Sub CalculateTempBounds(ByRef MinTemp As Double, ByRef MaxTemp As Double, GraphicStartSecond As Integer, GraphicEndSecond As Integer)

        MinTemp = m_Tool.MaxTemp
        MaxTemp = 0

        Select Case m_GraphicMode
            Case eGraphicMode.gmMultiZone
                For Curve As Integer = 0 To m_MaxCurves - 1
                    Dim CurveZone As Zone = m_Tool.GetZoneByNo(m_FirstCurveZoneNo + Curve)
                    If CurveZone.isActiv Then
                        For Second As Integer = GraphicStartSecond To GraphicEndSecond
                            Dim Temp As Double = GetLongAdaptedTermStorageValue(CurveZone, SellatorBase.eLongTermEntryTyp.TempActual, Second)
                            If Temp > MaxTemp Then MaxTemp = Temp
                            If Temp < MinTemp Then MinTemp = Temp
                        Next
                    End If
                Next
            Case eGraphicMode.gmFocus
                ' The focus view centres on the single value at the end of the window.
                Dim Temp As Double = GetLongAdaptedTermStorageValue(m_Tool.GetZoneByNo(m_FocusZone), SellatorBase.eLongTermEntryTyp.TempActual, GraphicEndSecond)
                MinTemp = Temp
                MaxTemp = Temp
            Case eGraphicMode.gmDetails
                MinTemp = 0

                Dim CurveZone As Zone = m_Tool.GetZoneByNo(m_FocusZone)
                If CurveZone.isActiv Then
                    Dim Second As Integer
                    Dim Temp As Double
                    For Second = GraphicStartSecond To GraphicEndSecond
                        Temp = GetLongAdaptedTermStorageValue(CurveZone, SellatorBase.eLongTermEntryTyp.TempActual, Second)
                        If Temp > MaxTemp Then MaxTemp = Temp
                        Temp = GetLongAdaptedTermStorageValue(CurveZone, SellatorBase.eLongTermEntryTyp.TempSetPoint, Second)
                        If Temp > MaxTemp Then MaxTemp = Temp
                    Next
                Else
                    MaxTemp = m_Tool.MaxTemp
                End If
        End Select

        ' A maximum of 0, negative, NaN or above the tool limit is replaced by the tool limit.
        If MaxTemp = 0 Or MaxTemp > m_Tool.MaxTemp Or MaxTemp < 0 Or Double.IsNaN(MaxTemp) Then
            MaxTemp = m_Tool.MaxTemp
        End If
        If Double.IsNaN(MinTemp) Then
            MinTemp = 0
        End If

        Dim MiddleTemp As Integer = (MaxTemp + MinTemp) / 2

        ' The multi-zone and details views add 20% headroom, rounded down to a multiple of 5 and
        ' capped at the tool limit: 203 becomes 243.6, then 240. A nonzero minimum shrinks to 80%
        ' the same way, floored at 0.
        Select Case m_GraphicMode
            Case eGraphicMode.gmMultiZone, eGraphicMode.gmDetails
                If MaxTemp <> m_Tool.MaxTemp Then
                    MaxTemp = MaxTemp * 1.2
                    MaxTemp -= MaxTemp Mod 5
                    If MaxTemp > m_Tool.MaxTemp Then MaxTemp = m_Tool.MaxTemp
                End If
                If MinTemp <> 0 Then
                    MinTemp = MinTemp * 0.8
                    MinTemp -= MinTemp Mod 5
                    If MinTemp < 0 Then MinTemp = 0
                End If
            ' The focus view centres the selected span on the value. If the bottom falls below
            ' zero, the window moves up: value 30 with span 100 gives −20..80, which becomes
            ' 0..100.
            Case eGraphicMode.gmFocus
                MinTemp = MiddleTemp - clsMain.Base.SystemSettings.TempWriterScaleTemp / 2
                MaxTemp = MiddleTemp + clsMain.Base.SystemSettings.TempWriterScaleTemp / 2
                If MinTemp < 0 Then
                    MaxTemp -= MinTemp
                    MinTemp = 0
                End If
        End Select

    End Sub

    Private Sub CreateControls()

        ' Without a size nothing is created; SetTool sets the size before calling this.
        If Not m_WriterSize.IsEmpty Then

            ' SCROLLBAR
            m_TimeScrollBar = New HScrollBar()
            With m_TimeScrollBar
                .Height = 25 * clsMain.GlobalScale.Height
                .Width = m_WriterSize.Width
                .Location = New Point(0, Size.Height - .Height)
                .SmallChange = 1
                .LargeChange = 1
                .Visible = True
                .Enabled = True
            End With
            Controls.Add(m_TimeScrollBar)
            AddHandler m_TimeScrollBar.ValueChanged, AddressOf ValueChanged

            ' BUTTON - LINKE PFEIL
            m_BtnLeft = New SellatorButton()
            With m_BtnLeft
                .ButtonType = SellatorButton.eButtonType.btTempWriterZoneLeft
                .Name = "LEFT"
                .Left = m_AxisLeftStart.X
                .Size = New Size(50, 50)
                .Top = m_BorderTop / 2
            End With
            AddHandler m_BtnLeft.Click, AddressOf HandleActions
            Controls.Add(m_BtnLeft)

            ' BUTTONS - ZONE
            m_ButtonRange = m_WriterSize.Width - m_AxisLeftStart.X - m_BorderRight - 100 - 360
            m_ButtonStepSpace = CInt(m_ButtonRange / 7)
            For I As Integer = 1 To 6
                m_BtnZone(I - 1) = New SellatorButton()
                With m_BtnZone(I - 1)
                    .ButtonType = SellatorButton.eButtonType.btTempWriterZone
                    ' HandleActions reads the zone index from the sixth character of this name, so
                    ' at most nine buttons can be told apart this way.
                    .Name = "ZONE_" & I.ToString
                    .Left = m_AxisLeftStart.X + 50 + (m_ButtonStepSpace * I) + (60 * (I - 1))
                    .Size = New Size(60, 29)
                    .Top = m_BorderTop / 2
                    .Text = I.ToString
                End With
                AddHandler m_BtnZone(I - 1).Click, AddressOf HandleActions
                Controls.Add(m_BtnZone(I - 1))
            Next

            ' BUTTON - RECHTE PFEIL
            m_BtnRight = New SellatorButton()
            With m_BtnRight
                .ButtonType = SellatorButton.eButtonType.btTempWriterZoneRight
                .Name = "RIGHT"
                .Left = m_WriterSize.Width - m_BorderRight - 50
                .Size = New Size(50, 50)
                .Top = m_BorderTop / 2
            End With
            AddHandler m_BtnRight.Click, AddressOf HandleActions
            Controls.Add((m_BtnRight))

        End If

    End Sub


    ''' <summary>
    ''' Ignores changes that come within 50 ms of the last one, then snaps the value down to a
    ''' multiple of SmallChange: 3325 with step 60 becomes 3300. The change raised by that
    ''' assignment falls inside the 50 ms and returns at once.
    ''' </summary>
    Private Sub ValueChanged(sender As Object, e As EventArgs)

        If Math.Abs((DateTime.Now - m_lastChange).TotalMilliseconds) < 50 Then Exit Sub
        m_lastChange = DateTime.Now

        Dim x As Integer
        If (m_TimeScrollBar.Value Mod m_TimeScrollBar.SmallChange) <> 0 Then
            x = m_TimeScrollBar.Value
            x = x Mod m_TimeScrollBar.SmallChange
            x = m_TimeScrollBar.Value - x
            m_TimeScrollBar.Value = x
        End If

    End Sub

    ''' <summary>
    ''' Buttons are told apart by the first four letters of their names: ZONE, LEFT and RIGH.
    ''' </summary>
    Private Sub HandleActions(sender As Object, e As EventArgs)
        Dim Pressed As String = (TryCast(sender, SellatorButton)).Name.ToUpperInvariant.Substring(0, 4)
        Dim Index As Integer

        Select Case Pressed
            Case "ZONE"
                Index = CInt((TryCast(sender, SellatorButton)).Name.Substring(5, 1)) - 1

                ' Tapping the focused zone's button again returns to the multi-zone view.
                If m_FirstCurveZoneNo + Index = m_FocusZone Then
                    ' ZONENFOKUS AUFHEBEN
                    SyncLock m_Lock
                        m_GraphicMode = eGraphicMode.gmMultiZone
                        m_FocusZone = 0
                    End SyncLock
                    ToggleButtons()
                ElseIf Index + 1 <= m_MaxCurves Then
                    ' FOKUS AUF ZONE
                    m_FocusZone = m_FirstCurveZoneNo + Index
                    If m_Tool.GetZoneByNo(m_FocusZone).isActiv AndAlso m_GraphicMode = eGraphicMode.gmMultiZone Then
                        m_GraphicMode = eGraphicMode.gmFocus
                        ToggleButtons()
                    End If
                End If
            Case "LEFT"
                ' Scrolling one zone left or right clamps the first curve to 1 .. zones − curves +
                ' 1 and clears any focus.
                m_FirstCurveZoneNo -= 1
                If m_FirstCurveZoneNo < 1 Then m_FirstCurveZoneNo = 1
                SyncLock m_Lock
                    m_GraphicMode = eGraphicMode.gmMultiZone
                    m_FocusZone = 0
                End SyncLock
            Case "RIGH"
                m_FirstCurveZoneNo += 1
                If m_FirstCurveZoneNo >= m_Tool.Zones.Count - m_MaxCurves + 1 Then
                    m_FirstCurveZoneNo = m_Tool.Zones.Count - m_MaxCurves + 1
                End If
                SyncLock m_Lock
                    m_GraphicMode = eGraphicMode.gmMultiZone
                    m_FocusZone = 0
                End SyncLock
        End Select

        CheckButtons()
        ToggleButtons()

        Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the details toggle and Y zoom controls on the parent's parent form for the view in
    ''' use; the Y-span label is filled only in the focus view.
    ''' </summary>
    Private Sub ToggleButtons()

        Select Case m_GraphicMode
            Case eGraphicMode.gmMultiZone
                DirectCast(Parent.Parent, frmMain).btnTempWriterDetails.Visible = False
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomOutY.Visible = False
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomInY.Visible = False
                DirectCast(Parent.Parent, frmMain).labTempYRange.Text = ""

            Case eGraphicMode.gmFocus
                DirectCast(Parent.Parent, frmMain).btnTempWriterDetails.Visible = True
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomOutY.Visible = True
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomInY.Visible = True
                DirectCast(Parent.Parent, frmMain).labTempYRange.Text = clsMain.Base.SystemSettings.TempWriterScaleTemp.ToString & "C°"

            Case eGraphicMode.gmDetails
                DirectCast(Parent.Parent, frmMain).btnTempWriterDetails.Visible = True
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomOutY.Visible = False
                DirectCast(Parent.Parent, frmMain).btnTempWriterZoomInY.Visible = False
                DirectCast(Parent.Parent, frmMain).labTempYRange.Text = ""

        End Select
    End Sub

    ''' <summary>
    ''' Bound through Handles on the WithEvents field and runs alongside the handler added in
    ''' CreateControls; it only requests a repaint.
    ''' </summary>
    Private Sub m_TimeScrollBar_ValueChanged(sender As Object, e As EventArgs) Handles m_TimeScrollBar.ValueChanged
        Invalidate()
    End Sub

    ''' <summary>
    ''' Time of the last accepted scroll change. It starts at DateTime.MinValue, so the first change
    ''' always passes the 50 ms check.
    ''' </summary>
    Private m_lastChange As DateTime
End Class
