<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZoneDialog
    Inherits SellatorForm

    Friend WithEvents btnBack As Sellator.SellatorButton
    Friend WithEvents btnForward As Sellator.SellatorButton
    Friend WithEvents labMainNumber As Sellator.SellatorLabel
    Friend WithEvents labLeftNumber As Sellator.SellatorLabel
    Friend WithEvents labRightNumber As Sellator.SellatorLabel
    Friend WithEvents NumericKeyboard As Sellator.SellatorNumericKeyboard
    Friend WithEvents labValueDescription As Sellator.SellatorLabel
    Friend WithEvents labZoneRange As Sellator.SellatorLabel
    Friend WithEvents txtValue As Sellator.SellatorInputLabel
    Friend WithEvents labValueRange As Sellator.SellatorLabel
    Friend WithEvents Header As Sellator.SellatorHeader
    Friend WithEvents labOnOff As Sellator.SellatorLabel
    Friend WithEvents labADA As Sellator.SellatorLabel
    Friend WithEvents panCtrl_1 As System.Windows.Forms.Panel
    Friend WithEvents panCtrl_2 As System.Windows.Forms.Panel
    Friend WithEvents btnExit1 As Sellator.SellatorButton
    Friend WithEvents btnOff As Sellator.SellatorButton
    Friend WithEvents btnOn As Sellator.SellatorButton
    Friend WithEvents btnEnter1 As Sellator.SellatorButton
    Friend WithEvents panMainInfo As System.Windows.Forms.Panel
    Friend WithEvents panCtrl_3 As System.Windows.Forms.Panel
    Friend WithEvents btnGroupE As Sellator.SellatorButton
    Friend WithEvents btnGroupD As Sellator.SellatorButton
    Friend WithEvents btnGroupC As Sellator.SellatorButton
    Friend WithEvents btnGroupB As Sellator.SellatorButton
    Friend WithEvents btnGroupA As Sellator.SellatorButton
    Friend WithEvents btnGroupK As Sellator.SellatorButton
    Friend WithEvents btnGroupJ As Sellator.SellatorButton
    Friend WithEvents btnGroupH As Sellator.SellatorButton
    Friend WithEvents btnGroupG As Sellator.SellatorButton
    Friend WithEvents btnGroupF As Sellator.SellatorButton
    Friend WithEvents btnEnter2 As Sellator.SellatorButton
    Friend WithEvents btnExit2 As Sellator.SellatorButton
    Friend WithEvents btnGroupBlank As Sellator.SellatorButton
    Friend WithEvents panCtrl_4 As System.Windows.Forms.Panel
    Friend WithEvents cmbDictonary As Sellator.SellatorComboBox
    Friend WithEvents btnAddDict As Sellator.SellatorButton
    Friend WithEvents labAutoCounter As Sellator.SellatorLabel
    Friend WithEvents chkAutoCounter As Sellator.SellatorCheckBox
    Friend WithEvents btnDictClear As Sellator.SellatorButton
    Friend WithEvents labDictonary As Sellator.SellatorLabel
    Friend WithEvents btnEnter3 As Sellator.SellatorButton
    Friend WithEvents btnExit3 As Sellator.SellatorButton
    Friend WithEvents chkLeakControl As Sellator.SellatorCheckBox
    Friend WithEvents labLeakControl As Sellator.SellatorLabel
    Friend WithEvents labDictItemCount As Sellator.SellatorLabel
    Friend WithEvents labHeatupForwardLevel As Sellator.SellatorLabel
    Friend WithEvents cmbHeatupForwardLevel As Sellator.SellatorComboBox
    Friend WithEvents labPhaseConnector As Sellator.SellatorLabel 'Names Zone With The Phase information 
    Friend WithEvents btnMonitoring As Sellator.SellatorButton
    Friend WithEvents panCtrl_5 As System.Windows.Forms.Panel
    Friend WithEvents labTempLowerLevel As Sellator.SellatorLabel
    Friend WithEvents labTempUpperLevel As Sellator.SellatorLabel
    Friend WithEvents labMonitoringSet As Sellator.SellatorLabel
    Friend WithEvents txtMonitoringSet As Sellator.SellatorInputLabel
    Friend WithEvents txtMonitoringLower As Sellator.SellatorInputLabel
    Friend WithEvents txtMonitoringUpper As Sellator.SellatorInputLabel
    Friend WithEvents btnEnter4 As Sellator.SellatorButton
    Friend WithEvents btnExit4 As Sellator.SellatorButton
    Friend WithEvents btnOnOff As Sellator.SellatorButton
    Friend WithEvents btnGroupMinMaxTemps As Sellator.SellatorButton
    Friend WithEvents optMonitoringAction As Sellator.SellatorComboBox
    Friend WithEvents labMonitoringAction As Sellator.SellatorLabel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.labMainNumber = New Sellator.SellatorLabel
        Me.labLeftNumber = New Sellator.SellatorLabel
        Me.labRightNumber = New Sellator.SellatorLabel
        Me.labValueDescription = New Sellator.SellatorLabel
        Me.labZoneRange = New Sellator.SellatorLabel
        Me.labValueRange = New Sellator.SellatorLabel
        Me.labOnOff = New Sellator.SellatorLabel
        Me.labADA = New Sellator.SellatorLabel
        Me.panCtrl_1 = New System.Windows.Forms.Panel
        Me.NumericKeyboard = New Sellator.SellatorNumericKeyboard
        Me.panCtrl_2 = New System.Windows.Forms.Panel
        Me.btnOff = New Sellator.SellatorButton
        Me.btnOn = New Sellator.SellatorButton
        Me.btnEnter1 = New Sellator.SellatorButton
        Me.btnExit1 = New Sellator.SellatorButton
        Me.panMainInfo = New System.Windows.Forms.Panel
        Me.panCtrl_3 = New System.Windows.Forms.Panel
        Me.btnGroupMinMaxTemps = New Sellator.SellatorButton
        Me.btnMonitoring = New Sellator.SellatorButton
        Me.cmbHeatupForwardLevel = New Sellator.SellatorComboBox
        Me.labHeatupForwardLevel = New Sellator.SellatorLabel
        Me.chkLeakControl = New Sellator.SellatorCheckBox
        Me.labLeakControl = New Sellator.SellatorLabel
        Me.btnGroupBlank = New Sellator.SellatorButton
        Me.btnGroupE = New Sellator.SellatorButton
        Me.btnGroupD = New Sellator.SellatorButton
        Me.btnGroupC = New Sellator.SellatorButton
        Me.btnGroupB = New Sellator.SellatorButton
        Me.btnGroupA = New Sellator.SellatorButton
        Me.btnGroupK = New Sellator.SellatorButton
        Me.btnGroupJ = New Sellator.SellatorButton
        Me.btnGroupH = New Sellator.SellatorButton
        Me.btnGroupG = New Sellator.SellatorButton
        Me.btnGroupF = New Sellator.SellatorButton
        Me.btnEnter2 = New Sellator.SellatorButton
        Me.btnExit2 = New Sellator.SellatorButton
        Me.panCtrl_4 = New System.Windows.Forms.Panel
        Me.btnDictClear = New Sellator.SellatorButton
        Me.cmbDictonary = New Sellator.SellatorComboBox
        Me.labDictonary = New Sellator.SellatorLabel
        Me.btnEnter3 = New Sellator.SellatorButton
        Me.btnExit3 = New Sellator.SellatorButton
        Me.labAutoCounter = New Sellator.SellatorLabel
        Me.chkAutoCounter = New Sellator.SellatorCheckBox
        Me.btnAddDict = New Sellator.SellatorButton
        Me.labDictItemCount = New Sellator.SellatorLabel
        Me.labPhaseConnector = New Sellator.SellatorLabel
        Me.panCtrl_5 = New System.Windows.Forms.Panel
        Me.optMonitoringAction = New Sellator.SellatorComboBox
        Me.labMonitoringAction = New Sellator.SellatorLabel
        Me.btnOnOff = New Sellator.SellatorButton
        Me.btnEnter4 = New Sellator.SellatorButton
        Me.txtMonitoringLower = New Sellator.SellatorInputLabel
        Me.btnExit4 = New Sellator.SellatorButton
        Me.txtMonitoringUpper = New Sellator.SellatorInputLabel
        Me.labTempLowerLevel = New Sellator.SellatorLabel
        Me.labTempUpperLevel = New Sellator.SellatorLabel
        Me.labMonitoringSet = New Sellator.SellatorLabel
        Me.txtMonitoringSet = New Sellator.SellatorInputLabel
        Me.btnForward = New Sellator.SellatorButton
        Me.btnBack = New Sellator.SellatorButton
        Me.Header = New Sellator.SellatorHeader
        Me.txtValue = New Sellator.SellatorInputLabel
        Me.panCtrl_1.SuspendLayout()
        Me.panCtrl_2.SuspendLayout()
        Me.panMainInfo.SuspendLayout()
        Me.panCtrl_3.SuspendLayout()
        Me.panCtrl_4.SuspendLayout()
        Me.panCtrl_5.SuspendLayout()
        Me.SuspendLayout()
        '
        'labMainNumber
        '
        Me.labMainNumber.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMainNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labMainNumber.Location = New System.Drawing.Point(118, 79)
        Me.labMainNumber.Name = "labMainNumber"
        Me.labMainNumber.Size = New System.Drawing.Size(58, 25)
        Me.labMainNumber.Text = "XX"
        Me.labMainNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labLeftNumber
        '
        Me.labLeftNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labLeftNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labLeftNumber.Location = New System.Drawing.Point(25, 91)
        Me.labLeftNumber.Name = "labLeftNumber"
        Me.labLeftNumber.Size = New System.Drawing.Size(35, 25)
        Me.labLeftNumber.Text = "XX"
        Me.labLeftNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labRightNumber
        '
        Me.labRightNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labRightNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labRightNumber.Location = New System.Drawing.Point(234, 91)
        Me.labRightNumber.Name = "labRightNumber"
        Me.labRightNumber.Size = New System.Drawing.Size(35, 25)
        Me.labRightNumber.Text = "XX"
        Me.labRightNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labValueDescription
        '
        Me.labValueDescription.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValueDescription.ForeColor = System.Drawing.Color.White
        Me.labValueDescription.Location = New System.Drawing.Point(3, 41)
        Me.labValueDescription.Name = "labValueDescription"
        Me.labValueDescription.Size = New System.Drawing.Size(96, 19)
        Me.labValueDescription.Text = "--.--"
        '
        'labZoneRange
        '
        Me.labZoneRange.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.labZoneRange.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labZoneRange.ForeColor = System.Drawing.Color.White
        Me.labZoneRange.Location = New System.Drawing.Point(7, 1)
        Me.labZoneRange.Name = "labZoneRange"
        Me.labZoneRange.Size = New System.Drawing.Size(259, 19)
        Me.labZoneRange.Text = "--.--"
        '
        'labValueRange
        '
        Me.labValueRange.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValueRange.ForeColor = System.Drawing.Color.White
        Me.labValueRange.Location = New System.Drawing.Point(192, 131)
        Me.labValueRange.Name = "labValueRange"
        Me.labValueRange.Size = New System.Drawing.Size(93, 19)
        Me.labValueRange.Text = "0...XXX"
        '
        'labOnOff
        '
        Me.labOnOff.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labOnOff.ForeColor = System.Drawing.Color.White
        Me.labOnOff.Location = New System.Drawing.Point(105, 3)
        Me.labOnOff.Name = "labOnOff"
        Me.labOnOff.Size = New System.Drawing.Size(78, 19)
        Me.labOnOff.Text = "--.--"
        Me.labOnOff.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labADA
        '
        Me.labADA.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labADA.ForeColor = System.Drawing.Color.White
        Me.labADA.Location = New System.Drawing.Point(7, 9)
        Me.labADA.Name = "labADA"
        Me.labADA.Size = New System.Drawing.Size(78, 19)
        Me.labADA.Text = "--.--"
        Me.labADA.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panCtrl_1
        '
        Me.panCtrl_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCtrl_1.Controls.Add(Me.NumericKeyboard)
        Me.panCtrl_1.Controls.Add(Me.labZoneRange)
        Me.panCtrl_1.Location = New System.Drawing.Point(3, 166)
        Me.panCtrl_1.Name = "panCtrl_1"
        Me.panCtrl_1.Size = New System.Drawing.Size(282, 250)
        Me.panCtrl_1.Visible = False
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
        Me.NumericKeyboard.Location = New System.Drawing.Point(0, 23)
        Me.NumericKeyboard.Name = "NumericKeyboard"
        Me.NumericKeyboard.ShowDecimalDelimiter = False
        Me.NumericKeyboard.Size = New System.Drawing.Size(281, 225)
        Me.NumericKeyboard.ValueText = Nothing
        '
        'panCtrl_2
        '
        Me.panCtrl_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCtrl_2.Controls.Add(Me.btnOff)
        Me.panCtrl_2.Controls.Add(Me.btnOn)
        Me.panCtrl_2.Controls.Add(Me.btnEnter1)
        Me.panCtrl_2.Controls.Add(Me.btnExit1)
        Me.panCtrl_2.Location = New System.Drawing.Point(288, 166)
        Me.panCtrl_2.Name = "panCtrl_2"
        Me.panCtrl_2.Size = New System.Drawing.Size(282, 132)
        Me.panCtrl_2.Visible = False
        '
        'btnOff
        '
        Me.btnOff.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnOff.Checked = False
        Me.btnOff.ClickDelay = 0
        Me.btnOff.DesignTimeVisible = 0
        Me.btnOff.DesktopCompatible = 0
        Me.btnOff.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOff.Location = New System.Drawing.Point(159, 14)
        Me.btnOff.Name = "btnOff"
        Me.btnOff.SendStartCurrentMeasurementEvent = False
        Me.btnOff.Size = New System.Drawing.Size(50, 50)
        Me.btnOff.Tag = "btnOff"
        Me.btnOff.Text = "Off"
        Me.btnOff.UserActiveImage = Nothing
        Me.btnOff.UserDisableImage = Nothing
        Me.btnOff.UserPassivImage = Nothing
        '
        'btnOn
        '
        Me.btnOn.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnOn.Checked = False
        Me.btnOn.ClickDelay = 0
        Me.btnOn.DesignTimeVisible = 0
        Me.btnOn.DesktopCompatible = 0
        Me.btnOn.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOn.Location = New System.Drawing.Point(70, 14)
        Me.btnOn.Name = "btnOn"
        Me.btnOn.SendStartCurrentMeasurementEvent = False
        Me.btnOn.Size = New System.Drawing.Size(50, 50)
        Me.btnOn.Tag = "btnOn"
        Me.btnOn.Text = "On"
        Me.btnOn.UserActiveImage = Nothing
        Me.btnOn.UserDisableImage = Nothing
        Me.btnOn.UserPassivImage = Nothing
        '
        'btnEnter1
        '
        Me.btnEnter1.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter1.Checked = False
        Me.btnEnter1.ClickDelay = 0
        Me.btnEnter1.DesignTimeVisible = 0
        Me.btnEnter1.DesktopCompatible = 0
        Me.btnEnter1.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter1.Location = New System.Drawing.Point(221, 71)
        Me.btnEnter1.Name = "btnEnter1"
        Me.btnEnter1.SendStartCurrentMeasurementEvent = False
        Me.btnEnter1.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter1.Tag = "btnEnter"
        Me.btnEnter1.Text = "Enter"
        Me.btnEnter1.UserActiveImage = Nothing
        Me.btnEnter1.UserDisableImage = Nothing
        Me.btnEnter1.UserPassivImage = Nothing
        '
        'btnExit1
        '
        Me.btnExit1.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit1.Checked = False
        Me.btnExit1.ClickDelay = 0
        Me.btnExit1.DesignTimeVisible = 0
        Me.btnExit1.DesktopCompatible = 0
        Me.btnExit1.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit1.Location = New System.Drawing.Point(11, 71)
        Me.btnExit1.Name = "btnExit1"
        Me.btnExit1.SendStartCurrentMeasurementEvent = False
        Me.btnExit1.Size = New System.Drawing.Size(50, 50)
        Me.btnExit1.Tag = "btnExit"
        Me.btnExit1.Text = "Exit"
        Me.btnExit1.UserActiveImage = Nothing
        Me.btnExit1.UserDisableImage = Nothing
        Me.btnExit1.UserPassivImage = Nothing
        '
        'panMainInfo
        '
        Me.panMainInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panMainInfo.Controls.Add(Me.labOnOff)
        Me.panMainInfo.Controls.Add(Me.labADA)
        Me.panMainInfo.Location = New System.Drawing.Point(98, 41)
        Me.panMainInfo.Name = "panMainInfo"
        Me.panMainInfo.Size = New System.Drawing.Size(186, 35)
        '
        'panCtrl_3
        '
        Me.panCtrl_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCtrl_3.Controls.Add(Me.btnGroupMinMaxTemps)
        Me.panCtrl_3.Controls.Add(Me.btnMonitoring)
        Me.panCtrl_3.Controls.Add(Me.cmbHeatupForwardLevel)
        Me.panCtrl_3.Controls.Add(Me.labHeatupForwardLevel)
        Me.panCtrl_3.Controls.Add(Me.chkLeakControl)
        Me.panCtrl_3.Controls.Add(Me.labLeakControl)
        Me.panCtrl_3.Controls.Add(Me.btnGroupBlank)
        Me.panCtrl_3.Controls.Add(Me.btnGroupE)
        Me.panCtrl_3.Controls.Add(Me.btnGroupD)
        Me.panCtrl_3.Controls.Add(Me.btnGroupC)
        Me.panCtrl_3.Controls.Add(Me.btnGroupB)
        Me.panCtrl_3.Controls.Add(Me.btnGroupA)
        Me.panCtrl_3.Controls.Add(Me.btnGroupK)
        Me.panCtrl_3.Controls.Add(Me.btnGroupJ)
        Me.panCtrl_3.Controls.Add(Me.btnGroupH)
        Me.panCtrl_3.Controls.Add(Me.btnGroupG)
        Me.panCtrl_3.Controls.Add(Me.btnGroupF)
        Me.panCtrl_3.Controls.Add(Me.btnEnter2)
        Me.panCtrl_3.Controls.Add(Me.btnExit2)
        Me.panCtrl_3.Location = New System.Drawing.Point(576, 167)
        Me.panCtrl_3.Name = "panCtrl_3"
        Me.panCtrl_3.Size = New System.Drawing.Size(282, 249)
        Me.panCtrl_3.Visible = False
        '
        'btnGroupMinMaxTemps
        '
        Me.btnGroupMinMaxTemps.ButtonType = Sellator.SellatorButton.eButtonType.btSettings
        Me.btnGroupMinMaxTemps.Checked = False
        Me.btnGroupMinMaxTemps.ClickDelay = 0
        Me.btnGroupMinMaxTemps.DesignTimeVisible = 0
        Me.btnGroupMinMaxTemps.DesktopCompatible = 0
        Me.btnGroupMinMaxTemps.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupMinMaxTemps.Location = New System.Drawing.Point(175, 193)
        Me.btnGroupMinMaxTemps.Name = "btnGroupMinMaxTemps"
        Me.btnGroupMinMaxTemps.SendStartCurrentMeasurementEvent = False
        Me.btnGroupMinMaxTemps.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupMinMaxTemps.Tag = "btnGroupSettings"
        Me.btnGroupMinMaxTemps.UserActiveImage = Nothing
        Me.btnGroupMinMaxTemps.UserDisableImage = Nothing
        Me.btnGroupMinMaxTemps.UserPassivImage = Nothing
        '
        'btnMonitoring
        '
        Me.btnMonitoring.ButtonType = Sellator.SellatorButton.eButtonType.btMonitoringZone
        Me.btnMonitoring.Checked = False
        Me.btnMonitoring.ClickDelay = 0
        Me.btnMonitoring.DesignTimeVisible = 0
        Me.btnMonitoring.DesktopCompatible = 0
        Me.btnMonitoring.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnMonitoring.Location = New System.Drawing.Point(60, 193)
        Me.btnMonitoring.Name = "btnMonitoring"
        Me.btnMonitoring.SendStartCurrentMeasurementEvent = False
        Me.btnMonitoring.Size = New System.Drawing.Size(50, 50)
        Me.btnMonitoring.Tag = "btnMonitoring"
        Me.btnMonitoring.UserActiveImage = Nothing
        Me.btnMonitoring.UserDisableImage = Nothing
        Me.btnMonitoring.UserPassivImage = Nothing
        '
        'cmbHeatupForwardLevel
        '
        Me.cmbHeatupForwardLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbHeatupForwardLevel.Location = New System.Drawing.Point(150, 44)
        Me.cmbHeatupForwardLevel.Name = "cmbHeatupForwardLevel"
        Me.cmbHeatupForwardLevel.SelectedIndex = -1
        Me.cmbHeatupForwardLevel.SelectedItem = Nothing
        Me.cmbHeatupForwardLevel.Size = New System.Drawing.Size(120, 35)
        Me.cmbHeatupForwardLevel.Text = "SellatorComboBox1"
        '
        'labHeatupForwardLevel
        '
        Me.labHeatupForwardLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHeatupForwardLevel.ForeColor = System.Drawing.Color.White
        Me.labHeatupForwardLevel.Location = New System.Drawing.Point(6, 49)
        Me.labHeatupForwardLevel.Name = "labHeatupForwardLevel"
        Me.labHeatupForwardLevel.Size = New System.Drawing.Size(133, 27)
        Me.labHeatupForwardLevel.Tag = "labHeatupForwardLevel"
        Me.labHeatupForwardLevel.Text = "Aufheizfolge:"
        Me.labHeatupForwardLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkLeakControl
        '
        Me.chkLeakControl.Checked = False
        Me.chkLeakControl.Location = New System.Drawing.Point(239, 9)
        Me.chkLeakControl.Name = "chkLeakControl"
        Me.chkLeakControl.Size = New System.Drawing.Size(32, 32)
        Me.chkLeakControl.Text = "SellatorCheckBox1"
        '
        'labLeakControl
        '
        Me.labLeakControl.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labLeakControl.ForeColor = System.Drawing.Color.White
        Me.labLeakControl.Location = New System.Drawing.Point(6, 13)
        Me.labLeakControl.Name = "labLeakControl"
        Me.labLeakControl.Size = New System.Drawing.Size(226, 27)
        Me.labLeakControl.Tag = "labLeakControl"
        Me.labLeakControl.Text = "Leckageueberwachung:"
        Me.labLeakControl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnGroupBlank
        '
        Me.btnGroupBlank.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupBlank.Checked = False
        Me.btnGroupBlank.ClickDelay = 0
        Me.btnGroupBlank.DesignTimeVisible = 0
        Me.btnGroupBlank.DesktopCompatible = 0
        Me.btnGroupBlank.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupBlank.Location = New System.Drawing.Point(119, 193)
        Me.btnGroupBlank.Name = "btnGroupBlank"
        Me.btnGroupBlank.SendStartCurrentMeasurementEvent = False
        Me.btnGroupBlank.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupBlank.UserActiveImage = Nothing
        Me.btnGroupBlank.UserDisableImage = Nothing
        Me.btnGroupBlank.UserPassivImage = Nothing
        '
        'btnGroupE
        '
        Me.btnGroupE.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupE.Checked = False
        Me.btnGroupE.ClickDelay = 0
        Me.btnGroupE.DesignTimeVisible = 0
        Me.btnGroupE.DesktopCompatible = 0
        Me.btnGroupE.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupE.Location = New System.Drawing.Point(229, 81)
        Me.btnGroupE.Name = "btnGroupE"
        Me.btnGroupE.SendStartCurrentMeasurementEvent = False
        Me.btnGroupE.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupE.Text = "E"
        Me.btnGroupE.UserActiveImage = Nothing
        Me.btnGroupE.UserDisableImage = Nothing
        Me.btnGroupE.UserPassivImage = Nothing
        '
        'btnGroupD
        '
        Me.btnGroupD.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupD.Checked = False
        Me.btnGroupD.ClickDelay = 0
        Me.btnGroupD.DesignTimeVisible = 0
        Me.btnGroupD.DesktopCompatible = 0
        Me.btnGroupD.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupD.Location = New System.Drawing.Point(173, 81)
        Me.btnGroupD.Name = "btnGroupD"
        Me.btnGroupD.SendStartCurrentMeasurementEvent = False
        Me.btnGroupD.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupD.Text = "D"
        Me.btnGroupD.UserActiveImage = Nothing
        Me.btnGroupD.UserDisableImage = Nothing
        Me.btnGroupD.UserPassivImage = Nothing
        '
        'btnGroupC
        '
        Me.btnGroupC.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupC.Checked = False
        Me.btnGroupC.ClickDelay = 0
        Me.btnGroupC.DesignTimeVisible = 0
        Me.btnGroupC.DesktopCompatible = 0
        Me.btnGroupC.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupC.Location = New System.Drawing.Point(117, 81)
        Me.btnGroupC.Name = "btnGroupC"
        Me.btnGroupC.SendStartCurrentMeasurementEvent = False
        Me.btnGroupC.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupC.Text = "C"
        Me.btnGroupC.UserActiveImage = Nothing
        Me.btnGroupC.UserDisableImage = Nothing
        Me.btnGroupC.UserPassivImage = Nothing
        '
        'btnGroupB
        '
        Me.btnGroupB.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupB.Checked = False
        Me.btnGroupB.ClickDelay = 0
        Me.btnGroupB.DesignTimeVisible = 0
        Me.btnGroupB.DesktopCompatible = 0
        Me.btnGroupB.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupB.Location = New System.Drawing.Point(60, 81)
        Me.btnGroupB.Name = "btnGroupB"
        Me.btnGroupB.SendStartCurrentMeasurementEvent = False
        Me.btnGroupB.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupB.Text = "B"
        Me.btnGroupB.UserActiveImage = Nothing
        Me.btnGroupB.UserDisableImage = Nothing
        Me.btnGroupB.UserPassivImage = Nothing
        '
        'btnGroupA
        '
        Me.btnGroupA.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupA.Checked = False
        Me.btnGroupA.ClickDelay = 0
        Me.btnGroupA.DesignTimeVisible = 0
        Me.btnGroupA.DesktopCompatible = 0
        Me.btnGroupA.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupA.Location = New System.Drawing.Point(6, 81)
        Me.btnGroupA.Name = "btnGroupA"
        Me.btnGroupA.SendStartCurrentMeasurementEvent = False
        Me.btnGroupA.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupA.Text = "A"
        Me.btnGroupA.UserActiveImage = Nothing
        Me.btnGroupA.UserDisableImage = Nothing
        Me.btnGroupA.UserPassivImage = Nothing
        '
        'btnGroupK
        '
        Me.btnGroupK.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupK.Checked = False
        Me.btnGroupK.ClickDelay = 0
        Me.btnGroupK.DesignTimeVisible = 0
        Me.btnGroupK.DesktopCompatible = 0
        Me.btnGroupK.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupK.Location = New System.Drawing.Point(231, 137)
        Me.btnGroupK.Name = "btnGroupK"
        Me.btnGroupK.SendStartCurrentMeasurementEvent = False
        Me.btnGroupK.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupK.Text = "K"
        Me.btnGroupK.UserActiveImage = Nothing
        Me.btnGroupK.UserDisableImage = Nothing
        Me.btnGroupK.UserPassivImage = Nothing
        '
        'btnGroupJ
        '
        Me.btnGroupJ.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupJ.Checked = False
        Me.btnGroupJ.ClickDelay = 0
        Me.btnGroupJ.DesignTimeVisible = 0
        Me.btnGroupJ.DesktopCompatible = 0
        Me.btnGroupJ.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupJ.Location = New System.Drawing.Point(175, 137)
        Me.btnGroupJ.Name = "btnGroupJ"
        Me.btnGroupJ.SendStartCurrentMeasurementEvent = False
        Me.btnGroupJ.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupJ.Text = "J"
        Me.btnGroupJ.UserActiveImage = Nothing
        Me.btnGroupJ.UserDisableImage = Nothing
        Me.btnGroupJ.UserPassivImage = Nothing
        '
        'btnGroupH
        '
        Me.btnGroupH.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupH.Checked = False
        Me.btnGroupH.ClickDelay = 0
        Me.btnGroupH.DesignTimeVisible = 0
        Me.btnGroupH.DesktopCompatible = 0
        Me.btnGroupH.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupH.Location = New System.Drawing.Point(119, 137)
        Me.btnGroupH.Name = "btnGroupH"
        Me.btnGroupH.SendStartCurrentMeasurementEvent = False
        Me.btnGroupH.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupH.Text = "H"
        Me.btnGroupH.UserActiveImage = Nothing
        Me.btnGroupH.UserDisableImage = Nothing
        Me.btnGroupH.UserPassivImage = Nothing
        '
        'btnGroupG
        '
        Me.btnGroupG.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupG.Checked = False
        Me.btnGroupG.ClickDelay = 0
        Me.btnGroupG.DesignTimeVisible = 0
        Me.btnGroupG.DesktopCompatible = 0
        Me.btnGroupG.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupG.Location = New System.Drawing.Point(61, 137)
        Me.btnGroupG.Name = "btnGroupG"
        Me.btnGroupG.SendStartCurrentMeasurementEvent = False
        Me.btnGroupG.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupG.Text = "G"
        Me.btnGroupG.UserActiveImage = Nothing
        Me.btnGroupG.UserDisableImage = Nothing
        Me.btnGroupG.UserPassivImage = Nothing
        '
        'btnGroupF
        '
        Me.btnGroupF.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroupF.Checked = False
        Me.btnGroupF.ClickDelay = 0
        Me.btnGroupF.DesignTimeVisible = 0
        Me.btnGroupF.DesktopCompatible = 0
        Me.btnGroupF.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroupF.Location = New System.Drawing.Point(6, 137)
        Me.btnGroupF.Name = "btnGroupF"
        Me.btnGroupF.SendStartCurrentMeasurementEvent = False
        Me.btnGroupF.Size = New System.Drawing.Size(50, 50)
        Me.btnGroupF.Text = "F"
        Me.btnGroupF.UserActiveImage = Nothing
        Me.btnGroupF.UserDisableImage = Nothing
        Me.btnGroupF.UserPassivImage = Nothing
        '
        'btnEnter2
        '
        Me.btnEnter2.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter2.Checked = False
        Me.btnEnter2.ClickDelay = 0
        Me.btnEnter2.DesignTimeVisible = 0
        Me.btnEnter2.DesktopCompatible = 0
        Me.btnEnter2.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter2.Location = New System.Drawing.Point(229, 193)
        Me.btnEnter2.Name = "btnEnter2"
        Me.btnEnter2.SendStartCurrentMeasurementEvent = False
        Me.btnEnter2.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter2.Tag = "btnEnter"
        Me.btnEnter2.Text = "Enter"
        Me.btnEnter2.UserActiveImage = Nothing
        Me.btnEnter2.UserDisableImage = Nothing
        Me.btnEnter2.UserPassivImage = Nothing
        '
        'btnExit2
        '
        Me.btnExit2.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit2.Checked = False
        Me.btnExit2.ClickDelay = 0
        Me.btnExit2.DesignTimeVisible = 0
        Me.btnExit2.DesktopCompatible = 0
        Me.btnExit2.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit2.Location = New System.Drawing.Point(6, 193)
        Me.btnExit2.Name = "btnExit2"
        Me.btnExit2.SendStartCurrentMeasurementEvent = False
        Me.btnExit2.Size = New System.Drawing.Size(50, 50)
        Me.btnExit2.Tag = "btnExit"
        Me.btnExit2.Text = "Exit"
        Me.btnExit2.UserActiveImage = Nothing
        Me.btnExit2.UserDisableImage = Nothing
        Me.btnExit2.UserPassivImage = Nothing
        '
        'panCtrl_4
        '
        Me.panCtrl_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCtrl_4.Controls.Add(Me.btnDictClear)
        Me.panCtrl_4.Controls.Add(Me.cmbDictonary)
        Me.panCtrl_4.Controls.Add(Me.labDictonary)
        Me.panCtrl_4.Controls.Add(Me.btnEnter3)
        Me.panCtrl_4.Controls.Add(Me.btnExit3)
        Me.panCtrl_4.Controls.Add(Me.labAutoCounter)
        Me.panCtrl_4.Controls.Add(Me.chkAutoCounter)
        Me.panCtrl_4.Controls.Add(Me.btnAddDict)
        Me.panCtrl_4.Controls.Add(Me.labDictItemCount)
        Me.panCtrl_4.Location = New System.Drawing.Point(864, 167)
        Me.panCtrl_4.Name = "panCtrl_4"
        Me.panCtrl_4.Size = New System.Drawing.Size(282, 249)
        '
        'btnDictClear
        '
        Me.btnDictClear.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDictClear.Checked = False
        Me.btnDictClear.ClickDelay = 0
        Me.btnDictClear.DesignTimeVisible = 0
        Me.btnDictClear.DesktopCompatible = 0
        Me.btnDictClear.Location = New System.Drawing.Point(11, 82)
        Me.btnDictClear.Name = "btnDictClear"
        Me.btnDictClear.SendStartCurrentMeasurementEvent = False
        Me.btnDictClear.Size = New System.Drawing.Size(125, 48)
        Me.btnDictClear.Tag = "btnDictClear"
        Me.btnDictClear.Text = "Clear"
        Me.btnDictClear.UserActiveImage = Nothing
        Me.btnDictClear.UserDisableImage = Nothing
        Me.btnDictClear.UserPassivImage = Nothing
        '
        'cmbDictonary
        '
        Me.cmbDictonary.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.cmbDictonary.Location = New System.Drawing.Point(5, 36)
        Me.cmbDictonary.Name = "cmbDictonary"
        Me.cmbDictonary.SelectedIndex = -1
        Me.cmbDictonary.SelectedItem = Nothing
        Me.cmbDictonary.Size = New System.Drawing.Size(270, 35)
        Me.cmbDictonary.Text = "SellatorComboBox1"
        '
        'labDictonary
        '
        Me.labDictonary.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDictonary.ForeColor = System.Drawing.Color.White
        Me.labDictonary.Location = New System.Drawing.Point(6, 9)
        Me.labDictonary.Name = "labDictonary"
        Me.labDictonary.Size = New System.Drawing.Size(152, 30)
        Me.labDictonary.Tag = "labDictonary"
        Me.labDictonary.Text = "Wörterbuch:"
        '
        'btnEnter3
        '
        Me.btnEnter3.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter3.Checked = False
        Me.btnEnter3.ClickDelay = 0
        Me.btnEnter3.DesignTimeVisible = 0
        Me.btnEnter3.DesktopCompatible = 0
        Me.btnEnter3.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter3.Location = New System.Drawing.Point(227, 193)
        Me.btnEnter3.Name = "btnEnter3"
        Me.btnEnter3.SendStartCurrentMeasurementEvent = False
        Me.btnEnter3.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter3.Tag = "btnEnter"
        Me.btnEnter3.Text = "Enter"
        Me.btnEnter3.UserActiveImage = Nothing
        Me.btnEnter3.UserDisableImage = Nothing
        Me.btnEnter3.UserPassivImage = Nothing
        '
        'btnExit3
        '
        Me.btnExit3.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit3.Checked = False
        Me.btnExit3.ClickDelay = 0
        Me.btnExit3.DesignTimeVisible = 0
        Me.btnExit3.DesktopCompatible = 0
        Me.btnExit3.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit3.Location = New System.Drawing.Point(4, 193)
        Me.btnExit3.Name = "btnExit3"
        Me.btnExit3.SendStartCurrentMeasurementEvent = False
        Me.btnExit3.Size = New System.Drawing.Size(50, 50)
        Me.btnExit3.Tag = "btnExit"
        Me.btnExit3.Text = "Exit"
        Me.btnExit3.UserActiveImage = Nothing
        Me.btnExit3.UserDisableImage = Nothing
        Me.btnExit3.UserPassivImage = Nothing
        '
        'labAutoCounter
        '
        Me.labAutoCounter.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAutoCounter.ForeColor = System.Drawing.Color.White
        Me.labAutoCounter.Location = New System.Drawing.Point(11, 150)
        Me.labAutoCounter.Name = "labAutoCounter"
        Me.labAutoCounter.Size = New System.Drawing.Size(210, 30)
        Me.labAutoCounter.Tag = "labAutoCounter"
        Me.labAutoCounter.Text = "autom. Zählen:"
        Me.labAutoCounter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAutoCounter
        '
        Me.chkAutoCounter.Checked = False
        Me.chkAutoCounter.Location = New System.Drawing.Point(227, 146)
        Me.chkAutoCounter.Name = "chkAutoCounter"
        Me.chkAutoCounter.Size = New System.Drawing.Size(32, 32)
        Me.chkAutoCounter.Text = "SellatorCheckBox1"
        '
        'btnAddDict
        '
        Me.btnAddDict.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnAddDict.Checked = False
        Me.btnAddDict.ClickDelay = 0
        Me.btnAddDict.DesignTimeVisible = 0
        Me.btnAddDict.DesktopCompatible = 0
        Me.btnAddDict.Location = New System.Drawing.Point(150, 82)
        Me.btnAddDict.Name = "btnAddDict"
        Me.btnAddDict.SendStartCurrentMeasurementEvent = False
        Me.btnAddDict.Size = New System.Drawing.Size(125, 48)
        Me.btnAddDict.Tag = "btnAddDict"
        Me.btnAddDict.Text = "Hinzufügen"
        Me.btnAddDict.UserActiveImage = Nothing
        Me.btnAddDict.UserDisableImage = Nothing
        Me.btnAddDict.UserPassivImage = Nothing
        '
        'labDictItemCount
        '
        Me.labDictItemCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDictItemCount.ForeColor = System.Drawing.Color.White
        Me.labDictItemCount.Location = New System.Drawing.Point(165, 9)
        Me.labDictItemCount.Name = "labDictItemCount"
        Me.labDictItemCount.Size = New System.Drawing.Size(111, 30)
        Me.labDictItemCount.Tag = ""
        Me.labDictItemCount.Text = "(empty)"
        Me.labDictItemCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labPhaseConnector
        '
        Me.labPhaseConnector.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labPhaseConnector.ForeColor = System.Drawing.Color.White
        Me.labPhaseConnector.Location = New System.Drawing.Point(3, 144)
        Me.labPhaseConnector.Name = "labPhaseConnector"
        Me.labPhaseConnector.Size = New System.Drawing.Size(26, 19)
        Me.labPhaseConnector.Text = "L1"
        '
        'panCtrl_5
        '
        Me.panCtrl_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panCtrl_5.Controls.Add(Me.optMonitoringAction)
        Me.panCtrl_5.Controls.Add(Me.labMonitoringAction)
        Me.panCtrl_5.Controls.Add(Me.btnOnOff)
        Me.panCtrl_5.Controls.Add(Me.btnEnter4)
        Me.panCtrl_5.Controls.Add(Me.txtMonitoringLower)
        Me.panCtrl_5.Controls.Add(Me.btnExit4)
        Me.panCtrl_5.Controls.Add(Me.txtMonitoringUpper)
        Me.panCtrl_5.Controls.Add(Me.labTempLowerLevel)
        Me.panCtrl_5.Controls.Add(Me.labTempUpperLevel)
        Me.panCtrl_5.Controls.Add(Me.labMonitoringSet)
        Me.panCtrl_5.Controls.Add(Me.txtMonitoringSet)
        Me.panCtrl_5.Location = New System.Drawing.Point(1152, 167)
        Me.panCtrl_5.Name = "panCtrl_5"
        Me.panCtrl_5.Size = New System.Drawing.Size(282, 249)
        Me.panCtrl_5.Visible = False
        '
        'optMonitoringAction
        '
        Me.optMonitoringAction.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.optMonitoringAction.Location = New System.Drawing.Point(9, 150)
        Me.optMonitoringAction.Name = "optMonitoringAction"
        Me.optMonitoringAction.SelectedIndex = -1
        Me.optMonitoringAction.SelectedItem = Nothing
        Me.optMonitoringAction.Size = New System.Drawing.Size(270, 35)
        Me.optMonitoringAction.Text = "SellatorComboBox1"
        '
        'labMonitoringAction
        '
        Me.labMonitoringAction.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMonitoringAction.ForeColor = System.Drawing.Color.White
        Me.labMonitoringAction.Location = New System.Drawing.Point(9, 125)
        Me.labMonitoringAction.Name = "labMonitoringAction"
        Me.labMonitoringAction.Size = New System.Drawing.Size(264, 30)
        Me.labMonitoringAction.Tag = "labMonitoringAction"
        Me.labMonitoringAction.Text = "Alarm Aktion:"
        '
        'btnOnOff
        '
        Me.btnOnOff.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnOnOff.Checked = False
        Me.btnOnOff.ClickDelay = 0
        Me.btnOnOff.DesignTimeVisible = 0
        Me.btnOnOff.DesktopCompatible = 0
        Me.btnOnOff.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOnOff.Location = New System.Drawing.Point(119, 193)
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.SendStartCurrentMeasurementEvent = False
        Me.btnOnOff.Size = New System.Drawing.Size(50, 50)
        Me.btnOnOff.Tag = ""
        Me.btnOnOff.Text = "on/off"
        Me.btnOnOff.UserActiveImage = Nothing
        Me.btnOnOff.UserDisableImage = Nothing
        Me.btnOnOff.UserPassivImage = Nothing
        '
        'btnEnter4
        '
        Me.btnEnter4.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter4.Checked = False
        Me.btnEnter4.ClickDelay = 0
        Me.btnEnter4.DesignTimeVisible = 0
        Me.btnEnter4.DesktopCompatible = 0
        Me.btnEnter4.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter4.Location = New System.Drawing.Point(223, 193)
        Me.btnEnter4.Name = "btnEnter4"
        Me.btnEnter4.SendStartCurrentMeasurementEvent = False
        Me.btnEnter4.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter4.Tag = "btnEnter"
        Me.btnEnter4.Text = "Enter"
        Me.btnEnter4.UserActiveImage = Nothing
        Me.btnEnter4.UserDisableImage = Nothing
        Me.btnEnter4.UserPassivImage = Nothing
        '
        'txtMonitoringLower
        '
        Me.txtMonitoringLower.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtMonitoringLower.hasFocus = True
        Me.txtMonitoringLower.isPasswortLabel = False
        Me.txtMonitoringLower.Location = New System.Drawing.Point(202, 86)
        Me.txtMonitoringLower.Name = "txtMonitoringLower"
        Me.txtMonitoringLower.RangeMax = 0
        Me.txtMonitoringLower.RangeMin = 0
        Me.txtMonitoringLower.Size = New System.Drawing.Size(62, 28)
        Me.txtMonitoringLower.Text = "0"
        Me.txtMonitoringLower.Value = 0
        Me.txtMonitoringLower.ZeroAlias = ""
        '
        'btnExit4
        '
        Me.btnExit4.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit4.Checked = False
        Me.btnExit4.ClickDelay = 0
        Me.btnExit4.DesignTimeVisible = 0
        Me.btnExit4.DesktopCompatible = 0
        Me.btnExit4.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit4.Location = New System.Drawing.Point(13, 193)
        Me.btnExit4.Name = "btnExit4"
        Me.btnExit4.SendStartCurrentMeasurementEvent = False
        Me.btnExit4.Size = New System.Drawing.Size(50, 50)
        Me.btnExit4.Tag = "btnExit"
        Me.btnExit4.Text = "Exit"
        Me.btnExit4.UserActiveImage = Nothing
        Me.btnExit4.UserDisableImage = Nothing
        Me.btnExit4.UserPassivImage = Nothing
        '
        'txtMonitoringUpper
        '
        Me.txtMonitoringUpper.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtMonitoringUpper.hasFocus = True
        Me.txtMonitoringUpper.isPasswortLabel = False
        Me.txtMonitoringUpper.Location = New System.Drawing.Point(202, 48)
        Me.txtMonitoringUpper.Name = "txtMonitoringUpper"
        Me.txtMonitoringUpper.RangeMax = 0
        Me.txtMonitoringUpper.RangeMin = 0
        Me.txtMonitoringUpper.Size = New System.Drawing.Size(62, 28)
        Me.txtMonitoringUpper.Text = "0"
        Me.txtMonitoringUpper.Value = 0
        Me.txtMonitoringUpper.ZeroAlias = ""
        '
        'labTempLowerLevel
        '
        Me.labTempLowerLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labTempLowerLevel.ForeColor = System.Drawing.Color.White
        Me.labTempLowerLevel.Location = New System.Drawing.Point(9, 86)
        Me.labTempLowerLevel.Name = "labTempLowerLevel"
        Me.labTempLowerLevel.Size = New System.Drawing.Size(183, 30)
        Me.labTempLowerLevel.Tag = "labTempLowerLevel"
        Me.labTempLowerLevel.Text = "Temp. Grenzwert - :"
        Me.labTempLowerLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labTempUpperLevel
        '
        Me.labTempUpperLevel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labTempUpperLevel.ForeColor = System.Drawing.Color.White
        Me.labTempUpperLevel.Location = New System.Drawing.Point(9, 48)
        Me.labTempUpperLevel.Name = "labTempUpperLevel"
        Me.labTempUpperLevel.Size = New System.Drawing.Size(183, 30)
        Me.labTempUpperLevel.Tag = "labTempUpperLevel"
        Me.labTempUpperLevel.Text = "Temp. Grenzwert + :"
        Me.labTempUpperLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labMonitoringSet
        '
        Me.labMonitoringSet.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labMonitoringSet.ForeColor = System.Drawing.Color.White
        Me.labMonitoringSet.Location = New System.Drawing.Point(9, 10)
        Me.labMonitoringSet.Name = "labMonitoringSet"
        Me.labMonitoringSet.Size = New System.Drawing.Size(183, 30)
        Me.labMonitoringSet.Tag = "labMonitoringSet"
        Me.labMonitoringSet.Text = "Soll Temperatur :"
        Me.labMonitoringSet.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMonitoringSet
        '
        Me.txtMonitoringSet.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtMonitoringSet.hasFocus = True
        Me.txtMonitoringSet.isPasswortLabel = False
        Me.txtMonitoringSet.Location = New System.Drawing.Point(202, 10)
        Me.txtMonitoringSet.Name = "txtMonitoringSet"
        Me.txtMonitoringSet.RangeMax = 0
        Me.txtMonitoringSet.RangeMin = 0
        Me.txtMonitoringSet.Size = New System.Drawing.Size(62, 28)
        Me.txtMonitoringSet.Text = "0"
        Me.txtMonitoringSet.Value = 0
        Me.txtMonitoringSet.ZeroAlias = ""
        '
        'btnForward
        '
        Me.btnForward.ButtonType = Sellator.SellatorButton.eButtonType.btMiniRight
        Me.btnForward.Checked = False
        Me.btnForward.ClickDelay = 0
        Me.btnForward.DesignTimeVisible = 0
        Me.btnForward.DesktopCompatible = 0
        Me.btnForward.Location = New System.Drawing.Point(178, 66)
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
        Me.btnBack.DesignTimeVisible = 0
        Me.btnBack.DesktopCompatible = 0
        Me.btnBack.Location = New System.Drawing.Point(66, 66)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.SendStartCurrentMeasurementEvent = False
        Me.btnBack.Size = New System.Drawing.Size(50, 50)
        Me.btnBack.UserActiveImage = Nothing
        Me.btnBack.UserDisableImage = Nothing
        Me.btnBack.UserPassivImage = Nothing
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(1437, 35)
        Me.Header.Text = "Header"
        '
        'txtValue
        '
        Me.txtValue.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtValue.hasFocus = True
        Me.txtValue.isPasswortLabel = False
        Me.txtValue.Location = New System.Drawing.Point(98, 122)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.RangeMax = 0
        Me.txtValue.RangeMin = 0
        Me.txtValue.Size = New System.Drawing.Size(93, 28)
        Me.txtValue.Text = "0"
        Me.txtValue.Value = 0
        Me.txtValue.ZeroAlias = ""
        '
        'frmZoneDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1444, 447)
        Me.ControlBox = False
        Me.Controls.Add(Me.panCtrl_5)
        Me.Controls.Add(Me.labPhaseConnector)
        Me.Controls.Add(Me.panCtrl_4)
        Me.Controls.Add(Me.panCtrl_3)
        Me.Controls.Add(Me.labValueDescription)
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.panMainInfo)
        Me.Controls.Add(Me.panCtrl_2)
        Me.Controls.Add(Me.panCtrl_1)
        Me.Controls.Add(Me.Header)
        Me.Controls.Add(Me.labValueRange)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.labRightNumber)
        Me.Controls.Add(Me.labLeftNumber)
        Me.Controls.Add(Me.labMainNumber)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZoneDialog"
        Me.panCtrl_1.ResumeLayout(False)
        Me.panCtrl_2.ResumeLayout(False)
        Me.panMainInfo.ResumeLayout(False)
        Me.panCtrl_3.ResumeLayout(False)
        Me.panCtrl_4.ResumeLayout(False)
        Me.panCtrl_5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
