<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagDetails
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
        Me.HeaderDiagDetails = New Sellator.SellatorHeader()
        Me.btnEnter = New Sellator.SellatorButton()
        Me.btnExit = New Sellator.SellatorButton()
        Me.labTempUnit = New Sellator.SellatorLabel()
        Me.Label1 = New Sellator.SellatorLabel()
        Me.labDiagSolution = New Sellator.SellatorLabel()
        Me.labTitel = New Sellator.SellatorLabel()
        Me.labReason = New Sellator.SellatorLabel()
        Me.labSolution = New Sellator.SellatorLabel()
        Me.chkSwitchZoneOnOff = New Sellator.SellatorCheckBox()
        Me.labZoneOnOff = New Sellator.SellatorLabel()
        Me.SuspendLayout()
        '
        'HeaderDiagDetails
        '
        Me.HeaderDiagDetails.GroupText = ""
        Me.HeaderDiagDetails.Location = New System.Drawing.Point(3, 3)
        Me.HeaderDiagDetails.Name = "HeaderDiagDetails"
        Me.HeaderDiagDetails.Size = New System.Drawing.Size(631, 35)
        Me.HeaderDiagDetails.Tag = "HeaderDiagDetails"
        Me.HeaderDiagDetails.Text = "Diagnose Details"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(572, 360)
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
        Me.btnExit.Location = New System.Drawing.Point(8, 360)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'labTempUnit
        '
        Me.labTempUnit.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labTempUnit.ForeColor = System.Drawing.Color.White
        Me.labTempUnit.Location = New System.Drawing.Point(20, 126)
        Me.labTempUnit.Name = "labTempUnit"
        Me.labTempUnit.Size = New System.Drawing.Size(206, 24)
        Me.labTempUnit.Tag = "labDiagReason"
        Me.labTempUnit.Text = "Ursache:"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(20, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(206, 24)
        Me.Label1.Tag = "labDiagTitle"
        Me.Label1.Text = "Problem:"
        '
        'labDiagSolution
        '
        Me.labDiagSolution.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labDiagSolution.ForeColor = System.Drawing.Color.White
        Me.labDiagSolution.Location = New System.Drawing.Point(20, 234)
        Me.labDiagSolution.Name = "labDiagSolution"
        Me.labDiagSolution.Size = New System.Drawing.Size(206, 24)
        Me.labDiagSolution.Tag = "labDiagSolution"
        Me.labDiagSolution.Text = "Lösungsvorschlag:"
        '
        'labTitel
        '
        Me.labTitel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labTitel.ForeColor = System.Drawing.Color.White
        Me.labTitel.Location = New System.Drawing.Point(20, 87)
        Me.labTitel.Name = "labTitel"
        Me.labTitel.Size = New System.Drawing.Size(602, 24)
        Me.labTitel.Tag = ""
        Me.labTitel.Text = "......"
        '
        'labReason
        '
        Me.labReason.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labReason.ForeColor = System.Drawing.Color.White
        Me.labReason.Location = New System.Drawing.Point(20, 150)
        Me.labReason.Name = "labReason"
        Me.labReason.Size = New System.Drawing.Size(602, 76)
        Me.labReason.Tag = ""
        Me.labReason.Text = "......" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "......" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "......"
        '
        'labSolution
        '
        Me.labSolution.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labSolution.ForeColor = System.Drawing.Color.White
        Me.labSolution.Location = New System.Drawing.Point(20, 258)
        Me.labSolution.Name = "labSolution"
        Me.labSolution.Size = New System.Drawing.Size(602, 94)
        Me.labSolution.Tag = ""
        Me.labSolution.Text = "......" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "......" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "......"
        '
        'chkSwitchZoneOnOff
        '
        Me.chkSwitchZoneOnOff.Checked = False
        Me.chkSwitchZoneOnOff.Location = New System.Drawing.Point(215, 372)
        Me.chkSwitchZoneOnOff.Name = "chkSwitchZoneOnOff"
        Me.chkSwitchZoneOnOff.Size = New System.Drawing.Size(32, 32)
        '
        'labZoneOnOff
        '
        Me.labZoneOnOff.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labZoneOnOff.ForeColor = System.Drawing.Color.White
        Me.labZoneOnOff.Location = New System.Drawing.Point(251, 376)
        Me.labZoneOnOff.Name = "labZoneOnOff"
        Me.labZoneOnOff.Size = New System.Drawing.Size(248, 24)
        Me.labZoneOnOff.Tag = ""
        Me.labZoneOnOff.Text = "Zone Ein/Aus schalten"
        '
        'frmDiagDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(638, 427)
        Me.ControlBox = False
        Me.Controls.Add(Me.labZoneOnOff)
        Me.Controls.Add(Me.chkSwitchZoneOnOff)
        Me.Controls.Add(Me.labSolution)
        Me.Controls.Add(Me.labReason)
        Me.Controls.Add(Me.labTitel)
        Me.Controls.Add(Me.labDiagSolution)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.labTempUnit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.HeaderDiagDetails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDiagDetails"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderDiagDetails As Sellator.SellatorHeader
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents labTempUnit As Sellator.SellatorLabel
    Friend WithEvents Label1 As Sellator.SellatorLabel
    Friend WithEvents labDiagSolution As Sellator.SellatorLabel
    Friend WithEvents labTitel As Sellator.SellatorLabel
    Friend WithEvents labReason As Sellator.SellatorLabel
    Friend WithEvents labSolution As Sellator.SellatorLabel
    Friend WithEvents chkSwitchZoneOnOff As Sellator.SellatorCheckBox
    Friend WithEvents labZoneOnOff As Sellator.SellatorLabel
End Class
