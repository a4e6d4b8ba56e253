<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroupDialog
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
        Me.labValueRange = New Sellator.SellatorLabel()
        Me.labCurrentAvgLeackValue = New Sellator.SellatorLabel()
        Me.labAvgValue = New Sellator.SellatorLabel()
        Me.txtValue = New Sellator.SellatorInputLabel()
        Me.NumericKeyboard = New Sellator.SellatorNumericKeyboard()
        Me.Header = New Sellator.SellatorHeader()
        Me.labLeakControl = New Sellator.SellatorLabel()
        Me.btnForward = New Sellator.SellatorButton()
        Me.btnBack = New Sellator.SellatorButton()
        Me.labRightNumber = New Sellator.SellatorLabel()
        Me.labLeftNumber = New Sellator.SellatorLabel()
        Me.labMainNumber = New Sellator.SellatorLabel()
        Me.SuspendLayout()
        '
        'labValueRange
        '
        Me.labValueRange.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValueRange.ForeColor = System.Drawing.Color.White
        Me.labValueRange.Location = New System.Drawing.Point(203, 179)
        Me.labValueRange.Name = "labValueRange"
        Me.labValueRange.Size = New System.Drawing.Size(63, 19)
        Me.labValueRange.Text = "0...XXX"
        '
        'labCurrentAvgLeackValue
        '
        Me.labCurrentAvgLeackValue.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.labCurrentAvgLeackValue.ForeColor = System.Drawing.Color.White
        Me.labCurrentAvgLeackValue.Location = New System.Drawing.Point(14, 75)
        Me.labCurrentAvgLeackValue.Name = "labCurrentAvgLeackValue"
        Me.labCurrentAvgLeackValue.Size = New System.Drawing.Size(145, 19)
        Me.labCurrentAvgLeackValue.Tag = "labCurrentAvgLeackValue"
        Me.labCurrentAvgLeackValue.Text = "Aktueller Mittelwert:"
        Me.labCurrentAvgLeackValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAvgValue
        '
        Me.labAvgValue.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labAvgValue.ForeColor = System.Drawing.Color.White
        Me.labAvgValue.Location = New System.Drawing.Point(165, 75)
        Me.labAvgValue.Name = "labAvgValue"
        Me.labAvgValue.Size = New System.Drawing.Size(93, 19)
        Me.labAvgValue.Tag = ""
        Me.labAvgValue.Text = "--.--"
        '
        'txtValue
        '
        Me.txtValue.hasFocus = False
        Me.txtValue.isPasswortLabel = False
        Me.txtValue.Location = New System.Drawing.Point(104, 172)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.RangeMax = 0.0R
        Me.txtValue.RangeMin = 0.0R
        Me.txtValue.Size = New System.Drawing.Size(84, 26)
        Me.txtValue.Value = 0.0R
        Me.txtValue.ZeroAlias = ""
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
        Me.NumericKeyboard.Location = New System.Drawing.Point(3, 215)
        Me.NumericKeyboard.Name = "NumericKeyboard"
        Me.NumericKeyboard.ShowDecimalDelimiter = False
        Me.NumericKeyboard.Size = New System.Drawing.Size(281, 225)
        Me.NumericKeyboard.ValueText = Nothing
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(278, 35)
        Me.Header.Text = "Header"
        '
        'labLeakControl
        '
        Me.labLeakControl.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labLeakControl.ForeColor = System.Drawing.Color.White
        Me.labLeakControl.Location = New System.Drawing.Point(3, 38)
        Me.labLeakControl.Name = "labLeakControl"
        Me.labLeakControl.Size = New System.Drawing.Size(279, 18)
        Me.labLeakControl.Tag = "labLeakControl"
        Me.labLeakControl.Text = "Leckageüberwachung:"
        '
        'btnForward
        '
        Me.btnForward.ButtonType = Sellator.SellatorButton.eButtonType.btMiniRight
        Me.btnForward.Checked = False
        Me.btnForward.ClickDelay = 0
        Me.btnForward.DesignTimeVisible = CType(0, Short)
        Me.btnForward.DesktopCompatible = CType(0, Short)
        Me.btnForward.Location = New System.Drawing.Point(173, 107)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.SendStartCurrentMeasurementEvent = False
        Me.btnForward.Size = New System.Drawing.Size(50, 50)
        Me.btnForward.UserActiveImage = Nothing
        Me.btnForward.UserDisableImage = Nothing
        Me.btnForward.UserPassivImage = Nothing
        '
        'btnBack
        '
        Me.btnBack.ButtonType = Sellator.SellatorButton.eButtonType.btMiniLeft
        Me.btnBack.Checked = False
        Me.btnBack.ClickDelay = 0
        Me.btnBack.DesignTimeVisible = CType(0, Short)
        Me.btnBack.DesktopCompatible = CType(0, Short)
        Me.btnBack.Location = New System.Drawing.Point(61, 107)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.SendStartCurrentMeasurementEvent = False
        Me.btnBack.Size = New System.Drawing.Size(50, 50)
        Me.btnBack.UserActiveImage = Nothing
        Me.btnBack.UserDisableImage = Nothing
        Me.btnBack.UserPassivImage = Nothing
        '
        'labRightNumber
        '
        Me.labRightNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labRightNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labRightNumber.Location = New System.Drawing.Point(229, 132)
        Me.labRightNumber.Name = "labRightNumber"
        Me.labRightNumber.Size = New System.Drawing.Size(35, 25)
        Me.labRightNumber.Text = "XX"
        Me.labRightNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labLeftNumber
        '
        Me.labLeftNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labLeftNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labLeftNumber.Location = New System.Drawing.Point(20, 132)
        Me.labLeftNumber.Name = "labLeftNumber"
        Me.labLeftNumber.Size = New System.Drawing.Size(35, 25)
        Me.labLeftNumber.Text = "XX"
        Me.labLeftNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labMainNumber
        '
        Me.labMainNumber.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMainNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labMainNumber.Location = New System.Drawing.Point(113, 120)
        Me.labMainNumber.Name = "labMainNumber"
        Me.labMainNumber.Size = New System.Drawing.Size(58, 25)
        Me.labMainNumber.Text = "XX"
        Me.labMainNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmGroupDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(285, 443)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.labRightNumber)
        Me.Controls.Add(Me.labLeftNumber)
        Me.Controls.Add(Me.labMainNumber)
        Me.Controls.Add(Me.labLeakControl)
        Me.Controls.Add(Me.labAvgValue)
        Me.Controls.Add(Me.labCurrentAvgLeackValue)
        Me.Controls.Add(Me.labValueRange)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.NumericKeyboard)
        Me.Controls.Add(Me.Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGroupDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Header As SellatorHeader
    Friend WithEvents labValueRange As Sellator.SellatorLabel
    Friend WithEvents txtValue As Sellator.SellatorInputLabel
    Friend WithEvents NumericKeyboard As Sellator.SellatorNumericKeyboard
    Friend WithEvents labCurrentAvgLeackValue As Sellator.SellatorLabel
    Friend WithEvents labAvgValue As Sellator.SellatorLabel
    Friend WithEvents labLeakControl As Sellator.SellatorLabel
    Friend WithEvents btnForward As Sellator.SellatorButton
    Friend WithEvents btnBack As Sellator.SellatorButton
    Friend WithEvents labRightNumber As Sellator.SellatorLabel
    Friend WithEvents labLeftNumber As Sellator.SellatorLabel
    Friend WithEvents labMainNumber As Sellator.SellatorLabel

End Class
