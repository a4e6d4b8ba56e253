''' <summary>
''' A custom message dialog that lays itself out, labels its Yes/No buttons from the language table,
''' and reports the button that closed it through a stored result. PrepareMessageBox runs before
''' each display: it sizes and centres the form, fills caption and text, and picks the visible
''' buttons from the MessageBoxButtons value. AbortRetryIgnore is used as a button-less notice that
''' the timer dismisses. YesNoCancel is used as a button-less window that shows itself again when it
''' loses focus. ShowMessageBox waits modally for the result, while ShowMessageBoxLong returns at
''' once.
''' </summary>
Public Class frmMessageBox

    ''' <summary>
    ''' Set by the button clicks and the timer just before Close, then read by the show methods.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_AlwaysTop As Boolean = False
    ''' <summary>
    ''' While the two-argument ShowMessageBox has its dialog open, a nested call to it skips showing
    ''' and simply returns OK.
    ''' </summary>
    Private AlreadyActive As Boolean = False

    Private Sub PrepareMessageBox(ByVal Caption As String, ByVal MessageText As String, ByVal Buttons As System.Windows.Forms.MessageBoxButtons)
        btnNo.Text = clsMain.Base.Language.GetText("btnNo", "Nein")
        btnYes.Text = clsMain.Base.Language.GetText("btnYes", "Ja")
        ' The form is cut to end 6 pixels below the OK button, and the centring on the next line
        ' uses this height.
        Me.Height = btnOK.Top + btnOK.Height + 6
        ' Centres the form on the primary screen; for example, a 400-wide form on a 1920-wide
        ' screen gets X = 960 - 200 = 760.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))
        HeaderMsgBox.Text = Caption
        labMessage.Text = MessageText
        Select Case Buttons
            Case Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                btnYes.Visible = False
                btnNo.Visible = False
                btnOK.Visible = False
                ' With no buttons shown, the label grows to 6 pixels above the form's bottom edge.
                labMessage.Height = Me.Height - labMessage.Top - 6
                TimerAutoClose.Enabled = True
            Case Windows.Forms.MessageBoxButtons.OK
                btnYes.Visible = False
                btnNo.Visible = False
            Case Windows.Forms.MessageBoxButtons.YesNo
                btnOK.Visible = False
            Case Windows.Forms.MessageBoxButtons.YesNoCancel
                btnYes.Visible = False
                btnNo.Visible = False
                btnOK.Visible = False
                ' No other case clears this flag, so once set it stays on for this form instance.
                m_AlwaysTop = True
            Case Else
                btnYes.Visible = False
                btnNo.Visible = False
        End Select
    End Sub

    Public Function ShowMessageBox(ByVal Caption As String, ByVal MessageText As String) As Windows.Forms.DialogResult
        If AlreadyActive = False Then
            AlreadyActive = True
            PrepareMessageBox(Caption, MessageText, Windows.Forms.MessageBoxButtons.AbortRetryIgnore)
            ' Blocks until the timer closes the dialog; the stored result is dropped and OK is
            ' returned.
            ShowMessageBox(Caption, MessageText, Windows.Forms.MessageBoxButtons.AbortRetryIgnore)
            AlreadyActive = False
        End If
        Return Windows.Forms.DialogResult.OK
    End Function

    Public Function ShowMessageBox(ByVal Caption As String, ByVal MessageText As String, ByVal Buttons As System.Windows.Forms.MessageBoxButtons) As Windows.Forms.DialogResult
        PrepareMessageBox(Caption, MessageText, Buttons)
        ' ShowDialog blocks until a button or the timer closes the form, so m_DialogResult then
        ' holds that outcome.
        ShowDialog()
        Return m_DialogResult
    End Function

    Public Function ShowMessageBoxLong(ByVal Caption As String, ByVal MessageText As String, ByVal Buttons As System.Windows.Forms.MessageBoxButtons) As Windows.Forms.DialogResult
        PrepareMessageBox(Caption, MessageText, Buttons)
        ' Show returns immediately, so the value returned is whatever an earlier close left, not
        ' this display's result.
        Show()
        Return m_DialogResult
    End Function

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        m_DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        m_DialogResult = Windows.Forms.DialogResult.No
        Close()
    End Sub

    Private Sub TimerAutoClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoClose.Tick
        ' Stopped first so it fires only once; PrepareMessageBox enables it again for the next
        ' AbortRetryIgnore display.
        TimerAutoClose.Enabled = False
        m_DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub frmMessageBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Showing the form again on focus loss keeps a YesNoCancel window visible.
        If m_AlwaysTop Then Me.Show()
    End Sub
End Class
