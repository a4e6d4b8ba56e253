<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSystem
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
        Me.DialogHeader = New Sellator.SellatorHeader
        Me.panCommon = New System.Windows.Forms.Panel
        Me.cmbAlarm2Use = New Sellator.SellatorComboBox
        Me.labAlarm2Use = New Sellator.SellatorLabel
        Me.labExternalReductionLockIn = New Sellator.SellatorLabel
        Me.chkExternalReductionLockIn = New Sellator.SellatorCheckBox
        Me.labAlarm2ContactInverse = New Sellator.SellatorLabel
        Me.chkAlarm2ContactInverse = New Sellator.SellatorCheckBox
        Me.labExternalReductionInverse = New Sellator.SellatorLabel
        Me.chkExternalReductionInverse = New Sellator.SellatorCheckBox
        Me.cmbMainsConnector = New Sellator.SellatorComboBox
        Me.Label1 = New Sellator.SellatorLabel
        Me.labAlarmContactOnLeckage = New Sellator.SellatorLabel
        Me.chkAlarmContactOnLeak = New Sellator.SellatorCheckBox
        Me.btnHelp = New Sellator.SellatorButton
        Me.picFlag = New System.Windows.Forms.PictureBox
        Me.cmbMainsFrequency = New Sellator.SellatorComboBox
        Me.cmbMainsVoltage = New Sellator.SellatorComboBox
        Me.cmbTempUnit = New Sellator.SellatorComboBox
        Me.cmbLanguage = New Sellator.SellatorComboBox
        Me.labLanguage = New Sellator.SellatorLabel
        Me.labMainsFrequency = New Sellator.SellatorLabel
        Me.labMainsVoltage = New Sellator.SellatorLabel
        Me.labAlarmContactInverse = New Sellator.SellatorLabel
        Me.chkAlarmContactInverse = New Sellator.SellatorCheckBox
        Me.labTempUnit = New Sellator.SellatorLabel
        Me.chkUSBLogon = New Sellator.SellatorCheckBox
        Me.labUSBLogon = New Sellator.SellatorLabel
        Me.cmbStartType = New Sellator.SellatorComboBox
        Me.labStartType = New Sellator.SellatorLabel
        Me.btnDateTime = New Sellator.SellatorButton
        Me.labStartLevel = New Sellator.SellatorLabel
        Me.btnPWReset = New Sellator.SellatorButton
        Me.btnIpSettings = New Sellator.SellatorButton
        Me.txtFirstZoneNo = New Sellator.SellatorInputLabel
        Me.labFirstZoneNo = New Sellator.SellatorLabel
        Me.btnFTPSettings = New Sellator.SellatorButton
        Me.cmbSettingsSerial = New Sellator.SellatorComboBox
        Me.labSettings = New Sellator.SellatorLabel
        Me.cmbProtocolsSerial = New Sellator.SellatorComboBox
        Me.labProtocol = New Sellator.SellatorLabel
        Me.btnMasterClear = New Sellator.SellatorButton
        Me.btnExplorer = New Sellator.SellatorButton
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.btnPageRight = New Sellator.SellatorButton
        Me.btnPageLeft = New Sellator.SellatorButton
        Me.panExtented = New System.Windows.Forms.Panel
        Me.chkMonitorInterface = New Sellator.SellatorCheckBox
        Me.labMonitorInterface = New Sellator.SellatorLabel
        Me.cmbSettingsEthernet = New Sellator.SellatorComboBox
        Me.cmbStartLevel = New Sellator.SellatorComboBox
        Me.cmbProtocolsEthernet = New Sellator.SellatorComboBox
        Me.cmbSensorType = New Sellator.SellatorComboBox
        Me.labProtocol2 = New Sellator.SellatorLabel
        Me.labSensorType = New Sellator.SellatorLabel
        Me.Label3 = New Sellator.SellatorLabel
        Me.chkPWChange = New Sellator.SellatorCheckBox
        Me.Label2 = New Sellator.SellatorLabel
        Me.chkPowerCutOff = New Sellator.SellatorCheckBox
        Me.labPowerCutOff = New Sellator.SellatorLabel
        Me.btnImportPhaseDefinition = New Sellator.SellatorButton
        Me.panNVS = New System.Windows.Forms.Panel
        Me.lab_LocalIP = New Sellator.SellatorLabel
        Me.labNetworkInterface = New Sellator.SellatorLabel
        Me.SellatorLine1 = New Sellator.SellatorLine
        Me.btnNVSIPChange = New Sellator.SellatorButton
        Me.labNVSIPChange = New Sellator.SellatorLabel
        Me.btnNVSIPSet = New Sellator.SellatorButton
        Me.labNVSIp = New Sellator.SellatorLabel
        Me.btnDMSIPChange = New Sellator.SellatorButton
        Me.labDMSIPChange = New Sellator.SellatorLabel
        Me.btnDMSIPSet = New Sellator.SellatorButton
        Me.labDMSIP = New Sellator.SellatorLabel
        Me.cmbNetworkInterface = New Sellator.SellatorComboBox
        Me.panNVSServerGateway = New System.Windows.Forms.Panel
        Me.cmbForceToolServer = New Sellator.SellatorComboBox
        Me.labDefaultGateway = New Sellator.SellatorLabel
        Me.btnSetDefaultGateway = New Sellator.SellatorButton
        Me.labToolServer = New Sellator.SellatorLabel
        Me.btnSetServer = New Sellator.SellatorButton
        Me.panCommon.SuspendLayout()
        Me.panExtented.SuspendLayout()
        Me.panNVS.SuspendLayout()
        Me.panNVSServerGateway.SuspendLayout()
        Me.SuspendLayout()
        '
        'DialogHeader
        '
        Me.DialogHeader.GroupText = ""
        Me.DialogHeader.Location = New System.Drawing.Point(3, 3)
        Me.DialogHeader.Name = "DialogHeader"
        Me.DialogHeader.Size = New System.Drawing.Size(3123, 35)
        Me.DialogHeader.Tag = "HeaderSystem"
        Me.DialogHeader.Text = "Systemeinstellungen"
        '
        'panCommon
        '
        Me.panCommon.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCommon.Controls.Add(Me.cmbAlarm2Use)
        Me.panCommon.Controls.Add(Me.labAlarm2Use)
        Me.panCommon.Controls.Add(Me.labExternalReductionLockIn)
        Me.panCommon.Controls.Add(Me.chkExternalReductionLockIn)
        Me.panCommon.Controls.Add(Me.labAlarm2ContactInverse)
        Me.panCommon.Controls.Add(Me.chkAlarm2ContactInverse)
        Me.panCommon.Controls.Add(Me.labExternalReductionInverse)
        Me.panCommon.Controls.Add(Me.chkExternalReductionInverse)
        Me.panCommon.Controls.Add(Me.cmbMainsConnector)
        Me.panCommon.Controls.Add(Me.Label1)
        Me.panCommon.Controls.Add(Me.labAlarmContactOnLeckage)
        Me.panCommon.Controls.Add(Me.chkAlarmContactOnLeak)
        Me.panCommon.Controls.Add(Me.btnHelp)
        Me.panCommon.Controls.Add(Me.picFlag)
        Me.panCommon.Controls.Add(Me.cmbMainsFrequency)
        Me.panCommon.Controls.Add(Me.cmbMainsVoltage)
        Me.panCommon.Controls.Add(Me.cmbTempUnit)
        Me.panCommon.Controls.Add(Me.cmbLanguage)
        Me.panCommon.Controls.Add(Me.labLanguage)
        Me.panCommon.Controls.Add(Me.labMainsFrequency)
        Me.panCommon.Controls.Add(Me.labMainsVoltage)
        Me.panCommon.Controls.Add(Me.labAlarmContactInverse)
        Me.panCommon.Controls.Add(Me.chkAlarmContactInverse)
        Me.panCommon.Controls.Add(Me.labTempUnit)
        Me.panCommon.Location = New System.Drawing.Point(3, 107)
        Me.panCommon.Name = "panCommon"
        Me.panCommon.Size = New System.Drawing.Size(771, 265)
        '
        'cmbAlarm2Use
        '
        Me.cmbAlarm2Use.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbAlarm2Use.Location = New System.Drawing.Point(195, 227)
        Me.cmbAlarm2Use.Name = "cmbAlarm2Use"
        Me.cmbAlarm2Use.SelectedIndex = -1
        Me.cmbAlarm2Use.SelectedItem = Nothing
        Me.cmbAlarm2Use.Size = New System.Drawing.Size(277, 35)
        Me.cmbAlarm2Use.Text = "Test"
        '
        'labAlarm2Use
        '
        Me.labAlarm2Use.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAlarm2Use.ForeColor = System.Drawing.Color.White
        Me.labAlarm2Use.Location = New System.Drawing.Point(29, 232)
        Me.labAlarm2Use.Name = "labAlarm2Use"
        Me.labAlarm2Use.Size = New System.Drawing.Size(159, 24)
        Me.labAlarm2Use.Tag = "labAlarm2Use"
        Me.labAlarm2Use.Text = "Alarm 2 Nutzung:"
        Me.labAlarm2Use.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labExternalReductionLockIn
        '
        Me.labExternalReductionLockIn.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labExternalReductionLockIn.ForeColor = System.Drawing.Color.White
        Me.labExternalReductionLockIn.Location = New System.Drawing.Point(465, 105)
        Me.labExternalReductionLockIn.Name = "labExternalReductionLockIn"
        Me.labExternalReductionLockIn.Size = New System.Drawing.Size(250, 24)
        Me.labExternalReductionLockIn.Tag = "labExternalReductionLockIn"
        Me.labExternalReductionLockIn.Text = "Erw. Ext. Absenkung:"
        Me.labExternalReductionLockIn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkExternalReductionLockIn
        '
        Me.chkExternalReductionLockIn.Checked = False
        Me.chkExternalReductionLockIn.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkExternalReductionLockIn.Location = New System.Drawing.Point(721, 97)
        Me.chkExternalReductionLockIn.Name = "chkExternalReductionLockIn"
        Me.chkExternalReductionLockIn.Size = New System.Drawing.Size(41, 44)
        Me.chkExternalReductionLockIn.Text = "SellatorCheckBox1"
        '
        'labAlarm2ContactInverse
        '
        Me.labAlarm2ContactInverse.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAlarm2ContactInverse.ForeColor = System.Drawing.Color.White
        Me.labAlarm2ContactInverse.Location = New System.Drawing.Point(470, 232)
        Me.labAlarm2ContactInverse.Name = "labAlarm2ContactInverse"
        Me.labAlarm2ContactInverse.Size = New System.Drawing.Size(246, 24)
        Me.labAlarm2ContactInverse.Tag = "labAlarmContactInverse2"
        Me.labAlarm2ContactInverse.Text = "Alarmkontakt invers (2):"
        Me.labAlarm2ContactInverse.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAlarm2ContactInverse
        '
        Me.chkAlarm2ContactInverse.Checked = False
        Me.chkAlarm2ContactInverse.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkAlarm2ContactInverse.Location = New System.Drawing.Point(721, 224)
        Me.chkAlarm2ContactInverse.Name = "chkAlarm2ContactInverse"
        Me.chkAlarm2ContactInverse.Size = New System.Drawing.Size(41, 44)
        Me.chkAlarm2ContactInverse.Text = "SellatorCheckBox1"
        '
        'labExternalReductionInverse
        '
        Me.labExternalReductionInverse.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labExternalReductionInverse.ForeColor = System.Drawing.Color.White
        Me.labExternalReductionInverse.Location = New System.Drawing.Point(465, 63)
        Me.labExternalReductionInverse.Name = "labExternalReductionInverse"
        Me.labExternalReductionInverse.Size = New System.Drawing.Size(250, 24)
        Me.labExternalReductionInverse.Tag = "labExternalReductionInverse"
        Me.labExternalReductionInverse.Text = "Ext. Absenkung invers:"
        Me.labExternalReductionInverse.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkExternalReductionInverse
        '
        Me.chkExternalReductionInverse.Checked = False
        Me.chkExternalReductionInverse.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkExternalReductionInverse.Location = New System.Drawing.Point(721, 55)
        Me.chkExternalReductionInverse.Name = "chkExternalReductionInverse"
        Me.chkExternalReductionInverse.Size = New System.Drawing.Size(41, 44)
        Me.chkExternalReductionInverse.Text = "SellatorCheckBox1"
        '
        'cmbMainsConnector
        '
        Me.cmbMainsConnector.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbMainsConnector.Location = New System.Drawing.Point(194, 186)
        Me.cmbMainsConnector.Name = "cmbMainsConnector"
        Me.cmbMainsConnector.SelectedIndex = -1
        Me.cmbMainsConnector.SelectedItem = Nothing
        Me.cmbMainsConnector.Size = New System.Drawing.Size(141, 35)
        Me.cmbMainsConnector.Text = "Test"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(16, 193)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 24)
        Me.Label1.Tag = "labMainsConnector"
        Me.Label1.Text = "Netzanschluss:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAlarmContactOnLeckage
        '
        Me.labAlarmContactOnLeckage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAlarmContactOnLeckage.ForeColor = System.Drawing.Color.White
        Me.labAlarmContactOnLeckage.Location = New System.Drawing.Point(465, 148)
        Me.labAlarmContactOnLeckage.Name = "labAlarmContactOnLeckage"
        Me.labAlarmContactOnLeckage.Size = New System.Drawing.Size(250, 24)
        Me.labAlarmContactOnLeckage.Tag = "labAlarmContactOnLeckage"
        Me.labAlarmContactOnLeckage.Text = "Alarmkontakt bei Leckage:"
        Me.labAlarmContactOnLeckage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAlarmContactOnLeak
        '
        Me.chkAlarmContactOnLeak.Checked = False
        Me.chkAlarmContactOnLeak.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkAlarmContactOnLeak.Location = New System.Drawing.Point(721, 140)
        Me.chkAlarmContactOnLeak.Name = "chkAlarmContactOnLeak"
        Me.chkAlarmContactOnLeak.Size = New System.Drawing.Size(41, 44)
        Me.chkAlarmContactOnLeak.Text = "SellatorCheckBox1"
        '
        'btnHelp
        '
        Me.btnHelp.ButtonType = Sellator.SellatorButton.eButtonType.btHelp
        Me.btnHelp.Checked = False
        Me.btnHelp.ClickDelay = 0
        Me.btnHelp.DesignTimeVisible = 0
        Me.btnHelp.DesktopCompatible = 0
        Me.btnHelp.Location = New System.Drawing.Point(16, 12)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.SendStartCurrentMeasurementEvent = False
        Me.btnHelp.Size = New System.Drawing.Size(60, 60)
        Me.btnHelp.UserActiveImage = Nothing
        Me.btnHelp.UserDisableImage = Nothing
        Me.btnHelp.UserPassivImage = Nothing
        Me.btnHelp.Visible = False
        '
        'picFlag
        '
        Me.picFlag.Location = New System.Drawing.Point(458, 8)
        Me.picFlag.Name = "picFlag"
        Me.picFlag.Size = New System.Drawing.Size(60, 43)
        Me.picFlag.TabStop = False
        '
        'cmbMainsFrequency
        '
        Me.cmbMainsFrequency.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbMainsFrequency.Location = New System.Drawing.Point(194, 143)
        Me.cmbMainsFrequency.Name = "cmbMainsFrequency"
        Me.cmbMainsFrequency.SelectedIndex = -1
        Me.cmbMainsFrequency.SelectedItem = Nothing
        Me.cmbMainsFrequency.Size = New System.Drawing.Size(141, 35)
        Me.cmbMainsFrequency.Text = "Test"
        '
        'cmbMainsVoltage
        '
        Me.cmbMainsVoltage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbMainsVoltage.Location = New System.Drawing.Point(194, 99)
        Me.cmbMainsVoltage.Name = "cmbMainsVoltage"
        Me.cmbMainsVoltage.SelectedIndex = -1
        Me.cmbMainsVoltage.SelectedItem = Nothing
        Me.cmbMainsVoltage.Size = New System.Drawing.Size(141, 35)
        Me.cmbMainsVoltage.Text = "Test"
        '
        'cmbTempUnit
        '
        Me.cmbTempUnit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbTempUnit.Location = New System.Drawing.Point(194, 55)
        Me.cmbTempUnit.Name = "cmbTempUnit"
        Me.cmbTempUnit.SelectedIndex = -1
        Me.cmbTempUnit.SelectedItem = Nothing
        Me.cmbTempUnit.Size = New System.Drawing.Size(247, 35)
        Me.cmbTempUnit.Text = "Test"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbLanguage.Location = New System.Drawing.Point(194, 12)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.SelectedIndex = -1
        Me.cmbLanguage.SelectedItem = Nothing
        Me.cmbLanguage.Size = New System.Drawing.Size(247, 35)
        Me.cmbLanguage.Text = "Test"
        '
        'labLanguage
        '
        Me.labLanguage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labLanguage.ForeColor = System.Drawing.Color.White
        Me.labLanguage.Location = New System.Drawing.Point(16, 20)
        Me.labLanguage.Name = "labLanguage"
        Me.labLanguage.Size = New System.Drawing.Size(172, 24)
        Me.labLanguage.Tag = "labLanguage"
        Me.labLanguage.Text = "Sprache:"
        Me.labLanguage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labMainsFrequency
        '
        Me.labMainsFrequency.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMainsFrequency.ForeColor = System.Drawing.Color.White
        Me.labMainsFrequency.Location = New System.Drawing.Point(16, 150)
        Me.labMainsFrequency.Name = "labMainsFrequency"
        Me.labMainsFrequency.Size = New System.Drawing.Size(172, 24)
        Me.labMainsFrequency.Tag = "labMainsFrequency"
        Me.labMainsFrequency.Text = "Netzfrequenz:"
        Me.labMainsFrequency.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labMainsVoltage
        '
        Me.labMainsVoltage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMainsVoltage.ForeColor = System.Drawing.Color.White
        Me.labMainsVoltage.Location = New System.Drawing.Point(16, 105)
        Me.labMainsVoltage.Name = "labMainsVoltage"
        Me.labMainsVoltage.Size = New System.Drawing.Size(172, 24)
        Me.labMainsVoltage.Tag = "labMainsVoltage"
        Me.labMainsVoltage.Text = "Netzspannung:"
        Me.labMainsVoltage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAlarmContactInverse
        '
        Me.labAlarmContactInverse.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAlarmContactInverse.ForeColor = System.Drawing.Color.White
        Me.labAlarmContactInverse.Location = New System.Drawing.Point(466, 189)
        Me.labAlarmContactInverse.Name = "labAlarmContactInverse"
        Me.labAlarmContactInverse.Size = New System.Drawing.Size(250, 24)
        Me.labAlarmContactInverse.Tag = "labAlarmContactInverse"
        Me.labAlarmContactInverse.Text = "Alarmkontakt invers (1):"
        Me.labAlarmContactInverse.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAlarmContactInverse
        '
        Me.chkAlarmContactInverse.Checked = False
        Me.chkAlarmContactInverse.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkAlarmContactInverse.Location = New System.Drawing.Point(721, 182)
        Me.chkAlarmContactInverse.Name = "chkAlarmContactInverse"
        Me.chkAlarmContactInverse.Size = New System.Drawing.Size(41, 44)
        Me.chkAlarmContactInverse.Text = "SellatorCheckBox1"
        '
        'labTempUnit
        '
        Me.labTempUnit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labTempUnit.ForeColor = System.Drawing.Color.White
        Me.labTempUnit.Location = New System.Drawing.Point(16, 60)
        Me.labTempUnit.Name = "labTempUnit"
        Me.labTempUnit.Size = New System.Drawing.Size(172, 24)
        Me.labTempUnit.Tag = "labTempUnit"
        Me.labTempUnit.Text = "Temperatureinheit:"
        Me.labTempUnit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkUSBLogon
        '
        Me.chkUSBLogon.Checked = False
        Me.chkUSBLogon.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkUSBLogon.Location = New System.Drawing.Point(719, 156)
        Me.chkUSBLogon.Name = "chkUSBLogon"
        Me.chkUSBLogon.Size = New System.Drawing.Size(41, 44)
        Me.chkUSBLogon.Text = "SellatorCheckBox1"
        '
        'labUSBLogon
        '
        Me.labUSBLogon.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labUSBLogon.ForeColor = System.Drawing.Color.White
        Me.labUSBLogon.Location = New System.Drawing.Point(600, 164)
        Me.labUSBLogon.Name = "labUSBLogon"
        Me.labUSBLogon.Size = New System.Drawing.Size(113, 24)
        Me.labUSBLogon.Tag = "labUSBLogon"
        Me.labUSBLogon.Text = "USB Logon:"
        Me.labUSBLogon.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbStartType
        '
        Me.cmbStartType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbStartType.Location = New System.Drawing.Point(518, 104)
        Me.cmbStartType.Name = "cmbStartType"
        Me.cmbStartType.SelectedIndex = -1
        Me.cmbStartType.SelectedItem = Nothing
        Me.cmbStartType.Size = New System.Drawing.Size(233, 35)
        Me.cmbStartType.Text = "SellatorComboBox1"
        '
        'labStartType
        '
        Me.labStartType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labStartType.ForeColor = System.Drawing.Color.White
        Me.labStartType.Location = New System.Drawing.Point(392, 107)
        Me.labStartType.Name = "labStartType"
        Me.labStartType.Size = New System.Drawing.Size(120, 24)
        Me.labStartType.Tag = "labStartType"
        Me.labStartType.Text = "Startart:"
        Me.labStartType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnDateTime
        '
        Me.btnDateTime.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDateTime.Checked = False
        Me.btnDateTime.ClickDelay = 0
        Me.btnDateTime.DesignTimeVisible = 0
        Me.btnDateTime.DesktopCompatible = 0
        Me.btnDateTime.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDateTime.Location = New System.Drawing.Point(626, 207)
        Me.btnDateTime.Name = "btnDateTime"
        Me.btnDateTime.SendStartCurrentMeasurementEvent = False
        Me.btnDateTime.Size = New System.Drawing.Size(125, 48)
        Me.btnDateTime.Tag = "btnDateTime"
        Me.btnDateTime.Text = "Zeit/Datum"
        Me.btnDateTime.UserActiveImage = Nothing
        Me.btnDateTime.UserDisableImage = Nothing
        Me.btnDateTime.UserPassivImage = Nothing
        '
        'labStartLevel
        '
        Me.labStartLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labStartLevel.ForeColor = System.Drawing.Color.White
        Me.labStartLevel.Location = New System.Drawing.Point(399, 61)
        Me.labStartLevel.Name = "labStartLevel"
        Me.labStartLevel.Size = New System.Drawing.Size(113, 24)
        Me.labStartLevel.Tag = "labStartLevel"
        Me.labStartLevel.Text = "Start Level:"
        Me.labStartLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnPWReset
        '
        Me.btnPWReset.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnPWReset.Checked = False
        Me.btnPWReset.ClickDelay = 0
        Me.btnPWReset.DesignTimeVisible = 0
        Me.btnPWReset.DesktopCompatible = 0
        Me.btnPWReset.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPWReset.Location = New System.Drawing.Point(632, 208)
        Me.btnPWReset.Name = "btnPWReset"
        Me.btnPWReset.SendStartCurrentMeasurementEvent = False
        Me.btnPWReset.Size = New System.Drawing.Size(125, 48)
        Me.btnPWReset.Tag = "btnPWReset"
        Me.btnPWReset.Text = "PW Reset"
        Me.btnPWReset.UserActiveImage = Nothing
        Me.btnPWReset.UserDisableImage = Nothing
        Me.btnPWReset.UserPassivImage = Nothing
        '
        'btnIpSettings
        '
        Me.btnIpSettings.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnIpSettings.Checked = False
        Me.btnIpSettings.ClickDelay = 0
        Me.btnIpSettings.DesignTimeVisible = 0
        Me.btnIpSettings.DesktopCompatible = 0
        Me.btnIpSettings.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnIpSettings.Location = New System.Drawing.Point(246, 46)
        Me.btnIpSettings.Name = "btnIpSettings"
        Me.btnIpSettings.SendStartCurrentMeasurementEvent = False
        Me.btnIpSettings.Size = New System.Drawing.Size(125, 48)
        Me.btnIpSettings.Tag = "btnIPChange"
        Me.btnIpSettings.Text = "IP festlegen"
        Me.btnIpSettings.UserActiveImage = Nothing
        Me.btnIpSettings.UserDisableImage = Nothing
        Me.btnIpSettings.UserPassivImage = Nothing
        '
        'txtFirstZoneNo
        '
        Me.txtFirstZoneNo.hasFocus = False
        Me.txtFirstZoneNo.isPasswortLabel = False
        Me.txtFirstZoneNo.Location = New System.Drawing.Point(292, 231)
        Me.txtFirstZoneNo.Name = "txtFirstZoneNo"
        Me.txtFirstZoneNo.RangeMax = 0
        Me.txtFirstZoneNo.RangeMin = 0
        Me.txtFirstZoneNo.Size = New System.Drawing.Size(48, 24)
        Me.txtFirstZoneNo.Text = "0"
        Me.txtFirstZoneNo.Value = 0
        Me.txtFirstZoneNo.ZeroAlias = ""
        '
        'labFirstZoneNo
        '
        Me.labFirstZoneNo.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labFirstZoneNo.ForeColor = System.Drawing.Color.White
        Me.labFirstZoneNo.Location = New System.Drawing.Point(138, 232)
        Me.labFirstZoneNo.Name = "labFirstZoneNo"
        Me.labFirstZoneNo.Size = New System.Drawing.Size(148, 24)
        Me.labFirstZoneNo.Tag = "labFirstZoneNo"
        Me.labFirstZoneNo.Text = "erste Zonen Nr.:"
        Me.labFirstZoneNo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnFTPSettings
        '
        Me.btnFTPSettings.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnFTPSettings.Checked = False
        Me.btnFTPSettings.ClickDelay = 0
        Me.btnFTPSettings.DesignTimeVisible = 0
        Me.btnFTPSettings.DesktopCompatible = 0
        Me.btnFTPSettings.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnFTPSettings.Location = New System.Drawing.Point(364, 208)
        Me.btnFTPSettings.Name = "btnFTPSettings"
        Me.btnFTPSettings.SendStartCurrentMeasurementEvent = False
        Me.btnFTPSettings.Size = New System.Drawing.Size(125, 48)
        Me.btnFTPSettings.Tag = ""
        Me.btnFTPSettings.Text = "Import FTP Set"
        Me.btnFTPSettings.UserActiveImage = Nothing
        Me.btnFTPSettings.UserDisableImage = Nothing
        Me.btnFTPSettings.UserPassivImage = Nothing
        '
        'cmbSettingsSerial
        '
        Me.cmbSettingsSerial.Enabled = False
        Me.cmbSettingsSerial.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbSettingsSerial.Location = New System.Drawing.Point(128, 58)
        Me.cmbSettingsSerial.Name = "cmbSettingsSerial"
        Me.cmbSettingsSerial.SelectedIndex = -1
        Me.cmbSettingsSerial.SelectedItem = Nothing
        Me.cmbSettingsSerial.Size = New System.Drawing.Size(265, 35)
        Me.cmbSettingsSerial.Text = "SellatorComboBox1"
        '
        'labSettings
        '
        Me.labSettings.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labSettings.ForeColor = System.Drawing.Color.White
        Me.labSettings.Location = New System.Drawing.Point(8, 60)
        Me.labSettings.Name = "labSettings"
        Me.labSettings.Size = New System.Drawing.Size(119, 24)
        Me.labSettings.Tag = "labProtocolSetting"
        Me.labSettings.Text = "Settings:"
        Me.labSettings.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbProtocolsSerial
        '
        Me.cmbProtocolsSerial.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbProtocolsSerial.Location = New System.Drawing.Point(128, 13)
        Me.cmbProtocolsSerial.Name = "cmbProtocolsSerial"
        Me.cmbProtocolsSerial.SelectedIndex = -1
        Me.cmbProtocolsSerial.SelectedItem = Nothing
        Me.cmbProtocolsSerial.Size = New System.Drawing.Size(265, 35)
        Me.cmbProtocolsSerial.Text = "SellatorComboBox1"
        '
        'labProtocol
        '
        Me.labProtocol.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labProtocol.ForeColor = System.Drawing.Color.White
        Me.labProtocol.Location = New System.Drawing.Point(12, 15)
        Me.labProtocol.Name = "labProtocol"
        Me.labProtocol.Size = New System.Drawing.Size(115, 24)
        Me.labProtocol.Tag = "labProtocol"
        Me.labProtocol.Text = "Protocol (1):"
        Me.labProtocol.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnMasterClear
        '
        Me.btnMasterClear.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnMasterClear.Checked = False
        Me.btnMasterClear.ClickDelay = 0
        Me.btnMasterClear.DesignTimeVisible = 0
        Me.btnMasterClear.DesktopCompatible = 0
        Me.btnMasterClear.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnMasterClear.Location = New System.Drawing.Point(495, 207)
        Me.btnMasterClear.Name = "btnMasterClear"
        Me.btnMasterClear.SendStartCurrentMeasurementEvent = False
        Me.btnMasterClear.Size = New System.Drawing.Size(125, 48)
        Me.btnMasterClear.Tag = "btnMasterClear"
        Me.btnMasterClear.Text = "Master clear"
        Me.btnMasterClear.UserActiveImage = Nothing
        Me.btnMasterClear.UserDisableImage = Nothing
        Me.btnMasterClear.UserPassivImage = Nothing
        '
        'btnExplorer
        '
        Me.btnExplorer.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnExplorer.Checked = False
        Me.btnExplorer.ClickDelay = 0
        Me.btnExplorer.DesignTimeVisible = 0
        Me.btnExplorer.DesktopCompatible = 0
        Me.btnExplorer.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExplorer.Location = New System.Drawing.Point(429, 385)
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.SendStartCurrentMeasurementEvent = False
        Me.btnExplorer.Size = New System.Drawing.Size(125, 48)
        Me.btnExplorer.Tag = ""
        Me.btnExplorer.Text = "File Explorer"
        Me.btnExplorer.UserActiveImage = Nothing
        Me.btnExplorer.UserDisableImage = Nothing
        Me.btnExplorer.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(714, 378)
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
        Me.btnExit.Location = New System.Drawing.Point(9, 378)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnPageRight
        '
        Me.btnPageRight.ButtonType = Sellator.SellatorButton.eButtonType.btRight
        Me.btnPageRight.Checked = False
        Me.btnPageRight.ClickDelay = 0
        Me.btnPageRight.DesignTimeVisible = 0
        Me.btnPageRight.DesktopCompatible = 0
        Me.btnPageRight.Location = New System.Drawing.Point(711, 45)
        Me.btnPageRight.Name = "btnPageRight"
        Me.btnPageRight.SendStartCurrentMeasurementEvent = False
        Me.btnPageRight.Size = New System.Drawing.Size(60, 60)
        Me.btnPageRight.UserActiveImage = Nothing
        Me.btnPageRight.UserDisableImage = Nothing
        Me.btnPageRight.UserPassivImage = Nothing
        '
        'btnPageLeft
        '
        Me.btnPageLeft.ButtonType = Sellator.SellatorButton.eButtonType.btLeft
        Me.btnPageLeft.Checked = False
        Me.btnPageLeft.ClickDelay = 0
        Me.btnPageLeft.DesignTimeVisible = 0
        Me.btnPageLeft.DesktopCompatible = 0
        Me.btnPageLeft.Enabled = False
        Me.btnPageLeft.Location = New System.Drawing.Point(9, 45)
        Me.btnPageLeft.Name = "btnPageLeft"
        Me.btnPageLeft.SendStartCurrentMeasurementEvent = False
        Me.btnPageLeft.Size = New System.Drawing.Size(60, 60)
        Me.btnPageLeft.UserActiveImage = Nothing
        Me.btnPageLeft.UserDisableImage = Nothing
        Me.btnPageLeft.UserPassivImage = Nothing
        '
        'panExtented
        '
        Me.panExtented.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panExtented.Controls.Add(Me.chkMonitorInterface)
        Me.panExtented.Controls.Add(Me.labMonitorInterface)
        Me.panExtented.Controls.Add(Me.cmbSettingsEthernet)
        Me.panExtented.Controls.Add(Me.cmbStartLevel)
        Me.panExtented.Controls.Add(Me.cmbProtocolsEthernet)
        Me.panExtented.Controls.Add(Me.cmbSensorType)
        Me.panExtented.Controls.Add(Me.labProtocol2)
        Me.panExtented.Controls.Add(Me.chkUSBLogon)
        Me.panExtented.Controls.Add(Me.labUSBLogon)
        Me.panExtented.Controls.Add(Me.labSensorType)
        Me.panExtented.Controls.Add(Me.Label3)
        Me.panExtented.Controls.Add(Me.btnDateTime)
        Me.panExtented.Controls.Add(Me.btnFTPSettings)
        Me.panExtented.Controls.Add(Me.btnMasterClear)
        Me.panExtented.Controls.Add(Me.txtFirstZoneNo)
        Me.panExtented.Controls.Add(Me.cmbStartType)
        Me.panExtented.Controls.Add(Me.labStartType)
        Me.panExtented.Controls.Add(Me.labProtocol)
        Me.panExtented.Controls.Add(Me.cmbProtocolsSerial)
        Me.panExtented.Controls.Add(Me.labFirstZoneNo)
        Me.panExtented.Controls.Add(Me.labSettings)
        Me.panExtented.Controls.Add(Me.cmbSettingsSerial)
        Me.panExtented.Controls.Add(Me.labStartLevel)
        Me.panExtented.Location = New System.Drawing.Point(780, 107)
        Me.panExtented.Name = "panExtented"
        Me.panExtented.Size = New System.Drawing.Size(771, 265)
        '
        'chkMonitorInterface
        '
        Me.chkMonitorInterface.Checked = False
        Me.chkMonitorInterface.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkMonitorInterface.Location = New System.Drawing.Point(292, 193)
        Me.chkMonitorInterface.Name = "chkMonitorInterface"
        Me.chkMonitorInterface.Size = New System.Drawing.Size(41, 44)
        Me.chkMonitorInterface.Text = "SellatorCheckBox1"
        '
        'labMonitorInterface
        '
        Me.labMonitorInterface.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMonitorInterface.ForeColor = System.Drawing.Color.White
        Me.labMonitorInterface.Location = New System.Drawing.Point(-8, 201)
        Me.labMonitorInterface.Name = "labMonitorInterface"
        Me.labMonitorInterface.Size = New System.Drawing.Size(294, 24)
        Me.labMonitorInterface.Tag = "labMonitorInterface"
        Me.labMonitorInterface.Text = "Schnittstellenüberwachung:"
        Me.labMonitorInterface.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbSettingsEthernet
        '
        Me.cmbSettingsEthernet.Enabled = False
        Me.cmbSettingsEthernet.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbSettingsEthernet.Location = New System.Drawing.Point(128, 149)
        Me.cmbSettingsEthernet.Name = "cmbSettingsEthernet"
        Me.cmbSettingsEthernet.SelectedIndex = -1
        Me.cmbSettingsEthernet.SelectedItem = Nothing
        Me.cmbSettingsEthernet.Size = New System.Drawing.Size(265, 35)
        Me.cmbSettingsEthernet.Text = "SellatorComboBox1"
        '
        'cmbStartLevel
        '
        Me.cmbStartLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbStartLevel.Location = New System.Drawing.Point(518, 58)
        Me.cmbStartLevel.Name = "cmbStartLevel"
        Me.cmbStartLevel.SelectedIndex = -1
        Me.cmbStartLevel.SelectedItem = Nothing
        Me.cmbStartLevel.Size = New System.Drawing.Size(233, 35)
        Me.cmbStartLevel.Text = "Test"
        '
        'cmbProtocolsEthernet
        '
        Me.cmbProtocolsEthernet.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbProtocolsEthernet.Location = New System.Drawing.Point(128, 104)
        Me.cmbProtocolsEthernet.Name = "cmbProtocolsEthernet"
        Me.cmbProtocolsEthernet.SelectedIndex = -1
        Me.cmbProtocolsEthernet.SelectedItem = Nothing
        Me.cmbProtocolsEthernet.Size = New System.Drawing.Size(265, 35)
        Me.cmbProtocolsEthernet.Text = "SellatorComboBox1"
        '
        'cmbSensorType
        '
        Me.cmbSensorType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbSensorType.Location = New System.Drawing.Point(517, 12)
        Me.cmbSensorType.Name = "cmbSensorType"
        Me.cmbSensorType.SelectedIndex = -1
        Me.cmbSensorType.SelectedItem = Nothing
        Me.cmbSensorType.Size = New System.Drawing.Size(234, 35)
        Me.cmbSensorType.Text = "Test"
        '
        'labProtocol2
        '
        Me.labProtocol2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labProtocol2.ForeColor = System.Drawing.Color.White
        Me.labProtocol2.Location = New System.Drawing.Point(3, 107)
        Me.labProtocol2.Name = "labProtocol2"
        Me.labProtocol2.Size = New System.Drawing.Size(119, 24)
        Me.labProtocol2.Tag = "labProtocol2"
        Me.labProtocol2.Text = "Protocol (2):"
        Me.labProtocol2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labSensorType
        '
        Me.labSensorType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labSensorType.ForeColor = System.Drawing.Color.White
        Me.labSensorType.Location = New System.Drawing.Point(395, 19)
        Me.labSensorType.Name = "labSensorType"
        Me.labSensorType.Size = New System.Drawing.Size(117, 24)
        Me.labSensorType.Tag = "labSensorType"
        Me.labSensorType.Text = "Fühlertyp:"
        Me.labSensorType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(5, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 24)
        Me.Label3.Tag = "labProtocolSetting"
        Me.Label3.Text = "Settings:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkPWChange
        '
        Me.chkPWChange.Checked = False
        Me.chkPWChange.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkPWChange.Location = New System.Drawing.Point(418, 54)
        Me.chkPWChange.Name = "chkPWChange"
        Me.chkPWChange.Size = New System.Drawing.Size(41, 44)
        Me.chkPWChange.Text = "SellatorCheckBox1"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(466, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(273, 24)
        Me.Label2.Tag = "labPWChangeAllowed"
        Me.Label2.Text = "PW Änderung zulassen"
        '
        'chkPowerCutOff
        '
        Me.chkPowerCutOff.Checked = False
        Me.chkPowerCutOff.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkPowerCutOff.Location = New System.Drawing.Point(418, 99)
        Me.chkPowerCutOff.Name = "chkPowerCutOff"
        Me.chkPowerCutOff.Size = New System.Drawing.Size(41, 44)
        Me.chkPowerCutOff.Text = "SellatorCheckBox1"
        '
        'labPowerCutOff
        '
        Me.labPowerCutOff.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labPowerCutOff.ForeColor = System.Drawing.Color.White
        Me.labPowerCutOff.Location = New System.Drawing.Point(466, 104)
        Me.labPowerCutOff.Name = "labPowerCutOff"
        Me.labPowerCutOff.Size = New System.Drawing.Size(142, 24)
        Me.labPowerCutOff.Tag = "labPowerCutOff"
        Me.labPowerCutOff.Text = "Power cutoff"
        '
        'btnImportPhaseDefinition
        '
        Me.btnImportPhaseDefinition.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnImportPhaseDefinition.Checked = False
        Me.btnImportPhaseDefinition.ClickDelay = 0
        Me.btnImportPhaseDefinition.DesignTimeVisible = 0
        Me.btnImportPhaseDefinition.DesktopCompatible = 0
        Me.btnImportPhaseDefinition.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnImportPhaseDefinition.Location = New System.Drawing.Point(570, 385)
        Me.btnImportPhaseDefinition.Name = "btnImportPhaseDefinition"
        Me.btnImportPhaseDefinition.SendStartCurrentMeasurementEvent = False
        Me.btnImportPhaseDefinition.Size = New System.Drawing.Size(125, 48)
        Me.btnImportPhaseDefinition.Tag = ""
        Me.btnImportPhaseDefinition.Text = "Import L1 L2 L3"
        Me.btnImportPhaseDefinition.UserActiveImage = Nothing
        Me.btnImportPhaseDefinition.UserDisableImage = Nothing
        Me.btnImportPhaseDefinition.UserPassivImage = Nothing
        '
        'panNVS
        '
        Me.panNVS.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panNVS.Controls.Add(Me.chkPWChange)
        Me.panNVS.Controls.Add(Me.Label2)
        Me.panNVS.Controls.Add(Me.lab_LocalIP)
        Me.panNVS.Controls.Add(Me.chkPowerCutOff)
        Me.panNVS.Controls.Add(Me.labNetworkInterface)
        Me.panNVS.Controls.Add(Me.labPowerCutOff)
        Me.panNVS.Controls.Add(Me.btnIpSettings)
        Me.panNVS.Controls.Add(Me.btnPWReset)
        Me.panNVS.Location = New System.Drawing.Point(1551, 107)
        Me.panNVS.Name = "panNVS"
        Me.panNVS.Size = New System.Drawing.Size(771, 265)
        '
        'lab_LocalIP
        '
        Me.lab_LocalIP.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.lab_LocalIP.ForeColor = System.Drawing.Color.White
        Me.lab_LocalIP.Location = New System.Drawing.Point(12, 53)
        Me.lab_LocalIP.Name = "lab_LocalIP"
        Me.lab_LocalIP.Size = New System.Drawing.Size(218, 24)
        Me.lab_LocalIP.Tag = "labLocalIP"
        Me.lab_LocalIP.Text = "Lokale IP Adresse:"
        Me.lab_LocalIP.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labNetworkInterface
        '
        Me.labNetworkInterface.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labNetworkInterface.ForeColor = System.Drawing.Color.White
        Me.labNetworkInterface.Location = New System.Drawing.Point(13, 97)
        Me.labNetworkInterface.Name = "labNetworkInterface"
        Me.labNetworkInterface.Size = New System.Drawing.Size(387, 41)
        Me.labNetworkInterface.Tag = ""
        Me.labNetworkInterface.Text = "Bitte verbinden Sie das Regelgerät zunächst mit einem Netzwerk (oder DMS/NVS) "
        '
        'SellatorLine1
        '
        Me.SellatorLine1.BackColor = System.Drawing.Color.White
        Me.SellatorLine1.ForeColor = System.Drawing.Color.White
        Me.SellatorLine1.Location = New System.Drawing.Point(3, 147)
        Me.SellatorLine1.Name = "SellatorLine1"
        Me.SellatorLine1.Size = New System.Drawing.Size(798, 3)
        Me.SellatorLine1.Text = "SellatorLine1"
        '
        'btnNVSIPChange
        '
        Me.btnNVSIPChange.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnNVSIPChange.Checked = False
        Me.btnNVSIPChange.ClickDelay = 0
        Me.btnNVSIPChange.DesignTimeVisible = 0
        Me.btnNVSIPChange.DesktopCompatible = 0
        Me.btnNVSIPChange.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNVSIPChange.Location = New System.Drawing.Point(269, 207)
        Me.btnNVSIPChange.Name = "btnNVSIPChange"
        Me.btnNVSIPChange.SendStartCurrentMeasurementEvent = False
        Me.btnNVSIPChange.Size = New System.Drawing.Size(125, 48)
        Me.btnNVSIPChange.Tag = "btnNvsIPChange"
        Me.btnNVSIPChange.Text = "IP ändern"
        Me.btnNVSIPChange.UserActiveImage = Nothing
        Me.btnNVSIPChange.UserDisableImage = Nothing
        Me.btnNVSIPChange.UserPassivImage = Nothing
        '
        'labNVSIPChange
        '
        Me.labNVSIPChange.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSIPChange.ForeColor = System.Drawing.Color.White
        Me.labNVSIPChange.Location = New System.Drawing.Point(35, 217)
        Me.labNVSIPChange.Name = "labNVSIPChange"
        Me.labNVSIPChange.Size = New System.Drawing.Size(228, 24)
        Me.labNVSIPChange.Tag = "labChangeNVSIP"
        Me.labNVSIPChange.Text = "NVS IP Adresse ändern:"
        Me.labNVSIPChange.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnNVSIPSet
        '
        Me.btnNVSIPSet.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnNVSIPSet.Checked = False
        Me.btnNVSIPSet.ClickDelay = 0
        Me.btnNVSIPSet.DesignTimeVisible = 0
        Me.btnNVSIPSet.DesktopCompatible = 0
        Me.btnNVSIPSet.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNVSIPSet.Location = New System.Drawing.Point(269, 153)
        Me.btnNVSIPSet.Name = "btnNVSIPSet"
        Me.btnNVSIPSet.SendStartCurrentMeasurementEvent = False
        Me.btnNVSIPSet.Size = New System.Drawing.Size(125, 48)
        Me.btnNVSIPSet.Tag = "btnIPChange"
        Me.btnNVSIPSet.Text = "IP festlegen"
        Me.btnNVSIPSet.UserActiveImage = Nothing
        Me.btnNVSIPSet.UserDisableImage = Nothing
        Me.btnNVSIPSet.UserPassivImage = Nothing
        '
        'labNVSIp
        '
        Me.labNVSIp.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSIp.ForeColor = System.Drawing.Color.White
        Me.labNVSIp.Location = New System.Drawing.Point(31, 166)
        Me.labNVSIp.Name = "labNVSIp"
        Me.labNVSIp.Size = New System.Drawing.Size(235, 24)
        Me.labNVSIp.Tag = "labNVSIP"
        Me.labNVSIp.Text = "Aktuelle NVS IP Adresse: "
        Me.labNVSIp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnDMSIPChange
        '
        Me.btnDMSIPChange.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMSIPChange.Checked = False
        Me.btnDMSIPChange.ClickDelay = 0
        Me.btnDMSIPChange.DesignTimeVisible = 0
        Me.btnDMSIPChange.DesktopCompatible = 0
        Me.btnDMSIPChange.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMSIPChange.Location = New System.Drawing.Point(643, 209)
        Me.btnDMSIPChange.Name = "btnDMSIPChange"
        Me.btnDMSIPChange.SendStartCurrentMeasurementEvent = False
        Me.btnDMSIPChange.Size = New System.Drawing.Size(125, 48)
        Me.btnDMSIPChange.Tag = "btnNvsIPChange"
        Me.btnDMSIPChange.Text = "IP ändern"
        Me.btnDMSIPChange.UserActiveImage = Nothing
        Me.btnDMSIPChange.UserDisableImage = Nothing
        Me.btnDMSIPChange.UserPassivImage = Nothing
        '
        'labDMSIPChange
        '
        Me.labDMSIPChange.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDMSIPChange.ForeColor = System.Drawing.Color.White
        Me.labDMSIPChange.Location = New System.Drawing.Point(409, 219)
        Me.labDMSIPChange.Name = "labDMSIPChange"
        Me.labDMSIPChange.Size = New System.Drawing.Size(228, 24)
        Me.labDMSIPChange.Tag = "labChangeDMSIP"
        Me.labDMSIPChange.Text = "DMS IP Adresse ändern:"
        Me.labDMSIPChange.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnDMSIPSet
        '
        Me.btnDMSIPSet.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMSIPSet.Checked = False
        Me.btnDMSIPSet.ClickDelay = 0
        Me.btnDMSIPSet.DesignTimeVisible = 0
        Me.btnDMSIPSet.DesktopCompatible = 0
        Me.btnDMSIPSet.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMSIPSet.Location = New System.Drawing.Point(643, 155)
        Me.btnDMSIPSet.Name = "btnDMSIPSet"
        Me.btnDMSIPSet.SendStartCurrentMeasurementEvent = False
        Me.btnDMSIPSet.Size = New System.Drawing.Size(125, 48)
        Me.btnDMSIPSet.Tag = "btnIPChange"
        Me.btnDMSIPSet.Text = "IP festlegen"
        Me.btnDMSIPSet.UserActiveImage = Nothing
        Me.btnDMSIPSet.UserDisableImage = Nothing
        Me.btnDMSIPSet.UserPassivImage = Nothing
        '
        'labDMSIP
        '
        Me.labDMSIP.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDMSIP.ForeColor = System.Drawing.Color.White
        Me.labDMSIP.Location = New System.Drawing.Point(405, 168)
        Me.labDMSIP.Name = "labDMSIP"
        Me.labDMSIP.Size = New System.Drawing.Size(235, 24)
        Me.labDMSIP.Tag = "labDMSIP"
        Me.labDMSIP.Text = "Aktuelle DMS IP Adresse: "
        Me.labDMSIP.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbNetworkInterface
        '
        Me.cmbNetworkInterface.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbNetworkInterface.Location = New System.Drawing.Point(1658, 385)
        Me.cmbNetworkInterface.Name = "cmbNetworkInterface"
        Me.cmbNetworkInterface.SelectedIndex = -1
        Me.cmbNetworkInterface.SelectedItem = Nothing
        Me.cmbNetworkInterface.Size = New System.Drawing.Size(136, 35)
        Me.cmbNetworkInterface.Text = "Test"
        Me.cmbNetworkInterface.Visible = False
        '
        'panNVSServerGateway
        '
        Me.panNVSServerGateway.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panNVSServerGateway.Controls.Add(Me.cmbForceToolServer)
        Me.panNVSServerGateway.Controls.Add(Me.labDefaultGateway)
        Me.panNVSServerGateway.Controls.Add(Me.btnSetDefaultGateway)
        Me.panNVSServerGateway.Controls.Add(Me.labToolServer)
        Me.panNVSServerGateway.Controls.Add(Me.btnSetServer)
        Me.panNVSServerGateway.Controls.Add(Me.SellatorLine1)
        Me.panNVSServerGateway.Controls.Add(Me.labDMSIP)
        Me.panNVSServerGateway.Controls.Add(Me.btnDMSIPSet)
        Me.panNVSServerGateway.Controls.Add(Me.btnNVSIPChange)
        Me.panNVSServerGateway.Controls.Add(Me.labDMSIPChange)
        Me.panNVSServerGateway.Controls.Add(Me.labNVSIPChange)
        Me.panNVSServerGateway.Controls.Add(Me.btnDMSIPChange)
        Me.panNVSServerGateway.Controls.Add(Me.btnNVSIPSet)
        Me.panNVSServerGateway.Controls.Add(Me.labNVSIp)
        Me.panNVSServerGateway.Location = New System.Drawing.Point(2328, 107)
        Me.panNVSServerGateway.Name = "panNVSServerGateway"
        Me.panNVSServerGateway.Size = New System.Drawing.Size(771, 265)
        '
        'cmbForceToolServer
        '
        Me.cmbForceToolServer.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbForceToolServer.Location = New System.Drawing.Point(497, 42)
        Me.cmbForceToolServer.Name = "cmbForceToolServer"
        Me.cmbForceToolServer.SelectedIndex = -1
        Me.cmbForceToolServer.SelectedItem = Nothing
        Me.cmbForceToolServer.Size = New System.Drawing.Size(269, 35)
        Me.cmbForceToolServer.Text = "Test"
        '
        'labDefaultGateway
        '
        Me.labDefaultGateway.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDefaultGateway.ForeColor = System.Drawing.Color.White
        Me.labDefaultGateway.Location = New System.Drawing.Point(35, 15)
        Me.labDefaultGateway.Name = "labDefaultGateway"
        Me.labDefaultGateway.Size = New System.Drawing.Size(186, 24)
        Me.labDefaultGateway.Tag = "labDefaultGateway"
        Me.labDefaultGateway.Text = "Standardgateway"
        '
        'btnSetDefaultGateway
        '
        Me.btnSetDefaultGateway.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnSetDefaultGateway.Checked = False
        Me.btnSetDefaultGateway.ClickDelay = 0
        Me.btnSetDefaultGateway.DesignTimeVisible = 0
        Me.btnSetDefaultGateway.DesktopCompatible = 0
        Me.btnSetDefaultGateway.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSetDefaultGateway.Location = New System.Drawing.Point(39, 42)
        Me.btnSetDefaultGateway.Name = "btnSetDefaultGateway"
        Me.btnSetDefaultGateway.SendStartCurrentMeasurementEvent = False
        Me.btnSetDefaultGateway.Size = New System.Drawing.Size(125, 48)
        Me.btnSetDefaultGateway.Tag = "btnSetDefaultGateway"
        Me.btnSetDefaultGateway.Text = "IP festlegen"
        Me.btnSetDefaultGateway.UserActiveImage = Nothing
        Me.btnSetDefaultGateway.UserDisableImage = Nothing
        Me.btnSetDefaultGateway.UserPassivImage = Nothing
        '
        'labToolServer
        '
        Me.labToolServer.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labToolServer.ForeColor = System.Drawing.Color.White
        Me.labToolServer.Location = New System.Drawing.Point(493, 8)
        Me.labToolServer.Name = "labToolServer"
        Me.labToolServer.Size = New System.Drawing.Size(153, 24)
        Me.labToolServer.Tag = "labToolServer"
        Me.labToolServer.Text = "Werkzeugserver"
        '
        'btnSetServer
        '
        Me.btnSetServer.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnSetServer.Checked = False
        Me.btnSetServer.ClickDelay = 0
        Me.btnSetServer.DesignTimeVisible = 0
        Me.btnSetServer.DesktopCompatible = 0
        Me.btnSetServer.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSetServer.Location = New System.Drawing.Point(497, 83)
        Me.btnSetServer.Name = "btnSetServer"
        Me.btnSetServer.SendStartCurrentMeasurementEvent = False
        Me.btnSetServer.Size = New System.Drawing.Size(125, 48)
        Me.btnSetServer.Tag = "btnSetToolServer"
        Me.btnSetServer.Text = "IP festlegen"
        Me.btnSetServer.UserActiveImage = Nothing
        Me.btnSetServer.UserDisableImage = Nothing
        Me.btnSetServer.UserPassivImage = Nothing
        '
        'frmSystem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3130, 445)
        Me.ControlBox = False
        Me.Controls.Add(Me.panNVSServerGateway)
        Me.Controls.Add(Me.panExtented)
        Me.Controls.Add(Me.btnPageRight)
        Me.Controls.Add(Me.btnPageLeft)
        Me.Controls.Add(Me.panCommon)
        Me.Controls.Add(Me.DialogHeader)
        Me.Controls.Add(Me.btnImportPhaseDefinition)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnExplorer)
        Me.Controls.Add(Me.panNVS)
        Me.Controls.Add(Me.cmbNetworkInterface)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSystem"
        Me.panCommon.ResumeLayout(False)
        Me.panExtented.ResumeLayout(False)
        Me.panNVS.ResumeLayout(False)
        Me.panNVSServerGateway.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DialogHeader As Sellator.SellatorHeader
    Friend WithEvents panCommon As System.Windows.Forms.Panel
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents labAlarmContactInverse As Sellator.SellatorLabel
    Friend WithEvents labStartLevel As Sellator.SellatorLabel
    Friend WithEvents chkAlarmContactInverse As Sellator.SellatorCheckBox
    Friend WithEvents labTempUnit As Sellator.SellatorLabel
    Friend WithEvents labStartType As Sellator.SellatorLabel
    Friend WithEvents labMainsFrequency As Sellator.SellatorLabel
    Friend WithEvents labMainsVoltage As Sellator.SellatorLabel
    Friend WithEvents labLanguage As Sellator.SellatorLabel
    Friend WithEvents cmbLanguage As Sellator.SellatorComboBox
    Friend WithEvents cmbMainsFrequency As Sellator.SellatorComboBox
    Friend WithEvents cmbMainsVoltage As Sellator.SellatorComboBox
    Friend WithEvents cmbTempUnit As Sellator.SellatorComboBox
    Friend WithEvents picFlag As System.Windows.Forms.PictureBox
    Friend WithEvents btnPWReset As Sellator.SellatorButton
    Friend WithEvents btnExplorer As Sellator.SellatorButton
    Friend WithEvents cmbStartType As Sellator.SellatorComboBox
    Friend WithEvents btnHelp As Sellator.SellatorButton
    Friend WithEvents btnDateTime As Sellator.SellatorButton
    Friend WithEvents btnMasterClear As Sellator.SellatorButton
    Friend WithEvents labProtocol As Sellator.SellatorLabel
    Friend WithEvents cmbProtocolsSerial As Sellator.SellatorComboBox
    Friend WithEvents cmbSettingsSerial As Sellator.SellatorComboBox
    Friend WithEvents labSettings As Sellator.SellatorLabel
    Friend WithEvents btnFTPSettings As Sellator.SellatorButton
    Friend WithEvents labFirstZoneNo As Sellator.SellatorLabel
    Friend WithEvents txtFirstZoneNo As Sellator.SellatorInputLabel
    Friend WithEvents btnIpSettings As Sellator.SellatorButton
    Friend WithEvents labAlarmContactOnLeckage As Sellator.SellatorLabel
    Friend WithEvents chkAlarmContactOnLeak As Sellator.SellatorCheckBox
    Friend WithEvents btnPageRight As Sellator.SellatorButton
    Friend WithEvents btnPageLeft As Sellator.SellatorButton
    Friend WithEvents panExtented As System.Windows.Forms.Panel
    Friend WithEvents cmbSensorType As Sellator.SellatorComboBox
    Friend WithEvents labSensorType As Sellator.SellatorLabel
    Friend WithEvents btnImportPhaseDefinition As Sellator.SellatorButton
    Friend WithEvents cmbMainsConnector As Sellator.SellatorComboBox
    Friend WithEvents Label1 As Sellator.SellatorLabel
    Friend WithEvents chkUSBLogon As Sellator.SellatorCheckBox
    Friend WithEvents labUSBLogon As Sellator.SellatorLabel
    Friend WithEvents cmbStartLevel As Sellator.SellatorComboBox
    Friend WithEvents labExternalReductionInverse As Sellator.SellatorLabel
    Friend WithEvents chkExternalReductionInverse As Sellator.SellatorCheckBox
    Friend WithEvents labAlarm2ContactInverse As Sellator.SellatorLabel
    Friend WithEvents chkAlarm2ContactInverse As Sellator.SellatorCheckBox
    Friend WithEvents cmbSettingsEthernet As Sellator.SellatorComboBox
    Friend WithEvents cmbProtocolsEthernet As Sellator.SellatorComboBox
    Friend WithEvents labProtocol2 As Sellator.SellatorLabel
    Friend WithEvents Label3 As Sellator.SellatorLabel
    Friend WithEvents chkPowerCutOff As Sellator.SellatorCheckBox
    Friend WithEvents labPowerCutOff As Sellator.SellatorLabel
    Friend WithEvents panNVS As System.Windows.Forms.Panel
    Friend WithEvents cmbNetworkInterface As Sellator.SellatorComboBox
    Friend WithEvents labNetworkInterface As Sellator.SellatorLabel
    Friend WithEvents lab_LocalIP As Sellator.SellatorLabel
    Friend WithEvents Label2 As Sellator.SellatorLabel
    Friend WithEvents chkPWChange As Sellator.SellatorCheckBox
    Friend WithEvents labExternalReductionLockIn As Sellator.SellatorLabel
    Friend WithEvents chkExternalReductionLockIn As Sellator.SellatorCheckBox
    Friend WithEvents btnNVSIPChange As Sellator.SellatorButton
    Friend WithEvents labNVSIPChange As Sellator.SellatorLabel
    Friend WithEvents btnNVSIPSet As Sellator.SellatorButton
    Friend WithEvents labNVSIp As Sellator.SellatorLabel
    Friend WithEvents btnDMSIPChange As Sellator.SellatorButton
    Friend WithEvents labDMSIPChange As Sellator.SellatorLabel
    Friend WithEvents btnDMSIPSet As Sellator.SellatorButton
    Friend WithEvents labDMSIP As Sellator.SellatorLabel
    Friend WithEvents SellatorLine1 As Sellator.SellatorLine
    Friend WithEvents cmbAlarm2Use As Sellator.SellatorComboBox
    Friend WithEvents labAlarm2Use As Sellator.SellatorLabel
    Friend WithEvents chkMonitorInterface As Sellator.SellatorCheckBox
    Friend WithEvents labMonitorInterface As Sellator.SellatorLabel
    Friend WithEvents panNVSServerGateway As System.Windows.Forms.Panel
    Friend WithEvents btnSetServer As Sellator.SellatorButton
    Friend WithEvents labToolServer As Sellator.SellatorLabel
    Friend WithEvents btnSetDefaultGateway As Sellator.SellatorButton
    Friend WithEvents cmbForceToolServer As Sellator.SellatorComboBox
    Friend WithEvents labDefaultGateway As Sellator.SellatorLabel
End Class
