<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNVSSettings
        Inherits Sellator.SellatorForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labCycleTime = New Sellator.SellatorLabel
        Me.labNVSType = New Sellator.SellatorLabel
        Me.labWaySensorLenght = New Sellator.SellatorLabel
        Me.labChannelCount = New Sellator.SellatorLabel
        Me.labNVSSeconds = New Sellator.SellatorLabel
        Me.labNVSmm = New Sellator.SellatorLabel
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.txtCycleTime = New Sellator.SellatorInputLabel
        Me.cmbNVSType = New Sellator.SellatorComboBox
        Me.txtWaySensorLenght = New Sellator.SellatorInputLabel
        Me.txtChannelCount = New Sellator.SellatorInputLabel
        Me.HeaderNVSSettings = New Sellator.SellatorHeader
        Me.SuspendLayout()
        '
        'labCycleTime
        '
        Me.labCycleTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labCycleTime.ForeColor = System.Drawing.Color.White
        Me.labCycleTime.Location = New System.Drawing.Point(275, 49)
        Me.labCycleTime.Name = "labCycleTime"
        Me.labCycleTime.Size = New System.Drawing.Size(214, 24)
        Me.labCycleTime.Tag = "labDMSCycleTime"
        Me.labCycleTime.Text = "Zykluszeit:"
        Me.labCycleTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labNVSType
        '
        Me.labNVSType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSType.ForeColor = System.Drawing.Color.White
        Me.labNVSType.Location = New System.Drawing.Point(9, 90)
        Me.labNVSType.Name = "labNVSType"
        Me.labNVSType.Size = New System.Drawing.Size(165, 24)
        Me.labNVSType.Tag = "labNVSType"
        Me.labNVSType.Text = "NVS Art:"
        Me.labNVSType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labWaySensorLenght
        '
        Me.labWaySensorLenght.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labWaySensorLenght.ForeColor = System.Drawing.Color.White
        Me.labWaySensorLenght.Location = New System.Drawing.Point(275, 49)
        Me.labWaySensorLenght.Name = "labWaySensorLenght"
        Me.labWaySensorLenght.Size = New System.Drawing.Size(214, 24)
        Me.labWaySensorLenght.Tag = "labWaySensorLenght"
        Me.labWaySensorLenght.Text = "Wegaufnehmer:"
        Me.labWaySensorLenght.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labChannelCount
        '
        Me.labChannelCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labChannelCount.ForeColor = System.Drawing.Color.White
        Me.labChannelCount.Location = New System.Drawing.Point(13, 51)
        Me.labChannelCount.Name = "labChannelCount"
        Me.labChannelCount.Size = New System.Drawing.Size(143, 24)
        Me.labChannelCount.Tag = "labNVSChannelCount"
        Me.labChannelCount.Text = "Kanäle:"
        Me.labChannelCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labNVSSeconds
        '
        Me.labNVSSeconds.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSSeconds.ForeColor = System.Drawing.Color.White
        Me.labNVSSeconds.Location = New System.Drawing.Point(546, 49)
        Me.labNVSSeconds.Name = "labNVSSeconds"
        Me.labNVSSeconds.Size = New System.Drawing.Size(42, 24)
        Me.labNVSSeconds.Text = "sec"
        '
        'labNVSmm
        '
        Me.labNVSmm.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSmm.ForeColor = System.Drawing.Color.White
        Me.labNVSmm.Location = New System.Drawing.Point(546, 49)
        Me.labNVSmm.Name = "labNVSmm"
        Me.labNVSmm.Size = New System.Drawing.Size(42, 24)
        Me.labNVSmm.Text = "mm"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(587, 153)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.TabIndex = 0
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(12, 153)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'txtCycleTime
        '
        Me.txtCycleTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtCycleTime.hasFocus = False
        Me.txtCycleTime.isPasswortLabel = False
        Me.txtCycleTime.Location = New System.Drawing.Point(492, 49)
        Me.txtCycleTime.Name = "txtCycleTime"
        Me.txtCycleTime.Size = New System.Drawing.Size(48, 24)
        Me.txtCycleTime.TabIndex = 2
        Me.txtCycleTime.ZeroAlias = ""
        '
        'cmbNVSType
        '
        Me.cmbNVSType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbNVSType.Location = New System.Drawing.Point(175, 86)
        Me.cmbNVSType.Name = "cmbNVSType"
        Me.cmbNVSType.SelectedIndex = -1
        Me.cmbNVSType.SelectedItem = Nothing
        Me.cmbNVSType.Size = New System.Drawing.Size(405, 35)
        Me.cmbNVSType.TabIndex = 3
        Me.cmbNVSType.Text = "SellatorComboBox1"
        '
        'txtWaySensorLenght
        '
        Me.txtWaySensorLenght.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtWaySensorLenght.hasFocus = False
        Me.txtWaySensorLenght.isPasswortLabel = False
        Me.txtWaySensorLenght.Location = New System.Drawing.Point(492, 49)
        Me.txtWaySensorLenght.Name = "txtWaySensorLenght"
        Me.txtWaySensorLenght.Size = New System.Drawing.Size(48, 24)
        Me.txtWaySensorLenght.TabIndex = 6
        Me.txtWaySensorLenght.ZeroAlias = ""
        '
        'txtChannelCount
        '
        Me.txtChannelCount.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtChannelCount.hasFocus = False
        Me.txtChannelCount.isPasswortLabel = False
        Me.txtChannelCount.Location = New System.Drawing.Point(160, 49)
        Me.txtChannelCount.Name = "txtChannelCount"
        Me.txtChannelCount.Size = New System.Drawing.Size(48, 24)
        Me.txtChannelCount.TabIndex = 8
        Me.txtChannelCount.ZeroAlias = ""
        '
        'HeaderNVSSettings
        '
        Me.HeaderNVSSettings.GroupText = ""
        Me.HeaderNVSSettings.Location = New System.Drawing.Point(3, 3)
        Me.HeaderNVSSettings.Name = "HeaderNVSSettings"
        Me.HeaderNVSSettings.Size = New System.Drawing.Size(652, 35)
        Me.HeaderNVSSettings.TabIndex = 12
        Me.HeaderNVSSettings.Text = "NVS Einstellungen"
        '
        'frmNVSSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(31, Byte), CType(70, Byte), CType(125, Byte))
        Me.ClientSize = New System.Drawing.Size(659, 225)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.txtCycleTime)
        Me.Controls.Add(Me.cmbNVSType)
        Me.Controls.Add(Me.labCycleTime)
        Me.Controls.Add(Me.labNVSType)
        Me.Controls.Add(Me.txtWaySensorLenght)
        Me.Controls.Add(Me.labWaySensorLenght)
        Me.Controls.Add(Me.txtChannelCount)
        Me.Controls.Add(Me.labChannelCount)
        Me.Controls.Add(Me.labNVSSeconds)
        Me.Controls.Add(Me.labNVSmm)
        Me.Controls.Add(Me.HeaderNVSSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmNVSSettings"
        Me.Text = "frmNVSSettings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderNVSSettings As Sellator.SellatorHeader
    Friend WithEvents txtCycleTime As Sellator.SellatorInputLabel
    Friend WithEvents cmbNVSType As Sellator.SellatorComboBox
    Friend WithEvents labCycleTime As Sellator.SellatorLabel
    Friend WithEvents labNVSType As Sellator.SellatorLabel
    Friend WithEvents txtWaySensorLenght As Sellator.SellatorInputLabel
    Friend WithEvents labWaySensorLenght As Sellator.SellatorLabel
    Friend WithEvents txtChannelCount As Sellator.SellatorInputLabel
    Friend WithEvents labChannelCount As Sellator.SellatorLabel
    Friend WithEvents labNVSSeconds As Sellator.SellatorLabel
    Friend WithEvents labNVSmm As Sellator.SellatorLabel
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
End Class
