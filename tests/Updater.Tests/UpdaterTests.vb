Imports System.IO
Imports System.Reflection
Imports Xunit

' The Updater takes its folders from where it was loaded: Update\ is the source, its parent the program
' folder. The tests lay out such a program folder in the temp path and load a copy of Updater.exe from
' its Update\, with the coredll/toolhelp stand-in beside it and the TR4Updater stand-in.
Public Class UpdaterTests
    ''' <summary>
    ''' The process id in the folder name gives each test process its own program folder in the temp
    ''' path.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "Updater.Tests." & Process.GetCurrentProcess().Id)
    Private Shared ReadOnly UpdateDir As String = Path.Combine(Root, "Update")
    ''' <summary>
    ''' These four files are kept in Update\ between tests; the constructor deletes every other file
    ''' there.
    ''' </summary>
    Private Shared ReadOnly Fixed As String() = {"Updater.exe", "libcoredll.so", "libtoolhelp.so", "TR4Updater.exe"}
    ''' <summary>
    ''' Shared field initializers run in declaration order, so Root, UpdateDir and Fixed are already
    ''' set when LoadUpdater runs; moving this line above them would leave them Nothing.
    ''' </summary>
    Private Shared ReadOnly App As Assembly = LoadUpdater()

    ''' <summary>
    ''' The Updater is loaded from the copy in Update\, not from the test's bin folder, so the
    ''' folders it derives from its own location are UpdateDir and Root.
    ''' </summary>
    Private Shared Function LoadUpdater() As Assembly
        Directory.CreateDirectory(UpdateDir)
        For Each f In Fixed
            ' Overwrite is on because a folder left behind by an earlier process with the same id
            ' may already hold these files.
            File.Copy(Path.Combine(Path.GetDirectoryName(GetType(UpdaterTests).Assembly.Location), f), Path.Combine(UpdateDir, f), True)
        Next
        ' Loading is done once per process: every test shares this assembly and the Updater.exe
        ' file it was loaded from.
        Return Assembly.LoadFrom(Path.Combine(UpdateDir, "Updater.exe"))
    End Function

    ' Each test starts from an empty program folder with System\ and the Updater in Update\.
    Public Sub New()
        ' Both listings are taken before any deletion. Root's own listing contains Update itself,
        ' which must survive, while leftovers such as Update\System are removed.
        For Each d In New DirectoryInfo(Root).GetDirectories().Concat(New DirectoryInfo(UpdateDir).GetDirectories())
            If d.FullName <> UpdateDir Then d.Delete(True)
        Next
        For Each f In New DirectoryInfo(Root).GetFiles().Concat(New DirectoryInfo(UpdateDir).GetFiles())
            ' Every file directly in Root goes, but in Update\ only the four fixed files stay. For
            ' example, Update\OEM.DLL from an earlier test is deleted, while Update\Updater.exe is
            ' kept.
            If f.DirectoryName <> UpdateDir OrElse Not Fixed.Contains(f.Name) Then f.Delete()
        Next
        ' System\ is recreated here because the loop above deleted it along with every other
        ' directory in Root.
        Directory.CreateDirectory(Path.Combine(Root, "System"))
    End Sub

    ''' <summary>
    ''' The Cast throws if any item in lstStatus is not a String.
    ''' </summary>
    Private Shared Function Status(frm As Form) As List(Of String)
        Return CType(frm.Controls("lstStatus"), ListBox).Items.Cast(Of String)().ToList()
    End Function

    ''' <summary>
    ''' Polls at most 50 times at 100 ms, about 5 s, for exactly count lines. On timeout it returns
    ''' quietly and the caller's next assert fails.
    ''' </summary>
    Private Shared Sub WaitForStarts(started As String, count As Integer)
        For i = 1 To 50
            If File.Exists(started) AndAlso File.ReadAllLines(started).Length = count Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    <Fact>
    Public Sub StartUpdateEndsTheLauncherCopiesTheNewFilesRunsTheBoardUpdaterAndRestartsTheLauncher()
        File.Copy(Path.Combine(UpdateDir, "TR4Updater.exe"), Path.Combine(Root, "TelroZo.exe")) ' installed, version 1.0.0.0
        File.WriteAllText(Path.Combine(UpdateDir, "TelroZo.exe"), "new")
        File.WriteAllText(Path.Combine(UpdateDir, "OEM.DLL"), "oem")
        File.WriteAllText(Path.Combine(UpdateDir, "DeviceBase.dll"), "base")
        File.WriteAllText(Path.Combine(UpdateDir, "TR4.HEX"), ":00000001FF")
        Directory.CreateDirectory(Path.Combine(UpdateDir, "System"))
        File.WriteAllText(Path.Combine(UpdateDir, "System", "LanguageTexts.txt"), "texts")
        ' The launcher, as the Updater sees it: a program under that name which notes each start and
        ' waits, unless started with -SkipUpdate.
        Dim launcher = Path.Combine(Root, "SplashScreen.exe")
        ' The script waits 30 × 1 s, far longer than the 5 s allowed below, so an early exit shows
        ' the Updater ended it.
        File.WriteAllText(launcher, "#!/bin/sh" & vbLf & "echo ""$*"" >> """ & Root & "/started.txt""" & vbLf &
                          "[ ""$1"" = -SkipUpdate ] || for i in $(seq 30); do sleep 1; done" & vbLf)
        ' Without the execute bit, Process.Start could not run the script directly.
        Process.Start("chmod", "+x " & launcher).WaitForExit()
        Dim started = Path.Combine(Root, "started.txt")
        Dim running = Process.Start(launcher)
        Try
            ' The first line is only written once the script is running, so FindProcessPID cannot
            ' look before the process exists.
            WaitForStarts(started, 1)
            ' The Updater ends the first process of that name: make sure it is this one, not another's.
            Assert.Equal(running.Id, CType(App.GetType("Updater.frmUpdate").GetMethod("FindProcessPID").Invoke(Nothing, {"SplashScreen.exe", ""}), IntPtr).ToInt32())
            Using frm As Form = App.CreateInstance("Updater.frmUpdate")
                frm.Show()
                Assert.Equal("1.0.0.0", frm.Controls("labVersion").Text)
                Assert.Equal(UpdateDir, frm.Controls("labSourcePath").Text)
                Assert.Equal(Root, frm.Controls("labDestinationPath").Text)

                CType(frm.Controls("btnUpdate"), Button).PerformClick()
                ' This wait is much shorter than the script's own 30 s, so the process must have
                ' been ended rather than finished.
                Assert.True(running.WaitForExit(5000))
                Assert.Equal("new", File.ReadAllText(Path.Combine(Root, "TelroZo.exe")))
                Assert.Equal("oem", File.ReadAllText(Path.Combine(Root, "OEM.DLL")))
                Assert.Equal("base", File.ReadAllText(Path.Combine(Root, "DeviceBase.dll")))
                Assert.Equal("texts", File.ReadAllText(Path.Combine(Root, "System", "LanguageTexts.txt")))
                Dim lines = Status(frm)
                Assert.Equal("Splashscreen closed", lines(0))
                Assert.Contains("TR4 update finished.", lines)
                Assert.Equal("Update done", lines.Last())

                ' Exit restarts the launcher. With -SkipUpdate the script writes its line and ends
                ' at once.
                CType(frm.Controls("btnExit"), Button).PerformClick()
            End Using
            WaitForStarts(started, 2)
            ' The empty line comes from the test's own start; the second line comes from the
            ' Updater's restart.
            Assert.Equal({"", "-SkipUpdate"}, File.ReadAllLines(started))
        Finally
            ' The kill is only needed if the update did not end the launcher, so a failed test
            ' leaves no script sleeping.
            If Not running.HasExited Then running.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub RepairConfigWritesTelroZoIniFromTheTemplateWithSerialNumberAndZoneCount()
        ' Only the SN= and ZoneCount= lines matter here; they appear in labInitDone as "SN: 1234
        ' (Zones=4)".
        File.WriteAllLines(Path.Combine(Root, "InitDone.txt"), {"This is a FLAG file", "The device init is done!", "", "SN=1234", "ZoneCount=4"})
        File.WriteAllText(Path.Combine(Root, "System", "TelroZo.ini"), "defect")
        Directory.CreateDirectory(Path.Combine(UpdateDir, "System"))
        ' Each "xxxx" placeholder is replaced: SerialNumber by 1234 and DeviceZoneCount by 4, as
        ' the expected text at the end shows.
        File.WriteAllText(Path.Combine(UpdateDir, "System", "Template.ini"),
                          "<telroZo Version=""1""><SystemSettings SerialNumber=""xxxx"" DeviceZoneCount=""xxxx"" /></telroZo>")
        Using frm As Form = App.CreateInstance("Updater.frmUpdate")
            frm.Show()
            Assert.Equal("SN: 1234 (Zones=4)", frm.Controls("labInitDone").Text)
            Assert.False(frm.Controls("btnUpdate").Enabled)
            ' The repair ends on a message box: a timer answers it.
            Dim answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        ' The list is copied first because closing a form changes
                                        ' Application.OpenForms during the loop. Every form except
                                        ' frm is closed, which here is the message box.
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot frm).ToList()
                                            f.Close()
                                        Next
                                    End Sub
            answer.Start()
            ' PerformClick returns only after the timer has closed the message box inside its
            ' modal loop.
            CType(frm.Controls("cmdRepairConfig"), Button).PerformClick()
            answer.Stop()
        End Using
        Assert.Equal("<telroZo Version=""1""><SystemSettings SerialNumber=""1234"" DeviceZoneCount=""4"" /></telroZo>" & Environment.NewLine,
                     File.ReadAllText(Path.Combine(Root, "System", "TelroZo.ini")))
    End Sub

    <Fact>
    Public Sub OPCUAUpdateWithoutTheBoardFindsNoneAndItsDialogShowsProgressAndClosesOnFailure()
        ' New Byte(2502) gives 2503 zero bytes, because VB array bounds are upper bounds.
        File.WriteAllBytes(Path.Combine(UpdateDir, "OPCUAUpdate.zip"), New Byte(2502) {})
        ' The instance is held as Object, so the member calls below are resolved at run time.
        Dim updater As Object = App.CreateInstance("Updater.OPCUAUpdater")
        ' No COM2 here: the board's update request can't come, so no board is found.
        Assert.False(updater.CheckForPicoCore())
        ' The transfer that CheckForPicoCore starts after that request fails on the closed port.
        updater.GetType().GetMethod("UpdaterThread", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(updater, Nothing)
        Assert.True(updater.isFailed())
        Assert.False(updater.isDone())
        ' The value 40 is set on the updater before the dialog is built, so the progress bar can
        ' only show it if the dialog reads the updater's Progress.
        updater.Progress = 40
        Using dlg As Form = Activator.CreateInstance(App.GetType("Updater.frmOPCUpdater"), updater)
            Dim stuck = False
            ' If the dialog has not closed itself within 5 s, the guard closes it and sets stuck,
            ' failing the test instead of hanging it.
            Dim guard As New Timer With {.Interval = 5000}
            AddHandler guard.Tick, Sub()
                                       stuck = True
                                       dlg.Close()
                                   End Sub
            guard.Start()
            dlg.ShowDialog()
            guard.Stop()
            Assert.False(stuck)
            Assert.Equal(40, CType(dlg.Controls("pbProgress"), ProgressBar).Value)
        End Using
    End Sub

End Class
