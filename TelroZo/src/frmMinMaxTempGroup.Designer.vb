<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMinMaxTempGroup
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
        Me.HeaderMinMaxTempGroup = New Sellator.SellatorHeader
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.txtMinMaxTempLower = New Sellator.SellatorInputLabel
        Me.txtMinMaxTempUpper = New Sellator.SellatorInputLabel
        Me.labMinMaxLower = New Sellator.SellatorLabel
        Me.labMinMaxUpper = New Sellator.SellatorLabel
        Me.Label6 = New Sellator.SellatorLabel
        Me.txtRateLevelBorder = New Sellator.SellatorInputLabel
        Me.labRateLevelBorder = New Sellator.SellatorLabel
        Me.SuspendLayout()
        '
        'HeaderMinMaxTempGroup
        '
        Me.HeaderMinMaxTempGroup.GroupText = ""
        Me.HeaderMinMaxTempGroup.Location = New System.Drawing.Point(3, 3)
        Me.HeaderMinMaxTempGroup.Name = "HeaderMinMaxTempGroup"
        Me.HeaderMinMaxTempGroup.Size = New System.Drawing.Size(382, 35)
        Me.HeaderMinMaxTempGroup.Tag = ""
        Me.HeaderMinMaxTempGroup.Text = "###"
        '
        'btnEnter
        '
        Me.btnEnter.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(301, 216)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(16, 216)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'txtMinMaxTempLower
        '
        Me.txtMinMaxTempLower.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtMinMaxTempLower.hasFocus = True
        Me.txtMinMaxTempLower.isPasswortLabel = False
        Me.txtMinMaxTempLower.Location = New System.Drawing.Point(299, 106)
        Me.txtMinMaxTempLower.Name = "txtMinMaxTempLower"
        Me.txtMinMaxTempLower.RangeMax = 0
        Me.txtMinMaxTempLower.RangeMin = 0
        Me.txtMinMaxTempLower.Size = New System.Drawing.Size(62, 28)
        Me.txtMinMaxTempLower.Text = "0"
        Me.txtMinMaxTempLower.Value = 0
        Me.txtMinMaxTempLower.ZeroAlias = ""
        '
        'txtMinMaxTempUpper
        '
        Me.txtMinMaxTempUpper.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtMinMaxTempUpper.hasFocus = True
        Me.txtMinMaxTempUpper.isPasswortLabel = False
        Me.txtMinMaxTempUpper.Location = New System.Drawing.Point(299, 140)
        Me.txtMinMaxTempUpper.Name = "txtMinMaxTempUpper"
        Me.txtMinMaxTempUpper.RangeMax = 0
        Me.txtMinMaxTempUpper.RangeMin = 0
        Me.txtMinMaxTempUpper.Size = New System.Drawing.Size(62, 28)
        Me.txtMinMaxTempUpper.Text = "0"
        Me.txtMinMaxTempUpper.Value = 0
        Me.txtMinMaxTempUpper.ZeroAlias = ""
        '
        'labMinMaxLower
        '
        Me.labMinMaxLower.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMinMaxLower.ForeColor = System.Drawing.Color.White
        Me.labMinMaxLower.Location = New System.Drawing.Point(24, 106)
        Me.labMinMaxLower.Name = "labMinMaxLower"
        Me.labMinMaxLower.Size = New System.Drawing.Size(265, 30)
        Me.labMinMaxLower.Tag = "labMinTemp"
        Me.labMinMaxLower.Text = "min. Temperatur:"
        Me.labMinMaxLower.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labMinMaxUpper
        '
        Me.labMinMaxUpper.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMinMaxUpper.ForeColor = System.Drawing.Color.White
        Me.labMinMaxUpper.Location = New System.Drawing.Point(24, 140)
        Me.labMinMaxUpper.Name = "labMinMaxUpper"
        Me.labMinMaxUpper.Size = New System.Drawing.Size(265, 30)
        Me.labMinMaxUpper.Tag = "labMaxTemp"
        Me.labMinMaxUpper.Text = "max. Temperatur:"
        Me.labMinMaxUpper.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(16, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(273, 30)
        Me.Label6.Tag = "labSettings"
        Me.Label6.Text = "Einstellungen"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'txtRateLevelBorder
        '
        Me.txtRateLevelBorder.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtRateLevelBorder.hasFocus = True
        Me.txtRateLevelBorder.isPasswortLabel = False
        Me.txtRateLevelBorder.Location = New System.Drawing.Point(299, 174)
        Me.txtRateLevelBorder.Name = "txtRateLevelBorder"
        Me.txtRateLevelBorder.RangeMax = 0
        Me.txtRateLevelBorder.RangeMin = 0
        Me.txtRateLevelBorder.Size = New System.Drawing.Size(62, 28)
        Me.txtRateLevelBorder.Text = "0"
        Me.txtRateLevelBorder.Value = 0
        Me.txtRateLevelBorder.ZeroAlias = ""
        '
        'labRateLevelBorder
        '
        Me.labRateLevelBorder.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRateLevelBorder.ForeColor = System.Drawing.Color.White
        Me.labRateLevelBorder.Location = New System.Drawing.Point(75, 175)
        Me.labRateLevelBorder.Name = "labRateLevelBorder"
        Me.labRateLevelBorder.Size = New System.Drawing.Size(214, 24)
        Me.labRateLevelBorder.Tag = "labRateLevelBorder"
        Me.labRateLevelBorder.Text = "Leistungsbegrenzung:"
        Me.labRateLevelBorder.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmMinMaxTempGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(389, 297)
        Me.ControlBox = False
        Me.Controls.Add(Me.labRateLevelBorder)
        Me.Controls.Add(Me.txtRateLevelBorder)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtMinMaxTempLower)
        Me.Controls.Add(Me.txtMinMaxTempUpper)
        Me.Controls.Add(Me.labMinMaxLower)
        Me.Controls.Add(Me.labMinMaxUpper)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.HeaderMinMaxTempGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMinMaxTempGroup"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderMinMaxTempGroup As SellatorHeader
    Friend WithEvents btnEnter As SellatorButton
    Friend WithEvents btnExit As SellatorButton
    Friend WithEvents txtMinMaxTempLower As SellatorInputLabel
    Friend WithEvents txtMinMaxTempUpper As SellatorInputLabel
    Friend WithEvents labMinMaxLower As SellatorLabel
    Friend WithEvents labMinMaxUpper As SellatorLabel
    Friend WithEvents Label6 As SellatorLabel
    Friend WithEvents txtRateLevelBorder As SellatorInputLabel
    Friend WithEvents labRateLevelBorder As SellatorLabel
End Class
