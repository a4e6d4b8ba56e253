<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogBook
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
        Me.lstLogBook = New System.Windows.Forms.ListBox()
        Me.btnExit = New Sellator.SellatorButton()
        Me.btnExport = New Sellator.SellatorButton()
        Me.labLOGs = New Sellator.SellatorLabel()
        Me.cmbLOGs = New Sellator.SellatorComboBox()
        Me.labLOGEntries = New Sellator.SellatorLabel()
        Me.HeaderLOGBook = New Sellator.SellatorHeader()
        Me.SuspendLayout()
        '
        'lstLogBook
        '
        Me.lstLogBook.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.lstLogBook.Location = New System.Drawing.Point(12, 137)
        Me.lstLogBook.Name = "lstLogBook"
        Me.lstLogBook.Size = New System.Drawing.Size(686, 246)
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(12, 398)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'btnExport
        '
        Me.btnExport.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnExport.Checked = False
        Me.btnExport.ClickDelay = 0
        Me.btnExport.DesignTimeVisible = 0
        Me.btnExport.DesktopCompatible = 0
        Me.btnExport.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExport.Location = New System.Drawing.Point(571, 65)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.SendStartCurrentMeasurementEvent = False
        Me.btnExport.Size = New System.Drawing.Size(125, 48)
        Me.btnExport.Tag = "btnUSBExport"
        Me.btnExport.Text = "USB Export"
        Me.btnExport.UserActiveImage = Nothing
        Me.btnExport.UserDisableImage = Nothing
        Me.btnExport.UserPassivImage = Nothing
        '
        'labLOGs
        '
        Me.labLOGs.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labLOGs.ForeColor = System.Drawing.Color.White
        Me.labLOGs.Location = New System.Drawing.Point(12, 43)
        Me.labLOGs.Name = "labLOGs"
        Me.labLOGs.Size = New System.Drawing.Size(172, 24)
        Me.labLOGs.Tag = "labLOGBooks"
        Me.labLOGs.Text = "Aufzeichnungen:"
        '
        'cmbLOGs
        '
        Me.cmbLOGs.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.cmbLOGs.Location = New System.Drawing.Point(10, 70)
        Me.cmbLOGs.Name = "cmbLOGs"
        Me.cmbLOGs.SelectedIndex = -1
        Me.cmbLOGs.SelectedItem = Nothing
        Me.cmbLOGs.Size = New System.Drawing.Size(555, 35)
        '
        'labLOGEntries
        '
        Me.labLOGEntries.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labLOGEntries.ForeColor = System.Drawing.Color.White
        Me.labLOGEntries.Location = New System.Drawing.Point(12, 110)
        Me.labLOGEntries.Name = "labLOGEntries"
        Me.labLOGEntries.Size = New System.Drawing.Size(553, 24)
        Me.labLOGEntries.Tag = "labLOGEntries"
        Me.labLOGEntries.Text = "Einträge:"
        '
        'HeaderLOGBook
        '
        Me.HeaderLOGBook.GroupText = ""
        Me.HeaderLOGBook.Location = New System.Drawing.Point(3, 3)
        Me.HeaderLOGBook.Name = "HeaderLOGBook"
        Me.HeaderLOGBook.Size = New System.Drawing.Size(702, 35)
        Me.HeaderLOGBook.Tag = "HeaderLOGBook"
        Me.HeaderLOGBook.Text = "LOG Buch"
        '
        'frmLogBook
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(709, 470)
        Me.ControlBox = False
        Me.Controls.Add(Me.HeaderLOGBook)
        Me.Controls.Add(Me.labLOGEntries)
        Me.Controls.Add(Me.cmbLOGs)
        Me.Controls.Add(Me.labLOGs)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lstLogBook)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLogBook"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstLogBook As System.Windows.Forms.ListBox
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents btnExport As Sellator.SellatorButton
    Friend WithEvents labLOGs As Sellator.SellatorLabel
    Friend WithEvents cmbLOGs As Sellator.SellatorComboBox
    Friend WithEvents labLOGEntries As Sellator.SellatorLabel
    Friend WithEvents HeaderLOGBook As Sellator.SellatorHeader
End Class
