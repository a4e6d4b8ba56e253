<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTextValueInput
    Inherits SellatorForm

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
        Me.Header = New Sellator.SellatorHeader()
        Me.txtValue = New Sellator.SellatorInputLabel()
        Me.KeyBoard = New Sellator.SellatorTextKeyboard()
        Me.SuspendLayout()
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(736, 35)
        Me.Header.TabIndex = 0
        Me.Header.Text = "Eingabe"
        '
        'txtValue
        '
        Me.txtValue.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.txtValue.hasFocus = True
        Me.txtValue.isPasswortLabel = False
        Me.txtValue.Location = New System.Drawing.Point(3, 44)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(736, 37)
        Me.txtValue.TabIndex = 1
        Me.txtValue.ZeroAlias = ""
        '
        'KeyBoard
        '
        Me.KeyBoard.Location = New System.Drawing.Point(6, 87)
        Me.KeyBoard.Name = "KeyBoard"
        Me.KeyBoard.Size = New System.Drawing.Size(730, 303)
        Me.KeyBoard.TabIndex = 2
        '
        'frmTextValueInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(742, 396)
        Me.ControlBox = False
        Me.Controls.Add(Me.KeyBoard)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTextValueInput"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Header As Sellator.SellatorHeader
    Friend WithEvents txtValue As Sellator.SellatorInputLabel
    Friend WithEvents KeyBoard As Sellator.SellatorTextKeyboard
End Class
