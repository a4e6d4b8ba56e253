
''' <summary>
''' Draws a scrollable table of a tool's zones, one row per zone. Each row has six fixed columns on
''' the left and a horizontally scrolled block of further columns on the right, whose count depends
''' on the current user level. SetTool binds the zone list and sizes the scrollbars. After that,
''' SystemBeat drives repeated repaints whose toggle makes alarm and error cells blink, and Refresh
''' re-reads the user level before repainting. OnPaint renders into a reused off-screen bitmap,
''' asking the host through RequestIsColumnEditable whether each cell gets a yellow background.
''' OnMouseUp maps a click back to a zone and column with the same geometry and scroll offsets and
''' reports it as ZoneClick or HeaderClick.
''' </summary>
Public Class SellatorGrid
    Inherits Control

#Region "Eventhandlers / Events"

    ''' <summary>
    ''' Raised on mouse-up when the click's Y lies in the zone band. The zone comes from the clicked
    ''' visible row plus the vertical scroll offset, and ColumnType is -1 when the X hit no column.
    ''' </summary>
    Public Event ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As eColumnType)

    ''' <summary>
    ''' Raised on mouse-up for every click outside the zone band, including the header above the
    ''' divider line and the space below the last row. ColumnType follows the same X mapping as
    ''' ZoneClick and can be -1.
    ''' </summary>
    Public Event HeaderClick(ByVal ColumnType As eColumnType)

    ''' <summary>
    ''' Asked once per candidate cell on every paint. The grid passes isEditable in as False, so
    ''' without a handler no cell is ever shaded yellow; with several handlers the value left by the
    ''' last one counts.
    ''' </summary>
    Public Event RequestIsColumnEditable(ByVal ColumnType As eColumnType, ByVal CurrentZone As Zone, ByRef isEditable As Boolean)

#End Region


#Region "Variables"

#Region "Zones"


    ''' <summary>
    ''' Set only through SetTool. OnMouseUp reads its Zones collection directly, while painting uses
    ''' the reference kept in m_Zones.
    ''' </summary>
    Private m_Tool As Tool = Nothing
    ''' <summary>
    ''' SetTool has to run before the first paint or click, because OnPaint, DefineScrollbars and
    ''' OnMouseUp read Count with no check for Nothing.
    ''' </summary>
    Private m_Zones As Zones

    ''' <summary>
    ''' Flipped by each SystemBeat call. Paint code shows alarm colours and alternate texts only on
    ''' True beats, so each blink cycle spans two beats.
    ''' </summary>
    Private m_SystemBeatToggle As Boolean

#End Region


#Region "GDI-Objects"

    Private m_PenBlack As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Font sizes are multiplied by the global height scale once, when the field initialisers run
    ''' at construction.
    ''' </summary>
    Private m_FontHeaderDefault As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontHeaderBold As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Bold)

    Private m_FontGridDefault As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontGridBold As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Bold)

    Private m_BrushColorYellow As New SolidBrush(Color.Yellow)
    Private m_BrushColorRed As New SolidBrush(Color.Red)
    Private m_BrushColorWite As New SolidBrush(Color.White)
    Private m_BrushColorOrange As New SolidBrush(Color.Orange)
    Private m_BrushColorDarkOrange As New SolidBrush(Color.SaddleBrown)


    Private m_BrushBackground As New SolidBrush(Color.FromArgb(217, 217, 217))
    Private m_BrushBlack As New SolidBrush(Color.Black)

    ''' <summary>
    ''' Centre alignment means every DrawString X in OnPaint is the middle of a column, not its left
    ''' edge. OnMouseUp measures its ±30 hit ranges around the same centres.
    ''' </summary>
    Private m_StdStringFormat As StringFormat

#End Region

    ''' <summary>
    ''' Chooses between current (A) and power (W) figures in the first two right-hand columns. Its
    ''' setter only invalidates, because the column layout stays the same.
    ''' </summary>
    Private m_PowerDisplay As clsMain.ePowerDisplay = clsMain.ePowerDisplay.pdAmpere

    ''' <summary>
    ''' Number of right-hand column slots drawn at once. Together with m_RightColumnCount it sets
    ''' the column scrollbar range.
    ''' </summary>
    Private m_MaxVisibleRightColumns As Integer = 4

    Private m_RightColumnCount As Integer = 7
    Private Const CONSTRightColumnCount_Level1 As Integer = 7
    Private Const CONSTRightColumnCount_Level2 As Integer = 11
    Private Const CONSTRightColumnCount_Level3 As Integer = 12

    ''' <summary>
    ''' X centre of the first visible right-hand slot. Slot n sits at 340 + n * 55, so four slots
    ''' centre at 340, 395, 450 and 505.
    ''' </summary>
    Private m_FirstRightColumnStartX As Integer = 340
    Private m_RightColumnWidth As Integer = 55

    ''' <summary>
    ''' Centre X of the six fixed columns, indexed 0..5 in the same order as eColumnType values
    ''' 0..5; OnMouseUp relies on this when it casts the loop index to the enum. m_ColumnWidth gives
    ''' the width of each highlight rectangle centred there.
    ''' </summary>
    Private m_ColumnX() As Integer = {10, 40, 104, 180, 230, 280}
    Private m_ColumnWidth() As Integer = {30, 20, 99, 30, 30, 30}

    'anzahl der maximal sichtbaren Zonen
    Private m_MaxVisibleZonesBase As Integer = 16
    ''' <summary>
    ''' Working copy of the visible row count. It is reset from the base on each paint and halved in
    ''' double-line mode (16 becomes 8), and DefineScrollbars and OnMouseUp read the value left by
    ''' the last paint.
    ''' </summary>
    Private m_MaxVisibleZones As Integer = 16
    ''' <summary>
    ''' Row height of 21 times the height scale. m_RowHeight starts from it on every paint and
    ''' doubles in double-line mode.
    ''' </summary>
    Private ReadOnly CONSTRowHeightBase As Double = 21 * clsMain.GlobalScale.Height
    Private m_RowHeight As Double = 21 * clsMain.GlobalScale.Height

    ''' <summary>
    ''' Rows start 5 scaled units below the header divider drawn at CONSTZoneAreaStartY. That
    ''' divider is also the top edge used for click detection.
    ''' </summary>
    Private ReadOnly CONSTFirstZoneStartY As Double = 55 * clsMain.GlobalScale.Height
    Private ReadOnly CONSTZoneAreaStartY As Single = 50 * clsMain.GlobalScale.Height

    ''' <summary>
    ''' Horizontal bar whose value is the 1-based index of the first visible right-hand column.
    ''' WithEvents lets its ValueChanged trigger a repaint.
    ''' </summary>
    Private WithEvents m_ColumnScrollBar As HScrollBar
    ''' <summary>
    ''' Vertical bar whose value is the 1-based index of the first visible zone. Both painting and
    ''' hit testing add it as the row offset.
    ''' </summary>
    Private WithEvents m_ZoneScrollBar As VScrollBar

    Private m_ScrollBarWidth As Integer = 25

    'RunTime
    Private m_Buffer As Bitmap

    ''' <summary>
    ''' When True, every zone row takes two base heights and its text moves down by half a base
    ''' height, so only half as many zones fit.
    ''' </summary>
    Private m_isDoubleLines As Boolean

    ''' <summary>
    ''' Requests a full DefineScrollbars on the next paint. It starts True so the first paint sizes
    ''' the bars, and is set again whenever double-line mode changes the visible row count.
    ''' </summary>
    Private m_UpdateScrollbarOnce As Boolean = True

#End Region

    ''' <summary>
    ''' Called repeatedly from outside. Each call flips the blink phase and repaints at once through
    ''' the overridden Refresh, which also re-reads the user level.
    ''' </summary>
    Public Sub SystemBeat()
        m_SystemBeatToggle = Not m_SystemBeatToggle
        Refresh()
    End Sub

    ''' <summary>
    ''' Recomputes the right-column count and clamps the column scrollbar, then the base Refresh
    ''' forces an immediate repaint. A user-level change therefore appears on the next beat without
    ''' resetting the zone scroll position.
    ''' </summary>
    Public Overrides Sub Refresh()
        RefreshGridEx(False)
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Binds the grid to a tool, caches its zone collection and resets both scrollbars to value 1
    ''' through RefreshGridEx(True). T must not be Nothing, since its Zones property is read at
    ''' once.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool)
        m_Tool = T
        m_Zones = m_Tool.Zones
        RefreshGridEx(True)
    End Sub

    Public ReadOnly Property Tool() As Tool
        Get
            Return m_Tool
        End Get
    End Property

    Public Property PowerDisplay() As clsMain.ePowerDisplay
        Get
            Return m_PowerDisplay
        End Get
        Set(ByVal Value As clsMain.ePowerDisplay)
            m_PowerDisplay = Value
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Changing the mode sets m_UpdateScrollbarOnce, so the next paint rebuilds the zone scrollbar
    ''' range after m_MaxVisibleZones has been halved or restored. The scroll position returns to
    ''' the first zone.
    ''' </summary>
    Public Property IsDoubleLines() As Boolean
        Get
            Return m_isDoubleLines
        End Get
        Set(ByVal Value As Boolean)
            m_isDoubleLines = Value
            m_UpdateScrollbarOnce = True
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Maps the user level to the number of right-hand columns: 7 for level zero and user, 11 for
    ''' setup, 12 for admin and master key. Any other level matches no Case, and the function
    ''' returns 0, the Integer default.
    ''' </summary>
    Private Function CalculateRightColumnCount() As Integer


        Select Case clsMain.Base.UserLevel
            Case eUserLevel.ulLevelZero
                Return CONSTRightColumnCount_Level1
            Case eUserLevel.ulUser
                Return CONSTRightColumnCount_Level1
            Case eUserLevel.ulSetupMan
                Return CONSTRightColumnCount_Level2
            Case eUserLevel.ulAdmin
                Return CONSTRightColumnCount_Level3
            Case eUserLevel.ulMasterKey
                Return CONSTRightColumnCount_Level3
        End Select

    End Function

    ''' <summary>
    ''' Sizes the scrollbars from the zone count, the visible rows and the right-column count. With
    ''' OnlyCheckColumnScrollBar only the column bar is adjusted and its value kept where possible;
    ''' otherwise both bars are rebuilt and reset to 1.
    ''' </summary>
    Private Sub DefineScrollbars(Optional ByVal OnlyCheckColumnScrollBar As Boolean = False)

        If OnlyCheckColumnScrollBar Then

            ' Highest first-column value that still fills every slot. For example, 12 columns with
            ' 4 slots gives 9, showing columns 9..12, and 7 columns gives 4.
            Dim NewMax As Integer = m_RightColumnCount - m_MaxVisibleRightColumns + 1

            With m_ColumnScrollBar

                .Minimum = 1

                ' Value is clamped before Maximum is lowered so it stays in range at each step,
                ' since a Value above Maximum raises an exception. For example, dropping from 12
                ' to 7 columns at value 8 moves the bar to 4.
                If .Value > NewMax Then
                    .Value = NewMax
                End If

                .Maximum = NewMax

                .Enabled = True

            End With

        Else

            With m_ZoneScrollBar

                ' When all zones fit, the bar is pinned to 1 and disabled, so the visible window
                ' starts at the first zone.
                If m_Zones.Count <= m_MaxVisibleZones Then
                    .Minimum = 1
                    .Maximum = 1
                    .Value = 1
                    .Enabled = False
                Else
                    .Minimum = 1
                    ' Worked case: 20 zones with 16 visible gives Maximum 20 - 16 + 1 + 9 = 14,
                    ' with the view back at the first zone.
                    .Maximum = m_Zones.Count - m_MaxVisibleZones + 1 + 9
                    .Value = 1
                    .Enabled = True
                End If

            End With

            ' Uses the same range as the column-only branch, but sends the value back to the first
            ' right-hand column.
            With m_ColumnScrollBar
                .Minimum = 1
                .Maximum = m_RightColumnCount - m_MaxVisibleRightColumns + 1
                .Value = 1
                .Enabled = True
            End With

        End If

    End Sub



    ''' <summary>
    ''' Asks the host through the event. Because b starts False, a cell counts as read-only unless a
    ''' handler sets it.
    ''' </summary>
    Private Function IsColumnEditable(ByVal col As eColumnType, ByVal CurrentZone As Zone) As Boolean
        Dim b As Boolean = False
        RaiseEvent RequestIsColumnEditable(col, CurrentZone, b)

        Return b
    End Function


    ''' <summary>
    ''' Init True runs the full scrollbar reset, while False only re-clamps the column bar. The
    ''' right-column count is recomputed first because both branches read it.
    ''' </summary>
    Private Sub RefreshGridEx(ByVal Init As Boolean)

        m_RightColumnCount = CalculateRightColumnCount()

        If Init Then
            DefineScrollbars()
        Else
            DefineScrollbars(True)
        End If

        Invalidate()

    End Sub

    ''' <summary>
    ''' Turns the release point into a zone and a column using the paint geometry and current scroll
    ''' values, then raises exactly one of ZoneClick or HeaderClick. The base handler runs last, so
    ''' MouseUp listeners see the event after the grid's own events.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' -1 means no column was hit. It stays -1 when the X falls outside every column range.
        Dim ColumnType As eColumnType = -1
        Dim SelectedZone As Zone = Nothing

        ' The lower limit uses the total zone count, not the visible count. A click below the
        ' visible rows but within that height still counts as a row and is clamped to the last
        ' visible one.
        If (e.Y >= CONSTZoneAreaStartY) And (e.Y <= m_Zones.Count * m_RowHeight + CONSTZoneAreaStartY + 20) Then

            ' Number of rows actually on screen: the visible capacity, or fewer when the tool has
            ' fewer zones.
            Dim Anzahl As Integer = m_MaxVisibleZones

            If m_Zones.Count < Anzahl Then
                Anzahl = m_Zones.Count
            End If

            ' The division is floating point, and assigning to Integer rounds to nearest. At scale
            ' 1 with 21-pixel rows, Y = 80 gives (80 - 43) / 21 = 1.76, which rounds to 2; the
            ' decrement makes it visible row 1, painted from Y 76 to 97. Y = 60 gives 0.81, rounds
            ' to 1 and becomes row 0.
            Dim Rownumber As Integer = (e.Y - (CONSTZoneAreaStartY - 7)) / m_RowHeight
            Rownumber -= 1

            ' Clamps to the rows on screen, so clicks in the slack above the first row or below
            ' the last land on an edge row.
            If Rownumber < 0 Then Rownumber = 0
            If Rownumber > Anzahl - 1 Then Rownumber = Anzahl - 1

            ' Adds the vertical scroll offset. With the bar at 5, visible row 1 becomes zone index
            ' 5, the sixth zone, which matches what OnPaint draws in that slot.
            Rownumber += m_ZoneScrollBar.Value - 1

            ' With no zones, Anzahl is 0 and the clamp above leaves -1. No zone is looked up, so
            ' the click is reported as a header click.
            If Anzahl > 0 Then
                SelectedZone = m_Tool.Zones(Rownumber)
            End If

        End If

        'Linke Spalte mit fix Werten

        For i As Integer = 0 To m_ColumnX.Length - 1
            ' The ±30 ranges around the fixed centres overlap (10 and 40 share X 11..39), and the
            ' loop does not stop at the first match, so the later column wins. For example, X = 25
            ' gives column 1.
            If (e.X > m_ColumnX(i) - 30) And (e.X < m_ColumnX(i) + 30) Then
                ColumnType = CType(i, eColumnType)
            End If
        Next

        'Spalte mit scroll

        If ColumnType = -1 Then
            ' Right-hand slots are tried only when no fixed column matched. Slot i maps to enum
            ' value 6 + i + (scroll value - 1): with the bar at 3, the second slot (i = 1) gives
            ' 9, which OnPaint fills with right column 4.
            For i As Integer = 0 To m_MaxVisibleRightColumns - 1


                Dim x As Integer = m_FirstRightColumnStartX + i * m_RightColumnWidth

                ' Adjacent slots are 55 apart but each accepts ±30, so X values within a few
                ' pixels of a boundary fall in both ranges and the right-hand slot wins.
                If (e.X > x - 30) And (e.X < x + 30) Then
                    ColumnType = CType(i + (m_ColumnScrollBar.Value - 1) + m_ColumnX.Length, eColumnType)
                End If

            Next
        End If


        ' A click outside the zone band gives no zone, so it is reported as a header click even
        ' when it lies below the rows.
        If SelectedZone Is Nothing Then
            RaiseEvent HeaderClick(ColumnType)
        Else
            RaiseEvent ZoneClick(SelectedZone, ColumnType)
        End If

        MyBase.OnMouseUp(e)

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Repeats the field defaults and creates both scrollbars disabled. Their position and size
    ''' come from the Resize handler, and their ranges from DefineScrollbars once a tool is set.
    ''' </summary>
    Public Sub New()

        m_StdStringFormat = New StringFormat
        m_StdStringFormat.Alignment = StringAlignment.Center

        m_Tool = Nothing
        m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere
        m_MaxVisibleRightColumns = 4
        m_RightColumnWidth = 55
        m_MaxVisibleZonesBase = 16
        m_FirstRightColumnStartX = 340
        m_ScrollBarWidth = 25

        m_ColumnScrollBar = New HScrollBar
        m_ZoneScrollBar = New VScrollBar

        With m_ColumnScrollBar
            .SmallChange = 1
            ' With LargeChange 1, a track click moves one column and the bar can reach its
            ' Maximum, so the last value shows the last m_MaxVisibleRightColumns columns.
            .LargeChange = 1
            .Visible = True
            .Enabled = False
        End With

        With m_ZoneScrollBar
            .Visible = True
            .Enabled = False
        End With

        ' As child controls, the bars are painted over the grid's own bitmap at the positions set
        ' in the Resize handler.
        Controls.Add(m_ColumnScrollBar)
        Controls.Add(m_ZoneScrollBar)

    End Sub

    ''' <summary>
    ''' Docks the column bar along the bottom and the zone bar along the right, each shortened by a
    ''' bar thickness. At scale 1, a 400 by 300 grid gets a 375 by 25 bar at (0, 275) and a 25 by
    ''' 275 bar at (375, 0).
    ''' </summary>
    Private Sub SellatorGrid_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize


        With m_ColumnScrollBar

            ' The horizontal bar's thickness scales with height and the vertical bar's with width,
            ' so the free bottom-right corner is square only when both scale factors match.
            .Height = m_ScrollBarWidth * clsMain.GlobalScale.Height


            .Width = Me.Size.Width - .Height
            .Location = New Point(0, Me.Size.Height - .Height)

        End With

        With m_ZoneScrollBar

            .Width = m_ScrollBarWidth * clsMain.GlobalScale.Width
            .Height = Size.Height - .Width


            .Location = New Point(Size.Width - .Width, 0)

        End With

        Invalidate()

    End Sub

    ''' <summary>
    ''' Left empty so Windows Forms never rescales the control. Sizes come from clsMain.GlobalScale,
    ''' applied in the fields, the paint code and the Resize handler.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
    End Sub

    ''' <summary>
    ''' The background erase is skipped because OnPaint copies a full-size bitmap, already cleared
    ''' to BackColor, over the whole control. This avoids a flash between erasing and drawing.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Runs the grid's own painting against a PaintEventArgs the caller supplies.
    ''' </summary>
    Public Sub MyPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        OnPaint(e)
    End Sub

    ''' <summary>
    ''' Renders the header, the fixed columns and the visible window of right-hand columns for each
    ''' visible zone into m_Buffer, then copies it to the screen with one DrawImage. Row height,
    ''' visible row count and any pending scrollbar setup are settled before drawing, because the
    ''' header and row loops read them.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim Value As String = ""
        Dim Caption As String = ""

        Dim locX As Integer = 0
        Dim locY As Integer = 0

        ' The buffer is created at the control's size and created again when that size changes.
        If m_Buffer Is Nothing OrElse m_Buffer.Width <> Me.Width OrElse m_Buffer.Height <> Me.Height Then

            If m_Buffer IsNot Nothing Then
                m_Buffer.Dispose()
            End If

            m_Buffer = New Bitmap(Me.Width, Me.Height)

        End If

        ' All drawing goes to the bitmap. This Graphics is disposed at the end, and the bitmap is
        ' kept for the next paint.
        Dim g As Graphics = Graphics.FromImage(m_Buffer)
        g.Clear(BackColor)

        Dim RowHeaderOffset As Integer = 0

        ' Reset from the base values on every paint, so turning double-line mode off restores them
        ' instead of halving again.
        m_MaxVisibleZones = m_MaxVisibleZonesBase
        m_RowHeight = CONSTRowHeightBase

        If m_isDoubleLines Then

            m_RowHeight *= 2
            ' Integer assignment rounds the half row: 21 * scale / 2 is 10.5 at scale 1, which
            ' becomes 10 under round-half-to-even.
            RowHeaderOffset = CONSTRowHeightBase / 2
            m_MaxVisibleZones = m_MaxVisibleZonesBase / 2

        End If

        ' Runs after m_MaxVisibleZones is final for this paint, so the zone bar range matches the
        ' rows actually drawn. Clearing the flag then stops later paints from jumping the view
        ' back to the first zone.
        If m_UpdateScrollbarOnce Then
            DefineScrollbars()
            m_UpdateScrollbarOnce = False
        End If

        'Header

        With g

            'die zone
            .DrawLine(m_PenBlack, 10, CONSTZoneAreaStartY, Size.Width - 20, CONSTZoneAreaStartY)
            'trennstrich
            .DrawLine(m_PenBlack, 305 * clsMain.GlobalScale.Width, 10, 305 * clsMain.GlobalScale.Width, Size.Height - m_ColumnScrollBar.Height)


            ' Fixed header slots 1..6 map to m_ColumnX(0..5). Slot 1 shows an image and, only when
            ' slave zones exist, the device zone count in dark orange.
            For i As Integer = 1 To 6

                locX = m_ColumnX(i - 1)

                Select Case i
                    Case 1

                        .DrawImage(My.Resources.Zeilen, locX - 5, 17)

                        If clsMain.Base.SystemSettings.SlaveZoneCount > 0 Then
                            .DrawString(clsMain.Base.SystemSettings.DeviceZoneCount, m_FontHeaderBold, m_BrushColorDarkOrange, locX, 30, m_StdStringFormat)

                        End If


                    Case 2

                        .DrawString(clsMain.Base.Language.GetText("colGrp", "Grp"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                    Case 3

                        ' Master-key users see a Debug header, matching the state summary drawn in
                        ' that column's rows.
                        If clsMain.Base.UserLevel = eUserLevel.ulMasterKey Then
                            .DrawString("Debug", m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                        Else
                            .DrawString(clsMain.Base.Language.GetText("colName", "Name"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                        End If

                    Case 4

                        .DrawString(clsMain.Base.Language.GetText("colTempActual", "T-ist"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                        .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                    Case 5

                        .DrawString(clsMain.Base.Language.GetText("colTempSetPoint", "T-soll"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                        .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                    Case 6

                        .DrawString(clsMain.Base.Language.GetText("colRateLevel", "Y"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                        .DrawString("[%]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                End Select

            Next

            'die scallierung
            Dim GridActualColumn As Integer = m_ColumnScrollBar.Value

            ' Counts visible slots. A right column is drawn only if its 1-based index lies in the
            ' window starting at the scrollbar value; for example, value 3 with 4 slots draws
            ' columns 3..6 in slots 0..3.
            Dim xCounter As Integer = -1

            For i As Integer = 1 To m_RightColumnCount


                ' Headers use the same window test as the row loop below, so each header sits
                ' above its values.
                If (i >= GridActualColumn) And (i <= GridActualColumn + m_MaxVisibleRightColumns - 1) Then

                    xCounter += 1

                    locX = m_FirstRightColumnStartX + xCounter * m_RightColumnWidth

                    Select Case i
                        Case 1

                            If m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                                Value = clsMain.Base.Language.GetText("colCurrentActual", "I-ist")
                                Caption = "[A]"
                            Else
                                Value = clsMain.Base.Language.GetText("colPowerActual", "P-ist")
                                Caption = "[W]"
                            End If

                            ' Only the current or power columns get a yellow header block, 45
                            ' scaled units high and centred on the slot.
                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2), 5, m_RightColumnWidth - 3, 45 * clsMain.GlobalScale.Height))
                            .DrawString(Value, m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString(Caption, m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                        Case 2

                            If m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                                Value = clsMain.Base.Language.GetText("colCurrentSetPoint", "I-soll")
                                Caption = "[A]"
                            Else
                                Value = clsMain.Base.Language.GetText("colPowerSetpoint", "P-soll")
                                Caption = "[W]"
                            End If

                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2), 5, m_RightColumnWidth - 3, 45 * clsMain.GlobalScale.Height))
                            .DrawString(Value, m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString(Caption, m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                        Case 3
                            '3
                            .DrawString(clsMain.Base.Language.GetText("colReduction", "Abs"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                        Case 4
                            '4
                            .DrawString(clsMain.Base.Language.GetText("colBoost", "Boost"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 5
                            '5
                            .DrawString(clsMain.Base.Language.GetText("colParameterP", "P"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[%]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 6
                            '6
                            .DrawString(clsMain.Base.Language.GetText("colParameterI", "I"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[sec]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 7
                            '7
                            .DrawString(clsMain.Base.Language.GetText("colParameterD", "D"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[sec]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 8
                            .DrawString(clsMain.Base.Language.GetText("colParallelZonePart1", "Para"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString(clsMain.Base.Language.GetText("colParallelZonePart2", "Zone"), m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 9
                            'steller
                            .DrawString(clsMain.Base.Language.GetText("colAdjuster", "Steller"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("on/off", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 10
                            'unterer temp-wert
                            .DrawString(clsMain.Base.Language.GetText("colTempLower", "Temp -"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 11
                            'oberer temp-wert
                            .DrawString(clsMain.Base.Language.GetText("colTempUpper", "Temp +"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)
                        Case 12
                            'offset
                            .DrawString(clsMain.Base.Language.GetText("colTempOffset", "Offset"), m_FontHeaderBold, m_BrushBlack, locX, 10, m_StdStringFormat)
                            .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, m_BrushBlack, locX, 30, m_StdStringFormat)

                    End Select

                End If


            Next


            ' Rows use the same windowing. With the zone bar at 5 and 16 rows, zones 5..20
            ' (1-based) go into slots 0..15, and slots with no zone behind them stay empty.
            Dim GridActualRow As Integer = m_ZoneScrollBar.Value

            Dim yCounter As Integer = -1

            For i As Integer = 1 To m_Zones.Count

                If (i >= GridActualRow) And (i <= GridActualRow + m_MaxVisibleZones - 1) Then

                    Dim ZoneNo As Integer = i - 1

                    Dim CurrentZone As Zone = m_Zones(ZoneNo)


                    yCounter += 1


                    ' Double arithmetic assigned to Integer. At scale 1, slot 2 lands at 55 + 2 *
                    ' 21 = 97, or at 55 + 2 * 42 = 139 in double-line mode before the half-row
                    ' shift below.
                    locY = CONSTFirstZoneStartY + (yCounter) * m_RowHeight


                    ' In double-line mode the row's rectangles start half a base row lower, and
                    ' the text drops by a further RowHeaderOffset inside the taller rectangle.
                    If m_isDoubleLines Then
                        locY = locY + CONSTRowHeightBase / 2
                    End If


                    'RowHeader

                    If i > clsMain.Base.SystemSettings.DeviceZoneCount - clsMain.Base.SystemSettings.SlaveZoneCount Then
                        ' The last SlaveZoneCount list positions get an orange number; for
                        ' example, 24 device zones with 4 slaves colour positions 21..24. The test
                        ' uses the list position i, not DisplayNo.
                        .DrawString(CurrentZone.DisplayNo.ToString, m_FontGridBold, m_BrushColorDarkOrange, m_ColumnX(0), locY + RowHeaderOffset, m_StdStringFormat)
                    Else
                        .DrawString(CurrentZone.DisplayNo.ToString, m_FontGridBold, m_BrushBlack, m_ColumnX(0), locY + RowHeaderOffset, m_StdStringFormat)
                    End If


                    ' A monitoring zone set to Alarm1 blinks its group cell red on True beats when
                    ' it has a temperature warning and the globally active tool, not m_Tool, has
                    ' reached the alarm band. Otherwise, and for every other zone, the cell turns
                    ' yellow; both fills require the cell to be editable.
                    If CurrentZone.ZoneTyp = eZoneTyp.ztMonitoring AndAlso CurrentZone.MonitoringZoneAlarmAction = eMonitoringZoneAlarmAction.Alarm1 Then
                        If CurrentZone.isTempWarning = True And m_SystemBeatToggle = True And clsMain.Base.Tools.ActiveTool.hasReachedAlarmBandOneTime() = True Then
                            If IsColumnEditable(eColumnType.cdGroup, CurrentZone) Then
                                .FillRectangle(m_BrushColorRed, New Rectangle(m_ColumnX(1) - (m_ColumnWidth(1) / 2), locY, m_ColumnWidth(1), m_RowHeight - 2))
                            End If

                        Else
                            If IsColumnEditable(eColumnType.cdGroup, CurrentZone) Then
                                .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(1) - (m_ColumnWidth(1) / 2), locY, m_ColumnWidth(1), m_RowHeight - 2))
                            End If
                        End If
                    Else
                        If IsColumnEditable(eColumnType.cdGroup, CurrentZone) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(1) - (m_ColumnWidth(1) / 2), locY, m_ColumnWidth(1), m_RowHeight - 2))
                        End If
                    End If

                    .DrawString(CurrentZone.GroupDisplayText, m_FontGridBold, m_BrushBlack, m_ColumnX(1), locY + RowHeaderOffset, m_StdStringFormat)

                    ' A TRIAC error blinks the name cell red. On False beats, or without an error,
                    ' the editable yellow is used instead.
                    If CurrentZone.isTRIACError And m_SystemBeatToggle = True Then
                        .FillRectangle(m_BrushColorRed, New Rectangle(m_ColumnX(2) - (m_ColumnWidth(2) / 2), locY, m_ColumnWidth(2), m_RowHeight - 2))
                    Else
                        If IsColumnEditable(eColumnType.ctDescription, CurrentZone) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(2) - (m_ColumnWidth(2) / 2), locY, m_ColumnWidth(2), m_RowHeight - 2))

                        End If
                    End If

                    ' Master-key users see the zone's state summary in place of its caption.
                    If clsMain.Base.UserLevel = eUserLevel.ulMasterKey Then
                        .DrawString(CurrentZone.SummaryZoneStateInfoText, m_FontGridBold, m_BrushBlack, m_ColumnX(2), locY + RowHeaderOffset, m_StdStringFormat)
                    Else
                        .DrawString(CurrentZone.Caption, m_FontGridBold, m_BrushBlack, m_ColumnX(2), locY + RowHeaderOffset, m_StdStringFormat)
                    End If

                    ' Inactive zones leave the actual-temperature cell blank. The red fill for a
                    ' warning or a running adaptation is steady; only the text blinks.
                    If CurrentZone.isActiv Then
                        If (CurrentZone.isTempWarning) Or (CurrentZone.isAdaptionInProcess(False)) Then
                            .FillRectangle(m_BrushColorRed, New Rectangle(m_ColumnX(3) - (m_ColumnWidth(3) / 2), locY, m_ColumnWidth(3), m_RowHeight - 2))

                        End If

                        If CurrentZone.hasSensorError = False Then
                            ' During adaptation the cell alternates each beat between ADA and the
                            ' temperature.
                            If CurrentZone.isAdaptionInProcess(False) Then
                                If m_SystemBeatToggle Then
                                    .DrawString("ADA", m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                Else
                                    .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)

                                End If
                            Else
                                .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)

                            End If
                        Else

                            ' A sensor error without a parallel zone alternates between the FB or
                            ' POL text and the STL text. With a parallel zone, the FB or POL text
                            ' stays steady.
                            If CurrentZone.hasParallelZone = False Then

                                If m_SystemBeatToggle Then
                                    If CurrentZone.SensorState = eSensorState.seSensorBreak Then
                                        .DrawString(clsMain.Base.Language.GetSensor_FB, m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                    Else
                                        .DrawString(clsMain.Base.Language.GetSensor_POL, m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                    End If
                                Else
                                    .DrawString(clsMain.Base.Language.GetSensor_STL, m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                End If
                            Else
                                If CurrentZone.SensorState = eSensorState.seSensorBreak Then
                                    .DrawString(clsMain.Base.Language.GetSensor_FB, m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                Else
                                    .DrawString(clsMain.Base.Language.GetSensor_POL, m_FontGridBold, m_BrushBlack, m_ColumnX(3), locY + RowHeaderOffset, m_StdStringFormat)
                                End If
                            End If
                        End If
                    End If

                    ' Set-point cell: a parallel zone shows P plus its number, manual adjuster
                    ' mode shows the STL text, and otherwise the set point appears. Inactive zones
                    ' show Off, still shaded when editable.
                    If CurrentZone.isActiv Then
                        If IsColumnEditable(eColumnType.ctTempSetPoint, CurrentZone) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(4) - (m_ColumnWidth(4) / 2), locY, m_ColumnWidth(4), m_RowHeight - 2))
                        End If

                        If CurrentZone.hasParallelZone Then
                            .DrawString("P" & CurrentZone.ParallelZoneNo.ToString, m_FontGridBold, m_BrushBlack, m_ColumnX(4), locY + RowHeaderOffset, m_StdStringFormat)
                        ElseIf CurrentZone.isAdjusterModeManual Then
                            .DrawString(clsMain.Base.Language.GetSensor_STL, m_FontGridBold, m_BrushBlack, m_ColumnX(4), locY + RowHeaderOffset, m_StdStringFormat)

                        Else
                            .DrawString(CurrentZone.TempSetPointDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(4), locY + RowHeaderOffset, m_StdStringFormat)
                        End If
                    Else
                        If IsColumnEditable(eColumnType.ctTempSetPoint, CurrentZone) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(4) - (m_ColumnWidth(4) / 2), locY, m_ColumnWidth(4), m_RowHeight - 2))
                        End If
                        .DrawString("Off", m_FontGridBold, m_BrushBlack, m_ColumnX(4), locY + RowHeaderOffset, m_StdStringFormat)
                    End If


                    ' Only active regulation zones get the rate-level cell and any right-hand
                    ' values. Monitoring and inactive zones leave those cells blank.
                    If CurrentZone.isActiv And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation) Then

                        ' Yellow when the adjuster is editable and manual, or when a sensor error
                        ' without a parallel zone exists and the user level's underlying value is
                        ' above level zero.
                        If ((IsColumnEditable(eColumnType.ctAdjusterOnOff, CurrentZone)) And (CurrentZone.isAdjusterModeManual)) Or (CurrentZone.hasSensorError And (Not CurrentZone.hasParallelZone) And (clsMain.Base.UserLevel > eUserLevel.ulLevelZero)) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(5) - (m_ColumnWidth(5) / 2), locY, m_ColumnWidth(5), m_RowHeight - 2))
                        End If

                        If (CurrentZone.hasParallelZone) And (IsColumnEditable(eColumnType.ctParallelZone, CurrentZone)) Then
                            .FillRectangle(m_BrushColorYellow, New Rectangle(m_ColumnX(5) - (m_ColumnWidth(5) / 2), locY, m_ColumnWidth(5), m_RowHeight - 2))
                        End If

                        ' Only the two regulation modes draw a rate level; any other operation
                        ' mode leaves the cell empty.
                        Select Case clsMain.Base.SystemState.OperationMode
                            Case eOperationMode.RegulationZonesOn


                                If CurrentZone.hasParallelZone Then

                                    If CurrentZone.ParallelZoneRateLevelDelta = 0 Then
                                        .DrawString(CurrentZone.RateLevelActual.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                    Else
                                        ' A nonzero delta to the parallel zone is shown signed
                                        ' with a percent sign, for example 5 as +5% and -3 as -3%.
                                        ' A zero delta falls back to a plain level.
                                        .DrawString(CurrentZone.ParallelZoneRateLevelDelta.ToString("+#0;-#0") & "%", m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                    End If
                                Else
                                    .DrawString(CurrentZone.RateLevelActual.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                End If

                            Case eOperationMode.RegulationZonesOff

                                If CurrentZone.hasParallelZone Then
                                    If CurrentZone.ParallelZoneRateLevelDelta = 0 Then

                                        ' With zones off and no delta, a parallel zone shows its
                                        ' partner's effective level. A zone without a parallel
                                        ' zone shows the manual, error or actual level, in that
                                        ' priority.
                                        .DrawString(CurrentZone.ParallelZone.RateLevelEffectiv.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                    Else
                                        .DrawString(CurrentZone.ParallelZoneRateLevelDelta.ToString("+#0;-#0") & "%", m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                    End If

                                Else
                                    If CurrentZone.isAdjusterModeManual Then
                                        .DrawString(CurrentZone.RateLevelManual.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)

                                    ElseIf CurrentZone.hasSensorError Then

                                        .DrawString(CurrentZone.RateLevelError.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)

                                    Else
                                        .DrawString(CurrentZone.RateLevelActual.ToString("##0"), m_FontGridBold, m_BrushBlack, m_ColumnX(5), locY + RowHeaderOffset, m_StdStringFormat)
                                    End If
                                End If

                        End Select

                        ' Reset so this row's right-hand slots line up with the header slots
                        ' placed by the same window test.
                        xCounter = -1

                        For ii As Integer = 1 To m_RightColumnCount

                            If (ii >= GridActualColumn) And (ii <= GridActualColumn + m_MaxVisibleRightColumns - 1) Then

                                xCounter += 1

                                locX = m_FirstRightColumnStartX + xCounter * m_RightColumnWidth


                                Select Case ii
                                    Case 1
                                        'wert
                                        If CurrentZone.isPhaseError Then

                                            ' A phase error replaces the figure with the connector
                                            ' text in red and skips the warning fill.
                                            Value = CurrentZone.Connector.Text

                                            .DrawString(Value, m_FontGridBold, m_BrushColorRed, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                        Else

                                            If CurrentZone.isCurrentWarning Then
                                                .FillRectangle(m_BrushColorRed, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                            End If

                                            Select Case clsMain.Base.SystemState.OperationMode
                                                Case eOperationMode.RegulationZonesOn
                                                    If m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                                                        ' With zones on this is the live current with two
                                                        ' decimals or the power as a whole number; with
                                                        ' zones off the installed values are used instead.
                                                        Value = CurrentZone.CurrentActualValue.ToString("##0.00")
                                                    Else
                                                        Value = CurrentZone.WorkActualValue.ToString("###0")
                                                    End If

                                                    .DrawString(Value, m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                                Case eOperationMode.RegulationZonesOff
                                                    If m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                                                        Value = CurrentZone.CurrentInstalledValue.ToString("##0.00")
                                                    Else
                                                        Value = CurrentZone.WorkInstalledValue.ToString("###0")
                                                    End If

                                                    ' With power cut-off set, an installed value that
                                                    ' formats as zero, such as 0.00, is shown as --.--.
                                                    ' CDbl reads back the string just formatted in the
                                                    ' same culture.
                                                    If (clsMain.Base.SystemSettings.PowerCutOff) AndAlso (CDbl(Value) = 0.0) Then
                                                        Value = "--.--"
                                                    End If

                                                    .DrawString(Value, m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                            End Select

                                        End If
                                    ' The current set point is shaded only in ampere display. In
                                    ' power display the watt figure is shown but never
                                    ' highlighted.
                                    Case 2
                                        'current set point
                                        If IsColumnEditable(eColumnType.ctWorkAmpereSetPoint, CurrentZone) And m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then

                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        If m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                                            Value = CurrentZone.CurrentSetPoint.ToString("##0.0")
                                        Else
                                            Value = CurrentZone.WorkSetPoint.ToString("###0")
                                        End If

                                        .DrawString(Value, m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 3

                                        If IsColumnEditable(eColumnType.ctReduction, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.TempReductionDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 4

                                        If IsColumnEditable(eColumnType.ctBoost, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.TempBoostDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 5

                                        If IsColumnEditable(eColumnType.ctP, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2 - 3), locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.Parameter_P.ToString("#0.0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 6

                                        If IsColumnEditable(eColumnType.ctI, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.Parameter_I.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 7

                                        'param d
                                        If IsColumnEditable(eColumnType.ctD, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.Parameter_D.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 8

                                        If IsColumnEditable(eColumnType.ctParallelZone, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        ' The stored parallel zone number is converted to its
                                        ' display number before printing.
                                        .DrawString(clsMain.Base.SystemSettings.GetDisplayZoneNo(CurrentZone.ParallelZoneNo).ToString("#0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 9

                                        If IsColumnEditable(eColumnType.ctAdjusterOnOff, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        ' IIf picks on or off from the manual adjuster flag,
                                        ' matching the on/off header.
                                        .DrawString(IIf(CurrentZone.isAdjusterModeManual, "on", "off"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 10

                                        If IsColumnEditable(eColumnType.ctTempLowerLevel, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.TempLowerLevelDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 11

                                        If IsColumnEditable(eColumnType.ctTempUpperLevel, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.TempUpperLevelDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                    Case 12

                                        If IsColumnEditable(eColumnType.ctTempOffset, CurrentZone) Then
                                            .FillRectangle(m_BrushColorYellow, New Rectangle(locX - (m_RightColumnWidth / 2) - 3, locY, m_RightColumnWidth - 3, m_RowHeight - 2))
                                        End If

                                        .DrawString(CurrentZone.TempOffsetDisplay.ToString("##0"), m_FontGridBold, m_BrushBlack, locX, locY + RowHeaderOffset, m_StdStringFormat)

                                End Select

                            End If

                        Next

                    End If

                End If

            Next

        End With

        ' The bitmap's Graphics is released before the bitmap is copied to the screen.
        g.Dispose()

        e.Graphics.DrawImage(m_Buffer, 0, 0)

        ' The base OnPaint still runs, so Paint event handlers can draw over the grid on the
        ' screen Graphics.
        MyBase.OnPaint(e)

    End Sub

    ''' <summary>
    ''' Scrolling only invalidates. OnPaint reads the new value to choose the visible zones, and
    ''' OnMouseUp uses the same value for hit testing.
    ''' </summary>
    Private Sub m_ZoneScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ZoneScrollBar.ValueChanged

        Invalidate()

    End Sub

    ''' <summary>
    ''' The header and row loops take this bar's value as the first visible right-hand column on the
    ''' next paint.
    ''' </summary>
    Private Sub m_ColumnScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ColumnScrollBar.ValueChanged

        Invalidate()
    End Sub


End Class
