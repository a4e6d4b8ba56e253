' Stand-in for the DMS controller, a pressure measuring device on the network with 16 sensor channels,
' two inputs and two outputs, that DeviceBase's DMSCtrl reaches on TCP port 7360 at the setting DMSIPAddress
' (System\TelroZo.ini). It speaks ASCII lines "$CMD,args," ending in CR LF, exactly as DMSCtrl sends
' and reads them:
'   $IHMVER,?,          -> $IHMVER,<hardware>,<software>,
'   $IHMRUN,<mode>,     -> $IHMRUN,<mode>,  (DMSCtrl.eDMSMode: 0 Off, 1 Running, 2 WaitForStart; in
'                          WaitForStart an external start makes it 3 ExternStarted and says so)
'   $IHMSET,<no>,<0|1>, -> $IHMSET,<no>,<0|1>,  (sets output no)
'   $IHMIP,<ip>, and $IHMSUB,<mask>, -> the same line back (it keeps its address here)
' While Running or ExternStarted it sends $IHMDAT with the 16 channels' pressures (whole bar) 50 times a
' second. Its sensors: channel c rises to its peak (150 + 10 * c bar unless set) in the first second of a
' run, holds it two seconds, falls to 0 in the next second and stays there. An input change is sent as
' $IHMGET,<id>,<value>, (0 = active).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Peer
    Public Const DefaultPort As Integer = 7360
    Public Const HardwareVersion As String = "DMS16"
    Public Const SoftwareVersion As String = "1.0"
    Public Const ValuesPerSecond As Integer = 50
    Public Const ChannelCount As Integer = 16

    ' DMSCtrl.eDMSMode
    Private Const Off As Integer = 0
    Private Const Running As Integer = 1
    Private Const WaitForStart As Integer = 2
    Private Const ExternStarted As Integer = 3

    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Lock As New Object
    Private ReadOnly m_Received As New List(Of String)
    Private m_Writer As StreamWriter
    Private m_Client As TcpClient
    Private m_Mode As Integer = Off
    Private m_Run As Stopwatch
    Private m_Sent As Integer
    Private m_Outputs(1) As Boolean
    Private m_Peaks(ChannelCount - 1) As Integer

    Public Sub New(ByVal address As String, ByVal port As Integer)
        m_Listener = New TcpListener(IPAddress.Parse(address), port)
        For c As Integer = 1 To ChannelCount
            m_Peaks(c - 1) = 150 + 10 * c
        Next
    End Sub

    Public Sub Start()
        m_Listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
        Dim d As New Thread(AddressOf DataLoop) With {.IsBackground = True}
        d.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
        SyncLock m_Lock
            If m_Client IsNot Nothing Then m_Client.Close()
        End SyncLock
    End Sub

    ''' <summary>The lines the device was sent (keep-alive version queries left out).</summary>
    Public ReadOnly Property Received() As String()
        Get
            SyncLock m_Received
                Return m_Received.ToArray()
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Mode() As Integer
        Get
            Return m_Mode
        End Get
    End Property

    ''' <summary>Data lines sent in the current run.</summary>
    Public ReadOnly Property Sent() As Integer
        Get
            Return m_Sent
        End Get
    End Property

    Public ReadOnly Property Output(ByVal no As Integer) As Boolean
        Get
            Return m_Outputs(no - 1)
        End Get
    End Property

    ''' <summary>The external start signal: a device waiting for it starts its run.</summary>
    Public Sub ExternalStart()
        If m_Mode = WaitForStart Then
            StartRun(ExternStarted)
            Send("$IHMRUN," & ExternStarted & ",")
        End If
    End Sub

    ''' <summary>An input changes (id 1 or 2; the device sends 0 for active).</summary>
    Public Sub SetInput(ByVal id As Integer, ByVal active As Boolean)
        Send("$IHMGET," & id & "," & If(active, 0, 1) & ",")
    End Sub

    ''' <summary>The peak pressure of channel c (1 to 16) from the next sample on.</summary>
    Public Sub SetPeak(ByVal c As Integer, ByVal bar As Integer)
        m_Peaks(c - 1) = bar
    End Sub

    ''' <summary>Pressure of channel c (1 to 16) at sample k of a run.</summary>
    Public Function Pressure(ByVal c As Integer, ByVal k As Integer) As Integer
        Dim peak As Integer = m_Peaks(c - 1)
        If k < ValuesPerSecond Then Return peak * k \ ValuesPerSecond
        If k < 3 * ValuesPerSecond Then Return peak
        If k < 4 * ValuesPerSecond Then Return peak * (4 * ValuesPerSecond - k) \ ValuesPerSecond
        Return 0
    End Function

    Private Sub StartRun(ByVal mode As Integer)
        SyncLock m_Lock
            m_Mode = mode
            m_Sent = 0
            m_Run = If(mode = Running OrElse mode = ExternStarted, Stopwatch.StartNew(), Nothing)
        End SyncLock
    End Sub

    Private Sub Note(ByVal text As String)
        SyncLock m_Received
            m_Received.Add(text)
        End SyncLock
        Console.WriteLine(text)
    End Sub

    Private Sub Send(ByVal line As String)
        SyncLock m_Lock
            If m_Writer Is Nothing Then Return
            Try
                m_Writer.Write(line & vbCrLf)
                m_Writer.Flush()
            Catch ex As Exception
                m_Writer = Nothing
            End Try
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        Try
            While True
                Dim client As TcpClient = m_Listener.AcceptTcpClient()
                SyncLock m_Lock
                    If m_Client IsNot Nothing Then m_Client.Close()
                    m_Client = client
                    m_Writer = New StreamWriter(client.GetStream())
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
            Dim reader As New StreamReader(client.GetStream())
            Dim line As String = reader.ReadLine()
            While line IsNot Nothing
                Dim parts() As String = line.Split(","c)
                If parts(0) <> "$IHMVER" Then Note(line)
                Select Case parts(0)
                    Case "$IHMVER"
                        Send("$IHMVER," & HardwareVersion & "," & SoftwareVersion & ",")
                    Case "$IHMRUN"
                        StartRun(CInt(parts(1)))
                        Send("$IHMRUN," & m_Mode & ",")
                    Case "$IHMSET"
                        m_Outputs(CInt(parts(1)) - 1) = parts(2) = "1"
                        Send(line)
                    Case "$IHMIP", "$IHMSUB"
                        Send(line)
                End Select
                line = reader.ReadLine()
            End While
        Catch ex As Exception
            Console.WriteLine("connection ended: " & ex.Message)
        End Try
        client.Close()
    End Sub

    ''' <summary>Sends the samples due in a run, 50 a second.</summary>
    Private Sub DataLoop()
        While True
            Thread.Sleep(10)
            Dim lines As New List(Of String)
            SyncLock m_Lock
                If m_Run IsNot Nothing Then
                    While m_Sent < m_Run.ElapsedMilliseconds * ValuesPerSecond \ 1000
                        Dim values As New System.Text.StringBuilder("$IHMDAT,")
                        For c As Integer = 1 To ChannelCount
                            values.Append(Pressure(c, m_Sent)).Append(",")
                        Next
                        lines.Add(values.ToString())
                        m_Sent += 1
                    End While
                End If
            End SyncLock
            For Each line As String In lines
                Send(line)
            Next
        End While
    End Sub
End Class

Module Program
    ''' <summary>
    ''' DMSPeer.exe [--address 127.0.0.1] [--port 7360]
    ''' Standard input: "start" (external start), "input ID 0|1" (1 = active), "peak CHANNEL BAR", "quit".
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Dim address As String = "127.0.0.1", port As Integer = Peer.DefaultPort
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--address" : address = args(i + 1)
                Case "--port" : port = CInt(args(i + 1))
            End Select
        Next
        Dim p As New Peer(address, port)
        p.Start()
        Console.WriteLine(String.Format("DMS stand-in on {0}:{1}, {2} channels", address, port, Peer.ChannelCount))
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing AndAlso line.Trim() <> "quit"
            Dim parts() As String = line.Trim().Split(" "c)
            Select Case parts(0)
                Case "start" : p.ExternalStart()
                Case "input"
                    If parts.Length = 3 Then p.SetInput(CInt(parts(1)), parts(2) = "1")
                Case "peak"
                    If parts.Length = 3 Then p.SetPeak(CInt(parts(1)), CInt(parts(2)))
            End Select
            line = Console.ReadLine()
        End While
        ' without standard input it runs until it is ended
        If line Is Nothing Then Thread.Sleep(Timeout.Infinite)
        p.Stop()
        Return 0
    End Function
End Module
