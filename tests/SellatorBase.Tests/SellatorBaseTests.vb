Imports System.IO
Imports Sellator
Imports Xunit

''' <summary>
''' One program folder per test run, started the way TelroZo starts SellatorBase: OEM.DLL beside it and the
''' shipped System data (TelroZo/src/System) in its System folder.
''' </summary>
Public Class ProgramFolder
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own temp folder under a new GUID, so runs never share tool or ini
    ''' files; Dispose removes it.
    ''' </summary>
    Public ReadOnly Folder As DirectoryInfo
    ''' <summary>
    ''' One SellatorBase serves every test in the "Program" collection, so a test that changes a
    ''' setting puts it back in a Finally block.
    ''' </summary>
    Public ReadOnly Base As Sellator.SellatorBase

    Public Sub New()
        ' The test assembly's output folder must hold OEM.DLL and a System folder, because both
        ' are copied from here.
        Dim bin As String = Path.GetDirectoryName(GetType(ProgramFolder).Assembly.Location)
        ' The GUID's "N" format gives 32 hex digits with no hyphens, so the folder name stays one
        ' plain token.
        Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SellatorBase.Tests." & Guid.NewGuid().ToString("N")))
        File.Copy(Path.Combine(bin, "OEM.DLL"), Path.Combine(Folder.FullName, "OEM.DLL"))
        Directory.CreateDirectory(Path.Combine(Folder.FullName, "System"))
        ' Only the top-level files of System are copied; any subfolders are not.
        For Each f As String In Directory.GetFiles(Path.Combine(bin, "System"))
            File.Copy(f, Path.Combine(Folder.FullName, "System", Path.GetFileName(f)))
        Next
        ' The copies come first, so the folder is complete when SellatorBase is given it.
        Base = New Sellator.SellatorBase(Folder, Sellator.SellatorBase.ePlattformType.WindowsCE, False)
        ' As TelroZo's frmMain_Load does before any tool is loaded: the board driver (DRV_TR4_CB1 is made
        ' with 4 zones per controller and NoController) and its controller type.
        Base.Hardware = New Moq.Mock(Of Device)(4, Device.eControllerType.NoController, "").Object
        ' The controller type is read back from Hardware, so this must follow the assignment
        ' above.
        Base.ControllerType = Base.Hardware.ControllerTyp
    End Sub

    Public ReadOnly Property ToolsPath As String
        Get
            ' The path is only composed here and not created. Tests write tool files such as
            ' Mould1.FTF straight into it.
            Return Path.Combine(Folder.FullName, "Tools")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A failed delete is ignored, so teardown cannot fail the run, for example while a file is
        ' still open.
        Try
            Folder.Delete(True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' The name "Program" matches the Collection attribute below. xUnit builds one ProgramFolder for
''' the whole collection, runs its tests one after another and disposes the folder after the last
''' one.
''' </summary>
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFolder)
End Class

<Collection("Program")>
Public Class SellatorBaseTests
    ''' <summary>
    ''' P is kept only for paths into the program folder; all calls go through Base.
    ''' </summary>
    Private ReadOnly P As ProgramFolder
    Private ReadOnly Base As Sellator.SellatorBase

    ''' <summary>
    ''' xUnit passes in the shared fixture, so every test sees the same folder and SellatorBase.
    ''' </summary>
    Public Sub New(ByVal p As ProgramFolder)
        Me.P = p
        Base = p.Base
    End Sub

    <Fact>
    Public Sub FreshStartMakesTheDeviceDefaultToolFromTheShippedFactoryToolAndNamesItByZoneCount()
        Dim active As Tool = Base.Tools.ActiveTool
        Assert.Equal("Default.FTF", Base.SystemSettings.LastToolFileName)
        Assert.Equal("Default", active.Name)
        Assert.Equal(8, active.Zones.Count)
        Assert.Equal("A B C D E F G H J K", String.Join(" ", active.Groups.ConvertAll(Function(g) g.Key)))
        Assert.Equal(100, active.RateLevelBorder)
        Assert.True(active.isDefaultTool)

        ' With a slave's zones joined the default tool is its own file, carrying the whole zone count.
        Base.SystemSettings.SlaveZoneCount = 8
        ' The Finally block resets the slave zones even if an assertion fails. Otherwise later
        ' tests would see 16 zones instead of the device's 8.
        Try
            Assert.Equal("Default_16.FTF", Base.Tools.DeviceDefaultToolFileName)
            Assert.Equal(16, Base.Tools.DeviceDefaultTool.Zones.Count)
        Finally
            Base.SystemSettings.SlaveZoneCount = 0
        End Try
        ' Back on 8 zones, that file keeps only the device's zones and counts the rest.
        Dim big As Tool = Base.Tools.GetLocalToolByFilename("Default_16")
        Assert.Equal(8, big.Zones.Count)
        Assert.Equal(16, big.OriginalZoneCount)
        ' Asking for 9 zones, one past the device's 8, and then for 0 leaves the zone list at 8.
        big.SetNewZoneCount(9)
        big.SetNewZoneCount(0)
        Assert.Equal(8, big.Zones.Count)
    End Sub

    <Fact>
    Public Sub ANewToolsNVSViewIsScaledByTheDefaultCycleTimeAndSensorLength()
        Assert.True(Base.Tools.CreateNewTool("Nvs1", False))
        Dim t As Tool = Base.Tools.GetLocalToolByFilename("Nvs1")
        t.NVSType = Tool.eNVSType.Time_WithEndContacts
        Assert.Equal(20.0, t.NVSGetPixelPerWayOrTimeUnit(600)) ' 600 pixels over the 30 s default cycle
        t.NVSType = Tool.eNVSType.Way_WithoutEndContacts
        Assert.Equal(400D, t.NVSMaximumWayTimeEntryToDisplay())
    End Sub

    <Fact>
    Public Sub ALeadZoneMadeAMonitoringZoneLetsGoOfAllItsFollowers()
        Assert.True(Base.Tools.CreateNewTool("Lead1", False))
        Dim t As Tool = Base.Tools.GetLocalToolByFilename("Lead1")
        ' ParallelZoneNo counts from 1, so the value 1 makes Zones(1) and Zones(2) followers of
        ' Zones(0).
        t.Zones(1).ParallelZoneNo = 1
        t.Zones(2).ParallelZoneNo = 1
        t.Zones(0).ZoneTyp = Sellator.SellatorBase.eZoneTyp.ztMonitoring
        Assert.False(t.Zones(1).hasParallelZone)
        Assert.False(t.Zones(2).hasParallelZone)
    End Sub

    <Fact>
    Public Sub ToolIsSavedAndLoadedBackWithItsZonesAndGroupsAndABrokenFileFallsBackToItsBackup()
        ' The first call creates Mould1. The second call, with False, succeeds over the existing
        ' file. The third, with True, is refused because Mould1 now exists.
        Assert.True(Base.Tools.CreateNewTool("Mould1", True))
        Assert.True(Base.Tools.CreateNewTool("Mould1", False))
        Assert.False(Base.Tools.CreateNewTool("Mould1", True))

        Dim t As Tool = Base.Tools.GetLocalToolByFilename("Mould1")
        t.Zones(0).Name = "Sprue"
        t.Zones(0).TempSetPoint = 230.5
        t.Zones(0).GroupKey = "B"
        t.Zones(7).isActiv = False
        t.GetGroupByKey("B").isLeakControlled = True
        t.GetGroupByKey("B").RateLevel = 40
        t.Comment = "two cavities"
        t.Save()

        ' This lookup uses "Mould1.FTF" and the one further down uses "Mould1", so a name is found
        ' with or without its extension.
        Dim back As Tool = Base.Tools.GetLocalToolByFilename("Mould1.FTF")
        Assert.Equal("Mould1", back.Name)
        Assert.Equal("two cavities", back.Comment)
        Assert.Equal(8, back.Zones.Count)
        Assert.Equal(10, back.Groups.Count)
        Assert.Equal("Sprue", back.Zones(0).Name)
        Assert.Equal(230.5, back.Zones(0).TempSetPoint)
        Assert.False(back.Zones(7).isActiv)
        Dim b As Group = back.GetGroupByKey("B")
        Assert.True(b.isLeakControlled)
        Assert.Equal(40, b.RateLevel)
        ' Assert.Single also proves that zone 0 is the only member of B. Group membership
        ' therefore follows the zones' GroupKey.
        Assert.Same(back.Zones(0), Assert.Single(b.Zones))

        ' A file that can't be read gives way to the copy kept by the save before (as CreateNewTool left it).
        File.WriteAllText(Path.Combine(P.ToolsPath, "Mould1.FTF"), "<telroZo><Tool")
        Dim restored As Tool = Base.Tools.GetLocalToolByFilename("Mould1")
        Assert.Equal("Mould1", restored.Name)
        ' The empty name, instead of "Sprue", shows the data came from the copy made before the
        ' save.
        Assert.Equal("", restored.Zones(0).Name)
        Assert.Equal(8, restored.Zones.Count)
    End Sub

    <Fact>
    Public Sub SystemSettingsAreWrittenToTelroZoIniAndReadBack()
        Dim ini As String = Path.Combine(P.Folder.FullName, "System", "TelroZo.ini")
        Assert.True(File.Exists(ini))
        Dim s As SystemSettings = Base.SystemSettings
        ' The old frequency is kept so the Finally block can write it back to the shared ini.
        Dim frequency As Sellator.SellatorBase.eMainFrequency = s.MainsFrequency
        Try
            s.MainsFrequency = Sellator.SellatorBase.eMainFrequency.Hz60
            s.UserMachineName = "Press 7"
            s.NVSAddress = "127.0.0.1"
            s.Save()

            ' The ini is read into a separate settings object, so the asserts compare against the
            ' file and not against s in memory.
            Base.CreateMasterClearSystemSettings(ini)
            Dim read As SystemSettings = Base.MasterClearSystemSettings
            Assert.Equal(eLoadIniStatus.Ok, read.LoadIniStatus)
            Assert.Equal(Sellator.SellatorBase.eMainFrequency.Hz60, read.MainsFrequency)
            Assert.Equal("Press 7", read.UserMachineName)
            Assert.Equal("127.0.0.1", read.NVSAddress)
            Assert.Equal(s.LastToolFileName, read.LastToolFileName)
            ' 8 zones and language 1 are what the shipped System data yields, since this test
            ' never sets them.
            Assert.Equal(8, read.DeviceZoneCount)
            Assert.Equal(1, read.LanguageNo)
        Finally
            s.MainsFrequency = frequency
            s.Save()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnreadableTelroZoIniIsRestoredFromTheNewestBackup()
        Base.SystemSettings.UserMachineName = "Press 9"
        ' The backup is taken after the name is set, so the newest backup holds "Press 9".
        Base.SystemSettings.CreateBackupIni()
        Dim broken As String = Path.Combine(P.Folder.FullName, "System", "Broken.ini")
        ' A separate broken file is used, so the real ini stays readable for the other tests.
        File.WriteAllText(broken, "<telroZo><SystemSettings")

        Base.CreateMasterClearSystemSettings(broken)
        Assert.Equal(eLoadIniStatus.Backup_Restored, Base.MasterClearSystemSettings.LoadIniStatus)
        Assert.Equal("Press 9", Base.MasterClearSystemSettings.UserMachineName)
    End Sub

    <Fact>
    Public Sub ShippedLanguageFileHasGermanAndEnglishAndAnUnknownKeyGetsItsDefault()
        Dim lang As Language = Base.Language
        Assert.Equal("Deutsch English", String.Join(" ", lang.GetLanguages().ConvertAll(Function(l) l.Name)))
        Assert.Equal("DE", lang.ShortCut)
        Assert.Equal("Warnung", lang.GetText("msgWarningTest", "Warnung"))
        ' The first call's default is kept for the unknown key, so a later, different default is
        ' not used.
        Assert.Equal("Warnung", lang.GetText("msgWarningTest", "other default"))
    End Sub

    <Fact>
    Public Sub LanguageTextIsLookedUpInTheCurrentLanguageAndAnEmptyCellFallsBack()
        Dim file As String = Path.Combine(P.Folder.FullName, "System", "LanguageTexts.txt")
        ' The shipped bytes are kept so the Finally block can restore the file for the other
        ' tests.
        Dim shipped As Byte() = IO.File.ReadAllBytes(file)
        Dim lang As Language
        Try
            ' The layout is a header row with language names, then a row of short cuts (DE, EN),
            ' then numbered key rows. The bars become tabs below.
            Dim rows As String() = {"Lfd.Nr.|Key|Deutsch|English", "XX|XX|DE|EN", "1|btnExit|Beenden|Exit",
                                    "2|labOnlyEnglish||Only English", "3|labOnlyGerman|Nur Deutsch|"}
            IO.File.WriteAllLines(file, Array.ConvertAll(rows, Function(r) r.Replace("|", vbTab)))
            ' Language is built inside the Try, before the file is restored, and it keeps
            ' answering from the test rows afterwards. So it reads the file when it is
            ' constructed.
            lang = New Language()
        Finally
            IO.File.WriteAllBytes(file, shipped)
        End Try
        ' LanguageNo 1 is the first language column, Deutsch.
        Assert.Equal(1, Base.SystemSettings.LanguageNo)
        Assert.Equal("Beenden", lang.GetText("btnExit", "x"))
        ' The empty German cell falls back to the English text.
        Assert.Equal("Only English", lang.GetText("labOnlyEnglish", "x"))
        Base.SystemSettings.LanguageNo = 2
        Try
            Assert.Equal("Exit", lang.GetText("btnExit", "x"))
            ' The reverse case: the empty English cell falls back to the German text.
            Assert.Equal("Nur Deutsch", lang.GetText("labOnlyGerman", "x"))
            Assert.Equal("EN", lang.ShortCut)
        Finally
            Base.SystemSettings.LanguageNo = 1
        End Try
    End Sub

End Class
