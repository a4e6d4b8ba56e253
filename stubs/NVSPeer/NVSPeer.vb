' Stand-in for the NVS needle-valve controller, a device on the network (a Wago 750-880 or 750-890 PLC, or
' an Arduino) that DeviceBase's NVSController reaches on TCP port 7350 at the setting NVSIPAddress
' (System\TelroZo.ini). It speaks the packets exactly as NVSController sends and reads them: 80 bytes each,
' byte 0 the command (eCommandIdentifier), except the configuration, which is 4018 bytes.
'   1 connect       -> 1 (750-880), 30 (750-890) or 40 (Arduino); channel count, limit contacts, state,
'                      program version (byte 4 * 100 + byte 5)
'   2 configuration -> 2 (kept: per valve at 50 + 62 * n: active, end contacts, 20 steps of 3 bytes:
'                      value low, value high, code &H11 time (1/100 s) or &H21 way (1/10 mm), 1 none)
'   3 ready (0/255) -> 3          4 set channel (no, 0/255) -> 4 and a status packet (10)
'   6 set all       -> 10         9 ping -> 9: state (upper four bits of byte 1) and inputs (bit 3 the
'                                   emergency stop circuit, bit 2 cycle start), error type/flank and
'                                   channel, component blocks from byte 34 (state, time, way)
'  11 reset error   -> 11        12 change IP -> 12 (it keeps its address here)
'  13 restart       -> 13, then it drops the connection and loads its PLC program anew
' The PLC program is <folder>/PLC/DEFAULT.PRG; its version is the number in that file's first line (else
' the version given at the start). Like the Wago it has an FTP server (user admin, password PASSWORD): it
' starts Debian's python3-pyftpdlib on port 21 serving <folder>, where NVSController uploads a new program.
' A cycle (StartCycle, or "cycle" on standard input) runs component 0 from 0 upward (1/100 s, and
' 1/10 mm at 10 mm/s) and opens and closes the active valves at their configured steps.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Peer
    Public Const DefaultPort As Integer = 7350
    Private Const PacketSize As Integer = 80
    Private Const ConfigSize As Integer = 4018
    Private Const MaxValves As Integer = 64

    ' NVSController.eNVSState
    Private Const WaitForReady As Integer = 1
    Private Const Ready As Integer = 2
    Private Const NVSError As Integer = 3

    Private ReadOnly m_Address As String
    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Lock As New Object
    Private ReadOnly m_ChannelCount As Integer
    Private ReadOnly m_TypeCode As Byte
    Private ReadOnly m_StartVersion As Integer
    Private ReadOnly m_Folder As String
    Private ReadOnly m_Received As New List(Of String)
    Private m_Ftp As Process
    Private m_Client As TcpClient
    Private m_Version As Integer
    Private m_Config As Byte()
    Private m_Ready As Boolean
    Private m_Open(MaxValves - 1) As Boolean
    Private m_Inputs As Integer = 8
    Private m_ErrorType, m_ErrorChannel, m_ErrorFlank As Integer
    Private m_Cycle As Stopwatch

    ''' <summary>typeCode: 1 Wago 750-880, 30 Wago 750-890, 40 Arduino. folder: FTP root holding PLC/, or Nothing for no FTP server.</summary>
    Public Sub New(ByVal address As String, ByVal port As Integer, ByVal channelCount As Integer, ByVal typeCode As Byte, ByVal version As Integer, ByVal folder As String)
        m_Address = address
        m_Listener = New TcpListener(IPAddress.Parse(address), port)
        m_ChannelCount = channelCount
        m_TypeCode = typeCode
        m_StartVersion = version
        If folder IsNot Nothing Then
            m_Folder = Path.GetFullPath(folder)
            Directory.CreateDirectory(Path.Combine(m_Folder, "PLC"))
        End If
        LoadProgram()
    End Sub

    Public Sub Start()
        If m_Folder IsNot Nothing Then StartFtp()
        m_Listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
        Dim c As New Thread(AddressOf CycleLoop) With {.IsBackground = True}
        c.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
        SyncLock m_Lock
            If m_Client IsNot Nothing Then m_Client.Close()
        End SyncLock
        If m_Ftp IsNot Nothing AndAlso Not m_Ftp.HasExited Then m_Ftp.Kill()
    End Sub

    ''' <summary>What the controller was sent, one line a packet (pings left out).</summary>
    Public ReadOnly Property Received() As String()
        Get
            SyncLock m_Received
                Return m_Received.ToArray()
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Version() As Integer
        Get
            Return m_Version
        End Get
    End Property

    Public ReadOnly Property IsOpen(ByVal channelNo As Integer) As Boolean
        Get
            Return m_Open(channelNo - 1)
        End Get
    End Property

    ''' <summary>The controller's error (NVSController.eErrorCode), its channel and flank, until a reset error.</summary>
    Public Sub SetError(ByVal type As Integer, ByVal channel As Integer, ByVal flank As Integer)
        m_ErrorType = type : m_ErrorChannel = channel : m_ErrorFlank = flank
        Note("error " & type & " channel " & channel & " flank " & flank)
    End Sub

    ''' <summary>The machine's cycle start: runs only when configured, ready and without an error.</summary>
    Public Function StartCycle() As Boolean
        If State() <> Ready OrElse m_Cycle IsNot Nothing Then Return False
        m_Inputs = m_Inputs Or 4
        m_Cycle = Stopwatch.StartNew()
        Note("cycle started")
        Return True
    End Function

    Private Sub StartFtp()
        Dim info As New ProcessStartInfo("/usr/bin/python3", String.Format("-m pyftpdlib -i {0} -p 21 -u admin -P PASSWORD -w -d ""{1}""", m_Address, m_Folder))
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.RedirectStandardOutput = True
        m_Ftp = Process.Start(info)
        AddHandler m_Ftp.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Console.WriteLine("ftp: " & e.Data)
        m_Ftp.BeginErrorReadLine()
        m_Ftp.BeginOutputReadLine()
        ' until the FTP server listens
        For i As Integer = 1 To 50
            Try
                Using probe As New TcpClient(m_Address, 21)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Console.WriteLine("ftp: the FTP server (python3-pyftpdlib) did not start")
    End Sub

    Private Sub LoadProgram()
        m_Version = m_StartVersion
        If m_Folder Is Nothing Then Return
        Dim prg As String = Path.Combine(m_Folder, "PLC", "DEFAULT.PRG")
        If File.Exists(prg) Then
            Dim lines() As String = File.ReadAllLines(prg)
            Dim v As Integer
            If lines.Length > 0 AndAlso Integer.TryParse(lines(0).Trim(), v) Then m_Version = v
        End If
    End Sub

    Private Function State() As Integer
        If m_ErrorType <> 0 Then Return NVSError
        If m_Config IsNot Nothing AndAlso m_Ready Then Return Ready
        Return WaitForReady
    End Function

    Private Sub Note(ByVal text As String)
        SyncLock m_Received
            m_Received.Add(text)
        End SyncLock
        Console.WriteLine(text)
    End Sub

    Private Sub AcceptLoop()
        Try
            While True
                Dim client As TcpClient = m_Listener.AcceptTcpClient()
                SyncLock m_Lock
                    If m_Client IsNot Nothing Then m_Client.Close()
                    m_Client = client
                End SyncLock
                Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                t.Start()
            End While
        Catch ex As SocketException
            ' Stop
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Dim stream As NetworkStream = client.GetStream()
            Dim b(PacketSize - 1) As Byte
            While ReadFull(stream, b, 0, PacketSize)
                If b(0) = 2 Then
                    Dim config(ConfigSize - 1) As Byte
                    b.CopyTo(config, 0)
                    If Not ReadFull(stream, config, PacketSize, ConfigSize - PacketSize) Then Exit While
                    b = config
                End If
                If Not Handle(client, b) Then Exit While
                b = New Byte(PacketSize - 1) {}
            End While
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.WriteLine("connection ended: " & ex.Message)
        End Try
        client.Close()
    End Sub

    Private Shared Function ReadFull(ByVal stream As Stream, ByVal b() As Byte, ByVal offset As Integer, ByVal count As Integer) As Boolean
        While count > 0
            Dim n As Integer = stream.Read(b, offset, count)
            If n = 0 Then Return False
            offset += n : count -= n
        End While
        Return True
    End Function

    ''' <summary>Answers one packet; False when the connection ends (restart).</summary>
    Private Function Handle(ByVal client As TcpClient, ByVal b() As Byte) As Boolean
        Dim r(PacketSize - 1) As Byte
        r(0) = b(0)
        Select Case b(0)
            Case 1
                Note("connect")
                r(0) = m_TypeCode
                r(1) = CByte(m_ChannelCount)
                r(2) = 1
                r(3) = CByte(State())
                r(4) = CByte(m_Version \ 100)
                r(5) = CByte(m_Version Mod 100)
            Case 2
                m_Config = b
                m_Cycle = Nothing
                Note("config sensor " & (b(3) * 256 + b(4)) & " active " & ActiveValves())
            Case 3
                m_Ready = b(1) <> 0
                Note("ready " & b(1))
            Case 4
                m_Open(b(1) - 1) = b(2) <> 0
                Note("channel " & b(1) & If(b(2) <> 0, " open", " close"))
                Send(client, r(0), b(1), b(2))
                r = StatusPacket()
            Case 6
                For i As Integer = 0 To m_ChannelCount - 1
                    m_Open(i) = b(2) <> 0
                Next
                Note("all " & b(1) & If(b(2) <> 0, " open", " close"))
                r = StatusPacket()
            Case 9
                r = PingPacket()
            Case 11
                m_ErrorType = 0 : m_ErrorChannel = 0 : m_ErrorFlank = 0
                Note("reset error")
            Case 12
                Note("change ip " & New IPAddress(New Byte() {b(1), b(2), b(3), b(4)}).ToString() & " " & New IPAddress(New Byte() {b(5), b(6), b(7), b(8)}).ToString() & " " & New IPAddress(New Byte() {b(9), b(10), b(11), b(12)}).ToString())
            Case 13
                Note("restart")
                Send(client, r)
                ' the PLC restarts with the program it holds: configuration, ready and valves are gone
                m_Config = Nothing
                m_Ready = False
                m_Cycle = Nothing
                m_Open = New Boolean(MaxValves - 1) {}
                LoadProgram()
                Note("program version " & m_Version)
                Return False
            Case Else
                Note("unknown " & b(0))
                Return True
        End Select
        Send(client, r)
        Return True
    End Function

    Private Sub Send(ByVal client As TcpClient, ByVal ParamArray b() As Byte)
        Dim p(PacketSize - 1) As Byte
        b.CopyTo(p, 0)
        SyncLock m_Lock
            client.GetStream().Write(p, 0, PacketSize)
        End SyncLock
    End Sub

    Private Function PingPacket() As Byte()
        Dim r(PacketSize - 1) As Byte
        r(0) = 9
        r(1) = CByte((State() << 4) Or m_Inputs)
        r(2) = CByte((m_ErrorType << 5) Or m_ErrorFlank)
        r(3) = CByte(m_ErrorChannel)
        Dim cycle As Stopwatch = m_Cycle
        If cycle IsNot Nothing Then
            Dim p As Integer = Position(cycle)
            r(34) = 1
            r(35) = CByte(p \ 256) : r(36) = CByte(p Mod 256)
            r(37) = CByte(p \ 256) : r(38) = CByte(p Mod 256)
        End If
        Return r
    End Function

    Private Function StatusPacket() As Byte()
        Dim r(PacketSize - 1) As Byte
        r(0) = 10
        For i As Integer = 0 To MaxValves - 1
            Dim bit As Byte = CByte(1 << (i Mod 8))
            If m_Open(i) Then
                r(1 + i \ 8) = r(1 + i \ 8) Or bit
                r(17 + i \ 8) = r(17 + i \ 8) Or bit
            Else
                r(9 + i \ 8) = r(9 + i \ 8) Or bit
            End If
        Next
        Return r
    End Function

    ''' <summary>1/100 s since the cycle start (and 1/10 mm at 10 mm/s).</summary>
    Private Shared Function Position(ByVal cycle As Stopwatch) As Integer
        Return CInt(Math.Min(cycle.ElapsedMilliseconds \ 10, 65535))
    End Function

    ''' <summary>Step s (0 to 19) of valve n (0-based) in the configuration: its value, or -1 for none.</summary>
    Private Function StepValue(ByVal n As Integer, ByVal s As Integer) As Integer
        Dim i As Integer = 50 + n * 62 + 2 + s * 3
        If m_Config(i + 2) = &H11 OrElse m_Config(i + 2) = &H21 Then Return m_Config(i) + m_Config(i + 1) * 256
        Return -1
    End Function

    Private Function IsActive(ByVal n As Integer) As Boolean
        Return m_Config(50 + n * 62) = 1
    End Function

    Private Function ActiveValves() As Integer
        Dim count As Integer = 0
        For n As Integer = 0 To MaxValves - 1
            If IsActive(n) Then count += 1
        Next
        Return count
    End Function

    ''' <summary>Open steps are the even ones (0, 2, ...), each closed by the next; a step without close stays open to the cycle's end.</summary>
    Private Function OpenAt(ByVal n As Integer, ByVal p As Integer) As Boolean
        If Not IsActive(n) Then Return False
        For s As Integer = 0 To 18 Step 2
            Dim openStep As Integer = StepValue(n, s)
            Dim closeStep As Integer = StepValue(n, s + 1)
            If openStep >= 0 AndAlso p >= openStep AndAlso (closeStep < 0 OrElse p < closeStep) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Runs a started cycle: valves after their steps, the end one second after the last step.</summary>
    Private Sub CycleLoop()
        While True
            Thread.Sleep(10)
            Dim cycle As Stopwatch = m_Cycle
            Dim config As Byte() = m_Config
            If cycle Is Nothing OrElse config Is Nothing Then Continue While
            Dim p As Integer = Position(cycle)
            Dim last As Integer = 0
            Dim changed As Boolean = False
            For n As Integer = 0 To m_ChannelCount - 1
                If IsActive(n) Then
                    For s As Integer = 0 To 19
                        last = Math.Max(last, StepValue(n, s))
                    Next
                End If
                Dim open As Boolean = OpenAt(n, p) AndAlso p <= last + 100
                If open <> m_Open(n) Then m_Open(n) = open : changed = True
            Next
            If p > last + 100 Then
                m_Cycle = Nothing
                m_Inputs = m_Inputs And Not 4
                Note("cycle ended")
            End If
            If changed Then
                SyncLock m_Lock
                    If m_Client IsNot Nothing Then
                        Try
                            m_Client.GetStream().Write(StatusPacket(), 0, PacketSize)
                        Catch ex As Exception
                        End Try
                    End If
                End SyncLock
            End If
        End While
    End Sub
End Class

Module Program
    ''' <summary>
    ''' NVSPeer.exe [--address 127.0.0.1] [--port 7350] [--channels 8] [--type 880|890|arduino] [--version 0] [--folder DIR]
    ''' Standard input: "cycle", "error TYPE CHANNEL FLANK", "quit".
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Dim address As String = "127.0.0.1", port As Integer = Peer.DefaultPort, channels As Integer = 8
        Dim typeCode As Byte = 30, version As Integer = 0, folder As String = Nothing
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--address" : address = args(i + 1)
                Case "--port" : port = CInt(args(i + 1))
                Case "--channels" : channels = CInt(args(i + 1))
                Case "--type" : typeCode = If(args(i + 1) = "880", CByte(1), If(args(i + 1) = "arduino", CByte(40), CByte(30)))
                Case "--version" : version = CInt(args(i + 1))
                Case "--folder" : folder = args(i + 1)
            End Select
        Next
        Dim p As New Peer(address, port, channels, typeCode, version, folder)
        p.Start()
        Console.WriteLine(String.Format("NVS stand-in on {0}:{1}, {2} channels, type {3}, program version {4}", address, port, channels, typeCode, p.Version))
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing AndAlso line.Trim() <> "quit"
            Dim parts() As String = line.Trim().Split(" "c)
            Select Case parts(0)
                Case "cycle"
                    If Not p.StartCycle() Then Console.WriteLine("no cycle: not configured, not ready, in error or running")
                Case "error"
                    If parts.Length = 4 Then p.SetError(CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
            End Select
            line = Console.ReadLine()
        End While
        ' without standard input it runs until it is ended
        If line Is Nothing Then Thread.Sleep(Timeout.Infinite)
        p.Stop()
        Return 0
    End Function
End Module
