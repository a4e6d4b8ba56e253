' Asks whether an existing tool file should be overwritten and returns the user's choice.
' ShowCopyMessageBox sets the localized texts, sizes and centers the form, builds the message and
' blocks in ShowDialog; each button handler stores its result in m_DialogResult and closes the
' form, and that stored value is then returned.
Option Strict On
Option Explicit On

Public Class frmCopyMessageBox
    Inherits SellatorForm
    Public Function ShowCopyMessageBox(ByVal Caption As String, ByVal Filename As String) As CopyMessageBoxResult
        btnNo.Text = clsMain.Base.Language.GetText("btnNo", "Nein")
        btnYes.Text = clsMain.Base.Language.GetText("btnYes", "Ja")
        btnCancel.Text = clsMain.Base.Language.GetText("btnCancel", "Abr.")
        labOverrideAllFiles.Text = clsMain.Base.Language.GetText("labOverrideAllFiles", "Alle überschreiben")
        With Me
            ' Cuts the form off just below the checkbox, leaving a 6-pixel margin.
            .Height = chkOverrideAllFiles.Top + chkOverrideAllFiles.Height + 6
            ' Centers on the primary screen, e.g. a 1920-pixel-wide screen and a 400-pixel form
            ' give X = 960 - 200 = 760.
            .Location = New System.Drawing.Point(CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2))
        End With
        HeaderMsgBox.Text = Caption
        labMessage.Text = String.Format(clsMain.Base.Language.GetText("msgToolExist", "Werkzeug {0} existiert bereits."), Filename)
        With labMessage
            ' Puts the question on its own line after a CR+LF.
            .Text = .Text & Chr(13) + Chr(10) & clsMain.Base.Language.GetText("msgToolExistOverrideQuestion", "Überschreiben?")
        End With
        ' Modal call returns only after a button handler closes the form.
        ShowDialog()
        Return m_DialogResult
    End Function
    Public Enum CopyMessageBoxResult As Integer
        cmbrYes = 0
        cmbrNo = 1
        cmbrCancel = 2
        cmbrYesWithAll = 3
    End Enum
    Private m_DialogResult As CopyMessageBoxResult
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' Only Yes reads the checkbox; No and Cancel ignore it.
        If chkOverrideAllFiles.Checked = True Then
            m_DialogResult = CopyMessageBoxResult.cmbrYesWithAll
        Else
            m_DialogResult = CopyMessageBoxResult.cmbrYes
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_DialogResult = CopyMessageBoxResult.cmbrCancel
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        m_DialogResult = CopyMessageBoxResult.cmbrNo
        Me.Close()
    End Sub
End Class
