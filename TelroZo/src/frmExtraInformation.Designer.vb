<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExtraInformation
    Inherits Sellator.SellatorForm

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
        Me.SellatorHeader1 = New Sellator.SellatorHeader()
        Me.btnEnter = New Sellator.SellatorButton()
        Me.SellatorLabel1 = New Sellator.SellatorLabel()
        Me.lstAdvancedNames = New System.Windows.Forms.ListBox()
        Me.lstAdvancedValues = New System.Windows.Forms.ListBox()
        Me.btnExportAll = New Sellator.SellatorButton()
        Me.btnAll = New Sellator.SellatorButton()
        Me.btnOperation = New Sellator.SellatorButton()
        Me.btnHardware = New Sellator.SellatorButton()
        Me.btnInterface = New Sellator.SellatorButton()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.btnMed = New Sellator.SellatorButton()
        Me.btnHigh = New Sellator.SellatorButton()
        Me.btnAllSeverity = New Sellator.SellatorButton()
        Me.btnExportShown = New Sellator.SellatorButton()
        Me.SuspendLayout()
        '
        'SellatorHeader1
        '
        Me.SellatorHeader1.GroupText = ""
        Me.SellatorHeader1.Location = New System.Drawing.Point(3, 3)
        Me.SellatorHeader1.Name = "SellatorHeader1"
        Me.SellatorHeader1.Size = New System.Drawing.Size(771, 35)
        Me.SellatorHeader1.Text = "SellatorHeader1"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Location = New System.Drawing.Point(706, 394)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'SellatorLabel1
        '
        Me.SellatorLabel1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.SellatorLabel1.ForeColor = System.Drawing.Color.White
        Me.SellatorLabel1.Location = New System.Drawing.Point(570, 39)
        Me.SellatorLabel1.Name = "SellatorLabel1"
        Me.SellatorLabel1.Size = New System.Drawing.Size(183, 22)
        Me.SellatorLabel1.Text = "Sondereinstellungen"
        '
        'lstAdvancedNames
        '
        Me.lstAdvancedNames.Location = New System.Drawing.Point(642, 67)
        Me.lstAdvancedNames.Name = "lstAdvancedNames"
        Me.lstAdvancedNames.Size = New System.Drawing.Size(47, 213)
        '
        'lstAdvancedValues
        '
        Me.lstAdvancedValues.Location = New System.Drawing.Point(695, 67)
        Me.lstAdvancedValues.Name = "lstAdvancedValues"
        Me.lstAdvancedValues.Size = New System.Drawing.Size(35, 213)
        '
        'btnExportAll
        '
        Me.btnExportAll.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnExportAll.Checked = False
        Me.btnExportAll.ClickDelay = 0
        Me.btnExportAll.DesignTimeVisible = 0
        Me.btnExportAll.DesktopCompatible = 0
        Me.btnExportAll.Location = New System.Drawing.Point(642, 340)
        Me.btnExportAll.Name = "btnExportAll"
        Me.btnExportAll.SendStartCurrentMeasurementEvent = False
        Me.btnExportAll.Size = New System.Drawing.Size(125, 48)
        Me.btnExportAll.Text = "Export All"
        Me.btnExportAll.UserActiveImage = Nothing
        Me.btnExportAll.UserDisableImage = Nothing
        Me.btnExportAll.UserPassivImage = Nothing
        '
        'btnAll
        '
        Me.btnAll.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnAll.Checked = False
        Me.btnAll.ClickDelay = 0
        Me.btnAll.DesignTimeVisible = 0
        Me.btnAll.DesktopCompatible = 0
        Me.btnAll.Location = New System.Drawing.Point(21, 50)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.SendStartCurrentMeasurementEvent = False
        Me.btnAll.Size = New System.Drawing.Size(60, 60)
        Me.btnAll.Text = "All"
        Me.btnAll.UserActiveImage = Nothing
        Me.btnAll.UserDisableImage = Nothing
        Me.btnAll.UserPassivImage = Nothing
        '
        'btnOperation
        '
        Me.btnOperation.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnOperation.Checked = False
        Me.btnOperation.ClickDelay = 0
        Me.btnOperation.DesignTimeVisible = 0
        Me.btnOperation.DesktopCompatible = 0
        Me.btnOperation.Location = New System.Drawing.Point(87, 50)
        Me.btnOperation.Name = "btnOperation"
        Me.btnOperation.SendStartCurrentMeasurementEvent = False
        Me.btnOperation.Size = New System.Drawing.Size(60, 60)
        Me.btnOperation.Text = "OP"
        Me.btnOperation.UserActiveImage = Nothing
        Me.btnOperation.UserDisableImage = Nothing
        Me.btnOperation.UserPassivImage = Nothing
        '
        'btnHardware
        '
        Me.btnHardware.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnHardware.Checked = False
        Me.btnHardware.ClickDelay = 0
        Me.btnHardware.DesignTimeVisible = 0
        Me.btnHardware.DesktopCompatible = 0
        Me.btnHardware.Location = New System.Drawing.Point(153, 50)
        Me.btnHardware.Name = "btnHardware"
        Me.btnHardware.SendStartCurrentMeasurementEvent = False
        Me.btnHardware.Size = New System.Drawing.Size(60, 60)
        Me.btnHardware.Text = "HW"
        Me.btnHardware.UserActiveImage = Nothing
        Me.btnHardware.UserDisableImage = Nothing
        Me.btnHardware.UserPassivImage = Nothing
        '
        'btnInterface
        '
        Me.btnInterface.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnInterface.Checked = False
        Me.btnInterface.ClickDelay = 0
        Me.btnInterface.DesignTimeVisible = 0
        Me.btnInterface.DesktopCompatible = 0
        Me.btnInterface.Location = New System.Drawing.Point(219, 50)
        Me.btnInterface.Name = "btnInterface"
        Me.btnInterface.SendStartCurrentMeasurementEvent = False
        Me.btnInterface.Size = New System.Drawing.Size(60, 60)
        Me.btnInterface.Text = "INT"
        Me.btnInterface.UserActiveImage = Nothing
        Me.btnInterface.UserDisableImage = Nothing
        Me.btnInterface.UserPassivImage = Nothing
        '
        'lstLog
        '
        Me.lstLog.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lstLog.Location = New System.Drawing.Point(21, 116)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(615, 312)
        '
        'btnMed
        '
        Me.btnMed.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnMed.Checked = False
        Me.btnMed.ClickDelay = 0
        Me.btnMed.DesignTimeVisible = 0
        Me.btnMed.DesktopCompatible = 0
        Me.btnMed.Location = New System.Drawing.Point(399, 50)
        Me.btnMed.Name = "btnMed"
        Me.btnMed.SendStartCurrentMeasurementEvent = False
        Me.btnMed.Size = New System.Drawing.Size(60, 60)
        Me.btnMed.Text = "Med"
        Me.btnMed.UserActiveImage = Nothing
        Me.btnMed.UserDisableImage = Nothing
        Me.btnMed.UserPassivImage = Nothing
        '
        'btnHigh
        '
        Me.btnHigh.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnHigh.Checked = False
        Me.btnHigh.ClickDelay = 0
        Me.btnHigh.DesignTimeVisible = 0
        Me.btnHigh.DesktopCompatible = 0
        Me.btnHigh.Location = New System.Drawing.Point(465, 50)
        Me.btnHigh.Name = "btnHigh"
        Me.btnHigh.SendStartCurrentMeasurementEvent = False
        Me.btnHigh.Size = New System.Drawing.Size(60, 60)
        Me.btnHigh.Text = "High"
        Me.btnHigh.UserActiveImage = Nothing
        Me.btnHigh.UserDisableImage = Nothing
        Me.btnHigh.UserPassivImage = Nothing
        '
        'btnAllSeverity
        '
        Me.btnAllSeverity.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnAllSeverity.Checked = False
        Me.btnAllSeverity.ClickDelay = 0
        Me.btnAllSeverity.DesignTimeVisible = 0
        Me.btnAllSeverity.DesktopCompatible = 0
        Me.btnAllSeverity.Location = New System.Drawing.Point(333, 50)
        Me.btnAllSeverity.Name = "btnAllSeverity"
        Me.btnAllSeverity.SendStartCurrentMeasurementEvent = False
        Me.btnAllSeverity.Size = New System.Drawing.Size(60, 60)
        Me.btnAllSeverity.Text = "All"
        Me.btnAllSeverity.UserActiveImage = Nothing
        Me.btnAllSeverity.UserDisableImage = Nothing
        Me.btnAllSeverity.UserPassivImage = Nothing
        '
        'btnExportShown
        '
        Me.btnExportShown.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnExportShown.Checked = False
        Me.btnExportShown.ClickDelay = 0
        Me.btnExportShown.DesignTimeVisible = 0
        Me.btnExportShown.DesktopCompatible = 0
        Me.btnExportShown.Location = New System.Drawing.Point(642, 286)
        Me.btnExportShown.Name = "btnExportShown"
        Me.btnExportShown.SendStartCurrentMeasurementEvent = False
        Me.btnExportShown.Size = New System.Drawing.Size(125, 48)
        Me.btnExportShown.Text = "Export Shown"
        Me.btnExportShown.UserActiveImage = Nothing
        Me.btnExportShown.UserDisableImage = Nothing
        Me.btnExportShown.UserPassivImage = Nothing
        '
        'frmExtraInformation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(778, 466)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnExportShown)
        Me.Controls.Add(Me.btnMed)
        Me.Controls.Add(Me.btnHigh)
        Me.Controls.Add(Me.btnAllSeverity)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.btnInterface)
        Me.Controls.Add(Me.btnHardware)
        Me.Controls.Add(Me.btnOperation)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnExportAll)
        Me.Controls.Add(Me.lstAdvancedValues)
        Me.Controls.Add(Me.lstAdvancedNames)
        Me.Controls.Add(Me.SellatorLabel1)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.SellatorHeader1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmExtraInformation"
        Me.Text = "frmExtraInformation"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SellatorHeader1 As SellatorHeader
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents SellatorLabel1 As Sellator.SellatorLabel
    Friend WithEvents lstAdvancedNames As System.Windows.Forms.ListBox
    Friend WithEvents lstAdvancedValues As System.Windows.Forms.ListBox
    Friend WithEvents btnExportAll As Sellator.SellatorButton
    Friend WithEvents btnAll As Sellator.SellatorButton
    Friend WithEvents btnOperation As Sellator.SellatorButton
    Friend WithEvents btnHardware As Sellator.SellatorButton
    Friend WithEvents btnInterface As Sellator.SellatorButton
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents btnMed As Sellator.SellatorButton
    Friend WithEvents btnHigh As Sellator.SellatorButton
    Friend WithEvents btnAllSeverity As Sellator.SellatorButton
    Friend WithEvents btnExportShown As Sellator.SellatorButton
End Class
