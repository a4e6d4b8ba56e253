' Draws a three-band diagnostic chart for the zones of a Tool: temperature deviation from
' setpoint, leak-control rate level, and current heating step. Each zone gets one column, and a
' horizontal scroll bar moves a window of up to 32 columns over the zone list. SetTool must run
' first, because it sizes the control to its parent and creates the scroll bar. After that, every
' paint recomputes the layout in InitValues, draws into an offscreen bitmap and copies it to the
' screen. Mouse clicks are mapped back to a zone column and band, then raised as ZoneClick or
' GroupClick.
Option Explicit On

Public Class SellatorDiagnose
    Inherits Control

    Public Event ZoneClick(ByVal CurrentZone As Zone)
    Public Event GroupClick(ByVal CurrentGroup As Group)

    Private m_Tool As Tool
    Private m_CtrlSize As Size

    ''' <summary>
    ''' Number of zone columns drawn at once; the scroll bar range and the column pitch are both
    ''' derived from it.
    ''' </summary>
    Private Const CONSTMaxVisibleZones As Integer = 32

    'Drawing Parameters 
    Private m_Start_Y1 As Integer = CInt(110 * clsMain.GlobalScale.Height)
    ''' <summary>
    ''' Each m_Start_Y value is the bottom edge of a grid box, and the box reaches up by the
    ''' matching m_Grid_Height. These start values are overwritten by InitValues on every paint.
    ''' </summary>
    Private m_Start_Y2 As Integer = CInt(250 * clsMain.GlobalScale.Height)
    Private m_Start_Y3 As Integer = CInt(375 * clsMain.GlobalScale.Height)
    Private m_Grid_Height_1 As Integer = CInt(80 * clsMain.GlobalScale.Height)
    Private m_Grid_Height_2 As Integer = CInt(100 * clsMain.GlobalScale.Height)
    Private m_Grid_Height_3 As Integer = CInt(80 * clsMain.GlobalScale.Height)
    Private m_GridsBorderLeft As Integer = CInt(25 * clsMain.GlobalScale.Width)
    Private m_Grids_Width As Integer = CInt(m_CtrlSize.Width * clsMain.GlobalScale.Width - 30)
    Private m_ZoneWidth As Integer = CInt(14 * clsMain.GlobalScale.Width)
    ''' <summary>
    ''' Gap between two zone bars; added to m_ZoneWidth it gives the column pitch used for drawing
    ''' and for hit testing.
    ''' </summary>
    Private m_ZoneDelimiterWidth As Double = 1

    Private m_StdStringFormat As StringFormat

    'Buffer for Double Buffering
    Private m_Buffer As Bitmap

    'Private Brushes
    Private m_PenBlack As New Pen(System.Drawing.Color.Black, 1)
    Private m_PenRed As New Pen(System.Drawing.Color.Red, 1)
    Private m_FontHeaderDefault As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontHeaderBold As New Font("Arial", 12 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_FontDefault As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Regular)
    Private m_FontBold As New Font("Arial", 11 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_FontGridLables As New Font("Arial", 9 * clsMain.GlobalScale.Height, FontStyle.Bold)
    Private m_FontGridZoneNoLables As Font = Nothing
    Private m_BrushColorGreen As New SolidBrush(System.Drawing.Color.Green)
    Private m_BrushColorRed As New SolidBrush(System.Drawing.Color.Red)
    Private m_BrushColorWhite As New SolidBrush(System.Drawing.Color.White)
    Private m_BrushColorOrange As New SolidBrush(System.Drawing.Color.Orange)
    Private m_BrushColorLightBlue As New SolidBrush(System.Drawing.Color.LightBlue)
    Private m_BrushColorDarkBlue As New SolidBrush(System.Drawing.Color.DarkBlue)
    Private m_BrushBackground As New SolidBrush(System.Drawing.Color.FromArgb(217, 217, 217))
    Private m_BrushBlack As New SolidBrush(System.Drawing.Color.Black)

    Public Sub New()
        Me.m_Tool = Nothing
        Me.m_StdStringFormat = New StringFormat
        Me.m_StdStringFormat.Alignment = StringAlignment.Center
    End Sub
    ''' <summary>
    ''' Derives every vertical and horizontal layout value from the stored control size. It reads
    ''' m_ZoneScrollBar.Height, so the bar must already exist (SetTool creates it). Example at scale
    ''' 1 with a 640x425 control: Step_1 = (400/100)*10 = 40, so the bands sit at Y 100, 240 and 372
    ''' with heights 80, 88 and 88.
    ''' </summary>
    Public Sub InitValues()
        Dim Step_1 As Integer = CInt(((Me.m_CtrlSize.Height - m_ZoneScrollBar.Height) / 100) * 10 * clsMain.GlobalScale.Height)
        Me.m_Start_Y1 = 2.5 * Step_1
        Me.m_Start_Y2 = 6 * Step_1
        Me.m_Start_Y3 = 9.3 * Step_1

        Me.m_Grid_Height_1 = 2 * Step_1
        Me.m_Grid_Height_2 = 2.2 * Step_1
        Me.m_Grid_Height_3 = 2.2 * Step_1
        ' 30 pixels of the scaled width are kept back for the left label margin and the right
        ' edge; 640 wide gives 610.
        Me.m_Grids_Width = CInt(Me.m_CtrlSize.Width * clsMain.GlobalScale.Width - (30 * clsMain.GlobalScale.Width))
        Dim ZoneStep As Integer = Me.m_Grids_Width \ CONSTMaxVisibleZones
        ' The pitch is split 7/8 bar and 1/8 gap. For 610 \ 32 = 19, the bar is CInt(16.625) = 17
        ' and the gap is 2.
        Me.m_ZoneWidth = CInt(ZoneStep / 8 * 7)
        Me.m_ZoneDelimiterWidth = ZoneStep - Me.m_ZoneWidth
    End Sub
    ''' <summary>
    ''' On the first call only, the control takes its parent's size and creates the scroll bar along
    ''' its bottom edge. Every call then resets the scroll range for the new tool's zone count.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool)
        Me.m_Tool = T
        If Me.m_CtrlSize.IsEmpty Then
            ' Parent must be set before the first call, since its size becomes the fixed control
            ' size stored in m_CtrlSize.
            MyBase.Size = Me.Parent.Size
            Me.m_CtrlSize = MyBase.Size
            Me.m_ZoneScrollBar = New HScrollBar
            With Me.m_ZoneScrollBar
                .Height = 25
                .Width = Me.m_CtrlSize.Width
                .Location = New Point(0, Me.m_CtrlSize.Height - .Height)
                .SmallChange = 1
                .LargeChange = 1
                .Visible = True
                .Enabled = False
            End With
            Me.Controls.Add(Me.m_ZoneScrollBar)
        End If

        With Me.m_ZoneScrollBar
            ' The scroll value is the number of the first visible zone. With 40 zones, Maximum is
            ' 40 - 32 + 1 = 9. Because LargeChange is 1, the reachable values 1..9 show zones 1-32
            ' through 9-40.
            If Me.m_Tool.Zones.Count > CONSTMaxVisibleZones Then
                .Minimum = 1
                .Maximum = Me.m_Tool.Zones.Count - CONSTMaxVisibleZones + 1
                .Value = 1
                .Enabled = True
            Else
                .Minimum = 1
                .Maximum = 1
                .Value = 1
                .Enabled = False
            End If
        End With
    End Sub
    ''' <summary>
    ''' Lets a periodic caller request a repaint so the bars follow live zone values.
    ''' </summary>
    Public Sub SystemBeat()
        Me.Invalidate()
        Return
    End Sub

#Region "Mouse Events"
    Private WithEvents m_ZoneScrollBar As HScrollBar
    ''' <summary>
    ''' Left empty because OnPaint clears and covers the whole area from its buffer, so erasing the
    ''' background first would only add flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Return
    End Sub
    ''' <summary>
    ''' Turns a click into a zone number and a band. Clicks in the temperature or heating-step band
    ''' raise ZoneClick. Clicks in the leak band raise GroupClick for the nearest leak-controlled
    ''' zone. Clicks outside the grid width, or in no band, raise nothing.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Pos_X As Integer
        Dim ZoneI As Integer = 0
        Pos_X = 0
        'Test if Mouse Button pressed in valid x-Range
        If e.X < Me.m_GridsBorderLeft Or e.X > Me.m_GridsBorderLeft + Me.m_Grids_Width Then Exit Sub
        'Get the ZoneNo
        Pos_X = e.X - Me.m_GridsBorderLeft
        ' The column comes from the zone pitch, zone width plus delimiter. Example: pitch 19
        ' and Pos_X 40 give Floor(2.1 + 1) = 3, the third visible column.
        ZoneI = CInt(Math.Floor(Pos_X / (Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth) + 1))

        ' The column is checked against the zone count before the scroll offset is applied.
        If ZoneI < 1 Or ZoneI > Me.m_Tool.Zones.Count Then Exit Sub
        ' Visible column to zone number: with scroll value 3, column 2 becomes zone 4.
        ZoneI = ZoneI + (Me.m_ZoneScrollBar.Value - 1)

        Dim pZone As Zone
        'TempGrid
        If e.Y >= (Me.m_Start_Y1 - Me.m_Grid_Height_1) And e.Y <= Me.m_Start_Y1 Or _
           e.Y >= (Me.m_Start_Y3 - Me.m_Grid_Height_3) And e.Y <= Me.m_Start_Y3 Then
            RaiseEvent ZoneClick(Me.m_Tool.GetZoneByNo(ZoneI))
            'LeckageGrid
        ElseIf e.Y >= (Me.m_Start_Y2 - Me.m_Grid_Height_2) And e.Y <= Me.m_Start_Y2 Then
            pZone = Nothing
            ' Searches outward from the clicked zone, one distance step per pass. At each distance
            ' the left zone is checked before the right one. Example: if zone 5 has no
            ' leak-controlled group but zones 4 and 6 both do, zone 4 wins. If no zone qualifies,
            ' pZone stays Nothing and no event is raised.
            For i As Integer = 0 To Me.m_Tool.Zones.Count
                pZone = Nothing
                '1st Step search for the exact zone
                If i = 0 Then
                    If Me.m_Tool.GetZoneByNo(ZoneI).hasGroup Then
                        If Me.m_Tool.GetZoneByNo(ZoneI).Group.isLeakControlled Then
                            pZone = Me.m_Tool.GetZoneByNo(ZoneI)
                            Exit For
                        End If
                    End If
                Else
                    '2nd Step: check zones to the left
                    If (ZoneI - i >= 1) Then
                        If Me.m_Tool.GetZoneByNo(ZoneI - i).hasGroup Then
                            If Me.m_Tool.GetZoneByNo(ZoneI - i).Group.isLeakControlled Then
                                pZone = Me.m_Tool.GetZoneByNo(ZoneI - i)
                                Exit For
                            End If
                        End If
                    End If
                    '3rd Step: check zones to the right
                    If (ZoneI + i <= Me.m_Tool.Zones.Count) Then
                        If Me.m_Tool.GetZoneByNo(ZoneI + i).hasGroup Then
                            If Me.m_Tool.GetZoneByNo(ZoneI + i).Group.isLeakControlled Then
                                pZone = Me.m_Tool.GetZoneByNo(ZoneI + i)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            If Not pZone Is Nothing Then
                RaiseEvent GroupClick(pZone.Group)
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub
#End Region

#Region "Paint"
    ''' <summary>
    ''' Allows outside code to render the control through its own PaintEventArgs, using the same
    ''' path as a normal paint.
    ''' </summary>
    Public Sub MyPaint(ByVal e As PaintEventArgs)
        Me.OnPaint(e)
    End Sub
    ''' <summary>
    ''' Does nothing until a tool is set. Otherwise it recomputes the layout, redraws everything
    ''' into the cached bitmap and copies that bitmap onto the target Graphics in one step.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not Me.m_Tool Is Nothing Then
            Me.InitValues()
            ' The buffer is made once, at the control size at that moment, and reused on later
            ' paints.
            If Me.m_Buffer Is Nothing Then
                Me.m_Buffer = New Bitmap(MyBase.Width, Me.Height)
            End If
            Dim g As Graphics = Graphics.FromImage(Me.m_Buffer)

            g.Clear(MyBase.BackColor)

            ' The rotated zone-number font is rebuilt against the buffer's Graphics on each paint,
            ' so the previous instance is disposed first.
            If Not Me.m_FontGridZoneNoLables Is Nothing Then
                Me.m_FontGridZoneNoLables.Dispose()
            End If
            Me.m_FontGridZoneNoLables = clsPlattformDependent.CreateRotatedFont("Arial", 12 * clsMain.GlobalScale.Height, g)

            Me.PaintTool(g)
            e.Graphics.DrawImage(Me.m_Buffer, 0, 0)
            g.Dispose()

            MyBase.OnPaint(e)
        End If
    End Sub
#End Region

#Region "Print"
    ''' <summary>
    ''' Draws the three grid boxes, their axis labels, zone numbers and group keys, then calls
    ''' PaintZone for each zone inside the visible window. Layout fields must be current, which
    ''' OnPaint ensures by calling InitValues first.
    ''' </summary>
    Private Sub PaintTool(ByVal g As Graphics)
        Dim ZonePosIdx As Integer
        Dim ZoneStart As Integer = Me.m_ZoneScrollBar.Value ' first displayed zone number (from 1..100) 
        Dim drawRect As Rectangle
        Dim Offset_Y As Integer
        Dim Zone10 As Integer
        Dim GroupKey As String


        With g
            'Draw Gridbox temp
            .DrawString(clsMain.Base.Language.GetText("GraphHeader1", "Temp. Abweichung") & "  [" & clsMain.Base.SystemSettings.TempUnitString & "]", Me.m_FontBold, Me.m_BrushBlack, Me.m_GridsBorderLeft, Me.m_Start_Y1 - Me.m_Grid_Height_1 - 20)
            drawRect = New Rectangle(Me.m_GridsBorderLeft, Me.m_Start_Y1 - Me.m_Grid_Height_1, Me.m_Grids_Width, Me.m_Grid_Height_1)
            .DrawRectangle(Me.m_PenBlack, drawRect)
            'Draw Level lines
            For i As Integer = 1 To 3
                DrawDottedLine(CInt(Me.m_Start_Y1 - (i * Me.m_Grid_Height_1 / 4)), Me.m_GridsBorderLeft, Me.m_Grids_Width + Me.m_GridsBorderLeft, Me.m_PenBlack, g)
            Next
            'Draw Grid Value Text
            .DrawString("+" & Me.m_Tool.TempUpperLevel.ToString(), Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y1 - Me.m_Grid_Height_1, Me.m_StdStringFormat)
            .DrawString("-" & Me.m_Tool.TempLowerLevel.ToString(), Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y1 - (Me.m_Grid_Height_1 / 4) * (1), Me.m_StdStringFormat)

            '===========================================================================
            'Draw Gridbox leckage control
            .DrawString(clsMain.Base.Language.GetText("GraphHeader2", "Leckargeüberwachung") & " [%]", Me.m_FontBold, Me.m_BrushBlack, Me.m_GridsBorderLeft, Me.m_Start_Y2 - Me.m_Grid_Height_2 - 20)
            ' The learning-mode note is shown only while leak control is not ready and zone
            ' regulation is running.
            If Me.m_Tool.isLeckargeControlReady = False And clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then
                .DrawString(clsMain.Base.Language.GetText("LeakControlLearnModus", "(Lernmodus)"), Me.m_FontBold, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft + (Me.m_Grids_Width / 4 * 3)), Me.m_Start_Y2 - Me.m_Grid_Height_2 - 20)
            End If
            drawRect = New Rectangle(Me.m_GridsBorderLeft, Me.m_Start_Y2 - Me.m_Grid_Height_2, Me.m_Grids_Width, Me.m_Grid_Height_2)
            .DrawRectangle(Me.m_PenBlack, drawRect)
            'Draw Level lines
            For i As Integer = 1 To 3
                DrawDottedLine(CInt(Me.m_Start_Y2 - (i * Me.m_Grid_Height_2 / 4)), Me.m_GridsBorderLeft, Me.m_Grids_Width + Me.m_GridsBorderLeft, Me.m_PenBlack, g)
            Next
            'Draw Grid Value Text
            .DrawString("0", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y2, Me.m_StdStringFormat)
            .DrawString("25", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y2 - (Me.m_Grid_Height_2 / 4) * (1), Me.m_StdStringFormat)
            .DrawString("50", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y2 - (Me.m_Grid_Height_2 / 4) * (2), Me.m_StdStringFormat)
            .DrawString("75", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y2 - (Me.m_Grid_Height_2 / 4) * (3), Me.m_StdStringFormat)
            .DrawString("100", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y2 - (Me.m_Grid_Height_2 / 4) * (4), Me.m_StdStringFormat)

            '================================================================================================
            'Draw Gridbox heatingstep
            .DrawString(clsMain.Base.Language.GetText("GraphHeader3", "Stellgrad") & " [%]", Me.m_FontBold, Me.m_BrushBlack, Me.m_GridsBorderLeft, Me.m_Start_Y3 - Me.m_Grid_Height_3 - 20)
            drawRect = New Rectangle(Me.m_GridsBorderLeft, Me.m_Start_Y3 - Me.m_Grid_Height_3, Me.m_Grids_Width, Me.m_Grid_Height_3)
            .DrawRectangle(Me.m_PenBlack, drawRect)

            'Draw Level lines
            For i As Integer = 1 To 3
                DrawDottedLine(CInt(Me.m_Start_Y3 - (i * Me.m_Grid_Height_3 / 4)), Me.m_GridsBorderLeft, Me.m_Grids_Width + Me.m_GridsBorderLeft, Me.m_PenBlack, g)
            Next
            'Draw Grid Value Text
            .DrawString("0", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y3, Me.m_StdStringFormat)
            .DrawString("25", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y3 - (Me.m_Grid_Height_3 / 4) * (1), Me.m_StdStringFormat)
            .DrawString("50", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y3 - (Me.m_Grid_Height_3 / 4) * (2), Me.m_StdStringFormat)
            .DrawString("75", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y3 - (Me.m_Grid_Height_3 / 4) * (3), Me.m_StdStringFormat)
            ' The 100 label uses the full grid height, which equals four quarters.
            .DrawString("100", Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft / 2), Me.m_Start_Y3 - (Me.m_Grid_Height_3), Me.m_StdStringFormat)
            'Draw Zone Numbers
            Dim ZoneNoFormat As New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)
            ' Loops over all 32 visible columns, even when fewer zones exist. Zone labels are
            ' drawn for every column, but group keys only for existing zones.
            For i As Integer = ZoneStart To (CONSTMaxVisibleZones + (ZoneStart - 1))
                ZonePosIdx = i - ZoneStart
                Offset_Y = 18
                ' Multiples of ten show the whole display number, lower by 18 pixels. Other zones
                ' show only the last digit, 15 pixels below. Example: display number 23 prints
                ' "3", and 30 prints "30".
                Zone10 = clsMain.Base.SystemSettings.GetDisplayZoneNo(i) Mod 10
                If Zone10 = 0 Then
                    Zone10 = clsMain.Base.SystemSettings.GetDisplayZoneNo(i)
                Else
                    Offset_Y = 15
                End If
                ' The same number row is drawn under the temperature band and under the
                ' heating-step band. The x position is the column start plus half the font size.
                .DrawString(Zone10.ToString, Me.m_FontGridZoneNoLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft + Me.m_ZoneDelimiterWidth + (ZonePosIdx * (Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth)) + Me.m_FontGridZoneNoLables.Size / 2), Me.m_Start_Y1 + Offset_Y, ZoneNoFormat)
                .DrawString(Zone10.ToString, Me.m_FontGridZoneNoLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft + Me.m_ZoneDelimiterWidth + (ZonePosIdx * (Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth)) + Me.m_FontGridZoneNoLables.Size / 2), Me.m_Start_Y3 + Offset_Y, ZoneNoFormat)

                If i <= Me.m_Tool.Zones.Count Then
                    GroupKey = Me.m_Tool.GetZoneByNo(i).GroupKey
                    .DrawString(GroupKey.ToString, Me.m_FontGridLables, Me.m_BrushBlack, CInt(Me.m_GridsBorderLeft + Me.m_ZoneDelimiterWidth + 5 + (ZonePosIdx * (Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth))), Me.m_Start_Y2 + 5, Me.m_StdStringFormat)
                End If

            Next
            ZoneNoFormat.Dispose()
        End With
        Dim CZone As Zone
        ' Only zones whose number falls in the current window are painted, at column number minus
        ' first visible zone.
        For Each CZone In Me.m_Tool.Zones
            If CZone.No >= ZoneStart And CZone.No <= (CONSTMaxVisibleZones + (ZoneStart - 1)) Then
                ZonePosIdx = CZone.No - ZoneStart
                Me.PaintZone(CZone, g, ZonePosIdx)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Simulates a dotted line with 2-pixel dashes every 6 pixels. From x1 = 25, dashes start at
    ''' 25, 31, 37 and so on, with the last start no later than x2 - 3.
    ''' </summary>
    Private Sub DrawDottedLine(ByVal y As Integer, ByVal x1 As Integer, ByVal x2 As Integer, ByVal Pen As Pen, ByVal g As Graphics)
        Dim LabdaDotted As Integer = 3
        'Draw Level lines
        For i As Integer = x1 To (x2 - LabdaDotted) Step (LabdaDotted * 2)
            g.DrawLine(Pen, i, y, i + 1, y)
        Next
    End Sub
    ''' <summary>
    ''' Draws one zone's bars in its column. The temperature bar is always drawn; the leak bar only
    ''' for leak-controlled groups; the heating-step bar only when the zone is active and not in
    ''' summary mode. Example: column 2 with left border 25, pitch 19 and gap 2 starts at x = 25 +
    ''' 38 + 2 = 65.
    ''' </summary>
    Private Sub PaintZone(ByVal Z As Zone, ByVal g As Graphics, ByVal ZonePosIdx As Integer)
        Dim height As Integer
        Dim rect As Rectangle = New Rectangle
        height = 0
        Dim x As Integer = CInt(Me.m_GridsBorderLeft + (ZonePosIdx * (Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth)) + Me.m_ZoneDelimiterWidth)

        With g
            ' Positive when the actual temperature is above the setpoint.
            Dim DeltaTemp As Double = (Z.TempSetPoint(False) - Z.TempActualValue) * -1
            ' Inactive or summary-mode zones get only a thin white marker on the middle line. The
            ' early exit skips their leak and heating-step bars.
            If Z.isActiv = False Or Z.isAdjusterModeSummary Then
                height = 6
                rect = New Rectangle(x, CInt(Me.m_Start_Y1 - (Me.m_Grid_Height_1 / 2) - (height / 2)), Me.m_ZoneWidth, height)
                .FillRectangle(Me.m_BrushColorWhite, rect)
                Exit Sub
            ElseIf Math.Abs(DeltaTemp) <= 2 Then
                height = 6
                rect = New Rectangle(x, CInt(Me.m_Start_Y1 - (Me.m_Grid_Height_1 / 2) - (height / 2)), Me.m_ZoneWidth, height)
                .FillRectangle(Me.m_BrushColorGreen, rect)
            ElseIf DeltaTemp > 2 Then
                ' Bars above the line are scaled so that TempUpperLevel fills half the box, then
                ' capped there. Example: box 80 and upper level 10 give Δ 5 → 20 px green, and Δ
                ' 12 → 48 capped to 40, drawn red.
                height = CInt((((Me.m_Grid_Height_1 / 2) / (Me.m_Tool.TempUpperLevel)) * Math.Abs(DeltaTemp)))
                If height > (Me.m_Grid_Height_1 / 2) Then
                    height = CInt(Me.m_Grid_Height_1 / 2)
                End If
                rect = New Rectangle(x, CInt(Me.m_Start_Y1 - (Me.m_Grid_Height_1 / 2) - height), Me.m_ZoneWidth, height)
                If Math.Abs(DeltaTemp) > Me.m_Tool.TempUpperLevel Then
                    .FillRectangle(Me.m_BrushColorRed, rect)
                Else
                    .FillRectangle(Me.m_BrushColorGreen, rect)
                End If
            ElseIf DeltaTemp < 0 Then
                height = CInt(((Me.m_Grid_Height_1 / 2) / (Me.m_Tool.TempUpperLevel)) * Math.Abs(DeltaTemp))
                If height > (Me.m_Grid_Height_1 / 2) Then
                    height = CInt(Me.m_Grid_Height_1 / 2)
                End If
                rect = New Rectangle(x, CInt(Me.m_Start_Y1 - (Me.m_Grid_Height_1 / 2)), Me.m_ZoneWidth, height)
                If Math.Abs(DeltaTemp) > Me.m_Tool.TempLowerLevel Then
                    .FillRectangle(Me.m_BrushColorRed, rect)
                Else
                    .FillRectangle(Me.m_BrushColorGreen, rect)
                End If
            End If

            'Paint leakage history
            If Z.hasGroup Then
                If Z.Group.isLeakControlled Then
                    ' The leak bar height is the averaged rate level as a percentage of the leak
                    ' box height: 50% of 88 gives 44 px.
                    height = CInt(((Me.m_Grid_Height_2 / 100) * (Z.LeckargeControlRateLevelAvg)))
                    rect = New Rectangle(x, Me.m_Start_Y2 - height, Me.m_ZoneWidth, height)
                    Dim leakbrush As Brush = Nothing
                    ' Red or green shows the detection result once control is ready; dark blue
                    ' marks the learning phase.
                    If Z.LeckargeControlReady = True Then
                        If Z.isLeakDetected Then
                            leakbrush = Me.m_BrushColorRed
                        Else
                            leakbrush = Me.m_BrushColorGreen
                        End If
                    Else
                        leakbrush = Me.m_BrushColorDarkBlue
                    End If
                    .FillRectangle(leakbrush, rect)
                    'Draw Tool Parameter Leckage Line From Setup in Red if exists       
                    height = CInt(((Me.m_Grid_Height_2 / 100) * (Z.Group.RateLevel)))
                    ' The group's configured rate level is drawn as a 2-pixel red line. It spans
                    ' the bar plus the following gap, so neighbouring zones of a group form a
                    ' continuous line.
                    .DrawLine(Me.m_PenRed, x, Me.m_Start_Y2 - height, CInt(x + Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth), Me.m_Start_Y2 - height)
                    .DrawLine(Me.m_PenRed, x, Me.m_Start_Y2 - height + 1, CInt(x + Me.m_ZoneWidth + Me.m_ZoneDelimiterWidth), Me.m_Start_Y2 - height + 1)
                End If
            End If

            'Paint zone rate level of current heating step
            height = CInt(((Me.m_Grid_Height_3 / 100) * (Z.RateLevelActual)))
            rect = New Rectangle(x, Me.m_Start_Y3 - height, Me.m_ZoneWidth, height)
            .FillRectangle(Me.m_BrushColorDarkBlue, rect)
        End With

    End Sub

    ''' <summary>
    ''' Scrolling changes which zones are visible, so a repaint is requested.
    ''' </summary>
    Private Sub m_ZoneScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ZoneScrollBar.ValueChanged
        Me.Invalidate()
    End Sub

#End Region

End Class
