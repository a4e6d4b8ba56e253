<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannelDialog
    Inherits SellatorForm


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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChannelDialog))
        Me.btnForward = New SellatorButton
        Me.btnBack = New SellatorButton
        Me.Header = New SellatorHeader
        Me.labRightNumber = New SellatorLabel
        Me.labLeftNumber = New SellatorLabel
        Me.labMainNumber = New SellatorLabel
        Me.btnExit = New SellatorButton
        Me.btnEnter = New SellatorButton
        Me.labValveOpen = New SellatorLabel
        Me.txtON1 = New SellatorInputLabel
        Me.txtOFF1 = New SellatorInputLabel
        Me.labValveClose = New SellatorLabel
        Me.Label1 = New SellatorLabel
        Me.Label2 = New SellatorLabel
        Me.txtOFF2 = New SellatorInputLabel
        Me.txtON2 = New SellatorInputLabel
        Me.Label3 = New SellatorLabel
        Me.txtOFF3 = New SellatorInputLabel
        Me.txtON3 = New SellatorInputLabel
        Me.Label4 = New SellatorLabel
        Me.txtOFF4 = New SellatorInputLabel
        Me.txtON4 = New SellatorInputLabel
        Me.Label5 = New SellatorLabel
        Me.txtOFF5 = New SellatorInputLabel
        Me.txtON5 = New SellatorInputLabel
        Me.panSetting = New System.Windows.Forms.Panel
        Me.btnInputMode = New SellatorButton
        Me.PictureBox_Absolute = New System.Windows.Forms.PictureBox
        Me.PictureBox_Relative = New System.Windows.Forms.PictureBox
        Me.LabUnit5 = New SellatorLabel
        Me.btnOnOff = New SellatorButton
        Me.LabUnit4 = New SellatorLabel
        Me.LabUnit3 = New SellatorLabel
        Me.LabUnit2 = New SellatorLabel
        Me.btnPaste = New SellatorButton
        Me.LabUnit1 = New SellatorLabel
        Me.btnCopy = New SellatorButton
        Me.panManual = New System.Windows.Forms.Panel
        Me.btnExit2 = New SellatorButton
        Me.btnValveClose = New SellatorButton
        Me.labValveStateManuell = New SellatorLabel
        Me.btnValveAllClose = New SellatorButton
        Me.btnValveAllOpen = New SellatorButton
        Me.btnValveOpen = New SellatorButton
        Me.panChangeChannel = New System.Windows.Forms.Panel
        Me.panSetting.SuspendLayout()
        Me.panManual.SuspendLayout()
        Me.panChangeChannel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnForward
        '
        Me.btnForward.ButtonType = SellatorButton.eButtonType.btMiniRight
        Me.btnForward.Checked = False
        Me.btnForward.ClickDelay = 0
        Me.btnForward.DesignTimeVisible = 0
        Me.btnForward.DesktopCompatible = 0
        Me.btnForward.Location = New System.Drawing.Point(159, 3)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.SendStartCurrentMeasurementEvent = False
        Me.btnForward.Size = New System.Drawing.Size(50, 50)
        Me.btnForward.TabIndex = 8
        Me.btnForward.UserActiveImage = Nothing
        Me.btnForward.UserDisableImage = Nothing
        Me.btnForward.UserPassivImage = Nothing
        '
        'btnBack
        '
        Me.btnBack.ButtonType = SellatorButton.eButtonType.btMiniLeft
        Me.btnBack.Checked = False
        Me.btnBack.ClickDelay = 0
        Me.btnBack.DesignTimeVisible = 0
        Me.btnBack.DesktopCompatible = 0
        Me.btnBack.Location = New System.Drawing.Point(47, 3)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.SendStartCurrentMeasurementEvent = False
        Me.btnBack.Size = New System.Drawing.Size(50, 50)
        Me.btnBack.TabIndex = 9
        Me.btnBack.UserActiveImage = Nothing
        Me.btnBack.UserDisableImage = Nothing
        Me.btnBack.UserPassivImage = Nothing
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(991, 35)
        Me.Header.TabIndex = 7
        Me.Header.Text = "Header"
        '
        'labRightNumber
        '
        Me.labRightNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labRightNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labRightNumber.Location = New System.Drawing.Point(215, 19)
        Me.labRightNumber.Name = "labRightNumber"
        Me.labRightNumber.Size = New System.Drawing.Size(35, 25)
        Me.labRightNumber.TabIndex = 10
        Me.labRightNumber.Text = "XX"
        Me.labRightNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labLeftNumber
        '
        Me.labLeftNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labLeftNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labLeftNumber.Location = New System.Drawing.Point(6, 19)
        Me.labLeftNumber.Name = "labLeftNumber"
        Me.labLeftNumber.Size = New System.Drawing.Size(35, 25)
        Me.labLeftNumber.TabIndex = 0
        Me.labLeftNumber.Text = "XX"
        Me.labLeftNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labMainNumber
        '
        Me.labMainNumber.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMainNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labMainNumber.Location = New System.Drawing.Point(99, 16)
        Me.labMainNumber.Name = "labMainNumber"
        Me.labMainNumber.Size = New System.Drawing.Size(58, 25)
        Me.labMainNumber.TabIndex = 11
        Me.labMainNumber.Text = "XX"
        Me.labMainNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnExit
        '
        Me.btnExit.ButtonType = SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(15, 241)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(50, 50)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(483, 241)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter.TabIndex = 2
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'labValveOpen
        '
        Me.labValveOpen.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValveOpen.ForeColor = System.Drawing.Color.White
        Me.labValveOpen.Location = New System.Drawing.Point(181, 9)
        Me.labValveOpen.Name = "labValveOpen"
        Me.labValveOpen.Size = New System.Drawing.Size(80, 19)
        Me.labValveOpen.TabIndex = 39
        Me.labValveOpen.Tag = "labOpen"
        Me.labValveOpen.Text = "Open"
        Me.labValveOpen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtON1
        '
        Me.txtON1.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtON1.hasFocus = True
        Me.txtON1.isPasswortLabel = False
        Me.txtON1.Location = New System.Drawing.Point(187, 31)
        Me.txtON1.Name = "txtON1"
        Me.txtON1.RangeMax = 0
        Me.txtON1.RangeMin = 0
        Me.txtON1.Size = New System.Drawing.Size(74, 28)
        Me.txtON1.TabIndex = 7
        Me.txtON1.Text = "0"
        Me.txtON1.Value = 0
        Me.txtON1.ZeroAlias = "--"
        '
        'txtOFF1
        '
        Me.txtOFF1.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtOFF1.hasFocus = True
        Me.txtOFF1.isPasswortLabel = False
        Me.txtOFF1.Location = New System.Drawing.Point(275, 31)
        Me.txtOFF1.Name = "txtOFF1"
        Me.txtOFF1.RangeMax = 0
        Me.txtOFF1.RangeMin = 0
        Me.txtOFF1.Size = New System.Drawing.Size(74, 28)
        Me.txtOFF1.TabIndex = 11
        Me.txtOFF1.Text = "0"
        Me.txtOFF1.Value = 0
        Me.txtOFF1.ZeroAlias = "--"
        '
        'labValveClose
        '
        Me.labValveClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValveClose.ForeColor = System.Drawing.Color.White
        Me.labValveClose.Location = New System.Drawing.Point(272, 9)
        Me.labValveClose.Name = "labValveClose"
        Me.labValveClose.Size = New System.Drawing.Size(80, 19)
        Me.labValveClose.TabIndex = 41
        Me.labValveClose.Tag = "labClose"
        Me.labValveClose.Text = "Close"
        Me.labValveClose.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Location = New System.Drawing.Point(146, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 25)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "1."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label2.Location = New System.Drawing.Point(146, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 25)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "2."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOFF2
        '
        Me.txtOFF2.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtOFF2.hasFocus = True
        Me.txtOFF2.isPasswortLabel = False
        Me.txtOFF2.Location = New System.Drawing.Point(275, 75)
        Me.txtOFF2.Name = "txtOFF2"
        Me.txtOFF2.RangeMax = 0
        Me.txtOFF2.RangeMin = 0
        Me.txtOFF2.Size = New System.Drawing.Size(74, 28)
        Me.txtOFF2.TabIndex = 5
        Me.txtOFF2.Text = "0"
        Me.txtOFF2.Value = 0
        Me.txtOFF2.ZeroAlias = "--"
        '
        'txtON2
        '
        Me.txtON2.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtON2.hasFocus = True
        Me.txtON2.isPasswortLabel = False
        Me.txtON2.Location = New System.Drawing.Point(187, 75)
        Me.txtON2.Name = "txtON2"
        Me.txtON2.RangeMax = 0
        Me.txtON2.RangeMin = 0
        Me.txtON2.Size = New System.Drawing.Size(74, 28)
        Me.txtON2.TabIndex = 17
        Me.txtON2.Text = "0"
        Me.txtON2.Value = 0
        Me.txtON2.ZeroAlias = "--"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label3.Location = New System.Drawing.Point(146, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 25)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "3."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOFF3
        '
        Me.txtOFF3.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtOFF3.hasFocus = True
        Me.txtOFF3.isPasswortLabel = False
        Me.txtOFF3.Location = New System.Drawing.Point(275, 121)
        Me.txtOFF3.Name = "txtOFF3"
        Me.txtOFF3.RangeMax = 0
        Me.txtOFF3.RangeMin = 0
        Me.txtOFF3.Size = New System.Drawing.Size(74, 28)
        Me.txtOFF3.TabIndex = 20
        Me.txtOFF3.Text = "0"
        Me.txtOFF3.Value = 0
        Me.txtOFF3.ZeroAlias = "--"
        '
        'txtON3
        '
        Me.txtON3.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtON3.hasFocus = True
        Me.txtON3.isPasswortLabel = False
        Me.txtON3.Location = New System.Drawing.Point(187, 121)
        Me.txtON3.Name = "txtON3"
        Me.txtON3.RangeMax = 0
        Me.txtON3.RangeMin = 0
        Me.txtON3.Size = New System.Drawing.Size(74, 28)
        Me.txtON3.TabIndex = 21
        Me.txtON3.Text = "0"
        Me.txtON3.Value = 0
        Me.txtON3.ZeroAlias = "--"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label4.Location = New System.Drawing.Point(146, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 25)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "4."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOFF4
        '
        Me.txtOFF4.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtOFF4.hasFocus = True
        Me.txtOFF4.isPasswortLabel = False
        Me.txtOFF4.Location = New System.Drawing.Point(275, 164)
        Me.txtOFF4.Name = "txtOFF4"
        Me.txtOFF4.RangeMax = 0
        Me.txtOFF4.RangeMin = 0
        Me.txtOFF4.Size = New System.Drawing.Size(74, 28)
        Me.txtOFF4.TabIndex = 14
        Me.txtOFF4.Text = "0"
        Me.txtOFF4.Value = 0
        Me.txtOFF4.ZeroAlias = "--"
        '
        'txtON4
        '
        Me.txtON4.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtON4.hasFocus = True
        Me.txtON4.isPasswortLabel = False
        Me.txtON4.Location = New System.Drawing.Point(187, 164)
        Me.txtON4.Name = "txtON4"
        Me.txtON4.RangeMax = 0
        Me.txtON4.RangeMin = 0
        Me.txtON4.Size = New System.Drawing.Size(74, 28)
        Me.txtON4.TabIndex = 16
        Me.txtON4.Text = "0"
        Me.txtON4.Value = 0
        Me.txtON4.ZeroAlias = "--"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label5.Location = New System.Drawing.Point(146, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 25)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "5."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOFF5
        '
        Me.txtOFF5.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtOFF5.hasFocus = True
        Me.txtOFF5.isPasswortLabel = False
        Me.txtOFF5.Location = New System.Drawing.Point(275, 208)
        Me.txtOFF5.Name = "txtOFF5"
        Me.txtOFF5.RangeMax = 0
        Me.txtOFF5.RangeMin = 0
        Me.txtOFF5.Size = New System.Drawing.Size(74, 28)
        Me.txtOFF5.TabIndex = 8
        Me.txtOFF5.Text = "0"
        Me.txtOFF5.Value = 0
        Me.txtOFF5.ZeroAlias = "--"
        '
        'txtON5
        '
        Me.txtON5.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtON5.hasFocus = True
        Me.txtON5.isPasswortLabel = False
        Me.txtON5.Location = New System.Drawing.Point(187, 208)
        Me.txtON5.Name = "txtON5"
        Me.txtON5.RangeMax = 0
        Me.txtON5.RangeMin = 0
        Me.txtON5.Size = New System.Drawing.Size(74, 28)
        Me.txtON5.TabIndex = 10
        Me.txtON5.Text = "0"
        Me.txtON5.Value = 0
        Me.txtON5.ZeroAlias = "--"
        '
        'panSetting
        '
        Me.panSetting.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panSetting.Controls.Add(Me.btnInputMode)
        Me.panSetting.Controls.Add(Me.PictureBox_Absolute)
        Me.panSetting.Controls.Add(Me.PictureBox_Relative)
        Me.panSetting.Controls.Add(Me.btnExit)
        Me.panSetting.Controls.Add(Me.btnEnter)
        Me.panSetting.Controls.Add(Me.LabUnit5)
        Me.panSetting.Controls.Add(Me.btnOnOff)
        Me.panSetting.Controls.Add(Me.LabUnit4)
        Me.panSetting.Controls.Add(Me.LabUnit3)
        Me.panSetting.Controls.Add(Me.LabUnit2)
        Me.panSetting.Controls.Add(Me.btnPaste)
        Me.panSetting.Controls.Add(Me.LabUnit1)
        Me.panSetting.Controls.Add(Me.btnCopy)
        Me.panSetting.Controls.Add(Me.txtOFF2)
        Me.panSetting.Controls.Add(Me.Label5)
        Me.panSetting.Controls.Add(Me.txtON1)
        Me.panSetting.Controls.Add(Me.txtOFF5)
        Me.panSetting.Controls.Add(Me.labValveOpen)
        Me.panSetting.Controls.Add(Me.txtON5)
        Me.panSetting.Controls.Add(Me.txtOFF1)
        Me.panSetting.Controls.Add(Me.Label4)
        Me.panSetting.Controls.Add(Me.labValveClose)
        Me.panSetting.Controls.Add(Me.txtOFF4)
        Me.panSetting.Controls.Add(Me.Label1)
        Me.panSetting.Controls.Add(Me.txtON4)
        Me.panSetting.Controls.Add(Me.txtON2)
        Me.panSetting.Controls.Add(Me.Label3)
        Me.panSetting.Controls.Add(Me.Label2)
        Me.panSetting.Controls.Add(Me.txtOFF3)
        Me.panSetting.Controls.Add(Me.txtON3)
        Me.panSetting.Location = New System.Drawing.Point(12, 100)
        Me.panSetting.Name = "panSetting"
        Me.panSetting.Size = New System.Drawing.Size(547, 301)
        Me.panSetting.TabIndex = 2
        '
        'btnInputMode
        '
        Me.btnInputMode.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnInputMode.Checked = False
        Me.btnInputMode.ClickDelay = 0
        Me.btnInputMode.DesignTimeVisible = 0
        Me.btnInputMode.DesktopCompatible = 0
        Me.btnInputMode.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnInputMode.Location = New System.Drawing.Point(408, 9)
        Me.btnInputMode.Name = "btnInputMode"
        Me.btnInputMode.SendStartCurrentMeasurementEvent = False
        Me.btnInputMode.Size = New System.Drawing.Size(125, 48)
        Me.btnInputMode.TabIndex = 30
        Me.btnInputMode.Tag = "btnInputMode"
        Me.btnInputMode.Text = "Eingabemodus"
        Me.btnInputMode.UserActiveImage = Nothing
        Me.btnInputMode.UserDisableImage = Nothing
        Me.btnInputMode.UserPassivImage = Nothing
        '
        'PictureBox_Absolute
        '
        Me.PictureBox_Absolute.Image = CType(resources.GetObject("PictureBox_Absolute.Image"), System.Drawing.Image)
        Me.PictureBox_Absolute.Location = New System.Drawing.Point(408, 63)
        Me.PictureBox_Absolute.Name = "PictureBox_Absolute"
        Me.PictureBox_Absolute.Size = New System.Drawing.Size(125, 73)
        Me.PictureBox_Absolute.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Absolute.TabIndex = 31
        Me.PictureBox_Absolute.TabStop = False
        '
        'PictureBox_Relative
        '
        Me.PictureBox_Relative.Image = CType(resources.GetObject("PictureBox_Relative.Image"), System.Drawing.Image)
        Me.PictureBox_Relative.Location = New System.Drawing.Point(408, 63)
        Me.PictureBox_Relative.Name = "PictureBox_Relative"
        Me.PictureBox_Relative.Size = New System.Drawing.Size(125, 73)
        Me.PictureBox_Relative.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Relative.TabIndex = 32
        Me.PictureBox_Relative.TabStop = False
        '
        'LabUnit5
        '
        Me.LabUnit5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabUnit5.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabUnit5.Location = New System.Drawing.Point(355, 208)
        Me.LabUnit5.Name = "LabUnit5"
        Me.LabUnit5.Size = New System.Drawing.Size(35, 25)
        Me.LabUnit5.TabIndex = 33
        Me.LabUnit5.Text = "... 5"
        '
        'btnOnOff
        '
        Me.btnOnOff.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnOnOff.Checked = False
        Me.btnOnOff.ClickDelay = 0
        Me.btnOnOff.DesignTimeVisible = 0
        Me.btnOnOff.DesktopCompatible = 0
        Me.btnOnOff.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOnOff.Location = New System.Drawing.Point(15, 167)
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.SendStartCurrentMeasurementEvent = False
        Me.btnOnOff.Size = New System.Drawing.Size(125, 48)
        Me.btnOnOff.TabIndex = 17
        Me.btnOnOff.Tag = "btnOnOff"
        Me.btnOnOff.Text = "On/Off"
        Me.btnOnOff.UserActiveImage = Nothing
        Me.btnOnOff.UserDisableImage = Nothing
        Me.btnOnOff.UserPassivImage = Nothing
        '
        'LabUnit4
        '
        Me.LabUnit4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabUnit4.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabUnit4.Location = New System.Drawing.Point(355, 164)
        Me.LabUnit4.Name = "LabUnit4"
        Me.LabUnit4.Size = New System.Drawing.Size(35, 25)
        Me.LabUnit4.TabIndex = 34
        Me.LabUnit4.Text = "... 4"
        '
        'LabUnit3
        '
        Me.LabUnit3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabUnit3.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabUnit3.Location = New System.Drawing.Point(355, 121)
        Me.LabUnit3.Name = "LabUnit3"
        Me.LabUnit3.Size = New System.Drawing.Size(35, 25)
        Me.LabUnit3.TabIndex = 35
        Me.LabUnit3.Text = "... 3"
        '
        'LabUnit2
        '
        Me.LabUnit2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabUnit2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabUnit2.Location = New System.Drawing.Point(355, 78)
        Me.LabUnit2.Name = "LabUnit2"
        Me.LabUnit2.Size = New System.Drawing.Size(35, 25)
        Me.LabUnit2.TabIndex = 36
        Me.LabUnit2.Text = "... 2"
        '
        'btnPaste
        '
        Me.btnPaste.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnPaste.Checked = False
        Me.btnPaste.ClickDelay = 0
        Me.btnPaste.DesignTimeVisible = 0
        Me.btnPaste.DesktopCompatible = 0
        Me.btnPaste.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnPaste.Location = New System.Drawing.Point(15, 63)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.SendStartCurrentMeasurementEvent = False
        Me.btnPaste.Size = New System.Drawing.Size(125, 48)
        Me.btnPaste.TabIndex = 11
        Me.btnPaste.Tag = "btnPaste"
        Me.btnPaste.Text = "Paste"
        Me.btnPaste.UserActiveImage = Nothing
        Me.btnPaste.UserDisableImage = Nothing
        Me.btnPaste.UserPassivImage = Nothing
        '
        'LabUnit1
        '
        Me.LabUnit1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabUnit1.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabUnit1.Location = New System.Drawing.Point(355, 34)
        Me.LabUnit1.Name = "LabUnit1"
        Me.LabUnit1.Size = New System.Drawing.Size(35, 25)
        Me.LabUnit1.TabIndex = 37
        Me.LabUnit1.Text = "... 1"
        '
        'btnCopy
        '
        Me.btnCopy.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnCopy.Checked = False
        Me.btnCopy.ClickDelay = 0
        Me.btnCopy.DesignTimeVisible = 0
        Me.btnCopy.DesktopCompatible = 0
        Me.btnCopy.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnCopy.Location = New System.Drawing.Point(15, 9)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.SendStartCurrentMeasurementEvent = False
        Me.btnCopy.Size = New System.Drawing.Size(125, 48)
        Me.btnCopy.TabIndex = 10
        Me.btnCopy.Tag = "btnCopy"
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.UserActiveImage = Nothing
        Me.btnCopy.UserDisableImage = Nothing
        Me.btnCopy.UserPassivImage = Nothing
        '
        'panManual
        '
        Me.panManual.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panManual.Controls.Add(Me.btnExit2)
        Me.panManual.Controls.Add(Me.btnValveClose)
        Me.panManual.Controls.Add(Me.labValveStateManuell)
        Me.panManual.Controls.Add(Me.btnValveAllClose)
        Me.panManual.Controls.Add(Me.btnValveAllOpen)
        Me.panManual.Controls.Add(Me.btnValveOpen)
        Me.panManual.Location = New System.Drawing.Point(697, 109)
        Me.panManual.Name = "panManual"
        Me.panManual.Size = New System.Drawing.Size(260, 227)
        Me.panManual.TabIndex = 1
        '
        'btnExit2
        '
        Me.btnExit2.ButtonType = SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit2.Checked = False
        Me.btnExit2.ClickDelay = 0
        Me.btnExit2.DesignTimeVisible = 0
        Me.btnExit2.DesktopCompatible = 0
        Me.btnExit2.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit2.Location = New System.Drawing.Point(0, 177)
        Me.btnExit2.Name = "btnExit2"
        Me.btnExit2.SendStartCurrentMeasurementEvent = False
        Me.btnExit2.Size = New System.Drawing.Size(50, 50)
        Me.btnExit2.TabIndex = 45
        Me.btnExit2.Tag = "btnExit"
        Me.btnExit2.Text = "Exit"
        Me.btnExit2.UserActiveImage = Nothing
        Me.btnExit2.UserDisableImage = Nothing
        Me.btnExit2.UserPassivImage = Nothing
        '
        'btnValveClose
        '
        Me.btnValveClose.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnValveClose.Checked = False
        Me.btnValveClose.ClickDelay = 0
        Me.btnValveClose.DesignTimeVisible = 0
        Me.btnValveClose.DesktopCompatible = 0
        Me.btnValveClose.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnValveClose.Location = New System.Drawing.Point(70, 37)
        Me.btnValveClose.Name = "btnValveClose"
        Me.btnValveClose.SendStartCurrentMeasurementEvent = False
        Me.btnValveClose.Size = New System.Drawing.Size(125, 48)
        Me.btnValveClose.TabIndex = 5
        Me.btnValveClose.Tag = "btnValveClose"
        Me.btnValveClose.Text = "Close"
        Me.btnValveClose.UserActiveImage = Nothing
        Me.btnValveClose.UserDisableImage = Nothing
        Me.btnValveClose.UserPassivImage = Nothing
        '
        'labValveStateManuell
        '
        Me.labValveStateManuell.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labValveStateManuell.ForeColor = System.Drawing.Color.White
        Me.labValveStateManuell.Location = New System.Drawing.Point(8, 9)
        Me.labValveStateManuell.Name = "labValveStateManuell"
        Me.labValveStateManuell.Size = New System.Drawing.Size(243, 19)
        Me.labValveStateManuell.TabIndex = 46
        Me.labValveStateManuell.Text = "....."
        Me.labValveStateManuell.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnValveAllClose
        '
        Me.btnValveAllClose.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnValveAllClose.Checked = False
        Me.btnValveAllClose.ClickDelay = 0
        Me.btnValveAllClose.DesignTimeVisible = 0
        Me.btnValveAllClose.DesktopCompatible = 0
        Me.btnValveAllClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.btnValveAllClose.Location = New System.Drawing.Point(135, 110)
        Me.btnValveAllClose.Name = "btnValveAllClose"
        Me.btnValveAllClose.SendStartCurrentMeasurementEvent = False
        Me.btnValveAllClose.Size = New System.Drawing.Size(125, 48)
        Me.btnValveAllClose.TabIndex = 1
        Me.btnValveAllClose.Tag = "btnValveAllClose"
        Me.btnValveAllClose.Text = "Close all"
        Me.btnValveAllClose.UserActiveImage = Nothing
        Me.btnValveAllClose.UserDisableImage = Nothing
        Me.btnValveAllClose.UserPassivImage = Nothing
        '
        'btnValveAllOpen
        '
        Me.btnValveAllOpen.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnValveAllOpen.Checked = False
        Me.btnValveAllOpen.ClickDelay = 0
        Me.btnValveAllOpen.DesignTimeVisible = 0
        Me.btnValveAllOpen.DesktopCompatible = 0
        Me.btnValveAllOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.btnValveAllOpen.Location = New System.Drawing.Point(0, 110)
        Me.btnValveAllOpen.Name = "btnValveAllOpen"
        Me.btnValveAllOpen.SendStartCurrentMeasurementEvent = False
        Me.btnValveAllOpen.Size = New System.Drawing.Size(125, 48)
        Me.btnValveAllOpen.TabIndex = 2
        Me.btnValveAllOpen.Tag = "btnValveAllOpen"
        Me.btnValveAllOpen.Text = "Open all"
        Me.btnValveAllOpen.UserActiveImage = Nothing
        Me.btnValveAllOpen.UserDisableImage = Nothing
        Me.btnValveAllOpen.UserPassivImage = Nothing
        '
        'btnValveOpen
        '
        Me.btnValveOpen.ButtonType = SellatorButton.eButtonType.btBigEmpty
        Me.btnValveOpen.Checked = False
        Me.btnValveOpen.ClickDelay = 0
        Me.btnValveOpen.DesignTimeVisible = 0
        Me.btnValveOpen.DesktopCompatible = 0
        Me.btnValveOpen.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnValveOpen.Location = New System.Drawing.Point(70, 37)
        Me.btnValveOpen.Name = "btnValveOpen"
        Me.btnValveOpen.SendStartCurrentMeasurementEvent = False
        Me.btnValveOpen.Size = New System.Drawing.Size(125, 48)
        Me.btnValveOpen.TabIndex = 4
        Me.btnValveOpen.Tag = "btnValveOpen"
        Me.btnValveOpen.Text = "Open"
        Me.btnValveOpen.UserActiveImage = Nothing
        Me.btnValveOpen.UserDisableImage = Nothing
        Me.btnValveOpen.UserPassivImage = Nothing
        '
        'panChangeChannel
        '
        Me.panChangeChannel.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panChangeChannel.Controls.Add(Me.labLeftNumber)
        Me.panChangeChannel.Controls.Add(Me.btnBack)
        Me.panChangeChannel.Controls.Add(Me.btnForward)
        Me.panChangeChannel.Controls.Add(Me.labRightNumber)
        Me.panChangeChannel.Controls.Add(Me.labMainNumber)
        Me.panChangeChannel.Location = New System.Drawing.Point(151, 38)
        Me.panChangeChannel.Name = "panChangeChannel"
        Me.panChangeChannel.Size = New System.Drawing.Size(259, 60)
        Me.panChangeChannel.TabIndex = 0
        '
        'frmChannelDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(998, 403)
        Me.ControlBox = False
        Me.Controls.Add(Me.panChangeChannel)
        Me.Controls.Add(Me.panManual)
        Me.Controls.Add(Me.panSetting)
        Me.Controls.Add(Me.Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChannelDialog"
        Me.panSetting.ResumeLayout(False)
        Me.panManual.ResumeLayout(False)
        Me.panChangeChannel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnForward As SellatorButton
    Friend WithEvents btnBack As SellatorButton
    Friend WithEvents Header As SellatorHeader
    Friend WithEvents labRightNumber As SellatorLabel
    Friend WithEvents labLeftNumber As SellatorLabel
    Friend WithEvents labMainNumber As SellatorLabel
    Friend WithEvents btnExit As SellatorButton
    Friend WithEvents btnEnter As SellatorButton
    Friend WithEvents labValveOpen As SellatorLabel
    Friend WithEvents txtON1 As SellatorInputLabel
    Friend WithEvents txtOFF1 As SellatorInputLabel
    Friend WithEvents labValveClose As SellatorLabel
    Friend WithEvents Label1 As SellatorLabel
    Friend WithEvents Label2 As SellatorLabel
    Friend WithEvents txtOFF2 As SellatorInputLabel
    Friend WithEvents txtON2 As SellatorInputLabel
    Friend WithEvents Label3 As SellatorLabel
    Friend WithEvents txtOFF3 As SellatorInputLabel
    Friend WithEvents txtON3 As SellatorInputLabel
    Friend WithEvents Label4 As SellatorLabel
    Friend WithEvents txtOFF4 As SellatorInputLabel
    Friend WithEvents txtON4 As SellatorInputLabel
    Friend WithEvents Label5 As SellatorLabel
    Friend WithEvents txtOFF5 As SellatorInputLabel
    Friend WithEvents txtON5 As SellatorInputLabel
    Friend WithEvents panSetting As System.Windows.Forms.Panel
    Friend WithEvents panManual As System.Windows.Forms.Panel
    Friend WithEvents btnValveOpen As SellatorButton
    Friend WithEvents btnValveAllClose As SellatorButton
    Friend WithEvents btnValveAllOpen As SellatorButton
    Friend WithEvents labValveStateManuell As SellatorLabel
    Friend WithEvents LabUnit5 As SellatorLabel
    Friend WithEvents LabUnit4 As SellatorLabel
    Friend WithEvents LabUnit3 As SellatorLabel
    Friend WithEvents LabUnit2 As SellatorLabel
    Friend WithEvents LabUnit1 As SellatorLabel
    Friend WithEvents btnCopy As SellatorButton
    Friend WithEvents btnPaste As SellatorButton
    Friend WithEvents btnOnOff As SellatorButton
    Friend WithEvents btnValveClose As SellatorButton
    Friend WithEvents PictureBox_Relative As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox_Absolute As System.Windows.Forms.PictureBox
    Friend WithEvents btnInputMode As SellatorButton
    Friend WithEvents panChangeChannel As System.Windows.Forms.Panel
    Friend WithEvents btnExit2 As SellatorButton

End Class
