<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumberValueInput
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
        Me.NumericKeyboard = New Sellator.SellatorNumericKeyboard()
        Me.txtValue = New Sellator.SellatorInputLabel()
        Me.labUnit = New Sellator.SellatorLabel()
        Me.labRange = New Sellator.SellatorLabel()
        Me.SuspendLayout()
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(290, 35)
        Me.Header.TabIndex = 0
        Me.Header.Text = "Eingabe"
        '
        'NumericKeyboard
        '
        Me.NumericKeyboard.AlwaysAllowZero = False
        Me.NumericKeyboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.NumericKeyboard.ButtonAdaptionVisible = True
        Me.NumericKeyboard.ButtonAllVisible = True
        Me.NumericKeyboard.ButtonEnterEnabled = True
        Me.NumericKeyboard.ButtonEnterVisible = True
        Me.NumericKeyboard.ButtonExitVisible = True
        Me.NumericKeyboard.ButtonGroupVisible = True
        Me.NumericKeyboard.ButtonOnOffVisible = True
        Me.NumericKeyboard.ButtonPlusMinusVisible = True
        Me.NumericKeyboard.EmptyDefaultValue = Sellator.SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
        Me.NumericKeyboard.Location = New System.Drawing.Point(8, 121)
        Me.NumericKeyboard.Name = "NumericKeyboard"
        Me.NumericKeyboard.ShowDecimalDelimiter = False
        Me.NumericKeyboard.Size = New System.Drawing.Size(281, 225)
        Me.NumericKeyboard.TabIndex = 1
        Me.NumericKeyboard.ValueText = ""
        '
        'txtValue
        '
        Me.txtValue.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.txtValue.hasFocus = True
        Me.txtValue.isPasswortLabel = False
        Me.txtValue.Location = New System.Drawing.Point(106, 53)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(91, 33)
        Me.txtValue.TabIndex = 2
        Me.txtValue.ZeroAlias = ""
        '
        'labUnit
        '
        Me.labUnit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labUnit.ForeColor = System.Drawing.Color.White
        Me.labUnit.Location = New System.Drawing.Point(203, 56)
        Me.labUnit.Name = "labUnit"
        Me.labUnit.Size = New System.Drawing.Size(75, 28)
        Me.labUnit.TabIndex = 1
        '
        'labRange
        '
        Me.labRange.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labRange.ForeColor = System.Drawing.Color.White
        Me.labRange.Location = New System.Drawing.Point(17, 90)
        Me.labRange.Name = "labRange"
        Me.labRange.Size = New System.Drawing.Size(261, 28)
        Me.labRange.TabIndex = 0
        Me.labRange.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmNumberValueInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(297, 359)
        Me.ControlBox = False
        Me.Controls.Add(Me.labRange)
        Me.Controls.Add(Me.labUnit)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.NumericKeyboard)
        Me.Controls.Add(Me.Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumberValueInput"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Header As Sellator.SellatorHeader
    Friend WithEvents NumericKeyboard As Sellator.SellatorNumericKeyboard
    Friend WithEvents txtValue As Sellator.SellatorInputLabel
    Friend WithEvents labUnit As Sellator.SellatorLabel
    Friend WithEvents labRange As Sellator.SellatorLabel
End Class
