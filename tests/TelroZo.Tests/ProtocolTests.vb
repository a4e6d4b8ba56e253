Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading.Tasks
Imports Sellator
Imports Xunit

''' <summary>
''' The machine protocols as TelroZo runs them: HandleActivProtocol picks the protocol from the settings, the
''' protocol hands each request to frmMain, which passes it to SellatorModbus, FANUC, Elotech, Engel or Arburg.
''' Over TCP the test is the machine (or the machine behind the Moxa gateway) on 127.0.0.1; the serial ones are
''' fed the bytes their port would have delivered.
''' </summary>
<Collection("TelroZo")>
Public Class ProtocolTests
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly Fx As TelroZoFixture

    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
    End Sub

#Region "Helpers"
    Private Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        Dim p As PropertyInfo = t.GetProperty(name, Any)
        If p IsNot Nothing Then Return p.GetValue(target)
        Return t.GetField(name, Any).GetValue(target)
    End Function

    Private Shared Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, Any).Invoke(target, args)
    End Function

    ''' <summary>Picks the Ethernet protocol as the system settings do, and returns it.</summary>
    Private Function StartEthernet(ByVal index As Integer, ByVal settings As String) As IProtocol
        Base.SystemSettings.ProtocolEthernet = index
        Base.SystemSettings.ProtocolSettingsEthernet = settings
        CallPrivate(Fx.Main, "HandleActivProtocol")
        Return CType(Member(Fx.Main, "m_ClientProtocolEthernet"), IProtocol)
    End Function

    Private Sub StopProtocolsAndZones()
        Base.SystemSettings.ProtocolEthernet = 0
        CallPrivate(Fx.Main, "HandleActivProtocol")
        If Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then Fx.Main.HandleActions(Fx.Main.btnZoneStart, Nothing)
    End Sub

    ''' <summary>The peer talks on its own thread while the UI thread runs, since each request is Invoked onto it.</summary>
    Private Shared Function Converse(Of T)(ByVal peer As Func(Of T)) As T
        Dim job As Task(Of T) = Task.Run(peer)
        Assert.True(TelroZoFixture.Pump(Function() job.IsCompleted, 60), "the peer did not finish")
        Return job.Result
    End Function

    Private Shared Function Exchange(ByVal client As TcpClient, ByVal frame As Byte()) As Byte()
        client.GetStream().Write(frame, 0, frame.Length)
        Dim buffer(1023) As Byte
        Dim n As Integer = client.GetStream().Read(buffer, 0, buffer.Length)
        Return buffer.Take(n).ToArray()
    End Function

    Private Shared Function Connect(ByVal port As Integer) As TcpClient
        For i As Integer = 1 To 50
            Try
                Return New TcpClient("127.0.0.1", port) With {.ReceiveTimeout = 20000}
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Return New TcpClient("127.0.0.1", port)
    End Function

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>A Modbus TCP frame: read (3) a count of registers, write one (6) or several (16).</summary>
    Private Shared Function Mb(ByVal unit As Integer, ByVal fc As Integer, ByVal reg As Integer, ParamArray values As Integer()) As Byte()
        Dim pdu As New List(Of Byte) From {CByte(unit), CByte(fc), CByte(reg \ 256), CByte(reg Mod 256)}
        If fc = 16 Then
            pdu.AddRange({0, CByte(values.Length), CByte(values.Length * 2)})
        End If
        For Each v As Integer In values
            pdu.AddRange({CByte(v \ 256), CByte(v Mod 256)})
        Next
        Return New Byte() {0, 1, 0, 0, 0, CByte(pdu.Count)}.Concat(pdu).ToArray()
    End Function

    Private Shared Function Word(ByVal reply As Byte(), ByVal offset As Integer) As Integer
        Return reply(offset) * 256 + reply(offset + 1)
    End Function

    ''' <summary>The Moxa gateway's address comes from System\Moxa.def; here it is the test on a free port.</summary>
    Private Function MoxaOnLoopback() As TcpListener
        Dim moxa As New TcpListener(IPAddress.Loopback, 0)
        moxa.Start()
        File.WriteAllText(Path.Combine(Fx.Folder.FullName, "System", "Moxa.def"), "IPADDRESS=127.0.0.1" & vbCrLf & "PORT=" & CType(moxa.LocalEndpoint, IPEndPoint).Port & vbCrLf)
        Base.SystemSettings.LoadMoxaSettings()
        Return moxa
    End Function

    ''' <summary>Answers the next modal frmMessageBox through its own button handler.</summary>
    Private Shared Sub AnswerMessageBox(ByVal buttonHandler As String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box As Form = Application.OpenForms.OfType(Of frmMessageBox)().FirstOrDefault(Function(f) f.Visible)
                               If box Is Nothing Then Return
                               t.Stop()
                               CallPrivate(box, buttonHandler, box, EventArgs.Empty)
                           End Sub
        t.Start()
    End Sub

    Private Sub BackToDefaultTool()
        Base.Tools.ActiveTool = Base.Tools.GetLocalToolByFilename(Base.Tools.DeviceDefaultToolFileName)
        Fx.Main.HandleToolSwitch()
    End Sub
#End Region

    <Fact>
    Public Sub ModbusTcpReadsWritesSwitchesBoostsAndTransfersAndSelectsToolsByFtp()
        ' zone 1 reads 215 degrees on its heater board
        FS.NetDCU.CanPort.SetValue(1, &H2005, 1, 215)
        Assert.True(TelroZoFixture.Pump(Function() Base.Tools.ActiveTool.Zones(0).TempActualValue = 215, 10))

        ' The FTP server of the tool transfer, with tool 7 in its start directory.
        Dim ftpRoot As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Fx.Folder.FullName, "ftproot"))
        Dim ftpTools As DirectoryInfo = ftpRoot.CreateSubdirectory("tools")
        File.WriteAllText(Path.Combine(ftpTools.FullName, "7.FTF"), File.ReadAllText(Path.Combine(Fx.Folder.FullName, "Tools", "Default.FTF")).Replace("<Tool Name=""Default""", "<Tool Name=""7"""))
        Dim ftpPort As Integer = FreePort()
        Dim ftp As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & ftpPort & " -w -d " & ftpRoot.FullName & " -u panel -P secret") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' The protocol keeps transferred tools in Tools beside its assembly: the program folder on the panel.
        Dim protocolTools As String = Path.Combine(Path.GetDirectoryName(GetType(ProtocolModbus).Assembly.Location), "Tools")
        Directory.CreateDirectory(protocolTools)
        File.Delete(Path.Combine(protocolTools, "7.FTF"))
        Try
            Connect(ftpPort).Close()
            File.WriteAllText(Path.Combine(Fx.Folder.FullName, "System", "ModBusFTP.def"), "SERVERNAME=127.0.0.1:" & ftpPort & vbCrLf & "USERNAME=panel" & vbCrLf & "USERPASSWORD=secret" & vbCrLf & "STARTDIRECTORY=tools" & vbCrLf)
            Base.SystemSettings.LoadModbusFTPSettings()
            Assert.IsType(Of ProtocolModbus)(StartEthernet(2, "FTP-Settings"))

            Dim setPoint As Double, zone2On As Boolean = True, toolAfterSelect As String = Nothing
            Dim r As List(Of Byte()) = Converse(
                Function()
                    Dim replies As New List(Of Byte())
                    Using c As TcpClient = Connect(502)
                        replies.Add(Exchange(c, Mb(1, 3, 1, 1)))      ' 0: actual temperature of zone 1
                        replies.Add(Exchange(c, Mb(1, 6, 2, 2310)))   ' 1: setpoint of zone 1 := 231.0
                        replies.Add(Exchange(c, Mb(2, 6, 8, 0)))      ' 2: zone 2 off
                        setPoint = Base.Tools.ActiveTool.Zones(0).TempSetPoint
                        zone2On = Base.Tools.ActiveTool.Zones(1).isActiv
                        replies.Add(Exchange(c, Mb(0, 6, 204, 1)))    ' 3: zones on
                        replies.Add(Exchange(c, Mb(0, 6, 212, 1)))    ' 4: boost on, once the zones reach the boost setpoint
                        For i As Integer = 1 To 50
                            If Base.SystemState.BoostInProcess Then Exit For
                            Threading.Thread.Sleep(100)
                        Next
                        replies.Add(Exchange(c, Mb(0, 3, 212, 1)))    ' 5: boost state
                        replies.Add(Exchange(c, Mb(0, 6, 204, 0)))    ' 6: zones off
                        replies.Add(Exchange(c, Mb(0, 6, 203, 7)))    ' 7: tool 7 from the FTP server
                        File.Copy(Path.Combine(protocolTools, "7.FTF"), Path.Combine(Fx.Folder.FullName, "Tools", "7.FTF"), True)
                        File.Delete(Path.Combine(ftpTools.FullName, "7.FTF"))
                        replies.Add(Exchange(c, Mb(0, 16, 208, 7)))   ' 8: select tool 7
                        toolAfterSelect = Base.Tools.ActiveTool.Name
                        replies.Add(Exchange(c, Mb(0, 3, 203, 1)))    ' 9: the active tool to the FTP server
                    End Using
                    Return replies
                End Function)

            Assert.Equal(2150, Word(r(0), 9))
            Assert.Equal(231.0, setPoint)
            Assert.Equal(New Byte() {6, 0, 2, 9, 6}, r(1).Skip(7).ToArray())
            Assert.False(zone2On)
            Assert.Equal(1, Word(r(5), 9))
            Assert.Equal(SellatorBase.eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)
            Assert.Equal(6, r(7)(7))
            Assert.Equal("7", toolAfterSelect)
            Assert.Equal(7, Word(r(9), 9))
            Assert.True(File.Exists(Path.Combine(ftpTools.FullName, "7.FTF")))
        Finally
            StopProtocolsAndZones()
            ftp.Kill()
            BackToDefaultTool()
        End Try
    End Sub

    <Fact>
    Public Sub FanucTcpStartsTheZonesAtFirstContactAndAnswersActualAndSetTemperatureInTenthsWithItsCrc()
        Dim port As Integer = FreePort()
        Assert.IsType(Of ProtocolFanuc)(StartEthernet(1, port.ToString))
        Try
            Base.Tools.ActiveTool.Zones(2).TempSetPoint = 200
            FS.NetDCU.CanPort.SetValue(1, &H2005, 3, 187)
            Assert.True(TelroZoFixture.Pump(Function() Base.Tools.ActiveTool.Zones(2).TempActualValue = 187, 5))
            Dim r As List(Of Byte()) = Converse(
                Function()
                    Using c As TcpClient = Connect(port)
                        ' zone 3: read the actual temperature and the setpoint (registers 1 and 2), then write 235.0
                        ' to the setpoint; CRC low byte first
                        Return New List(Of Byte()) From {Exchange(c, {3, 3, 0, 1, 0, 2, &H94, &H29}),
                                                         Exchange(c, {3, 6, 0, 2, 9, &H2E, &HAF, &HA4})}
                    End Using
                End Function)
            Assert.Equal(New Byte() {3, 3, 4, 7, &H4E, 7, &HD0}, r(0).Take(7).ToArray())
            Assert.Equal(New Byte() {3, 6, 0, 2, 9, &H2E, &HAF, &HA4}, r(1))
            Assert.Equal(235.0, Base.Tools.ActiveTool.Zones(2).TempSetPoint)
            Assert.Equal(SellatorBase.eOperationMode.RegulationZonesOn, Base.SystemState.OperationMode)
        Finally
            StopProtocolsAndZones()
        End Try
    End Sub

    <Fact>
    Public Sub EloTechThroughTheMoxaWritesASetpointAndRefusesOneOutOfRange()
        Dim moxa As TcpListener = MoxaOnLoopback()
        Try
            Assert.IsType(Of ProtocolEloTech)(StartEthernet(3, "Moxa-Settings"))
            Dim r As List(Of String) = Converse(
                Function()
                    Using c As TcpClient = moxa.AcceptTcpClient()
                        c.ReceiveTimeout = 20000
                        ' device 1, zone 4: write setpoint 1 (parameter 21h) permanently, 230 = 00E6 * 10^0; then 65535
                        Return New List(Of String) From {Encoding.ASCII.GetString(Exchange(c, Encoding.ASCII.GetBytes(vbLf & "0104212100E600D3" & vbCr))),
                                                         Encoding.ASCII.GetString(Exchange(c, Encoding.ASCII.GetBytes(vbLf & "01042121FFFF00BB" & vbCr)))}
                    End Using
                End Function)
            Assert.Equal(vbLf & "01042100DA" & vbCr, r(0))
            Assert.Equal(230.0, Base.Tools.ActiveTool.Zones(3).TempSetPoint)
            Assert.Equal(vbLf & "01042104D6" & vbCr, r(1))
        Finally
            StopProtocolsAndZones()
            moxa.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EngelThroughTheMoxaSetsTheSetpointAndAnswersWithTheActualTemperature()
        FS.NetDCU.CanPort.SetValue(1, &H2005, 2, 180)
        Assert.True(TelroZoFixture.Pump(Function() Base.Tools.ActiveTool.Zones(1).TempActualValue = 180, 10))
        Dim moxa As TcpListener = MoxaOnLoopback()
        Try
            Assert.IsType(Of ProtocolEngelTCP)(StartEthernet(4, "Moxa-Settings"))
            ' zone 2 (176 + 2), length 00E, setpoint 245.0, command "r" (reset: closed loop), reaction " "
            Dim frame As Byte() = {178, Asc("0"), Asc("0"), Asc("E"), Asc(" "), Asc("2"), Asc("4"), Asc("5"), Asc("0"), Asc("0"), Asc("r"), Asc(" "), 0, 0}
            Dim sum As Integer = frame.Take(12).Sum(Function(b) CInt(b)) Mod 256
            frame(12) = CByte(sum \ 16 + 48)
            frame(13) = CByte(sum Mod 16 + 48)
            Dim reply As Byte() = Converse(
                Function()
                    Using c As TcpClient = moxa.AcceptTcpClient()
                        c.ReceiveTimeout = 20000
                        Return Exchange(c, frame)
                    End Using
                End Function)
            Assert.Equal(245.0, Base.Tools.ActiveTool.Zones(1).TempSetPoint)
            Assert.True(Base.Tools.ActiveTool.Zones(1).isActiv)
            Assert.Equal("2013A1800", Encoding.ASCII.GetString(reply, 0, 9))
            Assert.Equal(Asc("r"), CInt(reply(16)))
        Finally
            StopProtocolsAndZones()
            moxa.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ArburgOverItsSerialLineSetsTheSetpointsOfTheZonesItCarries()
        ' ARBURG is serial protocol 3; its port (COM2) is not there, so the test hands it the bytes the port would have read.
        Dim prot As IProtocol = New Protocols(Base).GetSerialProtocolByIndex(3)
        Assert.IsType(Of ProtocolARBURG)(prot)
        Fx.Main.GetType().GetProperty("m_ClientProtocolSerial", Any).SetValue(Fx.Main, prot)
        Try
            prot.Init(1, Base.SystemSettings.DeviceZoneCount, "COM2", "4800,8,E,1,A1", 1)
            ' device 1 (176 + 1), length 011h, command A, zone 1 "2200" r (setpoint), zone 2 "2250" r; checksum
            Dim frame As New List(Of Byte) From {177, Asc("0"), Asc("1"), Asc("1"), Asc("A")}
            frame.AddRange(Encoding.ASCII.GetBytes("2200r2250r"))
            Dim hex As String = Right("00" & Conversion.Hex(frame.Sum(Function(b) CInt(b))), 2)
            frame.AddRange(hex.Select(Function(ch) CByte(If(ch >= "A"c, Asc(ch) - 7, Asc(ch)))))
            prot.GetType().GetField("m_Buffer", Any).SetValue(prot, frame.ToArray())
            ' The answer is built from the zones, then written to the port, which is missing here.
            Assert.Throws(Of TargetInvocationException)(Sub() CallPrivate(prot, "MainProcess"))
            Assert.Equal(220.0, Base.Tools.ActiveTool.Zones(0).TempSetPoint)
            Assert.Equal(225.0, Base.Tools.ActiveTool.Zones(1).TempSetPoint)
            Assert.True(Base.Tools.ActiveTool.Zones(1).isActiv)
        Finally
            Fx.Main.GetType().GetProperty("m_ClientProtocolSerial", Any).SetValue(Fx.Main, Nothing)
            prot.Close()
            StopProtocolsAndZones()
        End Try
    End Sub

    <Fact>
    Public Sub SerialOpcUaAnswersAReadAndTakesAWholeZoneName()
        FS.NetDCU.CanPort.SetValue(1, &H2005, 1, 215)
        Assert.True(TelroZoFixture.Pump(Function() Base.Tools.ActiveTool.Zones(0).TempActualValue = 215, 10))
        ' This machine has no COM2: the port does not open, and the program says so.
        Dim shown As String = Nothing
        Dim prot As IProtocol
        Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(f)
                                                     shown = f.labMessage.Text
                                                     TelroZoFixture.Press(f.btnOK)
                                                 End Sub)
            prot = StartEthernet(5, "")
        End Using
        Assert.Equal("Fail to INIT Ethernet protocol", shown)
        Assert.IsType(Of ProtocolSerielOPCUAModbus)(prot)
        Dim machine As String = Base.SystemSettings.UserMachineName
        Dim mapping As UInteger = Base.SystemSettings.DeviceMappingNumber
        Try
            ' What the serial line (COM2, 115200 8E1) would carry: a read of zone 1's actual temperature, then
            ' zone 1's name "Nozzle" written to register 10101, one UTF-16 character a register, the mapping number
            ' 80000001h written to 10007 (high word first), and 51 registers read from 10006 and from 10002, each a
            ' register and then a block of 50 (the mapping number's, the machine name's).
            Dim name As Integer() = "Nozzle".Select(Function(ch) AscW(ch)).ToArray()
            Dim frames As New List(Of Byte)(Mb(1, 3, 1, 1))
            frames.AddRange(Mb(1, 16, 10101, name))
            frames.AddRange(Mb(1, 16, 10007, &H8000, 1).Concat(Mb(1, 3, 10006, 51)).Concat(Mb(1, 3, 10002, 51)))
            Base.SystemSettings.UserMachineName = "Press"
            Dim line As New MemoryStream()
            CallPrivate(Member(prot, "m_ModbusServer"), "HandleUpdateMode", frames, line)
            Dim reply As Byte() = line.ToArray()
            Assert.Equal(New Byte() {0, 1, 0, 0, 0, 5, 1, 3, 2, 8, &H66}, reply.Take(11).ToArray())
            Assert.Equal(New Byte() {0, 1, 0, 0, 0, 6, 1, 16, &H27, &H75, 0, 6}, reply.Skip(11).Take(12).ToArray())
            Assert.Equal("Nozzle", Base.Tools.ActiveTool.Zones(0).Name)
            Assert.Equal(New Byte() {0, 1, 0, 0, 0, 6, 1, 16, &H27, &H17, 0, 2}, reply.Skip(23).Take(12).ToArray())
            Assert.Equal(New Byte() {0, 0, &H80, 0, 0, 1}, reply.Skip(35 + 9).Take(6).ToArray())
            Assert.Equal(New Byte() {0, 0, 0, Asc("P")}, reply.Skip(146 + 9).Take(4).ToArray())
        Finally
            Base.SystemSettings.UserMachineName = machine
            Base.SystemSettings.DeviceMappingNumber = mapping
            Base.Tools.ActiveTool.Zones(0).Name = "Zone 1"
            StopProtocolsAndZones()
        End Try
    End Sub

    <Fact>
    Public Sub AnRfidReaderSwitchesToTheToolWithItsIdAndGivesAnUnknownIdToTheActiveTool()
        ' A tool tagged 4711 beside the default tool.
        File.WriteAllText(Path.Combine(Fx.Folder.FullName, "Tools", "Tagged.FTF"), File.ReadAllText(Path.Combine(Fx.Folder.FullName, "Tools", "Default.FTF")).Replace("<Tool Name=""Default""", "<Tool Name=""Tagged""").Replace(" RFID=""""", " RFID=""4711"""))
        Try
            ' A reader V1 line, as its port delivers it (the handler drops the last byte it reads).
            AnswerMessageBox("btnNo_Click")     ' "switch the zones on?"
            CallPrivate(Fx.Main, "RFIDDataReciveAllPlatforms", Nothing, Encoding.UTF8.GetBytes("Sellator RFID:4711" & vbCr & " "))
            Assert.Equal("Tagged", Base.Tools.ActiveTool.Name)
            Assert.Equal(SellatorBase.eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)

            BackToDefaultTool()
            ' The first part of a line asks nothing yet, the rest of it asks for its id.
            CallPrivate(Fx.Main, "RFIDDataReciveAllPlatforms", Nothing, Encoding.UTF8.GetBytes("Sellator RFID:08" & " "))
            AnswerMessageBox("btnYes_Click")    ' "take the read id for the active tool?"
            CallPrivate(Fx.Main, "RFIDDataReciveAllPlatforms", Nothing, Encoding.UTF8.GetBytes("15" & vbCr & " "))
            Assert.Equal("0815", Base.Tools.ActiveTool.RFID)

            ' A reader V2 frame after a carriage return leaves nothing of itself in the buffer.
            GetType(frmMain).GetField("m_RFIDReaderVersion", Any).SetValue(Fx.Main, 2)
            CallPrivate(Fx.Main, "RFIDDataReciveAllPlatforms", Nothing, Encoding.UTF8.GetBytes(vbCr & "FE>ID:0816#" & " "))
            Assert.Equal("", Member(Fx.Main, "m_RFID_Buffer"))
        Finally
            GetType(frmMain).GetField("m_RFIDReaderVersion", Any).SetValue(Fx.Main, 1)
            Base.Tools.ActiveTool.RFID = ""
            BackToDefaultTool()
        End Try
    End Sub
End Class
