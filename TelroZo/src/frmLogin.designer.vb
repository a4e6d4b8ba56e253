<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits Sellator.SellatorForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labLogin1 = New Sellator.SellatorLabel()
        Me.labLogin2 = New Sellator.SellatorLabel()
        Me.chkPassword = New Sellator.SellatorCheckBox()
        Me.labLogin3 = New Sellator.SellatorLabel()
        Me.DialogHeader = New Sellator.SellatorHeader()
        Me.txtPasswortNew2 = New Sellator.SellatorInputLabel()
        Me.txtPasswordNew1 = New Sellator.SellatorInputLabel()
        Me.txtPassword = New Sellator.SellatorInputLabel()
        Me.NumericKeyboard = New Sellator.SellatorNumericKeyboard()
        Me.cmdUserLevel = New Sellator.SellatorComboBox()
        Me.panPasswortChange = New System.Windows.Forms.Panel()
        Me.panLogin = New System.Windows.Forms.Panel()
        Me.panMain = New System.Windows.Forms.Panel()
        Me.txtChkPassword = New Sellator.SellatorLabel()
        Me.panPasswortChange.SuspendLayout()
        Me.panLogin.SuspendLayout()
        Me.panMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'labLogin1
        '
        Me.labLogin1.ForeColor = System.Drawing.Color.White
        Me.labLogin1.Location = New System.Drawing.Point(11, 61)
        Me.labLogin1.Name = "labLogin1"
        Me.labLogin1.Size = New System.Drawing.Size(173, 21)
        Me.labLogin1.Tag = "labPasswod"
        Me.labLogin1.Text = "Passwort:"
        Me.labLogin1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.labLogin1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        '
        'labLogin2
        '
        Me.labLogin2.ForeColor = System.Drawing.Color.White
        Me.labLogin2.Location = New System.Drawing.Point(10, 16)
        Me.labLogin2.Name = "labLogin2"
        Me.labLogin2.Size = New System.Drawing.Size(173, 21)
        Me.labLogin2.Tag = "labPasswodNew1"
        Me.labLogin2.Text = "Neues Passwort:"
        Me.labLogin2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.labLogin2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        '
        'chkPassword
        '
        Me.chkPassword.Checked = False
        Me.chkPassword.Enabled = False
        Me.chkPassword.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        Me.chkPassword.ForeColor = System.Drawing.Color.White
        Me.chkPassword.Location = New System.Drawing.Point(14, 186)
        Me.chkPassword.Name = "chkPassword"
        Me.chkPassword.Size = New System.Drawing.Size(41, 44)
        Me.chkPassword.Tag = ""
        Me.chkPassword.Text = "Kennwort ändern"
        '
        'labLogin3
        '
        Me.labLogin3.ForeColor = System.Drawing.Color.White
        Me.labLogin3.Location = New System.Drawing.Point(10, 56)
        Me.labLogin3.Name = "labLogin3"
        Me.labLogin3.Size = New System.Drawing.Size(175, 35)
        Me.labLogin3.Tag = "labPasswodNew2"
        Me.labLogin3.Text = "Bestätigen:"
        Me.labLogin3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DialogHeader
        '
        Me.DialogHeader.GroupText = ""
        Me.DialogHeader.Location = New System.Drawing.Point(3, 3)
        Me.DialogHeader.Name = "DialogHeader"
        Me.DialogHeader.Size = New System.Drawing.Size(530, 35)
        Me.DialogHeader.Tag = "HeaderLogin"
        Me.DialogHeader.Text = "Kennwort"
        '
        'txtPasswortNew2
        '
        Me.txtPasswortNew2.hasFocus = False
        Me.txtPasswortNew2.isPasswortLabel = True
        Me.txtPasswortNew2.Location = New System.Drawing.Point(204, 54)
        Me.txtPasswortNew2.Name = "txtPasswortNew2"
        Me.txtPasswortNew2.RangeMax = 0R
        Me.txtPasswortNew2.RangeMin = 0R
        Me.txtPasswortNew2.Size = New System.Drawing.Size(96, 26)
        Me.txtPasswortNew2.Tag = "3"
        Me.txtPasswortNew2.Text = "0"
        Me.txtPasswortNew2.Value = 0R
        Me.txtPasswortNew2.ZeroAlias = ""
        '
        'txtPasswordNew1
        '
        Me.txtPasswordNew1.hasFocus = False
        Me.txtPasswordNew1.isPasswortLabel = True
        Me.txtPasswordNew1.Location = New System.Drawing.Point(204, 14)
        Me.txtPasswordNew1.Name = "txtPasswordNew1"
        Me.txtPasswordNew1.RangeMax = 0R
        Me.txtPasswordNew1.RangeMin = 0R
        Me.txtPasswordNew1.Size = New System.Drawing.Size(96, 26)
        Me.txtPasswordNew1.Tag = "2"
        Me.txtPasswordNew1.Text = "0"
        Me.txtPasswordNew1.Value = 0R
        Me.txtPasswordNew1.ZeroAlias = ""
        '
        'txtPassword
        '
        Me.txtPassword.hasFocus = False
        Me.txtPassword.isPasswortLabel = True
        Me.txtPassword.Location = New System.Drawing.Point(205, 57)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.RangeMax = 0R
        Me.txtPassword.RangeMin = 0R
        Me.txtPassword.Size = New System.Drawing.Size(96, 26)
        Me.txtPassword.Tag = "1"
        Me.txtPassword.Text = "0"
        Me.txtPassword.Value = 0R
        Me.txtPassword.ZeroAlias = ""
        '
        'NumericKeyboard
        '
        Me.NumericKeyboard.AlwaysAllowZero = False
        Me.NumericKeyboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.NumericKeyboard.ButtonAdaptionVisible = False
        Me.NumericKeyboard.ButtonAllVisible = False
        Me.NumericKeyboard.ButtonEnterEnabled = True
        Me.NumericKeyboard.ButtonEnterVisible = True
        Me.NumericKeyboard.ButtonExitVisible = True
        Me.NumericKeyboard.ButtonGroupVisible = False
        Me.NumericKeyboard.ButtonOnOffVisible = False
        Me.NumericKeyboard.ButtonPlusMinusVisible = False
        Me.NumericKeyboard.EmptyDefaultValue = Sellator.SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
        Me.NumericKeyboard.Location = New System.Drawing.Point(289, 6)
        Me.NumericKeyboard.Name = "NumericKeyboard"
        Me.NumericKeyboard.ShowDecimalDelimiter = False
        Me.NumericKeyboard.Size = New System.Drawing.Size(231, 225)
        Me.NumericKeyboard.ValueText = Nothing
        '
        'cmdUserLevel
        '
        Me.cmdUserLevel.Location = New System.Drawing.Point(13, 9)
        Me.cmdUserLevel.Name = "cmdUserLevel"
        Me.cmdUserLevel.SelectedIndex = -1
        Me.cmdUserLevel.SelectedItem = Nothing
        Me.cmdUserLevel.Size = New System.Drawing.Size(303, 35)
        Me.cmdUserLevel.Text = "cmbUserLevel"
        Me.cmdUserLevel.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        '
        'panPasswortChange
        '
        Me.panPasswortChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panPasswortChange.Controls.Add(Me.txtPasswortNew2)
        Me.panPasswortChange.Controls.Add(Me.labLogin3)
        Me.panPasswortChange.Controls.Add(Me.txtPasswordNew1)
        Me.panPasswortChange.Controls.Add(Me.labLogin2)
        Me.panPasswortChange.Location = New System.Drawing.Point(4, 129)
        Me.panPasswortChange.Name = "panPasswortChange"
        Me.panPasswortChange.Size = New System.Drawing.Size(336, 97)
        Me.panPasswortChange.Visible = False
        '
        'panLogin
        '
        Me.panLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panLogin.Controls.Add(Me.cmdUserLevel)
        Me.panLogin.Controls.Add(Me.txtPassword)
        Me.panLogin.Controls.Add(Me.labLogin1)
        Me.panLogin.Location = New System.Drawing.Point(3, 15)
        Me.panLogin.Name = "panLogin"
        Me.panLogin.Size = New System.Drawing.Size(336, 97)
        '
        'panMain
        '
        Me.panMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panMain.Controls.Add(Me.panPasswortChange)
        Me.panMain.Controls.Add(Me.txtChkPassword)
        Me.panMain.Controls.Add(Me.panLogin)
        Me.panMain.Controls.Add(Me.chkPassword)
        Me.panMain.Controls.Add(Me.NumericKeyboard)
        Me.panMain.Location = New System.Drawing.Point(12, 44)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(520, 236)
        '
        'txtChkPassword
        '
        Me.txtChkPassword.ForeColor = System.Drawing.Color.White
        Me.txtChkPassword.Location = New System.Drawing.Point(61, 195)
        Me.txtChkPassword.Name = "txtChkPassword"
        Me.txtChkPassword.Size = New System.Drawing.Size(125, 18)
        Me.txtChkPassword.Tag = "chkPassword"
        Me.txtChkPassword.Text = "Kennwort ändern"
        '
        'frmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(537, 289)
        Me.ControlBox = False
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.DialogHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.panPasswortChange.ResumeLayout(False)
        Me.panLogin.ResumeLayout(False)
        Me.panMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DialogHeader As Sellator.SellatorHeader
    Friend WithEvents labLogin1 As Sellator.SellatorLabel
    Friend WithEvents labLogin2 As Sellator.SellatorLabel
    Friend WithEvents chkPassword As Sellator.SellatorCheckBox
    Friend WithEvents labLogin3 As Sellator.SellatorLabel
    Friend WithEvents txtPasswortNew2 As Sellator.SellatorInputLabel
    Friend WithEvents txtPasswordNew1 As Sellator.SellatorInputLabel
    Friend WithEvents txtPassword As Sellator.SellatorInputLabel
    Friend WithEvents NumericKeyboard As Sellator.SellatorNumericKeyboard
    Friend WithEvents cmdUserLevel As Sellator.SellatorComboBox
    Friend WithEvents panPasswortChange As System.Windows.Forms.Panel
    Friend WithEvents panLogin As System.Windows.Forms.Panel
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents txtChkPassword As Sellator.SellatorLabel
End Class
