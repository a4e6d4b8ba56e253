<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolSettings
    Inherits Sellator.SellatorForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HeaderToolSetting = New Sellator.SellatorHeader
        Me.panCommon = New System.Windows.Forms.Panel
        Me.labPowerLimitUnit = New Sellator.SellatorLabel
        Me.txtStartupPowerLimitation = New Sellator.SellatorInputLabel
        Me.labStartupPowerLimit = New Sellator.SellatorLabel
        Me.Label9 = New Sellator.SellatorLabel
        Me.btnNVS = New Sellator.SellatorButton
        Me.btnDMS = New Sellator.SellatorButton
        Me.Label7 = New Sellator.SellatorLabel
        Me.SellatorLine1 = New Sellator.SellatorLine
        Me.Label6 = New Sellator.SellatorLabel
        Me.cmbHeatupType = New Sellator.SellatorComboBox
        Me.txtZoneCount = New Sellator.SellatorInputLabel
        Me.labZoneCount = New Sellator.SellatorLabel
        Me.labStartupTime = New Sellator.SellatorLabel
        Me.Label16 = New Sellator.SellatorLabel
        Me.txtStartupTime = New Sellator.SellatorInputLabel
        Me.Label1_Degree = New Sellator.SellatorLabel
        Me.txtMinTemp = New Sellator.SellatorInputLabel
        Me.labMaxTemp = New Sellator.SellatorLabel
        Me.Label14_Degree = New Sellator.SellatorLabel
        Me.labMinTemp = New Sellator.SellatorLabel
        Me.txtMaxTemp = New Sellator.SellatorInputLabel
        Me.labHeatSync = New Sellator.SellatorLabel
        Me.labRfID = New Sellator.SellatorLabel
        Me.labIndoorDegrees_Degree = New Sellator.SellatorLabel
        Me.txtIndoorTemp = New Sellator.SellatorInputLabel
        Me.labIndoorTemp = New Sellator.SellatorLabel
        Me.txtContactPerson = New Sellator.SellatorInputLabel
        Me.txtMaterial = New Sellator.SellatorInputLabel
        Me.txtComment = New Sellator.SellatorInputLabel
        Me.labContactPerson = New Sellator.SellatorLabel
        Me.labMaterial = New Sellator.SellatorLabel
        Me.labComment = New Sellator.SellatorLabel
        Me.Label8 = New Sellator.SellatorLabel
        Me.txtBoostTime = New Sellator.SellatorInputLabel
        Me.labBoostTime = New Sellator.SellatorLabel
        Me.Label4 = New Sellator.SellatorLabel
        Me.txtReductionTime = New Sellator.SellatorInputLabel
        Me.labReductionTime = New Sellator.SellatorLabel
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.btnPageLeft = New Sellator.SellatorButton
        Me.btnPageRight = New Sellator.SellatorButton
        Me.btnHelp = New Sellator.SellatorButton
        Me.panExtented = New System.Windows.Forms.Panel
        Me.btnDeleteRFID = New Sellator.SellatorButton
        Me.txtRFID_ReadOnly = New Sellator.SellatorLabel
        Me.Label13 = New Sellator.SellatorLabel
        Me.txtSGMReadyTime = New Sellator.SellatorInputLabel
        Me.labSGMReadyTime = New Sellator.SellatorLabel
        Me.Label11 = New Sellator.SellatorLabel
        Me.txtHeatThroughingTime = New Sellator.SellatorInputLabel
        Me.labHeatThroughingTime = New Sellator.SellatorLabel
        Me.btnResetZonesToDefaults = New Sellator.SellatorButton
        Me.cmdPictureDialog = New Sellator.SellatorButton
        Me.Label2 = New Sellator.SellatorLabel
        Me.Label5 = New Sellator.SellatorLabel
        Me.txtSwitchOffTime = New Sellator.SellatorInputLabel
        Me.labRateLevelBorder = New Sellator.SellatorLabel
        Me.labSwitchOffTime = New Sellator.SellatorLabel
        Me.txtRateLevelBorder = New Sellator.SellatorInputLabel
        Me.Label3 = New Sellator.SellatorLabel
        Me.txtHeatCurrentAlarmBand = New Sellator.SellatorInputLabel
        Me.labHeatCurrentAlarmBand = New Sellator.SellatorLabel
        Me.labAutoAdaption = New Sellator.SellatorLabel
        Me.chkAutoAdaption = New Sellator.SellatorCheckBox
        Me.Label12_Degree = New Sellator.SellatorLabel
        Me.Label10_Degree = New Sellator.SellatorLabel
        Me.txtTempLowerLevel = New Sellator.SellatorInputLabel
        Me.labTempUpperLevel = New Sellator.SellatorLabel
        Me.labTempLowerLevel = New Sellator.SellatorLabel
        Me.txtTempUpperLevel = New Sellator.SellatorInputLabel
        Me.panComments = New System.Windows.Forms.Panel
        Me.panExtentedNVS = New System.Windows.Forms.Panel
        Me.panCommon.SuspendLayout()
        Me.panExtented.SuspendLayout()
        Me.panComments.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderToolSetting
        '
        Me.HeaderToolSetting.GroupText = ""
        Me.HeaderToolSetting.Location = New System.Drawing.Point(3, 3)
        Me.HeaderToolSetting.Name = "HeaderToolSetting"
        Me.HeaderToolSetting.Size = New System.Drawing.Size(2093, 35)
        Me.HeaderToolSetting.TabIndex = 9
        Me.HeaderToolSetting.Tag = "HeaderToolSetting"
        Me.HeaderToolSetting.Text = "Grundeinstellungen Werkzeug "
        '
        'panCommon
        '
        Me.panCommon.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCommon.Controls.Add(Me.labPowerLimitUnit)
        Me.panCommon.Controls.Add(Me.txtStartupPowerLimitation)
        Me.panCommon.Controls.Add(Me.labStartupPowerLimit)
        Me.panCommon.Controls.Add(Me.Label9)
        Me.panCommon.Controls.Add(Me.btnNVS)
        Me.panCommon.Controls.Add(Me.btnDMS)
        Me.panCommon.Controls.Add(Me.Label7)
        Me.panCommon.Controls.Add(Me.SellatorLine1)
        Me.panCommon.Controls.Add(Me.Label6)
        Me.panCommon.Controls.Add(Me.cmbHeatupType)
        Me.panCommon.Controls.Add(Me.txtZoneCount)
        Me.panCommon.Controls.Add(Me.labZoneCount)
        Me.panCommon.Controls.Add(Me.labStartupTime)
        Me.panCommon.Controls.Add(Me.Label16)
        Me.panCommon.Controls.Add(Me.txtStartupTime)
        Me.panCommon.Controls.Add(Me.Label1_Degree)
        Me.panCommon.Controls.Add(Me.txtMinTemp)
        Me.panCommon.Controls.Add(Me.labMaxTemp)
        Me.panCommon.Controls.Add(Me.Label14_Degree)
        Me.panCommon.Controls.Add(Me.labMinTemp)
        Me.panCommon.Controls.Add(Me.txtMaxTemp)
        Me.panCommon.Controls.Add(Me.labHeatSync)
        Me.panCommon.Location = New System.Drawing.Point(3, 62)
        Me.panCommon.Name = "panCommon"
        Me.panCommon.Size = New System.Drawing.Size(680, 299)
        '
        'labPowerLimitUnit
        '
        Me.labPowerLimitUnit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labPowerLimitUnit.ForeColor = System.Drawing.Color.White
        Me.labPowerLimitUnit.Location = New System.Drawing.Point(245, 117)
        Me.labPowerLimitUnit.Name = "labPowerLimitUnit"
        Me.labPowerLimitUnit.Size = New System.Drawing.Size(42, 24)
        Me.labPowerLimitUnit.Text = "%"
        '
        'txtStartupPowerLimitation
        '
        Me.txtStartupPowerLimitation.hasFocus = False
        Me.txtStartupPowerLimitation.isPasswortLabel = False
        Me.txtStartupPowerLimitation.Location = New System.Drawing.Point(190, 116)
        Me.txtStartupPowerLimitation.Name = "txtStartupPowerLimitation"
        Me.txtStartupPowerLimitation.RangeMax = 0
        Me.txtStartupPowerLimitation.RangeMin = 0
        Me.txtStartupPowerLimitation.Size = New System.Drawing.Size(48, 24)
        Me.txtStartupPowerLimitation.TabIndex = 1
        Me.txtStartupPowerLimitation.Text = "0"
        Me.txtStartupPowerLimitation.Value = 0
        Me.txtStartupPowerLimitation.ZeroAlias = ""
        '
        'labStartupPowerLimit
        '
        Me.labStartupPowerLimit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labStartupPowerLimit.ForeColor = System.Drawing.Color.White
        Me.labStartupPowerLimit.Location = New System.Drawing.Point(6, 118)
        Me.labStartupPowerLimit.Name = "labStartupPowerLimit"
        Me.labStartupPowerLimit.Size = New System.Drawing.Size(179, 24)
        Me.labStartupPowerLimit.Tag = "labStartupPowerLimit"
        Me.labStartupPowerLimit.Text = "Anfahrbegrenzung:"
        Me.labStartupPowerLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(75, 262)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(311, 34)
        Me.Label9.Tag = "labNVS"
        Me.Label9.Text = "Nadelverschluss"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnNVS
        '
        Me.btnNVS.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnNVS.Checked = False
        Me.btnNVS.ClickDelay = 0
        Me.btnNVS.DesignTimeVisible = 0
        Me.btnNVS.DesktopCompatible = 0
        Me.btnNVS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNVS.Location = New System.Drawing.Point(392, 248)
        Me.btnNVS.Name = "btnNVS"
        Me.btnNVS.SendStartCurrentMeasurementEvent = False
        Me.btnNVS.Size = New System.Drawing.Size(125, 48)
        Me.btnNVS.TabIndex = 4
        Me.btnNVS.Tag = "labSettings"
        Me.btnNVS.Text = "Einstellungen"
        Me.btnNVS.UserActiveImage = Nothing
        Me.btnNVS.UserDisableImage = Nothing
        Me.btnNVS.UserPassivImage = Nothing
        '
        'btnDMS
        '
        Me.btnDMS.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDMS.Checked = False
        Me.btnDMS.ClickDelay = 0
        Me.btnDMS.DesignTimeVisible = 0
        Me.btnDMS.DesktopCompatible = 0
        Me.btnDMS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDMS.Location = New System.Drawing.Point(392, 201)
        Me.btnDMS.Name = "btnDMS"
        Me.btnDMS.SendStartCurrentMeasurementEvent = False
        Me.btnDMS.Size = New System.Drawing.Size(125, 48)
        Me.btnDMS.TabIndex = 5
        Me.btnDMS.Tag = "labSettings"
        Me.btnDMS.Text = "Einstellungen"
        Me.btnDMS.UserActiveImage = Nothing
        Me.btnDMS.UserDisableImage = Nothing
        Me.btnDMS.UserPassivImage = Nothing
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(6, 213)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(380, 34)
        Me.Label7.Tag = "labDMS"
        Me.Label7.Text = "Druckmess-System"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SellatorLine1
        '
        Me.SellatorLine1.BackColor = System.Drawing.Color.White
        Me.SellatorLine1.ForeColor = System.Drawing.Color.White
        Me.SellatorLine1.Location = New System.Drawing.Point(0, 189)
        Me.SellatorLine1.Name = "SellatorLine1"
        Me.SellatorLine1.Size = New System.Drawing.Size(686, 3)
        Me.SellatorLine1.TabIndex = 7
        Me.SellatorLine1.Text = "SellatorLine1"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(72, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(167, 24)
        Me.Label6.Tag = "labHotRunner"
        Me.Label6.Text = "Heißkanal:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbHeatupType
        '
        Me.cmbHeatupType.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbHeatupType.Location = New System.Drawing.Point(206, 147)
        Me.cmbHeatupType.Name = "cmbHeatupType"
        Me.cmbHeatupType.SelectedIndex = -1
        Me.cmbHeatupType.SelectedItem = Nothing
        Me.cmbHeatupType.Size = New System.Drawing.Size(405, 35)
        Me.cmbHeatupType.TabIndex = 9
        Me.cmbHeatupType.Text = "SellatorComboBox1"
        '
        'txtZoneCount
        '
        Me.txtZoneCount.hasFocus = False
        Me.txtZoneCount.isPasswortLabel = False
        Me.txtZoneCount.Location = New System.Drawing.Point(190, 45)
        Me.txtZoneCount.Name = "txtZoneCount"
        Me.txtZoneCount.RangeMax = 0
        Me.txtZoneCount.RangeMin = 0
        Me.txtZoneCount.Size = New System.Drawing.Size(48, 24)
        Me.txtZoneCount.TabIndex = 10
        Me.txtZoneCount.Text = "0"
        Me.txtZoneCount.Value = 0
        Me.txtZoneCount.ZeroAlias = ""
        '
        'labZoneCount
        '
        Me.labZoneCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labZoneCount.ForeColor = System.Drawing.Color.White
        Me.labZoneCount.Location = New System.Drawing.Point(19, 47)
        Me.labZoneCount.Name = "labZoneCount"
        Me.labZoneCount.Size = New System.Drawing.Size(167, 24)
        Me.labZoneCount.Tag = "labZoneCount"
        Me.labZoneCount.Text = "Zonen:"
        Me.labZoneCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labStartupTime
        '
        Me.labStartupTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labStartupTime.ForeColor = System.Drawing.Color.White
        Me.labStartupTime.Location = New System.Drawing.Point(6, 83)
        Me.labStartupTime.Name = "labStartupTime"
        Me.labStartupTime.Size = New System.Drawing.Size(179, 24)
        Me.labStartupTime.Tag = "labStartupTime"
        Me.labStartupTime.Text = "Anfahrzeit:"
        Me.labStartupTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(245, 83)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(42, 24)
        Me.Label16.Text = "min"
        '
        'txtStartupTime
        '
        Me.txtStartupTime.hasFocus = False
        Me.txtStartupTime.isPasswortLabel = False
        Me.txtStartupTime.Location = New System.Drawing.Point(190, 82)
        Me.txtStartupTime.Name = "txtStartupTime"
        Me.txtStartupTime.RangeMax = 0
        Me.txtStartupTime.RangeMin = 0
        Me.txtStartupTime.Size = New System.Drawing.Size(48, 24)
        Me.txtStartupTime.TabIndex = 14
        Me.txtStartupTime.Text = "0"
        Me.txtStartupTime.Value = 0
        Me.txtStartupTime.ZeroAlias = ""
        '
        'Label1_Degree
        '
        Me.Label1_Degree.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1_Degree.ForeColor = System.Drawing.Color.White
        Me.Label1_Degree.Location = New System.Drawing.Point(577, 83)
        Me.Label1_Degree.Name = "Label1_Degree"
        Me.Label1_Degree.Size = New System.Drawing.Size(34, 24)
        Me.Label1_Degree.Text = "°C"
        '
        'txtMinTemp
        '
        Me.txtMinTemp.hasFocus = False
        Me.txtMinTemp.isPasswortLabel = False
        Me.txtMinTemp.Location = New System.Drawing.Point(523, 45)
        Me.txtMinTemp.Name = "txtMinTemp"
        Me.txtMinTemp.RangeMax = 0
        Me.txtMinTemp.RangeMin = 0
        Me.txtMinTemp.Size = New System.Drawing.Size(48, 24)
        Me.txtMinTemp.TabIndex = 16
        Me.txtMinTemp.Text = "0"
        Me.txtMinTemp.Value = 0
        Me.txtMinTemp.ZeroAlias = ""
        '
        'labMaxTemp
        '
        Me.labMaxTemp.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMaxTemp.ForeColor = System.Drawing.Color.White
        Me.labMaxTemp.Location = New System.Drawing.Point(303, 83)
        Me.labMaxTemp.Name = "labMaxTemp"
        Me.labMaxTemp.Size = New System.Drawing.Size(214, 24)
        Me.labMaxTemp.Tag = "labMaxTemp"
        Me.labMaxTemp.Text = "max. Temperatur:"
        Me.labMaxTemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14_Degree
        '
        Me.Label14_Degree.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label14_Degree.ForeColor = System.Drawing.Color.White
        Me.Label14_Degree.Location = New System.Drawing.Point(577, 47)
        Me.Label14_Degree.Name = "Label14_Degree"
        Me.Label14_Degree.Size = New System.Drawing.Size(34, 24)
        Me.Label14_Degree.Text = "°C"
        '
        'labMinTemp
        '
        Me.labMinTemp.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMinTemp.ForeColor = System.Drawing.Color.White
        Me.labMinTemp.Location = New System.Drawing.Point(303, 47)
        Me.labMinTemp.Name = "labMinTemp"
        Me.labMinTemp.Size = New System.Drawing.Size(214, 24)
        Me.labMinTemp.Tag = "labMinTemp"
        Me.labMinTemp.Text = "min. Temperatur:"
        Me.labMinTemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxTemp
        '
        Me.txtMaxTemp.hasFocus = False
        Me.txtMaxTemp.isPasswortLabel = False
        Me.txtMaxTemp.Location = New System.Drawing.Point(523, 82)
        Me.txtMaxTemp.Name = "txtMaxTemp"
        Me.txtMaxTemp.RangeMax = 0
        Me.txtMaxTemp.RangeMin = 0
        Me.txtMaxTemp.Size = New System.Drawing.Size(48, 24)
        Me.txtMaxTemp.TabIndex = 20
        Me.txtMaxTemp.Text = "0"
        Me.txtMaxTemp.Value = 0
        Me.txtMaxTemp.ZeroAlias = ""
        '
        'labHeatSync
        '
        Me.labHeatSync.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHeatSync.ForeColor = System.Drawing.Color.White
        Me.labHeatSync.Location = New System.Drawing.Point(36, 153)
        Me.labHeatSync.Name = "labHeatSync"
        Me.labHeatSync.Size = New System.Drawing.Size(167, 24)
        Me.labHeatSync.Tag = "labHeatupType"
        Me.labHeatSync.Text = "Aufheizart:"
        Me.labHeatSync.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labRfID
        '
        Me.labRfID.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRfID.ForeColor = System.Drawing.Color.White
        Me.labRfID.Location = New System.Drawing.Point(45, 20)
        Me.labRfID.Name = "labRfID"
        Me.labRfID.Size = New System.Drawing.Size(179, 24)
        Me.labRfID.Tag = "labRFID"
        Me.labRfID.Text = "RF-ID:"
        Me.labRfID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labIndoorDegrees_Degree
        '
        Me.labIndoorDegrees_Degree.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labIndoorDegrees_Degree.ForeColor = System.Drawing.Color.White
        Me.labIndoorDegrees_Degree.Location = New System.Drawing.Point(619, 211)
        Me.labIndoorDegrees_Degree.Name = "labIndoorDegrees_Degree"
        Me.labIndoorDegrees_Degree.Size = New System.Drawing.Size(34, 24)
        Me.labIndoorDegrees_Degree.Text = "°C"
        '
        'txtIndoorTemp
        '
        Me.txtIndoorTemp.hasFocus = False
        Me.txtIndoorTemp.isPasswortLabel = False
        Me.txtIndoorTemp.Location = New System.Drawing.Point(563, 207)
        Me.txtIndoorTemp.Name = "txtIndoorTemp"
        Me.txtIndoorTemp.RangeMax = 0
        Me.txtIndoorTemp.RangeMin = 0
        Me.txtIndoorTemp.Size = New System.Drawing.Size(48, 24)
        Me.txtIndoorTemp.TabIndex = 11
        Me.txtIndoorTemp.Text = "0"
        Me.txtIndoorTemp.Value = 0
        Me.txtIndoorTemp.ZeroAlias = ""
        '
        'labIndoorTemp
        '
        Me.labIndoorTemp.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labIndoorTemp.ForeColor = System.Drawing.Color.White
        Me.labIndoorTemp.Location = New System.Drawing.Point(343, 206)
        Me.labIndoorTemp.Name = "labIndoorTemp"
        Me.labIndoorTemp.Size = New System.Drawing.Size(214, 24)
        Me.labIndoorTemp.Tag = ""
        Me.labIndoorTemp.Text = "max. Innenraum Temp.:"
        Me.labIndoorTemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtContactPerson
        '
        Me.txtContactPerson.hasFocus = False
        Me.txtContactPerson.isPasswortLabel = False
        Me.txtContactPerson.Location = New System.Drawing.Point(17, 186)
        Me.txtContactPerson.Name = "txtContactPerson"
        Me.txtContactPerson.RangeMax = 0
        Me.txtContactPerson.RangeMin = 0
        Me.txtContactPerson.Size = New System.Drawing.Size(311, 24)
        Me.txtContactPerson.TabIndex = 0
        Me.txtContactPerson.Text = "0"
        Me.txtContactPerson.Value = 0
        Me.txtContactPerson.ZeroAlias = ""
        '
        'txtMaterial
        '
        Me.txtMaterial.hasFocus = False
        Me.txtMaterial.isPasswortLabel = False
        Me.txtMaterial.Location = New System.Drawing.Point(17, 130)
        Me.txtMaterial.Name = "txtMaterial"
        Me.txtMaterial.RangeMax = 0
        Me.txtMaterial.RangeMin = 0
        Me.txtMaterial.Size = New System.Drawing.Size(311, 24)
        Me.txtMaterial.TabIndex = 2
        Me.txtMaterial.Text = "0"
        Me.txtMaterial.Value = 0
        Me.txtMaterial.ZeroAlias = ""
        '
        'txtComment
        '
        Me.txtComment.hasFocus = False
        Me.txtComment.isPasswortLabel = False
        Me.txtComment.Location = New System.Drawing.Point(17, 71)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.RangeMax = 0
        Me.txtComment.RangeMin = 0
        Me.txtComment.Size = New System.Drawing.Size(311, 24)
        Me.txtComment.TabIndex = 5
        Me.txtComment.Text = "0"
        Me.txtComment.Value = 0
        Me.txtComment.ZeroAlias = ""
        '
        'labContactPerson
        '
        Me.labContactPerson.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labContactPerson.ForeColor = System.Drawing.Color.White
        Me.labContactPerson.Location = New System.Drawing.Point(17, 162)
        Me.labContactPerson.Name = "labContactPerson"
        Me.labContactPerson.Size = New System.Drawing.Size(214, 24)
        Me.labContactPerson.Tag = "labContactPerson"
        Me.labContactPerson.Text = "Ansprechpartner:"
        '
        'labMaterial
        '
        Me.labMaterial.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMaterial.ForeColor = System.Drawing.Color.White
        Me.labMaterial.Location = New System.Drawing.Point(17, 103)
        Me.labMaterial.Name = "labMaterial"
        Me.labMaterial.Size = New System.Drawing.Size(214, 24)
        Me.labMaterial.Tag = "labMaterial"
        Me.labMaterial.Text = "Material:"
        '
        'labComment
        '
        Me.labComment.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labComment.ForeColor = System.Drawing.Color.White
        Me.labComment.Location = New System.Drawing.Point(17, 44)
        Me.labComment.Name = "labComment"
        Me.labComment.Size = New System.Drawing.Size(214, 24)
        Me.labComment.Tag = "labComment"
        Me.labComment.Text = "Anmerkungen:"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(284, 169)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 24)
        Me.Label8.Text = "min"
        '
        'txtBoostTime
        '
        Me.txtBoostTime.hasFocus = False
        Me.txtBoostTime.isPasswortLabel = False
        Me.txtBoostTime.Location = New System.Drawing.Point(230, 169)
        Me.txtBoostTime.Name = "txtBoostTime"
        Me.txtBoostTime.RangeMax = 0
        Me.txtBoostTime.RangeMin = 0
        Me.txtBoostTime.Size = New System.Drawing.Size(48, 24)
        Me.txtBoostTime.TabIndex = 15
        Me.txtBoostTime.Text = "0"
        Me.txtBoostTime.Value = 0
        Me.txtBoostTime.ZeroAlias = ""
        '
        'labBoostTime
        '
        Me.labBoostTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labBoostTime.ForeColor = System.Drawing.Color.White
        Me.labBoostTime.Location = New System.Drawing.Point(13, 169)
        Me.labBoostTime.Name = "labBoostTime"
        Me.labBoostTime.Size = New System.Drawing.Size(214, 24)
        Me.labBoostTime.Tag = "labBoostTime"
        Me.labBoostTime.Text = "max. Boost Zeit:"
        Me.labBoostTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(284, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 24)
        Me.Label4.Text = "min"
        '
        'txtReductionTime
        '
        Me.txtReductionTime.hasFocus = False
        Me.txtReductionTime.isPasswortLabel = False
        Me.txtReductionTime.Location = New System.Drawing.Point(230, 96)
        Me.txtReductionTime.Name = "txtReductionTime"
        Me.txtReductionTime.RangeMax = 0
        Me.txtReductionTime.RangeMin = 0
        Me.txtReductionTime.Size = New System.Drawing.Size(48, 24)
        Me.txtReductionTime.TabIndex = 27
        Me.txtReductionTime.Text = "0"
        Me.txtReductionTime.Value = 0
        Me.txtReductionTime.ZeroAlias = ""
        '
        'labReductionTime
        '
        Me.labReductionTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labReductionTime.ForeColor = System.Drawing.Color.White
        Me.labReductionTime.Location = New System.Drawing.Point(22, 96)
        Me.labReductionTime.Name = "labReductionTime"
        Me.labReductionTime.Size = New System.Drawing.Size(205, 24)
        Me.labReductionTime.Tag = "labReductionTime"
        Me.labReductionTime.Text = "Absenkverzögerung:"
        Me.labReductionTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(617, 332)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.TabIndex = 3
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
        Me.btnExit.Location = New System.Drawing.Point(12, 332)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnPageLeft
        '
        Me.btnPageLeft.ButtonType = Sellator.SellatorButton.eButtonType.btLeft
        Me.btnPageLeft.Checked = False
        Me.btnPageLeft.ClickDelay = 0
        Me.btnPageLeft.DesignTimeVisible = 0
        Me.btnPageLeft.DesktopCompatible = 0
        Me.btnPageLeft.Enabled = False
        Me.btnPageLeft.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.btnPageLeft.Location = New System.Drawing.Point(9, 44)
        Me.btnPageLeft.Name = "btnPageLeft"
        Me.btnPageLeft.SendStartCurrentMeasurementEvent = False
        Me.btnPageLeft.Size = New System.Drawing.Size(60, 60)
        Me.btnPageLeft.TabIndex = 2
        Me.btnPageLeft.UserActiveImage = Nothing
        Me.btnPageLeft.UserDisableImage = Nothing
        Me.btnPageLeft.UserPassivImage = Nothing
        '
        'btnPageRight
        '
        Me.btnPageRight.ButtonType = Sellator.SellatorButton.eButtonType.btRight
        Me.btnPageRight.Checked = False
        Me.btnPageRight.ClickDelay = 0
        Me.btnPageRight.DesignTimeVisible = 0
        Me.btnPageRight.DesktopCompatible = 0
        Me.btnPageRight.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.btnPageRight.Location = New System.Drawing.Point(618, 43)
        Me.btnPageRight.Name = "btnPageRight"
        Me.btnPageRight.SendStartCurrentMeasurementEvent = False
        Me.btnPageRight.Size = New System.Drawing.Size(60, 60)
        Me.btnPageRight.TabIndex = 1
        Me.btnPageRight.UserActiveImage = Nothing
        Me.btnPageRight.UserDisableImage = Nothing
        Me.btnPageRight.UserPassivImage = Nothing
        '
        'btnHelp
        '
        Me.btnHelp.ButtonType = Sellator.SellatorButton.eButtonType.btHelp
        Me.btnHelp.Checked = False
        Me.btnHelp.ClickDelay = 0
        Me.btnHelp.DesignTimeVisible = 0
        Me.btnHelp.DesktopCompatible = 0
        Me.btnHelp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.btnHelp.Location = New System.Drawing.Point(698, 332)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.SendStartCurrentMeasurementEvent = False
        Me.btnHelp.Size = New System.Drawing.Size(60, 60)
        Me.btnHelp.TabIndex = 0
        Me.btnHelp.UserActiveImage = Nothing
        Me.btnHelp.UserDisableImage = Nothing
        Me.btnHelp.UserPassivImage = Nothing
        Me.btnHelp.Visible = False
        '
        'panExtented
        '
        Me.panExtented.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panExtented.Controls.Add(Me.btnDeleteRFID)
        Me.panExtented.Controls.Add(Me.txtRFID_ReadOnly)
        Me.panExtented.Controls.Add(Me.labRfID)
        Me.panExtented.Controls.Add(Me.Label13)
        Me.panExtented.Controls.Add(Me.txtSGMReadyTime)
        Me.panExtented.Controls.Add(Me.labSGMReadyTime)
        Me.panExtented.Controls.Add(Me.Label11)
        Me.panExtented.Controls.Add(Me.txtHeatThroughingTime)
        Me.panExtented.Controls.Add(Me.labHeatThroughingTime)
        Me.panExtented.Controls.Add(Me.labIndoorDegrees_Degree)
        Me.panExtented.Controls.Add(Me.btnResetZonesToDefaults)
        Me.panExtented.Controls.Add(Me.txtIndoorTemp)
        Me.panExtented.Controls.Add(Me.labIndoorTemp)
        Me.panExtented.Controls.Add(Me.cmdPictureDialog)
        Me.panExtented.Controls.Add(Me.Label8)
        Me.panExtented.Controls.Add(Me.txtBoostTime)
        Me.panExtented.Controls.Add(Me.Label2)
        Me.panExtented.Controls.Add(Me.Label5)
        Me.panExtented.Controls.Add(Me.txtSwitchOffTime)
        Me.panExtented.Controls.Add(Me.labRateLevelBorder)
        Me.panExtented.Controls.Add(Me.labSwitchOffTime)
        Me.panExtented.Controls.Add(Me.txtRateLevelBorder)
        Me.panExtented.Controls.Add(Me.Label3)
        Me.panExtented.Controls.Add(Me.txtHeatCurrentAlarmBand)
        Me.panExtented.Controls.Add(Me.labHeatCurrentAlarmBand)
        Me.panExtented.Controls.Add(Me.labBoostTime)
        Me.panExtented.Controls.Add(Me.Label4)
        Me.panExtented.Controls.Add(Me.txtReductionTime)
        Me.panExtented.Controls.Add(Me.labReductionTime)
        Me.panExtented.Controls.Add(Me.labAutoAdaption)
        Me.panExtented.Controls.Add(Me.chkAutoAdaption)
        Me.panExtented.Controls.Add(Me.Label12_Degree)
        Me.panExtented.Controls.Add(Me.Label10_Degree)
        Me.panExtented.Controls.Add(Me.txtTempLowerLevel)
        Me.panExtented.Controls.Add(Me.labTempUpperLevel)
        Me.panExtented.Controls.Add(Me.labTempLowerLevel)
        Me.panExtented.Controls.Add(Me.txtTempUpperLevel)
        Me.panExtented.Location = New System.Drawing.Point(690, 62)
        Me.panExtented.Name = "panExtented"
        Me.panExtented.Size = New System.Drawing.Size(680, 299)
        Me.panExtented.Visible = False
        '
        'btnDeleteRFID
        '
        Me.btnDeleteRFID.ButtonType = Sellator.SellatorButton.eButtonType.btDeleteRFID
        Me.btnDeleteRFID.Checked = False
        Me.btnDeleteRFID.ClickDelay = 0
        Me.btnDeleteRFID.DesignTimeVisible = 0
        Me.btnDeleteRFID.DesktopCompatible = 0
        Me.btnDeleteRFID.Location = New System.Drawing.Point(124, 16)
        Me.btnDeleteRFID.Name = "btnDeleteRFID"
        Me.btnDeleteRFID.SendStartCurrentMeasurementEvent = False
        Me.btnDeleteRFID.Size = New System.Drawing.Size(32, 32)
        Me.btnDeleteRFID.TabIndex = 0
        Me.btnDeleteRFID.UserActiveImage = Nothing
        Me.btnDeleteRFID.UserDisableImage = Nothing
        Me.btnDeleteRFID.UserPassivImage = Nothing
        '
        'txtRFID_ReadOnly
        '
        Me.txtRFID_ReadOnly.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.txtRFID_ReadOnly.ForeColor = System.Drawing.Color.White
        Me.txtRFID_ReadOnly.Location = New System.Drawing.Point(230, 20)
        Me.txtRFID_ReadOnly.Name = "txtRFID_ReadOnly"
        Me.txtRFID_ReadOnly.Size = New System.Drawing.Size(380, 24)
        Me.txtRFID_ReadOnly.Tag = ""
        Me.txtRFID_ReadOnly.Text = "000xxx000yyy RFID..."
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(284, 207)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(42, 24)
        Me.Label13.Text = "min"
        '
        'txtSGMReadyTime
        '
        Me.txtSGMReadyTime.hasFocus = False
        Me.txtSGMReadyTime.isPasswortLabel = False
        Me.txtSGMReadyTime.Location = New System.Drawing.Point(230, 207)
        Me.txtSGMReadyTime.Name = "txtSGMReadyTime"
        Me.txtSGMReadyTime.RangeMax = 0
        Me.txtSGMReadyTime.RangeMin = 0
        Me.txtSGMReadyTime.Size = New System.Drawing.Size(48, 24)
        Me.txtSGMReadyTime.TabIndex = 4
        Me.txtSGMReadyTime.Text = "0"
        Me.txtSGMReadyTime.Value = 0
        Me.txtSGMReadyTime.ZeroAlias = ""
        '
        'labSGMReadyTime
        '
        Me.labSGMReadyTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labSGMReadyTime.ForeColor = System.Drawing.Color.White
        Me.labSGMReadyTime.Location = New System.Drawing.Point(13, 207)
        Me.labSGMReadyTime.Name = "labSGMReadyTime"
        Me.labSGMReadyTime.Size = New System.Drawing.Size(214, 24)
        Me.labSGMReadyTime.Tag = "lab SGMReadyTime"
        Me.labSGMReadyTime.Text = "max. Bereitschaftszeit:"
        Me.labSGMReadyTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(616, 169)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(42, 24)
        Me.Label11.Text = "min"
        '
        'txtHeatThroughingTime
        '
        Me.txtHeatThroughingTime.hasFocus = False
        Me.txtHeatThroughingTime.isPasswortLabel = False
        Me.txtHeatThroughingTime.Location = New System.Drawing.Point(562, 169)
        Me.txtHeatThroughingTime.Name = "txtHeatThroughingTime"
        Me.txtHeatThroughingTime.RangeMax = 0
        Me.txtHeatThroughingTime.RangeMin = 0
        Me.txtHeatThroughingTime.Size = New System.Drawing.Size(48, 24)
        Me.txtHeatThroughingTime.TabIndex = 7
        Me.txtHeatThroughingTime.Text = "0"
        Me.txtHeatThroughingTime.Value = 0
        Me.txtHeatThroughingTime.ZeroAlias = ""
        '
        'labHeatThroughingTime
        '
        Me.labHeatThroughingTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHeatThroughingTime.ForeColor = System.Drawing.Color.White
        Me.labHeatThroughingTime.Location = New System.Drawing.Point(345, 169)
        Me.labHeatThroughingTime.Name = "labHeatThroughingTime"
        Me.labHeatThroughingTime.Size = New System.Drawing.Size(214, 24)
        Me.labHeatThroughingTime.Tag = "labHeatThroughingTime"
        Me.labHeatThroughingTime.Text = "Durchwärmzeit :"
        Me.labHeatThroughingTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnResetZonesToDefaults
        '
        Me.btnResetZonesToDefaults.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnResetZonesToDefaults.Checked = False
        Me.btnResetZonesToDefaults.ClickDelay = 0
        Me.btnResetZonesToDefaults.DesignTimeVisible = 0
        Me.btnResetZonesToDefaults.DesktopCompatible = 0
        Me.btnResetZonesToDefaults.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnResetZonesToDefaults.Location = New System.Drawing.Point(89, 234)
        Me.btnResetZonesToDefaults.Name = "btnResetZonesToDefaults"
        Me.btnResetZonesToDefaults.SendStartCurrentMeasurementEvent = False
        Me.btnResetZonesToDefaults.Size = New System.Drawing.Size(125, 48)
        Me.btnResetZonesToDefaults.TabIndex = 10
        Me.btnResetZonesToDefaults.Tag = "btnResetZonesToDefaults"
        Me.btnResetZonesToDefaults.Text = "Reset Zones"
        Me.btnResetZonesToDefaults.UserActiveImage = Nothing
        Me.btnResetZonesToDefaults.UserDisableImage = Nothing
        Me.btnResetZonesToDefaults.UserPassivImage = Nothing
        '
        'cmdPictureDialog
        '
        Me.cmdPictureDialog.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.cmdPictureDialog.Checked = False
        Me.cmdPictureDialog.ClickDelay = 0
        Me.cmdPictureDialog.DesignTimeVisible = 0
        Me.cmdPictureDialog.DesktopCompatible = 0
        Me.cmdPictureDialog.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular)
        Me.cmdPictureDialog.Location = New System.Drawing.Point(488, 234)
        Me.cmdPictureDialog.Name = "cmdPictureDialog"
        Me.cmdPictureDialog.SendStartCurrentMeasurementEvent = False
        Me.cmdPictureDialog.Size = New System.Drawing.Size(125, 48)
        Me.cmdPictureDialog.TabIndex = 13
        Me.cmdPictureDialog.Tag = "btnPictures"
        Me.cmdPictureDialog.Text = "Bilder"
        Me.cmdPictureDialog.UserActiveImage = Nothing
        Me.cmdPictureDialog.UserDisableImage = Nothing
        Me.cmdPictureDialog.UserPassivImage = Nothing
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(284, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 24)
        Me.Label2.Text = "%"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(284, 131)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 24)
        Me.Label5.Text = "min"
        '
        'txtSwitchOffTime
        '
        Me.txtSwitchOffTime.hasFocus = False
        Me.txtSwitchOffTime.isPasswortLabel = False
        Me.txtSwitchOffTime.Location = New System.Drawing.Point(230, 131)
        Me.txtSwitchOffTime.Name = "txtSwitchOffTime"
        Me.txtSwitchOffTime.RangeMax = 0
        Me.txtSwitchOffTime.RangeMin = 0
        Me.txtSwitchOffTime.Size = New System.Drawing.Size(48, 24)
        Me.txtSwitchOffTime.TabIndex = 18
        Me.txtSwitchOffTime.Text = "0"
        Me.txtSwitchOffTime.Value = 0
        Me.txtSwitchOffTime.ZeroAlias = ""
        '
        'labRateLevelBorder
        '
        Me.labRateLevelBorder.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRateLevelBorder.ForeColor = System.Drawing.Color.White
        Me.labRateLevelBorder.Location = New System.Drawing.Point(12, 58)
        Me.labRateLevelBorder.Name = "labRateLevelBorder"
        Me.labRateLevelBorder.Size = New System.Drawing.Size(214, 24)
        Me.labRateLevelBorder.Tag = "labRateLevelBorder"
        Me.labRateLevelBorder.Text = "Leistungsbegrenzung:"
        Me.labRateLevelBorder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labSwitchOffTime
        '
        Me.labSwitchOffTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labSwitchOffTime.ForeColor = System.Drawing.Color.White
        Me.labSwitchOffTime.Location = New System.Drawing.Point(13, 131)
        Me.labSwitchOffTime.Name = "labSwitchOffTime"
        Me.labSwitchOffTime.Size = New System.Drawing.Size(214, 24)
        Me.labSwitchOffTime.Tag = "labSwitchOffTime"
        Me.labSwitchOffTime.Text = "Abschaltverzögerung:"
        Me.labSwitchOffTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRateLevelBorder
        '
        Me.txtRateLevelBorder.hasFocus = False
        Me.txtRateLevelBorder.isPasswortLabel = False
        Me.txtRateLevelBorder.Location = New System.Drawing.Point(229, 58)
        Me.txtRateLevelBorder.Name = "txtRateLevelBorder"
        Me.txtRateLevelBorder.RangeMax = 0
        Me.txtRateLevelBorder.RangeMin = 0
        Me.txtRateLevelBorder.Size = New System.Drawing.Size(48, 24)
        Me.txtRateLevelBorder.TabIndex = 21
        Me.txtRateLevelBorder.Text = "0"
        Me.txtRateLevelBorder.Value = 0
        Me.txtRateLevelBorder.ZeroAlias = ""
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(616, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 24)
        Me.Label3.Text = "%"
        '
        'txtHeatCurrentAlarmBand
        '
        Me.txtHeatCurrentAlarmBand.hasFocus = False
        Me.txtHeatCurrentAlarmBand.isPasswortLabel = False
        Me.txtHeatCurrentAlarmBand.Location = New System.Drawing.Point(562, 58)
        Me.txtHeatCurrentAlarmBand.Name = "txtHeatCurrentAlarmBand"
        Me.txtHeatCurrentAlarmBand.RangeMax = 0
        Me.txtHeatCurrentAlarmBand.RangeMin = 0
        Me.txtHeatCurrentAlarmBand.Size = New System.Drawing.Size(48, 24)
        Me.txtHeatCurrentAlarmBand.TabIndex = 23
        Me.txtHeatCurrentAlarmBand.Text = "0"
        Me.txtHeatCurrentAlarmBand.Value = 0
        Me.txtHeatCurrentAlarmBand.ZeroAlias = ""
        '
        'labHeatCurrentAlarmBand
        '
        Me.labHeatCurrentAlarmBand.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHeatCurrentAlarmBand.ForeColor = System.Drawing.Color.White
        Me.labHeatCurrentAlarmBand.Location = New System.Drawing.Point(317, 58)
        Me.labHeatCurrentAlarmBand.Name = "labHeatCurrentAlarmBand"
        Me.labHeatCurrentAlarmBand.Size = New System.Drawing.Size(240, 24)
        Me.labHeatCurrentAlarmBand.Tag = "labHeatCurrentAlarmBand"
        Me.labHeatCurrentAlarmBand.Text = "Heizstrom Alarmband +/- :"
        Me.labHeatCurrentAlarmBand.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labAutoAdaption
        '
        Me.labAutoAdaption.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAutoAdaption.ForeColor = System.Drawing.Color.White
        Me.labAutoAdaption.Location = New System.Drawing.Point(215, 253)
        Me.labAutoAdaption.Name = "labAutoAdaption"
        Me.labAutoAdaption.Size = New System.Drawing.Size(217, 24)
        Me.labAutoAdaption.Tag = "labAutoAdaption"
        Me.labAutoAdaption.Text = "Automatische Adaption:"
        Me.labAutoAdaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkAutoAdaption
        '
        Me.chkAutoAdaption.Checked = False
        Me.chkAutoAdaption.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkAutoAdaption.Location = New System.Drawing.Point(443, 250)
        Me.chkAutoAdaption.Name = "chkAutoAdaption"
        Me.chkAutoAdaption.Size = New System.Drawing.Size(32, 32)
        Me.chkAutoAdaption.TabIndex = 30
        Me.chkAutoAdaption.Text = "SellatorCheckBox1"
        '
        'Label12_Degree
        '
        Me.Label12_Degree.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label12_Degree.ForeColor = System.Drawing.Color.White
        Me.Label12_Degree.Location = New System.Drawing.Point(616, 132)
        Me.Label12_Degree.Name = "Label12_Degree"
        Me.Label12_Degree.Size = New System.Drawing.Size(34, 24)
        Me.Label12_Degree.Text = "°C"
        '
        'Label10_Degree
        '
        Me.Label10_Degree.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label10_Degree.ForeColor = System.Drawing.Color.White
        Me.Label10_Degree.Location = New System.Drawing.Point(616, 96)
        Me.Label10_Degree.Name = "Label10_Degree"
        Me.Label10_Degree.Size = New System.Drawing.Size(34, 24)
        Me.Label10_Degree.Text = "°C"
        '
        'txtTempLowerLevel
        '
        Me.txtTempLowerLevel.hasFocus = False
        Me.txtTempLowerLevel.isPasswortLabel = False
        Me.txtTempLowerLevel.Location = New System.Drawing.Point(562, 96)
        Me.txtTempLowerLevel.Name = "txtTempLowerLevel"
        Me.txtTempLowerLevel.RangeMax = 0
        Me.txtTempLowerLevel.RangeMin = 0
        Me.txtTempLowerLevel.Size = New System.Drawing.Size(48, 24)
        Me.txtTempLowerLevel.TabIndex = 33
        Me.txtTempLowerLevel.Text = "0"
        Me.txtTempLowerLevel.Value = 0
        Me.txtTempLowerLevel.ZeroAlias = ""
        '
        'labTempUpperLevel
        '
        Me.labTempUpperLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labTempUpperLevel.ForeColor = System.Drawing.Color.White
        Me.labTempUpperLevel.Location = New System.Drawing.Point(345, 132)
        Me.labTempUpperLevel.Name = "labTempUpperLevel"
        Me.labTempUpperLevel.Size = New System.Drawing.Size(214, 24)
        Me.labTempUpperLevel.Tag = "labTempUpperLevel"
        Me.labTempUpperLevel.Text = "Temp. Grenzwert + :"
        Me.labTempUpperLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labTempLowerLevel
        '
        Me.labTempLowerLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labTempLowerLevel.ForeColor = System.Drawing.Color.White
        Me.labTempLowerLevel.Location = New System.Drawing.Point(345, 96)
        Me.labTempLowerLevel.Name = "labTempLowerLevel"
        Me.labTempLowerLevel.Size = New System.Drawing.Size(214, 24)
        Me.labTempLowerLevel.Tag = "labTempLowerLevel"
        Me.labTempLowerLevel.Text = "Temp. Grenzwert - :"
        Me.labTempLowerLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTempUpperLevel
        '
        Me.txtTempUpperLevel.hasFocus = False
        Me.txtTempUpperLevel.isPasswortLabel = False
        Me.txtTempUpperLevel.Location = New System.Drawing.Point(562, 132)
        Me.txtTempUpperLevel.Name = "txtTempUpperLevel"
        Me.txtTempUpperLevel.RangeMax = 0
        Me.txtTempUpperLevel.RangeMin = 0
        Me.txtTempUpperLevel.Size = New System.Drawing.Size(48, 24)
        Me.txtTempUpperLevel.TabIndex = 36
        Me.txtTempUpperLevel.Text = "0"
        Me.txtTempUpperLevel.Value = 0
        Me.txtTempUpperLevel.ZeroAlias = ""
        '
        'panComments
        '
        Me.panComments.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panComments.Controls.Add(Me.txtContactPerson)
        Me.panComments.Controls.Add(Me.labComment)
        Me.panComments.Controls.Add(Me.txtMaterial)
        Me.panComments.Controls.Add(Me.labMaterial)
        Me.panComments.Controls.Add(Me.labContactPerson)
        Me.panComments.Controls.Add(Me.txtComment)
        Me.panComments.Location = New System.Drawing.Point(779, 62)
        Me.panComments.Name = "panComments"
        Me.panComments.Size = New System.Drawing.Size(386, 264)
        Me.panComments.Visible = False
        '
        'panExtentedNVS
        '
        Me.panExtentedNVS.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panExtentedNVS.Location = New System.Drawing.Point(1376, 62)
        Me.panExtentedNVS.Name = "panExtentedNVS"
        Me.panExtentedNVS.Size = New System.Drawing.Size(680, 299)
        '
        'frmToolSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2100, 397)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnPageRight)
        Me.Controls.Add(Me.btnPageLeft)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.panExtentedNVS)
        Me.Controls.Add(Me.panExtented)
        Me.Controls.Add(Me.panComments)
        Me.Controls.Add(Me.panCommon)
        Me.Controls.Add(Me.HeaderToolSetting)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmToolSettings"
        Me.panCommon.ResumeLayout(False)
        Me.panExtented.ResumeLayout(False)
        Me.panComments.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderToolSetting As Sellator.SellatorHeader
    Friend WithEvents panCommon As System.Windows.Forms.Panel
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents Label16 As Sellator.SellatorLabel
    Friend WithEvents txtStartupTime As Sellator.SellatorInputLabel
    Friend WithEvents labStartupTime As Sellator.SellatorLabel
    Friend WithEvents Label8 As Sellator.SellatorLabel
    Friend WithEvents txtBoostTime As Sellator.SellatorInputLabel
    Friend WithEvents labBoostTime As Sellator.SellatorLabel
    Friend WithEvents Label4 As Sellator.SellatorLabel
    Friend WithEvents txtReductionTime As Sellator.SellatorInputLabel
    Friend WithEvents labReductionTime As Sellator.SellatorLabel
    Friend WithEvents txtZoneCount As Sellator.SellatorInputLabel
    Friend WithEvents labZoneCount As Sellator.SellatorLabel
    Friend WithEvents btnPageLeft As Sellator.SellatorButton
    Friend WithEvents btnPageRight As Sellator.SellatorButton
    Friend WithEvents txtComment As Sellator.SellatorInputLabel
    Friend WithEvents labContactPerson As Sellator.SellatorLabel
    Friend WithEvents labMaterial As Sellator.SellatorLabel
    Friend WithEvents labComment As Sellator.SellatorLabel
    Friend WithEvents txtContactPerson As Sellator.SellatorInputLabel
    Friend WithEvents txtMaterial As Sellator.SellatorInputLabel
    Friend WithEvents btnHelp As Sellator.SellatorButton
    Friend WithEvents panExtented As System.Windows.Forms.Panel
    Friend WithEvents cmbHeatupType As Sellator.SellatorComboBox
    Friend WithEvents Label2 As Sellator.SellatorLabel
    Friend WithEvents Label5 As Sellator.SellatorLabel
    Friend WithEvents txtSwitchOffTime As Sellator.SellatorInputLabel
    Friend WithEvents labRateLevelBorder As Sellator.SellatorLabel
    Friend WithEvents labSwitchOffTime As Sellator.SellatorLabel
    Friend WithEvents txtRateLevelBorder As Sellator.SellatorInputLabel
    Friend WithEvents Label3 As Sellator.SellatorLabel
    Friend WithEvents Label1_Degree As Sellator.SellatorLabel
    Friend WithEvents txtHeatCurrentAlarmBand As Sellator.SellatorInputLabel
    Friend WithEvents txtMinTemp As Sellator.SellatorInputLabel
    Friend WithEvents labHeatCurrentAlarmBand As Sellator.SellatorLabel
    Friend WithEvents labHeatSync As Sellator.SellatorLabel
    Friend WithEvents txtMaxTemp As Sellator.SellatorInputLabel
    Friend WithEvents labMinTemp As Sellator.SellatorLabel
    Friend WithEvents labAutoAdaption As Sellator.SellatorLabel
    Friend WithEvents Label14_Degree As Sellator.SellatorLabel
    Friend WithEvents chkAutoAdaption As Sellator.SellatorCheckBox
    Friend WithEvents Label12_Degree As Sellator.SellatorLabel
    Friend WithEvents labMaxTemp As Sellator.SellatorLabel
    Friend WithEvents Label10_Degree As Sellator.SellatorLabel
    Friend WithEvents txtTempLowerLevel As Sellator.SellatorInputLabel
    Friend WithEvents labTempUpperLevel As Sellator.SellatorLabel
    Friend WithEvents labTempLowerLevel As Sellator.SellatorLabel
    Friend WithEvents txtTempUpperLevel As Sellator.SellatorInputLabel
    Friend WithEvents panComments As System.Windows.Forms.Panel
    Friend WithEvents cmdPictureDialog As Sellator.SellatorButton
    Friend WithEvents btnResetZonesToDefaults As Sellator.SellatorButton
    Friend WithEvents labIndoorTemp As Sellator.SellatorLabel
    Friend WithEvents labIndoorDegrees_Degree As Sellator.SellatorLabel
    Friend WithEvents txtIndoorTemp As Sellator.SellatorInputLabel
    Friend WithEvents panExtentedNVS As System.Windows.Forms.Panel
    Friend WithEvents SellatorLine1 As Sellator.SellatorLine
    Friend WithEvents Label6 As Sellator.SellatorLabel
    Friend WithEvents Label7 As Sellator.SellatorLabel
    Friend WithEvents btnDMS As Sellator.SellatorButton
    Friend WithEvents btnNVS As Sellator.SellatorButton
    Friend WithEvents Label9 As Sellator.SellatorLabel
    Friend WithEvents Label11 As Sellator.SellatorLabel
    Friend WithEvents txtHeatThroughingTime As Sellator.SellatorInputLabel
    Friend WithEvents labHeatThroughingTime As Sellator.SellatorLabel
    Friend WithEvents Label13 As Sellator.SellatorLabel
    Friend WithEvents txtSGMReadyTime As Sellator.SellatorInputLabel
    Friend WithEvents labSGMReadyTime As Sellator.SellatorLabel
    Friend WithEvents labRfID As Sellator.SellatorLabel
    Friend WithEvents txtRFID_ReadOnly As Sellator.SellatorLabel
    Friend WithEvents btnDeleteRFID As Sellator.SellatorButton
    Friend WithEvents txtStartupPowerLimitation As Sellator.SellatorInputLabel
    Friend WithEvents labStartupPowerLimit As Sellator.SellatorLabel
    Friend WithEvents labPowerLimitUnit As Sellator.SellatorLabel
End Class
