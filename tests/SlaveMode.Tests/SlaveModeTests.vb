Imports System.IO
Imports System.Threading
Imports FS.NetDCU
Imports Sellator
Imports Xunit

' Every test starts its own SellatorBase (clsMain.Base is one per process), so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SlaveModeTests

    ' A TelroZo program folder in a temp folder: OEM.DLL beside it and the shipped System data, started as master.
    Private Shared Function StartMaster(ByRef folder As DirectoryInfo) As SellatorBase
        Dim bin As String = Path.GetDirectoryName(GetType(SlaveModeTests).Assembly.Location)
        folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SlaveMode.Tests." & Guid.NewGuid().ToString("N")))
        File.Copy(Path.Combine(bin, "OEM.DLL"), Path.Combine(folder.FullName, "OEM.DLL"))
        Directory.CreateDirectory(Path.Combine(folder.FullName, "System"))
        For Each f As String In Directory.GetFiles(Path.Combine(bin, "System"))
            File.Copy(f, Path.Combine(folder.FullName, "System", Path.GetFileName(f)))
        Next
        Return New SellatorBase(folder, SellatorBase.ePlattformType.WindowsCE, False)
    End Function

    ' The UI thread's message loop (the discovery's and the pairing's 1 s timers, the form's Invoke) until done.
    Private Shared Function Pump(ByVal done As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Date.Now < until
            If done() Then Return True
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return False
    End Function

    <Fact>
    Public Sub DiscoveryListsAnotherPanelWithItsZonesSerialAndFeatures()
        Dim folder As DirectoryInfo = Nothing
        Dim master As SellatorBase = StartMaster(folder)
        ' Broadcasts sent on this machine come from its own address, which discovery drops as its own: the other
        ' panel's record comes from 127.0.0.2, to a discovery on a port of its own (port 2600 is shared by others).
        Dim discovery As New UDPDiscovery(26017)
        discovery.StartServer()
        Dim slave As New DiscoveryData() With {.Identifier = "Sellator Discovery Request", .ZoneCount = 12, .SerialNumber = "SN-SLAVE",
                                               .SelectedFeatures = DiscoveryData.Features.SlaveSearching Or DiscoveryData.Features.SellatorGerät}
        Try
            Using peer As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.2"), 0))
                Dim bytes As Byte() = slave.ToSendBytes()
                peer.Send(bytes, bytes.Length, "127.0.0.1", 26017)
            End Using
            Dim found As DiscoveryData = Nothing
            Assert.True(Pump(Function()
                                 found = discovery.Discoverd.Find(Function(d) d.IpAddress = "127.0.0.2")
                                 Return found IsNot Nothing
                             End Function, 5))
            Assert.Equal(12, found.ZoneCount)
            Assert.Equal("SN-SLAVE", found.SerialNumber)
            ' The master's slave search looks for this bit (SlaveSearching, 32).
            Assert.Equal(32UL, found.SelectedFeatures And 32UL)
        Finally
            discovery.stopRunning()
            master.UdpDiscovery.stopRunning()
            folder.Delete(True)
        End Try
    End Sub

    <Fact>
    Public Sub ToolClientListsLoadsAndCopiesToolsOnTheToolServer()
        Dim folder As DirectoryInfo = Nothing
        Dim master As SellatorBase = StartMaster(folder)
        master.SystemSettings.ToolServerIP = "127.0.0.1"
        Dim serverFolder As String = Path.Combine(folder.FullName, "Server")
        Dim server As New ToolServer.Server(serverFolder, "127.0.0.1")
        server.Start()
        ' As TelroZo's frmWaitFor: a positive wait time holds the caller until the client tells it is done (0),
        ' seen on a 100 ms poll.
        Dim done As Boolean
        AddHandler master.ToolClient.ToolClientEvent, Sub(wait As Integer)
                                                         If wait <= 0 Then done = True : Return
                                                         Pump(Function() done, wait \ 1000)
                                                         done = False
                                                         Thread.Sleep(100)
                                                     End Sub
        Try
            Dim local As String = Path.Combine(folder.FullName, "Tools")
            Dim factory As String = Path.Combine(folder.FullName, "System", "FactoryDefaultTool.FTF")
            File.Copy(factory, Path.Combine(serverFolder, "Mould 7.FTF"))
            File.Copy(factory, Path.Combine(local, "Mould 8.FTF"))

            Dim onServer As ToolFileItems = master.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlServer)
            Assert.Equal({"Mould 7.FTF"}, onServer.ConvertAll(Function(t) t.Filename).ToArray())

            Assert.True(onServer(0).CopyTo(SellatorBase.eToolLocation.tlLocal, False))
            Assert.Equal(File.ReadAllBytes(Path.Combine(serverFolder, "Mould 7.FTF")), File.ReadAllBytes(Path.Combine(local, "Mould 7.FTF")))
            ' Loaded over a longer file, it leaves nothing of that file behind.
            Dim longer As String = Path.Combine(folder.FullName, "Longer.FTF")
            File.WriteAllBytes(longer, New Byte(999) {})
            Assert.True(CBool(GetType(ToolClient).GetMethod("GetToolFromServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(master.ToolClient, {"Mould 7.FTF", longer})))
            Assert.Equal(File.ReadAllBytes(Path.Combine(serverFolder, "Mould 7.FTF")), File.ReadAllBytes(longer))

            Dim item As ToolFileItem = master.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlLocal).Find(Function(t) t.Filename = "Mould 8.FTF")
            Assert.True(item.CopyTo(SellatorBase.eToolLocation.tlServer, False))
            Assert.Equal(File.ReadAllBytes(factory), File.ReadAllBytes(Path.Combine(serverFolder, "Mould 8.FTF")))
            ' A tool gone from the server since the list was read does not load.
            File.Delete(Path.Combine(serverFolder, "Mould 7.FTF"))
            Assert.False(onServer(0).CopyTo(SellatorBase.eToolLocation.tlLocal, False))
            ' A file as a frame: the header of its size, then its bytes.
            Assert.Equal(ToolClient.GetCommandBytes(ToolClient.NetworkCommand.FileSend, CInt(New FileInfo(factory).Length)).Concat(File.ReadAllBytes(factory)).ToArray(),
                         ToolClient.GetFileBytes(ToolClient.NetworkCommand.FileSend, factory))

            ' A server that announces a list and closes before sending it: the client gives up at once.
            server.Stop()
            Dim cut As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, ToolServer.Server.Port)
            cut.Start()
            Threading.Tasks.Task.Run(Sub()
                                         Using c As Net.Sockets.TcpClient = cut.AcceptTcpClient()
                                             Dim request(7) As Byte
                                             c.GetStream().Read(request, 0, 8)
                                             c.GetStream().Write(ToolClient.GetCommandBytes(ToolClient.NetworkCommand.FileListResonse, 100), 0, 8)
                                         End Using
                                     End Sub)
            Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            Assert.Empty(master.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlServer))
            Assert.InRange(watch.Elapsed.TotalSeconds, 0, 10)
            cut.Stop()
        Finally
            server.Stop()
            master.UdpDiscovery.stopRunning()
            folder.Delete(True)
        End Try
    End Sub

    <Fact>
    Public Sub SlaveTakesAMasterAgainAfterOneDroppedInTheMiddleOfAFrame()
        Dim slave As New NetworkPairing(8)
        slave.StartSlave()
        Thread.Sleep(500)
        Try
            Using first As New Net.Sockets.TcpClient("127.0.0.1", 2601)
                first.GetStream().WriteByte(4)
                Assert.Equal(8, first.GetStream().ReadByte())
                first.GetStream().Write(New Byte() {30, 1, 2, 3}, 0, 4) ' 3 bytes of a 30-byte frame
            End Using
            Using second As New Net.Sockets.TcpClient("127.0.0.1", 2601) With {.ReceiveTimeout = 5000}
                second.GetStream().WriteByte(4)
                Assert.Equal(8, second.GetStream().ReadByte())
            End Using
        Finally
            slave.StopAll()
        End Try
    End Sub

    <Fact>
    Public Sub SlaveWaitsForTheMasterForwardsItsCanFramesAndShowsTheLostConnection()
        Dim form As New SlaveMode.frmSlaveMain()
        form.Show() ' Load: SellatorBase as slave, NetworkPairing.StartSlave on TCP 2601
        Try
            Assert.Contains("Waiting for connection", form.labRemoteInfo.Text)
            Dim slaveZones As Integer = clsMain.Base.SystemSettings.DeviceZoneCount

            ' The master panel's discovery record, from 127.0.0.1 (the loopback broadcast reaches every listener on 2600).
            Dim record As New DiscoveryData() With {.Identifier = "Sellator Discovery Request", .Name = "Master", .ZoneCount = 8, .SerialNumber = "SN-MASTER",
                                                    .SelectedFeatures = DiscoveryData.Features.SellatorGerät Or DiscoveryData.Features.Master}
            Using peer As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0)) With {.EnableBroadcast = True}
                peer.Send(record.ToSendBytes(), record.ToSendBytes().Length, "127.255.255.255", 2600)
            End Using
            Assert.True(Pump(Function() clsMain.Base.UdpDiscovery.Discoverd.Exists(Function(d) d.IpAddress = "127.0.0.1"), 5))

            ' TelroZo's side: New DRV_TR4_CB1(SystemSettings.SlaveIp) keeps the slave's address, TR4CB1Driver.Init makes
            ' the pairing with all zones and starts it as master.
            Dim drv As New DRV_TR4_CB1("127.0.0.1")
            Dim master As New NetworkPairing(8 + slaveZones)
            master.StartMaster()
            Assert.True(Pump(Function() master.isConnected, 5))
            Assert.Equal(slaveZones, master.RemoteZoneCount)

            ' Board 3 of the master is board 1 behind the slave: a read request goes there and its answer comes back.
            CanPort.SetValue(1, &H2005, 3, 231)
            Assert.Equal(0, master.WriteTransmitData(CanPort.CanTransmitFormat.eSTANDART, &H603UI, 0, New Byte() {&H40, &H5, &H20, 3, 0, 0, 0, 0}))
            Dim ev As CanPort.CanEvent = Nothing
            Assert.True(Pump(Function() master.ReadEventData(ev) = 0, 5))
            Assert.Equal(&H583UI, ev.data.id)
            Assert.Equal(New Byte() {&H43, &H5, &H20, 3, 231, 0, 0, 0}, ev.data.msg)

            ' Connected: the slave shows the master's data, hides Exit and advertises itself as paired.
            Assert.Equal("Status:" & vbTab & vbTab & "Connected" & vbNewLine & "Device:" & vbTab & vbTab & "Master" & vbNewLine &
                         "Ip address:" & vbTab & "127.0.0.1" & vbNewLine & "Zones:" & vbTab & vbTab & "8" & vbNewLine &
                         "Serialnumber:" & vbTab & "SN-MASTER" & vbNewLine, form.labRemoteInfo.Text)
            Assert.False(form.Button2.Visible)
            Assert.Equal(DiscoveryData.Features.Slave, clsMain.Base.UdpDiscovery.MyFeatures And (DiscoveryData.Features.Slave Or DiscoveryData.Features.SlaveSearching))

            ' Both ends ping each other, so a link with nothing to send for more than 10 s stays up.
            Assert.False(Pump(Function() form.Panel1.Visible OrElse Not master.isConnected, 11))

            ' The master ends: the slave's ping finds the link gone and the slave shows the lost connection.
            master.StopAll()
            Assert.False(form.Panel1.Visible)
            Assert.True(Pump(Function() form.Panel1.Visible, 15))
        Finally
            form.Close()
        End Try
    End Sub
End Class
