Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports Sellator
Imports Xunit
Imports Xunit.Sdk

' One TelroZo per test run (Base and the main form are one per process): the tests share it, one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' TelroZo started as clsMain.Main starts it, on a fresh program folder in the temp path holding OEM.DLL and the
''' shipped System data: the screen scale, SellatorBase, then the main form shown, which runs frmMain_Load.
''' </summary>
Public Class TelroZoFixture
    Implements IDisposable

    Public ReadOnly Folder As DirectoryInfo
    Public ReadOnly Main As frmMain
    ''' <summary>The one fixture of the run, for the guard around each test (TelroZoGuardAttribute).</summary>
    Friend Shared Current As TelroZoFixture
    ''' <summary>A modal dialog still open after this many seconds is closed by the watchdog and fails the test.</summary>
    Public Shared DialogSeconds As Double = 20
    Private ReadOnly m_Watchdog As System.Threading.Timer
    Private ReadOnly m_DialogsSeen As New Dictionary(Of Form, Date)
    Private m_Closed As String
    Private m_Watching As Integer
    ' TelroZo and SellatorBase both hold a Public Sellator.clsMain; TelroZo's is a Module, so its members are used unqualified here.

    Public Sub New()
        Dim bin As String = Path.GetDirectoryName(GetType(TelroZoFixture).Assembly.Location)
        Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "TelroZo.Tests." & Guid.NewGuid().ToString("N")))
        File.Copy(Path.Combine(bin, "OEM.DLL"), Path.Combine(Folder.FullName, "OEM.DLL"))
        Directory.CreateDirectory(Path.Combine(Folder.FullName, "System"))
        For Each f As String In Directory.GetFiles(Path.Combine(bin, "System"))
            File.Copy(f, Path.Combine(Folder.FullName, "System", Path.GetFileName(f)))
        Next
        ' The DIO port file of the Windows CE calls stand-in, per run.
        Environment.SetEnvironmentVariable("COREDLL_DIO1", Path.Combine(Folder.FullName, "DIO1.bin"))
        GlobalSize = New Size(800, 600)
        GlobalScale = New SizeF(1, 1)
        isLOGBOOKFeatureEnabled = True
        isSellatorPictureViewFeatureEnabled = True
        isSellatorMouldDoctorFeatureEnabled = True
        Base = New SellatorBase(Folder, SellatorBase.ePlattformType.WindowsCE, False)
        Main = New frmMain()
        Main.Show()
        Pump(Function() False, 2)
        Current = Me
        m_Watchdog = New System.Threading.Timer(AddressOf Watch, Nothing, 1000, 1000)
    End Sub

    ''' <summary>
    ''' Back to the state the tests start from: no diagnosis running, the grid shown (leaving the mould doctor,
    ''' answering its question with Ja), zones off, nobody logged on. Run after every test by the guard.
    ''' </summary>
    Public Sub Reset()
        Dim displayMode As FieldInfo = GetType(frmMain).GetField("m_DisplayMode", BindingFlags.NonPublic Or BindingFlags.Instance)
        If Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStarted Then Main.HandleActions(Main.btnDiagStop, Nothing)
        If CType(displayMode.GetValue(Main), frmMain.eDisplayMode) = frmMain.eDisplayMode.dmMouldDoctor Then
            Using Answer(Of frmMessageBox)(Sub(f) Press(f.btnYes))
                Main.HandleActions(Main.btnDisplayRight, Nothing)
            End Using
        End If
        For i As Integer = 1 To 10
            If CType(displayMode.GetValue(Main), frmMain.eDisplayMode) <= frmMain.eDisplayMode.dmGrid Then Exit For
            Main.HandleActions(Main.btnDisplayLeft, Nothing)
        Next
        If Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then Main.HandleActions(Main.btnZoneStart, Nothing)
        If Base.IsUserLoggedOn Then Base.Logoff()
    End Sub

    ''' <summary>Answers the first dialog of type T that shows while the returned timer runs.</summary>
    Public Shared Function Answer(Of T As Form)(ByVal action As Action(Of T)) As System.Windows.Forms.Timer
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   action(f)
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>A press on a Sellator button (its click comes from the mouse release).</summary>
    Public Shared Sub Press(ByVal button As Control)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, New Object() {args})
        Next
    End Sub

    ''' <summary>
    ''' The watchdog (a thread-pool timer, each second): has the UI thread, inside whatever message loop it runs,
    ''' look for modal dialogs left open; one open longer than DialogSeconds is closed and noted for the guard.
    ''' </summary>
    Private Sub Watch(ByVal state As Object)
        If Interlocked.CompareExchange(m_Watching, 1, 0) <> 0 Then Return
        Try
            Main.BeginInvoke(New Action(AddressOf CloseLeftoverDialogs))
        Catch ex As Exception
            m_Watching = 0
        End Try
    End Sub

    Private Sub CloseLeftoverDialogs()
        Try
            Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Main AndAlso f.Visible AndAlso f.Modal).ToList()
            For Each f As Form In m_DialogsSeen.Keys.Except(open).ToList()
                m_DialogsSeen.Remove(f)
            Next
            For Each f As Form In open
                If Not m_DialogsSeen.ContainsKey(f) Then m_DialogsSeen(f) = Date.Now
                If (Date.Now - m_DialogsSeen(f)).TotalSeconds > DialogSeconds Then
                    m_Closed &= String.Format("{0} '{1}' ({2}) was left open {3} s and closed by the watchdog. ", f.GetType().Name, f.Text, String.Join(" / ", Texts(f)), DialogSeconds)
                    m_DialogsSeen.Remove(f)
                    f.Close()
                End If
            Next
        Finally
            m_Watching = 0
        End Try
    End Sub

    Private Shared Function Texts(ByVal c As Control) As IEnumerable(Of String)
        Return c.Controls.Cast(Of Control)().Where(Function(x) x.Visible).SelectMany(Function(x) If(x.Text <> "", {x.Text.Replace(vbCrLf, " ")}, Enumerable.Empty(Of String)()).Concat(Texts(x)))
    End Function

    Friend Sub BeginTest()
        m_Closed = Nothing
    End Sub

    ''' <summary>After each test: the state reset; a dialog the watchdog had to close fails the test.</summary>
    Friend Sub EndTest()
        Reset()
        Dim closed As String = m_Closed
        m_Closed = Nothing
        If closed IsNot Nothing Then Throw New XunitException(closed)
    End Sub

    ''' <summary>The UI thread's message loop (the form's timers and Invoke) until done or the seconds are over.</summary>
    Public Shared Function Pump(ByVal done As Func(Of Boolean), ByVal seconds As Double) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Date.Now < until
            If done() Then Return True
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return done()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Watchdog.Dispose()
        Base.UdpDiscovery.stopRunning()
    End Sub
End Class

<CollectionDefinition("TelroZo"), TelroZoGuard>
Public Class TelroZoCollection
    Implements ICollectionFixture(Of TelroZoFixture)
End Class

''' <summary>Around each test of the collection: the fixture's watchdog note cleared before, the state reset and the note checked after.</summary>
Public Class TelroZoGuardAttribute
    Inherits BeforeAfterTestAttribute

    Public Overrides Sub Before(ByVal methodUnderTest As MethodInfo)
        If TelroZoFixture.Current IsNot Nothing Then TelroZoFixture.Current.BeginTest()
    End Sub

    Public Overrides Sub After(ByVal methodUnderTest As MethodInfo)
        If TelroZoFixture.Current IsNot Nothing Then TelroZoFixture.Current.EndTest()
    End Sub
End Class
