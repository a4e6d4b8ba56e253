<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMSSettings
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
        Me.btnExit = New Sellator.SellatorButton
        Me.btnEnter = New Sellator.SellatorButton
        Me.panBoxes = New System.Windows.Forms.Panel
        Me.SellatorHeader1 = New Sellator.SellatorHeader
        Me.btnLeft = New Sellator.SellatorButton
        Me.btnRight = New Sellator.SellatorButton
        Me.txtDMSChannelCount = New Sellator.SellatorInputLabel
        Me.labZoneCount = New Sellator.SellatorLabel
        Me.txtMaxPressure = New Sellator.SellatorInputLabel
        Me.Label1 = New Sellator.SellatorLabel
        Me.txtCycleTime = New Sellator.SellatorInputLabel
        Me.Label2 = New Sellator.SellatorLabel
        Me.Label16 = New Sellator.SellatorLabel
        Me.Label3 = New Sellator.SellatorLabel
        Me.chkInvertAlarm = New Sellator.SellatorCheckBox
        Me.labInvertAlarm = New Sellator.SellatorLabel
        Me.txtMaximumBadCount = New Sellator.SellatorInputLabel
        Me.Label4 = New Sellator.SellatorLabel
        Me.Label5 = New Sellator.SellatorLabel
        Me.cmbPerCount = New Sellator.SellatorComboBox
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(12, 405)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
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
        Me.btnEnter.Location = New System.Drawing.Point(688, 405)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'panBoxes
        '
        Me.panBoxes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panBoxes.Location = New System.Drawing.Point(12, 181)
        Me.panBoxes.Name = "panBoxes"
        Me.panBoxes.Size = New System.Drawing.Size(736, 222)
        Me.panBoxes.Visible = False
        '
        'SellatorHeader1
        '
        Me.SellatorHeader1.GroupText = ""
        Me.SellatorHeader1.Location = New System.Drawing.Point(3, 3)
        Me.SellatorHeader1.Name = "SellatorHeader1"
        Me.SellatorHeader1.Size = New System.Drawing.Size(753, 35)
        Me.SellatorHeader1.Tag = "labDMSSettings"
        Me.SellatorHeader1.Text = "DMS Einstellungen"
        '
        'btnLeft
        '
        Me.btnLeft.ButtonType = Sellator.SellatorButton.eButtonType.btLeft
        Me.btnLeft.Checked = False
        Me.btnLeft.ClickDelay = 0
        Me.btnLeft.DesignTimeVisible = 0
        Me.btnLeft.DesktopCompatible = 0
        Me.btnLeft.Location = New System.Drawing.Point(12, 44)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.SendStartCurrentMeasurementEvent = False
        Me.btnLeft.Size = New System.Drawing.Size(60, 60)
        Me.btnLeft.UserActiveImage = Nothing
        Me.btnLeft.UserDisableImage = Nothing
        Me.btnLeft.UserPassivImage = Nothing
        '
        'btnRight
        '
        Me.btnRight.ButtonType = Sellator.SellatorButton.eButtonType.btRight
        Me.btnRight.Checked = False
        Me.btnRight.ClickDelay = 0
        Me.btnRight.DesignTimeVisible = 0
        Me.btnRight.DesktopCompatible = 0
        Me.btnRight.Location = New System.Drawing.Point(685, 44)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.SendStartCurrentMeasurementEvent = False
        Me.btnRight.Size = New System.Drawing.Size(60, 60)
        Me.btnRight.UserActiveImage = Nothing
        Me.btnRight.UserDisableImage = Nothing
        Me.btnRight.UserPassivImage = Nothing
        '
        'txtDMSChannelCount
        '
        Me.txtDMSChannelCount.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtDMSChannelCount.hasFocus = False
        Me.txtDMSChannelCount.isPasswortLabel = False
        Me.txtDMSChannelCount.Location = New System.Drawing.Point(123, 106)
        Me.txtDMSChannelCount.Name = "txtDMSChannelCount"
        Me.txtDMSChannelCount.RangeMax = 0
        Me.txtDMSChannelCount.RangeMin = 0
        Me.txtDMSChannelCount.Size = New System.Drawing.Size(49, 26)
        Me.txtDMSChannelCount.Text = "0"
        Me.txtDMSChannelCount.Value = 0
        Me.txtDMSChannelCount.ZeroAlias = ""
        '
        'labZoneCount
        '
        Me.labZoneCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labZoneCount.ForeColor = System.Drawing.Color.White
        Me.labZoneCount.Location = New System.Drawing.Point(12, 108)
        Me.labZoneCount.Name = "labZoneCount"
        Me.labZoneCount.Size = New System.Drawing.Size(105, 24)
        Me.labZoneCount.Tag = "labDMSChannels"
        Me.labZoneCount.Text = "Kanäle:"
        Me.labZoneCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMaxPressure
        '
        Me.txtMaxPressure.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtMaxPressure.hasFocus = False
        Me.txtMaxPressure.isPasswortLabel = False
        Me.txtMaxPressure.Location = New System.Drawing.Point(370, 106)
        Me.txtMaxPressure.Name = "txtMaxPressure"
        Me.txtMaxPressure.RangeMax = 0
        Me.txtMaxPressure.RangeMin = 0
        Me.txtMaxPressure.Size = New System.Drawing.Size(49, 26)
        Me.txtMaxPressure.Text = "0"
        Me.txtMaxPressure.Value = 0
        Me.txtMaxPressure.ZeroAlias = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(178, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 24)
        Me.Label1.Tag = "labDMSMaxPressure"
        Me.Label1.Text = "Maximaldruck:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCycleTime
        '
        Me.txtCycleTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtCycleTime.hasFocus = False
        Me.txtCycleTime.isPasswortLabel = False
        Me.txtCycleTime.Location = New System.Drawing.Point(631, 106)
        Me.txtCycleTime.Name = "txtCycleTime"
        Me.txtCycleTime.RangeMax = 0
        Me.txtCycleTime.RangeMin = 0
        Me.txtCycleTime.Size = New System.Drawing.Size(49, 26)
        Me.txtCycleTime.Text = "0"
        Me.txtCycleTime.Value = 0
        Me.txtCycleTime.ZeroAlias = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(480, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 24)
        Me.Label2.Tag = "labDMSCycleTime"
        Me.Label2.Text = "Zykluszeit:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(425, 108)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 24)
        Me.Label16.Text = "bar"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(686, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 24)
        Me.Label3.Tag = "labDMSSeconds"
        Me.Label3.Text = "sec"
        '
        'chkInvertAlarm
        '
        Me.chkInvertAlarm.Checked = False
        Me.chkInvertAlarm.Location = New System.Drawing.Point(439, 417)
        Me.chkInvertAlarm.Name = "chkInvertAlarm"
        Me.chkInvertAlarm.Size = New System.Drawing.Size(32, 32)
        '
        'labInvertAlarm
        '
        Me.labInvertAlarm.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labInvertAlarm.ForeColor = System.Drawing.Color.White
        Me.labInvertAlarm.Location = New System.Drawing.Point(78, 425)
        Me.labInvertAlarm.Name = "labInvertAlarm"
        Me.labInvertAlarm.Size = New System.Drawing.Size(355, 24)
        Me.labInvertAlarm.Tag = "labDMSWastageInvert"
        Me.labInvertAlarm.Text = "Kontakt Ausschussweiche invertieren:"
        Me.labInvertAlarm.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMaximumBadCount
        '
        Me.txtMaximumBadCount.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtMaximumBadCount.hasFocus = False
        Me.txtMaximumBadCount.isPasswortLabel = False
        Me.txtMaximumBadCount.Location = New System.Drawing.Point(370, 147)
        Me.txtMaximumBadCount.Name = "txtMaximumBadCount"
        Me.txtMaximumBadCount.RangeMax = 0
        Me.txtMaximumBadCount.RangeMin = 0
        Me.txtMaximumBadCount.Size = New System.Drawing.Size(49, 26)
        Me.txtMaximumBadCount.Text = "0"
        Me.txtMaximumBadCount.Value = 0
        Me.txtMaximumBadCount.ZeroAlias = ""
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(152, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(212, 24)
        Me.Label4.Tag = "labDMSMaxWasteage"
        Me.Label4.Text = "Maximaler Ausschuss:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(425, 147)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 24)
        Me.Label5.Text = "% pro"
        '
        'cmbPerCount
        '
        Me.cmbPerCount.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbPerCount.Location = New System.Drawing.Point(516, 140)
        Me.cmbPerCount.Name = "cmbPerCount"
        Me.cmbPerCount.SelectedIndex = -1
        Me.cmbPerCount.SelectedItem = Nothing
        Me.cmbPerCount.Size = New System.Drawing.Size(200, 35)
        Me.cmbPerCount.Text = "SellatorComboBox1"
        '
        'frmDMSSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(760, 472)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmbPerCount)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtMaximumBadCount)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.labInvertAlarm)
        Me.Controls.Add(Me.chkInvertAlarm)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtCycleTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMaxPressure)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDMSChannelCount)
        Me.Controls.Add(Me.labZoneCount)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.btnLeft)
        Me.Controls.Add(Me.SellatorHeader1)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.panBoxes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDMSSettings"
        Me.Text = "frmDMSChannelMapping"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents panBoxes As System.Windows.Forms.Panel
    Friend WithEvents SellatorHeader1 As Sellator.SellatorHeader
    Friend WithEvents btnLeft As Sellator.SellatorButton
    Friend WithEvents btnRight As Sellator.SellatorButton
    Friend WithEvents txtDMSChannelCount As Sellator.SellatorInputLabel
    Friend WithEvents labZoneCount As Sellator.SellatorLabel
    Friend WithEvents txtMaxPressure As Sellator.SellatorInputLabel
    Friend WithEvents Label1 As Sellator.SellatorLabel
    Friend WithEvents txtCycleTime As Sellator.SellatorInputLabel
    Friend WithEvents Label2 As Sellator.SellatorLabel
    Friend WithEvents Label16 As Sellator.SellatorLabel
    Friend WithEvents Label3 As Sellator.SellatorLabel
    Friend WithEvents chkInvertAlarm As Sellator.SellatorCheckBox
    Friend WithEvents labInvertAlarm As Sellator.SellatorLabel
    Friend WithEvents txtMaximumBadCount As Sellator.SellatorInputLabel
    Friend WithEvents Label4 As Sellator.SellatorLabel
    Friend WithEvents Label5 As Sellator.SellatorLabel
    Friend WithEvents cmbPerCount As Sellator.SellatorComboBox
End Class
