<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSystemDateTime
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
        Me.labTime = New Sellator.SellatorLabel
        Me.HeaderDateTime = New Sellator.SellatorHeader
        Me.btnTimeAdd = New Sellator.SellatorButton
        Me.btnTimeMinus = New Sellator.SellatorButton
        Me.btnDateDayAdd = New Sellator.SellatorButton
        Me.btnDateDayMinus = New Sellator.SellatorButton
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.btnDateYearMinus = New Sellator.SellatorButton
        Me.btnDateMonthMinus = New Sellator.SellatorButton
        Me.btnDateMonthAdd = New Sellator.SellatorButton
        Me.btnDateYearAdd = New Sellator.SellatorButton
        Me.labDay = New Sellator.SellatorLabel
        Me.labMonth = New Sellator.SellatorLabel
        Me.labYear = New Sellator.SellatorLabel
        Me.SuspendLayout()
        '
        'labTime
        '
        Me.labTime.BackColor = System.Drawing.Color.White
        Me.labTime.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labTime.Location = New System.Drawing.Point(109, 161)
        Me.labTime.Name = "labTime"
        Me.labTime.Size = New System.Drawing.Size(73, 24)
        Me.labTime.Text = "hh:mm"
        Me.labTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'HeaderDateTime
        '
        Me.HeaderDateTime.GroupText = ""
        Me.HeaderDateTime.Location = New System.Drawing.Point(3, 3)
        Me.HeaderDateTime.Name = "HeaderDateTime"
        Me.HeaderDateTime.Size = New System.Drawing.Size(313, 35)
        Me.HeaderDateTime.Tag = "HeaderDateTime"
        Me.HeaderDateTime.Text = "Datum/Uhrzeit setzen"
        '
        'btnTimeAdd
        '
        Me.btnTimeAdd.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnTimeAdd.ClickDelay = 0
        Me.btnTimeAdd.DesignTimeVisible = 0
        Me.btnTimeAdd.DesktopCompatible = 0
        Me.btnTimeAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnTimeAdd.Location = New System.Drawing.Point(114, 226)
        Me.btnTimeAdd.Name = "btnTimeAdd"
        Me.btnTimeAdd.Size = New System.Drawing.Size(60, 32)
        Me.btnTimeAdd.Text = "+"
        Me.btnTimeAdd.UserActiveImage = Nothing
        Me.btnTimeAdd.UserDisableImage = Nothing
        Me.btnTimeAdd.UserPassivImage = Nothing
        '
        'btnTimeMinus
        '
        Me.btnTimeMinus.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnTimeMinus.ClickDelay = 0
        Me.btnTimeMinus.DesignTimeVisible = 0
        Me.btnTimeMinus.DesktopCompatible = 0
        Me.btnTimeMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnTimeMinus.Location = New System.Drawing.Point(114, 188)
        Me.btnTimeMinus.Name = "btnTimeMinus"
        Me.btnTimeMinus.Size = New System.Drawing.Size(60, 32)
        Me.btnTimeMinus.Text = "-"
        Me.btnTimeMinus.UserActiveImage = Nothing
        Me.btnTimeMinus.UserDisableImage = Nothing
        Me.btnTimeMinus.UserPassivImage = Nothing
        '
        'btnDateDayAdd
        '
        Me.btnDateDayAdd.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateDayAdd.ClickDelay = 0
        Me.btnDateDayAdd.DesignTimeVisible = 0
        Me.btnDateDayAdd.DesktopCompatible = 0
        Me.btnDateDayAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateDayAdd.Location = New System.Drawing.Point(13, 116)
        Me.btnDateDayAdd.Name = "btnDateDayAdd"
        Me.btnDateDayAdd.Size = New System.Drawing.Size(60, 32)
        Me.btnDateDayAdd.Text = "+"
        Me.btnDateDayAdd.UserActiveImage = Nothing
        Me.btnDateDayAdd.UserDisableImage = Nothing
        Me.btnDateDayAdd.UserPassivImage = Nothing
        '
        'btnDateDayMinus
        '
        Me.btnDateDayMinus.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateDayMinus.ClickDelay = 0
        Me.btnDateDayMinus.DesignTimeVisible = 0
        Me.btnDateDayMinus.DesktopCompatible = 0
        Me.btnDateDayMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateDayMinus.Location = New System.Drawing.Point(13, 78)
        Me.btnDateDayMinus.Name = "btnDateDayMinus"
        Me.btnDateDayMinus.Size = New System.Drawing.Size(60, 32)
        Me.btnDateDayMinus.Text = "-"
        Me.btnDateDayMinus.UserActiveImage = Nothing
        Me.btnDateDayMinus.UserDisableImage = Nothing
        Me.btnDateDayMinus.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(248, 244)
        Me.btnEnter.Name = "btnEnter"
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
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(13, 244)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnDateYearMinus
        '
        Me.btnDateYearMinus.ButtonType = Sellator.SellatorButton.eButtonType.btDateAdjust
        Me.btnDateYearMinus.ClickDelay = 0
        Me.btnDateYearMinus.DesignTimeVisible = 0
        Me.btnDateYearMinus.DesktopCompatible = 0
        Me.btnDateYearMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateYearMinus.Location = New System.Drawing.Point(202, 78)
        Me.btnDateYearMinus.Name = "btnDateYearMinus"
        Me.btnDateYearMinus.Size = New System.Drawing.Size(106, 32)
        Me.btnDateYearMinus.Text = "-"
        Me.btnDateYearMinus.UserActiveImage = Nothing
        Me.btnDateYearMinus.UserDisableImage = Nothing
        Me.btnDateYearMinus.UserPassivImage = Nothing
        '
        'btnDateMonthMinus
        '
        Me.btnDateMonthMinus.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateMonthMinus.ClickDelay = 0
        Me.btnDateMonthMinus.DesignTimeVisible = 0
        Me.btnDateMonthMinus.DesktopCompatible = 0
        Me.btnDateMonthMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateMonthMinus.Location = New System.Drawing.Point(113, 78)
        Me.btnDateMonthMinus.Name = "btnDateMonthMinus"
        Me.btnDateMonthMinus.Size = New System.Drawing.Size(60, 32)
        Me.btnDateMonthMinus.Text = "-"
        Me.btnDateMonthMinus.UserActiveImage = Nothing
        Me.btnDateMonthMinus.UserDisableImage = Nothing
        Me.btnDateMonthMinus.UserPassivImage = Nothing
        '
        'btnDateMonthAdd
        '
        Me.btnDateMonthAdd.ButtonType = Sellator.SellatorButton.eButtonType.btTimeAdjust
        Me.btnDateMonthAdd.ClickDelay = 0
        Me.btnDateMonthAdd.DesignTimeVisible = 0
        Me.btnDateMonthAdd.DesktopCompatible = 0
        Me.btnDateMonthAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateMonthAdd.Location = New System.Drawing.Point(113, 116)
        Me.btnDateMonthAdd.Name = "btnDateMonthAdd"
        Me.btnDateMonthAdd.Size = New System.Drawing.Size(60, 32)
        Me.btnDateMonthAdd.Text = "+"
        Me.btnDateMonthAdd.UserActiveImage = Nothing
        Me.btnDateMonthAdd.UserDisableImage = Nothing
        Me.btnDateMonthAdd.UserPassivImage = Nothing
        '
        'btnDateYearAdd
        '
        Me.btnDateYearAdd.ButtonType = Sellator.SellatorButton.eButtonType.btDateAdjust
        Me.btnDateYearAdd.ClickDelay = 0
        Me.btnDateYearAdd.DesignTimeVisible = 0
        Me.btnDateYearAdd.DesktopCompatible = 0
        Me.btnDateYearAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDateYearAdd.Location = New System.Drawing.Point(202, 116)
        Me.btnDateYearAdd.Name = "btnDateYearAdd"
        Me.btnDateYearAdd.Size = New System.Drawing.Size(106, 32)
        Me.btnDateYearAdd.Text = "+"
        Me.btnDateYearAdd.UserActiveImage = Nothing
        Me.btnDateYearAdd.UserDisableImage = Nothing
        Me.btnDateYearAdd.UserPassivImage = Nothing
        '
        'labDay
        '
        Me.labDay.BackColor = System.Drawing.Color.White
        Me.labDay.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labDay.Location = New System.Drawing.Point(13, 46)
        Me.labDay.Name = "labDay"
        Me.labDay.Size = New System.Drawing.Size(60, 24)
        Me.labDay.Text = "dd"
        Me.labDay.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labMonth
        '
        Me.labMonth.BackColor = System.Drawing.Color.White
        Me.labMonth.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMonth.Location = New System.Drawing.Point(113, 46)
        Me.labMonth.Name = "labMonth"
        Me.labMonth.Size = New System.Drawing.Size(60, 24)
        Me.labMonth.Text = "mm"
        Me.labMonth.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labYear
        '
        Me.labYear.BackColor = System.Drawing.Color.White
        Me.labYear.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labYear.Location = New System.Drawing.Point(202, 46)
        Me.labYear.Name = "labYear"
        Me.labYear.Size = New System.Drawing.Size(106, 24)
        Me.labYear.Text = "yyyy"
        Me.labYear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmSystemDateTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(320, 316)
        Me.ControlBox = False
        Me.Controls.Add(Me.labYear)
        Me.Controls.Add(Me.labMonth)
        Me.Controls.Add(Me.labDay)
        Me.Controls.Add(Me.btnDateYearAdd)
        Me.Controls.Add(Me.btnDateMonthAdd)
        Me.Controls.Add(Me.btnDateYearMinus)
        Me.Controls.Add(Me.btnDateMonthMinus)
        Me.Controls.Add(Me.labTime)
        Me.Controls.Add(Me.HeaderDateTime)
        Me.Controls.Add(Me.btnTimeAdd)
        Me.Controls.Add(Me.btnTimeMinus)
        Me.Controls.Add(Me.btnDateDayAdd)
        Me.Controls.Add(Me.btnDateDayMinus)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSystemDateTime"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labTime As Sellator.SellatorLabel
    Friend WithEvents HeaderDateTime As Sellator.SellatorHeader
    Friend WithEvents btnTimeAdd As Sellator.SellatorButton
    Friend WithEvents btnTimeMinus As Sellator.SellatorButton
    Friend WithEvents btnDateDayAdd As Sellator.SellatorButton
    Friend WithEvents btnDateDayMinus As Sellator.SellatorButton
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents btnDateYearMinus As Sellator.SellatorButton
    Friend WithEvents btnDateMonthMinus As Sellator.SellatorButton
    Friend WithEvents btnDateMonthAdd As Sellator.SellatorButton
    Friend WithEvents btnDateYearAdd As Sellator.SellatorButton
    Friend WithEvents labDay As Sellator.SellatorLabel
    Friend WithEvents labMonth As Sellator.SellatorLabel
    Friend WithEvents labYear As Sellator.SellatorLabel
End Class
