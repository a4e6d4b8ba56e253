''' <summary>
''' Shows one of up to ten pictures of a tool, puts a coloured box on it for each active zone, and
''' lets the user switch pictures, click zones or drag them. SetTool and Resize rebuild a header
''' band of picture buttons, and a button click selects its picture and raises PictureChanged.
''' OnPaint draws the scaled picture and the zone boxes into a buffer bitmap. Zone positions are
''' percentages of the picture area, and drawing, hit tests and dragging all shift them by the 50 px
''' header. In ViewOnly mode a mouse up over a zone raises ZoneClick; in the edit modes MouseDown,
''' MouseMove and MouseUp carry a drag, and SystemBeat must be called repeatedly for adapting zones
''' to blink.
''' </summary>
Public Class SellatorPictureView
    Inherits Control

    ''' <summary>
    ''' ViewOnly allows only zone clicks. ViewEdit allows dragging. OnMouseDown sets
    ''' ViewEditInProcess for the length of one press, and OnMouseUp sets ViewEdit again.
    ''' </summary>
    Public Enum eEditMode
        ViewOnly
        ViewEdit
        ViewEditInProcess
    End Enum

    ''' <summary>
    ''' Pairs a zone with a position given as percentages. isDefined is False after the
    ''' parameterless constructor, because that constructor leaves the zone Nothing.
    ''' </summary>
    Private Class ZoneView
        Private m_WidthPercent As Integer
        Private m_HeightPercent As Integer
        Private m_Zone As Zone

        Friend Sub New()
            MyBase.new()
            m_WidthPercent = 0
            m_HeightPercent = 0
            m_Zone = Nothing
        End Sub

        Friend Sub New(ByVal Zone As Zone, ByVal WidthPercent As Integer, ByVal HightPercent As Integer)
            MyBase.New()
            m_WidthPercent = WidthPercent
            m_HeightPercent = HightPercent
            m_Zone = Zone
        End Sub

        Public Property WidthPercent() As Integer
            Get
                Return m_WidthPercent
            End Get
            Set(ByVal value As Integer)
                m_WidthPercent = value
            End Set
        End Property

        Public Property HeightPercent() As Integer
            Get
                Return m_HeightPercent
            End Get
            Set(ByVal value As Integer)
                m_HeightPercent = value
            End Set
        End Property

        Public ReadOnly Property Zone() As Zone
            Get
                Return m_Zone
            End Get
        End Property

        Public ReadOnly Property isDefined() As Boolean
            Get
                Return Not (m_Zone Is Nothing)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised after m_ActualPictureNo already holds the new number, so handlers that read
    ''' PictureNumber get the newly selected picture.
    ''' </summary>
    Public Event PictureChanged()
    ''' <summary>
    ''' Raised only in ViewOnly mode. It carries the first active zone, in m_tool.Zones order, that
    ''' is located on this picture and whose box contains the mouse-up point.
    ''' </summary>
    Public Event ZoneClick(ByVal CurrentZone As Zone)


    Private m_tool As Tool
    ''' <summary>
    ''' 1-based picture number, matching the 1 To 10 loop in CreatePictureButtons. SetTool resets it
    ''' to 1.
    ''' </summary>
    Private m_ActualPictureNo As Integer
    ''' <summary>
    ''' Number of the zone being dragged; 0 means no zone is picked. OnMouseDown and OnMouseUp both
    ''' reset it to 0.
    ''' </summary>
    Private m_ActualMovedZoneNo As Integer
    ''' <summary>
    ''' While a drag is running, the dragged zone is drawn at these percentages instead of its
    ''' stored location. OnMouseUp writes them into that location.
    ''' </summary>
    Private m_TempWidthPercent As Integer
    Private m_TempHeightPercent As Integer
    ''' <summary>
    ''' Once buttons exist, a rebuild first removes the old children so buttons are not added twice.
    ''' </summary>
    Private m_ButtonsAlreadyCreated As Boolean

    'Grundeinstellungen
    Private m_PictureViewZoneSize As Size
    ''' <summary>
    ''' Cached bitmap of the current picture. PaintPictureView reloads it only when the tool reports
    ''' a different file name for the current picture number.
    ''' </summary>
    Private m_PictureImage As Image
    Private m_PictureImageFileName As String

    'Ausmaße der Bilder (dh. Unterteilung des Controls)
    'Rechtecke sind relativ zum Client (Client = ButtonsZone + PictureDrawZone)
    Private m_HeaderRect As Rectangle
    ''' <summary>
    ''' The area below the 50 px header. Zone percentages are taken of its width and height, not of
    ''' the scaled image inside it.
    ''' </summary>
    Private m_PictureRect As Rectangle
    ''' <summary>
    ''' Flipped by every SystemBeat call. It chooses whether an adapting zone shows "ADA" or its
    ''' actual value on this paint.
    ''' </summary>
    Private m_SystemBeatToggle As Boolean

    'Edit
    Private m_EditMode As eEditMode

    'Zeichen Objekte
    Private m_BackBrush As SolidBrush
    Private m_BackColorAlarm As SolidBrush
    Private m_BackColorNormal As SolidBrush
    Private m_BackColorMonitoring As SolidBrush
    Private m_BackColorHeader As SolidBrush
    Private m_BrushText As SolidBrush
    Private m_BrushTextZoneName As SolidBrush
    Private m_BrushRateLevel As SolidBrush
    Private m_StdStringFormat As StringFormat

    Private m_Font As Font
    Private m_FontZoneNo As Font
    Private m_Font10 As Font
    Private m_Font8 As Font

    'Double Buffer
    Private m_Buffer As Bitmap

    ''' <summary>
    ''' The StringFormat must exist before CreateDrawingObjects, because that method sets its
    ''' alignment.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_StdStringFormat = New StringFormat
        CreateDrawingObjects()
        ' A zone box is 60 x 45 px: header, actual value and setpoint in three rows.
        m_PictureViewZoneSize = New Size(60, 45)
        m_EditMode = eEditMode.ViewOnly
    End Sub

    ''' <summary>
    ''' Each call flips the blink toggle and asks for a repaint, so adapting zones alternate between
    ''' "ADA" and their value at the rate the caller uses.
    ''' </summary>
    Public Sub SystemBeat()
        m_SystemBeatToggle = Not m_SystemBeatToggle
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The value is stored as given. OnMouseDown and OnMouseUp then switch between ViewEdit and
    ''' ViewEditInProcess on their own.
    ''' </summary>
    Public Property EditMode() As eEditMode
        Get
            Return m_EditMode
        End Get
        Set(ByVal value As eEditMode)
            m_EditMode = value
        End Set
    End Property

    Public ReadOnly Property PictureNumber() As Integer
        Get
            Return m_ActualPictureNo
        End Get
    End Property

    ''' <summary>
    ''' OnPaint exits while no tool is set, and the mouse handlers use m_tool directly, so this must
    ''' run before the control is used.
    ''' </summary>
    Public Sub SetTool(ByVal T As Tool)
        m_tool = T
        m_ActualPictureNo = 1
        CreatePictureButtons()
    End Sub

    ''' <summary>
    ''' Verhindert Flimmern
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'do not paint background
        'minnimize flicker
    End Sub


    ''' <summary>
    ''' Runs only the base Control painting, which raises the Paint event, without the buffered
    ''' picture drawing done in OnPaint.
    ''' </summary>
    Public Sub MyPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' The header band holds one button for each defined picture of the tool, named "Pic_<No>";
    ''' the picture is drawn below it.
    ''' </summary>
    Private Sub CreatePictureButtons()
        ' The layout rectangles are rebuilt before the tool check, so a resize updates them even
        ' while no tool is set.
        m_HeaderRect = New Rectangle(0, 0, Me.Width, 50)
        m_PictureRect = New Rectangle(0, 50, Me.Width, Me.Height - 50)
        ' Clears every child control, not only picture buttons. HandleActions relies on every
        ' child being a SellatorButton named with a number.
        If m_ButtonsAlreadyCreated Then Me.Controls.Clear()
        If m_tool Is Nothing Then Exit Sub

        ' A button is added only for each defined picture, at x = number of buttons so far times
        ' 55. For example, with pictures 1, 3 and 4 defined, buttons Pic_1, Pic_3 and Pic_4 sit at
        ' x 0, 55 and 110.
        For PicNo As Integer = 1 To 10
            If m_tool.isPictureDefined(PicNo) Then
                Dim Btn As New SellatorButton
                With Btn
                    .ButtonType = SellatorButton.eButtonType.btMiniEmpty
                    .Name = "Pic_" & PicNo.ToString
                    .Text = PicNo.ToString
                    .Location = New Point(Me.Controls.Count * 55, 0)
                    .Checked = (PicNo = m_ActualPictureNo)
                End With
                AddHandler Btn.Click, AddressOf HandleActions
                Me.Controls.Add(Btn)
            End If
        Next
        m_ButtonsAlreadyCreated = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If m_tool Is Nothing Then Exit Sub
        ' The buffer is reused while its size matches the control and recreated after a resize.
        ' Because background painting is suppressed, the buffer drawn at 0,0 must cover the whole
        ' control.
        If m_Buffer Is Nothing OrElse m_Buffer.Size <> Me.Size Then
            m_Buffer = New Bitmap(Me.Width, Me.Height)
        End If
        Dim g As Graphics = Graphics.FromImage(m_Buffer)
        PaintPictureView(g, Me.ClientRectangle)
        g.Dispose()
        e.Graphics.DrawImage(m_Buffer, 0, 0)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Button names must carry the picture number after the first underscore, so "Pic_3" gives
    ''' 3. A name without a number there throws. Every child control is cast to SellatorButton,
    ''' so any other kind of child also throws.
    ''' </summary>
    Private Sub HandleActions(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iNo As Integer
        Dim ctrl As Control
        Dim NewNo As Integer

        ' The text after the underscore is converted implicitly to Integer, so "Pic_3" gives 3.
        iNo = DirectCast(sender, SellatorButton).Name.Split("_"c)(1)
        m_ActualPictureNo = iNo

        ' Raised before the buttons are re-checked and before the repaint is requested.
        RaiseEvent PictureChanged()

        m_ActualPictureNo = iNo

        ' Only the button whose number matches the selected picture stays checked, so the checks
        ' stay exclusive.
        For Each ctrl In Me.Controls
            With CType(ctrl, SellatorButton)
                NewNo = .Name.Split("_"c)(1)
                .Checked = (NewNo = m_ActualPictureNo)
            End With
        Next

        Me.Invalidate()
    End Sub


    Private Sub PaintPictureView(ByVal g As Graphics, ByVal cr As Rectangle)
        Dim sizeText As SizeF
        Dim xpos As Integer
        Dim ypos As Integer

        '**********************
        'Hintergrund bestimmen
        '**********************
        g.FillRectangle(m_BackColorHeader, m_HeaderRect)
        ' The whole picture area is first filled with the header colour, and that colour stays
        ' visible around a picture smaller than the area.
        g.FillRectangle(m_BackColorHeader, New Rectangle(0, 50, Me.Width, Me.Height - 50))

        'Bild holen
        If m_PictureImageFileName <> m_tool.GetPictureFileName(m_ActualPictureNo) Then
            ' The new name is stored even when that picture is not defined, so the cache compares
            ' against the last name returned.
            m_PictureImageFileName = m_tool.GetPictureFileName(m_ActualPictureNo)

            ' For an undefined picture the image is cleared, and the method returns after the
            ' background only, so no zones are drawn.
            If m_tool.isPictureDefined(m_ActualPictureNo) Then
                m_PictureImage = New Bitmap(m_PictureImageFileName)
            Else
                m_PictureImage = Nothing
            End If
        End If

        If m_PictureImage Is Nothing Then
            Exit Sub
        End If

        '*************************************************************
        'Größe des skallierten Bildes errechnen
        '*************************************************************
        Dim widthImg As Long
        Dim heightImg As Long
        Dim imgRatio As Double
        Dim xOffset As Long
        Dim yOffset As Long
        Dim targetRect As Rectangle


        ' Images smaller than the area keep their natural size; larger ones shrink with their
        ' aspect ratio kept, first to fit the width, then the height. For example, a 1600 x 900
        ' image in an 800 x 430 area gives 800 x 450, then 764 x 430, with offsets 18 and 0.
        widthImg = m_PictureImage.Width
        heightImg = m_PictureImage.Height

        If widthImg >= m_PictureRect.Width Then
            imgRatio = m_PictureRect.Width / widthImg
            widthImg = m_PictureRect.Width
            heightImg = m_PictureImage.Height * imgRatio
        End If

        If heightImg >= m_PictureRect.Height Then
            imgRatio = m_PictureRect.Height / heightImg
            heightImg = m_PictureRect.Height
            widthImg = widthImg * imgRatio
        End If
        ' Integer division with / yields a Double, which is rounded when stored in the Long
        ' offsets. This centres the image in the area.
        xOffset = (m_PictureRect.Width - widthImg) / 2
        yOffset = (m_PictureRect.Height - heightImg) / 2

        '*******************************************
        'Bild zeichnen
        '*******************************************
        targetRect = New Rectangle(xOffset, 50 + yOffset, widthImg, heightImg)
        g.FillRectangle(m_BackColorHeader, m_PictureRect)
        ' The source rectangle is the whole image, and DrawImage scales it into targetRect.
        g.DrawImage(m_PictureImage, targetRect, New Rectangle(0, 0, m_PictureImage.Width, m_PictureImage.Height), GraphicsUnit.Pixel)


        '**************************************
        'Ausfüllrechteck für jede Zone zeichnen
        '**************************************
        For Each Zone As Zone In m_tool.Zones
            ' Zones are drawn in m_tool.Zones order, so a later zone's box covers an earlier one
            ' where they overlap.
            If Zone.isActiv Then
                Dim WidthPercent As Integer = 0
                Dim HeightPercent As Integer = 0
                Dim ZonePictureLocation As Zone.ZonePictureLocation = Zone.GetPictureLocation(m_ActualPictureNo)

                If ZonePictureLocation.islocated Then
                    'Positionen ermitteln
                    If Zone.No = m_ActualMovedZoneNo Then
                        WidthPercent = m_TempWidthPercent
                        HeightPercent = m_TempHeightPercent
                    Else
                        WidthPercent = ZonePictureLocation.WidthPercent
                        HeightPercent = ZonePictureLocation.HeightPercent
                    End If

                    Dim ZoneR As Rectangle
                    ' For example, in an 800 x 430 area, 25 % and 10 % give x 200 and y 43 + 50 =
                    ' 93. The box is always 60 x 45, and x is not shifted by the image offset.
                    ZoneR = New Rectangle(CInt(m_PictureRect.Width / 100 * WidthPercent), CInt((m_PictureRect.Height / 100 * HeightPercent)) + 50, m_PictureViewZoneSize.Width, m_PictureViewZoneSize.Height)

                    'Hintergrund + Rand
                    If Zone.isTempWarning Or Zone.isCurrentWarning Then
                        g.FillRectangle(m_BackColorAlarm, ZoneR)
                    Else
                        If Zone.ZoneTyp = eZoneTyp.ztMonitoring Then
                            g.FillRectangle(m_BackColorMonitoring, ZoneR)
                        Else
                            g.FillRectangle(m_BackColorNormal, ZoneR)
                        End If
                    End If

                    'Header einfügen
                    ZoneR = New Rectangle(CInt(m_PictureRect.Width / 100 * WidthPercent), CInt((m_PictureRect.Height / 100 * HeightPercent)) + 50, m_PictureViewZoneSize.Width, CInt(m_PictureViewZoneSize.Height / 3))
                    ' The header row is the top third of the box (15 px). ZoneR now holds this
                    ' row, and the next two rows are placed from its X and Y.
                    g.FillRectangle(m_BackColorHeader, ZoneR)

                    'Zone-No + Größe im Header anzeigen
                    sizeText = New SizeF()
                    sizeText = g.MeasureString(Zone.No, m_Font)
                    ' The centred StringFormat makes the x argument the horizontal centre of the
                    ' text, here ZoneR.X + 30.
                    g.DrawString(Zone.No, m_FontZoneNo, m_BrushTextZoneName, ZoneR.X + ZoneR.Width / 2, ZoneR.Y, m_StdStringFormat)

                    'Aktuellwert zeichnen
                    xpos = ZoneR.X + ZoneR.Width / 2
                    ' The second row starts 15 px below the top of the box.
                    ypos = ZoneR.Y + m_PictureViewZoneSize.Height / 3

                    'Sensorcheck
                    If Not Zone.hasSensorError Then
                        ' Without a sensor error, an adapting zone blinks between "ADA" and its
                        ' value. With a sensor error, a language text replaces the value.
                        If Zone.isAdaptionInProcess(False) Then
                            If m_SystemBeatToggle Then
                                g.DrawString("ADA", m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                            Else
                                g.DrawString(Zone.TempActualValueDisplay.ToString("##0"), m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                            End If
                        Else
                            g.DrawString(Zone.TempActualValueDisplay.ToString("##0"), m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                        End If

                    Else
                        ' A sensor break shows one text, and any other sensor state shows the
                        ' other.
                        If Zone.SensorState = eSensorState.seSensorBreak Then
                            g.DrawString(clsMain.Base.Language.GetSensor_FB, m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                        Else
                            g.DrawString(clsMain.Base.Language.GetSensor_POL, m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                        End If
                    End If

                    'Sollwert zeichnen
                    sizeText = New SizeF()
                    sizeText = g.MeasureString(Zone.TempSetPointDisplay.ToString("##0"), m_Font)
                    xpos = ZoneR.X + ZoneR.Width / 2
                    ' The third row starts at 45 / 3 * 2 + 1 = 31 px below the top of the box.
                    ypos = ZoneR.Y + m_PictureViewZoneSize.Height / 3 * 2 + 1

                    ' A parallel zone shows "P" and its partner number instead of a set point, and
                    ' manual adjuster mode shows a language text. Otherwise the set point is shown
                    ' with the "##0" format, which has no decimals.
                    If Zone.hasParallelZone Then
                        g.DrawString("P" & Zone.ParallelZoneNo.ToString, m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                    Else
                        If Zone.isAdjusterModeManual Then
                            g.DrawString(clsMain.Base.Language.GetSensor_STL, m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                        Else
                            g.DrawString(Zone.TempSetPointDisplay.ToString("##0"), m_Font, m_BrushText, xpos, ypos, m_StdStringFormat)
                        End If
                    End If

                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' The zone is picked on the first move after MouseDown, using that move's position, and
    ''' keeps its place; later moves update the drag position. The hit test matches OnMouseUp and
    ''' subtracts 50 from Y for the header band.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only a press that OnMouseDown turned into ViewEditInProcess is handled; plain hovering
        ' does nothing.
        If m_EditMode = eEditMode.ViewEditInProcess Then
            If m_ActualMovedZoneNo = 0 Then
                'Welche Zon ist gewählt zum Verschieben
                For Each Zone As Zone In m_tool.Zones
                    If Zone.isActiv Then
                        Dim ZonePictureLocation As Zone.ZonePictureLocation = Zone.GetPictureLocation(m_ActualPictureNo)

                        If ZonePictureLocation.islocated Then
                            If e.X >= m_PictureRect.Width / 100 * ZonePictureLocation.WidthPercent And _
                                e.X <= m_PictureRect.Width / 100 * ZonePictureLocation.WidthPercent + m_PictureViewZoneSize.Width And _
                                e.Y - 50 >= m_PictureRect.Height / 100 * ZonePictureLocation.HeightPercent And _
                                e.Y - 50 <= m_PictureRect.Height / 100 * ZonePictureLocation.HeightPercent + m_PictureViewZoneSize.Height Then

                                'Zone ist im Bereich -> kann verschoben werden
                                m_ActualMovedZoneNo = Zone.No
                                m_TempWidthPercent = ZonePictureLocation.WidthPercent
                                m_TempHeightPercent = ZonePictureLocation.HeightPercent
                                Exit For
                            End If

                        End If
                    End If
                Next
            Else
                ' Centres the box on the cursor. For example, with the cursor at (430, 300) in an
                ' 800 x 430 area: (430 - 30) / 800 * 100 = 50, and (300 - 50 - 22.5) / 430 * 100 ≈
                ' 52.9, which rounds to 53.
                m_TempWidthPercent = CInt(((e.X - m_PictureViewZoneSize.Width / 2) / m_PictureRect.Width) * 100)
                m_TempHeightPercent = CInt(((e.Y - 50 - m_PictureViewZoneSize.Height / 2) / m_PictureRect.Height) * 100)

                'Grenzen einhalten
                If m_TempWidthPercent < 0 Then m_TempWidthPercent = 0
                ' Each percentage is clamped to 0..98, so the box's corner stays inside the area.
                ' The 60 px box width is not taken into account, so the box can still reach past
                ' the right edge.
                If m_TempWidthPercent > 98 Then m_TempWidthPercent = 98
                If m_TempHeightPercent < 0 Then m_TempHeightPercent = 0
                If m_TempHeightPercent > 98 Then m_TempHeightPercent = 98


                ' Only moves after a zone was picked request a repaint; picking a zone alone does
                ' not.
                Me.Invalidate()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Any mouse button starts a drag in the edit modes. Which zone is dragged is decided by
        ' the first following move.
        If m_EditMode <> eEditMode.ViewOnly Then
            m_EditMode = eEditMode.ViewEditInProcess
            m_ActualMovedZoneNo = 0
        End If

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case m_EditMode
            Case eEditMode.ViewEditInProcess
                'ZoneVerschieben abschließen
                m_EditMode = eEditMode.ViewEdit
                ' If no zone was picked, because there was no move or no hit, only the mode is set
                ' back to ViewEdit.
                If m_ActualMovedZoneNo <> 0 Then
                    ' The temporary percentages are written into the location object that the
                    ' dragged zone returns for the current picture.
                    Dim ZonePictureLocation As Zone.ZonePictureLocation = m_tool.GetZoneByNo(m_ActualMovedZoneNo).GetPictureLocation(m_ActualPictureNo)
                    ZonePictureLocation.WidthPercent = m_TempWidthPercent
                    ZonePictureLocation.HeightPercent = m_TempHeightPercent
                    m_ActualMovedZoneNo = 0
                End If

            ' Clicks are handled only in ViewOnly mode. In ViewEdit a mouse up does nothing.
            Case eEditMode.ViewOnly
                'Zonen CLICK
                For Each Zone As Zone In m_tool.Zones
                    If Zone.isActiv Then
                        Dim ZonePictureLocation As Zone.ZonePictureLocation = Zone.GetPictureLocation(m_ActualPictureNo)

                        If ZonePictureLocation.islocated Then
                            ' Same inclusive box test as OnMouseMove, with Y shifted by the 50 px
                            ' header.
                            If e.X >= m_PictureRect.Width / 100 * ZonePictureLocation.WidthPercent And _
                                e.X <= m_PictureRect.Width / 100 * ZonePictureLocation.WidthPercent + m_PictureViewZoneSize.Width And _
                                e.Y - 50 >= m_PictureRect.Height / 100 * ZonePictureLocation.HeightPercent And _
                                e.Y - 50 <= m_PictureRect.Height / 100 * ZonePictureLocation.HeightPercent + m_PictureViewZoneSize.Height Then

                                RaiseEvent ZoneClick(Zone)
                                Exit For
                            End If
                        End If
                    End If
                Next

        End Select


    End Sub

    ''' <summary>
    ''' Brushes and fonts are created once and kept for the life of the control. The header colour
    ''' also fills the picture area and the top row of each zone box.
    ''' </summary>
    Private Sub CreateDrawingObjects()
        m_BackBrush = New SolidBrush(Color.White)
        m_BackColorAlarm = New SolidBrush(Color.Red)
        m_BackColorNormal = New SolidBrush(Color.Yellow)
        m_BackColorMonitoring = New SolidBrush(Color.LightBlue)
        m_BackColorHeader = New SolidBrush(Color.FromArgb(31, 70, 125))
        m_BrushText = New SolidBrush(Color.Black)
        m_BrushTextZoneName = New SolidBrush(Color.White)
        m_BrushRateLevel = New SolidBrush(Color.DarkGray)

        ' Every DrawString in PaintPictureView relies on this centring, so its x coordinates are
        ' text centres.
        m_StdStringFormat.Alignment = StringAlignment.Center

        'Fonts
        m_Font = New Font("Arial", 10, FontStyle.Bold)
        m_FontZoneNo = New Font("Arial", 10, FontStyle.Bold)
        m_Font10 = New Font("Arial", 10, FontStyle.Bold)
        m_Font8 = New Font("Arial", 8, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' A resize rebuilds the buttons and the layout rectangles. The buffer bitmap is recreated by
    ''' OnPaint on the next paint, because its size no longer matches.
    ''' </summary>
    Private Sub SellatorPictureView_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.CreatePictureButtons()
    End Sub
End Class
