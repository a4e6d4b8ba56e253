''' <summary>
''' Lets the user settle which tool is active: keep it, load one through the tool management dialog,
''' create one through the main form, or switch to the device default or an RFID-named tool. The
''' RFID button is enabled only after EnableRFIDLoad receives a non-empty filename, which its click
''' handler later looks up. The switch buttons set ActiveTool, then call the main form's
''' HandleToolSwitch, then close. Load and create close the dialog only on success, so the user can
''' pick again otherwise.
''' </summary>
Public Class frmDiagnosticDialog
    Inherits Sellator.SellatorForm

    Private m_frmMain As frmMain
    Private m_RFIDToolFilename As String

    Public Sub New(ByVal frmMain As frmMain)
        m_frmMain = frmMain
        InitializeComponent()

        clsMain.Base.Language.TranslateForm(Me)

        ' Centers the form on the primary screen using the designer size set by
        ' InitializeComponent, e.g. a 1920-wide screen and a 400-wide form give x = 960 - 200 =
        ' 760.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        Me.btnDefaultTool.Text = clsMain.Base.Tools.DefaultToolName
    End Sub

    Public Sub EnableRFIDLoad(ByVal RFIDToolFilename As String)
        m_RFIDToolFilename = RFIDToolFilename

        If RFIDToolFilename <> "" Then
            Me.btnLoadRFIDTool.Enabled = True
        Else
            Me.btnLoadRFIDTool.Enabled = False
        End If
    End Sub

    Private Sub btnKeepTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKeepTool.Click
        Me.Close()
    End Sub

    Private Sub btnLoadTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadTool.Click
        Dim dlg As frmToolManagement = New frmToolManagement()

        ' Any result other than Abort closes the dialog; Abort keeps it open.
        If dlg.LoadExtern() <> Windows.Forms.DialogResult.Abort Then
            Me.Close()
        End If
    End Sub

    Private Sub btnCreateTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateTool.Click
        Dim dlg As frmToolManagement = New frmToolManagement()

        ' The dialog stays open when CreateNewTool returns False.
        If m_frmMain.CreateNewTool() Then
            Me.Close()
        End If
    End Sub

    Private Sub btnDefaultTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultTool.Click
        clsMain.Base.Tools.ActiveTool = clsMain.Base.Tools.GetLocalToolByFilename(clsMain.Base.Tools.DeviceDefaultToolFileName)

        m_frmMain.HandleToolSwitch()

        ' Discards the pending RFID filename along with its button once the default tool is
        ' chosen.
        m_RFIDToolFilename = ""
        btnLoadRFIDTool.Enabled = False

        Me.Close()
    End Sub

    Private Sub frmDiagnosticDialog_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        ' Rebuilt on every activation so the name is current after a load or create dialog
        ' returns, and when shown (Mono raises no Activated without a window manager);
        ' ActiveTool must not be Nothing here.
        labToolName.Text = clsMain.Base.Language.GetText("labCurrentTool", "Aktuelles Werkzeug") & ": '" & clsMain.Base.Tools.ActiveTool.Name & "'"
    End Sub

    Private Sub frmDiagnosticDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clsMain.Base.Language.TranslateForm(Me)
    End Sub


    Private Sub btnLoadRFIDTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadRFIDTool.Click
        ' Uses the filename stored by EnableRFIDLoad.
        clsMain.Base.Tools.ActiveTool = clsMain.Base.Tools.GetLocalToolByFilename(m_RFIDToolFilename)

        m_frmMain.HandleToolSwitch()

        Me.Close()
    End Sub
End Class
