Partial Class frmPannelSelect

    ''' <summary>
    ''' PanelSize is the size of the main panel whose views the tiles stand for: each tile keeps its
    ''' proportions and fits into one of the 4 x 2 boxes of panTiles. Grid, box, diagnosis and
    ''' temperature writer are shown; RefreshPannels adds NVS and DMS. The dialog closes by itself
    ''' after 10 seconds without a tap.
    ''' </summary>
    Public Sub New(ByVal PanelSize As Size)
        InitializeComponent()

        BoxSize = New Size(panTiles.Width \ 4, panTiles.Height \ 2)
        Dim Scale As Double = Math.Min((BoxSize.Width - 10) / PanelSize.Width, (BoxSize.Height - 10) / PanelSize.Height)
        TargetSize = New Size(CInt(PanelSize.Width * Scale), CInt(PanelSize.Height * Scale))

        ' In eSource order: Grid, Box, Diagnose, TempWriter, NVS, DMS, TBD, Picture.
        m_ShowList = New Boolean() {True, True, True, True, False, False, False, False}
        m_Bitmaps = New List(Of Bitmap)
        m_Bitmaps.Add(My.Resources.SelectGrid)
        m_Bitmaps.Add(My.Resources.SelectBox)
        m_Bitmaps.Add(My.Resources.SelectDiag)
        m_Bitmaps.Add(My.Resources.SelectTemp)
        m_Bitmaps.Add(My.Resources.SelectNVS_ON)
        m_Bitmaps.Add(My.Resources.SelectDMS_ON)
        m_Bitmaps.Add(Nothing)
        m_Bitmaps.Add(My.Resources.SelectPicture_ON)

        m_CloseTimer = New Timer
        m_CloseTimer.Interval = 10000
    End Sub

End Class
