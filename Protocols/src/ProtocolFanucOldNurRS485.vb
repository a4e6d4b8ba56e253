Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports System.IO.Ports

''' <summary>
''' Acts as a slave for several zones in the Modbus RTU frame layout, over a serial port or a UDP
''' socket. Received bytes are gathered in m_Buffer by m_IO_DataReceived or UDPServerWorker.
''' MainProcess cuts CRC-checked frames out of that buffer, turns reads and writes into a
''' DeviceRequest raised through ParameterRequest, and sends back a normal or exception reply. Init
''' opens the port or socket and Close releases it.
''' </summary>
Public Class ProtocolFanucOldNurRS485
    Implements IProtocol

    ''' <summary>
    ''' These values are sent as the exception code byte of an error reply, so they must keep these
    ''' numbers.
    ''' </summary>
    Private Enum eFanucError
        errNone = 0
        errIllegalFunction = 1
        errIllegalParameter = 2
        errIllegalParameterValue = 3
        errInternalError = 4
    End Enum
    Public Enum eApplicationType
        atDevice
        atGUI
    End Enum
    ''' <summary>
    ''' Semicolon-separated list of allowed setting strings, split again each time
    ''' PossibleSettingStrings is read.
    ''' </summary>
    Private m_SettingStrings As String
    Private m_DefaultSetting As String
    ''' <summary>
    ''' Highest slave address accepted. A frame is only recognised when its first byte lies in 1 to
    ''' this count, and that byte is used as the zone number.
    ''' </summary>
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp
    ''' <summary>
    ''' Used both as Name and as the start of ToString.
    ''' </summary>
    Private Const ConstNAME As String = "FANUC Modb."

    'Debug
    Public Event LogDebugEntry As IProtocol.LogDebugEntryEventHandler Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection As IProtocol.LogMoxaConnectionEventHandler Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo As IProtocol.DebugInfoEventHandler Implements IProtocol.DebugInfo
    'Normal Hinweise
    Public Event LogEntry As IProtocol.LogEntryEventHandler Implements IProtocol.LogEntry
    Public Event DataDiscarded As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived As IProtocol.DataReceivedEventHandler Implements IProtocol.DataReceived
    Public Event DataSend As IProtocol.DataSendEventHandler Implements IProtocol.DataSend

    Private m_UDPServer As UdpClient
    Private m_UDPServerThread As Thread
    ''' <summary>
    ''' Used both as the local listening port and as the destination port of every UDP reply.
    ''' </summary>
    Private m_UDPPort As Integer
    ''' <summary>
    ''' Address of the sender of the most recent datagram. Replies go to this address, so with
    ''' several senders a reply goes to whichever one sent last.
    ''' </summary>
    Private m_UDP_SGM_IPAddress As String

    ''' <summary>
    ''' Declared WithEvents so that m_IO_DataReceived is bound to whichever SerialPort Init assigns
    ''' here.
    ''' </summary>
    Private WithEvents m_IO As SerialPort
    ''' <summary>
    ''' Holds received bytes not yet consumed, and Nothing means empty. The receive handlers append
    ''' to it, and MainProcess trims it after each frame or drops leading bytes that cannot start a
    ''' frame.
    ''' </summary>
    Private m_Buffer() As Byte
    Private m_CallbackBuffer(999) As Byte

    'Parameteranfordeungen an das Gerät
    Public Event ParameterRequest As IProtocol.RequestFromDeviceEventHandler Implements IProtocol.RequestFromDevice

    ''' <summary>
    ''' Only stores the settings; no port is opened until Init.
    ''' </summary>
    Friend Sub New(ByVal Typ As Protocols.eProtocolTyp, ByVal InterfaceTyp As Protocols.eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        MyBase.New()
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
    End Sub

    ''' <summary>
    ''' Gives for example "FANUC Modb. (RS485)". An interface type not listed leaves the bare name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Text As String = ConstNAME
        Select Case (m_InterfaceTyp)
            Case Protocols.eInterfaceTyp.itRS232 : Text &= " (RS232)"
            Case Protocols.eInterfaceTyp.itRS485 : Text &= " (RS485)"
            Case Protocols.eInterfaceTyp.itTTY : Text &= " (TTY)"
            Case Protocols.eInterfaceTyp.itTCP : Text &= " (TCP)"
        End Select
        Return Text
    End Function

    ''' <summary>
    ''' The value lives in clsMain rather than in this instance, so setting it here changes what
    ''' every other reader of clsMain.ApplicationType sees.
    ''' </summary>
    Public Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
        Get
            Return clsMain.ApplicationType
        End Get
        Set(ByVal Value As IProtocol.eApplicationType)
            clsMain.ApplicationType = Value
        End Set
    End Property

    Public ReadOnly Property DefaultSettingString() As String Implements IProtocol.DefaultSettingString
        Get
            Return m_DefaultSetting
        End Get
    End Property

    ''' <summary>
    ''' Computes the Modbus CRC-16 (start &amp;HFFFF, reflected polynomial &amp;HA001) over the
    ''' first ByteCount bytes and returns {high byte, low byte}. Callers compare and store index 1
    ''' first because the low byte goes first on the wire.
    ''' </summary>
    Private Function CalculateCRC16(ByVal Data() As Byte, ByVal ByteCount As Integer) As Byte()
        Dim crcReg As Long = &HFFFF, lsb As Long
        Dim i As Integer, j As Integer

        For i = 0 To ByteCount - 1
            ' Worked step: crcReg &HFFFF Xor data byte &H01 gives &HFFFE. The first shift yields
            ' &H7FFF, and the second shifts out a 1 and gives &H3FFF Xor &HA001 = &H9FFE.
            crcReg = crcReg Xor Data(i)
            For j = 0 To 7
                lsb = crcReg And &H1
                ' Clearing bit 0 first makes the division by 2 exact, so this is a one-bit right
                ' shift in integer terms.
                crcReg = ((crcReg And &HFFFEL) / 2) And &H7FFF
                If lsb > 0 Then crcReg = crcReg Xor &HA001
            Next
        Next

        ' Int(.../256) and Mod 256 split the 16-bit register into its high and low byte.
        Dim RetValue As Byte() = New Byte() {Int(crcReg / 256), crcReg Mod 256}
        Return RetValue
    End Function
    ''' <summary>
    ''' Returns True once the port or socket is open. On any exception, such as a malformed setting
    ''' string or a busy port, it logs and returns False. DeviceZoneCount sets the address range
    ''' MainProcess accepts.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        ' Init always marks the application as a device.
        clsMain.ApplicationType = IProtocol.eApplicationType.Device
        Try
            If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                m_IO = New SerialPort(Port.ToString())
                With m_IO
                    ' For serial interfaces SettingString is "baud,databits,parity,stopbits", for
                    ' example "9600,8,N,1". Fewer than four fields raise an exception, which the
                    ' Catch turns into a False result.
                    .BaudRate = CInt(SettingString.Split(","c)(0))
                    .DataBits = CInt(SettingString.Split(","c)(1))
                    ' An unrecognised parity text leaves the SerialPort's default parity in place.
                    Select Case SettingString.Split(","c)(2).ToUpper
                        Case "E", "EVEN" : .Parity = Parity.Even
                        Case "O", "ODD" : .Parity = Parity.Odd
                        Case "N", "NONE" : .Parity = Parity.None
                    End Select
                    ' The number converts straight to the StopBits enum, so 1 gives one stop bit
                    ' and 2 gives two.
                    .StopBits = CInt(SettingString.Split(","c)(3))
                    .ReadBufferSize = 1024
                    .Handshake = Handshake.None
                    ' A threshold of 1 makes DataReceived fire as soon as any byte has arrived.
                    If Not clsMain.isLinux Then .ReceivedBytesThreshold = 1
                    .Open()
                End With
                RaiseEvent LogEntry("Init port COM" & Port.ToString & " successfull")
            Else
                ' For the TCP interface type a UDP listener is used instead. Any socket and worker
                ' thread left from an earlier Init are stopped first, with errors ignored, so Init
                ' can be called again.
                Try
                    If Not m_UDPServer Is Nothing Then
                        m_UDPServer.Close()
                        m_UDPServer = Nothing
                    End If
                Catch ex As Exception

                End Try
                Try
                    If Not m_UDPServerThread Is Nothing Then
                        m_UDPServerThread.Abort()
                        m_UDPServerThread = Nothing
                    End If
                Catch ex As Exception

                End Try
                ' Here SettingString holds only the port number, converted implicitly to Integer;
                ' a non-numeric string ends up in the outer Catch.
                m_UDPPort = SettingString
                m_UDPServer = New System.Net.Sockets.UdpClient(m_UDPPort, Net.Sockets.AddressFamily.InterNetwork)
                ' The worker thread blocks on Receive and calls MainProcess itself, so UDP frames
                ' are handled on that thread.
                m_UDPServerThread = New Thread(AddressOf UDPServerWorker)
                m_UDPServerThread.Start()
                RaiseEvent LogEntry("Init UDP port successfull")
            End If
            Return True
        Catch ex As Exception
            RaiseEvent LogEntry("Error init COM or UDP port: " & ex.ToString)
            Return False
        End Try
    End Function
    Private Sub UDPServerWorker()
        Try
            Dim ClientEndPoint As New IPEndPoint(IPAddress.Any, 0)
            While True
                Dim Data() As Byte
                ' Blocks until a datagram arrives and fills ClientEndPoint with its sender.
                Data = m_UDPServer.Receive(ClientEndPoint)
                m_UDP_SGM_IPAddress = ClientEndPoint.Address.ToString
                ' Datagrams are appended rather than treated as whole frames, so one frame may
                ' span several datagrams and one datagram may carry several frames.
                If m_Buffer Is Nothing Then
                    ReDim m_Buffer(Data.Length - 1)
                    Data.CopyTo(m_Buffer, 0)
                Else
                    Dim OldLength As Integer = m_Buffer.Length
                    ReDim Preserve m_Buffer(m_Buffer.Length - 1 + Data.Length)
                    Array.Copy(Data, 0, m_Buffer, OldLength, Data.Length)
                End If
                ' Replies are sent from inside this call, before the next Receive.
                MainProcess()
            End While
        Catch ex As Exception
            ' Close makes the blocked Receive end with an exception, so this path is also how the
            ' loop normally ends. Once the loop ends, it is never restarted here.
            RaiseEvent LogEntry("Error " & ex.ToString & " in UDPServerWorker")
            Try
                m_UDPServer.Close()
                m_UDPServerThread.Abort()
            Catch ex1 As Exception
            End Try
        End Try
    End Sub
    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property
    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            Return m_SettingStrings.Split(";"c)
        End Get
    End Property

    ''' <summary>
    ''' Consumes m_Buffer frame by frame. For each complete frame with a valid CRC it builds a
    ''' DeviceRequest, raises ParameterRequest, sends the reply over the active interface and
    ''' removes the frame. It repeats until the buffer is empty or holds no complete frame, and
    ''' incomplete data is trimmed and kept for the next call.
    ''' </summary>
    Private Sub MainProcess()
        Dim ReplyMessage() As Byte = Nothing
        Dim ReplyMessageLength As Integer
        Dim StartIndex As Integer = 0
        Dim EndIndex As Integer = 0
        Dim MessageLength As Integer = 0
        Dim myExit As Boolean = False
        Dim CRC16() As Byte
        Dim ActByte As Byte
        Dim Zone As Integer

        Dim Fanuc_FunctionCode As Integer
        Dim Fanuc_ErrorCode As eFanucError
        Dim Fanuc_ZoneNo As Integer

        Dim Fanuc_StartingParameterOffset As Integer
        Dim Fanuc_ParameterCount As Integer
        Dim Fanuc_Value As Double
        Dim Fanuc_ActParameterOffset As Integer

        Dim Fanuc_ParameterValue As Double
        Dim Fanuc_ParameterOffset As Integer

        Dim DeviceRequest As DeviceRequest

        Dim HI_Byte As Integer
        Dim LO_Byte As Integer

        Dim ReceivedValue As Double
        Dim RegisterCount As Integer
        Dim I As Integer

        Dim CRC16_H As Byte
        Dim CRC16_L As Byte

        Dim TestMessage() As Byte
        Dim ByteCount As Integer
        Dim I1 As Integer
        Dim MasterZoneNo As Integer
        Dim HI_Wert As Integer

        Dim ZoneReq As ZoneRequest

        Dim RegisterIndex As Integer

        Dim ByteIndex As Integer
        Dim ReplyByteCount As Integer
        Dim PendingIndex As Integer

        Try
            Do Until myExit
                StartIndex = -1
                EndIndex = -1
                MessageLength = -1
                PendingIndex = -1
                ' Every accepted frame is at least 8 bytes long, so shorter data waits for more
                ' input.
                If m_Buffer.Length < 8 Then Exit Sub
                'Main Message: Message ID Start End CRC_H CRC_L
                'Prüfung der Startbedingung
                For I1 = 0 To m_Buffer.Length - 8
                    ' Scans each offset that could start an 8-byte frame. A start needs an address
                    ' in 1 to m_DeviceZoneCount and a known function code, and the first offset
                    ' whose CRC also matches wins.
                    If (m_Buffer(I1) >= 1 And m_Buffer(I1) <= m_DeviceZoneCount) Then
                        Select Case (m_Buffer(I1 + 1)) 'FunctionCode
                            ' Functions 3, 6 and 8 use a fixed 8-byte frame: address, function,
                            ' two 16-bit words, CRC low, CRC high.
                            Case 3, 6, 8
                                ReDim TestMessage(7)
                                For I = 0 To 7
                                    TestMessage(I) = m_Buffer(I1 + I)
                                Next
                                CRC16 = CalculateCRC16(TestMessage, 6)
                                ' A failed CRC just moves the scan on by one byte, so a stray
                                ' matching address byte does not stop the search.
                                If (TestMessage(TestMessage.Length - 2) = CRC16(1)) And (TestMessage(TestMessage.Length - 1) = CRC16(0)) Then
                                    StartIndex = I1
                                    EndIndex = StartIndex + 1 + 6
                                    MessageLength = EndIndex - StartIndex + 1
                                    Exit For
                                Else
                                    StartIndex = -1
                                    EndIndex = -1
                                    MessageLength = -1
                                End If
                            Case 16
                                ' Bytes 4 and 5 hold the register count, not a byte count. The
                                ' frame is address, function, start (2), count (2), a byte-count
                                ' byte, 2 bytes per register and CRC (2), so 9 + 2 × count bytes,
                                ' e.g. 13 bytes for 2 registers.
                                ByteCount = (m_Buffer(I1 + 4) * 256 + m_Buffer(I1 + 5))
                                MessageLength = 9 + ByteCount * 2
                                ' A frame that would run past the buffer end is not complete yet.
                                ' The first such offset is remembered so that its bytes are kept.
                                If I1 + MessageLength <= m_Buffer.Length Then
                                    ReDim TestMessage(MessageLength - 1)
                                    For I = 0 To MessageLength - 1
                                        TestMessage(I) = m_Buffer(I1 + I)
                                    Next
                                    CRC16 = CalculateCRC16(TestMessage, MessageLength - 2)
                                    If (TestMessage(TestMessage.Length - 2) = CRC16(1)) And (TestMessage(TestMessage.Length - 1) = CRC16(0)) Then
                                        StartIndex = I1
                                        EndIndex = StartIndex + TestMessage.Length - 1
                                        Exit For
                                    Else
                                        StartIndex = -1
                                        EndIndex = -1
                                        MessageLength = -1
                                    End If
                                Else
                                    If PendingIndex = -1 Then PendingIndex = I1
                                    StartIndex = -1
                                    EndIndex = -1
                                    MessageLength = -1
                                End If
                        End Select
                    End If
                Next
                ' No complete frame was found, so only bytes that can no longer begin one are
                ' dropped, and the method waits for more data.
                If StartIndex = -1 Then
                    'Bytes vor einem noch unvollständigen Telegramm verwerfen
                    If PendingIndex = -1 Then PendingIndex = m_Buffer.Length - 7
                    ' When PendingIndex is 0 nothing is dropped.
                    If PendingIndex > 0 Then
                        Dim Remaining(m_Buffer.Length - PendingIndex - 1) As Byte
                        Array.Copy(m_Buffer, PendingIndex, Remaining, 0, Remaining.Length)
                        m_Buffer = Remaining
                    End If
                    Exit Sub
                End If
                'Bestimmung der Zonennummer
                MasterZoneNo = TestMessage(0)

                Fanuc_ZoneNo = TestMessage(0)
                Fanuc_FunctionCode = TestMessage(1)
                Fanuc_ErrorCode = eFanucError.errNone

                HI_Byte = TestMessage(2)
                LO_Byte = TestMessage(3)
                ' Bytes 2 and 3 form the big-endian start register, or the single parameter for
                ' function 6.
                Fanuc_StartingParameterOffset = HI_Byte * 256 + LO_Byte
                ' For function 6, bytes 4 and 5 are a value with one decimal place, e.g. 0x00 0xFA
                ' = 250 becomes 25.0. Zero skips the division.
                ReceivedValue = ((TestMessage(4) * 256 + TestMessage(5)))
                If ReceivedValue <> 0 Then ReceivedValue = ReceivedValue / 10
                Fanuc_ActParameterOffset = Fanuc_StartingParameterOffset
                ' The same word is the register count for functions 3 and 16.
                Fanuc_ParameterCount = ((TestMessage(4)) * 256 + TestMessage(5))
                Fanuc_Value = Fanuc_StartingParameterOffset
                Fanuc_ParameterValue = ((TestMessage(4) * 256 + TestMessage(5)))
                DeviceRequest = Nothing
                CRC16 = Nothing


                ' Builds the DeviceRequest for the frame. Any register outside the allowed set
                ' marks the whole frame as an illegal parameter, but the loops still run to their
                ' end.
                Select Case Fanuc_FunctionCode
                    ' Function 8 creates no request and is answered below by echoing the frame.
                    Case 8 'Nachricht nicht bearbeiten, nur evtl. Event für told auslösen

                    Case 6 'Schreiben
                        DeviceRequest = New DeviceRequest(Me)
                        Select Case CType(Fanuc_StartingParameterOffset, ZoneRequest.eParameterTyp)
                            Case ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucLimitValueHigh, ZoneRequest.eParameterTyp.ptElotechSensor, ZoneRequest.eParameterTyp.ptFanucTempUnit, ZoneRequest.eParameterTyp.ptFanucAdaption
                                ' The word &HFFEC, which is -20 as a signed 16-bit value and so
                                ' -2.0 at one decimal place, is the only pattern read as negative.
                                ' Every other word is read as unsigned.
                                If TestMessage(4) = 255 And TestMessage(5) = 236 Then ReceivedValue = -2
                                ' Writes are requested as permanent parameter writes for this
                                ' zone.
                                DeviceRequest.AddZoneRequest(Fanuc_ZoneNo, CType(Fanuc_StartingParameterOffset, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, ReceivedValue)
                            Case Else
                                Fanuc_ErrorCode = eFanucError.errIllegalParameter
                        End Select
                    Case 16 'Write multiple
                        DeviceRequest = New DeviceRequest(Me)

                        RegisterIndex = 0
                        For I = Fanuc_StartingParameterOffset To Fanuc_StartingParameterOffset + Fanuc_ParameterCount - 1 'Anzahl der Register xU16
                            RegisterIndex += 1
                            ' Register data starts after the byte-count byte at index 6, so the
                            ' n-th register occupies bytes 7+2(n-1) and 8+2(n-1); for example, the
                            ' third register is at 11 and 12.
                            ByteIndex = 7 + (RegisterIndex - 1) * 2
                            If TestMessage(ByteIndex) = 255 And TestMessage(ByteIndex + 1) = 236 Then
                                ReceivedValue = -2
                            Else
                                ReceivedValue = ((TestMessage(ByteIndex) * 256 + TestMessage(ByteIndex + 1)))
                                If ReceivedValue <> 0 Then ReceivedValue = ReceivedValue / 10
                            End If


                            Select Case CType(I, ZoneRequest.eParameterTyp)
                                Case ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucLimitValueHigh, ZoneRequest.eParameterTyp.ptElotechSensor, ZoneRequest.eParameterTyp.ptFanucTempUnit, ZoneRequest.eParameterTyp.ptFanucAdaption
                                    DeviceRequest.AddZoneRequest(Fanuc_ZoneNo, CType(I, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, ReceivedValue)
                                Case Else
                                    Fanuc_ErrorCode = eFanucError.errIllegalParameter
                            End Select

                        Next
                    Case 3 'Lesen
                        DeviceRequest = New DeviceRequest(Me)
                        For I = Fanuc_StartingParameterOffset To Fanuc_StartingParameterOffset + Fanuc_ParameterCount - 1
                            Select Case I
                                ' Only these register numbers can be read. Each produces one
                                ' ZoneRequest in register order, and the reply relies on that
                                ' order to place the values.
                                Case 1 To 6, 26, 27, 94, 200
                                    DeviceRequest.AddZoneRequest(Fanuc_ZoneNo, CType(I, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, 0)
                                Case Else
                                    Fanuc_ErrorCode = eFanucError.errIllegalParameter
                            End Select
                        Next

                    Case Else
                        'Illegal Function
                        Fanuc_ErrorCode = eFanucError.errIllegalFunction
                End Select

                If Fanuc_ErrorCode = eFanucError.errNone And Fanuc_FunctionCode <> 8 Then
                    ' Results are read as soon as the event returns, so handlers must fill Value
                    ' and RequestResult of each ZoneRequest before returning. Any result other
                    ' than rrNoError turns the reply into exception code 3.
                    RaiseEvent ParameterRequest(DeviceRequest)
                    For Each ZoneReq In DeviceRequest.ZoneRequests
                        If ZoneReq.RequestResult <> ZoneRequest.eRequestResult.rrNoError Then
                            Fanuc_ErrorCode = eFanucError.errIllegalParameterValue
                            Exit For
                        End If
                    Next
                End If

                If Fanuc_ErrorCode = eFanucError.errNone Then 'Wert vorhanden
                    Select Case (Fanuc_FunctionCode)
                        Case 3 'Lesen
                            ' A read reply is address, function, byte count, 2 bytes per register
                            ' and CRC (2), so 5 + 2 × count bytes.
                            ReDim ReplyMessage(4 + 1 + Fanuc_ParameterCount * 2 - 1)
                            ReplyMessage(0) = MasterZoneNo
                            ReplyMessage(1) = Fanuc_FunctionCode
                            ReplyMessage(2) = Fanuc_ParameterCount * 2
                            For I = 0 To DeviceRequest.ZoneRequests.Count - 1
                                Select Case DeviceRequest.ZoneRequests.Item(I).ParameterTyp
                                    ' These three types are sent as raw 16-bit words, without the
                                    ' tenfold scaling.
                                    Case ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2
                                        ReplyMessage(3 + I * 2) = Int(DeviceRequest.ZoneRequests.Item(I).Value * 1 / 256)
                                        ReplyMessage(3 + I * 2 + 1) = (DeviceRequest.ZoneRequests.Item(I).Value * 1) Mod 256
                                    Case Else
                                        ' A value of -2 is sent as 255, 246.
                                        If DeviceRequest.ZoneRequests.Item(I).Value = -2 Then
                                            ReplyMessage(3 + I * 2) = 255
                                            ReplyMessage(3 + I * 2 + 1) = 246
                                        Else
                                            ' Other values are sent with one decimal place as
                                            ' 16-bit two's complement. For example, 25.0 gives 250
                                            ' = 0x00 0xFA, and -5.0 gives -50, masked to 65486 =
                                            ' 0xFF 0xCE.
                                            ReplyMessage(3 + I * 2) = (CInt(DeviceRequest.ZoneRequests.Item(I).Value * 10) And &HFFFF) \ 256
                                            ReplyMessage(3 + I * 2 + 1) = CInt(DeviceRequest.ZoneRequests.Item(I).Value * 10) And &HFF
                                        End If
                                End Select
                            Next

                        ' Single writes and function 8 are answered by echoing the request. Its
                        ' CRC is recalculated below but comes out the same.
                        Case 6, 8 'Schreiben
                            ReDim ReplyMessage(TestMessage.Length - 1)
                            Array.Copy(TestMessage, 0, ReplyMessage, 0, TestMessage.Length)
                        ' The write-multiple reply echoes address, function, start register and
                        ' register count, followed by a new CRC.
                        Case 16 'Write multiple
                            ReDim ReplyMessage(8 - 1)
                            Array.Copy(TestMessage, 0, ReplyMessage, 0, 6)
                        Case Else
                            'Nothing to do


                    End Select
                Else 'Fehler aufgetreten
                    ' An exception reply is five bytes: address, function with bit 7 set, error
                    ' code and CRC. For example, reading an unsupported register with function 3
                    ' yields function byte 0x83 and code 2.
                    ReDim ReplyMessage(4)
                    ReplyMessage(0) = MasterZoneNo
                    ReplyMessage(1) = Fanuc_FunctionCode + 128
                    ReplyMessage(2) = Fanuc_ErrorCode
                End If
                ' The CRC covers all but the last two bytes and is stored low byte first, matching
                ' the check made during the scan.
                CRC16 = CalculateCRC16(ReplyMessage, ReplyMessage.Length - 2)
                ReplyMessage(ReplyMessage.Length - 1) = CRC16(0)
                ReplyMessage(ReplyMessage.Length - 2) = CRC16(1)


                If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                    ' On RS485, RTS is raised around the write to switch the line to transmit,
                    ' then dropped so the port listens again.
                    If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Then
                        m_IO.RtsEnable = True
                    End If
                    m_IO.Write(ReplyMessage, 0, ReplyMessage.Length)

                    If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Then
                        m_IO.RtsEnable = False
                    End If
                Else
                    ' UDP replies go to the last sender's address at m_UDPPort, not to the
                    ' sender's own source port.
                    m_UDPServer.Send(ReplyMessage, ReplyMessage.Length, m_UDP_SGM_IPAddress, m_UDPPort)
                End If

                'From Buffer begin
                If m_Buffer.Length = EndIndex + 1 Then
                    ' The frame ended at the last buffered byte, so the buffer is emptied, which
                    ' also ends the loop.
                    m_Buffer = Nothing
                Else
                    ' Otherwise only the bytes after the frame are kept, and any bytes before
                    ' StartIndex are discarded along with it.
                    Dim DataFrame(m_Buffer.Length - EndIndex - 2) As Byte
                    Array.Copy(m_Buffer, EndIndex + 1, DataFrame, 0, m_Buffer.Length - EndIndex - 1)
                    m_Buffer = DataFrame
                End If
                If m_Buffer Is Nothing Then
                End If
                ' The loop continues while data remains, so several frames from one read are each
                ' answered in turn.
                myExit = m_Buffer Is Nothing
            Loop
        Catch ex As Exception
            ' An exception raised before the trimming step leaves the current frame in m_Buffer
            ' and ends this call.
            RaiseEvent LogEntry("Main Process: " & ex.ToString)
        End Try
    End Sub

    Public ReadOnly Property ProtocolTyp() As Protocols.eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return m_ProtocolTyp
        End Get
    End Property
    Public ReadOnly Property InterfaceTyp() As Protocols.eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return m_InterfaceTyp
        End Get
    End Property

    ''' <summary>
    ''' For serial interfaces, pending input and output are discarded before the port is closed. For
    ''' UDP, both the socket and the worker thread are stopped with errors ignored, so Close also
    ''' returns quietly when Init never ran or failed.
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
            Try
                ' Closing the socket ends the blocked Receive in UDPServerWorker.
                m_UDPServer.Close()
            Catch ex As Exception

            End Try
            Try
                m_UDPServerThread.Abort()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on the SerialPort event thread. It appends all bytes available at this moment to
    ''' m_Buffer, then lets MainProcess handle whatever complete frames are there.
    ''' </summary>
    Private Sub m_IO_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_IO.DataReceived
        Dim Buffer() As Byte
        Dim BytesToRead As Integer
        Dim OldLength As Integer
        With m_IO
            BytesToRead = .BytesToRead
            If BytesToRead > 0 Then
                If m_Buffer Is Nothing Then
                    ReDim m_Buffer(BytesToRead - 1)
                    .Read(m_Buffer, 0, BytesToRead)
                Else
                    OldLength = m_Buffer.Length
                    ReDim Preserve m_Buffer(m_Buffer.Length - 1 + BytesToRead)
                    .Read(m_Buffer, OldLength, BytesToRead)
                End If
            End If
        End With
        MainProcess()
    End Sub

End Class
