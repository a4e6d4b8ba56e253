<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartTimer
    Inherits SellatorForm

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
        Me.btnExit = New Sellator.SellatorButton
        Me.btnStart = New Sellator.SellatorButton
        Me.btnDirectStart = New Sellator.SellatorButton
        Me.btnDateMinus = New Sellator.SellatorButton
        Me.btnDateAdd = New Sellator.SellatorButton
        Me.btnTimeMinus = New Sellator.SellatorButton
        Me.btnTimeAdd = New Sellator.SellatorButton
        Me.HeaderStartTimer = New Sellator.SellatorHeader
        Me.labDate = New Sellator.SellatorLabel
        Me.labTime = New Sellator.SellatorLabel
        Me.TimerStartup = New System.Windows.Forms.Timer
        Me.chkStartWithReduction = New Sellator.SellatorCheckBox
        Me.labAlarmContactInverse = New Sellator.SellatorLabel
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Location = New System.Drawing.Point(14, 261)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnStart
        '
        Me.btnStart.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnStart.Checked = False
        Me.btnStart.ClickDelay = 0
        Me.btnStart.DesignTimeVisible = 0
        Me.btnStart.DesktopCompatible = 0
        Me.btnStart.Location = New System.Drawing.Point(247, 261)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.SendStartCurrentMeasurementEvent = False
        Me.btnStart.Size = New System.Drawing.Size(60, 60)
        Me.btnStart.Tag = "btnStartTimer"
        Me.btnStart.Text = "Start"
        Me.btnStart.UserActiveImage = Nothing
        Me.btnStart.UserDisableImage = Nothing
        Me.btnStart.UserPassivImage = Nothing
        '
        'btnDirectStart
        '
        Me.btnDirectStart.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDirectStart.Checked = False
        Me.btnDirectStart.ClickDelay = 0
        Me.btnDirectStart.DesignTimeVisible = 0
        Me.btnDirectStart.DesktopCompatible = 0
        Me.btnDirectStart.Location = New System.Drawing.Point(96, 274)
        Me.btnDirectStart.Name = "btnDirectStart"
        Me.btnDirectStart.SendStartCurrentMeasurementEvent = False
        Me.btnDirectStart.Size = New System.Drawing.Size(125, 48)
        Me.btnDirectStart.Tag = "btnDirectStart"
        Me.btnDirectStart.Text = "Direct start"
        Me.btnDirectStart.UserActiveImage = Nothing
        Me.btnDirectStart.UserDisableImage = Nothing
        Me.btnDirectStart.UserPassivImage = Nothing
        '
        'btnDateMinus
        '
        Me.btnDateMinus.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateMinus.Checked = False
        Me.btnDateMinus.ClickDelay = 0
        Me.btnDateMinus.DesignTimeVisible = 0
        Me.btnDateMinus.DesktopCompatible = 0
        Me.btnDateMinus.Location = New System.Drawing.Point(162, 73)
        Me.btnDateMinus.Name = "btnDateMinus"
        Me.btnDateMinus.SendStartCurrentMeasurementEvent = False
        Me.btnDateMinus.Size = New System.Drawing.Size(60, 32)
        Me.btnDateMinus.Text = "-"
        Me.btnDateMinus.UserActiveImage = Nothing
        Me.btnDateMinus.UserDisableImage = Nothing
        Me.btnDateMinus.UserPassivImage = Nothing
        '
        'btnDateAdd
        '
        Me.btnDateAdd.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateAdd.Checked = False
        Me.btnDateAdd.ClickDelay = 0
        Me.btnDateAdd.DesignTimeVisible = 0
        Me.btnDateAdd.DesktopCompatible = 0
        Me.btnDateAdd.Location = New System.Drawing.Point(248, 73)
        Me.btnDateAdd.Name = "btnDateAdd"
        Me.btnDateAdd.SendStartCurrentMeasurementEvent = False
        Me.btnDateAdd.Size = New System.Drawing.Size(60, 32)
        Me.btnDateAdd.Text = "+"
        Me.btnDateAdd.UserActiveImage = Nothing
        Me.btnDateAdd.UserDisableImage = Nothing
        Me.btnDateAdd.UserPassivImage = Nothing
        '
        'btnTimeMinus
        '
        Me.btnTimeMinus.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnTimeMinus.Checked = False
        Me.btnTimeMinus.ClickDelay = 0
        Me.btnTimeMinus.DesignTimeVisible = 0
        Me.btnTimeMinus.DesktopCompatible = 0
        Me.btnTimeMinus.Location = New System.Drawing.Point(162, 133)
        Me.btnTimeMinus.Name = "btnTimeMinus"
        Me.btnTimeMinus.SendStartCurrentMeasurementEvent = False
        Me.btnTimeMinus.Size = New System.Drawing.Size(60, 32)
        Me.btnTimeMinus.Text = "-"
        Me.btnTimeMinus.UserActiveImage = Nothing
        Me.btnTimeMinus.UserDisableImage = Nothing
        Me.btnTimeMinus.UserPassivImage = Nothing
        '
        'btnTimeAdd
        '
        Me.btnTimeAdd.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnTimeAdd.Checked = False
        Me.btnTimeAdd.ClickDelay = 0
        Me.btnTimeAdd.DesignTimeVisible = 0
        Me.btnTimeAdd.DesktopCompatible = 0
        Me.btnTimeAdd.Location = New System.Drawing.Point(248, 133)
        Me.btnTimeAdd.Name = "btnTimeAdd"
        Me.btnTimeAdd.SendStartCurrentMeasurementEvent = False
        Me.btnTimeAdd.Size = New System.Drawing.Size(60, 32)
        Me.btnTimeAdd.Text = "+"
        Me.btnTimeAdd.UserActiveImage = Nothing
        Me.btnTimeAdd.UserDisableImage = Nothing
        Me.btnTimeAdd.UserPassivImage = Nothing
        '
        'HeaderStartTimer
        '
        Me.HeaderStartTimer.GroupText = ""
        Me.HeaderStartTimer.Location = New System.Drawing.Point(3, 3)
        Me.HeaderStartTimer.Name = "HeaderStartTimer"
        Me.HeaderStartTimer.Size = New System.Drawing.Size(319, 35)
        Me.HeaderStartTimer.Tag = "HeaderStartTimer"
        Me.HeaderStartTimer.Text = "Start Timer"
        '
        'labDate
        '
        Me.labDate.BackColor = System.Drawing.Color.White
        Me.labDate.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labDate.Location = New System.Drawing.Point(14, 78)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(104, 24)
        Me.labDate.Text = "dd.mm.yyyy"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labTime
        '
        Me.labTime.BackColor = System.Drawing.Color.White
        Me.labTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labTime.Location = New System.Drawing.Point(30, 137)
        Me.labTime.Name = "labTime"
        Me.labTime.Size = New System.Drawing.Size(87, 24)
        Me.labTime.Text = "hh:mm"
        Me.labTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TimerStartup
        '
        Me.TimerStartup.Interval = 2000
        '
        'chkStartWithReduction
        '
        Me.chkStartWithReduction.Checked = False
        Me.chkStartWithReduction.Location = New System.Drawing.Point(46, 197)
        Me.chkStartWithReduction.Name = "chkStartWithReduction"
        Me.chkStartWithReduction.Size = New System.Drawing.Size(32, 35)
        Me.chkStartWithReduction.Text = "SellatorCheckBox1"
        '
        'labAlarmContactInverse
        '
        Me.labAlarmContactInverse.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labAlarmContactInverse.ForeColor = System.Drawing.Color.White
        Me.labAlarmContactInverse.Location = New System.Drawing.Point(85, 202)
        Me.labAlarmContactInverse.Name = "labAlarmContactInverse"
        Me.labAlarmContactInverse.Size = New System.Drawing.Size(192, 24)
        Me.labAlarmContactInverse.Tag = "labStartWithReduction"
        Me.labAlarmContactInverse.Text = "Start mit Absenkung"
        '
        'frmStartTimer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(326, 334)
        Me.ControlBox = False
        Me.Controls.Add(Me.labAlarmContactInverse)
        Me.Controls.Add(Me.chkStartWithReduction)
        Me.Controls.Add(Me.labTime)
        Me.Controls.Add(Me.labDate)
        Me.Controls.Add(Me.HeaderStartTimer)
        Me.Controls.Add(Me.btnTimeAdd)
        Me.Controls.Add(Me.btnTimeMinus)
        Me.Controls.Add(Me.btnDateAdd)
        Me.Controls.Add(Me.btnDateMinus)
        Me.Controls.Add(Me.btnDirectStart)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStartTimer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents btnStart As Sellator.SellatorButton
    Friend WithEvents btnDirectStart As Sellator.SellatorButton
    Friend WithEvents btnDateMinus As Sellator.SellatorButton
    Friend WithEvents btnDateAdd As Sellator.SellatorButton
    Friend WithEvents btnTimeMinus As Sellator.SellatorButton
    Friend WithEvents btnTimeAdd As Sellator.SellatorButton
    Friend WithEvents HeaderStartTimer As Sellator.SellatorHeader
    Friend WithEvents labDate As Sellator.SellatorLabel
    Friend WithEvents labTime As Sellator.SellatorLabel
    Friend WithEvents TimerStartup As System.Windows.Forms.Timer
    Friend WithEvents chkStartWithReduction As Sellator.SellatorCheckBox
    Friend WithEvents labAlarmContactInverse As Sellator.SellatorLabel
End Class
