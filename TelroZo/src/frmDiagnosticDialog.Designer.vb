<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagnosticDialog
    Inherits Sellator.SellatorForm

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
        Me.components = New System.ComponentModel.Container()
        Me.SellatorHeader1 = New Sellator.SellatorHeader()
        Me.btnCreateTool = New Sellator.SellatorButton()
        Me.btnLoadTool = New Sellator.SellatorButton()
        Me.btnKeepTool = New Sellator.SellatorButton()
        Me.btnDefaultTool = New Sellator.SellatorButton()
        Me.labToolName = New Sellator.SellatorLabel()
        Me.Label3 = New Sellator.SellatorLabel()
        Me.Label4 = New Sellator.SellatorLabel()
        Me.btnLoadRFIDTool = New Sellator.SellatorButton()
        Me.SuspendLayout()
        '
        'SellatorHeader1
        '
        Me.SellatorHeader1.GroupText = ""
        Me.SellatorHeader1.Location = New System.Drawing.Point(3, 3)
        Me.SellatorHeader1.Name = "SellatorHeader1"
        Me.SellatorHeader1.Size = New System.Drawing.Size(464, 35)
        Me.SellatorHeader1.Tag = "labDiagosticToolSelection"
        Me.SellatorHeader1.Text = "Werkzeugauswahl"
        '
        'btnCreateTool
        '
        Me.btnCreateTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnCreateTool.Checked = False
        Me.btnCreateTool.ClickDelay = 0
        Me.btnCreateTool.DesignTimeVisible = 0
        Me.btnCreateTool.DesktopCompatible = 0
        Me.btnCreateTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCreateTool.Location = New System.Drawing.Point(175, 151)
        Me.btnCreateTool.Name = "btnCreateTool"
        Me.btnCreateTool.SendStartCurrentMeasurementEvent = False
        Me.btnCreateTool.Size = New System.Drawing.Size(125, 48)
        Me.btnCreateTool.Tag = "btnToolNew"
        Me.btnCreateTool.Text = "Neu"
        Me.btnCreateTool.UserActiveImage = Nothing
        Me.btnCreateTool.UserDisableImage = Nothing
        Me.btnCreateTool.UserPassivImage = Nothing
        '
        'btnLoadTool
        '
        Me.btnLoadTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnLoadTool.Checked = False
        Me.btnLoadTool.ClickDelay = 0
        Me.btnLoadTool.DesignTimeVisible = 0
        Me.btnLoadTool.DesktopCompatible = 0
        Me.btnLoadTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoadTool.Location = New System.Drawing.Point(44, 151)
        Me.btnLoadTool.Name = "btnLoadTool"
        Me.btnLoadTool.SendStartCurrentMeasurementEvent = False
        Me.btnLoadTool.Size = New System.Drawing.Size(125, 48)
        Me.btnLoadTool.Tag = "btnToolLoad"
        Me.btnLoadTool.Text = "Laden"
        Me.btnLoadTool.UserActiveImage = Nothing
        Me.btnLoadTool.UserDisableImage = Nothing
        Me.btnLoadTool.UserPassivImage = Nothing
        '
        'btnKeepTool
        '
        Me.btnKeepTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnKeepTool.Checked = False
        Me.btnKeepTool.ClickDelay = 0
        Me.btnKeepTool.DesignTimeVisible = 0
        Me.btnKeepTool.DesktopCompatible = 0
        Me.btnKeepTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnKeepTool.Location = New System.Drawing.Point(173, 72)
        Me.btnKeepTool.Name = "btnKeepTool"
        Me.btnKeepTool.SendStartCurrentMeasurementEvent = False
        Me.btnKeepTool.Size = New System.Drawing.Size(125, 48)
        Me.btnKeepTool.Tag = "btnToolKeep"
        Me.btnKeepTool.Text = "Beibehalten"
        Me.btnKeepTool.UserActiveImage = Nothing
        Me.btnKeepTool.UserDisableImage = Nothing
        Me.btnKeepTool.UserPassivImage = Nothing
        '
        'btnDefaultTool
        '
        Me.btnDefaultTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnDefaultTool.Checked = False
        Me.btnDefaultTool.ClickDelay = 0
        Me.btnDefaultTool.DesignTimeVisible = 0
        Me.btnDefaultTool.DesktopCompatible = 0
        Me.btnDefaultTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDefaultTool.Location = New System.Drawing.Point(173, 229)
        Me.btnDefaultTool.Name = "btnDefaultTool"
        Me.btnDefaultTool.SendStartCurrentMeasurementEvent = False
        Me.btnDefaultTool.Size = New System.Drawing.Size(125, 48)
        Me.btnDefaultTool.Tag = ""
        Me.btnDefaultTool.Text = "Std. Werkzeug"
        Me.btnDefaultTool.UserActiveImage = Nothing
        Me.btnDefaultTool.UserDisableImage = Nothing
        Me.btnDefaultTool.UserPassivImage = Nothing
        '
        'labToolName
        '
        Me.labToolName.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular)
        Me.labToolName.ForeColor = System.Drawing.Color.White
        Me.labToolName.Location = New System.Drawing.Point(3, 44)
        Me.labToolName.Name = "labToolName"
        Me.labToolName.Size = New System.Drawing.Size(464, 25)
        Me.labToolName.Tag = ""
        Me.labToolName.Text = "Aktuelles Werkzeug: 'WERKZEUGNAME'"
        Me.labToolName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(7, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(460, 25)
        Me.Label3.Tag = "labSelectOtherTool"
        Me.Label3.Text = "Anderes Werkzeug auswählen:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(7, 202)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(460, 25)
        Me.Label4.Tag = "labLoadDefaultTool"
        Me.Label4.Text = "Standardwerkzeug laden:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnLoadRFIDTool
        '
        Me.btnLoadRFIDTool.ButtonType = Sellator.SellatorButton.eButtonType.btBigEmpty
        Me.btnLoadRFIDTool.Checked = False
        Me.btnLoadRFIDTool.ClickDelay = 0
        Me.btnLoadRFIDTool.DesignTimeVisible = 0
        Me.btnLoadRFIDTool.DesktopCompatible = 0
        Me.btnLoadRFIDTool.Enabled = False
        Me.btnLoadRFIDTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoadRFIDTool.Location = New System.Drawing.Point(306, 151)
        Me.btnLoadRFIDTool.Name = "btnLoadRFIDTool"
        Me.btnLoadRFIDTool.SendStartCurrentMeasurementEvent = False
        Me.btnLoadRFIDTool.Size = New System.Drawing.Size(125, 48)
        Me.btnLoadRFIDTool.Tag = ""
        Me.btnLoadRFIDTool.Text = "RFID"
        Me.btnLoadRFIDTool.UserActiveImage = Nothing
        Me.btnLoadRFIDTool.UserDisableImage = Nothing
        Me.btnLoadRFIDTool.UserPassivImage = Nothing
        '
        'frmDiagnosticDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(471, 289)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnLoadRFIDTool)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.labToolName)
        Me.Controls.Add(Me.btnDefaultTool)
        Me.Controls.Add(Me.btnKeepTool)
        Me.Controls.Add(Me.btnLoadTool)
        Me.Controls.Add(Me.btnCreateTool)
        Me.Controls.Add(Me.SellatorHeader1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDiagnosticDialog"
        Me.Tag = "HeaderSelectTool"
        Me.Text = "frmEnterDiagnose"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SellatorHeader1 As Sellator.SellatorHeader
    Friend WithEvents btnCreateTool As Sellator.SellatorButton
    Friend WithEvents btnLoadTool As Sellator.SellatorButton
    Friend WithEvents btnKeepTool As Sellator.SellatorButton
    Friend WithEvents btnDefaultTool As Sellator.SellatorButton
    Friend WithEvents labToolName As Sellator.SellatorLabel
    Friend WithEvents Label3 As Sellator.SellatorLabel
    Friend WithEvents Label4 As Sellator.SellatorLabel
    Friend WithEvents btnLoadRFIDTool As Sellator.SellatorButton
End Class
