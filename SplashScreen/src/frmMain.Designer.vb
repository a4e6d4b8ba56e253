<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container
        Me.picSplashScreen = New System.Windows.Forms.PictureBox
        Me.TimerRunningState = New System.Windows.Forms.Timer
        Me.panDeviceInit = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.txtZoneCount = New System.Windows.Forms.TextBox
        Me.txtSerialNumber = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.InputPanelDeviceInit = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.panSellatorService1 = New System.Windows.Forms.Panel
        Me.panUpdate = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnDoUpdate = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.panService = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnStartService = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.panSellatorService2 = New System.Windows.Forms.Panel
        Me.panPairing = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnPairing = New System.Windows.Forms.Button
        Me.panDeviceInit.SuspendLayout()
        Me.panUpdate.SuspendLayout()
        Me.panService.SuspendLayout()
        Me.panPairing.SuspendLayout()
        Me.SuspendLayout()
        '
        'picSplashScreen
        '
        Me.picSplashScreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSplashScreen.Location = New System.Drawing.Point(0, 0)
        Me.picSplashScreen.Name = "picSplashScreen"
        Me.picSplashScreen.Size = New System.Drawing.Size(800, 480)
        '
        'TimerRunningState
        '
        Me.TimerRunningState.Interval = 1000
        '
        'panDeviceInit
        '
        Me.panDeviceInit.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panDeviceInit.Controls.Add(Me.Label3)
        Me.panDeviceInit.Controls.Add(Me.btnSave)
        Me.panDeviceInit.Controls.Add(Me.txtZoneCount)
        Me.panDeviceInit.Controls.Add(Me.txtSerialNumber)
        Me.panDeviceInit.Controls.Add(Me.Label2)
        Me.panDeviceInit.Controls.Add(Me.Label1)
        Me.panDeviceInit.Location = New System.Drawing.Point(484, 29)
        Me.panDeviceInit.Name = "panDeviceInit"
        Me.panDeviceInit.Size = New System.Drawing.Size(287, 212)
        Me.panDeviceInit.Visible = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(45, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 23)
        Me.Label3.Text = "Geräte Initialisierung"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Location = New System.Drawing.Point(131, 169)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(138, 32)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "Gerät initialisieren"
        '
        'txtZoneCount
        '
        Me.txtZoneCount.Location = New System.Drawing.Point(12, 129)
        Me.txtZoneCount.Name = "txtZoneCount"
        Me.txtZoneCount.Size = New System.Drawing.Size(109, 23)
        Me.txtZoneCount.TabIndex = 4
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(12, 65)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(257, 23)
        Me.txtSerialNumber.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(12, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 23)
        Me.Label2.Text = "Zonenanzahl:"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.Location = New System.Drawing.Point(12, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 23)
        Me.Label1.Text = "Seriennummer:"
        '
        'panSellatorService1
        '
        Me.panSellatorService1.Location = New System.Drawing.Point(39, 331)
        Me.panSellatorService1.Name = "panSellatorService1"
        Me.panSellatorService1.Size = New System.Drawing.Size(181, 58)
        Me.panSellatorService1.Visible = False
        '
        'panUpdate
        '
        Me.panUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panUpdate.Controls.Add(Me.Label4)
        Me.panUpdate.Controls.Add(Me.btnDoUpdate)
        Me.panUpdate.Controls.Add(Me.Label6)
        Me.panUpdate.Location = New System.Drawing.Point(484, 278)
        Me.panUpdate.Name = "panUpdate"
        Me.panUpdate.Size = New System.Drawing.Size(287, 144)
        Me.panUpdate.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label4.Location = New System.Drawing.Point(45, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(184, 23)
        Me.Label4.Text = "Device Update"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDoUpdate
        '
        Me.btnDoUpdate.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDoUpdate.Location = New System.Drawing.Point(131, 99)
        Me.btnDoUpdate.Name = "btnDoUpdate"
        Me.btnDoUpdate.Size = New System.Drawing.Size(138, 32)
        Me.btnDoUpdate.TabIndex = 5
        Me.btnDoUpdate.Text = "start update"
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label6.Location = New System.Drawing.Point(12, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(257, 23)
        Me.Label6.Text = "Software update found on USB stick"
        '
        'panService
        '
        Me.panService.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panService.Controls.Add(Me.Label5)
        Me.panService.Controls.Add(Me.btnStartService)
        Me.panService.Controls.Add(Me.Label7)
        Me.panService.Location = New System.Drawing.Point(393, 247)
        Me.panService.Name = "panService"
        Me.panService.Size = New System.Drawing.Size(287, 144)
        Me.panService.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(45, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(184, 23)
        Me.Label5.Text = "Service Modul"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnStartService
        '
        Me.btnStartService.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnStartService.Location = New System.Drawing.Point(131, 99)
        Me.btnStartService.Name = "btnStartService"
        Me.btnStartService.Size = New System.Drawing.Size(138, 32)
        Me.btnStartService.TabIndex = 5
        Me.btnStartService.Text = "start service"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label7.Location = New System.Drawing.Point(12, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(257, 23)
        Me.Label7.Text = "Master key found on USB stick"
        '
        'panSellatorService2
        '
        Me.panSellatorService2.Location = New System.Drawing.Point(39, 4)
        Me.panSellatorService2.Name = "panSellatorService2"
        Me.panSellatorService2.Size = New System.Drawing.Size(181, 58)
        Me.panSellatorService2.Visible = False
        '
        'panPairing
        '
        Me.panPairing.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panPairing.Controls.Add(Me.Label8)
        Me.panPairing.Controls.Add(Me.btnPairing)
        Me.panPairing.Location = New System.Drawing.Point(610, 29)
        Me.panPairing.Name = "panPairing"
        Me.panPairing.Size = New System.Drawing.Size(161, 110)
        Me.panPairing.Visible = False
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label8.Location = New System.Drawing.Point(3, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(155, 23)
        Me.Label8.Text = "Master-slave mode"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnPairing
        '
        Me.btnPairing.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPairing.Location = New System.Drawing.Point(9, 54)
        Me.btnPairing.Name = "btnPairing"
        Me.btnPairing.Size = New System.Drawing.Size(138, 32)
        Me.btnPairing.TabIndex = 5
        Me.btnPairing.Text = "Start as slave"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(800, 480)
        Me.ControlBox = False
        Me.Controls.Add(Me.panPairing)
        Me.Controls.Add(Me.panSellatorService2)
        Me.Controls.Add(Me.panService)
        Me.Controls.Add(Me.panUpdate)
        Me.Controls.Add(Me.panSellatorService1)
        Me.Controls.Add(Me.panDeviceInit)
        Me.Controls.Add(Me.picSplashScreen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMain"
        Me.panDeviceInit.ResumeLayout(False)
        Me.panUpdate.ResumeLayout(False)
        Me.panService.ResumeLayout(False)
        Me.panPairing.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picSplashScreen As System.Windows.Forms.PictureBox
    Friend WithEvents TimerRunningState As System.Windows.Forms.Timer
    Friend WithEvents panDeviceInit As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtZoneCount As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents InputPanelDeviceInit As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents panSellatorService1 As System.Windows.Forms.Panel
    Friend WithEvents panUpdate As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnDoUpdate As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents panService As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnStartService As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents panSellatorService2 As System.Windows.Forms.Panel
    Friend WithEvents panPairing As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnPairing As System.Windows.Forms.Button

End Class
