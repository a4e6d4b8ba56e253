' Draws a scrollable diagnostic grid of heating zones for one tool: a header row, then up to 16
' zone rows with number, group, name, temperature, actual and set current or power, resistance and
' diagnostic status. SetTool supplies the tool and its zones and sizes the vertical scroll bar.
' Painting renders everything into an off-screen bitmap and copies it to the screen, using the
' scroll bar value to pick the first visible zone. Mouse releases are mapped back to a zone and a
' column using the same row height, start offsets and column positions as the drawing, then raised
' as ZoneClick or HeaderClick. Cell editability is asked of the host through
' RequestIsColumnEditable.
Imports System.Drawing
Imports System.Windows.Forms

Public Class SellatorMouldDoctor
    Inherits Control
    ''' <summary>
    ''' Column identifiers in on-screen order: ctNo is 0 and ctStatus is 7, matching the indexes of
    ''' m_ColumnX and m_ColumnWidth. OnMouseUp relies on this when it casts a loop index straight to
    ''' this type, and ctUndefined marks a click that hit no column.
    ''' </summary>
    Enum eColumnType
        ctUndefined = -1
        ctNo
        cdGroup
        ctDescription
        ctTempActualValue
        ctWorkAmpereActualValue
        ctWorkAmpereSetPoint
        ctResistor
        ctStatus
    End Enum

    Public Event ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As eColumnType)
    ''' <summary>
    ''' The column parameter uses SellatorBase.eColumnType, so values of the local enum are passed
    ''' by their numeric value.
    ''' </summary>
    Public Event HeaderClick(ByVal ColumnType As Sellator.SellatorBase.eColumnType)


    ''' <summary>
    ''' Handlers decide editability by writing isEditable. It starts False, so with no handler
    ''' attached every cell counts as not editable.
    ''' </summary>
    Public Event RequestIsColumnEditable(ByVal ColumnType As Sellator.SellatorBase.eColumnType, ByVal CurrentZone As Zone, ByRef isEditable As Boolean)




    Private m_Tool As Tool
    Private m_Zones As Zones
    ''' <summary>
    ''' Number of zone rows drawn at once; scrolling, click mapping and the visible-zone filter in
    ''' OnPaint all read it.
    ''' </summary>
    Private m_MaxVisibleZones As Integer = 16
    Private m_SystemBeatToggle As Boolean


    'Zeichenobjekte
    Private m_PenBlack As New Pen(Color.Black, 1.0F)
    Private m_FontHeaderDefault As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontHeaderBold As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_FontGridDefault As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontGridBold As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_FontBig As New Font("Arial", 20 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_BrushColorYellow As New SolidBrush(Color.Yellow)
    Private m_BrushColorRed As New SolidBrush(Color.Red)
    Private m_BrushColorWite As New SolidBrush(Color.White)
    Private m_BrushColorGreen As New SolidBrush(Color.DarkGreen)
    Private m_BrushBadCurrent As New SolidBrush(Color.Red)
    Private m_BrushGoodCurrent As New SolidBrush(Color.Green)
    Private m_BrushQuestionableCurrent As New SolidBrush(Color.DarkOrange)
    Private m_BrushBackground As New SolidBrush(Color.FromArgb(217, 217, 217))
    Private m_BrushBlack As New SolidBrush(Color.Black)
    Private m_BrushRed As New SolidBrush(Color.Red)


    Private WithEvents m_ZoneScrollBar As VScrollBar

    Private m_StringFormatCenter As StringFormat
    Private m_StringFormatLeft As StringFormat


    ''' <summary>
    ''' Chooses between ampere and watt values and headers in the current columns.
    ''' </summary>
    Private m_PowerDisplay As clsMain.ePowerDisplay = clsMain.ePowerDisplay.pdAmpere
    Public Property PowerDisplay() As clsMain.ePowerDisplay
        Get
            Return Me.m_PowerDisplay

        End Get
        Set(ByVal Value As clsMain.ePowerDisplay)
            ' Invalidate makes the headers and cell values switch units on the next paint.
            Me.m_PowerDisplay = Value
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the diagnostic current; OnPaint leaves the current cell empty above it.
    ''' </summary>
    Private ReadOnly MaxCurrent As Object = 100
    Private ReadOnly MaxResistor As Object = 10000


    ' Spaltenbreiten
    Private m_ColumnX() As Integer = {10, 40, 104, 180, 230, 280, 330, 430}
    ''' <summary>
    ''' Widths of the coloured cell backgrounds, each centred on the matching m_ColumnX entry.
    ''' </summary>
    Private m_ColumnWidth() As Integer = {30, 20, 99, 30, 40, 40, 30, 120}


    Private m_Buffer As Bitmap

    ''' <summary>
    ''' At scale 1, the separator line is at Y 50 and zone rows start at 55, 76, 97 and so on. The
    ''' row height is scaled by GlobalScale.Height, but the two start offsets use GlobalScale.Width.
    ''' </summary>
    Private CONSTRowHeight As Integer = 21 * clsMain.GlobalScale.Height
    Private CONSTFirstZoneStartY As Integer = 55 * clsMain.GlobalScale.Width
    Private CONSTZoneAreaStartY As Integer = 50 * clsMain.GlobalScale.Width


    ''' <summary>
    ''' Flips the toggle and repaints at once through the overridden Refresh.
    ''' </summary>
    Public Sub SystemBeat()
        Me.m_SystemBeatToggle = Not Me.m_SystemBeatToggle
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Repositions the scroll bar without resetting its range, then lets the base class repaint
    ''' synchronously.
    ''' </summary>
    Public Overrides Sub Refresh()
        Me.RefreshGridEx(False)
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Must run before the control is first painted or clicked, because OnPaint and OnMouseUp read
    ''' m_Zones and m_Tool without checking for Nothing. Passing True recomputes the scroll range
    ''' and returns the view to the first zone.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool)
        Me.m_Tool = T
        Me.m_Zones = Me.m_Tool.Zones
        Me.RefreshGridEx(True)
    End Sub

    Public ReadOnly Property Tool() As Tool
        Get
            Return Me.m_Tool
        End Get
    End Property

    ''' <summary>
    ''' The scroll value is the 1-based number of the first visible zone. With 16 zones or fewer,
    ''' the bar is locked at 1.
    ''' </summary>
    Private Sub DefineScrollbars()
        If Me.m_Zones.Count <= Me.m_MaxVisibleZones Then
            With Me.m_ZoneScrollBar
                .Minimum = 1
                .Maximum = 1
                .Value = 1
                .Enabled = False
            End With
        Else
            With Me.m_ZoneScrollBar
                .Minimum = 1
                ' A VScrollBar can only be scrolled by the user up to Maximum - LargeChange + 1,
                ' and LargeChange defaults to 10. With 20 zones, Maximum is 20 - 16 + 1 + 9 = 14,
                ' so the highest value is 5 and zones 5 to 20 can be shown.
                .Maximum = Me.m_Zones.Count - Me.m_MaxVisibleZones + 1 + 9
                .Value = 1
                .Enabled = True
            End With

        End If
    End Sub

    ''' <summary>
    ''' Raises the query event and returns what the handlers left in the ByRef flag. With several
    ''' handlers, each sees and can overwrite the value set by the one before.
    ''' </summary>
    Private Function IsColumnEditable(ByVal Col As eColumnType, ByVal CurrentZone As Zone) As Boolean
        Dim isEditable As Boolean = False
        RaiseEvent RequestIsColumnEditable(CType(Col, SellatorBase.eColumnType), CurrentZone, isEditable)
        Return isEditable
    End Function

    ''' <summary>
    ''' Init is True only from SetTool, where the zone count may have changed. Other refreshes keep
    ''' the scroll range and position.
    ''' </summary>
    Private Sub RefreshGridEx(ByVal Init As Boolean)
        If Init Then DefineScrollbars()

        ' Setzen positionierung
        'Scrollbar
        With Me.m_ZoneScrollBar
            .Width = 25 * clsMain.GlobalScale.Width
            ' The bar runs along the right edge and stops one bar-width above the bottom.
            .Height = Me.Size.Height - .Width
            .Location = New Point(Me.Size.Width - .Width, 0)
        End With

        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)

        Dim ColumnType As eColumnType = eColumnType.ctUndefined
        Dim SelectedZone As Zone = Nothing

        ' The band runs to the bottom of all zones, not just the visible ones. Any click outside
        ' it leaves SelectedZone Nothing and is reported as a header click.
        If e.Y >= Me.CONSTZoneAreaStartY And e.Y <= (Me.m_Zones.Count * Me.CONSTRowHeight + Me.CONSTZoneAreaStartY + 10) Then
            ' Clamping to the visible rows means a click below the last drawn row, still inside
            ' the band, selects the last visible zone. With 3 zones at scale 1, Y = 120 gives row
            ' 3, which is clamped to 2.
            Dim MaxZones As Integer = Me.m_MaxVisibleZones
            If Me.m_Zones.Count < MaxZones Then
                MaxZones = Me.m_Zones.Count

            End If
            ' VB "\" truncates to a whole row. Example at
            ' scale 1: Y = 113 gives 58 \ 21 + 1 = 3, which becomes row 2 after the next line.
            Dim RowClick As Integer = (e.Y - Me.CONSTFirstZoneStartY) \ Me.CONSTRowHeight + 1
            RowClick = RowClick - 1
            If RowClick < 0 Then RowClick = 0
            If RowClick > MaxZones - 1 Then RowClick = MaxZones - 1

            'RowClick muss inkl. Index der Grid Vertical Scrolling abgeglichen werden
            RowClick = RowClick + Me.m_ZoneScrollBar.Value - 1

            If MaxZones > 0 Then SelectedZone = Me.m_Tool.Zones.Item(RowClick)

        End If

        ' Spalte herausfinden
        For Idx As Integer = 0 To Me.m_ColumnX.Length - 1
            ' The loop does not stop at the first hit, so where ranges overlap the later column
            ' wins. X = 30 lies in both the first and second ranges and ends as cdGroup.
            If e.X > Me.m_ColumnX(Idx) - 30 And e.X < Me.m_ColumnX(Idx) + 30 Then
                ColumnType = CType(Idx, eColumnType)
            End If
        Next
        ' A click with no zone under it is reported as a header click, whether it hit the header
        ' or lay below the zone band.
        If SelectedZone Is Nothing Then
            RaiseEvent HeaderClick(ColumnType)

        Else
            RaiseEvent ZoneClick(SelectedZone, ColumnType)

        End If

        MyBase.OnMouseUp(e)
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)

        MyBase.OnMouseMove(e)
    End Sub


    ''' <summary>
    ''' Only creates the string formats and the scroll bar; the grid has no data to draw until
    ''' SetTool is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        With Me.m_StringFormatCenter
            Me.m_StringFormatCenter = New StringFormat
            Me.m_StringFormatCenter.Alignment = StringAlignment.Center
        End With
        With Me.m_StringFormatLeft
            Me.m_StringFormatLeft = New StringFormat
            Me.m_StringFormatLeft.Alignment = StringAlignment.Near
        End With
        Me.m_Tool = Nothing
        Me.m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere
        Me.m_MaxVisibleZones = 16
        Me.m_ZoneScrollBar = New VScrollBar
        Dim formX As Integer = 25 * clsMain.GlobalScale.Width
        With Me.m_ZoneScrollBar
            .Visible = True
            .Enabled = False

        End With
        ' Added as a child control, the scroll bar is drawn over the right edge of the grid.
        Me.Controls.Add(Me.m_ZoneScrollBar)

        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The control repaints after any size change. MyBase.OnResize then raises Resize, which
        ' the handler at the end of the class uses to reposition the scroll bar.
        Me.Invalidate()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Empty because OnPaint covers the whole control with the buffered image, so no separate erase
    ''' is done.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Lets outside code run the full grid drawing into a PaintEventArgs it supplies.
    ''' </summary>
    Public Sub MyPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Everything is drawn into m_Buffer first and copied to the screen in one DrawImage call at
    ''' the end.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        Dim text As String = ""
        Dim textUnit As String = ""
        Dim x0 As Integer = 0
        Dim y0 As Integer = 0

        'Buffer 
        If Me.m_Buffer Is Nothing OrElse Me.m_Buffer.Width <> Me.Width OrElse Me.m_Buffer.Height <> Me.Height Then
            ' The buffer is created at the current control size and recreated when the size changes.
            If Me.m_Buffer IsNot Nothing Then Me.m_Buffer.Dispose()
            Me.m_Buffer = New Bitmap(Me.Width, Me.Height)
        End If
        g = Graphics.FromImage(Me.m_Buffer)
        g.Clear(Me.BackColor)

        ' Header aktuelles Tool zeichnen
        Dim FromZone As Integer
        Dim VisibleRow As Integer
        Dim idxZone As Integer
        Dim CurrentZone As Zone

        With g

            ' horizontale Linien
            .DrawLine(Me.m_PenBlack, 10, Me.CONSTZoneAreaStartY, Me.Size.Width - 30, Me.CONSTZoneAreaStartY)

            ' Spaltenüberschriften
            For colIdx As Integer = 1 To 8
                x0 = Me.m_ColumnX(colIdx - 1)
                Select Case colIdx
                    Case 1 'No
                        .DrawString(clsMain.Base.Language.GetText("colNo", "Nr"), Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                    Case 2 'Grp
                        .DrawString(clsMain.Base.Language.GetText("colGrp", "Grp"), Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                    Case 3 'Description
                        .DrawString(clsMain.Base.Language.GetText("colName", "Name"), Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                    Case 4 'Temp
                        .DrawString(clsMain.Base.Language.GetText("colTempActual", "T-ist"), Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                        .DrawString("[" & clsMain.Base.SystemSettings.TempUnitString & "]", m_FontHeaderDefault, Me.m_BrushBlack, x0, 30, Me.m_StringFormatCenter)
                    Case 5 'Ampere
                        If Me.m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                            text = clsMain.Base.Language.GetText("colCurrentActual", "I-ist")
                            textUnit = "[A]"
                        Else
                            text = clsMain.Base.Language.GetText("colPowerActual", "P-ist")
                            textUnit = "[W]"
                        End If
                        ' The two current or power columns get a yellow header background, centred
                        ' on the column. For the actual column this is x0 230 and width 40, giving
                        ' a rectangle from X 210, 37 pixels wide.
                        .FillRectangle(Me.m_BrushColorYellow, New Rectangle(x0 - (Me.m_ColumnWidth(colIdx - 1) / 2), 5, Me.m_ColumnWidth(colIdx - 1) - 3, 45 * clsMain.GlobalScale.Height))
                        .DrawString(text, Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                        .DrawString(textUnit, Me.m_FontHeaderDefault, Me.m_BrushBlack, x0, 30, Me.m_StringFormatCenter)

                    Case 6 'Soll-Ampere
                        If Me.m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                            text = clsMain.Base.Language.GetText("colCurrentSetPoint", "I-soll")
                            textUnit = "[A]"
                        Else
                            text = clsMain.Base.Language.GetText("colPowerSetpoint", "P-soll")
                            textUnit = "[W]"
                        End If
                        .FillRectangle(Me.m_BrushColorYellow, New Rectangle(x0 - (Me.m_ColumnWidth(colIdx - 1) / 2), 5, Me.m_ColumnWidth(colIdx - 1) - 3, 45 * clsMain.GlobalScale.Height))
                        .DrawString(text, Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                        .DrawString(textUnit, Me.m_FontHeaderDefault, Me.m_BrushBlack, x0, 30, Me.m_StringFormatCenter)
                    Case 7 'Ohm
                        text = "R"
                        textUnit = "[Ohm]"
                        .DrawString(text, Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                        .DrawString(textUnit, Me.m_FontHeaderDefault, Me.m_BrushBlack, x0, 30, Me.m_StringFormatCenter)
                    Case 8 'Status
                        text = "Status"
                        .DrawString(text, Me.m_FontHeaderBold, Me.m_BrushBlack, x0, 10, Me.m_StringFormatCenter)
                End Select


            Next


            ' Sichtbare Zonen zeichnen
            FromZone = Me.m_ZoneScrollBar.Value

            ' Werte prüfen
            VisibleRow = -1
            ' Walks every zone but draws only those in the scrolled window. FromZone is the scroll
            ' value, so zone idxZone is item idxZone - 1.
            For idxZone = 1 To Me.m_Zones.Count
                ' Only the 1-based zones FromZone to FromZone + 15 are drawn. VisibleRow counts the
                ' drawn rows from 0.
                If idxZone >= FromZone And idxZone <= FromZone + Me.m_MaxVisibleZones - 1 Then
                    CurrentZone = Me.m_Zones.Item(idxZone - 1)
                    VisibleRow = VisibleRow + 1
                    ' Each drawn row moves down by one row height from the first-row offset.
                    y0 = Me.CONSTFirstZoneStartY + VisibleRow * Me.CONSTRowHeight
                    'No
                    .DrawString(CurrentZone.DisplayNo.ToString, m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(0), y0, Me.m_StringFormatCenter)

                    'Group
                    If Me.IsColumnEditable(eColumnType.cdGroup, CurrentZone) Then
                        .FillRectangle(Me.m_BrushColorYellow, New Rectangle(Me.m_ColumnX(1) - Me.m_ColumnWidth(1) / 2, y0, Me.m_ColumnWidth(1), Me.CONSTRowHeight - 2))
                    End If
                    .DrawString(CurrentZone.GroupDisplayText, m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(1), y0, Me.m_StringFormatCenter)

                    'Description
                    text = IIf(CurrentZone.isActiv, CurrentZone.Caption, "OFF")
                    .DrawString(text, m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(2), y0, Me.m_StringFormatCenter)

                    'temp
                    If (CurrentZone.isActiv And Not CurrentZone.SensorState = SellatorBase.eSensorState.seNoError And Not CurrentZone.hasParallelZone) _
                Or (Not CurrentZone.isActiv And Not CurrentZone.SensorState = SellatorBase.eSensorState.seSensorBreak) Then
                        .FillRectangle(Me.m_BrushColorRed, New Rectangle(Me.m_ColumnX(3) - Me.m_ColumnWidth(3) / 2, y0, Me.m_ColumnWidth(3), Me.CONSTRowHeight - 2))
                    End If
                    ' A zone with a parallel zone shows "P" and that zone's number instead of a
                    ' temperature. Sensor states other than the three listed draw no text.
                    If CurrentZone.hasParallelZone Then
                        .DrawString("P" & CurrentZone.ParallelZoneNo.ToString, m_FontGridBold, Me.m_BrushBlack, Me.m_ColumnX(3), y0, Me.m_StringFormatCenter)
                    Else
                        Select Case CurrentZone.SensorState
                            Case SellatorBase.eSensorState.seNoError
                                .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), m_FontGridBold, Me.m_BrushBlack, Me.m_ColumnX(3), y0, Me.m_StringFormatCenter)
                            Case SellatorBase.eSensorState.seReverseConnect
                                .DrawString(clsMain.Base.Language.GetSensor_POL, m_FontGridBold, Me.m_BrushBlack, Me.m_ColumnX(3), y0, Me.m_StringFormatCenter)
                            Case SellatorBase.eSensorState.seSensorBreak
                                .DrawString(clsMain.Base.Language.GetSensor_FB, m_FontGridBold, Me.m_BrushBlack, Me.m_ColumnX(3), y0, Me.m_StringFormatCenter)
                        End Select
                    End If

                    'Ist-Ampere
                    If (CurrentZone.isActiv = True And CurrentZone.Diagnostic.isCurrentWarning()) _
                  Or (CurrentZone.isActiv = False And CurrentZone.CurrentInstalledValue <> 0) Then
                        .FillRectangle(Me.m_BrushColorRed, New Rectangle(Me.m_ColumnX(4) - Me.m_ColumnWidth(4) / 2, y0, Me.m_ColumnWidth(4) - 3, Me.CONSTRowHeight - 2))
                    End If
                    If Me.m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                        ' While a diagnosis is running, the live current or power is shown;
                        ' otherwise the stored diagnostic value.
                        If clsMain.Base.SystemState.SystemDiagMode = Sellator.SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                            text = CurrentZone.CurrentActualValue.ToString("##0.00")
                        Else
                            text = CurrentZone.DiagnosticCurrent.ToString("##0.00")
                        End If

                    Else
                        If clsMain.Base.SystemState.SystemDiagMode = Sellator.SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                            text = CurrentZone.WorkActualValue.ToString("###0")
                        Else
                            text = CurrentZone.DiagnosticWorkActualValue.ToString("###0")
                        End If

                    End If
                    ' The check uses DiagnosticCurrent even when live values are shown. A
                    ' diagnostic current of 150 leaves the cell text blank, though a red
                    ' background may still be drawn.
                    If CurrentZone.DiagnosticCurrent > Me.MaxCurrent Then
                    Else
                        .DrawString(text, m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(4), y0, Me.m_StringFormatCenter)
                    End If


                    'Soll-Ampere
                    If Me.m_PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                        text = CurrentZone.CurrentSetPoint.ToString("##0.0")
                    Else
                        text = CurrentZone.WorkSetPoint.ToString("###0")
                    End If
                    .DrawString(text, m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(5), y0, Me.m_StringFormatCenter)


                    'Ohm
                    Dim Resistance As Double
                    ' The resistance follows the same rule: live value during a diagnosis, stored
                    ' diagnostic value otherwise.
                    If clsMain.Base.SystemState.SystemDiagMode = Sellator.SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                        Resistance = CurrentZone.OhmicResistor
                    Else
                        Resistance = CurrentZone.DiagnosticOhmicResistor
                    End If

                    ' A zero resistance gets no coloured background. Formatted with "####", zero
                    ' prints as an empty string, so the cell stays blank.
                    If Resistance = 0 Then
                    Else
                        Select Case CurrentZone.Diagnostic.Status
                            Case Sellator.SellatorBase.eZoneDiagStatus.zde11
                                .FillRectangle(Me.m_BrushQuestionableCurrent, CType(Me.m_ColumnX(6) - Me.m_ColumnWidth(6) / 2, Integer), y0, Me.m_ColumnWidth(6), Me.CONSTRowHeight - 2)
                            Case Sellator.SellatorBase.eZoneDiagStatus.zde12
                                .FillRectangle(Me.m_BrushBadCurrent, CType(Me.m_ColumnX(6) - Me.m_ColumnWidth(6) / 2, Integer), y0, Me.m_ColumnWidth(6), Me.CONSTRowHeight - 2)
                        End Select
                    End If
                    ' Values between 0 and 1 would also format to an empty string under "####", so
                    ' they are written as "0". Larger values are rounded, for example 1234.6 shows
                    ' as 1235.
                    If Resistance < 1 And Not Resistance = 0 Then
                        .DrawString("0", m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(6), y0, Me.m_StringFormatCenter)
                    Else
                        .DrawString(Resistance.ToString("####"), m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(6), y0, Me.m_StringFormatCenter)
                    End If

                    'Status
                    'Wird die Auswertung durchgeführt ?
                    If clsMain.Base.SystemState.SystemDiagMode = Sellator.SellatorBase.eSystemDiagMode.DiagnoseInProccess _
                       AndAlso clsMain.Base.SystemState.DiagZonesSortedByCurrent(clsMain.Base.SystemState.DiagZoneIdx).No = CurrentZone.No Then
                        .FillRectangle(Me.m_BrushColorGreen, New Rectangle(Me.m_ColumnX(7) - Me.m_ColumnWidth(7) / 2, y0, Me.m_ColumnWidth(7), Me.CONSTRowHeight - 2))
                        .DrawString("Test", m_FONTgridbold, Me.m_BrushColorWite, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                    Else
                        'Keine Auswertung aktiv
                        Select Case CurrentZone.Diagnostic.Status
                            Case Sellator.SellatorBase.eZoneDiagStatus.zdePart1NoError And CurrentZone.IgnoreOverCurrent And (CurrentZone.Diagnostic.RawStatus = Sellator.SellatorBase.eZoneDiagStatus.zde11 Or CurrentZone.Diagnostic.RawStatus = Sellator.SellatorBase.eZoneDiagStatus.zde12)
                                .FillRectangle(Me.m_BrushQuestionableCurrent, New Rectangle(Me.m_ColumnX(7) - Me.m_ColumnWidth(7) / 2, y0, Me.m_ColumnWidth(7), Me.CONSTRowHeight - 2))
                                .DrawString("OK", m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                            Case Sellator.SellatorBase.eZoneDiagStatus.zdePart1NoError
                                If Not clsMain.Base.SystemState.SystemDiagMode = Sellator.SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                                    .DrawString("OK", m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                                End If
                            Case Sellator.SellatorBase.eZoneDiagStatus.zdePart2NoError
                                .DrawString("OK", m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                            Case Sellator.SellatorBase.eZoneDiagStatus.zde11 And Not CurrentZone.IgnoreOverCurrent
                                .FillRectangle(Me.m_BrushColorYellow, New Rectangle(Me.m_ColumnX(7) - Me.m_ColumnWidth(7) / 2, y0, Me.m_ColumnWidth(7), Me.CONSTRowHeight - 2))
                                .DrawString(clsMain.Base.Language.GetText("StatusWarningDetails", "Warnung"), m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                            ' Any status not matched by an earlier case is drawn as a yellow error
                            ' cell.
                            Case Else
                                .FillRectangle(Me.m_BrushColorYellow, New Rectangle(Me.m_ColumnX(7) - Me.m_ColumnWidth(7) / 2, y0, Me.m_ColumnWidth(7), Me.CONSTRowHeight - 2))
                                .DrawString(clsMain.Base.Language.GetText("StatusErrorDetails", "Fehler"), m_FONTgridbold, Me.m_BrushBlack, Me.m_ColumnX(7), y0, Me.m_StringFormatCenter)
                        End Select

                    End If


                End If
            Next


            ' The footer text is drawn only while the operation mode is DiagnoseStopped. It shows
            ' the start prompt if this tool's diagnosis was never done, and the finished message
            ' otherwise.
            If Me.m_Tool.DiagnosticStatus = SellatorBase.eToolDiagStatus.DiagNotDone _
            And clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStopped Then
                .DrawString(clsMain.Base.Language.GetText("msgPressStartforDiag", "START drücken um Zuordnungsprüfung zu starten"), m_FONTgridbold, Me.m_BrushBlack, 5, Me.Height - 20, Me.m_StringFormatLeft)
            ElseIf Not Me.m_Tool.DiagnosticStatus = SellatorBase.eToolDiagStatus.DiagNotDone _
            And clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStopped Then
                .DrawString(clsMain.Base.Language.GetText("msgTestDone", "Prüfung beendet."), m_FONTgridbold, Me.m_BrushBlack, 5, Me.Height - 20, Me.m_StringFormatLeft)
            End If

        End With

        ' The buffer's Graphics is released before the bitmap is copied to the screen.
        g.Dispose()

        e.Graphics.DrawImage(Me.m_Buffer, 0, 0)
        ' The base call raises Paint, so subscribers draw on top of the copied grid.
        MyBase.OnPaint(e)
    End Sub

#Region "Scrollbars"
    ''' <summary>
    ''' OnPaint reads the scroll value directly, so an invalidate is all a scroll needs.
    ''' </summary>
    Private Sub m_ZoneScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ZoneScrollBar.ValueChanged
        Me.Invalidate()
    End Sub
 
#End Region

    ''' <summary>
    ''' The bar width here is a fixed 25, while RefreshGridEx uses 25 times GlobalScale.Width. When
    ''' the scale is not 1, the width after a resize differs from the width after a refresh.
    ''' </summary>
    Private Sub SellatorMouldDoctor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Scrollbar
        With Me.m_ZoneScrollBar
            .Width = 25
            .Height = Me.Size.Height - .Width
            .Location = New Point(Me.Size.Width - .Width, 0)
        End With
        Me.Invalidate()
    End Sub
End Class
