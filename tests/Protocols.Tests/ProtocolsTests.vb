Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Sellator
Imports Xunit

Friend Module Wire
    ' Protocols lists the TCP protocols in this order; the program picks them by this index.
    Public Const FanucTcp As Integer = 1, ModbusTcp As Integer = 2, EloTechMoxa As Integer = 3

    ''' <summary>
    ''' Setting is what each protocol reads for its connection: the listening port for Fanuc TCP,
    ''' the gateway's "host,port" for the Moxa protocols, and empty for Modbus TCP. The handler is
    ''' attached before Init because the protocol starts serving once Init returns.
    ''' </summary>
    Public Function Start(Index As Integer, Setting As String, Answer As DeviceRequestAnswer) As IProtocol
        Dim Prot As IProtocol = New Sellator.Protocols().GetEthernetProtocolByIndex(Index)
        AddHandler Prot.RequestFromDevice, AddressOf Answer.OnRequest
        Assert.True(Prot.Init(1, 4, "", Setting, 1))
        Return Prot
    End Function

    ''' <summary>
    ''' Loops because one Read may return fewer bytes than asked. A Read of 0 means the other side
    ''' closed, which fails the test instead of waiting forever.
    ''' </summary>
    Public Function ReadBytes(Stream As NetworkStream, Count As Integer) As Byte()
        Dim Buffer(Count - 1) As Byte
        Dim Done As Integer = 0
        While Done < Count
            Dim n As Integer = Stream.Read(Buffer, Done, Count - Done)
            If n = 0 Then Throw New Exception("connection closed")
            Done += n
        End While
        Return Buffer
    End Function

    ' The protocols start listening on their own thread after Init returns.
    Public Function Connect(Port As Integer) As TcpClient
        ' Up to 50 tries 100 ms apart, about five seconds, while the protocol's listener comes up.
        ' The last try outside the loop lets its SocketException fail the test.
        For Try_ As Integer = 1 To 50
            Try
                Return New TcpClient("127.0.0.1", Port) With {.ReceiveTimeout = 10000}
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return New TcpClient("127.0.0.1", Port)
    End Function

    Public Function FreePort() As Integer
        ' Port 0 lets the system choose an unused port, and the listener is stopped at once so the
        ' protocol under test can bind it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function
End Module

''' <summary>Answers every zone request the way the main program does, and records it.</summary>
Public Class DeviceRequestAnswer
    Public Seen As New List(Of ZoneRequest)
    Public Answer As Action(Of ZoneRequest)
    ''' <summary>
    ''' Each zone request is marked rrNoError first. An Answer that sets only a value therefore
    ''' gives a good reply, while one that sets RequestResult, as the refused-value test does,
    ''' overrides it.
    ''' </summary>
    Public Sub OnRequest(ByRef Req As DeviceRequest)
        For Each z As ZoneRequest In Req.ZoneRequests
            Seen.Add(z)
            z.RequestResult = ZoneRequest.eRequestResult.rrNoError
            If Answer IsNot Nothing Then Answer(z)
        Next
    End Sub
End Class

''' <summary>
''' xUnit makes one of these for all tests of ModbusTcpTests, so they share one protocol and one
''' connection on port 502. Each test sets Answer.Answer before its exchanges and uses its own
''' transaction id.
''' </summary>
Public Class ModbusServerFixture
    Implements IDisposable
    Public ReadOnly Answer As New DeviceRequestAnswer
    Public ReadOnly Prot As IProtocol
    Private ReadOnly Client As TcpClient

    Public Sub New()
        ' ProtocolModbus always listens on the Modbus TCP port 502.
        Prot = Start(ModbusTcp, "", Answer)
        Client = Connect(502)
    End Sub

    Public Function Exchange(ParamArray Frame As Byte()) As Byte()
        Answer.Seen.Clear()
        Client.GetStream().Write(Frame, 0, Frame.Length)
        ' A Modbus TCP reply starts with a 6-byte header whose last two bytes give, high byte
        ' first, the count of bytes after it. For the read of two registers that is 0, 7: unit,
        ' function, byte count and four data bytes.
        Dim Head As Byte() = ReadBytes(Client.GetStream(), 6)
        Return Head.Concat(ReadBytes(Client.GetStream(), Head(4) * 256 + Head(5))).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
        Prot.Close()
    End Sub
End Class

Public Class ModbusTcpTests
    Implements IClassFixture(Of ModbusServerFixture)
    Private ReadOnly F As ModbusServerFixture

    Public Sub New(Fixture As ModbusServerFixture)
        F = Fixture
    End Sub

    <Fact>
    Public Sub ReadHoldingRegistersAnswersZoneValuesInTenths()
        F.Answer.Answer = Sub(z) z.Value = If(z.ParameterTyp = ZoneRequest.eParameterTyp.ptModbusTCPZoneTempActual, 230.5, 240)
        ' unit 1 = zone 1, registers 1 (actual temperature) and 2 (setpoint)
        Dim Reply = F.Exchange(0, 7, 0, 0, 0, 6, 1, 3, 0, 1, 0, 2)
        ' 09 01h is 2305, 230.5 in tenths, and 09 60h is 2400, that is 240. Each of the two
        ' registers raised its own rtSendParameter request, the second for zone 1.
        Assert.Equal(New Byte() {0, 7, 0, 0, 0, 7, 1, 3, 4, &H9, &H1, &H9, &H60}, Reply)
        Assert.Equal(2, F.Answer.Seen.Count)
        Assert.All(F.Answer.Seen, Sub(z) Assert.Equal(ZoneRequest.eRequestTyp.rtSendParameter, z.RequestTyp))
        Assert.Equal(1, F.Answer.Seen(1).ZoneNo)
    End Sub

    <Fact>
    Public Sub WriteSingleRegisterIsPassedOnAndARefusedValueAnswersException3()
        F.Answer.Answer = Nothing
        ' setpoint of zone 1 := 245.0
        Dim Reply = F.Exchange(0, 8, 0, 0, 0, 6, 1, 6, 0, 2, &H9, &H92)
        ' A successful write single register is answered with the request itself. 09 92h is 2450,
        ' so the value passed on is 245.0.
        Assert.Equal(New Byte() {0, 8, 0, 0, 0, 6, 1, 6, 0, 2, &H9, &H92}, Reply)
        Dim z0 = Assert.Single(F.Answer.Seen)
        Assert.Equal(ZoneRequest.eParameterTyp.ptModbusTCPZoneTempSetPoint, z0.ParameterTyp)
        Assert.Equal(ZoneRequest.eRequestTyp.rtWriteParameterPermanent, z0.RequestTyp)
        Assert.Equal(245.0, z0.Value)

        F.Answer.Answer = Sub(z) z.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
        ' With rrOutOfRange the reply is an exception: function 6 with its high bit set (86h),
        ' exception code 3, and a length of 3 for unit, function and code.
        Reply = F.Exchange(0, 9, 0, 0, 0, 6, 1, 6, 0, 2, &HFF, &HFF)
        Assert.Equal(New Byte() {0, 9, 0, 0, 0, 3, 1, &H86, 3}, Reply)
    End Sub

    <Fact>
    Public Sub MappingNumberAndTextAreWrittenAndReadAtTheirOwnRegisters()
        F.Answer.Answer = Nothing
        ' mapping number (10007) := 80000001h, high word first
        Dim Reply = F.Exchange(0, 10, 0, 0, 0, 11, 1, 16, &H27, &H17, 0, 2, 4, &H80, 0, 0, 1)
        Assert.Equal(New Byte() {0, 10, 0, 0, 0, 6, 1, 16, &H27, &H17, 0, 2}, Reply)
        ' The write was function 16 at 2717h (10007) for 2 registers and 4 data bytes. Its length
        ' of 11 counts unit, function, address, count, byte count and the 4 bytes, and the reply
        ' echoes address and count.
        Assert.Equal(&H80000001UI, Assert.Single(F.Answer.Seen).UInt32Value)

        ' 51 registers from 10006: the machine time (0), then the mapping number's block of 50
        F.Answer.Answer = Sub(z) z.UInt32Value = &H80000001UI
        Reply = F.Exchange(0, 11, 0, 0, 0, 6, 1, 3, &H27, &H16, 0, 51)
        ' Skipping 9 bytes passes the header, unit, function and byte count. Register 10006 is 0,
        ' 10007 and 10008 hold 8000h and 0001h, and 10009 is 0.
        Assert.Equal(New Byte() {0, 0, &H80, 0, 0, 1, 0, 0}, Reply.Skip(9).Take(8).ToArray())
        ' 51 registers from 10002: the model (0), then the machine name's block of 50, one character a register
        F.Answer.Answer = Sub(z) z.StringValue = "Press"
        Reply = F.Exchange(0, 12, 0, 0, 0, 6, 1, 3, &H27, &H12, 0, 51)
        ' Register 10002 is 0, then 10003 and 10004 hold 'P' and 'r' in the low byte of each
        ' register.
        Assert.Equal(New Byte() {0, 0, 0, Asc("P"), 0, Asc("r")}, Reply.Skip(9).Take(6).ToArray())
    End Sub
End Class

Public Class FrameCheckTests

    <Fact>
    Public Sub FanucTcpAnswersOnlyAFrameWithAGoodCrcAndSignsItsReplyAndStopsAndStartsAgain()
        ' stopped and started again, as a change of the system settings does
        For Round As Integer = 1 To 5
            Dim Answer As New DeviceRequestAnswer With {.Answer = Sub(z) z.Value = 230.5}
            Dim Port As Integer = FreePort()
            Dim Prot = Start(FanucTcp, Port.ToString, Answer)
            Try
                Using Client As TcpClient = Connect(Port)
                    ' zone 2 with a wrong CRC, then zone 1 read of register 2 (setpoint) with its CRC
                    Dim Frames As Byte() = {2, 3, 0, 2, 0, 1, 0, 0, 1, 3, 0, 2, 0, 1, &H25, &HCA}
                    Client.GetStream().Write(Frames, 0, Frames.Length)
                    ' The first frame's CRC of 00 00 is wrong, so it raises no request and gets no
                    ' reply. The 7 bytes read answer zone 1: unit, function 3, 2 bytes, 2305
                    ' (230.5 in tenths), and the CRC low byte first.
                    Assert.Equal(New Byte() {1, 3, 2, &H9, &H1, &H7F, &HD4}, ReadBytes(Client.GetStream(), 7))
                End Using
                Assert.Equal(1, Assert.Single(Answer.Seen).ZoneNo)
            Finally
                Prot.Close()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub EloTechOverMoxaRefusesABadChecksumAndSumsItsAnswer()
        Dim Answer As New DeviceRequestAnswer With {.Answer = Sub(z) z.Value = 230.5}
        ' The test is the Moxa gateway the protocol connects to.
        Dim Moxa As New TcpListener(IPAddress.Loopback, 0)
        Moxa.Start()
        Dim Prot = Start(EloTechMoxa, "127.0.0.1," & CType(Moxa.LocalEndpoint, IPEndPoint).Port, Answer)
        Try
            Dim Accept = Moxa.AcceptTcpClientAsync()
            Assert.True(Accept.Wait(10000))
            Using Client As TcpClient = Accept.Result
                Client.ReceiveTimeout = 10000
                ' device 1: read parameter 10h (actual temperature) of zone 3 with a wrong checksum, then of zone 2
                Dim Frames As Byte() = Encoding.ASCII.GetBytes(vbLf & "01031010DD" & vbCr & vbLf & "01021010DD" & vbCr)
                Client.GetStream().Write(Frames, 0, Frames.Length)
                ' The checksum is 100h minus the sum of the hex pairs. 01+03+10+10 is 24h, so DC
                ' would be right and DD is refused with this 12-byte answer, whose own EA is 100h
                ' minus 01+03+10+02 (16h).
                Assert.Equal(vbLf & "01031002EA" & vbCr, Encoding.ASCII.GetString(ReadBytes(Client.GetStream(), 12)))
                ' Zone 2's frame is good: 01+02+10+10 is 23h, and 100h minus 23h is DDh. Its
                ' answer carries 0901h, 230.5 in tenths, then FF, and D4 is 100h minus 2Ch, the
                ' low byte of the sum 12Ch.
                Assert.Equal(vbLf & "010210100901FFD4" & vbCr, Encoding.ASCII.GetString(ReadBytes(Client.GetStream(), 18)))
                Assert.Equal(2, Assert.Single(Answer.Seen).ZoneNo)
                ' group 01h of zone 2: software version, device id and clamp temperature
                Frames = Encoding.ASCII.GetBytes(vbLf & "01021501E7" & vbCr)
                Client.GetStream().Write(Frames, 0, Frames.Length)
                ' The group's answer has no length given ahead, so bytes are read up to the
                ' closing carriage return (13).
                While ReadBytes(Client.GetStream(), 1)(0) <> 13
                End While
            End Using
            Dim Group1 = {ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eParameterTyp.ptElotechClampsTemp}
            ' The first seen request is zone 2's read, and the group raised three more in this
            ' order.
            Assert.Equal(Group1, Answer.Seen.Skip(1).Select(Function(z) z.ParameterTyp).ToArray())
            ' and a request for that group built from values holds them alike
            Dim Built = CType(Prot, ProtocolEloTech).ClientCreateCommand(1, 2, ELOTECHCommand.eCommandCode.cmdSendParameters, ELOTECHCommand.eGroupCode.gc01H)
            Assert.Equal(Group1, Built.Parameters.Select(Function(p) p.ParameterCode).ToArray())
        Finally
            Prot.Close()
            Moxa.Stop()
        End Try
    End Sub
    Private Shared Function EngelFrame(Zone As Integer) As Byte()
        Dim frame As Byte() = {CByte(176 + Zone), Asc("0"), Asc("0"), Asc("E"), Asc(" "), Asc("2"), Asc("4"), Asc("5"), Asc("0"), Asc("0"), Asc("r"), Asc(" "), 0, 0}
        ' The two check characters are the low byte of the sum of the first 12 bytes, each nibble
        ' plus 48. For zone 2 the sum is 772, and 772 mod 256 is 4, giving '0' and '4'.
        Dim sum As Integer = frame.Take(12).Sum(Function(b) CInt(b)) Mod 256
        frame(12) = CByte(sum \ 16 + 48)
        frame(13) = CByte(sum Mod 16 + 48)
        Return frame
    End Function

    <Fact>
    Public Sub EngelOverMoxaConnectsAgainAfterTheGatewayClosed()
        Dim Answer As New DeviceRequestAnswer
        Dim Moxa As New TcpListener(IPAddress.Loopback, 0)
        Moxa.Start()
        ' Index 4 is used directly, with the gateway's host and port as Setting, as for
        ' EloTechMoxa.
        Dim Prot = Start(4, "127.0.0.1," & CType(Moxa.LocalEndpoint, IPEndPoint).Port, Answer)
        Try
            Dim Accept = Moxa.AcceptTcpClientAsync()
            Assert.True(Accept.Wait(10000))
            Using Client As TcpClient = Accept.Result
                Client.ReceiveTimeout = 10000
                Dim Frame = EngelFrame(2)
                Client.GetStream().Write(Frame, 0, Frame.Length)
                ' Only the first of the 19 bytes read is checked: '2', the zone of the frame sent.
                Assert.Equal(Asc("2"), CInt(ReadBytes(Client.GetStream(), 19)(0)))
            End Using
            ' The client closed when the Using ended, so a second connection accepted within 10 s
            ' shows that the protocol connected again.
            Assert.True(Moxa.AcceptTcpClientAsync().Wait(10000))
        Finally
            Prot.Close()
            Moxa.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FanucTcpInitFailsOnAPortInUseAndAnswersAZoneBelowZeroAndTheFramesAfterIt()
        Dim Busy As New TcpListener(IPAddress.Any, 0)
        Busy.Start()
        Dim Refused As IProtocol = New Sellator.Protocols().GetEthernetProtocolByIndex(FanucTcp)
        ' Busy holds the port on all addresses, so the protocol cannot listen there and Init gives
        ' False. Close is still called on the refused protocol.
        Assert.False(Refused.Init(1, 4, "", CType(Busy.LocalEndpoint, IPEndPoint).Port.ToString, 1))
        Refused.Close()
        Busy.Stop()
        ' zone 2 reads below zero (-1.0, sent as FF F6), zone 1 reads 230.5
        Dim Answer As New DeviceRequestAnswer With {.Answer = Sub(z) z.Value = If(z.ZoneNo = 2, -1, 230.5)}
        Dim Port As Integer = FreePort()
        Dim Prot = Start(FanucTcp, Port.ToString, Answer)
        Try
            Using Client As TcpClient = Connect(Port)
                ' zone 2, then zone 1: read register 2 (setpoint)
                Dim Zone2 As Byte() = {2, 3, 0, 2, 0, 1, &H25, &HF9}
                Client.GetStream().Write(Zone2, 0, Zone2.Length)
                ' -1.0 is -10 in tenths, FFF6h as a signed 16-bit word. The zone 1 frame after it
                ' still gets 230.5, so the negative value does not stop later frames.
                Assert.Equal(New Byte() {2, 3, 2, &HFF, &HF6, &H3D, &HF2}, ReadBytes(Client.GetStream(), 7))
                Dim Zone1 As Byte() = {1, 3, 0, 2, 0, 1, &H25, &HCA}
                Client.GetStream().Write(Zone1, 0, Zone1.Length)
                Assert.Equal(New Byte() {1, 3, 2, &H9, &H1, &H7F, &HD4}, ReadBytes(Client.GetStream(), 7))
            End Using
        Finally
            Prot.Close()
        End Try
    End Sub
End Class
