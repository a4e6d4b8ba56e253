''' <summary>
''' Shows a modal quick-selection dialog of eight tiles, four per row, and returns the chosen
''' display mode to the caller. RefreshPannels decides from the active tool and settings which tiles
''' are drawn. OnPaint renders the visible tiles from cached bitmaps into an off-screen buffer.
''' ShowPannelDialog centres the form, starts a close timer and blocks until a mouse release or a
''' timer tick stores a mode or -1, closes the form, and hands the result back through its ByRef
''' argument.
''' </summary>
Public Class frmPannelSelect
    Private ReadOnly TargetSize As Size
    Private ReadOnly BoxSize As Size
    Private m_Selected As Object
    Private m_Buffer As Bitmap
    Private m_isVisible As Boolean
    Private WithEvents m_CloseTimer As Timer

    Private Const BoxCount As Integer = 8

    ''' <summary>
    ''' The values double as tile positions, index = row * 4 + column, so Grid is top-left and NVS
    ''' (4) starts the second row.
    ''' </summary>
    Private Enum eSource As Integer
        Grid
        Box
        Diagnose
        TempWriter
        NVS
        DMS
        TBD
        Picture
    End Enum
    ''' <summary>
    ''' Indexed by eSource value, so each flag matches the tile at that position.
    ''' </summary>
    Private m_ShowList() As Boolean
    Private m_Bitmaps As List(Of Bitmap)

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If (Me.Site IsNot Nothing) AndAlso (Me.Site.DesignMode) Then
            MyBase.OnPaint(e)
            Return
        End If

        ' The buffer is created on the first paint at the form's size at that moment and reused
        ' afterwards.
        If m_Buffer Is Nothing Then
            m_Buffer = New Bitmap(Me.Width, Me.Height)
        End If
        Dim g As Graphics = Graphics.FromImage(m_Buffer)
        g.Clear(Me.BackColor)
        For cnt As Integer = 0 To BoxCount - 1
            ' Each tile is centred in its BoxSize cell, offset by half the size difference,
            ' relative to panTiles.
            Dim box As New Rectangle( _
                (cnt Mod 4) * BoxSize.Width + ((BoxSize.Width - TargetSize.Width) / 2) + panTiles.Left, _
                (cnt \ 4) * BoxSize.Height + ((BoxSize.Height - TargetSize.Height) / 2) + panTiles.Top, _
                TargetSize.Width, _
                TargetSize.Height)

            If m_ShowList(cnt) Then
                ' Only the top-left 150x150 pixels of each bitmap are taken and scaled into
                ' TargetSize.
                g.DrawImage(m_Bitmaps(cnt), box, New Rectangle(0, 0, 150, 150), GraphicsUnit.Pixel)
            End If
        Next
        g.Dispose()
        ' Paint the image to the screen
        e.Graphics.DrawImage(m_Buffer, 0, 0)
    End Sub
    ''' <summary>
    ''' Left empty so no background erase happens; OnPaint covers the whole form with the buffer.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Public Sub RefreshPannels()
        ' Picture only appears with the picture view feature and a picture in the active tool, DMS
        ' and NVS only when the active tool has channels.
        m_ShowList(eSource.DMS) = clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount > 0
        m_ShowList(eSource.NVS) = clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0
        m_ShowList(eSource.Picture) = clsMain.isSellatorPictureViewFeatureEnabled AndAlso clsMain.Base.Tools.ActiveTool.isLeastOnePictureViewDefined
        m_ShowList(eSource.TempWriter) = Not (clsMain.Base.AdvancedSettings.isDefiniedHideTempWriter AndAlso clsMain.Base.AdvancedSettings.HideTempWriter)
    End Sub

    Private Sub frmPannelSelect_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Integer division yields column and row, e.g. panTiles.Left 20, BoxSize.Width 100, e.X
        ' 250 gives (230)\100 = 2.
        Dim nX As Integer = (e.X - panTiles.Left) \ BoxSize.Width
        Dim nY As Integer = (e.Y - panTiles.Top) \ BoxSize.Height
        ' Clicks left of or above panTiles would truncate to 0 and hit tile 0; forcing row -1
        ' gives index -4, which falls to Case Else.
        If e.X < panTiles.Left OrElse e.Y < panTiles.Top Then
            nY = -1
            nX = 0
        End If

        ' NVS, Picture and DMS recheck their conditions, so a click on a hidden tile leaves the -1
        ' set in ShowPannelDialog.
        Select Case nY * 4 + nX
            Case eSource.Box
                m_Selected = frmMain.eDisplayMode.dmBox
            Case eSource.Grid
                m_Selected = frmMain.eDisplayMode.dmGrid
            Case eSource.Diagnose
                m_Selected = frmMain.eDisplayMode.dmDiagnose
            Case eSource.NVS
                If (clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0) Then
                    m_Selected = frmMain.eDisplayMode.dmNVSCtrl
                End If
            Case eSource.Picture
                If clsMain.isSellatorPictureViewFeatureEnabled AndAlso clsMain.Base.Tools.ActiveTool.isLeastOnePictureViewDefined Then
                    m_Selected = frmMain.eDisplayMode.dmPictureView
                End If
            Case eSource.TempWriter
                m_Selected = frmMain.eDisplayMode.dmTempWriter
            Case eSource.DMS
                If (clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount > 0) Then
                    m_Selected = frmMain.eDisplayMode.dmDMS
                End If
            Case Else
                m_Selected = -1
        End Select
        ' Closing ends ShowDialog, letting ShowPannelDialog return the selection.
        Me.Close()
    End Sub

    Public Sub ShowPannelDialog(ByRef selected As Integer)
        ' Reset first, so a close without a valid tile click reports -1.
        m_Selected = -1
        m_isVisible = True
        ' Enable the timer.
        m_CloseTimer.Enabled = True

        Me.Location = New Point( _
            System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2, _
            System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2)
        HeaderPannelSelect.Text = clsMain.Base.Language.GetText("labPannelSellect", "Schnellauswahl")
        Me.Invalidate()
        ' Blocks until the mouse handler or the timer closes the form.
        Me.ShowDialog()
        m_isVisible = False
        ' Disable the timer now.
        m_CloseTimer.Enabled = False

        selected = m_Selected
    End Sub

    Private Sub m_CloseTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CloseTimer.Tick
        ' Disable the timer now.
        m_CloseTimer.Enabled = False
        ' A timeout reports -1, the same as a click outside the tiles.
        m_Selected = -1
        Me.Close()
    End Sub
End Class
