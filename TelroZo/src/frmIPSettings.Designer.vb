<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIPSettings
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
        Me.labDHCPEnabled = New Sellator.SellatorLabel
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.HeaderIPSettings = New Sellator.SellatorHeader
        Me.chkDHCPEnabled = New Sellator.SellatorCheckBox
        Me.labSubNetMask = New Sellator.SellatorLabel
        Me.labIPNumber = New Sellator.SellatorLabel
        Me.txtIPPart1 = New Sellator.SellatorInputLabel
        Me.Label1 = New Sellator.SellatorLabel
        Me.txtIPPart2 = New Sellator.SellatorInputLabel
        Me.txtIPPart3 = New Sellator.SellatorInputLabel
        Me.Label2 = New Sellator.SellatorLabel
        Me.txtIPPart4 = New Sellator.SellatorInputLabel
        Me.Label3 = New Sellator.SellatorLabel
        Me.txtSubNetPart4 = New Sellator.SellatorInputLabel
        Me.Label4 = New Sellator.SellatorLabel
        Me.txtSubNetPart3 = New Sellator.SellatorInputLabel
        Me.Label5 = New Sellator.SellatorLabel
        Me.txtSubNetPart2 = New Sellator.SellatorInputLabel
        Me.Label6 = New Sellator.SellatorLabel
        Me.txtSubNetPart1 = New Sellator.SellatorInputLabel
        Me.labCurrentIP = New Sellator.SellatorLabel
        Me.LabIPLabel = New Sellator.SellatorLabel
        Me.cmbDMS = New Sellator.SellatorComboBox
        Me.LabAdapterInfo = New Sellator.SellatorLabel
        Me.btnReset = New Sellator.SellatorButton
        Me.SuspendLayout()
        '
        'labDHCPEnabled
        '
        Me.labDHCPEnabled.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDHCPEnabled.ForeColor = System.Drawing.Color.White
        Me.labDHCPEnabled.Location = New System.Drawing.Point(52, 62)
        Me.labDHCPEnabled.Name = "labDHCPEnabled"
        Me.labDHCPEnabled.Size = New System.Drawing.Size(66, 24)
        Me.labDHCPEnabled.Tag = ""
        Me.labDHCPEnabled.Text = "DHCP"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(250, 263)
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
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(18, 263)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'HeaderIPSettings
        '
        Me.HeaderIPSettings.GroupText = ""
        Me.HeaderIPSettings.Location = New System.Drawing.Point(3, 3)
        Me.HeaderIPSettings.Name = "HeaderIPSettings"
        Me.HeaderIPSettings.Size = New System.Drawing.Size(315, 35)
        Me.HeaderIPSettings.Tag = ""
        Me.HeaderIPSettings.Text = "IP Settings"
        '
        'chkDHCPEnabled
        '
        Me.chkDHCPEnabled.Checked = False
        Me.chkDHCPEnabled.Location = New System.Drawing.Point(14, 57)
        Me.chkDHCPEnabled.Name = "chkDHCPEnabled"
        Me.chkDHCPEnabled.Size = New System.Drawing.Size(41, 44)
        Me.chkDHCPEnabled.Text = "SellatorCheckBox1"
        '
        'labSubNetMask
        '
        Me.labSubNetMask.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labSubNetMask.ForeColor = System.Drawing.Color.White
        Me.labSubNetMask.Location = New System.Drawing.Point(21, 167)
        Me.labSubNetMask.Name = "labSubNetMask"
        Me.labSubNetMask.Size = New System.Drawing.Size(82, 24)
        Me.labSubNetMask.Tag = ""
        Me.labSubNetMask.Text = "Subnet:"
        '
        'labIPNumber
        '
        Me.labIPNumber.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labIPNumber.ForeColor = System.Drawing.Color.White
        Me.labIPNumber.Location = New System.Drawing.Point(18, 111)
        Me.labIPNumber.Name = "labIPNumber"
        Me.labIPNumber.Size = New System.Drawing.Size(74, 24)
        Me.labIPNumber.Tag = ""
        Me.labIPNumber.Text = "IP:"
        '
        'txtIPPart1
        '
        Me.txtIPPart1.hasFocus = False
        Me.txtIPPart1.isPasswortLabel = False
        Me.txtIPPart1.Location = New System.Drawing.Point(21, 137)
        Me.txtIPPart1.Name = "txtIPPart1"
        Me.txtIPPart1.RangeMax = 0R
        Me.txtIPPart1.RangeMin = 0R
        Me.txtIPPart1.Size = New System.Drawing.Size(48, 24)
        Me.txtIPPart1.Text = "0"
        Me.txtIPPart1.Value = 0R
        Me.txtIPPart1.ZeroAlias = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(75, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 24)
        Me.Label1.Tag = ""
        Me.Label1.Text = ":"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtIPPart2
        '
        Me.txtIPPart2.hasFocus = False
        Me.txtIPPart2.isPasswortLabel = False
        Me.txtIPPart2.Location = New System.Drawing.Point(102, 137)
        Me.txtIPPart2.Name = "txtIPPart2"
        Me.txtIPPart2.RangeMax = 0R
        Me.txtIPPart2.RangeMin = 0R
        Me.txtIPPart2.Size = New System.Drawing.Size(48, 24)
        Me.txtIPPart2.Text = "0"
        Me.txtIPPart2.Value = 0R
        Me.txtIPPart2.ZeroAlias = ""
        '
        'txtIPPart3
        '
        Me.txtIPPart3.hasFocus = False
        Me.txtIPPart3.isPasswortLabel = False
        Me.txtIPPart3.Location = New System.Drawing.Point(184, 137)
        Me.txtIPPart3.Name = "txtIPPart3"
        Me.txtIPPart3.RangeMax = 0R
        Me.txtIPPart3.RangeMin = 0R
        Me.txtIPPart3.Size = New System.Drawing.Size(48, 24)
        Me.txtIPPart3.Text = "0"
        Me.txtIPPart3.Value = 0R
        Me.txtIPPart3.ZeroAlias = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(157, 137)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(21, 24)
        Me.Label2.Tag = ""
        Me.Label2.Text = ":"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtIPPart4
        '
        Me.txtIPPart4.hasFocus = False
        Me.txtIPPart4.isPasswortLabel = False
        Me.txtIPPart4.Location = New System.Drawing.Point(262, 137)
        Me.txtIPPart4.Name = "txtIPPart4"
        Me.txtIPPart4.RangeMax = 0R
        Me.txtIPPart4.RangeMin = 0R
        Me.txtIPPart4.Size = New System.Drawing.Size(48, 24)
        Me.txtIPPart4.Text = "0"
        Me.txtIPPart4.Value = 0R
        Me.txtIPPart4.ZeroAlias = ""
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(235, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 24)
        Me.Label3.Tag = ""
        Me.Label3.Text = ":"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSubNetPart4
        '
        Me.txtSubNetPart4.hasFocus = False
        Me.txtSubNetPart4.isPasswortLabel = False
        Me.txtSubNetPart4.Location = New System.Drawing.Point(262, 193)
        Me.txtSubNetPart4.Name = "txtSubNetPart4"
        Me.txtSubNetPart4.RangeMax = 0R
        Me.txtSubNetPart4.RangeMin = 0R
        Me.txtSubNetPart4.Size = New System.Drawing.Size(48, 24)
        Me.txtSubNetPart4.Text = "0"
        Me.txtSubNetPart4.Value = 0R
        Me.txtSubNetPart4.ZeroAlias = ""
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(235, 193)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(21, 24)
        Me.Label4.Tag = ""
        Me.Label4.Text = ":"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSubNetPart3
        '
        Me.txtSubNetPart3.hasFocus = False
        Me.txtSubNetPart3.isPasswortLabel = False
        Me.txtSubNetPart3.Location = New System.Drawing.Point(184, 193)
        Me.txtSubNetPart3.Name = "txtSubNetPart3"
        Me.txtSubNetPart3.RangeMax = 0R
        Me.txtSubNetPart3.RangeMin = 0R
        Me.txtSubNetPart3.Size = New System.Drawing.Size(48, 24)
        Me.txtSubNetPart3.Text = "0"
        Me.txtSubNetPart3.Value = 0R
        Me.txtSubNetPart3.ZeroAlias = ""
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(157, 193)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 24)
        Me.Label5.Tag = ""
        Me.Label5.Text = ":"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSubNetPart2
        '
        Me.txtSubNetPart2.hasFocus = False
        Me.txtSubNetPart2.isPasswortLabel = False
        Me.txtSubNetPart2.Location = New System.Drawing.Point(102, 193)
        Me.txtSubNetPart2.Name = "txtSubNetPart2"
        Me.txtSubNetPart2.RangeMax = 0R
        Me.txtSubNetPart2.RangeMin = 0R
        Me.txtSubNetPart2.Size = New System.Drawing.Size(48, 24)
        Me.txtSubNetPart2.Text = "0"
        Me.txtSubNetPart2.Value = 0R
        Me.txtSubNetPart2.ZeroAlias = ""
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(75, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(21, 24)
        Me.Label6.Tag = ""
        Me.Label6.Text = ":"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSubNetPart1
        '
        Me.txtSubNetPart1.hasFocus = False
        Me.txtSubNetPart1.isPasswortLabel = False
        Me.txtSubNetPart1.Location = New System.Drawing.Point(21, 193)
        Me.txtSubNetPart1.Name = "txtSubNetPart1"
        Me.txtSubNetPart1.RangeMax = 0R
        Me.txtSubNetPart1.RangeMin = 0R
        Me.txtSubNetPart1.Size = New System.Drawing.Size(48, 24)
        Me.txtSubNetPart1.Text = "0"
        Me.txtSubNetPart1.Value = 0R
        Me.txtSubNetPart1.ZeroAlias = ""
        '
        'labCurrentIP
        '
        Me.labCurrentIP.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labCurrentIP.ForeColor = System.Drawing.Color.White
        Me.labCurrentIP.Location = New System.Drawing.Point(155, 90)
        Me.labCurrentIP.Name = "labCurrentIP"
        Me.labCurrentIP.Size = New System.Drawing.Size(163, 24)
        Me.labCurrentIP.Tag = ""
        Me.labCurrentIP.Text = "000.000.000.000"
        Me.labCurrentIP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabIPLabel
        '
        Me.LabIPLabel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.LabIPLabel.ForeColor = System.Drawing.Color.White
        Me.LabIPLabel.Location = New System.Drawing.Point(155, 61)
        Me.LabIPLabel.Name = "LabIPLabel"
        Me.LabIPLabel.Size = New System.Drawing.Size(67, 24)
        Me.LabIPLabel.Tag = ""
        Me.LabIPLabel.Text = "IP-No:"
        Me.LabIPLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbDMS
        '
        Me.cmbDMS.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbDMS.Location = New System.Drawing.Point(21, 73)
        Me.cmbDMS.Name = "cmbDMS"
        Me.cmbDMS.SelectedIndex = -1
        Me.cmbDMS.SelectedItem = Nothing
        Me.cmbDMS.Size = New System.Drawing.Size(289, 35)
        Me.cmbDMS.Text = "SellatorComboBox1"
        '
        'LabAdapterInfo
        '
        Me.LabAdapterInfo.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.LabAdapterInfo.ForeColor = System.Drawing.Color.White
        Me.LabAdapterInfo.Location = New System.Drawing.Point(18, 227)
        Me.LabAdapterInfo.Name = "LabAdapterInfo"
        Me.LabAdapterInfo.Size = New System.Drawing.Size(292, 24)
        Me.LabAdapterInfo.Tag = ""
        '
        'btnReset
        '
        Me.btnReset.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnReset.Checked = False
        Me.btnReset.ClickDelay = 0
        Me.btnReset.DesignTimeVisible = 0
        Me.btnReset.DesktopCompatible = 0
        Me.btnReset.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnReset.Location = New System.Drawing.Point(102, 223)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.SendStartCurrentMeasurementEvent = False
        Me.btnReset.Size = New System.Drawing.Size(125, 48)
        Me.btnReset.Text = "Reset"
        Me.btnReset.UserActiveImage = Nothing
        Me.btnReset.UserDisableImage = Nothing
        Me.btnReset.UserPassivImage = Nothing
        Me.btnReset.Visible = False
        '
        'frmIPSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(322, 328)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.LabAdapterInfo)
        Me.Controls.Add(Me.cmbDMS)
        Me.Controls.Add(Me.labCurrentIP)
        Me.Controls.Add(Me.LabIPLabel)
        Me.Controls.Add(Me.txtSubNetPart4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSubNetPart3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSubNetPart2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtSubNetPart1)
        Me.Controls.Add(Me.txtIPPart4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtIPPart3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtIPPart2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtIPPart1)
        Me.Controls.Add(Me.labIPNumber)
        Me.Controls.Add(Me.labSubNetMask)
        Me.Controls.Add(Me.chkDHCPEnabled)
        Me.Controls.Add(Me.HeaderIPSettings)
        Me.Controls.Add(Me.labDHCPEnabled)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIPSettings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labDHCPEnabled As Sellator.SellatorLabel
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents HeaderIPSettings As Sellator.SellatorHeader
    Friend WithEvents chkDHCPEnabled As Sellator.SellatorCheckBox
    Friend WithEvents labSubNetMask As Sellator.SellatorLabel
    Friend WithEvents labIPNumber As Sellator.SellatorLabel
    Friend WithEvents txtIPPart1 As Sellator.SellatorInputLabel
    Friend WithEvents Label1 As Sellator.SellatorLabel
    Friend WithEvents txtIPPart2 As Sellator.SellatorInputLabel
    Friend WithEvents txtIPPart3 As Sellator.SellatorInputLabel
    Friend WithEvents Label2 As Sellator.SellatorLabel
    Friend WithEvents txtIPPart4 As Sellator.SellatorInputLabel
    Friend WithEvents Label3 As Sellator.SellatorLabel
    Friend WithEvents txtSubNetPart4 As Sellator.SellatorInputLabel
    Friend WithEvents Label4 As Sellator.SellatorLabel
    Friend WithEvents txtSubNetPart3 As Sellator.SellatorInputLabel
    Friend WithEvents Label5 As Sellator.SellatorLabel
    Friend WithEvents txtSubNetPart2 As Sellator.SellatorInputLabel
    Friend WithEvents Label6 As Sellator.SellatorLabel
    Friend WithEvents txtSubNetPart1 As Sellator.SellatorInputLabel
    Friend WithEvents labCurrentIP As Sellator.SellatorLabel
    Friend WithEvents LabIPLabel As Sellator.SellatorLabel
    Friend WithEvents cmbDMS As Sellator.SellatorComboBox
    Friend WithEvents LabAdapterInfo As Sellator.SellatorLabel
    Friend WithEvents btnReset As Sellator.SellatorButton
End Class
