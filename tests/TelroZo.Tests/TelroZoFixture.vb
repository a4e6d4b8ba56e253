Imports System.IO
Imports System.Threading
Imports Sellator
Imports Xunit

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
    ' 003 and 004 both hold a Public Sellator.clsMain; 003's is a Module, so its members are used unqualified here.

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
        Base.UdpDiscovery.stopRunning()
    End Sub
End Class

<CollectionDefinition("TelroZo")>
Public Class TelroZoCollection
    Implements ICollectionFixture(Of TelroZoFixture)
End Class
