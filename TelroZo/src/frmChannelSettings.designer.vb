<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannelSettings
    Inherits Sellator.SellatorForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Header = New Sellator.SellatorHeader
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.PanelChannel = New System.Windows.Forms.Panel
        Me.Label1 = New Sellator.SellatorLabel
        Me.labAutoCount = New Sellator.SellatorLabel
        Me.chkAutoCount = New Sellator.SellatorCheckBox
        Me.labZoneName = New Sellator.SellatorLabel
        Me.txtSenitivity = New Sellator.SellatorInputLabel
        Me.txtRefZone = New Sellator.SellatorInputLabel
        Me.Label5 = New Sellator.SellatorLabel
        Me.labDMSZone = New Sellator.SellatorLabel
        Me.SellatorButton1 = New Sellator.SellatorButton
        Me.btnLeft = New Sellator.SellatorButton
        Me.btnRight = New Sellator.SellatorButton
        Me.PanelChannel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Header
        '
        Me.Header.GroupText = ""
        Me.Header.Location = New System.Drawing.Point(3, 3)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(311, 35)
        Me.Header.TabIndex = 7
        Me.Header.Text = "Kanal X"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(255, 275)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter.TabIndex = 0
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(12, 275)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(50, 50)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'PanelChannel
        '
        Me.PanelChannel.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.PanelChannel.Controls.Add(Me.Label1)
        Me.PanelChannel.Controls.Add(Me.labAutoCount)
        Me.PanelChannel.Controls.Add(Me.chkAutoCount)
        Me.PanelChannel.Controls.Add(Me.labZoneName)
        Me.PanelChannel.Controls.Add(Me.txtSenitivity)
        Me.PanelChannel.Controls.Add(Me.txtRefZone)
        Me.PanelChannel.Controls.Add(Me.Label5)
        Me.PanelChannel.Controls.Add(Me.labDMSZone)
        Me.PanelChannel.Location = New System.Drawing.Point(12, 49)
        Me.PanelChannel.Name = "PanelChannel"
        Me.PanelChannel.Size = New System.Drawing.Size(293, 216)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(181, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 25)
        Me.Label1.Text = "pC/bar"
        '
        'labAutoCount
        '
        Me.labAutoCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAutoCount.ForeColor = System.Drawing.Color.White
        Me.labAutoCount.Location = New System.Drawing.Point(15, 165)
        Me.labAutoCount.Name = "labAutoCount"
        Me.labAutoCount.Size = New System.Drawing.Size(148, 24)
        Me.labAutoCount.Tag = "labAutoZählen"
        Me.labAutoCount.Text = "autom. Zählen:"
        Me.labAutoCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAutoCount
        '
        Me.chkAutoCount.Checked = False
        Me.chkAutoCount.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.chkAutoCount.Location = New System.Drawing.Point(173, 157)
        Me.chkAutoCount.Name = "chkAutoCount"
        Me.chkAutoCount.Size = New System.Drawing.Size(32, 32)
        Me.chkAutoCount.TabIndex = 23
        Me.chkAutoCount.Text = "SellatorCheckBox1"
        '
        'labZoneName
        '
        Me.labZoneName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labZoneName.ForeColor = System.Drawing.Color.White
        Me.labZoneName.Location = New System.Drawing.Point(182, 51)
        Me.labZoneName.Name = "labZoneName"
        Me.labZoneName.Size = New System.Drawing.Size(117, 25)
        Me.labZoneName.Text = "ZonenName"
        '
        'txtSenitivity
        '
        Me.txtSenitivity.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtSenitivity.hasFocus = False
        Me.txtSenitivity.isPasswortLabel = False
        Me.txtSenitivity.Location = New System.Drawing.Point(123, 109)
        Me.txtSenitivity.Name = "txtSenitivity"
        Me.txtSenitivity.RangeMax = 0
        Me.txtSenitivity.RangeMin = 0
        Me.txtSenitivity.Size = New System.Drawing.Size(52, 23)
        Me.txtSenitivity.TabIndex = 0
        Me.txtSenitivity.Value = 0
        Me.txtSenitivity.ZeroAlias = ""
        '
        'txtRefZone
        '
        Me.txtRefZone.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtRefZone.hasFocus = False
        Me.txtRefZone.isPasswortLabel = False
        Me.txtRefZone.Location = New System.Drawing.Point(124, 48)
        Me.txtRefZone.Name = "txtRefZone"
        Me.txtRefZone.RangeMax = 0
        Me.txtRefZone.RangeMin = 0
        Me.txtRefZone.Size = New System.Drawing.Size(51, 23)
        Me.txtRefZone.TabIndex = 1
        Me.txtRefZone.Value = 0
        Me.txtRefZone.ZeroAlias = ""
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(-41, 109)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(158, 31)
        Me.Label5.Tag = "labDMSSensor"
        Me.Label5.Text = "Sensor:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labDMSZone
        '
        Me.labDMSZone.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labDMSZone.ForeColor = System.Drawing.Color.White
        Me.labDMSZone.Location = New System.Drawing.Point(-23, 48)
        Me.labDMSZone.Name = "labDMSZone"
        Me.labDMSZone.Size = New System.Drawing.Size(140, 25)
        Me.labDMSZone.Tag = "labDMSLinkedZone"
        Me.labDMSZone.Text = "Regelzone:"
        Me.labDMSZone.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SellatorButton1
        '
        Me.SellatorButton1.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.SellatorButton1.Checked = False
        Me.SellatorButton1.ClickDelay = 0
        Me.SellatorButton1.DesignTimeVisible = 0
        Me.SellatorButton1.DesktopCompatible = 0
        Me.SellatorButton1.Location = New System.Drawing.Point(294, -103)
        Me.SellatorButton1.Name = "SellatorButton1"
        Me.SellatorButton1.SendStartCurrentMeasurementEvent = False
        Me.SellatorButton1.Size = New System.Drawing.Size(60, 60)
        Me.SellatorButton1.TabIndex = 4
        Me.SellatorButton1.Text = "SellatorButton1"
        Me.SellatorButton1.UserActiveImage = Nothing
        Me.SellatorButton1.UserDisableImage = Nothing
        Me.SellatorButton1.UserPassivImage = Nothing
        '
        'btnLeft
        '
        Me.btnLeft.ButtonType = Sellator.SellatorButton.eButtonType.btMiniLeft
        Me.btnLeft.Checked = False
        Me.btnLeft.ClickDelay = 0
        Me.btnLeft.DesignTimeVisible = 0
        Me.btnLeft.DesktopCompatible = 0
        Me.btnLeft.Location = New System.Drawing.Point(12, 44)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.SendStartCurrentMeasurementEvent = False
        Me.btnLeft.Size = New System.Drawing.Size(50, 50)
        Me.btnLeft.TabIndex = 2
        Me.btnLeft.UserActiveImage = Nothing
        Me.btnLeft.UserDisableImage = Nothing
        Me.btnLeft.UserPassivImage = Nothing
        '
        'btnRight
        '
        Me.btnRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRight.ButtonType = Sellator.SellatorButton.eButtonType.btMiniRight
        Me.btnRight.Checked = False
        Me.btnRight.ClickDelay = 0
        Me.btnRight.DesignTimeVisible = 0
        Me.btnRight.DesktopCompatible = 0
        Me.btnRight.Location = New System.Drawing.Point(256, 44)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.SendStartCurrentMeasurementEvent = False
        Me.btnRight.Size = New System.Drawing.Size(50, 50)
        Me.btnRight.TabIndex = 3
        Me.btnRight.UserActiveImage = Nothing
        Me.btnRight.UserDisableImage = Nothing
        Me.btnRight.UserPassivImage = Nothing
        '
        'frmChannelSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(318, 337)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnLeft)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.SellatorButton1)
        Me.Controls.Add(Me.PanelChannel)
        Me.Controls.Add(Me.Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChannelSettings"
        Me.PanelChannel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Header As SellatorHeader
    Friend WithEvents btnEnter As SellatorButton
    Friend WithEvents btnExit As SellatorButton
    Friend WithEvents PanelChannel As System.Windows.Forms.Panel
    Friend WithEvents SellatorButton1 As SellatorButton
    Friend WithEvents btnLeft As SellatorButton
    Friend WithEvents btnRight As SellatorButton
    Friend WithEvents txtSenitivity As SellatorInputLabel
    Friend WithEvents txtRefZone As SellatorInputLabel
    Friend WithEvents Label5 As SellatorLabel
    Friend WithEvents labDMSZone As SellatorLabel
    Friend WithEvents labZoneName As SellatorLabel
    Friend WithEvents labAutoCount As SellatorLabel
    Friend WithEvents chkAutoCount As SellatorCheckBox
    Friend WithEvents Label1 As SellatorLabel
End Class
