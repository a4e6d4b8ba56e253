Imports System.IO.Ports
Imports System.Threading
Imports Protocols

''' <summary>
''' Implements IProtocol as a TCP client. A background thread connects to the configured host and
''' port and appends received bytes to m_Buffer. MainProcess then cuts the buffer into 14-byte
''' request frames, raises RequestFromDevice for each, and writes a reply or NAK back on the same
''' socket.
''' </summary>
Public Class ProtocolEngelTCP
    Implements IProtocol

#Region "Private fields"
    ''' <summary>
    ''' Semicolon-separated list returned by PossibleSettingStrings.
    ''' </summary>
    Private m_SettingStrings As String
    Private m_DefaultSetting As String
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_ProtocolTyp As eProtocolTyp
    Private m_InterfaceTyp As eInterfaceTyp

    Private Const ConstNAME As String = "Engel"
    Private m_FirstZoneNo As Integer

#End Region '"Private fields"

#Region "Events"
    Public Event LogDebugEntry(ByVal DebugLogText As String) Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection(ByVal connected As Boolean) Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo(ByVal Status As String) Implements IProtocol.DebugInfo
    Public Event LogEntry(ByVal LogText As String) Implements IProtocol.LogEntry
    Public Event DataError As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived(ByVal DataHexStr As String) Implements IProtocol.DataReceived
    Public Event DataSend(ByVal DataHexStr As String) Implements IProtocol.DataSend
#End Region 'Events

#Region "Threads"
    ''' <summary>
    ''' Runs TCPWorker; Init replaces it and Close aborts it.
    ''' </summary>
    Private m_EthernetThread As Thread
#End Region 'Threads

#Region "TCP Specific Variables"
    ''' <summary>
    ''' Recreated on every connection attempt in TCPWorker; MainProcess and SendNAK write replies to
    ''' its stream.
    ''' </summary>
    Private m_TCPClient As Net.Sockets.TcpClient
    ''' <summary>
    ''' Overwritten by Init from the "host,port" setting string before the worker starts.
    ''' </summary>
    Private m_TCPMoxaIP As String = "172.25.254.30"
    Private m_TCPMoxaPort As Integer = 4001
#End Region '"TCP Specific Variables"

#Region "Common Specific Variables"
    ''' <summary>
    ''' Holds received bytes not yet consumed as frames. Only the worker thread touches it:
    ''' TCPWorker appends and MainProcess trims from the front. Its content survives reconnects and
    ''' is set to Nothing only when MainProcess fails.
    ''' </summary>
    Private m_Buffer As Byte()
#End Region 'Common Specific Variables

    ''' <summary>
    ''' Raised ByRef with each decoded frame; the reply is built from the Value, flags and
    ''' RequestResult that handlers leave in the zone requests.
    ''' </summary>
    Private Event ParameterRequest(ByRef Req As DeviceRequest) Implements IProtocol.RequestFromDevice

    Public Enum eApplicationType
        atDevice = 0
        atGUI = 1
    End Enum

    Friend Sub New(ByVal Typ As eProtocolTyp, ByVal InterfaceTyp As eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
    End Sub

    ''' <summary>
    ''' Yields the protocol name with a suffix chosen by interface type; an interface type not
    ''' listed returns the bare name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Result As String = ConstNAME
        Select Case m_InterfaceTyp
            Case eInterfaceTyp.itRS232
                Result &= " (RS232)"
            Case eInterfaceTyp.itRS485
                Result &= " (RS485)"
            Case eInterfaceTyp.itTTY
                Result &= " (TTY)"
            Case eInterfaceTyp.itTCP
                Result &= " (Moxa)"
        End Select
        Return Result
    End Function

#Region "Properties"
    ''' <summary>
    ''' Backed by shared state in clsMain rather than a field, so setting it affects every user of
    ''' clsMain; Init forces it to Device.
    ''' </summary>
    Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
        Get
            Return clsMain.ApplicationType
        End Get
        Set(ByVal value As IProtocol.eApplicationType)
            clsMain.ApplicationType = value
        End Set
    End Property

    Public ReadOnly Property DefaultSettingString() As String Implements IProtocol.DefaultSettingString
        Get
            Return m_DefaultSetting
        End Get
    End Property
#End Region '"Properties"

    ''' <summary>
    ''' Only the TCP interface type is handled, and SettingString must be "host,port". A missing or
    ''' non-numeric port throws and returns False. For other interface types no branch runs and the
    ''' function returns the Boolean default False. The host is parsed only later in the worker, so
    ''' a bad host shows up as repeated logged connection errors, not as a False result.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        m_FirstZoneNo = FirstZoneNo

        clsMain.ApplicationType = IProtocol.eApplicationType.Device
        Try
            If m_InterfaceTyp = eInterfaceTyp.itTCP Then
                m_TCPMoxaIP = SettingString.Split(","c)(0)
                m_TCPMoxaPort = CInt(SettingString.Split(","c)(1))

                ' The earlier client and worker are torn down first because a second worker would
                ' share m_Buffer and m_TCPClient with the new one.
                Try
                    If m_TCPClient IsNot Nothing Then
                        m_TCPClient.Close()
                        m_TCPClient = Nothing
                    End If
                Catch ex As Exception
                End Try

                Try
                    If m_EthernetThread IsNot Nothing Then
                        ' Join waits for the aborted worker to run its abort handler and close its
                        ' client before a new thread is started.
                        m_EthernetThread.Abort()
                        m_EthernetThread.Join()
                        m_EthernetThread = Nothing
                    End If
                Catch ex As Exception
                End Try
                m_EthernetThread = New Thread(New ThreadStart(AddressOf TCPWorker))
                m_EthernetThread.Start()

                RaiseEvent LogEntry("Init TCP port successfull")
                Return True
            End If
        Catch ex As Exception
            RaiseEvent LogEntry("Error init COM or UDP port: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Connection loop: each pass creates a client, connects, then reads until an error. Any error
    ''' other than a thread abort is logged, followed by a one-second pause and a new attempt, so
    ''' the loop ends only through an abort.
    ''' </summary>
    Private Sub TCPWorker()
        Dim Buffer(2000) As Byte
        Dim BytesRead As Integer
        While True
            Try
                m_TCPClient = New Net.Sockets.TcpClient()
                Try
                    ' With a 60-second receive timeout a silent peer makes Read throw, which drops
                    ' into the generic catch and forces a reconnect.
                    m_TCPClient.ReceiveTimeout = 60000
                Catch ex As Exception
                End Try
                m_TCPClient.Connect(System.Net.IPAddress.Parse(m_TCPMoxaIP), m_TCPMoxaPort)

                RaiseEvent LogMoxaConnection(True)
                While True
                    ' Reads at most 1500 bytes per call, less than the 2001-byte local array.
                    BytesRead = m_TCPClient.GetStream.Read(Buffer, 0, 1500)
                    ' A zero-byte read means the peer closed the stream; throwing routes it
                    ' through the same log-and-reconnect path as other errors.
                    If BytesRead = 0 Then
                        Throw New IO.IOException("Connection closed by remote host")
                    End If
                    If BytesRead > 0 Then
                        ' Appends new bytes after whatever remains of an incomplete frame, e.g. 3
                        ' leftover bytes plus 20 read gives a 23-byte buffer starting with the old
                        ' ones.
                        If m_Buffer Is Nothing Then
                            ReDim m_Buffer(BytesRead - 1)
                            Buffer.Take(BytesRead).ToArray.CopyTo(m_Buffer, 0)
                        Else
                            Dim HiPos As Integer = m_Buffer.Length
                            ReDim Preserve m_Buffer(m_Buffer.Length - 1 + BytesRead)
                            Array.Copy(Buffer, 0, m_Buffer, HiPos, BytesRead)
                        End If
                    End If

                    If m_Buffer.Length > 0 Then
                        ' MainProcess runs on this thread, so the next Read waits until every
                        ' complete frame in the buffer has been handled.
                        MainProcess()
                    End If
                End While
            Catch ex1 As Threading.ThreadAbortException
                ' Abort from Init or Close lands here; the client is closed and the worker exits
                ' instead of reconnecting.
                RaiseEvent LogMoxaConnection(False)
                Try
                    m_TCPClient.Close()
                Catch ex As Exception
                End Try
                Exit Sub
            Catch ex As Exception
                RaiseEvent LogEntry("Error " & ex.ToString & " in TCPServerWorker")
                RaiseEvent LogMoxaConnection(False)
                ' Pauses before reconnecting so a refused connection does not retry in a tight
                ' loop.
                Threading.Thread.Sleep(1000)
                Try
                    m_TCPClient.Close()
                Catch ex1 As Exception
                End Try
            End Try
        End While
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Gets the name of this protocol
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property

    ''' <summary>
    ''' Gets the possible setting strings of this protocol
    ''' </summary>
    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            ' Chr(59) is the semicolon separator.
            Return m_SettingStrings.Split(Chr(59))
        End Get
    End Property
#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' closes the comm port
    ''' </summary>
    Public Sub Close() Implements IProtocol.Close
        ' Closing the client first makes a pending Read fail; the abort then ends the worker's
        ' reconnect loop. Errors, including a missing client or thread, are swallowed.
        If m_InterfaceTyp = eInterfaceTyp.itTCP Then
            Try
                m_TCPClient.Close()
            Catch ex As Exception
            End Try
            Try
                m_EthernetThread.Abort()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Parses frames from the front of m_Buffer until it is empty or holds only part of a frame. A
    ''' frame is 14 bytes: a zone byte above 128, a three-character length, one byte not read here,
    ''' a four-character temperature, installation, command and reaction bytes, and a two-character
    ''' checksum. Bytes that cannot start a frame are dropped one at a time.
    ''' </summary>
    Private Sub MainProcess()
        Try
            While m_Buffer.Length > 0
                If m_Buffer(0) > 128 Then
                    ' Waits for more data until at least the zone byte, the length and one more
                    ' byte are present.
                    If m_Buffer.Length < 5 Then
                        Exit Sub
                    End If
                    ' Zone is the first byte minus 176, accepted from 0 to 16; e.g. 179 gives zone
                    ' 3. Any other value above 128 is skipped as noise.
                    Dim ZoneValue As Integer = CInt(m_Buffer(0)) - 176
                    If ZoneValue < 0 OrElse ZoneValue > 16 Then
                        m_Buffer = m_Buffer.Skip(1).ToArray
                        Continue While
                    End If
                    Dim DeviceZoneNo As Byte = CByte(ZoneValue)
                    ' Length characters are hex digits with A to F sent as the six characters
                    ' after '9'; e.g. "00>" decodes to 14, the only length accepted.
                    Dim MessageSize As Integer = GetPseudoAsciiValue(m_Buffer.Skip(1).Take(3).ToArray)
                    ' An over-long frame is answered with a NAK and 14 bytes are discarded. A
                    ' shorter length gets a NAK and only the zone byte is dropped, so the search
                    ' for a frame resumes at the next byte.
                    If MessageSize > 14 Then
                        RaiseEvent LogEntry("Zu große Länge: " & MessageSize)
                        SendNAK(DeviceZoneNo)
                        m_Buffer = m_Buffer.Skip(14).ToArray
                        Continue While
                    End If
                    If MessageSize < 14 Then
                        'Länge falsch
                        SendNAK(DeviceZoneNo)
                        m_Buffer = m_Buffer.Skip(1).ToArray
                        Continue While
                    End If
                    ' A complete 14-byte frame must be buffered before the checksum and fields are
                    ' read.
                    If m_Buffer.Length < MessageSize Then
                        Exit Sub
                    End If
                    Dim OldTemp As Byte = m_Buffer(5)
                    ' On a checksum mismatch the whole frame is NAKed and discarded.
                    If CheckSumOkay(m_Buffer.Take(MessageSize).ToArray) = False Then
                        SendNAK(DeviceZoneNo)
                        m_Buffer = m_Buffer.Skip(MessageSize).ToArray
                        Continue While
                    End If

                    ' Reads four ASCII characters, or '-' and three digits, in tenths; "0235"
                    ' gives 235, so 23.5 is passed on below. Negative readings are clamped to 0.
                    Dim Temperature As Integer = GetTempValueFromBytes(m_Buffer.Skip(5).Take(4).ToArray)
                    If Temperature < 0 Then
                        Temperature = 0
                    End If
                    Dim Installation As Byte = m_Buffer(9)
                    Dim Command As Byte = m_Buffer(10)
                    Dim Reaction As Byte = m_Buffer(11)

                    ' The first zone request always carries the temperature; commands 114 and 115
                    ' add a second request whose parameter type selects the reply's last field.
                    Dim Request As New DeviceRequest(Me)
                    'Read from device:
                    Request.AddZoneRequest(DeviceZoneNo, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eRequestTyp.rtWriteParameter, Temperature / 10)

                    ' Only commands 114 and 115 add a request; every other value, listed or not,
                    ' produces a reply with the temperature request alone.
                    Select Case Command
                        Case 97 'Open
                            'the value OPEN is ignored,
                        Case 107 'keep Alive
                        Case 111 'None (not used value)
                        Case 112 'get Parameter
                        Case 114 'reset
                            Request.AddZoneRequest(DeviceZoneNo, ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eRequestTyp.rtWriteParameter, 1)
                        Case 115 'Set
                            Request.AddZoneRequest(DeviceZoneNo, ZoneRequest.eParameterTyp.ptFanucCurrentActual, ZoneRequest.eRequestTyp.rtWriteParameter, 0)
                    End Select

                    ' Handlers fill in the requests synchronously; the reply below reads their
                    ' results as soon as this call returns.
                    RaiseEvent ParameterRequest(Request)

                    Dim isInvalidZone As Boolean = False
                    ' If a handler marks any request as an invalid zone, no answer is sent, though
                    ' the frame is still consumed.
                    For Each z In Request.ZoneRequests
                        If z.RequestResult = ZoneRequest.eRequestResult.rrInvalidZoneNo Then
                            isInvalidZone = True
                            Exit For
                        End If
                    Next
                    If isInvalidZone = False Then
                        'Answer mit Sensorfehler zurücksenden, wenn Device über LS angesprochen
                        Dim Message As Byte()
                        ' Reaction 32 selects the 19-byte reply with length "013" (hex 13). Any
                        ' other value selects the 23-byte reply with "017", which has four extra
                        ' zero bytes before the status fields.
                        If Reaction = 32 Then 'Space
                            ReDim Message(18)
                            Message(1) = CByte(Asc("0")) ' Länge
                            Message(2) = CByte(Asc("1")) ' Länge
                            Message(3) = CByte(Asc("3")) ' Länge
                        Else
                            ReDim Message(22)
                            Message(1) = CByte(Asc("0")) ' Länge
                            Message(2) = CByte(Asc("1")) ' Länge
                            Message(3) = CByte(Asc("7")) ' Länge
                        End If
                        ' The reply zone is sent as zone plus '0', e.g. zone 3 as '3', not in the
                        ' offset form used in requests.
                        Message(0) = CByte(DeviceZoneNo + Asc("0"))
                        Message(4) = CByte(Asc("A")) 'Status
                        Message(9) = 0
                        Message(10) = 0
                        Message(11) = 0
                        Message(12) = 0

                        ' TempOffset is where the four status fields begin: 13 in the short reply
                        ' and 17 in the long one, leaving the last two bytes for the checksum.
                        Dim TempOffset As Integer = 13
                        If Reaction <> 32 Then
                            TempOffset = 17
                            Message(13) = 0
                            Message(14) = 0
                            Message(15) = 0
                            Message(16) = 0
                        End If

                        Dim HasSensorError As Boolean = False
                        ' Always overwritten by the temperature request, which is always present.
                        ' In the reply it therefore reflects only whether that request's result
                        ' was out of range.
                        Dim AttribHasOverCurrent As Boolean = True
                        For Each z In Request.ZoneRequests
                            Select Case z.ParameterTyp
                                Case ZoneRequest.eParameterTyp.ptElotechDeviceID
                                    ' Writes the handler's value as four digits at bytes 5 to 8.
                                    ' Sensor error, over-current and temperature warning are
                                    ' packed into the byte after the status byte.
                                    GetValueBytes(z.Value).CopyTo(Message, 5)
                                    Message(TempOffset + 1) = BitsToByte(New Boolean() {z.hasSensorError, z.hasOverCurrent, False, False, False, z.IsTempWarning, True, False})
                                    HasSensorError = z.hasSensorError
                                    AttribHasOverCurrent = z.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                ' Writes 'r' for reset and 'p' otherwise; with several requests
                                ' the last one in the list decides.
                                Case ZoneRequest.eParameterTyp.ptElotechClampsTemp '114
                                    Message(TempOffset + 3) = CByte(Asc("r"))
                                Case ZoneRequest.eParameterTyp.ptFanucCurrentActual
                                    Message(TempOffset + 3) = CByte(Asc("p"))
                                Case Else
                                    Message(TempOffset + 3) = CByte(Asc("p"))
                            End Select
                        Next

                        ' Command StatusB
                        Message(TempOffset) = BitsToByte(New Boolean() {False, False, AttribHasOverCurrent, False, HasSensorError, True, True, False})
                        ' The status byte just written always has bits 5 and 6 set, plus bit 2 for
                        ' out of range and bit 4 for a sensor error; e.g. 96 when neither applies.
                        ' This following byte is fixed at 64.
                        Message(TempOffset + 2) = BitsToByte(New Boolean() {False, False, False, False, False, False, True, False})

                        ' Must run after every other byte is set, since it sums the whole array
                        ' while the two checksum slots are still zero.
                        SetChecksum(Message)
                        m_TCPClient.GetStream.Write(Message, 0, Message.Length)
                    End If
                    ' The frame is removed whether or not an answer was sent.
                    m_Buffer = m_Buffer.Skip(MessageSize).ToArray
                Else
                    ' A byte of 128 or less cannot start a frame and is dropped.
                    m_Buffer = m_Buffer.Skip(1).ToArray
                End If
            End While
        Catch ex As Exception
            ' Any exception, e.g. a non-hex length character or a failed write, discards all
            ' buffered bytes, including any that follow the bad frame.
            m_Buffer = Nothing
            RaiseEvent LogEntry("Error running MainProcess: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A leading '-' makes the next three characters a negative value; otherwise all four are read.
    ''' </summary>
    Private Function GetTempValueFromBytes(ByVal TempAsBytes As Byte()) As Integer
        Dim Result As Integer = 0
        If TempAsBytes(0) = Asc("-") Then
            Result = GetTempValueFromASCII(TempAsBytes.Skip(1).Take(3).ToArray)
            Result *= -1
        Else
            Result = GetTempValueFromASCII(TempAsBytes.Take(4).ToArray)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Parses decimal ASCII with no digit check; a non-digit character just contributes its
    ''' distance from '0'.
    ''' </summary>
    Private Function GetTempValueFromASCII(ByVal TempAsBytes As Byte()) As Integer
        Dim Result As Integer = 0
        For Each b In TempAsBytes
            Result *= 10
            Result += b - Asc("0") '0 - 9
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Builds a seven-byte negative reply: zone character, length "007", status byte 127 and a
    ''' two-character checksum over the first five bytes. Write errors are ignored.
    ''' </summary>
    Private Sub SendNAK(ByVal DeviceID As Byte)
        Try
            Dim MessageSize As Integer = 7
            Dim Message(MessageSize - 1) As Byte
            Message(0) = CByte(DeviceID + Asc("0"))

            Dim LenBytes As Byte() = GetPseudoAsciiBytes(MessageSize, 3)
            Message(1) = LenBytes(0)
            Message(2) = LenBytes(1)
            Message(3) = LenBytes(2)
            Message(4) = 127

            Dim ChkBytes As Byte() = GetCheckSum(Message)
            Message(Message.Length - 2) = ChkBytes(0)
            Message(Message.Length - 1) = ChkBytes(1)

            m_TCPClient.GetStream.Write(Message, 0, Message.Length)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Packs booleans least significant bit first, so element i adds 2^i; e.g. {F,F,F,F,F,F,T,F}
    ''' gives 64. Callers here always pass eight elements.
    ''' </summary>
    Private Function BitsToByte(ByVal Bits As Boolean()) As Byte
        Dim Result As Byte = 0
        For i As Integer = LBound(Bits) To UBound(Bits)
            Result += IIf(Bits(i), 1, 0) * 2 ^ i
            If i > 7 Then Exit For
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Sums all but the last two bytes and keeps the low byte as two hex digits, with A to F
    ''' shifted down 7 to the characters after '9'. For example, a sum of 0x12C gives "2C", sent as
    ''' '2' and '&lt;'. This is the same encoding SetChecksum produces.
    ''' </summary>
    Private Function GetCheckSum(ByVal Buffer As Byte()) As Byte()
        Dim Result(1) As Byte
        Dim CheckSum As Integer = 0
        For i As Integer = 0 To Buffer.Length - 1 - 2
            CheckSum += Buffer(i)
        Next
        Dim ChkString As String = Right("00" & Hex(CheckSum), 2)
        For i As Integer = 0 To 1
            Select Case ChkString.Substring(i, 1)
                Case "A" To "F"
                    Result(i) = CByte(Asc(ChkString.Substring(i, 1))) - 7
                Case Else
                    Result(i) = CByte(Asc(ChkString.Substring(i, 1)))
            End Select
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Encodes tenths as four floored ASCII digits; 23.57 becomes 235 and "0235". Only the last
    ''' four digits survive, so 1234.5 is sent as "2345". A negative value makes CByte throw.
    ''' </summary>
    Private Function GetValueBytes(ByVal Value As Double) As Byte()
        Value *= 10
        Dim iValue As Integer = CInt(Math.Floor(Value))
        Dim Result(3) As Byte

        Result(0) = CByte((iValue Mod 10000) \ 1000)
        Result(1) = CByte((iValue Mod 1000) \ 100)
        Result(2) = CByte((iValue Mod 100) \ 10)
        Result(3) = CByte((iValue Mod 10) \ 1)
        For i As Integer = LBound(Result) To UBound(Result)
            Result(i) += CByte(Asc("0"))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Both nibbles of the byte sum are offset from '0', so 10 to 15 become the six characters
    ''' after '9', matching GetCheckSum.
    ''' </summary>
    Private Shared Sub SetChecksum(ByRef Message As Byte())
        Dim Checksum As UInteger = 0

        For Each x As Byte In Message
            Checksum += x
        Next

        Checksum = Checksum Mod 256

        Message(Message.Length - 2) = CByte(CLng(Checksum \ 16) + CLng(Asc("0")))
        Message(Message.Length - 1) = CByte(CLng(Checksum Mod 16) + CLng(Asc("0")))
    End Sub

    ''' <summary>
    ''' Recomputes the checksum over all but the last two bytes and compares both characters; And
    ''' evaluates both sides.
    ''' </summary>
    Private Shared Function CheckSumOkay(ByRef Message As Byte()) As Boolean
        Dim Checksum As UInteger = 0

        For i As Integer = 0 To Message.Length - 3
            Checksum += Message(i)
        Next

        Checksum = Checksum Mod 256

        Return Message(Message.Length - 2) = CLng(Checksum \ 16) + CLng(Asc("0")) And _
            Message(Message.Length - 1) = CLng(Checksum Mod 16) + CLng(Asc("0"))
    End Function

    ''' <summary>
    ''' Encodes Value as ByteCount zero-padded hex digits with A to F shifted down 7; e.g. 7 with
    ''' three digits gives "007". Extra high digits are cut off.
    ''' </summary>
    Private Shared Function GetPseudoAsciiBytes(ByVal Value As Integer, ByVal ByteCount As Integer) As Byte()
        Dim Result(ByteCount - 1) As Byte
        Dim Length As String = Right("0000000000000000000000000000" & Hex(Value), ByteCount)
        For i As Integer = 1 To ByteCount
            Select Case Length.Substring(i - 1, 1)
                Case "A" To "F"
                    Result(i - 1) = CByte(Asc(Length.Substring(i - 1, 1))) - 7
                Case Else
                    Result(i - 1) = CByte(Asc(Length.Substring(i - 1, 1)))
            End Select
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Reverses GetPseudoAsciiBytes: characters 58 to 63 are shifted up 7 to 'A' to 'F' and the
    ''' string is parsed as hex. Any other non-hex character throws.
    ''' </summary>
    Private Shared Function GetPseudoAsciiValue(ByVal ParamArray Bytes As Byte()) As Integer
        Dim Result As String = ""
        Dim t As Integer
        For i As Integer = 0 To Bytes.Length - 1
            t = Bytes(i)
            If t >= 58 And t <= 63 Then
                Result &= Chr(t + 7)
            Else
                Result &= Chr(t)
            End If
        Next
        Return CInt(Convert.ToInt64(Result, 16))
    End Function
#End Region 'Methods

#Region "Properties"
    Public ReadOnly Property ProtocolTyp() As eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return m_ProtocolTyp
        End Get
    End Property

    Public ReadOnly Property InterfaceTyp() As eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return m_InterfaceTyp
        End Get
    End Property
#End Region 'Properties

End Class
