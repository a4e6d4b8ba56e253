<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMSQuickSelect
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
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.btnSetRef = New Sellator.SellatorButton()
        Me.btnSetUnSetComparison = New Sellator.SellatorButton()
        Me.btnRefZone = New Sellator.SellatorButton()
        Me.SellatorHeader = New Sellator.SellatorHeader()
        Me.txtGoodBadUpper = New Sellator.SellatorInputLabel()
        Me.labGoodBadUpper = New Sellator.SellatorLabel()
        Me.labGoodBadLower = New Sellator.SellatorLabel()
        Me.txtGoodBadLower = New Sellator.SellatorInputLabel()
        Me.chkHistory0 = New Sellator.SellatorCheckBox()
        Me.labHistory0 = New Sellator.SellatorLabel()
        Me.labHistory1 = New Sellator.SellatorLabel()
        Me.chkHistory1 = New Sellator.SellatorCheckBox()
        Me.labGrid = New Sellator.SellatorLabel()
        Me.chkGrid = New Sellator.SellatorCheckBox()
        Me.btnExit = New Sellator.SellatorButton()
        Me.btnEnter = New Sellator.SellatorButton()
        Me.labCrossHair = New Sellator.SellatorLabel()
        Me.chkCrossHair = New Sellator.SellatorCheckBox()
        Me.labRefZoneName = New Sellator.SellatorLabel()
        Me.labGoodBad = New Sellator.SellatorLabel()
        Me.labRefChannel = New Sellator.SellatorLabel()
        Me.Label3 = New Sellator.SellatorLabel()
        Me.Label4 = New Sellator.SellatorLabel()
        Me.labRefZone = New Sellator.SellatorLabel()
        Me.labLeftNumber = New Sellator.SellatorLabel()
        Me.btnBack = New Sellator.SellatorButton()
        Me.btnForward = New Sellator.SellatorButton()
        Me.labRightNumber = New Sellator.SellatorLabel()
        Me.labMainNumber = New Sellator.SellatorLabel()
        Me.SuspendLayout()
        '
        'btnSetRef
        '
        Me.btnSetRef.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnSetRef.Checked = False
        Me.btnSetRef.ClickDelay = 0
        Me.btnSetRef.DesignTimeVisible = 0
        Me.btnSetRef.DesktopCompatible = 0
        Me.btnSetRef.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSetRef.Location = New System.Drawing.Point(169, 92)
        Me.btnSetRef.Name = "btnSetRef"
        Me.btnSetRef.SendStartCurrentMeasurementEvent = False
        Me.btnSetRef.Size = New System.Drawing.Size(125, 48)
        Me.btnSetRef.TabIndex = 2
        Me.btnSetRef.Tag = "btnDMSSetDel"
        Me.btnSetRef.Text = "Setzen/Löschen"
        Me.btnSetRef.UserActiveImage = Nothing
        Me.btnSetRef.UserDisableImage = Nothing
        Me.btnSetRef.UserPassivImage = Nothing
        '
        'btnSetUnSetComparison
        '
        Me.btnSetUnSetComparison.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnSetUnSetComparison.Checked = False
        Me.btnSetUnSetComparison.ClickDelay = 0
        Me.btnSetUnSetComparison.DesignTimeVisible = 0
        Me.btnSetUnSetComparison.DesktopCompatible = 0
        Me.btnSetUnSetComparison.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSetUnSetComparison.Location = New System.Drawing.Point(169, 234)
        Me.btnSetUnSetComparison.Name = "btnSetUnSetComparison"
        Me.btnSetUnSetComparison.SendStartCurrentMeasurementEvent = False
        Me.btnSetUnSetComparison.Size = New System.Drawing.Size(125, 48)
        Me.btnSetUnSetComparison.TabIndex = 30
        Me.btnSetUnSetComparison.Tag = "btnDMSSetDel"
        Me.btnSetUnSetComparison.Text = "Setzen/Löschen"
        Me.btnSetUnSetComparison.UserActiveImage = Nothing
        Me.btnSetUnSetComparison.UserDisableImage = Nothing
        Me.btnSetUnSetComparison.UserPassivImage = Nothing
        '
        'btnRefZone
        '
        Me.btnRefZone.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnRefZone.Checked = False
        Me.btnRefZone.ClickDelay = 0
        Me.btnRefZone.DesignTimeVisible = 0
        Me.btnRefZone.DesktopCompatible = 0
        Me.btnRefZone.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefZone.Location = New System.Drawing.Point(169, 180)
        Me.btnRefZone.Name = "btnRefZone"
        Me.btnRefZone.SendStartCurrentMeasurementEvent = False
        Me.btnRefZone.Size = New System.Drawing.Size(125, 48)
        Me.btnRefZone.TabIndex = 29
        Me.btnRefZone.Tag = "btnDMSTemp"
        Me.btnRefZone.Text = "Temperatur"
        Me.btnRefZone.UserActiveImage = Nothing
        Me.btnRefZone.UserDisableImage = Nothing
        Me.btnRefZone.UserPassivImage = Nothing
        '
        'SellatorHeader
        '
        Me.SellatorHeader.GroupText = ""
        Me.SellatorHeader.Location = New System.Drawing.Point(3, 3)
        Me.SellatorHeader.Name = "SellatorHeader"
        Me.SellatorHeader.Size = New System.Drawing.Size(492, 35)
        Me.SellatorHeader.TabIndex = 28
        Me.SellatorHeader.Text = "SellatorHeader1"
        '
        'txtGoodBadUpper
        '
        Me.txtGoodBadUpper.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtGoodBadUpper.hasFocus = False
        Me.txtGoodBadUpper.isPasswortLabel = False
        Me.txtGoodBadUpper.Location = New System.Drawing.Point(343, 101)
        Me.txtGoodBadUpper.Name = "txtGoodBadUpper"
        Me.txtGoodBadUpper.RangeMax = 0R
        Me.txtGoodBadUpper.RangeMin = 0R
        Me.txtGoodBadUpper.Size = New System.Drawing.Size(49, 26)
        Me.txtGoodBadUpper.TabIndex = 27
        Me.txtGoodBadUpper.Text = "0"
        Me.txtGoodBadUpper.Value = 0R
        Me.txtGoodBadUpper.ZeroAlias = ""
        '
        'labGoodBadUpper
        '
        Me.labGoodBadUpper.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labGoodBadUpper.ForeColor = System.Drawing.Color.White
        Me.labGoodBadUpper.Location = New System.Drawing.Point(290, 103)
        Me.labGoodBadUpper.Name = "labGoodBadUpper"
        Me.labGoodBadUpper.Size = New System.Drawing.Size(47, 24)
        Me.labGoodBadUpper.Tag = ""
        Me.labGoodBadUpper.Text = "(+):"
        Me.labGoodBadUpper.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labGoodBadLower
        '
        Me.labGoodBadLower.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labGoodBadLower.ForeColor = System.Drawing.Color.White
        Me.labGoodBadLower.Location = New System.Drawing.Point(294, 133)
        Me.labGoodBadLower.Name = "labGoodBadLower"
        Me.labGoodBadLower.Size = New System.Drawing.Size(43, 24)
        Me.labGoodBadLower.Tag = ""
        Me.labGoodBadLower.Text = "(-):"
        Me.labGoodBadLower.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtGoodBadLower
        '
        Me.txtGoodBadLower.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtGoodBadLower.hasFocus = False
        Me.txtGoodBadLower.isPasswortLabel = False
        Me.txtGoodBadLower.Location = New System.Drawing.Point(343, 133)
        Me.txtGoodBadLower.Name = "txtGoodBadLower"
        Me.txtGoodBadLower.RangeMax = 0R
        Me.txtGoodBadLower.RangeMin = 0R
        Me.txtGoodBadLower.Size = New System.Drawing.Size(49, 26)
        Me.txtGoodBadLower.TabIndex = 25
        Me.txtGoodBadLower.Text = "0"
        Me.txtGoodBadLower.Value = 0R
        Me.txtGoodBadLower.ZeroAlias = ""
        '
        'chkHistory0
        '
        Me.chkHistory0.Checked = False
        Me.chkHistory0.Location = New System.Drawing.Point(169, 285)
        Me.chkHistory0.Name = "chkHistory0"
        Me.chkHistory0.Size = New System.Drawing.Size(32, 32)
        Me.chkHistory0.TabIndex = 23
        Me.chkHistory0.Text = "SellatorCheckBox1"
        '
        'labHistory0
        '
        Me.labHistory0.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHistory0.ForeColor = System.Drawing.Color.White
        Me.labHistory0.Location = New System.Drawing.Point(26, 293)
        Me.labHistory0.Name = "labHistory0"
        Me.labHistory0.Size = New System.Drawing.Size(137, 24)
        Me.labHistory0.Tag = "labDMSLastCruve"
        Me.labHistory0.Text = "Letzte Kurve:"
        Me.labHistory0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labHistory1
        '
        Me.labHistory1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labHistory1.ForeColor = System.Drawing.Color.White
        Me.labHistory1.Location = New System.Drawing.Point(3, 331)
        Me.labHistory1.Name = "labHistory1"
        Me.labHistory1.Size = New System.Drawing.Size(160, 24)
        Me.labHistory1.Tag = "labDMSNextToLastCruve"
        Me.labHistory1.Text = "Vorletzte Kurve:"
        Me.labHistory1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkHistory1
        '
        Me.chkHistory1.Checked = False
        Me.chkHistory1.Location = New System.Drawing.Point(169, 323)
        Me.chkHistory1.Name = "chkHistory1"
        Me.chkHistory1.Size = New System.Drawing.Size(32, 32)
        Me.chkHistory1.TabIndex = 21
        Me.chkHistory1.Text = "SellatorCheckBox2"
        '
        'labGrid
        '
        Me.labGrid.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labGrid.ForeColor = System.Drawing.Color.White
        Me.labGrid.Location = New System.Drawing.Point(262, 293)
        Me.labGrid.Name = "labGrid"
        Me.labGrid.Size = New System.Drawing.Size(137, 24)
        Me.labGrid.Tag = "labDMSHelperLines"
        Me.labGrid.Text = "Hilfslinien:"
        Me.labGrid.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkGrid
        '
        Me.chkGrid.Checked = False
        Me.chkGrid.Location = New System.Drawing.Point(405, 285)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(32, 32)
        Me.chkGrid.TabIndex = 19
        Me.chkGrid.Text = "SellatorCheckBox3"
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(12, 362)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.TabIndex = 17
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(425, 362)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.TabIndex = 16
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'labCrossHair
        '
        Me.labCrossHair.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labCrossHair.ForeColor = System.Drawing.Color.White
        Me.labCrossHair.Location = New System.Drawing.Point(262, 331)
        Me.labCrossHair.Name = "labCrossHair"
        Me.labCrossHair.Size = New System.Drawing.Size(137, 24)
        Me.labCrossHair.Tag = "labDMSCrosshair"
        Me.labCrossHair.Text = "Fadenkreuz:"
        Me.labCrossHair.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkCrossHair
        '
        Me.chkCrossHair.Checked = False
        Me.chkCrossHair.Location = New System.Drawing.Point(405, 323)
        Me.chkCrossHair.Name = "chkCrossHair"
        Me.chkCrossHair.Size = New System.Drawing.Size(32, 32)
        Me.chkCrossHair.TabIndex = 15
        Me.chkCrossHair.Text = "SellatorCheckBox3"
        '
        'labRefZoneName
        '
        Me.labRefZoneName.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRefZoneName.ForeColor = System.Drawing.Color.White
        Me.labRefZoneName.Location = New System.Drawing.Point(300, 191)
        Me.labRefZoneName.Name = "labRefZoneName"
        Me.labRefZoneName.Size = New System.Drawing.Size(142, 24)
        Me.labRefZoneName.Tag = ""
        Me.labRefZoneName.Text = "Düse X"
        '
        'labGoodBad
        '
        Me.labGoodBad.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labGoodBad.ForeColor = System.Drawing.Color.White
        Me.labGoodBad.Location = New System.Drawing.Point(3, 104)
        Me.labGoodBad.Name = "labGoodBad"
        Me.labGoodBad.Size = New System.Drawing.Size(160, 24)
        Me.labGoodBad.Tag = "labDMSBand"
        Me.labGoodBad.Text = "Alarmband:"
        Me.labGoodBad.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labRefChannel
        '
        Me.labRefChannel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRefChannel.ForeColor = System.Drawing.Color.White
        Me.labRefChannel.Location = New System.Drawing.Point(3, 249)
        Me.labRefChannel.Name = "labRefChannel"
        Me.labRefChannel.Size = New System.Drawing.Size(160, 24)
        Me.labRefChannel.Tag = "labRefChannel"
        Me.labRefChannel.Text = "Referenz Kanal:"
        Me.labRefChannel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(405, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 24)
        Me.Label3.Tag = ""
        Me.Label3.Text = "bar"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(405, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 24)
        Me.Label4.Tag = ""
        Me.Label4.Text = "bar"
        '
        'labRefZone
        '
        Me.labRefZone.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labRefZone.ForeColor = System.Drawing.Color.White
        Me.labRefZone.Location = New System.Drawing.Point(21, 191)
        Me.labRefZone.Name = "labRefZone"
        Me.labRefZone.Size = New System.Drawing.Size(142, 24)
        Me.labRefZone.Tag = "labDMSRefZone"
        Me.labRefZone.Text = "Referenzzone:"
        Me.labRefZone.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labLeftNumber
        '
        Me.labLeftNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labLeftNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labLeftNumber.Location = New System.Drawing.Point(86, 60)
        Me.labLeftNumber.Name = "labLeftNumber"
        Me.labLeftNumber.Size = New System.Drawing.Size(35, 25)
        Me.labLeftNumber.Text = "XX"
        Me.labLeftNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnBack
        '
        Me.btnBack.ButtonType = Sellator.SellatorButton.eButtonType.btMiniLeft
        Me.btnBack.Checked = False
        Me.btnBack.ClickDelay = 0
        Me.btnBack.DesignTimeVisible = 0
        Me.btnBack.DesktopCompatible = 0
        Me.btnBack.Location = New System.Drawing.Point(127, 44)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.SendStartCurrentMeasurementEvent = False
        Me.btnBack.Size = New System.Drawing.Size(50, 50)
        Me.btnBack.TabIndex = 4
        Me.btnBack.UserActiveImage = Nothing
        Me.btnBack.UserDisableImage = Nothing
        Me.btnBack.UserPassivImage = Nothing
        '
        'btnForward
        '
        Me.btnForward.ButtonType = Sellator.SellatorButton.eButtonType.btMiniRight
        Me.btnForward.Checked = False
        Me.btnForward.ClickDelay = 0
        Me.btnForward.DesignTimeVisible = 0
        Me.btnForward.DesktopCompatible = 0
        Me.btnForward.Location = New System.Drawing.Point(311, 44)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.SendStartCurrentMeasurementEvent = False
        Me.btnForward.Size = New System.Drawing.Size(50, 50)
        Me.btnForward.TabIndex = 5
        Me.btnForward.UserActiveImage = Nothing
        Me.btnForward.UserDisableImage = Nothing
        Me.btnForward.UserPassivImage = Nothing
        '
        'labRightNumber
        '
        Me.labRightNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.labRightNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labRightNumber.Location = New System.Drawing.Point(364, 60)
        Me.labRightNumber.Name = "labRightNumber"
        Me.labRightNumber.Size = New System.Drawing.Size(35, 25)
        Me.labRightNumber.Text = "XX"
        Me.labRightNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labMainNumber
        '
        Me.labMainNumber.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMainNumber.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.labMainNumber.Location = New System.Drawing.Point(221, 57)
        Me.labMainNumber.Name = "labMainNumber"
        Me.labMainNumber.Size = New System.Drawing.Size(58, 25)
        Me.labMainNumber.Text = "XX"
        Me.labMainNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmDMSQuickSelect
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(499, 431)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSetRef)
        Me.Controls.Add(Me.labLeftNumber)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.labRightNumber)
        Me.Controls.Add(Me.labMainNumber)
        Me.Controls.Add(Me.labRefZone)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.labRefChannel)
        Me.Controls.Add(Me.labGoodBad)
        Me.Controls.Add(Me.labRefZoneName)
        Me.Controls.Add(Me.labCrossHair)
        Me.Controls.Add(Me.chkCrossHair)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.labGrid)
        Me.Controls.Add(Me.chkGrid)
        Me.Controls.Add(Me.labHistory1)
        Me.Controls.Add(Me.chkHistory1)
        Me.Controls.Add(Me.labHistory0)
        Me.Controls.Add(Me.chkHistory0)
        Me.Controls.Add(Me.labGoodBadLower)
        Me.Controls.Add(Me.txtGoodBadLower)
        Me.Controls.Add(Me.labGoodBadUpper)
        Me.Controls.Add(Me.txtGoodBadUpper)
        Me.Controls.Add(Me.SellatorHeader)
        Me.Controls.Add(Me.btnRefZone)
        Me.Controls.Add(Me.btnSetUnSetComparison)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDMSQuickSelect"
        Me.ResumeLayout(False)

    End Sub

    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents btnSetRef As SellatorButton
    Friend WithEvents btnSetUnSetComparison As SellatorButton
    Friend WithEvents btnRefZone As SellatorButton
    Friend WithEvents SellatorHeader As SellatorHeader
    Friend WithEvents txtGoodBadUpper As SellatorInputLabel
    Friend WithEvents labGoodBadUpper As SellatorLabel
    Friend WithEvents labGoodBadLower As SellatorLabel
    Friend WithEvents txtGoodBadLower As SellatorInputLabel
    Friend WithEvents chkHistory0 As SellatorCheckBox
    Friend WithEvents labHistory0 As SellatorLabel
    Friend WithEvents labHistory1 As SellatorLabel
    Friend WithEvents chkHistory1 As SellatorCheckBox
    Friend WithEvents labGrid As SellatorLabel
    Friend WithEvents chkGrid As SellatorCheckBox
    Friend WithEvents btnExit As SellatorButton
    Friend WithEvents btnEnter As SellatorButton
    Friend WithEvents labCrossHair As SellatorLabel
    Friend WithEvents chkCrossHair As SellatorCheckBox
    Friend WithEvents labRefZoneName As SellatorLabel
    Friend WithEvents labGoodBad As SellatorLabel
    Friend WithEvents labRefChannel As SellatorLabel
    Friend WithEvents Label3 As SellatorLabel
    Friend WithEvents Label4 As SellatorLabel
    Friend WithEvents labRefZone As SellatorLabel
    Friend WithEvents labLeftNumber As SellatorLabel
    Friend WithEvents btnBack As SellatorButton
    Friend WithEvents btnForward As SellatorButton
    Friend WithEvents labRightNumber As SellatorLabel
    Friend WithEvents labMainNumber As SellatorLabel
End Class
