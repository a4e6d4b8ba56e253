''' <summary>
''' Shows the help image for a help type in a modal dialog and scrolls it vertically inside panMain.
''' ShowHelpDialog positions and sizes the form, translates it and loads the image. If no image is
''' found, it appends the expected filename to the not-found label. Otherwise it fits picHelp to the
''' image and computes the scroll range. The up/down buttons move the shared offset, and ShowPicture
''' applies it.
''' </summary>
Public Class frmHelp

    Private m_HelpPicture As Image
    Private m_HelpTyp As SellatorBase.eHelpTyp
    Private m_OffSet As Int32
    Private m_MaxOffSet As Int32

    Public Sub ShowHelpDialog(ByVal HelpTyp As SellatorBase.eHelpTyp)
        m_HelpTyp = HelpTyp
        With Me
            .Left = CInt((Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2))
            .Top = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2))
            .Height = btnExit.Top + btnExit.Height + 5
        End With

        'Sprachen übersetzen!
        clsMain.Base.Language.TranslateForm(Me)

        m_HelpPicture = clsMain.Base.HelpImage(m_HelpTyp)
        If m_HelpPicture Is Nothing Then
            picHelp.Visible = False
            labHelpNotFound.Text &= vbNewLine & "(" & clsMain.Base.HelpFilename(m_HelpTyp, True) & ")"
            btnUp.Visible = False
            btnDown.Visible = False
        Else
            With picHelp
                .Left = 0
                .Top = 0
                .Width = panMain.Width
                .Height = m_HelpPicture.Height
            End With
            picHelp.Image = m_HelpPicture
            m_OffSet = 0
            ' Scroll range, e.g. a 1000-pixel image in a 300-pixel panel gives 700; the buttons
            ' then step 70.
            m_MaxOffSet = picHelp.Height - panMain.Height
            If picHelp.Height <= panMain.Height Then
                btnUp.Visible = False
                btnDown.Visible = False
            End If
            ShowPicture()
        End If

        MyBase.ShowDialog()
    End Sub

    Private Sub ShowPicture()
        ' A negative Top shifts the image upward, so the lower part shows in the panel.
        picHelp.Top = (-1) * m_OffSet
    End Sub

#Region "ButtonEvents"

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub UpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click, btnDown.Click
        Select Case (DirectCast(sender, SellatorButton).Name.ToUpperInvariant)
            Case "BTNUP"
                ' Math.Max keeps the step at least 1, e.g. a range of 4 gives CInt(0.4) = 0,
                ' raised to 1.
                m_OffSet = m_OffSet - Math.Max(1, CInt(m_MaxOffSet / 10))
                If m_OffSet < 0 Then
                    m_OffSet = 0
                    btnUp.Enabled = False
                Else
                    btnDown.Enabled = True
                End If
            Case "BTNDOWN"
                m_OffSet = m_OffSet + Math.Max(1, CInt(m_MaxOffSet / 10))
                ' Clamping at m_MaxOffSet keeps the image bottom at the panel bottom and disables
                ' further scrolling down.
                If m_OffSet > m_MaxOffSet Then
                    m_OffSet = m_MaxOffSet
                    btnDown.Enabled = False
                Else
                    btnUp.Enabled = True
                End If
        End Select
        ShowPicture()
    End Sub

#End Region

End Class
