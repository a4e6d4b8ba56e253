Imports Sellator
Imports Xunit

''' <summary>
''' Joins the shared collection, so the one started program and its guard are used, and this test
''' runs one after the others.
''' </summary>
<Collection("TelroZo")>
Public Class StartTests
    Private ReadOnly Fx As TelroZoFixture

    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
    End Sub

    <Fact>
    Public Sub TheMainWindowShowsTheActiveToolsZones()
        Dim tool As Tool = Base.Tools.ActiveTool
        Assert.Equal("Default", tool.Name)
        Assert.Equal(Base.SystemSettings.DeviceZoneCount, tool.Zones.Count)
        Assert.True(Fx.Main.Visible)
        ' The fixture copies only OEM.DLL and System, so start-up itself must have written the
        ' default tool file.
        Assert.True(IO.File.Exists(IO.Path.Combine(Fx.Folder.FullName, "Tools", "Default.FTF")))
    End Sub
End Class
