' Draws a grid of zone tiles for a Tool and maps mouse clicks back to zones. SetTool stores the
' tool and box type, and each paint first runs InitValues to derive the grid size and cell sizes
' from the box type and current control size. OnPaint then draws each zone into an off-screen
' bitmap through PaintZoneDynamic and copies that bitmap to the screen in one step. SystemBeat
' flips a shared flag that makes adapting zones alternate their text between paints. OnMouseUp
' uses the same grid values that the last paint computed, turns the click into a 1-based row-major
' index, and raises ZoneClick.
Imports System.Drawing.Drawing2D
Public Class SellatorBox
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Recomputes the layout on every paint, so a resize or a new box type takes effect without
    ''' extra calls. Every named box type gets a grid with at least that many cells; for example,
    ''' bt20 gives 4 rows by 5 columns, and bt4 shares the 2x4 grid of bt8.
    ''' </summary>
    Private Sub InitValues()

        Select Case m_BoxType
            Case eBoxType.bt4, eBoxType.bt8
                m_Rows = 2
                m_Columns = 4
            Case eBoxType.bt12
                m_Rows = 3
                m_Columns = 4
            Case eBoxType.bt16
                m_Rows = 4
                m_Columns = 4
            Case eBoxType.bt20
                m_Rows = 4
                m_Columns = 5
            Case eBoxType.bt24
                m_Rows = 4
                m_Columns = 6
            Case eBoxType.bt28
                m_Rows = 4
                m_Columns = 7
            Case eBoxType.bt32
                m_Rows = 4
                m_Columns = 8
            Case eBoxType.bt40
                m_Rows = 5
                m_Columns = 8
            Case eBoxType.bt48
                m_Rows = 6
                m_Columns = 8
            Case eBoxType.bt56
                m_Rows = 7
                m_Columns = 8
            Case eBoxType.bt64
                m_Rows = 8
                m_Columns = 8
            Case eBoxType.bt72
                m_Rows = 9
                m_Columns = 8
            Case eBoxType.bt80
                m_Rows = 10
                m_Columns = 8
            Case eBoxType.bt88
                m_Rows = 11
                m_Columns = 8
            Case eBoxType.bt96
                m_Rows = 8
                m_Columns = 12
            Case eBoxType.bt120
                m_Rows = 12
                m_Columns = 10
            Case eBoxType.bt144
                m_Rows = 12
                m_Columns = 12
            Case eBoxType.bt196
                m_Rows = 14
                m_Columns = 14
            Case eBoxType.bt160
                m_Rows = 8
                m_Columns = 20
            Case eBoxType.bt104
                m_Rows = 8
                m_Columns = 13
            Case Else
                ' Reached only for an integer cast to eBoxType that matches no member. For
                ' example, 30 gives Sqrt(30)+1 = 6.48, which converts to a 6x6 grid.
                m_Rows = CType(Math.Sqrt(CInt(m_BoxType)) + 1, Integer)
                m_Columns = CType(Math.Sqrt(CInt(m_BoxType)) + 1, Integer)
        End Select

        ' The template font is created once, as Arial 16 bold, and kept for the life of the
        ' control. MinimizeFontSize uses only its name and style, and returns this same object
        ' when nothing fits.
        If m_FontTemplate Is Nothing Then m_FontTemplate = New Font("Arial", 16, FontStyle.Bold)
        ' The rate level bar appears for box types up to 96 zones; bt104 and larger leave it out
        ' to save tile width.
        m_ShowRateLevelBar = (CInt(m_BoxType) <= 96)

        ' Converting to Integer rounds half to even. For example, a width of 500 over 8 columns
        ' gives 62.5-0.5 = 62, and a height of 300 over 4 rows gives 74.5, which becomes 74, so
        ' tiles can fall a pixel short of the control edge.
        m_ColWidth = CType((((Width) / m_Columns) - 0.5), Integer)
        m_RowHeight = CType((((Height) / m_Rows) - 0.5), Integer)
        ' The tile is split by this value: a top band starts 4 px down and is TopPartHeight-4
        ' tall, and a middle band of 2*TopPartHeight-8 follows it. With a row height of 74,
        ' TopPartHeight is 25 and the bands end at 71.
        m_TopPartHeight = CType(m_RowHeight / 3, Integer)

    End Sub

    ''' <summary>
    ''' This is the tool whose Zones are painted and returned by ZoneClick. While it is Nothing,
    ''' nothing but the gray background is drawn.
    ''' </summary>
    Private m_Tool As Tool

    ''' <summary>
    ''' The integer value of the box type is also used as a number: it caps which zones OnPaint
    ''' draws and picks the caption, font and rate bar thresholds in PaintZoneDynamic.
    ''' </summary>
    Private m_BoxType As eBoxType

    ''' <summary>
    ''' The row and column counts stay 0 until the first paint, and OnMouseUp relies on that to
    ''' ignore clicks that come before any layout exists.
    ''' </summary>
    Private m_Rows As Integer = 0

    Private m_Columns As Integer = 0

    ''' <summary>
    ''' The pixel width and height of one cell, shared by the painting code and the hit test in
    ''' OnMouseUp.
    ''' </summary>
    Private m_ColWidth As Integer = 0

    Private m_RowHeight As Integer = 0

    Private m_TopPartHeight As Integer

    Private Const CONSTBorderWidth As Integer = 4

    ''' <summary>
    ''' Each member's value equals the zone count in its name, and the code uses that value
    ''' numerically rather than only as a label.
    ''' </summary>
    Public Enum eBoxType
        bt4 = 4
        bt8 = 8
        bt12 = 12
        bt16 = 16
        bt20 = 20
        bt24 = 24
        bt28 = 28
        bt32 = 32
        bt40 = 40
        bt48 = 48
        bt56 = 56
        bt64 = 64
        bt72 = 72
        bt80 = 80
        bt88 = 88
        bt96 = 96
        bt120 = 120
        bt144 = 144
        bt160 = 160
        bt196 = 196
        bt104 = 104
    End Enum

    ''' <summary>
    ''' SystemBeat flips this flag, so an adapting zone shows "ADA" on one paint and its actual
    ''' temperature on the next.
    ''' </summary>
    Dim m_SystemBeatToggle As Boolean

    Dim m_FontTemplate As Font

    Dim m_ShowRateLevelBar As Boolean

    ''' <summary>
    ''' Left empty so the background is not erased before OnPaint. The buffer image covers the whole
    ''' control anyway, so skipping the erase avoids a visible flash.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Invalidates so the next paint recomputes cell sizes for the new size and reallocates the
    ''' buffer.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Lets a caller run the same drawing path against a PaintEventArgs it supplies.
    ''' </summary>
    Public Sub MyPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.OnPaint(e)
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim PixelposX As Integer = 0
        Dim PixelposY As Integer = 0

        Dim g As Graphics

        ' Must run before any drawing, because the cell sizes and fonts below come from the values
        ' it sets.
        InitValues()

        ' The buffer is created at the control's size and recreated when that size changes;
        ' other paints reuse it.
        If m_Buffer Is Nothing OrElse m_Buffer.Size <> Me.Size Then
            ' Releases the old bitmap before a new one of the current size replaces it.
            If m_Buffer IsNot Nothing Then m_Buffer.Dispose()
            m_Buffer = New System.Drawing.Bitmap(Width, Height)
        End If

        g = Graphics.FromImage(m_Buffer)

        ' Clears to dark gray, so cells without a zone and the pixel strip left by rounding look
        ' like tile borders.
        g.Clear(Color.DarkGray)

        If Not m_Tool Is Nothing Then
            ' Zones are painted in collection order, and the loop stops after drawing the first
            ' zone whose No reaches the box type. With bt16, the zone numbered 16 is still drawn
            ' and the ones after it are not.
            For Each z As Zone In m_Tool.Zones

                PaintZoneDynamic(z, g)

                If z.No >= m_BoxType Then
                    Exit For
                End If
            Next
        End If

        ' The finished bitmap is copied to the screen in one call, so partially drawn tiles are
        ' never visible.
        e.Graphics.DrawImage(m_Buffer, 0, 0)
        g.Dispose()

    End Sub

    Dim m_Buffer As System.Drawing.Bitmap


    ''' <summary>
    ''' Tries sizes from 14 down to 4 and returns the first font whose measured text fits within
    ''' MaxSize. Each font that does not fit is disposed. If even size 4 does not fit, the caller
    ''' gets SourceFont itself, so callers must not dispose the result when it is the template.
    ''' </summary>
    Private Function MinimizeFontSize(ByVal Gx As Graphics, ByVal SourceFont As Font, ByVal MaxSize As Size, ByVal Text As String) As Font
        Dim FontSize As Integer = 14
        Dim a As System.Drawing.SizeF
        Dim NewFont As System.Drawing.Font
        Do
            NewFont = New System.Drawing.Font(SourceFont.Name, FontSize, SourceFont.Style)

            a = Gx.MeasureString(Text, NewFont)
            If a.Width <= MaxSize.Width And a.Height <= MaxSize.Height Then
                Return NewFont
            End If

            NewFont.Dispose()
            FontSize -= 1
        Loop While FontSize >= 4

        Return SourceFont
    End Function

    ''' <summary>
    ''' Draws one tile: a dark gray frame, a blue header band with the number or caption, and a
    ''' coloured middle band with the actual value, the set point or parallel information, and an
    ''' optional rate level bar. It fits fonts to the cell size and disposes every GDI object it
    ''' creates before returning.
    ''' </summary>
    Private Sub PaintZoneDynamic(ByVal CurrentZone As Zone, ByVal Graphics As Graphics)
        Dim PixelposX As Integer = 0
        Dim PixelposY As Integer = 0
        Dim BorderBrush As SolidBrush
        Dim SBT As SolidBrush
        Dim SBA As SolidBrush
        Dim SBE As SolidBrush
        Dim SBS As SolidBrush
        Dim SBSB As SolidBrush
        Dim SBSX As SolidBrush
        Dim SBCC As SolidBrush
        Dim SBCB As SolidBrush

        Dim SBL As SolidBrush

        Dim Spalte As Integer = 0

        Dim Zeile As Integer = 0

        Dim y_Center As Integer
        Dim x_Center As Integer

        Dim Myfont As Font

        Dim textsize As System.Drawing.SizeF

        Dim Pen As System.Drawing.Pen

        Dim r As Rectangle

        Pen = New Pen(Color.Gray, 2)

        Dim sf As StringFormat = New StringFormat
        sf.Alignment = StringAlignment.Center

        BorderBrush = New SolidBrush(Color.DarkGray)
        SBT = New SolidBrush(Color.FromArgb(31, 70, 125))
        SBA = New SolidBrush(Color.Yellow)
        SBE = New SolidBrush(Color.Red)
        SBS = New SolidBrush(Color.White)
        SBSB = New SolidBrush(Color.LightCyan)
        SBSX = New SolidBrush(Color.Black)
        SBCC = New SolidBrush(Color.DarkGray)
        SBCB = New SolidBrush(Color.DarkBlue)

        SBL = New SolidBrush(Color.LightBlue)

        ' Turns the 1-based zone number into a row-major cell. With 8 columns, No 8 gives Mod 0,
        ' so the column is 8 and the row is 8/8 = 1. No 9 gives column 1 and row (9-1)/8+1 = 2.
        Spalte = CurrentZone.No Mod Me.m_Columns

        x_Center = 0

        If Spalte = 0 Then
            Spalte = m_Columns
            Zeile = CType((CurrentZone.No / m_Columns), Integer)
        Else
            Zeile = CType(((CurrentZone.No - Spalte) / m_Columns) + 1, Integer)
        End If

        ' Converts to zero-based indices. Zone 1 therefore lands in the top-left cell, and zone 9
        ' with 8 columns lands in column 0, row 1.
        Zeile -= 1
        Spalte -= 1

        'Hintergrund aufs Zonenobjekt zeichnen
        With Graphics

            'OuterBorder zeichnen
            r = New Rectangle((Spalte * m_ColWidth), (Zeile * m_RowHeight), (m_ColWidth), (m_RowHeight))
            ' The whole cell is filled in the frame colour first, so the inset bands leave a 4 px
            ' border around them.
            .FillRectangle(BorderBrush, r)

            'Top Border malen
            r = New Rectangle((Spalte * m_ColWidth) + 4, (Zeile * m_RowHeight) + 4, (m_ColWidth) - 8, m_TopPartHeight - 4)
            .FillRectangle(SBT, r)

            r = New Rectangle((Spalte * m_ColWidth) + 4, (Zeile * m_RowHeight) + m_TopPartHeight + 4, (m_ColWidth) - 8, 2 * m_TopPartHeight - 8)

            ' Any warning or running adaptation turns an active zone's middle band red. Otherwise
            ' regulation zones are yellow and all other zone types light blue.
            If (CurrentZone.isTempWarning Or CurrentZone.isCurrentWarning Or CurrentZone.isAdaptionInProcess) And CurrentZone.isActiv Then
                .FillRectangle(SBE, r)
            ElseIf CurrentZone.ZoneTyp = eZoneTyp.ztRegulation Then
                .FillRectangle(SBA, r)
            Else
                .FillRectangle(SBL, r)
            End If

            ' Box types up to 48 have room for the caption. The check is on Name being non-empty,
            ' while the text drawn is Caption.
            If CInt(m_BoxType) <= 48 And CurrentZone.Name <> "" Then
                Myfont = MinimizeFontSize(Graphics, m_FontTemplate, New Size(m_ColWidth, m_TopPartHeight - 4), CurrentZone.Caption)
                textsize = .MeasureString(CurrentZone.Caption, Myfont)

                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                Dim y As Integer
                y = m_TopPartHeight - 8
                ' The caption is centred at a quarter of the band and the group key at three
                ' quarters. With TopPartHeight 25, y is 17, so the centres sit 8.25 and 16.75 px
                ' below the row top, each minus half the text height.
                y_Center = (Zeile * m_RowHeight) + 4 + (0.25 * (y)) - (textsize.Height / 2)
                .DrawString(CurrentZone.Caption, Myfont, SBS, x_Center, y_Center, sf)

                If CurrentZone.hasGroup Then
                    x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                    y_Center = (Zeile * m_RowHeight) + 4 + (0.75 * (y)) - (textsize.Height / 2)
                    .DrawString(CurrentZone.GroupKey.ToString, Myfont, SBS, x_Center, y_Center, sf)
                End If

            Else

                Myfont = MinimizeFontSize(Graphics, m_FontTemplate, New Size(m_ColWidth, m_TopPartHeight - 8), CurrentZone.DisplayNo)

                textsize = .MeasureString(CurrentZone.DisplayNo, Myfont)

                ' Without a group key, a regulation zone shows its number centred. Otherwise the
                ' number sits at one third of the width and the group key, or "M" for other zone
                ' types, at two thirds.
                If CurrentZone.GroupKey = "" And CurrentZone.ZoneTyp = eZoneTyp.ztRegulation Then
                    x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                    ' Half the font size in points stands in for half the text height when
                    ' centring in the header band.
                    y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (Myfont.Size / 2)
                    .DrawString(CurrentZone.DisplayNo.ToString, Myfont, SBS, x_Center, y_Center, sf)
                Else
                    x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 3)
                    y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (Myfont.Size / 2)
                    .DrawString(CurrentZone.DisplayNo.ToString, Myfont, SBS, x_Center, y_Center, sf)

                    x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 3 * 2)
                    y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (Myfont.Size / 2)

                    .DrawString(IIf(CurrentZone.ZoneTyp = eZoneTyp.ztRegulation, CurrentZone.GroupKey.ToString, "M"), Myfont, SBS, x_Center, y_Center, sf)
                End If

            End If


            '<Main> Temperatur/Sensor:
            If Myfont IsNot m_FontTemplate Then Myfont.Dispose()
            ' Fitting the font to "AAA" gives every middle band text one size for this cell,
            ' whatever characters it contains.
            Myfont = MinimizeFontSize(Graphics, m_FontTemplate, New Size(m_ColWidth, m_TopPartHeight - 8), "AAA")

            textsize = .MeasureString("AAA", Myfont)
            If CurrentZone.isActiv Then

                ' When the rate level bar is shown, text moves 10 px right to clear the bar drawn
                ' at the tile's left edge.
                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2) + IIf(m_ShowRateLevelBar, 10, 0)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight) + (m_TopPartHeight / 2) - (Myfont.Size / 2) + 4

                ' A sensor error takes precedence over adaptation, and adaptation takes precedence
                ' over the plain reading. Format "##0" shows no decimals, so 234.6 reads "235".
                If Not CurrentZone.hasSensorError Then
                    If CurrentZone.isAdaptionInProcess Then
                        If m_SystemBeatToggle Then
                            .DrawString("ADA", Myfont, SBSX, x_Center, y_Center, sf)
                        Else
                            .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), Myfont, SBSX, x_Center, y_Center, sf)
                        End If
                    Else
                        .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), Myfont, SBSX, x_Center, y_Center, sf)
                    End If

                Else
                    ' A sensor break and the other sensor error state get different texts from the
                    ' language object.
                    If CurrentZone.SensorState = eSensorState.seSensorBreak Then
                        .DrawString(clsMain.Base.Language.GetSensor_FB, Myfont, SBSX, x_Center, y_Center, sf)
                    Else
                        .DrawString(clsMain.Base.Language.GetSensor_POL, Myfont, SBSX, x_Center, y_Center, sf)

                    End If

                End If

                '<Main> Word
                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2) + IIf(m_ShowRateLevelBar, 10, 0)
                Dim y As Integer = 2 * m_TopPartHeight - 8
                ' The second line is centred at three quarters of the middle band. With
                ' TopPartHeight 25, y is 42, so it sits 31.5 px below the band start, minus half
                ' the font size.
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight) + (0.75 * y) - (Myfont.Size / 2)

                ' A parallel zone shows its partner's number. A non-zero delta adds a signed
                ' percent, so 5 becomes "P3 +5%" and -5 becomes "P3 -5%", and the text moves 10 px
                ' right to fit the longer string.
                If CurrentZone.hasParallelZone Then
                    If CurrentZone.ParallelZoneRateLevelDelta = 0 Then
                        .DrawString("P" & CurrentZone.ParallelZoneNo.ToString, Myfont, SBSX, x_Center, y_Center, sf)
                    Else
                        x_Center += 10
                        Dim s As String = "P" + CurrentZone.ParallelZoneNo.ToString + " " + CurrentZone.ParallelZoneRateLevelDelta.ToString("+#0;-#0") + "%"
                        .DrawString(s, Myfont, SBSX, x_Center, y_Center, sf)
                    End If
                Else
                    'Normale Zone
                    If CurrentZone.isAdjusterModeManual Then
                        .DrawString(clsMain.Base.Language.GetSensor_STL, Myfont, SBSX, x_Center, y_Center, sf)

                    Else
                        .DrawString(CurrentZone.TempSetPointDisplay.ToString("##0"), Myfont, SBSX, x_Center, y_Center, sf)
                    End If
                End If

                ' The bar has a full-height gray background, then a dark blue fill that grows up
                ' from the bottom in proportion to RateLevelActual as a percent.
                If m_ShowRateLevelBar = True And CurrentZone.ZoneTyp = eZoneTyp.ztRegulation Then
                    'Hintergrund RL:
                    Dim PosX As Integer = (Spalte * m_ColWidth) + 4 + 2
                    Dim PosY As Integer = (Zeile * m_RowHeight) + (m_TopPartHeight) + 4 + 2
                    Dim sizeY As Integer = (2 * m_TopPartHeight) - 8 - 2

                    r = New Rectangle(PosX, PosY, 10, sizeY)

                    .FillRectangle(SBCC, r)

                    Dim SizeY2 As Integer
                    Dim PosY2 As Integer

                    ' The "/" operator divides in floating point, so sizeY/100 is not cut to 0.
                    ' With sizeY 40 and a level of 50, SizeY2 is 20 and the fill starts 20 px
                    ' down, covering the lower half.
                    SizeY2 = (sizeY / 100) * CurrentZone.RateLevelActual
                    PosY2 = PosY + (sizeY - SizeY2)

                    r = New Rectangle(PosX, PosY2, 10, SizeY2)

                    .FillRectangle(SBCB, r)

                End If
            Else
                If Myfont IsNot m_FontTemplate Then Myfont.Dispose()
                ' An inactive zone shows only "OFF", with its font fitted to that word.
                Myfont = MinimizeFontSize(Graphics, m_FontTemplate, New Size(m_ColWidth, m_TopPartHeight - 8), "OFF")
                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight) + (m_TopPartHeight) - (Myfont.Size)
                .DrawString("OFF", Myfont, SBSX, x_Center, y_Center, sf)

            End If

        End With

        ' Each paint allocates its own pen, brushes and string format, so all of them are released
        ' here. The fitted font is released too, unless it is the template.
        If Myfont IsNot m_FontTemplate Then Myfont.Dispose()
        Pen.Dispose()
        sf.Dispose()
        BorderBrush.Dispose()
        SBT.Dispose()
        SBA.Dispose()
        SBE.Dispose()
        SBS.Dispose()
        SBSB.Dispose()
        SBSX.Dispose()
        SBCC.Dispose()
        SBCB.Dispose()
        SBL.Dispose()

    End Sub

    ''' <summary>
    ''' Alles was einmal vor der Toolreception konstant war. also pro Tool konstant
    ''' </summary>
    Private Sub PaintZone(ByVal CurrentZone As Zone, ByVal Graphics As Graphics)
        ' Draws the same tile layout and colours with the template font at its fixed size instead
        ' of fitted fonts. Box types above 96 get small pixel nudges to text positions. The rate
        ' bar depends only on the box type being at most 96, and the red band ignores current
        ' warnings.
        Dim PixelposX As Integer = 0
        Dim PixelposY As Integer = 0
        Dim BorderBrush As SolidBrush
        Dim SBT As SolidBrush
        Dim SBA As SolidBrush
        Dim SBE As SolidBrush
        Dim SBS As SolidBrush
        Dim SBSB As SolidBrush
        Dim SBSX As SolidBrush
        Dim SBCC As SolidBrush
        Dim SBCB As SolidBrush

        Dim SBL As SolidBrush

        Dim Spalte As Integer = 0

        Dim Zeile As Integer = 0

        Dim y_Center As Integer
        Dim x_Center As Integer

        Dim Pen As System.Drawing.Pen

        Dim r As Rectangle

        Pen = New Pen(Color.Gray, 2)

        Dim sf As StringFormat = New StringFormat
        sf.Alignment = StringAlignment.Center

        BorderBrush = New SolidBrush(Color.DarkGray)
        SBT = New SolidBrush(Color.FromArgb(31, 70, 125))
        SBA = New SolidBrush(Color.Yellow)
        SBE = New SolidBrush(Color.Red)
        SBS = New SolidBrush(Color.White)
        SBSB = New SolidBrush(Color.LightCyan)
        SBSX = New SolidBrush(Color.Black)
        SBCC = New SolidBrush(Color.DarkGray)
        SBCB = New SolidBrush(Color.DarkBlue)

        SBL = New SolidBrush(Color.LightBlue)

        ' Uses the same number-to-cell mapping as PaintZoneDynamic, so both place a zone in the
        ' same cell.
        Spalte = CurrentZone.No Mod Me.m_Columns

        x_Center = 0

        If Spalte = 0 Then
            Spalte = m_Columns
            Zeile = CType((CurrentZone.No / m_Columns), Integer)
        Else
            Zeile = CType(((CurrentZone.No - Spalte) / m_Columns) + 1, Integer)
        End If

        Zeile -= 1
        Spalte -= 1

        'Hintergrund aufs Zonenobjekt zeichnen
        With Graphics

            'OuterBorder zeichnen
            r = New Rectangle((Spalte * m_ColWidth), (Zeile * m_RowHeight), (m_ColWidth), (m_RowHeight))
            .FillRectangle(BorderBrush, r)

            'Top Border malen
            r = New Rectangle((Spalte * m_ColWidth) + 4, (Zeile * m_RowHeight) + 4, (m_ColWidth) - 8, m_TopPartHeight - 4)
            .FillRectangle(SBT, r)

            r = New Rectangle((Spalte * m_ColWidth) + 4, (Zeile * m_RowHeight) + m_TopPartHeight + 4, (m_ColWidth) - 8, 2 * m_TopPartHeight - 8)

            If (CurrentZone.isTempWarning Or CurrentZone.isAdaptionInProcess) And CurrentZone.isActiv Then
                .FillRectangle(SBE, r)
            ElseIf CurrentZone.ZoneTyp = eZoneTyp.ztRegulation Then
                .FillRectangle(SBA, r)
            Else
                .FillRectangle(SBL, r)
            End If

            If CurrentZone.GroupKey = "" And CurrentZone.ZoneTyp = eZoneTyp.ztRegulation Then
                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (m_FontTemplate.Size / 2)
                If CInt(m_BoxType) > 96 Then
                    y_Center -= 1
                End If
                .DrawString(CurrentZone.DisplayNo.ToString, m_FontTemplate, SBS, x_Center, y_Center, sf)
            Else
                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 3)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (m_FontTemplate.Size / 2)
                If CInt(m_BoxType) > 96 Then
                    y_Center -= 1
                End If
                .DrawString(CurrentZone.DisplayNo.ToString, m_FontTemplate, SBS, x_Center, y_Center, sf)

                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 3 * 2)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight / 2) - (m_FontTemplate.Size / 2)
                If CInt(m_BoxType) > 96 Then
                    y_Center -= 1
                End If

                .DrawString(IIf(CurrentZone.ZoneTyp = eZoneTyp.ztRegulation, CurrentZone.GroupKey.ToString, "M"), m_FontTemplate, SBS, x_Center, y_Center, sf)
            End If

            If CurrentZone.isActiv Then

                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                ' The temperature is placed two font sizes above the band boundary, and box types
                ' above 96 move it 5 px down.
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight) + (m_TopPartHeight) - (m_FontTemplate.Size * 2)
                If CInt(m_BoxType) > 96 Then
                    y_Center += 5
                End If
                'Main-Temp:
                '==========

                If Not CurrentZone.hasSensorError Then

                    If CurrentZone.isAdaptionInProcess Then

                        If m_SystemBeatToggle Then
                            .DrawString("ADA", m_FontTemplate, SBSX, x_Center, y_Center, sf)

                        Else
                            .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), m_FontTemplate, SBSX, x_Center, y_Center, sf)

                        End If

                    Else

                        .DrawString(CurrentZone.TempActualValueDisplay.ToString("##0"), m_FontTemplate, SBSX, x_Center, y_Center, sf)

                    End If

                Else

                    If CurrentZone.SensorState = eSensorState.seSensorBreak Then

                        .DrawString(clsMain.Base.Language.GetSensor_FB, m_FontTemplate, SBSX, x_Center, y_Center, sf)
                    Else

                        .DrawString(clsMain.Base.Language.GetSensor_POL, m_FontTemplate, SBSX, x_Center, y_Center, sf)

                    End If

                End If

                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                y_Center = (Zeile * m_RowHeight) + m_TopPartHeight + m_TopPartHeight
                If CInt(m_BoxType) > 96 Then
                    y_Center -= 2
                End If

                'Word
                If CurrentZone.hasParallelZone Then
                    If CurrentZone.ParallelZoneRateLevelDelta = 0 Then

                        .DrawString("P" & CurrentZone.ParallelZoneNo.ToString, m_FontTemplate, SBSX, x_Center, y_Center, sf)

                    Else
                        x_Center += 10
                        Dim s As String = "P" + CurrentZone.ParallelZoneNo.ToString + " " + CurrentZone.ParallelZoneRateLevelDelta.ToString("+#0;-#0") + "%"
                        .DrawString(s, m_FontTemplate, SBSX, x_Center, y_Center, sf)

                    End If

                Else
                    'Normale Zone
                    If CurrentZone.isAdjusterModeManual Then
                        .DrawString(clsMain.Base.Language.GetSensor_STL, m_FontTemplate, SBSX, x_Center, y_Center, sf)
                    Else
                        .DrawString(CurrentZone.TempSetPointDisplay.ToString("##0"), m_FontTemplate, SBSX, x_Center, y_Center, sf)
                    End If

                End If

                If CInt(m_BoxType) <= 96 Then

                    'Hintergrund RL:
                    Dim PosX As Integer = (Spalte * m_ColWidth) + 4 + 2
                    Dim PosY As Integer = (Zeile * m_RowHeight) + (m_TopPartHeight) + 4 + 2
                    Dim sizeY As Integer = (2 * m_TopPartHeight) - 8 - 2

                    r = New Rectangle(PosX, PosY, 10, sizeY)

                    .FillRectangle(SBCC, r)

                    Dim SizeY2 As Integer
                    Dim PosY2 As Integer

                    ' Uses the same bottom-up fill as PaintZoneDynamic: 40 px at a level of 50
                    ' gives a 20 px fill.
                    SizeY2 = (sizeY / 100) * CurrentZone.RateLevelActual
                    PosY2 = PosY + (sizeY - SizeY2)

                    r = New Rectangle(PosX, PosY2, 10, SizeY2)

                    .FillRectangle(SBCB, r)

                End If
            Else

                x_Center = (Spalte * m_ColWidth) + (m_ColWidth / 2)
                y_Center = (Zeile * m_RowHeight) + (m_TopPartHeight) + (m_TopPartHeight) - (m_FontTemplate.Size)
                .DrawString("OFF", m_FontTemplate, SBSX, x_Center, y_Center, sf)

            End If
        End With


    End Sub

    ''' <summary>
    ''' Finds the first column and row whose span holds the click. Both ends of each span count, so
    ''' a click on a shared edge goes to the left or upper cell. Clicks in the strip beyond the
    ''' grid, or before the first paint when the counts are 0, match nothing and raise no event.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim ColumnNo As Integer = -1
        Dim RowNo As Integer = -1

        For col As Integer = 0 To Me.m_Columns - 1
            If e.X >= (col * m_ColWidth) And e.X <= ((col * m_ColWidth) + m_ColWidth) Then
                ColumnNo = col + 1
                Exit For
            End If
        Next

        For row As Integer = 0 To Me.m_Rows - 1
            If e.Y >= (row * m_RowHeight) And e.Y <= ((row * m_RowHeight) + m_RowHeight) Then
                RowNo = row + 1
                Exit For
            End If
        Next

        If ColumnNo <> -1 And RowNo <> -1 Then
            Dim ZoneID As Integer
            ' Gives the 1-based row-major index. With 8 columns, row 2 and column 3 give 8+3 = 11,
            ' which becomes Zones(10). The zone is picked by its position in the collection, not
            ' by its No.
            ZoneID = (((RowNo - 1) * m_Columns) + ColumnNo)
            ' Cells past the last zone, such as empty cells in a partly filled grid, raise no
            ' event.
            If Not Me.m_Tool Is Nothing AndAlso ZoneID <= Me.m_Tool.Zones.Count Then
                RaiseEvent ZoneClick(m_Tool.Zones(ZoneID - 1))
            End If
        End If


        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Each call flips the blink flag and schedules a repaint, so alternate calls switch an
    ''' adapting zone between "ADA" and its temperature.
    ''' </summary>
    Public Sub SystemBeat()
        m_SystemBeatToggle = Not m_SystemBeatToggle
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Only stores the values and requests a repaint; the grid is derived from them in InitValues
    ''' at the next paint.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool, ByVal BoxType As eBoxType)
        m_Tool = T
        m_BoxType = BoxType
        Me.Invalidate()
    End Sub

    Public ReadOnly Property Tool() As Tool
        Get
            Return m_Tool
        End Get
    End Property

    ''' <summary>
    ''' Invalidates first so the base Refresh repaints the whole control at once.
    ''' </summary>
    Public Overrides Sub Refresh()
        Me.Invalidate()
        MyBase.Refresh()
    End Sub

    Public Sub New()
        MyBase.New()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Raised from OnMouseUp with the zone at the clicked cell's position in the tool's Zones.
    ''' </summary>
    Public Event ZoneClick(ByVal CurrentZone As Zone)
End Class
