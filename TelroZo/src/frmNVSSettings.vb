' Shows a modal, translated settings dialog that forwards combo box and channel count changes as
' its own events, so a caller can react while it is still open. Every value change sets a flag
' that decides what Exit returns, and ShowNVSDialog returns the final DialogResult as an Integer.
Option Strict On
Option Explicit On

Public Class frmNVSSettings

    Private m_ChangesMade As Boolean = False
    Public Event NVSTypeIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer)
    Private Sub cmbNVSType_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmbNVSType.SelectedIndexChanged
        RaiseEvent NVSTypeIndexChanged(Sender, NewSelectedIndex)
        m_ChangesMade = True
    End Sub

    Public Event NVSChannelCountChanged(ByVal NewValue As Double)
    Private Sub txtChannelCount_ValueChanged(ByVal NewValue As Double) Handles txtChannelCount.ValueChanged
        RaiseEvent NVSChannelCountChanged(NewValue)
        m_ChangesMade = True
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        m_ChangesMade = False
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Exit reports Cancel only if a value changed since the flag was last cleared; otherwise
        ' it reports OK, like Enter.
        If (m_ChangesMade) Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
        m_ChangesMade = False
    End Sub

    Private Sub txtCycleTime_ValueChanged(ByVal NewValue As Double) Handles txtCycleTime.ValueChanged
        m_ChangesMade = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Public Function ShowNVSDialog() As Integer
        clsMain.Base.Language.TranslateForm(Me)

        HeaderNVSSettings.Text = clsMain.Base.Language.GetText("labNVSSettings", "NVS Einstellungen")

        ' Centres on the primary screen, shifted 75 pixels down; for a 1920x1080 screen and a
        ' 400x300 form this gives (760, 465).
        Me.Location = New Point(CInt(Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), CInt(Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2 + 75))
        Me.Height = (btnEnter.Bottom + 5)
        Me.ShowDialog()

        ' OK comes back as 1 and Cancel as 2.
        Return DialogResult

    End Function


End Class
