<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolManagement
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
        Me.btnToolEdit = New Sellator.SellatorButton
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.HeaderTool = New Sellator.SellatorHeader
        Me.panToolSelect = New System.Windows.Forms.Panel
        Me.btnToolLogBook = New Sellator.SellatorButton
        Me.labActualTool = New Sellator.SellatorLabel
        Me.btnToolDelete = New Sellator.SellatorButton
        Me.btnToolSaveAs = New Sellator.SellatorButton
        Me.btnToolLoad = New Sellator.SellatorButton
        Me.btnToolNew = New Sellator.SellatorButton
        Me.btnToolExport = New Sellator.SellatorButton
        Me.panToolLoad = New System.Windows.Forms.Panel
        Me.btnSearch = New Sellator.SellatorButton
        Me.labImportAll = New Sellator.SellatorLabel
        Me.chkImportAll = New Sellator.SellatorCheckBox
        Me.cmbToolLocations = New Sellator.SellatorComboBox
        Me.lstTools = New System.Windows.Forms.ListBox
        Me.panToolExport = New System.Windows.Forms.Panel
        Me.btnSearchExport = New Sellator.SellatorButton
        Me.labExportRange = New Sellator.SellatorLabel
        Me.cmbExportRange = New Sellator.SellatorComboBox
        Me.labExportDestination = New Sellator.SellatorLabel
        Me.cmdExportDestination = New Sellator.SellatorComboBox
        Me.btnHelp = New Sellator.SellatorButton
        Me.panToolSelect.SuspendLayout()
        Me.panToolLoad.SuspendLayout()
        Me.panToolExport.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnToolEdit
        '
        Me.btnToolEdit.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolEdit.Checked = False
        Me.btnToolEdit.ClickDelay = 0
        Me.btnToolEdit.DesignTimeVisible = 0
        Me.btnToolEdit.DesktopCompatible = 0
        Me.btnToolEdit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolEdit.Location = New System.Drawing.Point(17, 168)
        Me.btnToolEdit.Name = "btnToolEdit"
        Me.btnToolEdit.SendStartCurrentMeasurementEvent = False
        Me.btnToolEdit.Size = New System.Drawing.Size(125, 48)
        Me.btnToolEdit.Tag = "btnToolEdit"
        Me.btnToolEdit.Text = "Bearbeiten"
        Me.btnToolEdit.UserActiveImage = Nothing
        Me.btnToolEdit.UserDisableImage = Nothing
        Me.btnToolEdit.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(335, 336)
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
        Me.btnExit.Location = New System.Drawing.Point(10, 336)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'HeaderTool
        '
        Me.HeaderTool.GroupText = ""
        Me.HeaderTool.Location = New System.Drawing.Point(3, 3)
        Me.HeaderTool.Name = "HeaderTool"
        Me.HeaderTool.Size = New System.Drawing.Size(1215, 35)
        Me.HeaderTool.Tag = "HeaderToolMenue"
        Me.HeaderTool.Text = "Werkzeug"
        '
        'panToolSelect
        '
        Me.panToolSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panToolSelect.Controls.Add(Me.btnToolLogBook)
        Me.panToolSelect.Controls.Add(Me.labActualTool)
        Me.panToolSelect.Controls.Add(Me.btnToolDelete)
        Me.panToolSelect.Controls.Add(Me.btnToolSaveAs)
        Me.panToolSelect.Controls.Add(Me.btnToolLoad)
        Me.panToolSelect.Controls.Add(Me.btnToolNew)
        Me.panToolSelect.Controls.Add(Me.btnToolExport)
        Me.panToolSelect.Controls.Add(Me.btnToolEdit)
        Me.panToolSelect.Location = New System.Drawing.Point(10, 42)
        Me.panToolSelect.Name = "panToolSelect"
        Me.panToolSelect.Size = New System.Drawing.Size(385, 288)
        '
        'btnToolLogBook
        '
        Me.btnToolLogBook.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolLogBook.Checked = False
        Me.btnToolLogBook.ClickDelay = 0
        Me.btnToolLogBook.DesignTimeVisible = 0
        Me.btnToolLogBook.DesktopCompatible = 0
        Me.btnToolLogBook.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolLogBook.Location = New System.Drawing.Point(17, 225)
        Me.btnToolLogBook.Name = "btnToolLogBook"
        Me.btnToolLogBook.SendStartCurrentMeasurementEvent = False
        Me.btnToolLogBook.Size = New System.Drawing.Size(125, 48)
        Me.btnToolLogBook.Tag = "btnToolLogbook"
        Me.btnToolLogBook.Text = "Logbuch"
        Me.btnToolLogBook.UserActiveImage = Nothing
        Me.btnToolLogBook.UserDisableImage = Nothing
        Me.btnToolLogBook.UserPassivImage = Nothing
        '
        'labActualTool
        '
        Me.labActualTool.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labActualTool.ForeColor = System.Drawing.Color.White
        Me.labActualTool.Location = New System.Drawing.Point(17, 136)
        Me.labActualTool.Name = "labActualTool"
        Me.labActualTool.Size = New System.Drawing.Size(344, 24)
        Me.labActualTool.Tag = "labActualTool"
        Me.labActualTool.Text = "Aktuelles Werkzeug:"
        '
        'btnToolDelete
        '
        Me.btnToolDelete.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolDelete.Checked = False
        Me.btnToolDelete.ClickDelay = 0
        Me.btnToolDelete.DesignTimeVisible = 0
        Me.btnToolDelete.DesktopCompatible = 0
        Me.btnToolDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolDelete.Location = New System.Drawing.Point(236, 77)
        Me.btnToolDelete.Name = "btnToolDelete"
        Me.btnToolDelete.SendStartCurrentMeasurementEvent = False
        Me.btnToolDelete.Size = New System.Drawing.Size(125, 48)
        Me.btnToolDelete.Tag = "btnToolDelete"
        Me.btnToolDelete.Text = "Löschen"
        Me.btnToolDelete.UserActiveImage = Nothing
        Me.btnToolDelete.UserDisableImage = Nothing
        Me.btnToolDelete.UserPassivImage = Nothing
        '
        'btnToolSaveAs
        '
        Me.btnToolSaveAs.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolSaveAs.Checked = False
        Me.btnToolSaveAs.ClickDelay = 0
        Me.btnToolSaveAs.DesignTimeVisible = 0
        Me.btnToolSaveAs.DesktopCompatible = 0
        Me.btnToolSaveAs.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolSaveAs.Location = New System.Drawing.Point(236, 168)
        Me.btnToolSaveAs.Name = "btnToolSaveAs"
        Me.btnToolSaveAs.SendStartCurrentMeasurementEvent = False
        Me.btnToolSaveAs.Size = New System.Drawing.Size(125, 48)
        Me.btnToolSaveAs.Tag = "btnToolSaveAs"
        Me.btnToolSaveAs.Text = "Speichern als"
        Me.btnToolSaveAs.UserActiveImage = Nothing
        Me.btnToolSaveAs.UserDisableImage = Nothing
        Me.btnToolSaveAs.UserPassivImage = Nothing
        '
        'btnToolLoad
        '
        Me.btnToolLoad.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolLoad.Checked = False
        Me.btnToolLoad.ClickDelay = 0
        Me.btnToolLoad.DesignTimeVisible = 0
        Me.btnToolLoad.DesktopCompatible = 0
        Me.btnToolLoad.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolLoad.Location = New System.Drawing.Point(17, 13)
        Me.btnToolLoad.Name = "btnToolLoad"
        Me.btnToolLoad.SendStartCurrentMeasurementEvent = False
        Me.btnToolLoad.Size = New System.Drawing.Size(125, 48)
        Me.btnToolLoad.Tag = "btnToolLoad"
        Me.btnToolLoad.Text = "Laden"
        Me.btnToolLoad.UserActiveImage = Nothing
        Me.btnToolLoad.UserDisableImage = Nothing
        Me.btnToolLoad.UserPassivImage = Nothing
        '
        'btnToolNew
        '
        Me.btnToolNew.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolNew.Checked = False
        Me.btnToolNew.ClickDelay = 0
        Me.btnToolNew.DesignTimeVisible = 0
        Me.btnToolNew.DesktopCompatible = 0
        Me.btnToolNew.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolNew.Location = New System.Drawing.Point(236, 13)
        Me.btnToolNew.Name = "btnToolNew"
        Me.btnToolNew.SendStartCurrentMeasurementEvent = False
        Me.btnToolNew.Size = New System.Drawing.Size(125, 48)
        Me.btnToolNew.Tag = "btnToolNew"
        Me.btnToolNew.Text = "Neu"
        Me.btnToolNew.UserActiveImage = Nothing
        Me.btnToolNew.UserDisableImage = Nothing
        Me.btnToolNew.UserPassivImage = Nothing
        '
        'btnToolExport
        '
        Me.btnToolExport.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnToolExport.Checked = False
        Me.btnToolExport.ClickDelay = 0
        Me.btnToolExport.DesignTimeVisible = 0
        Me.btnToolExport.DesktopCompatible = 0
        Me.btnToolExport.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnToolExport.Location = New System.Drawing.Point(17, 77)
        Me.btnToolExport.Name = "btnToolExport"
        Me.btnToolExport.SendStartCurrentMeasurementEvent = False
        Me.btnToolExport.Size = New System.Drawing.Size(125, 48)
        Me.btnToolExport.Tag = "btnToolExport"
        Me.btnToolExport.Text = "Export"
        Me.btnToolExport.UserActiveImage = Nothing
        Me.btnToolExport.UserDisableImage = Nothing
        Me.btnToolExport.UserPassivImage = Nothing
        '
        'panToolLoad
        '
        Me.panToolLoad.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panToolLoad.Controls.Add(Me.btnSearch)
        Me.panToolLoad.Controls.Add(Me.labImportAll)
        Me.panToolLoad.Controls.Add(Me.chkImportAll)
        Me.panToolLoad.Controls.Add(Me.cmbToolLocations)
        Me.panToolLoad.Controls.Add(Me.lstTools)
        Me.panToolLoad.Location = New System.Drawing.Point(413, 42)
        Me.panToolLoad.Name = "panToolLoad"
        Me.panToolLoad.Size = New System.Drawing.Size(385, 288)
        Me.panToolLoad.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.ButtonType = Sellator.SellatorButton.eButtonType.btSearch
        Me.btnSearch.Checked = False
        Me.btnSearch.ClickDelay = 0
        Me.btnSearch.DesignTimeVisible = 0
        Me.btnSearch.DesktopCompatible = 0
        Me.btnSearch.Location = New System.Drawing.Point(320, 235)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.SendStartCurrentMeasurementEvent = False
        Me.btnSearch.Size = New System.Drawing.Size(50, 50)
        Me.btnSearch.UserActiveImage = Nothing
        Me.btnSearch.UserDisableImage = Nothing
        Me.btnSearch.UserPassivImage = Nothing
        '
        'labImportAll
        '
        Me.labImportAll.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labImportAll.ForeColor = System.Drawing.Color.White
        Me.labImportAll.Location = New System.Drawing.Point(51, 249)
        Me.labImportAll.Name = "labImportAll"
        Me.labImportAll.Size = New System.Drawing.Size(319, 24)
        Me.labImportAll.Tag = "labImportAll"
        Me.labImportAll.Text = "Alle importieren"
        '
        'chkImportAll
        '
        Me.chkImportAll.Checked = False
        Me.chkImportAll.Location = New System.Drawing.Point(13, 244)
        Me.chkImportAll.Name = "chkImportAll"
        Me.chkImportAll.Size = New System.Drawing.Size(32, 35)
        Me.chkImportAll.Text = "SellatorCheckBox1"
        '
        'cmbToolLocations
        '
        Me.cmbToolLocations.Enabled = False
        Me.cmbToolLocations.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbToolLocations.Location = New System.Drawing.Point(10, 13)
        Me.cmbToolLocations.Name = "cmbToolLocations"
        Me.cmbToolLocations.SelectedIndex = -1
        Me.cmbToolLocations.SelectedItem = Nothing
        Me.cmbToolLocations.Size = New System.Drawing.Size(360, 35)
        Me.cmbToolLocations.Text = "SellatorComboBox1"
        '
        'lstTools
        '
        Me.lstTools.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.lstTools.Location = New System.Drawing.Point(11, 54)
        Me.lstTools.Name = "lstTools"
        Me.lstTools.Size = New System.Drawing.Size(359, 158)
        '
        'panToolExport
        '
        Me.panToolExport.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panToolExport.Controls.Add(Me.btnSearchExport)
        Me.panToolExport.Controls.Add(Me.labExportRange)
        Me.panToolExport.Controls.Add(Me.cmbExportRange)
        Me.panToolExport.Controls.Add(Me.labExportDestination)
        Me.panToolExport.Controls.Add(Me.cmdExportDestination)
        Me.panToolExport.Location = New System.Drawing.Point(804, 42)
        Me.panToolExport.Name = "panToolExport"
        Me.panToolExport.Size = New System.Drawing.Size(385, 288)
        '
        'btnSearchExport
        '
        Me.btnSearchExport.ButtonType = Sellator.SellatorButton.eButtonType.btSearch
        Me.btnSearchExport.Checked = False
        Me.btnSearchExport.ClickDelay = 0
        Me.btnSearchExport.DesignTimeVisible = 0
        Me.btnSearchExport.DesktopCompatible = 0
        Me.btnSearchExport.Location = New System.Drawing.Point(322, 235)
        Me.btnSearchExport.Name = "btnSearchExport"
        Me.btnSearchExport.SendStartCurrentMeasurementEvent = False
        Me.btnSearchExport.Size = New System.Drawing.Size(50, 50)
        Me.btnSearchExport.Tag = "BTNSEARCHEXPORT"
        Me.btnSearchExport.UserActiveImage = Nothing
        Me.btnSearchExport.UserDisableImage = Nothing
        Me.btnSearchExport.UserPassivImage = Nothing
        '
        'labExportRange
        '
        Me.labExportRange.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labExportRange.ForeColor = System.Drawing.Color.White
        Me.labExportRange.Location = New System.Drawing.Point(12, 94)
        Me.labExportRange.Name = "labExportRange"
        Me.labExportRange.Size = New System.Drawing.Size(226, 24)
        Me.labExportRange.Tag = "labExportRange"
        Me.labExportRange.Text = "Umfang:"
        '
        'cmbExportRange
        '
        Me.cmbExportRange.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbExportRange.Location = New System.Drawing.Point(12, 121)
        Me.cmbExportRange.Name = "cmbExportRange"
        Me.cmbExportRange.SelectedIndex = -1
        Me.cmbExportRange.SelectedItem = Nothing
        Me.cmbExportRange.Size = New System.Drawing.Size(360, 35)
        Me.cmbExportRange.Text = "SellatorComboBox1"
        '
        'labExportDestination
        '
        Me.labExportDestination.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labExportDestination.ForeColor = System.Drawing.Color.White
        Me.labExportDestination.Location = New System.Drawing.Point(12, 13)
        Me.labExportDestination.Name = "labExportDestination"
        Me.labExportDestination.Size = New System.Drawing.Size(226, 24)
        Me.labExportDestination.Tag = "labExportTo"
        Me.labExportDestination.Text = "Export nach:"
        '
        'cmdExportDestination
        '
        Me.cmdExportDestination.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmdExportDestination.Location = New System.Drawing.Point(12, 40)
        Me.cmdExportDestination.Name = "cmdExportDestination"
        Me.cmdExportDestination.SelectedIndex = -1
        Me.cmdExportDestination.SelectedItem = Nothing
        Me.cmdExportDestination.Size = New System.Drawing.Size(360, 35)
        Me.cmdExportDestination.Text = "SellatorComboBox1"
        '
        'btnHelp
        '
        Me.btnHelp.ButtonType = Sellator.SellatorButton.eButtonType.btHelp
        Me.btnHelp.Checked = False
        Me.btnHelp.ClickDelay = 0
        Me.btnHelp.DesignTimeVisible = 0
        Me.btnHelp.DesktopCompatible = 0
        Me.btnHelp.Location = New System.Drawing.Point(264, 336)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.SendStartCurrentMeasurementEvent = False
        Me.btnHelp.Size = New System.Drawing.Size(60, 60)
        Me.btnHelp.UserActiveImage = Nothing
        Me.btnHelp.UserDisableImage = Nothing
        Me.btnHelp.UserPassivImage = Nothing
        Me.btnHelp.Visible = False
        '
        'frmToolManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1222, 469)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.panToolExport)
        Me.Controls.Add(Me.panToolLoad)
        Me.Controls.Add(Me.panToolSelect)
        Me.Controls.Add(Me.HeaderTool)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmToolManagement"
        Me.panToolSelect.ResumeLayout(False)
        Me.panToolLoad.ResumeLayout(False)
        Me.panToolExport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnToolEdit As Sellator.SellatorButton
    Friend WithEvents HeaderTool As Sellator.SellatorHeader
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents panToolSelect As System.Windows.Forms.Panel
    Friend WithEvents btnToolSaveAs As Sellator.SellatorButton
    Friend WithEvents btnToolLoad As Sellator.SellatorButton
    Friend WithEvents btnToolNew As Sellator.SellatorButton
    Friend WithEvents btnToolExport As Sellator.SellatorButton
    Friend WithEvents panToolLoad As System.Windows.Forms.Panel
    Friend WithEvents lstTools As System.Windows.Forms.ListBox
    Friend WithEvents cmbToolLocations As Sellator.SellatorComboBox
    Friend WithEvents panToolExport As System.Windows.Forms.Panel
    Friend WithEvents cmdExportDestination As Sellator.SellatorComboBox
    Friend WithEvents labExportDestination As Sellator.SellatorLabel
    Friend WithEvents labExportRange As Sellator.SellatorLabel
    Friend WithEvents cmbExportRange As Sellator.SellatorComboBox
    Friend WithEvents btnToolDelete As Sellator.SellatorButton
    Friend WithEvents labActualTool As Sellator.SellatorLabel
    Friend WithEvents btnHelp As Sellator.SellatorButton
    Friend WithEvents labImportAll As Sellator.SellatorLabel
    Friend WithEvents chkImportAll As Sellator.SellatorCheckBox
    Friend WithEvents btnToolLogBook As Sellator.SellatorButton
    Friend WithEvents btnSearch As Sellator.SellatorButton
    Friend WithEvents btnSearchExport As Sellator.SellatorButton
End Class
