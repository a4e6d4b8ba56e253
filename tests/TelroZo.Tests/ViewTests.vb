Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Sellator
Imports Xunit

''' <summary>
''' The main window's views through the buttons the user taps, the tile picker, the screenshot to the USB
''' stick, the help page; device init and master clear as TelroZo.exe runs them at its start.
''' </summary>
<Collection("TelroZo")>
Public Class ViewTests
    Private ReadOnly Fx As TelroZoFixture

    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
    End Sub

    ''' <summary>A finger on the control: pressed and lifted at (x, y).</summary>
    Private Shared Sub Tap(ByVal c As Control, Optional ByVal x As Integer = 1, Optional ByVal y As Integer = 1)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {e})
        Next
    End Sub

    ''' <summary>A finger pressed at the first point, moved through the others and lifted at the last.</summary>
    Private Shared Sub Drag(ByVal c As Control, ParamArray points As Point())
        Dim touch = Sub(name As String, p As Point) GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
        touch("OnMouseDown", points(0))
        For Each p As Point In points.Skip(1)
            touch("OnMouseMove", p)
        Next
        touch("OnMouseUp", points.Last())
    End Sub

    ''' <summary>Runs act on the first open form of type T once it shows (inside its modal loop).</summary>
    Private Shared Function WhenShown(Of T As Form)(ByVal act As Action(Of T)) As Windows.Forms.Timer
        Dim tm As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private ReadOnly Property Shown As String
        Get
            Return Fx.Main.panMain.Controls.Cast(Of Control)().Single(Function(c) c.Visible).Name
        End Get
    End Property

    ''' <summary>The visible view paints something other than one plain colour (the writer draws in its thread).</summary>
    Private Function ShownViewPaints() As Boolean
        Return TelroZoFixture.Pump(AddressOf Paints, 3)
    End Function

    Private Function Paints() As Boolean
        Dim v As Control = Fx.Main.panMain.Controls(Shown)
        Using bmp As New Bitmap(v.Width, v.Height)
            v.DrawToBitmap(bmp, New Rectangle(0, 0, v.Width, v.Height))
            Dim colours As New HashSet(Of Integer)
            For x As Integer = 0 To bmp.Width - 1 Step 7
                For y As Integer = 0 To bmp.Height - 1 Step 7
                    colours.Add(bmp.GetPixel(x, y).ToArgb())
                Next
            Next
            Return colours.Count > 1
        End Using
    End Function

    Private Sub BackToTheGrid()
        If Shown = "SellatorMouldDoctor" Then LeaveTheMouldDoctor()
        While Shown <> "SellatorGridMain"
            Tap(Fx.Main.btnDisplayLeft)
        End While
    End Sub

    ''' <summary>
    ''' The right button in the mould doctor: the TR4-CB1 boards offer a hardware diagnosis, and leaving one that
    ''' has not finished asks first ("Verlassen Schaden?"), answered Ja through its button.
    ''' </summary>
    Private Sub LeaveTheMouldDoctor()
        Using WhenShown(Of frmMessageBox)(Sub(f) Tap(f.btnYes))
            Tap(Fx.Main.btnDisplayRight)
        End Using
    End Sub

    <Fact>
    Public Sub LeftAndRightStepThroughEveryView()
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim picture As String = Path.Combine(Fx.Folder.FullName, "mould.png")
        Using bmp As New Bitmap(200, 100)
            Graphics.FromImage(bmp).FillRectangle(Brushes.Brown, 20, 20, 160, 60)
            bmp.Save(picture)
        End Using
        Base.SystemSettings.NVSAddress = "127.0.0.1"
        Base.SystemSettings.DMSIpAdress = "127.0.0.1"
        tool.NVSCycleTime = 30
        tool.SetNewNVSChannelCount(2)
        tool.DmsData.ChannelCount = 2
        tool.DefinePicture(picture, 1)
        tool.Zones(0).GetPictureLocation(1).SetisLocated(True)
        Fx.Main.HandleToolSwitch()
        Try
            BackToTheGrid()
            Dim rightOrder As String() = {"SellatorNVSCtrl", "SellatorDMS", "SellatorBoxMain", "SellatorDiagnose", "SellatorWriterMain", "SellatorPictureView"}
            Assert.Equal("SellatorGridMain", Shown)
            For Each view As String In rightOrder
                Tap(Fx.Main.btnDisplayRight)
                Assert.Equal(view, Shown)
                Assert.True(ShownViewPaints(), view)
            Next
            Assert.False(Fx.Main.btnDisplayRight.Enabled)

            ' In the picture view's edit mode zone 1 is dragged elsewhere; zone 2, pressed, moved once and let go,
            ' stays where it was.
            tool.Zones(1).GetPictureLocation(1).SetisLocated(True, 20)
            Dim pictures As SellatorPictureView = CType(Fx.Main.panMain.Controls(Shown), SellatorPictureView)
            Dim at = Function(percent As Integer) New Point(pictures.Width * percent \ 100 + 5, 50 + (pictures.Height - 50) * percent \ 100 + 5)
            pictures.EditMode = SellatorPictureView.eEditMode.ViewEdit
            Drag(pictures, at(50), at(50), at(75))
            Drag(pictures, at(20), at(20))
            pictures.EditMode = SellatorPictureView.eEditMode.ViewOnly
            Assert.True(tool.Zones(0).GetPictureLocation(1).WidthPercent > 50)
            Assert.Equal(20, tool.Zones(1).GetPictureLocation(1).WidthPercent)
            Assert.Equal(20, tool.Zones(1).GetPictureLocation(1).HeightPercent)
            For Each view As String In rightOrder.Reverse().Skip(1).Concat({"SellatorGridMain"})
                Tap(Fx.Main.btnDisplayLeft)
                Assert.Equal(view, Shown)
            Next

            ' Left of the grid is the mould doctor; its button is enabled only for a user from Advanced up
            ' (nobody is logged on here), so its click handler is called.
            Fx.Main.HandleActions(Fx.Main.btnDisplayLeft, Nothing)
            Assert.Equal("SellatorMouldDoctor", Shown)
            Assert.True(ShownViewPaints())
            Assert.Equal(SellatorBase.eOperationMode.DiagnoseStopped, Base.SystemState.OperationMode)
            LeaveTheMouldDoctor()
            Assert.Equal("SellatorGridMain", Shown)
            Assert.Equal(SellatorBase.eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)
        Finally
            tool.SetNewNVSChannelCount(0)
            tool.NVSCycleTime = 0
            tool.DmsData.ChannelCount = 0
            tool.DefinePicture("", 1)
            tool.Zones(0).GetPictureLocation(1).SetisLocated(False)
            tool.Zones(1).GetPictureLocation(1).SetisLocated(False)
            Fx.Main.HandleToolSwitch()
            BackToTheGrid()
        End Try
    End Sub

    <Fact>
    Public Sub ATapOnAMouldDoctorRowPicksThatRowsZone()
        BackToTheGrid()
        Fx.Main.HandleActions(Fx.Main.btnDisplayLeft, Nothing)
        Try
            Dim doctor As SellatorMouldDoctor = CType(Fx.Main.panMain.Controls(Shown), SellatorMouldDoctor)
            Dim tapped As Zone = Nothing
            Dim handler As SellatorMouldDoctor.ZoneClickEventHandler = Sub(z, c) tapped = z
            AddHandler doctor.ZoneClick, handler
            ' the second row (at the fixture's scale 1 the rows start at 55, 21 high), one pixel below its top
            Tap(doctor, 1, 55 + 21 + 1)
            RemoveHandler doctor.ZoneClick, handler
            Assert.Equal(2, tapped.No)
        Finally
            LeaveTheMouldDoctor()
        End Try
    End Sub

    <Fact>
    Public Sub TheTilePickerOpensTheTappedView()
        BackToTheGrid()
        ' The tiles stand four in a row: grid, box, diagnose, temperature writer.
        Dim diagnose As Windows.Forms.Timer = WhenShown(Of frmPannelSelect)(Sub(f) Tap(f, f.panTiles.Left + 2 * (f.panTiles.Width \ 4) + 20, f.panTiles.Top + 20))
        Tap(Fx.Main.btnSelect)
        diagnose.Dispose()
        Assert.Equal("SellatorDiagnose", Shown)
        Assert.True(ShownViewPaints())
        BackToTheGrid()
        ' The NVS tile, first of the second row, is not offered without NVS channels: a tap on it opens nothing.
        Dim hidden As Windows.Forms.Timer = WhenShown(Of frmPannelSelect)(Sub(f) Tap(f, f.panTiles.Left + 20, f.panTiles.Top + f.panTiles.Height \ 2 + 20))
        Tap(Fx.Main.btnSelect)
        hidden.Dispose()
        Assert.Equal("SellatorGridMain", Shown)
        Dim grid As Windows.Forms.Timer = WhenShown(Of frmPannelSelect)(Sub(f) Tap(f, f.panTiles.Left + 20, f.panTiles.Top + 20))
        Tap(Fx.Main.btnSelect)
        grid.Dispose()
        Assert.Equal("SellatorGridMain", Shown)
    End Sub

    <Fact>
    Public Sub WithoutAPictureTheTemperatureWriterIsTheLastView()
        BackToTheGrid()
        For i As Integer = 1 To 3
            Tap(Fx.Main.btnDisplayRight)
        Next
        Assert.Equal("SellatorWriterMain", Shown)
        Assert.False(Fx.Main.btnDisplayRight.Enabled)
        For i As Integer = 1 To 3
            Tap(Fx.Main.btnDisplayLeft)
        Next
        Assert.Equal("SellatorGridMain", Shown)
    End Sub

    <Fact>
    Public Sub ATapOnTheStatusBarSavesAScreenshotToTheUSBStick()
        Dim stick As String = Nothing
        If Not Base.isUSBStickAvailable Then stick = Directory.CreateDirectory("/HARD DISK TelroZo.Tests").FullName
        Try
            Dim before As String() = Directory.GetFiles(Base.USBStickDirName, "Sellator_TP_SN*.JPG")
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Fx.Main.SellatorStatusbar, New Object() {EventArgs.Empty})
            Dim shot As String = Directory.GetFiles(Base.USBStickDirName, "Sellator_TP_SN" & Base.SystemSettings.SerialNumber & "_*.JPG").Except(before).Single()
            Using img As Image = Image.FromFile(shot)
                Assert.Equal(Screen.PrimaryScreen.Bounds.Size, img.Size)
            End Using
            File.Delete(shot)
            GC.Collect()
            GC.WaitForPendingFinalizers() ' the screen's Graphics is released, its finalizer has nothing left to throw
        Finally
            If stick IsNot Nothing Then Directory.Delete(stick, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheHelpPageShowsTranslatedAndScrolls()
        Dim texts As String = Path.Combine(Fx.Folder.FullName, "System", "LanguageTexts.txt")
        Dim shipped As String = File.ReadAllText(texts)
        Dim help As String = Path.Combine(Fx.Folder.FullName, "System", "Help", "SystemSettings.jpg")
        Directory.CreateDirectory(Path.GetDirectoryName(help))
        Using bmp As New Bitmap(440, 1000)
            bmp.Save(help, Imaging.ImageFormat.Jpeg)
        End Using
        Dim german As Language = Base.Language
        Dim languageNo As Integer = Base.SystemSettings.LanguageNo
        File.AppendAllText(texts, "1" & vbTab & "HeaderHelp" & vbTab & "Hilfe" & vbTab & "Help page" & vbCrLf)
        Base.SpecialSetLanguage(New Language())
        Base.SystemSettings.LanguageNo = 2
        Dim header As String = Nothing, scrolled As Integer = 0, picture As Boolean = False
        Try
            Dim tm As Windows.Forms.Timer = WhenShown(Of frmHelp)(
                Sub(f)
                    header = f.HeaderHelp.Text
                    picture = f.picHelp.Visible AndAlso f.picHelp.Image IsNot Nothing AndAlso f.btnDown.Visible
                    Tap(f.btnDown)
                    scrolled = f.picHelp.Top
                    Tap(f.btnExit)
                End Sub)
            ShowHelpBox(SellatorBase.eHelpTyp.htSystemSetting)
            tm.Dispose()
        Finally
            Base.SystemSettings.LanguageNo = languageNo
            Base.SpecialSetLanguage(german)
            File.WriteAllText(texts, shipped)
            File.Delete(help)
        End Try
        Assert.Equal("Help page", header)
        Assert.True(picture)
        Assert.True(scrolled < 0)
    End Sub

    ''' <summary>
    ''' Other panels on this machine (a slave mode under test, say) answer TelroZo's discovery at its start and
    ''' would be paired as its slave: where the test may, TelroZo gets a network of its own.
    ''' </summary>
    Private Shared ReadOnly OwnNetwork As Boolean = Succeeds("unshare", "-n ip link set lo up")

    Private Shared Function Succeeds(ByVal program As String, ByVal arguments As String) As Boolean
        Try
            Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False})
                p.WaitForExit()
                Return p.ExitCode = 0
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A program folder in the temp path with TelroZo.exe and what the build puts beside it; TelroZo runs
    ''' there until done() or 60 s, then it is ended (clsMain.Main waits in a dialog).
    ''' </summary>
    Private Shared Function RunTelroZo(ByVal folder As String, ByVal arguments As String, ByVal done As Func(Of Boolean)) As Boolean
        Dim psi As New ProcessStartInfo("mono", "TelroZo.exe " & arguments)
        If OwnNetwork Then psi = New ProcessStartInfo("unshare", "-n sh -c ""ip link set lo up && exec mono TelroZo.exe " & arguments & """")
        psi.WorkingDirectory = folder
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("COREDLL_DIO1") = Path.Combine(folder, "DIO1.bin")
        Using p As Process = Process.Start(psi)
            Try
                Dim ok As Boolean = TelroZoFixture.Pump(done, 60)
                TelroZoFixture.Pump(Function() False, 3) ' what it writes with that file, and the settings its first second saves
                Return ok
            Finally
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Function

    Private Shared Function NewProgramFolder() As String
        Dim bin As String = Path.GetDirectoryName(GetType(ViewTests).Assembly.Location)
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "TelroZo.Program." & Guid.NewGuid().ToString("N"))).FullName
        For Each f As String In Directory.GetFiles(bin).Where(Function(x) Not Path.GetFileName(x).StartsWith("xunit") AndAlso Not x.EndsWith(".json"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Directory.CreateDirectory(Path.Combine(folder, "System"))
        For Each f As String In Directory.GetFiles(Path.Combine(bin, "System"))
            File.Copy(f, Path.Combine(folder, "System", Path.GetFileName(f)))
        Next
        Return folder
    End Function

    <Fact>
    Public Sub DeviceInitWritesInitDoneAndImportsTheOldTools()
        Dim folder As String = NewProgramFolder()
        Directory.CreateDirectory(Path.Combine(folder, "V1_Tools"))
        File.WriteAllText(Path.Combine(folder, "V1_Tools", "M1.XML"),
            "<JETmaster><Werkzeug>M1</Werkzeug><AktiveZonenAnzahl>4</AktiveZonenAnzahl>" &
            "<Zone Nr=""1""><Gruppe>65</Gruppe><ZName>Nozzle 1</ZName><Activ>True</Activ><SollTemperatur>230</SollTemperatur></Zone></JETmaster>")
        Dim m1 As String = Path.Combine(folder, "Tools", "M1.FTF")

        ' It waits in its message "1 moulds imported!" once the import is done.
        Assert.True(RunTelroZo(folder, "SN1234 16", Function() File.Exists(Path.Combine(folder, "V1_Tools", "M1.DONE"))))

        Assert.Contains("SN=SN1234", File.ReadAllText(Path.Combine(folder, "InitDone.txt")))
        Assert.Contains("ZoneCount=16", File.ReadAllText(Path.Combine(folder, "InitDone.txt")))
        Assert.True(File.Exists(Path.Combine(folder, "System", "MasterClear", "TelroZo.ini")))
        Assert.True(File.Exists(Path.Combine(folder, "V1_Tools", "M1.DONE")))
        Dim ftf As String = File.ReadAllText(m1)
        Assert.Contains("<Tool Name=""M1""", ftf)
        Assert.Contains("Name=""Nozzle 1"" Group=""A""", ftf)
        Assert.Equal(4, ftf.Split({"<Zone "}, StringSplitOptions.None).Length - 1)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub MasterClearAfterDeviceInitRestoresTheFactorySettings()
        Dim folder As String = NewProgramFolder()
        Dim ini As String = Path.Combine(folder, "System", "TelroZo.ini")
        Assert.True(RunTelroZo(folder, "SN1234 8", Function() File.Exists(Path.Combine(folder, "System", "MasterClear", "TelroZo.ini"))))
        ' What the user changed since: a start level, the language, a tool.
        File.WriteAllText(ini, File.ReadAllText(ini).Replace("StartUserLevel=""1""", "StartUserLevel=""3""").Replace("Language=""1""", "Language=""2"""), System.Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(folder, "Tools", "Mine.FTF"), "")
        File.WriteAllText(Path.Combine(folder, "DoMasterClear.txt"), "")

        Assert.True(RunTelroZo(folder, "", Function() File.Exists(Path.Combine(folder, "NVSIPInitDone.txt")))) ' the main window's Load

        Assert.False(File.Exists(Path.Combine(folder, "DoMasterClear.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "Tools", "Mine.FTF")))
        Dim restored As String = File.ReadAllText(ini)
        Assert.Contains("StartUserLevel=""1""", restored)
        Assert.Contains("Language=""2""", restored) ' kept from the old settings
        Assert.Contains("SerialNumber=""SN1234""", restored)
        ' The power went off during a master clear, after the old settings were kept and TelroZo.ini deleted: the next start clears again.
        File.Copy(ini, Path.Combine(folder, "System", "TelroZo.old"), True)
        File.Delete(ini)
        File.Delete(Path.Combine(folder, "NVSIPInitDone.txt"))
        File.WriteAllText(Path.Combine(folder, "DoMasterClear.txt"), "")
        Assert.True(RunTelroZo(folder, "", Function() File.Exists(Path.Combine(folder, "NVSIPInitDone.txt"))))
        Assert.Contains("Language=""2""", File.ReadAllText(ini))
        Directory.Delete(folder, True)
    End Sub
End Class
