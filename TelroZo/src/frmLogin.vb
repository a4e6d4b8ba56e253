Partial Public Class frmLogin
    Inherits SellatorForm

    ''' <summary>
    ''' Results that ShowLogonDialog returns. lrCanceled is the enum's zero value, so m_ReturnValue
    ''' holds lrCanceled unless a keyboard handler sets something else before closing.
    ''' </summary>
    Public Enum eLoginResults
        lrCanceled
        lrPasswordChanged
        lrLoggedOn
    End Enum

    ' -- ATTR -----------------------------------------------
    Private m_SelectedInputLabel As SellatorInputLabel
    Private m_ReturnValue As eLoginResults

#Region "Preview Dialog"

#Region "Public Methods"

    ''' <summary>
    ''' Resets the form to login mode and shows it modally. It then returns whatever result the
    ''' keyboard handler stored before it called Close.
    ''' </summary>
    Public Function ShowLogonDialog() As eLoginResults
        With Me
            'Position
            .Height = panMain.Top + panMain.Height + 3
            .Width = panMain.Left + panMain.Width + 3
            ' Centres the form on the primary screen. For example, a screen 1024 wide and a form
            ' 400 wide give X = 512 - 200 = 312.
            .Location = New System.Drawing.Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        End With

        'Setup Functions
        With NumericKeyboard
            .ButtonEnterEnabled = False
        End With

        'ModeSwitch
        With chkPassword
            .Visible = True
            .Checked = False
            ' Stays disabled until the typed password matches the stored password for the selected
            ' level. NumericKeyboard_ValueChanged and cmdUserLevel_SelectedIndexChanged re-enable
            ' it.
            .Enabled = False
        End With

        panPasswortChange.Visible = False
        ' Places the change panel exactly over the login panel, so switching modes swaps them in
        ' place.
        panPasswortChange.Location = panLogin.Location
        panLogin.Visible = True

        txtChkPassword.Visible = True

        'Input
        txtPassword.Text = ""
        txtPasswordNew1.Text = ""
        txtPasswortNew2.Text = ""

        'fill UserLevel ComboBox
        With cmdUserLevel
            ' Items are added only on the first call, so reopening the dialog does not duplicate
            ' the levels.
            If .ItemsCount = 0 Then
                .ItemAdd(Base.Language.GetText("AccessLevelUser", "Bediener"))
                .ItemAdd(Base.Language.GetText("AccessLevelSetupMan", "Einrichter"))
                .ItemAdd(Base.Language.GetText("AccessLevelAdmin", "Administrator"))
            End If
            ' Base.UserLevel is used as the index as is, whereas the handlers cast SelectedIndex +
            ' 1 to eUserLevel.
            .SelectedIndex = Base.UserLevel
        End With

        NumericKeyboard.ButtonEnterEnabled = False
        NumericKeyboard.ValueText = ""
        DialogHeader.Text = Base.Language.GetText("HeaderLogin", "Kennwort")

        'save selected inputlabel
        m_SelectedInputLabel = txtPassword
        txtPassword.hasFocus = True

        Base.Language.TranslateForm(Me)

        ' Overrides the Visible = True set above, depending on the system setting.
        chkPassword.Visible = Base.SystemSettings.PWChangesAllowed

        ' Blocks until one of the handlers calls Close.
        Me.ShowDialog()

        Return m_ReturnValue

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Each focus change clears the label and the keyboard buffer, so digits start fresh. Enter
    ''' stays disabled until the next value change re-checks the input.
    ''' </summary>
    Private Sub HandleGotFocus(ByVal Sender As Control) Handles txtPasswortNew2.GotFocus, txtPasswordNew1.GotFocus, txtPassword.GotFocus

        m_SelectedInputLabel = Sender
        m_SelectedInputLabel.Text = ""
        NumericKeyboard.ValueText = ""
        NumericKeyboard.ButtonEnterEnabled = False

    End Sub

    ''' <summary>
    ''' Only the checked transition is handled. Once checked, the box is hidden, so the form stays
    ''' in change mode until it closes.
    ''' </summary>
    Private Sub chkPassword_CheckStateChanged() Handles chkPassword.CheckStateChanged

        With chkPassword
            If .Checked Then

                'setup Funktions
                .Visible = False

                'Change modes
                Me.panLogin.Visible = False
                panPasswortChange.Visible = True

                'rename dialog header
                DialogHeader.Text = Base.Language.GetText("HeaderLogin2", "Kennwort ändern")

                'clear inputlabels
                txtPasswordNew1.Text = ""
                txtPasswortNew2.Text = ""

                ' Entry starts with the first new-password field.
                txtPasswordNew1.hasFocus = True
                txtPasswortNew2.hasFocus = False

                'clear tmpInput
                NumericKeyboard.ValueText = ""

                'deactivate EnterButton
                NumericKeyboard.ButtonEnterEnabled = False

                'Setup m_SelectedInputLabel
                m_SelectedInputLabel = txtPasswordNew1

                txtChkPassword.Visible = False


            End If
        End With
    End Sub

    ''' <summary>
    ''' Exit closes with lrCanceled. In change mode, Enter stores the new password for level
    ''' SelectedIndex + 1. In login mode, the form closes only when Base.Logon returns True;
    ''' otherwise the dialog stays open.
    ''' </summary>
    Private Sub NumericKeyboard_SpecialKeyPressed(ByVal Key As SellatorNumericKeyboard.eExtendedKey) Handles NumericKeyboard.ExtendedKeyPressed

        Select Case Key
            Case SellatorNumericKeyboard.eExtendedKey.skExit
                m_ReturnValue = eLoginResults.lrCanceled
                Me.Close()

            Case SellatorNumericKeyboard.eExtendedKey.skEnter
                If chkPassword.Checked Then
                    ' PASSWORT ÄNDERN

                    Base.ChangePasswort(CType(cmdUserLevel.SelectedIndex + 1, SellatorBase.eUserLevel), _
                                        txtPasswordNew1.Text)

                    m_ReturnValue = eLoginResults.lrPasswordChanged

                    Me.Close()

                Else
                    ' LOGIN

                    If Base.Logon(CType(cmdUserLevel.SelectedIndex + 1, SellatorBase.eUserLevel), _
                                  NumericKeyboard.ValueText) Then
                        m_ReturnValue = eLoginResults.lrLoggedOn
                        Me.Close()
                    End If

                End If

        End Select


    End Sub

    ''' <summary>
    ''' Runs on every keyboard value change and routes the text into the selected label according to
    ''' the current mode.
    ''' </summary>
    Private Sub NumericKeyboard_ValueChanged(ByVal ValueText As String, ByVal Value As Integer, ByVal isValueOutOfRange As Boolean) Handles NumericKeyboard.ValueChanged

        ' CDbl throws on empty or non-numeric text, and the empty Catch lets the rest of the
        ' handler run. When the value equals this number, another dialog opens and then this form
        ' closes with m_ReturnValue unchanged.
        Try
            If CDbl(ValueText) = 1231231 Then
                Using frmExtraInformation As New frmExtraInformation
                    frmExtraInformation.ShowDialog()
                End Using
                Me.Close()
            End If
        Catch ex As Exception
        End Try

        Dim InputText As String = ValueText

        ' Caps input at six characters and writes the cap back to the keyboard; for example,
        ' "1234567" becomes "123456".
        If InputText.Length > 6 Then
            InputText = InputText.Substring(0, 6)
            NumericKeyboard.ValueText = InputText
        End If

        'ASSIGN VALUE
        If Not chkPassword.Checked Then
            If Not m_SelectedInputLabel Is Nothing Then
                m_SelectedInputLabel.Text = InputText

                ' Enter and the mode switch are enabled together, and only on an exact match with
                ' the selected level's stored password.
                chkPassword.Enabled = InputText = (Base.SystemSettings.GetPassword(CType(cmdUserLevel.SelectedIndex + 1, SellatorBase.eUserLevel)))
                NumericKeyboard.ButtonEnterEnabled = chkPassword.Enabled
            End If
        Else
            m_SelectedInputLabel.Text = InputText

            ' Enter is allowed only when both new-password entries are equal.
            NumericKeyboard.ButtonEnterEnabled = (txtPasswordNew1.Text = txtPasswortNew2.Text)

        End If

    End Sub

    Private Sub cmdUserLevel_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmdUserLevel.SelectedIndexChanged

        ' Re-checks the match when the level changes, since the stored password depends on the
        ' level.
        chkPassword.Enabled = txtPassword.Text = (Base.SystemSettings.GetPassword(CType(cmdUserLevel.SelectedIndex + 1, SellatorBase.eUserLevel)))
        NumericKeyboard.ButtonEnterEnabled = chkPassword.Enabled

    End Sub

#End Region

#End Region

#Region "Constructor"

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmLogin_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub
End Class
