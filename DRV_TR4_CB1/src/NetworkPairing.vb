Imports System.Net.Sockets
Imports FS.NetDCU
Imports System.Threading

''' <summary>
''' Joins two units over TCP so that callers see one combined CAN bus and one set of digital
''' outputs. The master connects and the slave listens. After a one-byte zone-count exchange,
''' length-prefixed frames carry CAN transmits, received CAN events, output commands and pings
''' between them.
''' </summary>
<CLSCompliant(False)> _
Public Class NetworkPairing
    ''' <summary>
    ''' The slave listens on this TCP port and the master connects to it.
    ''' </summary>
    Private Const Port As Integer = 2601

    ''' <summary>
    ''' Total zone count from the constructor. It is sent as a single byte in the handshake, so a
    ''' value above 255 cannot be transmitted.
    ''' </summary>
    Private m_ZoneCount As Integer = 0
    ''' <summary>
    ''' Zone count the peer sent in the handshake. It stays 0 until a connection is made, so before
    ''' that LocalZoneCount equals the full count.
    ''' </summary>
    Private m_RemoteZoneCount As Integer = 0
    ''' <summary>
    ''' Set by StartMaster or StartSlave. Only the master forwards output commands to the peer in
    ''' SendOutputContact.
    ''' </summary>
    Private m_IsMaster As Boolean = True

    'Worker Thread
    Private m_WorkerThread As Thread
    ''' <summary>
    ''' Loop flag for both workers. Only StopAll clears it.
    ''' </summary>
    Private m_Running As Boolean = True

    Private m_Listener As TcpListener 'als Server
    Private m_Connected As Boolean = False
    ''' <summary>
    ''' Holds the accepted connection in slave mode or the outgoing one in master mode. SendData
    ''' also locks on it, so it must be assigned before the ping timer can send.
    ''' </summary>
    Private m_Client As TcpClient 'als Client

    ''' <summary>
    ''' Set only after every CAN setup call in the constructor returned 0. The slave worker polls
    ''' the CAN port only while this is True.
    ''' </summary>
    Private m_CanReadCanBus As Boolean = False
    Private m_LastDIState(4) As Boolean
    Private m_RemoteIP As String = ""

    ''' <summary>
    ''' Refreshed by the handshake and by every received frame. The ping tick compares it against a
    ''' 10-second limit.
    ''' </summary>
    Private m_LastCommunication As Date = Date.Now 'Time when last data was received
    ''' <summary>
    ''' This is a Windows Forms timer, so Tick runs on the thread that pumps messages, not on the
    ''' network worker.
    ''' </summary>
    Private WithEvents m_PingTimer As New System.Windows.Forms.Timer 'Ping every x seconds to other side even no data is available

    ''' <summary>
    ''' The network worker fills this queue in EvalMessage with events from the slave, and
    ''' ReadEventData drains it on the caller's thread. For that reason both sides touch it only
    ''' under SyncLock.
    ''' </summary>
    Private m_EventQueue As New Queue(Of CanPort.CanEvent)

    'Some CanBus
    Private m_CanPort As CanPort
    Private m_DIO As DIOBase

    ''' <summary>
    ''' NewDataIn, NewDataOut and StatusChange are raised from the worker thread or the timer, so
    ''' handlers run on those threads.
    ''' </summary>
    Public Event NewDataIn(ByVal i As Integer)
    Public Event NewDataOut(ByVal i As Integer)
    Public Event StatusChange(ByVal status As NetworkPairingStatus, ByVal RemoteZoneCount As Integer)

    Friend ReadOnly Property Dio() As DIOBase
        Get
            Return m_DIO
        End Get
    End Property

    Public ReadOnly Property isConnected() As Boolean
        Get
            Return m_Connected
        End Get
    End Property

    Public ReadOnly Property RemoteZoneCount As Integer
        Get
            Return m_RemoteZoneCount
        End Get
    End Property

    Public ReadOnly Property RemoteIp() As String
        Get
            Return m_RemoteIP
        End Get
    End Property

    ''' <summary>
    ''' Zones served by this unit's own bus. For example, 12 total zones with 4 remote gives 8
    ''' local.
    ''' </summary>
    Public ReadOnly Property LocalZoneCount() As Integer
        Get
            Return (m_ZoneCount - m_RemoteZoneCount)
        End Get
    End Property

    Enum NetworkPairingStatus
        NotSet
        Disconnected
        Connected
        SoloMode
    End Enum

    ''' <summary>
    ''' Opens the CAN port and DIO, configures the CAN port, then starts the one-second ping timer.
    ''' Any failure inside the Try is rethrown as a bare Exception, so the caller learns only that
    ''' init failed. The CanPort constructor sits outside the Try, so its own exceptions propagate
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal ZoneCount As Integer)
        'Init Ping-Timer for retrieving if no data is transmitted via network
        m_ZoneCount = ZoneCount
        'Init CanPort
        m_CanPort = New CanPort("CID1:", &HC0000000)
        Try
            'Init Digital In/Out
            m_DIO = New DIOBase
            m_DIO.IOport("DIO1:")
            For i = 0 To 4
                m_LastDIState(i) = False
            Next
            'Abs Dcu Code
            With m_CanPort
                'Gib keine Fehler in Errors aus sondern gibt den Wert zurück
                .HandleErrorsViaReturn(True)

                ' With return-mode errors enabled, each call returns 0 on success. Any nonzero
                ' result is thrown and ends init through the Catch.
                Dim ret As Integer = .SetBaudrate(500000)
                If ret <> 0 Then
                    Throw New Exception
                End If

                ret = .GetBaudrate(500000)
                If ret <> 0 Then
                    Throw New Exception
                End If

                Dim CanAcceptanceFilter As New CanPort.CanAcceptanceFilter
                ret = .ReadAcceptanceFilter(CanAcceptanceFilter)
                If ret <> 0 Then
                    Throw New Exception
                End If

                ' The filter is overwritten with code 0 and an all-ones mask, written, then read
                ' back. Only the read-back call's return code is checked.
                CanAcceptanceFilter.code = 0
                CanAcceptanceFilter.mask = UInt32.MaxValue

                ret = .WriteAcceptanceFilter(CanAcceptanceFilter)
                If ret <> 0 Then
                    Throw New Exception
                End If

                ret = .ReadAcceptanceFilter(CanAcceptanceFilter)
                If ret <> 0 Then
                    Throw New Exception
                End If

                Dim comask As New CanPort.CanEventFlags
                ret = .GetCommMask(comask)
                If ret <> 0 Then
                    Throw New Exception
                End If

                ' The event mask just read is replaced with a fixed value before being written and
                ' read back.
                comask = CType(&H3FF, CanPort.CanEventFlags)

                ret = .SetCommMask(comask)
                If ret <> 0 Then
                    Throw New Exception
                End If

                ret = .GetCommMask(comask)
                If ret <> 0 Then
                    Throw New Exception
                End If

            End With

            m_CanReadCanBus = True

            ' Sends a ping every 1000 ms while connected; see m_PingTimer_Tick.
            m_PingTimer.Interval = 1000
            m_PingTimer.Enabled = True

        Catch ex As Exception
            Throw New Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs MasterWorker on a new thread. A second call would start another worker sharing the same
    ''' client and flags.
    ''' </summary>
    Public Sub StartMaster()
        m_WorkerThread = New Thread(AddressOf MasterWorker)
        m_IsMaster = True
        m_WorkerThread.Start()
    End Sub

    ''' <summary>
    ''' Reports NotSet before listening begins, so handlers start from a cleared status.
    ''' </summary>
    Public Sub StartSlave()
        RaiseEvent StatusChange(NetworkPairingStatus.NotSet, 0)
        m_WorkerThread = New Thread(AddressOf SlaveWorker)
        m_IsMaster = False
        m_WorkerThread.Start()
    End Sub

#Region "Workers"
    ''' <summary>
    ''' Serves one master at a time. The handshake reads the master's zone count first and then
    ''' replies with this unit's count, the reverse of the master's order. The inner loop forwards
    ''' local CAN receive events to the master and handles incoming frames. Any exception drops the
    ''' connection, waits one second and returns to accepting.
    ''' </summary>
    Public Sub SlaveWorker()
        m_Listener = New TcpListener(Net.IPAddress.Any, Port)
        Dim ev As New CanPort.CanEvent
        While m_Running
            Try
                m_Listener.Start()
                ' Closes the previous connection before blocking on the next accept.
                If m_Client IsNot Nothing Then m_Client.Close()
                m_Client = m_Listener.AcceptTcpClient()

                m_RemoteZoneCount = m_Client.GetStream().ReadByte()
                m_Client.GetStream().WriteByte(m_ZoneCount)

                m_LastCommunication = Date.Now

                m_Connected = True
                m_RemoteIP = CType(m_Client.Client.RemoteEndPoint, Net.IPEndPoint).Address.ToString()

                While m_Running
                    'Data to transmitt?
                    If m_CanReadCanBus Then
                        ' Drains every pending local CAN event while ReadEventData returns 0. Only
                        ' receive events are forwarded; all other event types are discarded.
                        While m_CanPort.ReadEventData(ev) = 0
                            If ev.event_type = CanPort.CanEventFlags.CAN_EVENT_RX Then
                                'SEND EVENT TO THE MASTER
                                Dim netData As New NetworkData()
                                netData.func = FunctionType.ReadEventData
                                netData.ev = ev
                                SendData(netData)
                            End If
                        End While
                    End If

                    ' Available > 0 only shows that some bytes have arrived; EvalMessage then
                    ' blocks until the whole frame is read. Connected is reported for every frame,
                    ' including the master's pings.
                    If m_Client.Client.Available > 0 Then
                        EvalMessage(m_Client.GetStream())
                        RaiseEvent StatusChange(NetworkPairingStatus.Connected, m_RemoteZoneCount)
                    End If
                    ' A 1 ms sleep keeps the polling loop from spinning the CPU.
                    Thread.Sleep(1)
                End While
                Thread.Sleep(1)
            Catch ex As Exception
                m_Connected = False
                ' StopAll closes the sockets, which also lands here. The m_Running check keeps
                ' that shutdown from being reported as Disconnected.
                If m_Running Then
                    RaiseEvent StatusChange(NetworkPairingStatus.Disconnected, 0)
                End If
                Thread.Sleep(1000)
            End Try
        End While

    End Sub

    ''' <summary>
    ''' Makes a single connection attempt to clsMain.SlaveIP and does not retry. An empty address
    ''' reports SoloMode and returns. The master writes its zone count first and then reads the
    ''' slave's. It only receives frames here; local CAN events are read directly by ReadEventData.
    ''' </summary>
    Public Sub MasterWorker()
        m_Client = New TcpClient
        Try
            ' A 5-second timeout makes a stalled read or write throw into the Catch below. Errors
            ' while setting the timeouts are ignored.
            m_Client.SendTimeout = 5000
            m_Client.ReceiveTimeout = 5000
        Catch ex As Exception
        End Try

        Try
            If clsMain.SlaveIP <> "" Then
                m_Client.Connect(clsMain.SlaveIP, Port)
            Else
                RaiseEvent StatusChange(NetworkPairingStatus.SoloMode, 0)
                Exit Sub
            End If
            m_Client.GetStream().WriteByte(m_ZoneCount)
            m_RemoteZoneCount = m_Client.GetStream().ReadByte()
            m_LastCommunication = Date.Now
            m_Connected = True

            While m_Running
                ' Handles every frame already buffered before sleeping.
                While m_Client.Client.Available > 0
                    EvalMessage(m_Client.GetStream())
                End While
                Thread.Sleep(1)
            End While


        Catch ex As Exception
            ' The thread ends here; this method has no reconnect loop.
            m_Connected = False
            RaiseEvent StatusChange(NetworkPairingStatus.Disconnected, 0)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Reads one frame: a length byte, then that many payload bytes whose first byte is the
    ''' FunctionType. A Ping frame has length 1 and matches no case, so it only refreshes
    ''' m_LastCommunication. A SendDO frame has length 17: one function byte plus four Int32 values.
    ''' </summary>
    Private Sub EvalMessage(ByVal ns As NetworkStream)
        m_LastCommunication = Date.Now

        'Read length
        Dim len As Byte = ns.ReadByte()
        Dim temp(len - 1) As Byte
        Dim RecBytes As Integer = 0
        'Read buffer
        While RecBytes < len
            ' Read may return fewer bytes than requested, so the loop continues until len bytes
            ' are in. A 0 return means the peer closed, and it is turned into an IOException for
            ' the worker's Catch.
            Dim ReadCount As Integer = ns.Read(temp, RecBytes, len - RecBytes)
            If ReadCount = 0 Then
                Throw New IO.IOException()
            End If
            RecBytes = RecBytes + ReadCount
        End While
        RaiseEvent NewDataIn(RecBytes)

        Dim netData As New NetworkData(temp)

        Select Case netData.func
            ' The id was already adjusted by the sending side, so it is written to the local bus
            ' unchanged.
            Case FunctionType.WriteTransmitData
                With netData.can
                    m_CanPort.WriteTransmitData(.fmt, .id, .rtr, .msg)
                End With
            Case FunctionType.ReadEventData
                SyncLock m_EventQueue
                    m_EventQueue.Enqueue(netData.ev)
                End SyncLock
            Case FunctionType.SendDO
                With netData.doData
                    ' Calls SetOutputContact, not SendOutputContact, so a received command is
                    ' never echoed back to the peer.
                    SetOutputContact(.Port, .BitVal, .ResetBitVal, .State)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Clears the loop flag, then closes the listener and the client. Closing unblocks a pending
    ''' accept or read, so the worker reaches its Catch and sees m_Running False. Each close has its
    ''' own Try, so a missing listener in master mode does not skip closing the client.
    ''' </summary>
    Public Sub StopAll()
        'Stops everything
        m_Running = False
        Try
            m_Listener.Stop()
        Catch ex As Exception
        End Try
        Try
            If m_Client IsNot Nothing Then m_Client.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes one frame as a length byte followed by the payload, so the payload must stay below
    ''' 256 bytes. A failure marks the link disconnected and raises StatusChange instead of
    ''' throwing, so callers never see the error.
    ''' </summary>
    Private Sub SendData(ByVal NetData As NetworkData)
        Try
            Dim Bytes() As Byte = NetData.GetBytes()
            ' The ping timer sends from the UI thread, so a frame's length and bytes go out together.
            SyncLock m_Client
                m_Client.GetStream().WriteByte(Bytes.Length)
                m_Client.GetStream().Write(Bytes, 0, Bytes.Length)
            End SyncLock
            RaiseEvent NewDataOut(Bytes.Length)
        Catch ex As Exception
            m_Connected = False
            RaiseEvent StatusChange(NetworkPairingStatus.Disconnected, 0)
        End Try
    End Sub

#Region "DigitalOut"
    Public Sub SendOutputContact(ByVal Port As Integer, ByVal BitVal As Integer, ByVal ResetBitVal As Integer, ByVal State As Boolean)
        'If DCU = MASTER -> Send Output to slave
        If m_IsMaster AndAlso m_Connected Then
            Dim netData As New NetworkData
            ' CInt(True) is -1 and CInt(False) is 0. The receiver converts the Int32 back to
            ' Boolean, where any nonzero value becomes True.
            netData.doData = New DOData(Port, BitVal, ResetBitVal, CInt(State))
            netData.func = FunctionType.SendDO
            SendData(netData)
        End If
        SetOutputContact(Port, BitVal, ResetBitVal, State)
    End Sub

    ''' <summary>
    ''' Performs a read-modify-write on the selected port using only Data(0). Clearing ANDs with
    ''' ResetBitVal, so the caller passes the inverted mask. For example, &amp;H1F with ResetBitVal
    ''' &amp;HEF gives &amp;H0F, and setting &amp;H0F with BitVal &amp;H10 gives &amp;H1F.
    ''' </summary>
    Public Sub SetOutputContact(ByVal Port As Integer, ByVal BitVal As Integer, ByVal ResetBitVal As Integer, ByVal State As Boolean)
        Dim Data(1) As Byte
        Dim DataOutput As Byte ' Ausgabe
        With m_DIO
            .SetPort(Port)
            .ReadByte(Data)


            If State = False Then
                ' den bit löschen
                DataOutput = Data(0) And ResetBitVal
                .WriteByte(DataOutput)
            Else
                ' Setzen eines Bits:
                DataOutput = (Data(0) Or BitVal)
                .WriteByte(DataOutput)
            End If

        End With
    End Sub
#End Region

#Region "CanBusDriver"
    ''' <summary>
    ''' Routes a transmit by the low seven bits of id. The local controller count is the local zone
    ''' count divided by 4, rounded up. For example, 8 local zones gives (8+3)\4 = 2. An id of 3
    ''' exceeds 2, so it goes to the peer as id 1; an id of 2 stays on the local bus. An id of 0 is
    ''' written locally and, when connected, also sent to the peer unchanged. A remote send returns
    ''' 0 once the frame is handed to the socket, or 1 when not connected.
    ''' </summary>
    Public Function WriteTransmitData(ByVal fmt As CanPort.CanTransmitFormat, ByVal id As UInt32, ByVal rtr As Byte, ByVal msg As Byte()) As Integer
        Dim TelIdCalc As Integer = id Mod 128
        Dim LocalControllerCount As Integer = (Me.LocalZoneCount + 3) \ 4

        If id = 0 Then
            'Global Messages to all
            If m_Connected Then
                Dim netData As New NetworkData
                netData.func = FunctionType.WriteTransmitData
                netData.can = New CanData(fmt, id, rtr, msg)
                SendData(netData)
            End If
            Return m_CanPort.WriteTransmitData(fmt, id, rtr, msg)
        Else
            If TelIdCalc > LocalControllerCount Then
                If m_Connected Then
                    Dim netData As New NetworkData
                    netData.func = FunctionType.WriteTransmitData
                    netData.can = New CanData(fmt, id - LocalControllerCount, rtr, msg)
                    SendData(netData)
                    Return 0
                Else
                    Return 1
                End If
            Else
                Return m_CanPort.WriteTransmitData(fmt, id, rtr, msg)
            End If
        End If
    End Function

    Public Function ReadEventData(<System.Runtime.InteropServices.Out()> ByRef CanEvent As CanPort.CanEvent) As Integer
        ' A local event always takes priority. The peer's queue is checked only when the local
        ' port returns nonzero.
        If m_CanPort.ReadEventData(CanEvent) = 0 Then
            Return 0
        Else
            Dim HasEvent As Boolean = False
            SyncLock m_EventQueue
                If m_EventQueue.Count > 0 Then
                    CanEvent = m_EventQueue.Dequeue
                    HasEvent = True
                End If
            End SyncLock
            If HasEvent Then

                ' Shifts the peer's ids up by the local controller count, mirroring
                ' WriteTransmitData. With 2 local controllers, a peer id of 1 becomes 3. Ids whose
                ' low seven bits are 0 are left unchanged.
                Dim LocalControllerCount As Integer = (Me.LocalZoneCount + 3) \ 4
                Dim id As Integer = CanEvent.data.id Mod 128
                If id > 0 Then
                    CanEvent.data.id = CanEvent.data.id + LocalControllerCount
                End If

                Return 0
            Else
                Return 1
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Each second, sends a one-byte Ping frame while connected, which refreshes the peer's
    ''' timestamp. If nothing has arrived for more than 10 seconds, it raises Disconnected but
    ''' leaves m_Connected unchanged, so this repeats every tick until traffic resumes or a send
    ''' fails.
    ''' </summary>
    Private Sub m_PingTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PingTimer.Tick
        If m_Connected Then
            Dim netData As New NetworkData
            netData.func = FunctionType.Ping
            SendData(netData)
        End If
        If m_Connected AndAlso m_LastCommunication.AddSeconds(10) < Date.Now Then
            RaiseEvent StatusChange(NetworkPairingStatus.Disconnected, 0)
        End If
    End Sub

#Region "DataStructures"
    ''' <summary>
    ''' Each value travels as the first payload byte, so both units must use the same order.
    ''' </summary>
    Enum FunctionType As Byte
        WriteTransmitData
        ReadEventData
        SendDO
        Ping
    End Enum

    ''' <summary>
    ''' In-memory form of one frame. The field set depends on func: can, ev or doData; a Ping sets
    ''' none of them.
    ''' </summary>
    Private Class NetworkData
        Public can As NetworkPairing.CanData = Nothing
        Public ev As CanPort.CanEvent = Nothing
        Public func As FunctionType
        Public doData As DOData = Nothing

        Public Sub New()

        End Sub

        Public Sub New(ByRef data As Byte())
            ' ReadEventData layout: byte 0 is func, 1-4 arbitration, 5-8 lost, 9-12 time high,
            ' 13-16 time low, 17-20 event type, 21 dlc, 22-25 id, 26 rtr, and 27 onward msg. It
            ' must match GetBytes exactly, and BitConverter uses the machine's byte order on both
            ' ends.
            func = CType(data(0), FunctionType)
            Select Case func
                Case FunctionType.ReadEventData
                    ev = New CanPort.CanEvent
                    ev.arbitration = BitConverter.ToInt32(data, 1)
                    ev.lost = BitConverter.ToUInt32(data, 5)
                    ev.time = New CanPort.CanTime
                    ev.time.high = BitConverter.ToUInt32(data, 9)
                    ev.time.low = BitConverter.ToUInt32(data, 13)
                    ev.event_type = CType(BitConverter.ToUInt32(data, 17), CanPort.CanEventFlags)
                    ev.data = New CanPort.CanTransmitData
                    ev.data.dlc = data(21)
                    ev.data.id = BitConverter.ToUInt32(data, 22)
                    ev.data.rtr = data(26)
                    ' msg takes every remaining byte, regardless of dlc.
                    ev.data.msg = data.Skip(27).ToArray()

                ' Layout: bytes 1-4 fmt, 5-8 id, 9 rtr, and 10 onward msg.
                Case FunctionType.WriteTransmitData
                    can = New NetworkPairing.CanData
                    can.fmt = CType(BitConverter.ToInt32(data, 1), CanPort.CanTransmitFormat)
                    can.id = BitConverter.ToUInt32(data, 5)
                    can.rtr = data(9)
                    can.msg = data.Skip(10).ToArray()

                ' Four Int32 values at offsets 1, 5, 9 and 13.
                Case FunctionType.SendDO
                    doData = New DOData
                    doData.Port = BitConverter.ToInt32(data, 1)
                    doData.BitVal = BitConverter.ToInt32(data, 5)
                    doData.ResetBitVal = BitConverter.ToInt32(data, 9)
                    doData.State = BitConverter.ToInt32(data, 13)
            End Select
        End Sub

        ''' <summary>
        ''' Builds the payload in the same field order the parsing constructor reads. The object set
        ''' for func, along with its msg and time members, must be non-null, because AddRange throws
        ''' on Nothing.
        ''' </summary>
        Public Function GetBytes() As Byte()
            Dim temp As New List(Of Byte)

            With temp
                .Add(func)
                Select Case func
                    Case FunctionType.ReadEventData
                        .AddRange(BitConverter.GetBytes(ev.arbitration))
                        .AddRange(BitConverter.GetBytes(ev.lost))
                        .AddRange(BitConverter.GetBytes(ev.time.high))
                        .AddRange(BitConverter.GetBytes(ev.time.low))
                        .AddRange(BitConverter.GetBytes(CUInt(ev.event_type)))
                        .Add(ev.data.dlc)
                        .AddRange(BitConverter.GetBytes(ev.data.id))
                        .Add(ev.data.rtr)
                        .AddRange(ev.data.msg)

                    Case FunctionType.WriteTransmitData
                        .AddRange(BitConverter.GetBytes(CInt(can.fmt)))
                        .AddRange(BitConverter.GetBytes(can.id))
                        .Add(can.rtr)
                        .AddRange(can.msg)

                    Case FunctionType.SendDO
                        .AddRange(BitConverter.GetBytes(doData.Port))
                        .AddRange(BitConverter.GetBytes(doData.BitVal))
                        .AddRange(BitConverter.GetBytes(doData.ResetBitVal))
                        .AddRange(BitConverter.GetBytes(doData.State))
                End Select
            End With

            Return temp.ToArray
        End Function

        Public Overrides Function ToString() As String
            Dim ret As String = String.Format("Can: {0}, Ev: {1}, Func: {2}", can, ev, func)
            If Not IsNothing(ev) Then
                ret = ret & vbCrLf & String.Format("Arb: {0}, Type: {1}, Lost {2}, Time {3}", ev.arbitration, ev.event_type, ev.lost, ev.time)
                If ev.data.msg Is Nothing Then
                    ret = ret & "MSG NULL!!!!!"
                Else
                    For Each Data As Byte In ev.data.msg
                        ret = ret + " " + CStr(Data)
                    Next
                End If
            End If

            If Not IsNothing(can) Then
                ret = ret & vbCrLf & can.ToString
            End If
            Return ret
        End Function
    End Class

    ''' <summary>
    ''' Arguments of a single CAN transmit. msg must be non-null for GetBytes and ToString.
    ''' </summary>
    Private Class CanData
        Public fmt As CanPort.CanTransmitFormat
        Public id As UInt32
        Public rtr As Byte
        Public msg As Byte()

        Public Sub New()

        End Sub

        Public Sub New(ByVal fmt As CanPort.CanTransmitFormat, ByVal id As UInt32, ByVal rtr As Byte, ByVal msg As Byte())
            Me.fmt = fmt
            Me.id = id
            Me.rtr = rtr
            Me.msg = msg
        End Sub

        Public Overrides Function ToString() As String
            Dim txt As String = String.Format("Fmt: {0}, Id: {1}, Rtr: {2}, Msg: ", fmt, id, rtr)

            For Each data As Byte In msg
                txt = txt & " " & data
            Next
            Return txt
        End Function
    End Class

    ''' <summary>
    ''' State is an Integer because it travels as an Int32, holding -1 or 0 from CInt of a Boolean.
    ''' </summary>
    Public Class DOData
        Public Port As Integer
        Public BitVal As Integer
        Public ResetBitVal As Integer
        Public State As Integer

        Sub New(ByVal port As Integer, ByVal bitVal As Integer, ByVal resetBitVal As Integer, ByVal state As Integer)
            Me.BitVal = bitVal
            Me.Port = port
            Me.ResetBitVal = resetBitVal
            Me.State = state
        End Sub

        Sub New()
        End Sub
    End Class
#End Region

End Class
