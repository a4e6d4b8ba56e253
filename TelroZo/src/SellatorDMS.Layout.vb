''' <summary>
''' The layout part of the DMS view: drawing objects and buttons, the areas of graph, labels,
''' legend and buttons, the grid with its axis labels, the legend and the crosshair.
''' </summary>
Partial Public Class SellatorDMS

    Private Const m_ButtonColumnWidth As Integer = 140
    Private Const m_LegendHeight As Integer = 20
    Private Const m_GridLineCount As Integer = 5

    Public Sub New()
        m_PensCurrent = New List(Of Pen)
        m_BrushCurves = New List(Of Brush)
        m_PensDetails = New List(Of Pen)
        m_DetailsHistBrushs = New List(Of Brush)
        m_StringFormat = New StringFormat
        GeneratePens()

        AxisPen = New Pen(Color.Black, 2)
        m_PenGreen = New Pen(Color.Green)
        m_PenRed = New Pen(Color.Red)
        m_PenBlack = New Pen(Color.Black)
        m_DetailsRefPen = New Pen(Color.DarkOrange)
        m_DetailsRefBrush = New SolidBrush(m_DetailsRefPen.Color)
        m_RefZoneBackBursh = New SolidBrush(Color.LightGray)

        m_BrushBlack = New SolidBrush(Color.Black)
        m_BrushYellow = New SolidBrush(Color.Yellow)
        m_BrushGreen = New SolidBrush(Color.Green)
        m_BrushRed = New SolidBrush(Color.Red)
        m_BrushOrange = New SolidBrush(Color.Orange)

        m_DefaultFont = New Font("Arial", 8, FontStyle.Regular)
        m_6Font = New Font("Arial", 6, FontStyle.Regular)
        m_6BFont = New Font("Arial", 6, FontStyle.Bold)
        m_8BFont = New Font("Arial", 8, FontStyle.Bold)
        m_12BFont = New Font("Arial", 12, FontStyle.Bold)

        Me.BackColor = Color.White

        m_ZoomCombine = 1
        m_ZoomStretch = 1
        m_ZoomFactorY = 1
        m_DisplayMode = eDisplayMode.Overview

        m_frmQuickSelect = New frmDMSQuickSelect
        GenerateButtons()

        ' New data only raises a flag; this timer turns it into one repaint.
        m_RefreshTimer = New System.Windows.Forms.Timer
        m_RefreshTimer.Interval = 100
        m_RefreshTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' The graph with its axis labels takes the left part, below a strip for the inputs and the
    ''' legend. The right column holds the channel buttons, with the paging arrows at its foot. The
    ''' zoom is reset to the whole cycle afterwards.
    ''' </summary>
    Private Sub AdaptLayout()
        Dim ButtonColumnLeft As Integer = Me.Width - m_ButtonColumnWidth
        Dim ChannelCount As Integer = 0

        If Not m_DMSData Is Nothing Then ChannelCount = m_DMSData.ChannelCount

        m_TotalArea = New Rectangle(0, 0, Me.Width, Me.Height)
        m_ButtonArea = New Rectangle(ButtonColumnLeft, 0, m_ButtonColumnWidth, Me.Height)
        m_DIRect = New Rectangle(20, 0, 10, 10)
        m_LegendArea = New Rectangle(0, 12, ButtonColumnLeft - 5, m_LegendHeight)
        m_RefZoneClickRect = New Rectangle(m_LegendArea.Right - 150, m_LegendArea.Top, 150, m_LegendArea.Height)

        m_GraphLabelWidth = 50
        m_GraphLabelHeight = 20
        m_GraphAreaWithLabels = New Rectangle(0, m_LegendArea.Bottom + 5, ButtonColumnLeft - 5, Me.Height - m_LegendArea.Bottom - 5)
        m_GraphArea = New Rectangle(m_GraphAreaWithLabels.Left + m_GraphLabelWidth, m_GraphAreaWithLabels.Top, _
                                    m_GraphAreaWithLabels.Width - m_GraphLabelWidth, m_GraphAreaWithLabels.Height - m_GraphLabelHeight)
        m_PressureAxisClickRect = New Rectangle(m_GraphAreaWithLabels.Left, m_GraphArea.Top, m_GraphLabelWidth, m_GraphArea.Height)
        m_TimeAxisClickRect = New Rectangle(m_GraphArea.Left, m_GraphArea.Bottom, m_GraphArea.Width, m_GraphLabelHeight)

        ' The paging window never runs past the last channel.
        m_ChannelOffset = Math.Max(Math.Min(m_ChannelOffset, ChannelCount - m_ChannelsToShow), 0)

        m_BtnLeft.Location = New Point(ButtonColumnLeft + 5, Me.Height - m_BtnLeft.Height - 5)
        m_BtnRight.Location = New Point(ButtonColumnLeft + 80, Me.Height - m_BtnRight.Height - 5)
        m_BtnLeft.Visible = ChannelCount > m_ChannelsToShow
        m_BtnRight.Visible = ChannelCount > m_ChannelsToShow
        m_BtnLeft.Enabled = m_ChannelOffset > 0
        m_BtnRight.Enabled = m_ChannelOffset + m_ChannelsToShow < ChannelCount

        ' One button for each channel of the window; its Tag is the channel index.
        Dim ButtonTop As Integer = 95
        Dim ButtonStep As Integer = Math.Max((m_BtnLeft.Top - ButtonTop) \ m_MaxButtons, 1)
        For i As Integer = 0 To m_MaxButtons - 1
            Dim ChannelIndex As Integer = m_ChannelOffset + i
            With m_Buttons(i)
                .Location = New Point(ButtonColumnLeft + 5, ButtonTop + i * ButtonStep)
                .Visible = ChannelIndex < ChannelCount
                .Tag = ChannelIndex
                .Text = (ChannelIndex + 1).ToString
                .Checked = m_DisplayMode = eDisplayMode.Details AndAlso ChannelIndex = m_SelectedIndex
            End With
        Next

        ' The buffers are made again at the new size on the next paint.
        If Not m_Buffer Is Nothing AndAlso m_Buffer.Size <> Me.Size Then
            m_Buffer = Nothing
            m_GraphBuffer = Nothing
        End If

        If m_GraphArea.Width <= 0 Or m_GraphArea.Height <= 0 Then Exit Sub
        ResetZoom()
    End Sub

    ''' <summary>
    ''' Pressure labels on the left, time labels in seconds below, each at five steps of the shown
    ''' range; with ShowGrid a dotted line across the graph at each step.
    ''' </summary>
    Private Sub PaintGridAndAxisLabels(ByVal g As Graphics)
        If m_DMSData Is Nothing Or m_AxisXRange <= 0 Or m_AxisYRange <= 0 Then Exit Sub

        Dim RightFormat As New StringFormat
        RightFormat.Alignment = StringAlignment.Far

        For i As Integer = 0 To m_GridLineCount
            Dim Pressure As Double = m_AxisY + m_AxisYRange * i / m_GridLineCount
            Dim y As Integer = CInt(m_GraphArea.Bottom - m_GraphArea.Height * i / m_GridLineCount)
            g.DrawString(Math.Round(Pressure).ToString & " bar", m_DefaultFont, m_BrushBlack, m_GraphLabelWidth - 4, y - 7, RightFormat)
            If m_DMSData.ShowGrid And i > 0 Then DrawDottedLine(m_GraphArea.Left, y, m_GraphArea.Right, y, m_PenBlack, g)

            Dim Second As Double = m_AxisX + m_AxisXRange * i / m_GridLineCount
            Dim x As Integer = CInt(m_GraphArea.Left + m_GraphArea.Width * i / m_GridLineCount)
            g.DrawString(Math.Round(Second, 1).ToString & " s", m_DefaultFont, m_BrushBlack, x, m_GraphArea.Bottom + 4, m_StringFormat)
            If m_DMSData.ShowGrid And i > 0 Then DrawDottedLine(x, m_GraphArea.Top, x, m_GraphArea.Bottom, m_PenBlack, g)
        Next
    End Sub

    ''' <summary>
    ''' Overview: the colour and number of each channel of the window. Details: the current curve,
    ''' the shown history curves, the comparison channel and the reference zone.
    ''' </summary>
    Private Sub PaintLegend(ByVal g As Graphics)
        If m_DMSData Is Nothing Then Exit Sub

        Dim x As Integer = m_LegendArea.Left + m_GraphLabelWidth
        Dim y As Integer = m_LegendArea.Top + 4
        Dim ChannelText As String = clsMain.Base.Language.GetText("labDMSChannel", "Kanal")

        Select Case m_DisplayMode
            Case eDisplayMode.Overview
                Dim j As Integer = 0
                For i As Integer = m_ChannelOffset To Math.Min(m_ChannelOffset + m_ChannelsToShow, m_DMSData.ChannelCount) - 1
                    x = PaintLegendEntry(g, m_BrushCurves(j), ChannelText & " " & m_DMSData.Channels(i).No, x, y)
                    j += 1
                Next

            Case eDisplayMode.Details
                If m_SelectedChannel Is Nothing Then Exit Sub
                x = PaintLegendEntry(g, m_DetailsHistBrushs(0), ChannelText & " " & m_SelectedChannel.No, x, y)
                If m_SelectedChannel.Settings.ShowHistoric(0) Then
                    x = PaintLegendEntry(g, m_DetailsHistBrushs(1), clsMain.Base.Language.GetText("labDMSLastCruve", "Letzte Kurve"), x, y)
                End If
                If m_SelectedChannel.Settings.ShowHistoric(1) Then
                    x = PaintLegendEntry(g, m_DetailsHistBrushs(2), clsMain.Base.Language.GetText("labDMSNextToLastCruve", "Vorletzte Kurve"), x, y)
                End If
                If Not m_ComparisonChannel Is Nothing Then
                    x = PaintLegendEntry(g, m_DetailsRefBrush, clsMain.Base.Language.GetText("labRefChannel", "Referenz Kanal") & " " & m_ComparisonChannel.No, x, y)
                End If
                ' RefZoneNo counts from 1; 0 means no reference zone.
                Dim RefZoneNo As Integer = m_SelectedChannel.Settings.RefZoneNo
                If RefZoneNo > 0 AndAlso RefZoneNo <= clsMain.Base.Tools.ActiveTool.Zones.Count Then
                    g.FillRectangle(m_RefZoneBackBursh, m_RefZoneClickRect)
                    g.DrawString(clsMain.Base.Language.GetText("labDMSRefZone", "Referenzzone") & " " & clsMain.Base.Tools.ActiveTool.Zones(RefZoneNo - 1).Caption, _
                                 m_8BFont, m_BrushBlack, m_RefZoneClickRect.Left + 2, y)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A colour box and its text; returns where the next entry starts.
    ''' </summary>
    Private Function PaintLegendEntry(ByVal g As Graphics, ByVal b As Brush, ByVal Text As String, ByVal x As Integer, ByVal y As Integer) As Integer
        g.FillRectangle(b, x, y, 10, 10)
        g.DrawString(Text, m_8BFont, m_BrushBlack, x + 13, y - 2)
        Return x + 13 + CInt(g.MeasureString(Text, m_8BFont).Width) + 10
    End Function

    ''' <summary>
    ''' Keeps the crosshair inside the drawn part of the graph and puts it onto the selected
    ''' channel's current curve at its time.
    ''' </summary>
    Private Sub UpdateCrosshairPosition()
        Dim x As Integer = Math.Min(Math.Max(m_CrossHairLocation.X, m_GraphArea.Left), m_GraphArea.Left + m_EffectiveXAxisPixelsWidth)
        Dim y As Integer = Math.Min(Math.Max(m_CrossHairLocation.Y, m_GraphArea.Top), m_GraphArea.Bottom)
        m_CrossHairLocation = New Point(x, y)

        If m_SelectedChannel Is Nothing OrElse m_SelectedChannel.Settings.Sensitivity = 0 Then Exit Sub
        If m_CrosshairValues.X = 0 And m_CrosshairValues.Y = 0 Then Exit Sub

        ' The same scaling as PrintChannel.
        Dim Value As Double = m_CrosshairValues.Y / (m_SelectedChannel.Settings.Sensitivity / 10)
        Value = (Value - m_ZoomOffsetY) / m_ZoomFactorY
        y = PointToPixelPoint(0, CInt(Value)).Y
        m_CrossHairLocation = New Point(x, Math.Min(Math.Max(y, m_GraphArea.Top), m_GraphArea.Bottom))
    End Sub

    ''' <summary>
    ''' Back to the start of the curve.
    ''' </summary>
    Private Sub ResetCrossHair()
        m_CrossHairLocation = New Point(m_GraphArea.Left, m_GraphArea.Bottom)
    End Sub

    ''' <summary>
    ''' Dragging draws the zoom box, or moves the crosshair when the drag started on it.
    ''' </summary>
    Private Sub SellatorDMS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If Not m_MouseMoveStarted Then Exit Sub
        m_MouseEndPoint = LimitMousePoint(New Point(e.X - m_GraphLabelWidth, e.Y - m_GraphArea.Top))
        If m_MoveMode = eMoveMode.Crosshair Then
            m_CrossHairLocation = New Point(m_MouseEndPoint.X + m_GraphLabelWidth, m_MouseEndPoint.Y + m_GraphArea.Top)
            UpdateCrosshairPosition()
        End If
        Invalidate()
    End Sub

End Class
