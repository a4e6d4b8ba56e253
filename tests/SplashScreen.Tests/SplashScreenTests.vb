Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports ICSharpCode.SharpZipLib.Zip
Imports Sellator
Imports Xunit

' The launcher run as on the panel: shown, its 1 s timer ticked by hand, the programs it starts are
' small .NET programs made here that note their arguments. The USB stick is the folder /HARD DISK.
Public Class SplashScreenTests
    Implements IDisposable

    ''' <summary>
    ''' The path is rooted, so it points to the root of the current drive.
    ''' </summary>
    Private Const Stick As String = "/HARD DISK"
    Private ReadOnly m_Dir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    ''' <summary>
    ''' This is evaluated before the constructor creates the folder, so Dispose deletes the stick
    ''' folder only if the test made it.
    ''' </summary>
    Private ReadOnly m_StickMade As Boolean = Not Directory.Exists(Stick)
    Private m_Launcher As frmMain

    Public Sub New()
        Directory.CreateDirectory(Stick)
        ' The written TelroZo.exe only records its arguments, so Started can read what the
        ' launcher passed to it.
        Program("TelroZo.exe", m_Dir)
        ' This file is present by default; the init test deletes it to reach the device-init
        ' panel.
        File.WriteAllText(Path.Combine(m_Dir, "InitDone.txt"), "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Launcher IsNot Nothing Then m_Launcher.Dispose()
        ' Generated programs and their .args files are removed. Updater.exe goes with the Update
        ' folder deleted next.
        For Each f In Directory.GetFiles(m_Dir, "*.args").Concat({"TelroZo.exe", "SlaveMode.exe", "InitDone.txt"})
            File.Delete(Path.Combine(m_Dir, f))
        Next
        If Directory.Exists(Path.Combine(m_Dir, "Update")) Then Directory.Delete(Path.Combine(m_Dir, "Update"), True)
        If m_StickMade Then Directory.Delete(Stick, True)
    End Sub

    <Fact>
    Public Sub StartShowsTheSplashThenStartsTelroZo_SkipUpdateLeavesTheStickUpdate()
        StickUpdate()
        Start("-SkipUpdate")
        Assert.NotNull(m_Launcher.picSplashScreen.Image)
        TickUntil("AppStarted")
        ' An empty string means String.Join got no arguments, so -SkipUpdate is not passed on.
        Assert.Equal("", Started("TelroZo.exe"))
        Assert.False(Directory.Exists(Path.Combine(m_Dir, "Update")))
    End Sub

    <Fact>
    Public Sub InitPanelTakesSerialNumberAndZoneCountAndStartsTelroZoWithThem()
        File.Delete(Path.Combine(m_Dir, "InitDone.txt"))
        Start()
        TickUntil("DeviceInitInProcess")
        Assert.True(m_Launcher.panDeviceInit.Visible)
        m_Launcher.txtSerialNumber.Text = "SN4711"
        ' Only these four values are checked as refused, with 96 as the accepted case.
        For Each refused In {"2", "10", "100", "abc"}
            m_Launcher.txtZoneCount.Text = refused
            Assert.False(m_Launcher.btnSave.Enabled, refused)
        Next
        m_Launcher.txtZoneCount.Text = "96"
        Assert.True(m_Launcher.btnSave.Enabled)
        m_Launcher.btnSave.PerformClick()
        TickUntil("AppStarted")
        ' Serial number and zone count arrive as two arguments joined by a space.
        Assert.Equal("SN4711 96", Started("TelroZo.exe"))
    End Sub

    <Fact>
    Public Sub UpdateOnTheStickIsUnzippedIntoUpdateAndUpdaterStarted()
        StickUpdate()
        Start()
        TickUntil("WaitforUpdateStart")
        Assert.True(m_Launcher.panUpdate.Visible)
        ' The zip is unpacked into Update while the launcher waits for the button, before the
        ' click.
        Assert.Equal("read me", File.ReadAllText(Path.Combine(m_Dir, "Update/doc/readme.txt")))
        m_Launcher.btnDoUpdate.PerformClick()
        Assert.Equal("", Started("Updater.exe"))
        Assert.Equal("DeviceUpdateInProcess", State())
    End Sub

    <Fact>
    Public Sub UpdateWithoutFolderEntriesIsUnzippedIntoItsFolders()
        ' Without a folder entry in the zip, extraction must create doc from the file's own path.
        StickUpdate(False)
        Start()
        TickUntil("WaitforUpdateStart")
        Assert.Equal("read me", File.ReadAllText(Path.Combine(m_Dir, "Update/doc/readme.txt")))
    End Sub

    <Fact>
    Public Sub MasterKeyCheckStaysAndStartAsSlaveStartsSlaveMode()
        Directory.CreateDirectory(Path.Combine(Stick, "Key"))
        File.WriteAllText(Path.Combine(Stick, "Key/Master.Key"), "no key")
        Program("SlaveMode.exe", m_Dir)
        Start()
        TickUntil("WaitForPairing")
        Assert.False(m_Launcher.panService.Visible)
        ' One more tick after WaitForPairing shows the pairing panel.
        Tick()
        Assert.True(m_Launcher.panPairing.Visible)
        m_Launcher.btnPairing.PerformClick()
        Assert.Equal("", Started("SlaveMode.exe"))
        Assert.False(m_Launcher.btnPairing.Enabled)
    End Sub

    Private Sub Start(ParamArray args As String())
        ' frmMain's constructor is not public, hence NonPublic. The args array is wrapped in
        ' Object() so it is passed as the single String() parameter.
        m_Launcher = CType(Activator.CreateInstance(GetType(frmMain), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {args}, Nothing), frmMain)
        m_Launcher.Show()
    End Sub

    Private Function State() As String
        ' ToString gives the state's name, which the tests compare as a string.
        Return GetType(frmMain).GetField("m_RunningState", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_Launcher).ToString()
    End Function

    Private Sub Tick()
        ' The timer handler is called directly, so each call is one tick without waiting the real
        ' second.
        GetType(frmMain).GetMethod("TimerRunningState_Tick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_Launcher, {Nothing, EventArgs.Empty})
    End Sub

    Private Sub TickUntil(ByVal target As String)
        ' At most 20 ticks are tried. The final Assert.Equal then reports the state actually
        ' reached.
        For i = 1 To 20
            If State() = target Then Return
            Tick()
        Next
        Assert.Equal(target, State())
    End Sub

    ' An update zip on the stick holding Updater.exe and a folder with a file, with or without the folder's own entry.
    Private Sub StickUpdate(Optional ByVal FolderEntry As Boolean = True)
        Dim source = Directory.CreateDirectory(Path.Combine(m_Dir, "zipsource")).FullName
        Program("Updater.exe", source)
        File.WriteAllText(Path.Combine(source, "readme.txt"), "read me")
        Directory.CreateDirectory(Path.Combine(Stick, "Update"))
        Using zip = ZipFile.Create(Path.Combine(Stick, "Update/Update.zip"))
            zip.BeginUpdate()
            zip.Add(Path.Combine(source, "Updater.exe"), "Updater.exe")
            ' AddDirectory only adds the "doc" entry; readme.txt goes under doc/ either way.
            If FolderEntry Then zip.AddDirectory("doc")
            zip.Add(Path.Combine(source, "readme.txt"), "doc/readme.txt")
            zip.CommitUpdate()
        End Using
        ' The source folder is deleted only after CommitUpdate has written the zip.
        Directory.Delete(source, True)
    End Sub

    ' Waits for the program to note its arguments.
    Private Function Started(ByVal name As String) As String
        Dim args = Path.Combine(m_Dir, name & ".args")
        ' The wait is up to 100 × 100 ms = 10 s. If the file never appears, ReadAllText throws and
        ' the test fails.
        For i = 1 To 100
            If File.Exists(args) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(args)
    End Function

    ' A .NET program name in dir whose Main writes its arguments to name.args in the test folder.
    Private Sub Program(ByVal name As String, ByVal dir As String)
        ' Save access writes the assembly to dir without running it in the test process.
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(Path.GetFileNameWithoutExtension(name)), AssemblyBuilderAccess.Save, dir)
        Dim tb = ab.DefineDynamicModule(name, name).DefineType("P")
        Dim main = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, Nothing, {GetType(String())})
        Dim il = main.GetILGenerator()
        ' The IL pushes the .args path, " " and the argument array, calls String.Join, then passes
        ' the path and the joined text to File.WriteAllText.
        il.Emit(OpCodes.Ldstr, Path.Combine(m_Dir, name & ".args"))
        il.Emit(OpCodes.Ldstr, " ")
        il.Emit(OpCodes.Ldarg_0)
        il.Emit(OpCodes.Call, GetType(String).GetMethod("Join", {GetType(String), GetType(String())}))
        il.Emit(OpCodes.Call, GetType(File).GetMethod("WriteAllText", {GetType(String), GetType(String)}))
        il.Emit(OpCodes.Ret)
        tb.CreateType()
        ' The console entry point makes the saved module a runnable exe.
        ab.SetEntryPoint(main, PEFileKinds.ConsoleApplication)
        ab.Save(name)
    End Sub

End Class
