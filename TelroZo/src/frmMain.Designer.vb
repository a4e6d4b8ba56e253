Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.labBoostTimer = New Sellator.SellatorLabel()
        Me.labReductionTimer = New Sellator.SellatorLabel()
        Me.labZones = New Sellator.SellatorLabel()
        Me.labDevice = New Sellator.SellatorLabel()
        Me.Label1 = New Sellator.SellatorLabel()
        Me.Label2 = New Sellator.SellatorLabel()
        Me.panMain = New System.Windows.Forms.Panel()
        Me.panLeftTempWriter = New System.Windows.Forms.Panel()
        Me.labTempYRange = New Sellator.SellatorLabel()
        Me.btnTempWriterZoomOutY = New Sellator.SellatorButton()
        Me.btnTempWriterZoomInY = New Sellator.SellatorButton()
        Me.btnTempWriterDetails = New Sellator.SellatorButton()
        Me.btnTempWriterZoomOutX = New Sellator.SellatorButton()
        Me.btnTempWriterZoomInX = New Sellator.SellatorButton()
        Me.btnCurveExport = New Sellator.SellatorButton()
        Me.labLevel = New Sellator.SellatorLabel()
        Me.labPower = New Sellator.SellatorLabel()
        Me.labPowerValue = New Sellator.SellatorLabel()
        Me.labSWVersion = New Sellator.SellatorLabel()
        Me.labLevelInfo = New Sellator.SellatorLabel()
        Me.panLeftDefault = New System.Windows.Forms.Panel()
        Me.labKilowattHours = New Sellator.SellatorLabel()
        Me.btnSystem = New Sellator.SellatorButton()
        Me.btnTool = New Sellator.SellatorButton()
        Me.btnLogin = New Sellator.SellatorButton()
        Me.panLeftDiag = New System.Windows.Forms.Panel()
        Me.btnToolDiag = New Sellator.SellatorButton()
        Me.panBackgroundDiag = New System.Windows.Forms.Panel()
        Me.labCurrentValueL3 = New Sellator.SellatorLabel()
        Me.labPowerValueDiag = New Sellator.SellatorLabel()
        Me.Label7 = New Sellator.SellatorLabel()
        Me.labPower2 = New Sellator.SellatorLabel()
        Me.labCurrentValueL2 = New Sellator.SellatorLabel()
        Me.Label3 = New Sellator.SellatorLabel()
        Me.Label5 = New Sellator.SellatorLabel()
        Me.labCurrentValueL1 = New Sellator.SellatorLabel()
        Me.btnProtocol = New Sellator.SellatorButton()
        Me.btnExtraDebug = New Sellator.SellatorButton()
        Me.panRightDefault = New System.Windows.Forms.Panel()
        Me.btnDeviceStop = New Sellator.SellatorButton()
        Me.btnZoneStart = New Sellator.SellatorButton()
        Me.panRightDiag = New System.Windows.Forms.Panel()
        Me.Label3SecOffDiag = New Sellator.SellatorLabel()
        Me.btnDiagStop = New Sellator.SellatorButton()
        Me.Label4 = New Sellator.SellatorLabel()
        Me.labDiagStop = New Sellator.SellatorLabel()
        Me.btnDiagStart = New Sellator.SellatorButton()
        Me.panBoostReduction = New System.Windows.Forms.Panel()
        Me.btnBoost = New Sellator.SellatorButton()
        Me.btnReduction = New Sellator.SellatorButton()
        Me.panCommonInfo = New System.Windows.Forms.Panel()
        Me.picRSxxxDebug0 = New System.Windows.Forms.PictureBox()
        Me.picOPCUA = New System.Windows.Forms.PictureBox()
        Me.picRSxxxReceive = New System.Windows.Forms.PictureBox()
        Me.picRSxxxSend = New System.Windows.Forms.PictureBox()
        Me.panLeftNVS = New System.Windows.Forms.Panel()
        Me.labNVSPostPressure = New Sellator.SellatorLabel()
        Me.labNVSCycleStart = New Sellator.SellatorLabel()
        Me.labNVSStatus = New Sellator.SellatorLabel()
        Me.labNVSStatusText = New Sellator.SellatorLabel()
        Me.btnNVSAcknowledge = New Sellator.SellatorButton()
        Me.btnNVSManual = New Sellator.SellatorButton()
        Me.PanelLeftDMS = New System.Windows.Forms.Panel()
        Me.labDMSVersion = New Sellator.SellatorLabel()
        Me.btnDMSExport = New Sellator.SellatorButton()
        Me.btnDMSSelect = New Sellator.SellatorButton()
        Me.btnDMSback = New Sellator.SellatorButton()
        Me.btnSelect = New Sellator.SellatorButton()
        Me.SellatorStatusbar = New Sellator.SellatorStatusbar()
        Me.btnDisplayRight = New Sellator.SellatorButton()
        Me.btnDisplayLeft = New Sellator.SellatorButton()
        Me.btnHelp = New Sellator.SellatorButton()
        Me.panLeftTempWriter.SuspendLayout()
        Me.panLeftDefault.SuspendLayout()
        Me.panLeftDiag.SuspendLayout()
        Me.panBackgroundDiag.SuspendLayout()
        Me.panRightDefault.SuspendLayout()
        Me.panRightDiag.SuspendLayout()
        Me.panBoostReduction.SuspendLayout()
        Me.panCommonInfo.SuspendLayout()
        Me.panLeftNVS.SuspendLayout()
        Me.PanelLeftDMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'labBoostTimer
        '
        Me.labBoostTimer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labBoostTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labBoostTimer.ForeColor = System.Drawing.Color.White
        Me.labBoostTimer.Location = New System.Drawing.Point(3, 7)
        Me.labBoostTimer.Name = "labBoostTimer"
        Me.labBoostTimer.Size = New System.Drawing.Size(60, 16)
        Me.labBoostTimer.Text = "- 00:00"
        Me.labBoostTimer.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labReductionTimer
        '
        Me.labReductionTimer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labReductionTimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labReductionTimer.ForeColor = System.Drawing.Color.White
        Me.labReductionTimer.Location = New System.Drawing.Point(3, 172)
        Me.labReductionTimer.Name = "labReductionTimer"
        Me.labReductionTimer.Size = New System.Drawing.Size(60, 16)
        Me.labReductionTimer.Text = "- 00:00"
        Me.labReductionTimer.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labZones
        '
        Me.labZones.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labZones.ForeColor = System.Drawing.Color.White
        Me.labZones.Location = New System.Drawing.Point(3, 5)
        Me.labZones.Name = "labZones"
        Me.labZones.Size = New System.Drawing.Size(60, 16)
        Me.labZones.Tag = "labZones"
        Me.labZones.Text = "Zonen"
        Me.labZones.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labDevice
        '
        Me.labDevice.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labDevice.ForeColor = System.Drawing.Color.White
        Me.labDevice.Location = New System.Drawing.Point(3, 102)
        Me.labDevice.Name = "labDevice"
        Me.labDevice.Size = New System.Drawing.Size(60, 16)
        Me.labDevice.Tag = "labDevice"
        Me.labDevice.Text = "Gerät"
        Me.labDevice.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.Text = "1 sec."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(3, 177)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.Text = "3 sec."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panMain
        '
        Me.panMain.Location = New System.Drawing.Point(138, 49)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(570, 422)
        '
        'panLeftTempWriter
        '
        Me.panLeftTempWriter.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panLeftTempWriter.Controls.Add(Me.labTempYRange)
        Me.panLeftTempWriter.Controls.Add(Me.btnTempWriterZoomOutY)
        Me.panLeftTempWriter.Controls.Add(Me.btnTempWriterZoomInY)
        Me.panLeftTempWriter.Controls.Add(Me.btnTempWriterDetails)
        Me.panLeftTempWriter.Controls.Add(Me.btnTempWriterZoomOutX)
        Me.panLeftTempWriter.Controls.Add(Me.btnTempWriterZoomInX)
        Me.panLeftTempWriter.Controls.Add(Me.btnCurveExport)
        Me.panLeftTempWriter.Location = New System.Drawing.Point(743, 54)
        Me.panLeftTempWriter.Name = "panLeftTempWriter"
        Me.panLeftTempWriter.Size = New System.Drawing.Size(130, 240)
        '
        'labTempYRange
        '
        Me.labTempYRange.Font = New System.Drawing.Font("Tahoma", 15.0!, System.Drawing.FontStyle.Regular)
        Me.labTempYRange.ForeColor = System.Drawing.Color.White
        Me.labTempYRange.Location = New System.Drawing.Point(61, 35)
        Me.labTempYRange.Name = "labTempYRange"
        Me.labTempYRange.Size = New System.Drawing.Size(65, 35)
        Me.labTempYRange.Text = "000C°"
        '
        'btnTempWriterZoomOutY
        '
        Me.btnTempWriterZoomOutY.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnTempWriterZoomOutY.Checked = False
        Me.btnTempWriterZoomOutY.ClickDelay = 0
        Me.btnTempWriterZoomOutY.DesignTimeVisible = CType(0, Short)
        Me.btnTempWriterZoomOutY.DesktopCompatible = CType(0, Short)
        Me.btnTempWriterZoomOutY.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold)
        Me.btnTempWriterZoomOutY.Location = New System.Drawing.Point(1, 48)
        Me.btnTempWriterZoomOutY.Name = "btnTempWriterZoomOutY"
        Me.btnTempWriterZoomOutY.SendStartCurrentMeasurementEvent = False
        Me.btnTempWriterZoomOutY.Size = New System.Drawing.Size(50, 50)
        Me.btnTempWriterZoomOutY.Text = "-"
        Me.btnTempWriterZoomOutY.UserActiveImage = Nothing
        Me.btnTempWriterZoomOutY.UserDisableImage = Nothing
        Me.btnTempWriterZoomOutY.UserPassivImage = Nothing
        '
        'btnTempWriterZoomInY
        '
        Me.btnTempWriterZoomInY.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnTempWriterZoomInY.Checked = False
        Me.btnTempWriterZoomInY.ClickDelay = 0
        Me.btnTempWriterZoomInY.DesignTimeVisible = CType(0, Short)
        Me.btnTempWriterZoomInY.DesktopCompatible = CType(0, Short)
        Me.btnTempWriterZoomInY.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold)
        Me.btnTempWriterZoomInY.Location = New System.Drawing.Point(1, -3)
        Me.btnTempWriterZoomInY.Name = "btnTempWriterZoomInY"
        Me.btnTempWriterZoomInY.SendStartCurrentMeasurementEvent = False
        Me.btnTempWriterZoomInY.Size = New System.Drawing.Size(50, 50)
        Me.btnTempWriterZoomInY.Text = "+"
        Me.btnTempWriterZoomInY.UserActiveImage = Nothing
        Me.btnTempWriterZoomInY.UserDisableImage = Nothing
        Me.btnTempWriterZoomInY.UserPassivImage = Nothing
        '
        'btnTempWriterDetails
        '
        Me.btnTempWriterDetails.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnTempWriterDetails.Checked = False
        Me.btnTempWriterDetails.ClickDelay = 0
        Me.btnTempWriterDetails.DesignTimeVisible = CType(0, Short)
        Me.btnTempWriterDetails.DesktopCompatible = CType(0, Short)
        Me.btnTempWriterDetails.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnTempWriterDetails.Location = New System.Drawing.Point(0, 97)
        Me.btnTempWriterDetails.Name = "btnTempWriterDetails"
        Me.btnTempWriterDetails.SendStartCurrentMeasurementEvent = False
        Me.btnTempWriterDetails.Size = New System.Drawing.Size(125, 48)
        Me.btnTempWriterDetails.Tag = "btnDetails"
        Me.btnTempWriterDetails.Text = "Details"
        Me.btnTempWriterDetails.UserActiveImage = Nothing
        Me.btnTempWriterDetails.UserDisableImage = Nothing
        Me.btnTempWriterDetails.UserPassivImage = Nothing
        '
        'btnTempWriterZoomOutX
        '
        Me.btnTempWriterZoomOutX.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnTempWriterZoomOutX.Checked = False
        Me.btnTempWriterZoomOutX.ClickDelay = 0
        Me.btnTempWriterZoomOutX.DesignTimeVisible = CType(0, Short)
        Me.btnTempWriterZoomOutX.DesktopCompatible = CType(0, Short)
        Me.btnTempWriterZoomOutX.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold)
        Me.btnTempWriterZoomOutX.Location = New System.Drawing.Point(74, 143)
        Me.btnTempWriterZoomOutX.Name = "btnTempWriterZoomOutX"
        Me.btnTempWriterZoomOutX.SendStartCurrentMeasurementEvent = False
        Me.btnTempWriterZoomOutX.Size = New System.Drawing.Size(50, 50)
        Me.btnTempWriterZoomOutX.Text = "-"
        Me.btnTempWriterZoomOutX.UserActiveImage = Nothing
        Me.btnTempWriterZoomOutX.UserDisableImage = Nothing
        Me.btnTempWriterZoomOutX.UserPassivImage = Nothing
        '
        'btnTempWriterZoomInX
        '
        Me.btnTempWriterZoomInX.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnTempWriterZoomInX.Checked = False
        Me.btnTempWriterZoomInX.ClickDelay = 0
        Me.btnTempWriterZoomInX.DesignTimeVisible = CType(0, Short)
        Me.btnTempWriterZoomInX.DesktopCompatible = CType(0, Short)
        Me.btnTempWriterZoomInX.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold)
        Me.btnTempWriterZoomInX.Location = New System.Drawing.Point(1, 143)
        Me.btnTempWriterZoomInX.Name = "btnTempWriterZoomInX"
        Me.btnTempWriterZoomInX.SendStartCurrentMeasurementEvent = False
        Me.btnTempWriterZoomInX.Size = New System.Drawing.Size(50, 50)
        Me.btnTempWriterZoomInX.Text = "+"
        Me.btnTempWriterZoomInX.UserActiveImage = Nothing
        Me.btnTempWriterZoomInX.UserDisableImage = Nothing
        Me.btnTempWriterZoomInX.UserPassivImage = Nothing
        '
        'btnCurveExport
        '
        Me.btnCurveExport.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnCurveExport.Checked = False
        Me.btnCurveExport.ClickDelay = 0
        Me.btnCurveExport.DesignTimeVisible = CType(0, Short)
        Me.btnCurveExport.DesktopCompatible = CType(0, Short)
        Me.btnCurveExport.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCurveExport.Location = New System.Drawing.Point(0, 192)
        Me.btnCurveExport.Name = "btnCurveExport"
        Me.btnCurveExport.SendStartCurrentMeasurementEvent = False
        Me.btnCurveExport.Size = New System.Drawing.Size(125, 48)
        Me.btnCurveExport.Tag = "btnCurveExport"
        Me.btnCurveExport.Text = "Export"
        Me.btnCurveExport.UserActiveImage = Nothing
        Me.btnCurveExport.UserDisableImage = Nothing
        Me.btnCurveExport.UserPassivImage = Nothing
        '
        'labLevel
        '
        Me.labLevel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labLevel.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labLevel.ForeColor = System.Drawing.Color.White
        Me.labLevel.Location = New System.Drawing.Point(3, 22)
        Me.labLevel.Name = "labLevel"
        Me.labLevel.Size = New System.Drawing.Size(123, 16)
        Me.labLevel.Tag = ""
        Me.labLevel.Text = "(none)"
        '
        'labPower
        '
        Me.labPower.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labPower.ForeColor = System.Drawing.Color.White
        Me.labPower.Location = New System.Drawing.Point(5, 7)
        Me.labPower.Name = "labPower"
        Me.labPower.Size = New System.Drawing.Size(123, 16)
        Me.labPower.Tag = "labPower"
        Me.labPower.Text = "Leistung:"
        '
        'labPowerValue
        '
        Me.labPowerValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labPowerValue.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labPowerValue.ForeColor = System.Drawing.Color.White
        Me.labPowerValue.Location = New System.Drawing.Point(5, 26)
        Me.labPowerValue.Name = "labPowerValue"
        Me.labPowerValue.Size = New System.Drawing.Size(123, 16)
        Me.labPowerValue.Tag = ""
        Me.labPowerValue.Text = "--"
        '
        'labSWVersion
        '
        Me.labSWVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labSWVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labSWVersion.ForeColor = System.Drawing.Color.White
        Me.labSWVersion.Location = New System.Drawing.Point(1, 48)
        Me.labSWVersion.Name = "labSWVersion"
        Me.labSWVersion.Size = New System.Drawing.Size(130, 16)
        Me.labSWVersion.Tag = ""
        Me.labSWVersion.Text = "SW"
        '
        'labLevelInfo
        '
        Me.labLevelInfo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labLevelInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labLevelInfo.ForeColor = System.Drawing.Color.White
        Me.labLevelInfo.Location = New System.Drawing.Point(3, 4)
        Me.labLevelInfo.Name = "labLevelInfo"
        Me.labLevelInfo.Size = New System.Drawing.Size(74, 18)
        Me.labLevelInfo.Tag = "labLevelInfo"
        Me.labLevelInfo.Text = "Level:"
        '
        'panLeftDefault
        '
        Me.panLeftDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panLeftDefault.Controls.Add(Me.labKilowattHours)
        Me.panLeftDefault.Controls.Add(Me.btnSystem)
        Me.panLeftDefault.Controls.Add(Me.btnTool)
        Me.panLeftDefault.Controls.Add(Me.btnLogin)
        Me.panLeftDefault.Controls.Add(Me.labPowerValue)
        Me.panLeftDefault.Controls.Add(Me.labPower)
        Me.panLeftDefault.Location = New System.Drawing.Point(5, 164)
        Me.panLeftDefault.Name = "panLeftDefault"
        Me.panLeftDefault.Size = New System.Drawing.Size(130, 228)
        '
        'labKilowattHours
        '
        Me.labKilowattHours.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labKilowattHours.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labKilowattHours.ForeColor = System.Drawing.Color.White
        Me.labKilowattHours.Location = New System.Drawing.Point(5, 48)
        Me.labKilowattHours.Name = "labKilowattHours"
        Me.labKilowattHours.Size = New System.Drawing.Size(123, 16)
        Me.labKilowattHours.Tag = ""
        Me.labKilowattHours.Text = "--"
        '
        'btnSystem
        '
        Me.btnSystem.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnSystem.Checked = False
        Me.btnSystem.ClickDelay = 0
        Me.btnSystem.DesignTimeVisible = CType(0, Short)
        Me.btnSystem.DesktopCompatible = CType(0, Short)
        Me.btnSystem.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSystem.Location = New System.Drawing.Point(3, 177)
        Me.btnSystem.Name = "btnSystem"
        Me.btnSystem.SendStartCurrentMeasurementEvent = False
        Me.btnSystem.Size = New System.Drawing.Size(125, 48)
        Me.btnSystem.Tag = "btnSystem"
        Me.btnSystem.Text = "System"
        Me.btnSystem.UserActiveImage = Nothing
        Me.btnSystem.UserDisableImage = Nothing
        Me.btnSystem.UserPassivImage = Nothing
        '
        'btnTool
        '
        Me.btnTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnTool.Checked = False
        Me.btnTool.ClickDelay = 0
        Me.btnTool.DesignTimeVisible = CType(0, Short)
        Me.btnTool.DesktopCompatible = CType(0, Short)
        Me.btnTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnTool.Location = New System.Drawing.Point(3, 126)
        Me.btnTool.Name = "btnTool"
        Me.btnTool.SendStartCurrentMeasurementEvent = False
        Me.btnTool.Size = New System.Drawing.Size(125, 48)
        Me.btnTool.Tag = "btnTool"
        Me.btnTool.Text = "Werkzeug"
        Me.btnTool.UserActiveImage = Nothing
        Me.btnTool.UserDisableImage = Nothing
        Me.btnTool.UserPassivImage = Nothing
        '
        'btnLogin
        '
        Me.btnLogin.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnLogin.Checked = False
        Me.btnLogin.ClickDelay = 0
        Me.btnLogin.DesignTimeVisible = CType(0, Short)
        Me.btnLogin.DesktopCompatible = CType(0, Short)
        Me.btnLogin.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLogin.Location = New System.Drawing.Point(3, 70)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.SendStartCurrentMeasurementEvent = False
        Me.btnLogin.Size = New System.Drawing.Size(125, 48)
        Me.btnLogin.Text = "Login"
        Me.btnLogin.UserActiveImage = Nothing
        Me.btnLogin.UserDisableImage = Nothing
        Me.btnLogin.UserPassivImage = Nothing
        '
        'panLeftDiag
        '
        Me.panLeftDiag.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panLeftDiag.Controls.Add(Me.btnToolDiag)
        Me.panLeftDiag.Controls.Add(Me.panBackgroundDiag)
        Me.panLeftDiag.Controls.Add(Me.btnProtocol)
        Me.panLeftDiag.Location = New System.Drawing.Point(83, 117)
        Me.panLeftDiag.Name = "panLeftDiag"
        Me.panLeftDiag.Size = New System.Drawing.Size(130, 291)
        Me.panLeftDiag.Visible = False
        '
        'btnToolDiag
        '
        Me.btnToolDiag.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolDiag.Checked = False
        Me.btnToolDiag.ClickDelay = 0
        Me.btnToolDiag.DesignTimeVisible = CType(0, Short)
        Me.btnToolDiag.DesktopCompatible = CType(0, Short)
        Me.btnToolDiag.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolDiag.Location = New System.Drawing.Point(2, 197)
        Me.btnToolDiag.Name = "btnToolDiag"
        Me.btnToolDiag.SendStartCurrentMeasurementEvent = False
        Me.btnToolDiag.Size = New System.Drawing.Size(125, 48)
        Me.btnToolDiag.Tag = "btnTool"
        Me.btnToolDiag.Text = "Werkzeug"
        Me.btnToolDiag.UserActiveImage = Nothing
        Me.btnToolDiag.UserDisableImage = Nothing
        Me.btnToolDiag.UserPassivImage = Nothing
        '
        'panBackgroundDiag
        '
        Me.panBackgroundDiag.BackColor = System.Drawing.Color.White
        Me.panBackgroundDiag.Controls.Add(Me.labCurrentValueL3)
        Me.panBackgroundDiag.Controls.Add(Me.labPowerValueDiag)
        Me.panBackgroundDiag.Controls.Add(Me.Label7)
        Me.panBackgroundDiag.Controls.Add(Me.labPower2)
        Me.panBackgroundDiag.Controls.Add(Me.labCurrentValueL2)
        Me.panBackgroundDiag.Controls.Add(Me.Label3)
        Me.panBackgroundDiag.Controls.Add(Me.Label5)
        Me.panBackgroundDiag.Controls.Add(Me.labCurrentValueL1)
        Me.panBackgroundDiag.Location = New System.Drawing.Point(2, 19)
        Me.panBackgroundDiag.Name = "panBackgroundDiag"
        Me.panBackgroundDiag.Size = New System.Drawing.Size(126, 124)
        '
        'labCurrentValueL3
        '
        Me.labCurrentValueL3.BackColor = System.Drawing.Color.White
        Me.labCurrentValueL3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labCurrentValueL3.ForeColor = System.Drawing.Color.Black
        Me.labCurrentValueL3.Location = New System.Drawing.Point(38, 47)
        Me.labCurrentValueL3.Name = "labCurrentValueL3"
        Me.labCurrentValueL3.Size = New System.Drawing.Size(70, 20)
        Me.labCurrentValueL3.Tag = ""
        Me.labCurrentValueL3.Text = "--"
        '
        'labPowerValueDiag
        '
        Me.labPowerValueDiag.BackColor = System.Drawing.Color.White
        Me.labPowerValueDiag.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labPowerValueDiag.ForeColor = System.Drawing.Color.Black
        Me.labPowerValueDiag.Location = New System.Drawing.Point(3, 98)
        Me.labPowerValueDiag.Name = "labPowerValueDiag"
        Me.labPowerValueDiag.Size = New System.Drawing.Size(120, 22)
        Me.labPowerValueDiag.Tag = ""
        Me.labPowerValueDiag.Text = "--"
        Me.labPowerValueDiag.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(1, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 20)
        Me.Label7.Tag = ""
        Me.Label7.Text = "L3:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labPower2
        '
        Me.labPower2.BackColor = System.Drawing.Color.White
        Me.labPower2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labPower2.ForeColor = System.Drawing.Color.Black
        Me.labPower2.Location = New System.Drawing.Point(3, 78)
        Me.labPower2.Name = "labPower2"
        Me.labPower2.Size = New System.Drawing.Size(120, 23)
        Me.labPower2.Tag = "labPower"
        Me.labPower2.Text = "Leistung:"
        Me.labPower2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labCurrentValueL2
        '
        Me.labCurrentValueL2.BackColor = System.Drawing.Color.White
        Me.labCurrentValueL2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labCurrentValueL2.ForeColor = System.Drawing.Color.Black
        Me.labCurrentValueL2.Location = New System.Drawing.Point(38, 28)
        Me.labCurrentValueL2.Name = "labCurrentValueL2"
        Me.labCurrentValueL2.Size = New System.Drawing.Size(70, 20)
        Me.labCurrentValueL2.Tag = ""
        Me.labCurrentValueL2.Text = "--"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(1, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 20)
        Me.Label3.Tag = ""
        Me.Label3.Text = "L1:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(1, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 20)
        Me.Label5.Tag = ""
        Me.Label5.Text = "L2:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labCurrentValueL1
        '
        Me.labCurrentValueL1.BackColor = System.Drawing.Color.White
        Me.labCurrentValueL1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.labCurrentValueL1.ForeColor = System.Drawing.Color.Black
        Me.labCurrentValueL1.Location = New System.Drawing.Point(38, 8)
        Me.labCurrentValueL1.Name = "labCurrentValueL1"
        Me.labCurrentValueL1.Size = New System.Drawing.Size(70, 20)
        Me.labCurrentValueL1.Tag = ""
        Me.labCurrentValueL1.Text = "--"
        '
        'btnProtocol
        '
        Me.btnProtocol.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnProtocol.Checked = False
        Me.btnProtocol.ClickDelay = 0
        Me.btnProtocol.DesignTimeVisible = CType(0, Short)
        Me.btnProtocol.DesktopCompatible = CType(0, Short)
        Me.btnProtocol.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnProtocol.Location = New System.Drawing.Point(3, 147)
        Me.btnProtocol.Name = "btnProtocol"
        Me.btnProtocol.SendStartCurrentMeasurementEvent = False
        Me.btnProtocol.Size = New System.Drawing.Size(125, 48)
        Me.btnProtocol.Tag = "btnProtocol"
        Me.btnProtocol.Text = "Protokoll"
        Me.btnProtocol.UserActiveImage = Nothing
        Me.btnProtocol.UserDisableImage = Nothing
        Me.btnProtocol.UserPassivImage = Nothing
        '
        'btnExtraDebug
        '
        Me.btnExtraDebug.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExtraDebug.Checked = False
        Me.btnExtraDebug.ClickDelay = 0
        Me.btnExtraDebug.DesignTimeVisible = CType(0, Short)
        Me.btnExtraDebug.DesktopCompatible = CType(0, Short)
        Me.btnExtraDebug.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExtraDebug.Location = New System.Drawing.Point(711, 31)
        Me.btnExtraDebug.Name = "btnExtraDebug"
        Me.btnExtraDebug.SendStartCurrentMeasurementEvent = False
        Me.btnExtraDebug.Size = New System.Drawing.Size(60, 60)
        Me.btnExtraDebug.Tag = ""
        Me.btnExtraDebug.Text = "DEBUG"
        Me.btnExtraDebug.UserActiveImage = Nothing
        Me.btnExtraDebug.UserDisableImage = Nothing
        Me.btnExtraDebug.UserPassivImage = Nothing
        '
        'panRightDefault
        '
        Me.panRightDefault.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panRightDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panRightDefault.Controls.Add(Me.btnDeviceStop)
        Me.panRightDefault.Controls.Add(Me.labZones)
        Me.panRightDefault.Controls.Add(Me.labDevice)
        Me.panRightDefault.Controls.Add(Me.Label1)
        Me.panRightDefault.Controls.Add(Me.Label2)
        Me.panRightDefault.Controls.Add(Me.btnZoneStart)
        Me.panRightDefault.Location = New System.Drawing.Point(847, 344)
        Me.panRightDefault.Name = "panRightDefault"
        Me.panRightDefault.Size = New System.Drawing.Size(66, 192)
        '
        'btnDeviceStop
        '
        Me.btnDeviceStop.ButtonType = Sellator.SellatorButton.eButtonType.btStop
        Me.btnDeviceStop.Checked = False
        Me.btnDeviceStop.ClickDelay = 3
        Me.btnDeviceStop.DesignTimeVisible = CType(0, Short)
        Me.btnDeviceStop.DesktopCompatible = CType(0, Short)
        Me.btnDeviceStop.Enabled = False
        Me.btnDeviceStop.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDeviceStop.Location = New System.Drawing.Point(3, 117)
        Me.btnDeviceStop.Name = "btnDeviceStop"
        Me.btnDeviceStop.SendStartCurrentMeasurementEvent = False
        Me.btnDeviceStop.Size = New System.Drawing.Size(60, 60)
        Me.btnDeviceStop.Tag = "btnDeviceStop"
        Me.btnDeviceStop.Text = "OFF"
        Me.btnDeviceStop.UserActiveImage = Nothing
        Me.btnDeviceStop.UserDisableImage = Nothing
        Me.btnDeviceStop.UserPassivImage = Nothing
        '
        'btnZoneStart
        '
        Me.btnZoneStart.ButtonType = Sellator.SellatorButton.eButtonType.btStart
        Me.btnZoneStart.Checked = False
        Me.btnZoneStart.ClickDelay = 1
        Me.btnZoneStart.DesignTimeVisible = CType(0, Short)
        Me.btnZoneStart.DesktopCompatible = CType(0, Short)
        Me.btnZoneStart.Enabled = False
        Me.btnZoneStart.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnZoneStart.Location = New System.Drawing.Point(3, 19)
        Me.btnZoneStart.Name = "btnZoneStart"
        Me.btnZoneStart.SendStartCurrentMeasurementEvent = True
        Me.btnZoneStart.Size = New System.Drawing.Size(60, 60)
        Me.btnZoneStart.Tag = ""
        Me.btnZoneStart.Text = "ON"
        Me.btnZoneStart.UserActiveImage = Nothing
        Me.btnZoneStart.UserDisableImage = Nothing
        Me.btnZoneStart.UserPassivImage = Nothing
        '
        'panRightDiag
        '
        Me.panRightDiag.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panRightDiag.Controls.Add(Me.Label3SecOffDiag)
        Me.panRightDiag.Controls.Add(Me.btnDiagStop)
        Me.panRightDiag.Controls.Add(Me.Label4)
        Me.panRightDiag.Controls.Add(Me.labDiagStop)
        Me.panRightDiag.Controls.Add(Me.btnDiagStart)
        Me.panRightDiag.Location = New System.Drawing.Point(939, 344)
        Me.panRightDiag.Name = "panRightDiag"
        Me.panRightDiag.Size = New System.Drawing.Size(66, 192)
        Me.panRightDiag.Visible = False
        '
        'Label3SecOffDiag
        '
        Me.Label3SecOffDiag.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Label3SecOffDiag.ForeColor = System.Drawing.Color.White
        Me.Label3SecOffDiag.Location = New System.Drawing.Point(3, 176)
        Me.Label3SecOffDiag.Name = "Label3SecOffDiag"
        Me.Label3SecOffDiag.Size = New System.Drawing.Size(60, 16)
        Me.Label3SecOffDiag.Text = "3 sec."
        Me.Label3SecOffDiag.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDiagStop
        '
        Me.btnDiagStop.ButtonType = Sellator.SellatorButton.eButtonType.btStop
        Me.btnDiagStop.Checked = False
        Me.btnDiagStop.ClickDelay = 0
        Me.btnDiagStop.DesignTimeVisible = CType(0, Short)
        Me.btnDiagStop.DesktopCompatible = CType(0, Short)
        Me.btnDiagStop.Enabled = False
        Me.btnDiagStop.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDiagStop.Location = New System.Drawing.Point(3, 117)
        Me.btnDiagStop.Name = "btnDiagStop"
        Me.btnDiagStop.SendStartCurrentMeasurementEvent = False
        Me.btnDiagStop.Size = New System.Drawing.Size(60, 60)
        Me.btnDiagStop.Tag = ""
        Me.btnDiagStop.Text = "Stop"
        Me.btnDiagStop.UserActiveImage = Nothing
        Me.btnDiagStop.UserDisableImage = Nothing
        Me.btnDiagStop.UserPassivImage = Nothing
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(3, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.Tag = ""
        Me.Label4.Text = "DIAG"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labDiagStop
        '
        Me.labDiagStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labDiagStop.ForeColor = System.Drawing.Color.White
        Me.labDiagStop.Location = New System.Drawing.Point(3, 102)
        Me.labDiagStop.Name = "labDiagStop"
        Me.labDiagStop.Size = New System.Drawing.Size(60, 16)
        Me.labDiagStop.Tag = ""
        Me.labDiagStop.Text = "DIAG"
        Me.labDiagStop.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDiagStart
        '
        Me.btnDiagStart.ButtonType = Sellator.SellatorButton.eButtonType.btStart
        Me.btnDiagStart.Checked = False
        Me.btnDiagStart.ClickDelay = 0
        Me.btnDiagStart.DesignTimeVisible = CType(0, Short)
        Me.btnDiagStart.DesktopCompatible = CType(0, Short)
        Me.btnDiagStart.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnDiagStart.Location = New System.Drawing.Point(3, 19)
        Me.btnDiagStart.Name = "btnDiagStart"
        Me.btnDiagStart.SendStartCurrentMeasurementEvent = False
        Me.btnDiagStart.Size = New System.Drawing.Size(60, 60)
        Me.btnDiagStart.Tag = ""
        Me.btnDiagStart.Text = "Start"
        Me.btnDiagStart.UserActiveImage = Nothing
        Me.btnDiagStart.UserDisableImage = Nothing
        Me.btnDiagStart.UserPassivImage = Nothing
        '
        'panBoostReduction
        '
        Me.panBoostReduction.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panBoostReduction.Controls.Add(Me.btnBoost)
        Me.panBoostReduction.Controls.Add(Me.btnReduction)
        Me.panBoostReduction.Controls.Add(Me.labReductionTimer)
        Me.panBoostReduction.Controls.Add(Me.labBoostTimer)
        Me.panBoostReduction.Location = New System.Drawing.Point(743, 369)
        Me.panBoostReduction.Name = "panBoostReduction"
        Me.panBoostReduction.Size = New System.Drawing.Size(66, 192)
        '
        'btnBoost
        '
        Me.btnBoost.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBoost.ButtonType = Sellator.SellatorButton.eButtonType.btBoost
        Me.btnBoost.Checked = False
        Me.btnBoost.ClickDelay = 0
        Me.btnBoost.DesignTimeVisible = CType(0, Short)
        Me.btnBoost.DesktopCompatible = CType(0, Short)
        Me.btnBoost.Enabled = False
        Me.btnBoost.Location = New System.Drawing.Point(3, 26)
        Me.btnBoost.Name = "btnBoost"
        Me.btnBoost.SendStartCurrentMeasurementEvent = False
        Me.btnBoost.Size = New System.Drawing.Size(60, 60)
        Me.btnBoost.UserActiveImage = Nothing
        Me.btnBoost.UserDisableImage = Nothing
        Me.btnBoost.UserPassivImage = Nothing
        '
        'btnReduction
        '
        Me.btnReduction.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnReduction.ButtonType = Sellator.SellatorButton.eButtonType.btReduction
        Me.btnReduction.Checked = False
        Me.btnReduction.ClickDelay = 0
        Me.btnReduction.DesignTimeVisible = CType(0, Short)
        Me.btnReduction.DesktopCompatible = CType(0, Short)
        Me.btnReduction.Enabled = False
        Me.btnReduction.Location = New System.Drawing.Point(3, 109)
        Me.btnReduction.Name = "btnReduction"
        Me.btnReduction.SendStartCurrentMeasurementEvent = False
        Me.btnReduction.Size = New System.Drawing.Size(60, 60)
        Me.btnReduction.UserActiveImage = Nothing
        Me.btnReduction.UserDisableImage = Nothing
        Me.btnReduction.UserPassivImage = Nothing
        '
        'panCommonInfo
        '
        Me.panCommonInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCommonInfo.Controls.Add(Me.picRSxxxDebug0)
        Me.panCommonInfo.Controls.Add(Me.picOPCUA)
        Me.panCommonInfo.Controls.Add(Me.labLevelInfo)
        Me.panCommonInfo.Controls.Add(Me.labLevel)
        Me.panCommonInfo.Controls.Add(Me.labSWVersion)
        Me.panCommonInfo.Controls.Add(Me.picRSxxxReceive)
        Me.panCommonInfo.Controls.Add(Me.picRSxxxSend)
        Me.panCommonInfo.Location = New System.Drawing.Point(5, 414)
        Me.panCommonInfo.Name = "panCommonInfo"
        Me.panCommonInfo.Size = New System.Drawing.Size(130, 71)
        '
        'picRSxxxDebug0
        '
        Me.picRSxxxDebug0.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picRSxxxDebug0.Image = CType(resources.GetObject("picRSxxxDebug0.Image"), System.Drawing.Image)
        Me.picRSxxxDebug0.Location = New System.Drawing.Point(84, 6)
        Me.picRSxxxDebug0.Name = "picRSxxxDebug0"
        Me.picRSxxxDebug0.Size = New System.Drawing.Size(11, 11)
        Me.picRSxxxDebug0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picRSxxxDebug0.TabStop = False
        Me.picRSxxxDebug0.Visible = False
        '
        'picOPCUA
        '
        Me.picOPCUA.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picOPCUA.Image = CType(resources.GetObject("picOPCUA.Image"), System.Drawing.Image)
        Me.picOPCUA.Location = New System.Drawing.Point(95, 6)
        Me.picOPCUA.Name = "picOPCUA"
        Me.picOPCUA.Size = New System.Drawing.Size(11, 11)
        Me.picOPCUA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picOPCUA.TabStop = False
        Me.picOPCUA.Visible = False
        '
        'picRSxxxReceive
        '
        Me.picRSxxxReceive.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picRSxxxReceive.Image = CType(resources.GetObject("picRSxxxReceive.Image"), System.Drawing.Image)
        Me.picRSxxxReceive.Location = New System.Drawing.Point(106, 6)
        Me.picRSxxxReceive.Name = "picRSxxxReceive"
        Me.picRSxxxReceive.Size = New System.Drawing.Size(11, 11)
        Me.picRSxxxReceive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picRSxxxReceive.TabStop = False
        Me.picRSxxxReceive.Visible = False
        '
        'picRSxxxSend
        '
        Me.picRSxxxSend.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picRSxxxSend.Image = CType(resources.GetObject("picRSxxxSend.Image"), System.Drawing.Image)
        Me.picRSxxxSend.Location = New System.Drawing.Point(118, 6)
        Me.picRSxxxSend.Name = "picRSxxxSend"
        Me.picRSxxxSend.Size = New System.Drawing.Size(11, 11)
        Me.picRSxxxSend.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picRSxxxSend.TabStop = False
        Me.picRSxxxSend.Visible = False
        '
        'panLeftNVS
        '
        Me.panLeftNVS.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panLeftNVS.Controls.Add(Me.labNVSPostPressure)
        Me.panLeftNVS.Controls.Add(Me.labNVSCycleStart)
        Me.panLeftNVS.Controls.Add(Me.labNVSStatus)
        Me.panLeftNVS.Controls.Add(Me.labNVSStatusText)
        Me.panLeftNVS.Controls.Add(Me.btnNVSAcknowledge)
        Me.panLeftNVS.Controls.Add(Me.btnNVSManual)
        Me.panLeftNVS.Location = New System.Drawing.Point(714, 238)
        Me.panLeftNVS.Name = "panLeftNVS"
        Me.panLeftNVS.Size = New System.Drawing.Size(130, 240)
        '
        'labNVSPostPressure
        '
        Me.labNVSPostPressure.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labNVSPostPressure.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labNVSPostPressure.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSPostPressure.ForeColor = System.Drawing.Color.White
        Me.labNVSPostPressure.Location = New System.Drawing.Point(2, 206)
        Me.labNVSPostPressure.Name = "labNVSPostPressure"
        Me.labNVSPostPressure.Size = New System.Drawing.Size(127, 16)
        Me.labNVSPostPressure.Tag = ""
        Me.labNVSPostPressure.Text = "Nachdruck"
        '
        'labNVSCycleStart
        '
        Me.labNVSCycleStart.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labNVSCycleStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labNVSCycleStart.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSCycleStart.ForeColor = System.Drawing.Color.White
        Me.labNVSCycleStart.Location = New System.Drawing.Point(2, 190)
        Me.labNVSCycleStart.Name = "labNVSCycleStart"
        Me.labNVSCycleStart.Size = New System.Drawing.Size(123, 16)
        Me.labNVSCycleStart.Tag = "labNVSCycleStart"
        Me.labNVSCycleStart.Text = "Einspritzbeginn"
        '
        'labNVSStatus
        '
        Me.labNVSStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labNVSStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labNVSStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSStatus.ForeColor = System.Drawing.Color.White
        Me.labNVSStatus.Location = New System.Drawing.Point(3, 174)
        Me.labNVSStatus.Name = "labNVSStatus"
        Me.labNVSStatus.Size = New System.Drawing.Size(127, 16)
        Me.labNVSStatus.Tag = ""
        Me.labNVSStatus.Text = "Verbunden"
        '
        'labNVSStatusText
        '
        Me.labNVSStatusText.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labNVSStatusText.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labNVSStatusText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
        Me.labNVSStatusText.ForeColor = System.Drawing.Color.White
        Me.labNVSStatusText.Location = New System.Drawing.Point(3, 158)
        Me.labNVSStatusText.Name = "labNVSStatusText"
        Me.labNVSStatusText.Size = New System.Drawing.Size(123, 16)
        Me.labNVSStatusText.Tag = "labNVSStatusText"
        Me.labNVSStatusText.Text = "NVS Status:"
        '
        'btnNVSAcknowledge
        '
        Me.btnNVSAcknowledge.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnNVSAcknowledge.Checked = False
        Me.btnNVSAcknowledge.ClickDelay = 0
        Me.btnNVSAcknowledge.DesignTimeVisible = CType(0, Short)
        Me.btnNVSAcknowledge.DesktopCompatible = CType(0, Short)
        Me.btnNVSAcknowledge.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNVSAcknowledge.Location = New System.Drawing.Point(2, 103)
        Me.btnNVSAcknowledge.Name = "btnNVSAcknowledge"
        Me.btnNVSAcknowledge.SendStartCurrentMeasurementEvent = False
        Me.btnNVSAcknowledge.Size = New System.Drawing.Size(125, 48)
        Me.btnNVSAcknowledge.Tag = "btnNVSAcknowledge "
        Me.btnNVSAcknowledge.Text = "Quittieren"
        Me.btnNVSAcknowledge.UserActiveImage = Nothing
        Me.btnNVSAcknowledge.UserDisableImage = Nothing
        Me.btnNVSAcknowledge.UserPassivImage = Nothing
        '
        'btnNVSManual
        '
        Me.btnNVSManual.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnNVSManual.Checked = False
        Me.btnNVSManual.ClickDelay = 0
        Me.btnNVSManual.DesignTimeVisible = CType(0, Short)
        Me.btnNVSManual.DesktopCompatible = CType(0, Short)
        Me.btnNVSManual.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNVSManual.Location = New System.Drawing.Point(3, 48)
        Me.btnNVSManual.Name = "btnNVSManual"
        Me.btnNVSManual.SendStartCurrentMeasurementEvent = False
        Me.btnNVSManual.Size = New System.Drawing.Size(125, 48)
        Me.btnNVSManual.Tag = "btnNVSManual"
        Me.btnNVSManual.Text = "Manuell"
        Me.btnNVSManual.UserActiveImage = Nothing
        Me.btnNVSManual.UserDisableImage = Nothing
        Me.btnNVSManual.UserPassivImage = Nothing
        '
        'PanelLeftDMS
        '
        Me.PanelLeftDMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.PanelLeftDMS.Controls.Add(Me.labDMSVersion)
        Me.PanelLeftDMS.Controls.Add(Me.btnDMSExport)
        Me.PanelLeftDMS.Controls.Add(Me.btnDMSSelect)
        Me.PanelLeftDMS.Controls.Add(Me.btnDMSback)
        Me.PanelLeftDMS.Location = New System.Drawing.Point(894, 112)
        Me.PanelLeftDMS.Name = "PanelLeftDMS"
        Me.PanelLeftDMS.Size = New System.Drawing.Size(130, 230)
        '
        'labDMSVersion
        '
        Me.labDMSVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labDMSVersion.ForeColor = System.Drawing.Color.White
        Me.labDMSVersion.Location = New System.Drawing.Point(5, 207)
        Me.labDMSVersion.Name = "labDMSVersion"
        Me.labDMSVersion.Size = New System.Drawing.Size(123, 16)
        Me.labDMSVersion.Tag = "labDMSVersion"
        Me.labDMSVersion.Text = "Version:"
        '
        'btnDMSExport
        '
        Me.btnDMSExport.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMSExport.Checked = False
        Me.btnDMSExport.ClickDelay = 0
        Me.btnDMSExport.DesignTimeVisible = CType(0, Short)
        Me.btnDMSExport.DesktopCompatible = CType(0, Short)
        Me.btnDMSExport.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMSExport.Location = New System.Drawing.Point(1, 56)
        Me.btnDMSExport.Name = "btnDMSExport"
        Me.btnDMSExport.SendStartCurrentMeasurementEvent = False
        Me.btnDMSExport.Size = New System.Drawing.Size(125, 48)
        Me.btnDMSExport.Tag = ""
        Me.btnDMSExport.Text = "Export"
        Me.btnDMSExport.UserActiveImage = Nothing
        Me.btnDMSExport.UserDisableImage = Nothing
        Me.btnDMSExport.UserPassivImage = Nothing
        '
        'btnDMSSelect
        '
        Me.btnDMSSelect.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMSSelect.Checked = False
        Me.btnDMSSelect.ClickDelay = 0
        Me.btnDMSSelect.DesignTimeVisible = CType(0, Short)
        Me.btnDMSSelect.DesktopCompatible = CType(0, Short)
        Me.btnDMSSelect.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMSSelect.Location = New System.Drawing.Point(2, 154)
        Me.btnDMSSelect.Name = "btnDMSSelect"
        Me.btnDMSSelect.SendStartCurrentMeasurementEvent = False
        Me.btnDMSSelect.Size = New System.Drawing.Size(125, 48)
        Me.btnDMSSelect.Tag = "btnDMSSettings"
        Me.btnDMSSelect.Text = "Einstellungen"
        Me.btnDMSSelect.UserActiveImage = Nothing
        Me.btnDMSSelect.UserDisableImage = Nothing
        Me.btnDMSSelect.UserPassivImage = Nothing
        Me.btnDMSSelect.Visible = False
        '
        'btnDMSback
        '
        Me.btnDMSback.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMSback.Checked = False
        Me.btnDMSback.ClickDelay = 0
        Me.btnDMSback.DesignTimeVisible = CType(0, Short)
        Me.btnDMSback.DesktopCompatible = CType(0, Short)
        Me.btnDMSback.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMSback.Location = New System.Drawing.Point(2, 104)
        Me.btnDMSback.Name = "btnDMSback"
        Me.btnDMSback.SendStartCurrentMeasurementEvent = False
        Me.btnDMSback.Size = New System.Drawing.Size(125, 48)
        Me.btnDMSback.Tag = "btnDMSback"
        Me.btnDMSback.Text = "Zurück"
        Me.btnDMSback.UserActiveImage = Nothing
        Me.btnDMSback.UserDisableImage = Nothing
        Me.btnDMSback.UserPassivImage = Nothing
        '
        'btnSelect
        '
        Me.btnSelect.ButtonType = Sellator.SellatorButton.eButtonType.btSelect
        Me.btnSelect.Checked = False
        Me.btnSelect.ClickDelay = 0
        Me.btnSelect.DesignTimeVisible = CType(0, Short)
        Me.btnSelect.DesktopCompatible = CType(0, Short)
        Me.btnSelect.Location = New System.Drawing.Point(4, 111)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.SendStartCurrentMeasurementEvent = False
        Me.btnSelect.Size = New System.Drawing.Size(125, 48)
        Me.btnSelect.UserActiveImage = Nothing
        Me.btnSelect.UserDisableImage = Nothing
        Me.btnSelect.UserPassivImage = Nothing
        '
        'SellatorStatusbar
        '
        Me.SellatorStatusbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SellatorStatusbar.Location = New System.Drawing.Point(0, 0)
        Me.SellatorStatusbar.Name = "SellatorStatusbar"
        Me.SellatorStatusbar.Size = New System.Drawing.Size(1024, 35)
        '
        'btnDisplayRight
        '
        Me.btnDisplayRight.ButtonType = Sellator.SellatorButton.eButtonType.btRight
        Me.btnDisplayRight.Checked = False
        Me.btnDisplayRight.ClickDelay = 0
        Me.btnDisplayRight.DesignTimeVisible = CType(0, Short)
        Me.btnDisplayRight.DesktopCompatible = CType(0, Short)
        Me.btnDisplayRight.Location = New System.Drawing.Point(68, 49)
        Me.btnDisplayRight.Name = "btnDisplayRight"
        Me.btnDisplayRight.SendStartCurrentMeasurementEvent = False
        Me.btnDisplayRight.Size = New System.Drawing.Size(60, 60)
        Me.btnDisplayRight.UserActiveImage = Nothing
        Me.btnDisplayRight.UserDisableImage = Nothing
        Me.btnDisplayRight.UserPassivImage = Nothing
        '
        'btnDisplayLeft
        '
        Me.btnDisplayLeft.ButtonType = Sellator.SellatorButton.eButtonType.btLeft
        Me.btnDisplayLeft.Checked = False
        Me.btnDisplayLeft.ClickDelay = 0
        Me.btnDisplayLeft.DesignTimeVisible = CType(0, Short)
        Me.btnDisplayLeft.DesktopCompatible = CType(0, Short)
        Me.btnDisplayLeft.Location = New System.Drawing.Point(5, 49)
        Me.btnDisplayLeft.Name = "btnDisplayLeft"
        Me.btnDisplayLeft.SendStartCurrentMeasurementEvent = False
        Me.btnDisplayLeft.Size = New System.Drawing.Size(60, 60)
        Me.btnDisplayLeft.UserActiveImage = Nothing
        Me.btnDisplayLeft.UserDisableImage = Nothing
        Me.btnDisplayLeft.UserPassivImage = Nothing
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.ButtonType = Sellator.SellatorButton.eButtonType.btHelp
        Me.btnHelp.Checked = False
        Me.btnHelp.ClickDelay = 0
        Me.btnHelp.DesignTimeVisible = CType(0, Short)
        Me.btnHelp.DesktopCompatible = CType(0, Short)
        Me.btnHelp.Location = New System.Drawing.Point(1195, 218)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.SendStartCurrentMeasurementEvent = False
        Me.btnHelp.Size = New System.Drawing.Size(60, 60)
        Me.btnHelp.UserActiveImage = Nothing
        Me.btnHelp.UserDisableImage = Nothing
        Me.btnHelp.UserPassivImage = Nothing
        Me.btnHelp.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1032, 579)
        Me.ControlBox = False
        Me.Controls.Add(Me.panLeftTempWriter)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.PanelLeftDMS)
        Me.Controls.Add(Me.panLeftNVS)
        Me.Controls.Add(Me.panCommonInfo)
        Me.Controls.Add(Me.panBoostReduction)
        Me.Controls.Add(Me.btnExtraDebug)
        Me.Controls.Add(Me.panRightDiag)
        Me.Controls.Add(Me.panRightDefault)
        Me.Controls.Add(Me.panLeftDiag)
        Me.Controls.Add(Me.SellatorStatusbar)
        Me.Controls.Add(Me.panLeftDefault)
        Me.Controls.Add(Me.btnDisplayRight)
        Me.Controls.Add(Me.btnDisplayLeft)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.panMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.panLeftTempWriter.ResumeLayout(False)
        Me.panLeftDefault.ResumeLayout(False)
        Me.panLeftDiag.ResumeLayout(False)
        Me.panBackgroundDiag.ResumeLayout(False)
        Me.panRightDefault.ResumeLayout(False)
        Me.panRightDiag.ResumeLayout(False)
        Me.panBoostReduction.ResumeLayout(False)
        Me.panCommonInfo.ResumeLayout(False)
        Me.panLeftNVS.ResumeLayout(False)
        Me.PanelLeftDMS.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
