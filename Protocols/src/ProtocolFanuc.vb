''' <summary>
''' Acts as a Modbus RTU slave for the zones of one device, over a serial port or a TCP listener
''' chosen by the interface type. Bytes from either path are appended to m_Buffer, and MainProcess
''' scans it for CRC-checked frames addressed to zones 1 to the zone count, with function codes 3,
''' 6, 8 or 16. Each frame becomes a DeviceRequest raised through RequestFromDevice, and the
''' handlers' results become the reply or an exception frame, sent back on the same path. Init must
''' run before data arrives, because it opens the port and sets the zone count the scanner accepts.
''' </summary>
Public Class ProtocolFanuc
    Implements IProtocol

    ''' <summary>
    ''' Semicolon-separated list of settings, split on every read of PossibleSettingStrings.
    ''' </summary>
    Private m_SettingStrings As String
    Private m_DefaultSetting As String
    ''' <summary>
    ''' Highest zone address the frame scanner accepts. It is 0 until Init runs, so before then no
    ''' byte can start a frame.
    ''' </summary>
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp

    Public Enum eApplicationType
        atDevice = 0
        atGUI = 1
    End Enum
    Private Const ConstNAME As String = "FANUC Modb."
    'Longest telegram the parser accepts (function 16 with &HFFFF registers)
    Private Const MaxFrameLength As Integer = 9 + &HFFFF * 2

    Friend Sub New(ByVal Typ As Protocols.eProtocolTyp, ByVal InterfaceTyp As Protocols.eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
    End Sub

    ''' <summary>
    ''' Gives the name with the interface in brackets, e.g. "FANUC Modb. (TCP)". An interface type
    ''' outside the four cases gives the bare name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim ReturnValue As String = ConstNAME
        Select Case m_InterfaceTyp
            Case Protocols.eInterfaceTyp.itRS232
                ReturnValue = ReturnValue & " (RS232)"
            Case Protocols.eInterfaceTyp.itRS485
                ReturnValue = ReturnValue & " (RS485)"
            Case Protocols.eInterfaceTyp.itTTY
                ReturnValue = ReturnValue & " (TTY)"
            Case Protocols.eInterfaceTyp.itTCP
                ReturnValue = ReturnValue & " (TCP)"
        End Select
        Return (ReturnValue)
    End Function
    ''' <summary>
    ''' Reads and writes a shared value in clsMain, so setting it on one instance changes it for
    ''' every instance. Init sets it to Device.
    ''' </summary>
    Public Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
        Get
            Return (clsMain.ApplicationType)
        End Get
        Set(ByVal value As IProtocol.eApplicationType)
            clsMain.ApplicationType = value
        End Set
    End Property
    Public ReadOnly Property DefaultSettingString() As String Implements IProtocol.DefaultSettingString
        Get
            Return (m_DefaultSetting)
        End Get
    End Property

    Public Event LogDebugEntry As IProtocol.LogDebugEntryEventHandler Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection As IProtocol.LogMoxaConnectionEventHandler Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo As IProtocol.DebugInfoEventHandler Implements IProtocol.DebugInfo
    Public Event LogEntry As IProtocol.LogEntryEventHandler Implements IProtocol.LogEntry
    Private Event DataDiscarded As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived As IProtocol.DataReceivedEventHandler Implements IProtocol.DataReceived
    Public Event DataSend As IProtocol.DataSendEventHandler Implements IProtocol.DataSend
    ''' <summary>
    ''' MainProcess reads each ZoneRequest's RequestResult and Value right after raising this, so
    ''' handlers must set them before they return.
    ''' </summary>
    Private Event ParameterRequest As IProtocol.RequestFromDeviceEventHandler Implements IProtocol.RequestFromDevice

    ''' <summary>
    ''' Each value is sent unchanged as the exception code of an error reply, and 1 to 4 line up
    ''' with the standard Modbus exception codes.
    ''' </summary>
    Private Enum eFanucError
        errNone = 0
        errIllegalFunction = 1
        errIllegalParameter = 2
        errIllegalParameterValue = 3
        errInternalError = 4
    End Enum

    ''' <summary>
    ''' Computes the Modbus RTU CRC-16 (start &amp;HFFFF, reflected polynomial &amp;HA001) over the
    ''' first ByteCount bytes. Index 0 of the result holds the high byte and index 1 the low byte.
    ''' On the wire the low byte goes first, which is why callers compare and write the two swapped.
    ''' Example: 01 03 00 00 00 01 gives &amp;H0A84, which is sent as 84 0A.
    ''' </summary>
    Private Function CalculateCRC16(ByVal Data() As Byte, ByVal ByteCount As Integer) As Byte()
#Region "VB code"
        Dim CRC16 As Long = &HFFFF
        Dim I, J As Integer
        Dim LSB As Long
        For I = 0 To ByteCount - 1
            CRC16 = CRC16 Xor Data(I)
            For J = 0 To 7
                LSB = CRC16 And &H1
                CRC16 = ((CRC16 And &HFFFE) \ 2) And &H7FFF
                If LSB > 0 Then CRC16 = CRC16 Xor &HA001
            Next J
        Next I
        Dim ReturnValue(1) As Byte
        ReturnValue(0) = Int(CRC16 / &H100)
        ReturnValue(1) = CRC16 Mod &H100
        Return (ReturnValue)
#End Region
    End Function

    ''' <summary>
    ''' TCP mode state: the listener, the one client being served, and the thread that accepts and
    ''' reads it.
    ''' </summary>
    Dim m_TCPServer As System.Net.Sockets.TcpListener
    Dim m_TCPClient As System.Net.Sockets.TcpClient
    Dim m_TCPServerThread As System.Threading.Thread
    Dim m_TCPPort As Integer
    Dim m_TCP_SGM_IPAddress As String
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        clsMain.ApplicationType = IProtocol.eApplicationType.Device
        Me.WriteTextToFile("Init")
        Try
            ' Any interface type other than TCP is driven through a serial port named by Port.
            If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                m_IO = New IO.Ports.SerialPort(Port.ToString)
                With m_IO
                    ' SettingString is "baud,databits,parity,stopbits", e.g. "9600,8,N,1". If
                    ' there are fewer than four fields, or a field is not numeric, this throws and
                    ' Init returns False through the Catch.
                    .BaudRate = CInt(SettingString.Split(",")(0))
                    .DataBits = CInt(SettingString.Split(",")(1))
                    ' Parity text other than the six listed leaves the port's default parity.
                    Select Case SettingString.Split(",")(2).ToUpper
                        Case "E", "EVEN"
                            .Parity = IO.Ports.Parity.Even
                        Case "O", "ODD"
                            .Parity = IO.Ports.Parity.Odd
                        Case "N", "NONE"
                            .Parity = IO.Ports.Parity.None
                    End Select
                    ' CInt maps the digit straight onto the StopBits enum, so "1" gives One and
                    ' "2" gives Two.
                    .StopBits = CInt(SettingString.Split(",")(3))
                    .ReadBufferSize = 1024
                    .Handshake = IO.Ports.Handshake.None
                    ' DataReceived may fire after every byte, so a frame can arrive in pieces, and
                    ' m_IO_DataReceived gathers them in m_Buffer.
                    .ReceivedBytesThreshold = 1
                    .Open()
                End With
                RaiseEvent LogEntry("Init port COM" & Port.ToString & " successfull")
                Init = True
            Else
                Try 'TCP-Server aufstellen
                    ' Stops any listener and thread left from an earlier Init so a second call can
                    ' bind the port again. Failures here are ignored.
                    If Not (m_TCPServer Is Nothing) Then
                        m_TCPServer.Stop()
                        m_TCPServer = Nothing
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Not (m_TCPServerThread Is Nothing) Then
                        m_TCPServerThread.Abort()
                        m_TCPServerThread = Nothing
                    End If
                Catch ex As Exception
                End Try
                ' In TCP mode the whole SettingString is the port number, which is opened on all
                ' local addresses.
                m_TCPPort = CInt(SettingString)
                m_TCPServer = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, m_TCPPort)
                m_TCPServer.Start()
                m_TCPServerThread = New System.Threading.Thread(AddressOf TCPServerWorker)
                m_TCPServerThread.Start()
                RaiseEvent LogEntry("Init UDP port successfull")
                Init = True
            End If
        Catch IOEx As Exception
            RaiseEvent LogEntry("Error init COM or UDP port: " & IOEx.ToString)
            Init = False
        End Try
    End Function

    ''' <summary>
    ''' Holds the bytes received but not yet consumed, oldest first, and Nothing means empty. Both
    ''' receive paths append to it, and MainProcess removes what it has answered or skipped.
    ''' </summary>
    Dim m_Buffer() As Byte
    ''' <summary>
    ''' Is 0 before any connection, 1 after the first one and 2 after the first data. It is never
    ''' reset, so each DebugInfo message is raised once per instance.
    ''' </summary>
    Dim m_EventStatus As Integer = 0
    ''' <summary>
    ''' Runs on its own thread for as long as the listener lives. It accepts one client, serves it
    ''' until it closes and then accepts the next, so clients are served one at a time.
    ''' </summary>
    Private Sub TCPServerWorker()
        Dim TempRXBuffer(255) As Byte
        While (True)
            Try
                m_TCPClient = m_TCPServer.AcceptTcpClient
                If m_EventStatus = 0 Then
                    RaiseEvent DebugInfo("Connected")
                    m_EventStatus = 1
                End If
                m_TCPClient.NoDelay = True
                m_TCP_SGM_IPAddress = m_TCPClient.Client.RemoteEndPoint.ToString
                Dim LastTelegramTime As DateTime = Now
                Dim CharsRead As Integer = 0
                Dim SGMStreamWriter As System.Net.Sockets.NetworkStream
                While (True)
                    SGMStreamWriter = m_TCPClient.GetStream
                    CharsRead = SGMStreamWriter.Read(TempRXBuffer, 0, TempRXBuffer.Length)
                    ' A Read of 0 bytes means the client closed its side, which ends this
                    ' connection.
                    If CharsRead = 0 Then Exit While
                    ' Appends this read and keeps reading while more bytes are already waiting, so
                    ' a telegram split over several segments is usually parsed in one pass.
                    Do Until CharsRead = 0
                        If m_EventStatus = 1 Then
                            RaiseEvent DebugInfo("Data")
                            m_EventStatus = 2
                        End If
                        If (m_Buffer Is Nothing) Then
                            ReDim m_Buffer(CharsRead - 1)
                            Array.Copy(TempRXBuffer, 0, m_Buffer, 0, CharsRead)
                        Else
                            Dim OldBufferLength As Integer = m_Buffer.Length
                            ' Grows the buffer by CharsRead and copies the new bytes after the old
                            ' ones; e.g. 8 old bytes plus 5 read gives 13.
                            ReDim Preserve m_Buffer(m_Buffer.Length - 1 + CharsRead)
                            Array.Copy(TempRXBuffer, 0, m_Buffer, OldBufferLength, CharsRead)
                        End If
                        If SGMStreamWriter.DataAvailable Then
                            CharsRead = SGMStreamWriter.Read(TempRXBuffer, 0, TempRXBuffer.Length)
                        Else
                            CharsRead = 0
                        End If
                    Loop
                    If Not (m_Buffer Is Nothing) Then
                        ' Replies go back on this client's stream. Bytes that do not yet form a
                        ' complete frame stay in m_Buffer for the next read.
                        MainProcess(SGMStreamWriter)
                        LastTelegramTime = Now
                    End If
                End While
                m_TCPClient.Close()
            Catch ex As Exception
                If Not (m_TCPClient Is Nothing) Then
                    m_TCPClient.Close()
                End If
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Probes the socket with a zero-byte non-blocking send. Success, or the Winsock would-block
    ''' error 10035, counts as connected, and any other socket error counts as disconnected. The
    ''' prior blocking mode is restored in Finally either way.
    ''' </summary>
    Private Function isConnected() As Boolean
        Dim BlockingState As Boolean = m_TCPClient.Client.Blocking
        Dim ReturnValue As Boolean = False
        Try
            Dim dataToRegularize(0) As Byte
            dataToRegularize(0) = &H1
            m_TCPClient.Client.Blocking = False
            m_TCPClient.Client.Send(dataToRegularize, 0, 0)
            ReturnValue = True
        Catch ex As System.Net.Sockets.SocketException
            If ex.NativeErrorCode.Equals(10035) Then
                ReturnValue = True
            Else
                ReturnValue = False
                'errorCode client disconnected
            End If
        Finally
            m_TCPClient.Client.Blocking = BlockingState
        End Try
        Return (ReturnValue)
    End Function
    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return (ConstNAME)
        End Get
    End Property
    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            Return (m_SettingStrings.Split(";"))
        End Get
    End Property

    ''' <summary>
    ''' Answers every complete frame in m_Buffer, oldest first, and trims the buffer after each one.
    ''' SGMStreamWriter is used only in TCP mode, since serial replies go through m_IO. Returns when
    ''' the buffer is empty or holds no complete valid frame.
    ''' </summary>
    Private Sub MainProcess(Optional ByVal SGMStreamWriter As System.Net.Sockets.NetworkStream = Nothing)
#Region "VB code"
        Dim ReceiveArray() As Byte = Nothing
        Dim ProtocolStartIndex As Integer = 0
        Dim ProtocolEndIndex As Integer = 0
        Dim ProtocolLength As Integer = 0
        Dim LoopCounter As Integer
        Dim AbortMain As Boolean = False
        Try
            Do Until (AbortMain = True)
                ProtocolStartIndex = -1
                ProtocolEndIndex = -1
                ProtocolLength = -1
                ' Eight bytes is the shortest frame (functions 3, 6 and 8), so a shorter buffer
                ' cannot hold one and only the no-frame path runs.
                If m_Buffer.Length >= 8 Then
                    For LoopCounter = 0 To m_Buffer.Length - 8
                        ' A frame can start at any byte that is a zone address from 1 to
                        ' m_DeviceZoneCount followed by a supported function code. Bytes that fail
                        ' this test or the CRC are passed over, so leading noise is skipped.
                        If (m_Buffer(LoopCounter) >= 1 And m_Buffer(LoopCounter) <= m_DeviceZoneCount) Then
                            Select Case m_Buffer(LoopCounter + 1)
                                ' These frames are always 8 bytes: address, function, two address
                                ' bytes, two value or count bytes and two CRC bytes.
                                Case 3, 6, 8 'Read. Write-Single Register und Loop Back Test
                                    ReDim ReceiveArray(7)
                                    For I As Integer = 0 To 7
                                        ReceiveArray(I) = m_Buffer(LoopCounter + I)
                                    Next I
                                    Dim ResultCRC() As Byte = CalculateCRC16(ReceiveArray, 6)
                                    ' Checks the CRC low byte at length-2 and the high byte at
                                    ' length-1, since CalculateCRC16 returns the high byte first.
                                    If ReceiveArray(ReceiveArray.Length - 2) = ResultCRC(1) And ReceiveArray(ReceiveArray.Length - 1) = ResultCRC(0) Then
                                        'Protokoll OK
                                        ProtocolStartIndex = LoopCounter
                                        ProtocolLength = 8
                                        ProtocolEndIndex = ProtocolStartIndex + 7
                                        Exit For
                                    Else
                                        'Prüfsumme falsch
                                        ProtocolStartIndex = -1
                                        ProtocolLength = -1
                                        ProtocolEndIndex = -1
                                    End If
                                Case 16
                                    ' Bytes 4 and 5 hold the register count. The frame is 7 header
                                    ' bytes, two bytes per register and two CRC bytes; e.g. a
                                    ' count of 2 gives 9 + 4 = 13 bytes.
                                    Dim ByteCount As Integer = m_Buffer(LoopCounter + 4) * &H100 + m_Buffer(LoopCounter + 5)
                                    Dim ExpectedFrameLength As Integer = 9 + ByteCount * 2
                                    ' If the frame would run past the end of the buffer, the scan
                                    ' moves on. The bytes stay and are tried again after more data
                                    ' arrives.
                                    If (LoopCounter + ExpectedFrameLength <= m_Buffer.Length) Then
                                        'There is enouth data within buffer
                                        ReDim ReceiveArray(ExpectedFrameLength - 1)
                                        For I As Integer = 0 To ExpectedFrameLength - 1
                                            ReceiveArray(I) = m_Buffer(LoopCounter + I)
                                        Next I
                                        Dim ResultCRC() As Byte = CalculateCRC16(ReceiveArray, ExpectedFrameLength - 2)
                                        If ReceiveArray(ReceiveArray.Length - 2) = ResultCRC(1) And ReceiveArray(ReceiveArray.Length - 1) = ResultCRC(0) Then
                                            'Protokoll OK
                                            ProtocolStartIndex = LoopCounter
                                            ProtocolLength = ReceiveArray.Length
                                            ProtocolEndIndex = ProtocolStartIndex + ReceiveArray.Length - 1
                                            Exit For
                                        Else
                                            'Prüfsumme falsch
                                            ProtocolStartIndex = -1
                                            ProtocolLength = -1
                                            ProtocolEndIndex = -1
                                        End If
                                    Else
                                        'data within buffer not enough
                                        ProtocolStartIndex = -1
                                        ProtocolLength = -1
                                        ProtocolEndIndex = -1
                                    End If
                            End Select
                        End If
                    Next LoopCounter
                End If
                ' A frame was found: its bytes are in ReceiveArray and it spans ProtocolStartIndex
                ' to ProtocolEndIndex in m_Buffer.
                If ProtocolStartIndex <> -1 Then
                    'vollständiges Protokoll gefunden
                    Dim DestinationID As Integer = ReceiveArray(0)
                    Dim FunctionCode As Integer = ReceiveArray(1)
                    Dim FanucError As eFanucError = eFanucError.errNone
                    ' Bytes 2 and 3 are the register address, used directly as the ZoneRequest
                    ' parameter type. Bytes 4 and 5 are the value for function 6 and the register
                    ' count for functions 3 and 16.
                    Dim StartAddress As Integer = ReceiveArray(2) * &H100 + ReceiveArray(3)
                    Dim ValueReceive As Double = ReceiveArray(4) * &H100 + ReceiveArray(5)
                    ' Register values carry one decimal place, so raw 235 becomes 23.5.
                    If ValueReceive <> 0 Then ValueReceive = ValueReceive / 10
                    Dim NumberOfParameters As Integer = StartAddress
                    Dim RegisterCount As Integer = ReceiveArray(4) * &H100 + ReceiveArray(5)

                    Dim ValueSet As Double = StartAddress
                    Dim ValueGet As Double = ReceiveArray(4) * &H100 + ReceiveArray(5)

                    Dim ZoneReq As DeviceRequest = Nothing
                    Dim TransmitArray() As Byte = Nothing

                    RaiseEvent DebugInfo(String.Format("Function: {0}, Zone: {1}", FunctionCode, DestinationID))
                    Select Case FunctionCode
                        Case 6 'Writing
                            ZoneReq = New DeviceRequest(Me)
                            Select Case CType(StartAddress, ZoneRequest.eParameterTyp)
                                Case ZoneRequest.eParameterTyp.ptFanucAdaption, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucLimitValueHigh, ZoneRequest.eParameterTyp.ptFanucTempUnit, ZoneRequest.eParameterTyp.ptElotechSensor
                                    ' FF EC is -20 as a signed 16-bit word, which is -2.0 after
                                    ' scaling. Read unsigned it would give 6551.6, so this pattern
                                    ' is mapped to -2 explicitly.
                                    If ReceiveArray(4) = 255 And ReceiveArray(5) = 236 Then
                                        ValueReceive = -2
                                    End If
                                    ZoneReq.AddZoneRequest(DestinationID, CType(StartAddress, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, ValueReceive)
                                Case Else
                                    ' Any other address gives exception 2, and no request is
                                    ' raised.
                                    FanucError = eFanucError.errIllegalParameter
                            End Select
                        Case 16 'writing
                            ZoneReq = New DeviceRequest(Me)
                            Dim COunter As Integer = 0
                            ' Adds one ZoneRequest per register, counting up from StartAddress. An
                            ' illegal address sets the error, but the loop still goes on over the
                            ' rest.
                            For LoopCtr As Integer = StartAddress To StartAddress + RegisterCount - 1
                                COunter = COunter + 1
                                ' Register data starts after the 7-byte header, two bytes each, so
                                ' the first register is at offset 7 and the second at 9.
                                Dim Offset As Integer = 7 + (COunter - 1) * 2
                                If ReceiveArray(Offset) = 255 And ReceiveArray(Offset + 1) = 236 Then
                                    ValueReceive = -2
                                Else
                                    ValueReceive = ReceiveArray(Offset) * &H100 + ReceiveArray(Offset + 1)
                                    If ValueReceive <> 0 Then ValueReceive = ValueReceive / 10
                                End If
                                Select Case CType(LoopCtr, ZoneRequest.eParameterTyp)
                                    Case ZoneRequest.eParameterTyp.ptFanucAdaption, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucLimitValueHigh, ZoneRequest.eParameterTyp.ptFanucTempUnit, ZoneRequest.eParameterTyp.ptElotechSensor
                                        ZoneReq.AddZoneRequest(DestinationID, CType(LoopCtr, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, ValueReceive)
                                    Case Else
                                        FanucError = eFanucError.errIllegalParameter
                                End Select
                            Next LoopCtr
                        Case 3 'Reading
                            ZoneReq = New DeviceRequest(Me)
                            ' Reads queue rtSendParameter with value 0 for each allowed address.
                            ' The reply takes each request's Value after ParameterRequest has been
                            ' raised.
                            For LoopCtr As Integer = StartAddress To StartAddress + RegisterCount - 1
                                Select Case LoopCtr
                                    Case ZoneRequest.eParameterTyp.ptElotechDeviceID To ZoneRequest.eParameterTyp.ptElotechReserved
                                        ZoneReq.AddZoneRequest(DestinationID, CType(LoopCtr, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, 0)
                                    Case ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptElotechSensor, ZoneRequest.eParameterTyp.ptFanucTempUnit, ZoneRequest.eParameterTyp.ptFanucLimitValueHigh
                                        ZoneReq.AddZoneRequest(DestinationID, CType(LoopCtr, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, 0)
                                    Case ZoneRequest.eParameterTyp.ptElotechClampsTemp
                                        ZoneReq.AddZoneRequest(DestinationID, CType(LoopCtr, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, 0)
                                    Case Else
                                        FanucError = eFanucError.errIllegalParameter
                                End Select
                            Next LoopCtr
                        ' Loop-back needs no request, and the frame is echoed below.
                        Case 8 'Loop Back Test
                        Case Else 'nicht unterstützte Funktionscodes
                            FanucError = eFanucError.errIllegalFunction
                    End Select
                    'Device request forward to upper level
                    If (FanucError = eFanucError.errNone) And (FunctionCode <> 8) Then
                        'Request to Controller program
                        RaiseEvent ParameterRequest(ZoneReq)
                        ' If the handlers reject any one zone request, the whole reply becomes
                        ' exception 3, even when other registers succeeded.
                        For Each Zone As ZoneRequest In ZoneReq.ZoneRequests
                            If Zone.RequestResult <> ZoneRequest.eRequestResult.rrNoError Then
                                'Not valid
                                FanucError = eFanucError.errIllegalParameterValue
                                Exit For
                            End If
                        Next
                    End If
                    'Request from Controller program
                    If (FanucError = eFanucError.errNone) Then
                        'No error
                        Select Case FunctionCode
                            ' The reply is the address, the function, a byte count, two bytes per
                            ' register and the CRC, so 5 + 2n bytes; e.g. 11 bytes for three
                            ' registers. With no error, each register added exactly one
                            ' ZoneRequest, so request i fills data bytes 3+2i and 4+2i.
                            Case 3 'Read Holding Register Response
                                ReDim TransmitArray((5 + (RegisterCount * 2)) - 1)
                                TransmitArray(0) = DestinationID
                                TransmitArray(1) = FunctionCode
                                TransmitArray(2) = RegisterCount * 2
                                For LoopCtr As Integer = 0 To ZoneReq.ZoneRequests.Count - 1
                                    Select Case ZoneReq.ZoneRequests(LoopCtr).ParameterTyp
                                        Case ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2
                                            ' State words and clamp temperature are sent as their
                                            ' raw Value, split into high and low byte, without
                                            ' scaling by ten.
                                            TransmitArray((3 + LoopCtr * 2)) = CByte(Int(ZoneReq.ZoneRequests(LoopCtr).Value * &H1 / &H100))
                                            TransmitArray((3 + (LoopCtr * 2)) + 1) = CByte(ZoneReq.ZoneRequests(LoopCtr).Value * &H1 Mod &H100)
                                            If ZoneReq.ZoneRequests(LoopCtr).ParameterTyp = ZoneRequest.eParameterTyp.ptFanucStateWord1 Then
                                                Me.WriteTextToFile("Zone=" & ZoneReq.ZoneRequests(LoopCtr).ZoneNo.ToString & ", SW1=" & ZoneReq.ZoneRequests(LoopCtr).Value.ToString)
                                            Else
                                                Me.WriteTextToFile("Zone=" & ZoneReq.ZoneRequests(LoopCtr).ZoneNo.ToString & ", SW2=" & ZoneReq.ZoneRequests(LoopCtr).Value.ToString)
                                            End If
                                        Case Else
                                            If ZoneReq.ZoneRequests(LoopCtr).Value = -2 Then
                                                TransmitArray((3 + LoopCtr * 2)) = &HFF
                                                TransmitArray((3 + (LoopCtr * 2)) + 1) = &HF6
                                            Else
                                                ' Other values are scaled by ten and sent as a
                                                ' 16-bit two's complement word. For example, 23.5
                                                ' becomes 235 (00 EB), and -5.0 becomes -50, which
                                                ' is masked to 65486 (FF CE).
                                                TransmitArray((3 + LoopCtr * 2)) = (CInt(ZoneReq.ZoneRequests(LoopCtr).Value * &HA) And &HFFFF) \ &H100
                                                TransmitArray((3 + (LoopCtr * 2)) + 1) = CInt(ZoneReq.ZoneRequests(LoopCtr).Value * &HA) And &HFF
                                            End If
                                    End Select
                                Next
                            Case 6, 8 'Write-Single Register und Loop Back Test
                                ' Replies to functions 6 and 8 echo the request, and the CRC
                                ' recomputed below comes out the same.
                                ReDim TransmitArray((ReceiveArray.Length - 1))
                                System.Array.Copy(ReceiveArray, 0, TransmitArray, 0, ReceiveArray.Length)
                            Case 16 'writing
                                ' The function 16 reply is the address, the function, the start
                                ' address and the register count from the request, plus a new CRC:
                                ' 8 bytes in all.
                                ReDim TransmitArray(7)
                                System.Array.Copy(ReceiveArray, 0, TransmitArray, 0, 6)
                            Case 4 To 5, 7, 9 To 15
                                'unsupported function codes, will never happen
                        End Select
                    Else
                        'Error in reception telegram
                        ReDim TransmitArray(4)
                        ' The exception reply is 5 bytes: the address, the function code with bit
                        ' 7 set (e.g. 6 becomes 134), the exception code and the CRC.
                        TransmitArray(0) = DestinationID
                        TransmitArray(1) = FunctionCode + 128
                        TransmitArray(2) = FanucError
                        RaiseEvent DebugInfo(String.Format("Error: ZoneNr {0}, Func: {1}, FanucErr: {2}", DestinationID, FunctionCode, FanucError))
                    End If

                    'Transmition telegramm prepare
                    Dim ResultCRCTransmit() As Byte = CalculateCRC16(TransmitArray, TransmitArray.Length - 2)
                    ' The CRC low byte goes before the high byte, the same order that is checked
                    ' on receive.
                    TransmitArray(TransmitArray.Length - 1) = ResultCRCTransmit(0)
                    TransmitArray(TransmitArray.Length - 2) = ResultCRCTransmit(1)
                    If Me.m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                        'Send to Device
                        ' send BYTE request to ZONE via RS485
                        If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Or clsMain.isPicoMOD_A9_installed Then
                            ' RTS is raised while sending on RS485 or when isPicoMOD_A9_installed
                            ' is set, and it is dropped after the pause.
                            m_IO.RtsEnable = True
                        End If
                        m_IO.Write(TransmitArray, 0, TransmitArray.Length)
                        ' The 25 ms pause before RTS drops gives the written bytes time to leave
                        ' the port. At 9600 baud with 10 bits per byte, that covers about 24
                        ' bytes.
                        Threading.Thread.Sleep(25)
                        If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Or clsMain.isPicoMOD_A9_installed Then
                            m_IO.RtsEnable = False
                        End If
                        Me.WriteByteToFile(TransmitArray, True)
                    Else
                        ' TCP replies go to the stream of the client the frame came from.
                        SGMStreamWriter.Write(TransmitArray, 0, TransmitArray.Length)
                        SGMStreamWriter.Flush()
                        Me.WriteByteToFile(TransmitArray, True)

                    End If

                    ' Removes everything up to the end of the answered frame, including any
                    ' skipped noise before it. For example, a 20-byte buffer with a frame at 3..10
                    ' keeps the 9 bytes at 11..19.
                    If (m_Buffer.Length = ProtocolEndIndex + 1) Then
                        'Keine weiteren Daten mehr vorhanden
                        m_Buffer = Nothing
                    Else
                        Dim NewProtocolWithoutAddress_byte() As Byte
                        ReDim NewProtocolWithoutAddress_byte(m_Buffer.Length - ProtocolEndIndex - 2)
                        System.Array.Copy(m_Buffer, ProtocolEndIndex + 1, NewProtocolWithoutAddress_byte, 0, m_Buffer.Length - (ProtocolEndIndex + 1))
                        m_Buffer = NewProtocolWithoutAddress_byte
                    End If
                    If m_Buffer Is Nothing Then
                        Me.WriteTextToFile("Buffer is empty")
                    Else
                        Me.WriteTextToFile("New Buffer lenght = " & m_Buffer.Length.ToString)
                    End If
                    ' Loops again while bytes remain, since one segment may carry several frames.
                    AbortMain = (m_Buffer Is Nothing)
                Else
                    ' With no complete frame found, the loop ends and the bytes wait for the next
                    ' receive. MaxFrameLength is 9 + 65535 * 2 = 131079, the longest function 16
                    ' frame, so the cap bounds memory when noise keeps arriving.
                    If m_Buffer.Length > MaxFrameLength Then
                        'Older bytes can no longer be the start of a complete telegram
                        Dim RemainingBuffer(MaxFrameLength - 1) As Byte
                        System.Array.Copy(m_Buffer, m_Buffer.Length - MaxFrameLength, RemainingBuffer, 0, MaxFrameLength)
                        m_Buffer = RemainingBuffer
                    End If
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            ' A failure is logged and ends this pass, and any remaining frames wait for the next
            ' receive.
            RaiseEvent LogEntry("Main Process: " & ex.ToString)
            ' If a frame had already been found, it is dropped from the buffer, so the same
            ' failing frame is not retried on every later pass.
            If ProtocolStartIndex <> -1 AndAlso Not (m_Buffer Is Nothing) AndAlso m_Buffer.Length > ProtocolEndIndex Then
                If (m_Buffer.Length = ProtocolEndIndex + 1) Then
                    m_Buffer = Nothing
                Else
                    Dim RemainingAfterError(m_Buffer.Length - ProtocolEndIndex - 2) As Byte
                    System.Array.Copy(m_Buffer, ProtocolEndIndex + 1, RemainingAfterError, 0, RemainingAfterError.Length)
                    m_Buffer = RemainingAfterError
                End If
            End If
        End Try
#End Region
    End Sub
    Public ReadOnly Property ProtocolTyp() As Protocols.eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return (m_ProtocolTyp)
        End Get
    End Property
    Public ReadOnly Property InterfaceTyp() As Protocols.eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return (m_InterfaceTyp)
        End Get
    End Property
    ''' <summary>
    ''' In serial mode this clears both buffers and closes the port if it is open. In TCP mode it
    ''' closes the client, aborts the worker thread and stops the listener, each in its own Try so
    ''' that one failure does not skip the others.
    ''' </summary>
    Public Sub Close() Implements IProtocol.Close
        If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
            If Not (m_IO Is Nothing) Then
                If m_IO.IsOpen Then
                    m_IO.DiscardInBuffer()
                    m_IO.DiscardOutBuffer()
                    m_IO.Close()
                End If
            End If
        Else
            Try 'Laufenden Socket schließen
                m_TCPClient.Close()
            Catch ex As Exception
            End Try
            Try 'Thread-Prozess beenden
                m_TCPServerThread.Abort()
            Catch ex As Exception
            End Try
            Try 'Thread-Server beenden
                m_TCPServer.Stop()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that m_IO_DataReceived is wired to whatever port Init assigns.
    ''' </summary>
    Private WithEvents m_IO As IO.Ports.SerialPort
    ''' <summary>
    ''' Runs on the serial port's event thread: it appends every waiting byte to m_Buffer, then
    ''' parses. With ReceivedBytesThreshold at 1 it may run several times per frame, and MainProcess
    ''' leaves partial frames in place.
    ''' </summary>
    Private Sub m_IO_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_IO.DataReceived
        With m_IO
            Dim BytesInBuffer As Integer = .BytesToRead
            If BytesInBuffer > 0 Then
                If (m_Buffer Is Nothing) Then
                    ReDim m_Buffer(BytesInBuffer - 1)
                    .Read(m_Buffer, 0, BytesInBuffer)
                Else
                    Dim OldBufferLength As Integer = m_Buffer.Length
                    ' ReDim Preserve grows the buffer by the waiting count and Read fills the new
                    ' tail; e.g. 3 old bytes plus 5 waiting gives 8.
                    ReDim Preserve m_Buffer(m_Buffer.Length - 1 + BytesInBuffer)
                    .Read(m_Buffer, OldBufferLength, BytesInBuffer)
                End If
            End If
        End With
        Me.WriteByteToFile(m_Buffer, False)
        MainProcess()
    End Sub



    Private Sub WriteTextToFile(ByVal Text As String)
    End Sub
    Private Sub WriteByteToFile(ByVal Bytes() As Byte, ByVal SendOperation As Boolean)
    End Sub

End Class
