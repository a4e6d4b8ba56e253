' Holds the request model that protocol code fills and a Modbus server that runs over a serial
' line. DeviceRequest carries an IProtocol, three device status flags and an ordered ZoneRequests
' list. Callers append ZoneRequest entries through AddZoneRequest, each starting at rrNotSet, and
' the public setters take back results and zone status. OPCOverSerial opens COM2 and reads on a
' worker thread. It cuts frames with a Modbus TCP (MBAP) header out of the byte stream, raises
' ServeCommand so a subscriber can fill data or an exception code, then writes the reply built by
' GetToSendBuffer. clsMain holds shared helpers: a hex formatter and a cached registry check.
Option Explicit On

Imports Microsoft.Win32

Friend Class clsMain
    Friend Shared ApplicationType As IProtocol.eApplicationType


    ''' <summary>
    ''' Cache for isPicoMOD_A9_installed. isPicoMOD_A9 is meaningful only after
    ''' isPicoMOD_Modell_AlreadyDetected has become True.
    ''' </summary>
    Private Shared isPicoMOD_A9 As Boolean = False
    Private Shared isPicoMOD_Modell_AlreadyDetected As Boolean = False
    Friend Shared isLinux As Boolean = False

    ''' <summary>
    ''' Formats bytes as two-digit uppercase hex pairs separated by single spaces; for example
    ''' {&amp;H0A, &amp;HFF} gives "0A FF".
    ''' </summary>
    Friend Shared Function GetHexDataString(ByVal DataArray() As Byte) As String
        Dim Buffer As String = ""
        For ii As Integer = 0 To DataArray.Length - 1
            ' Hex drops leading zeros, so "00" is prepended and the last two characters are kept;
            ' &H5 becomes "05".
            Buffer = Buffer & Right("00" & Hex(DataArray(ii)), 2) & " "
        Next ii
        ' Trim removes the separator left after the last pair; an empty array yields an empty
        ' string.
        Return Buffer.Trim
    End Function

    ''' <summary>
    ''' Returns True when the registry key is absent and False when it exists. The registry is
    ''' queried only on the first call; later calls return the cached answer for the life of the
    ''' process.
    ''' </summary>
    Friend Shared Function isPicoMOD_A9_installed() As Boolean
        If Not (isPicoMOD_Modell_AlreadyDetected) Then
            ' Only the key's existence is tested, so an opened key is closed at once without
            ' reading any value.
            Dim PicoRegistry As RegistryKey = Registry.LocalMachine.OpenSubKey("drivers\builtin\Serial1", True)
            If Not (PicoRegistry Is Nothing) Then
                PicoRegistry.Close()
                isPicoMOD_A9 = False
            Else
                isPicoMOD_A9 = True
            End If
            isPicoMOD_Modell_AlreadyDetected = True
        End If
        Return isPicoMOD_A9
    End Function

End Class

''' <summary>
''' Bundles one protocol with the zone requests to send through it and the device-level status
''' reported back.
''' </summary>
Public Class DeviceRequest

    Private m_Protocol As IProtocol
    Private m_ZoneRequests As ZoneRequests

    ''' <summary>
    ''' These flags stay False until UpdateDeviceStatus is called.
    ''' </summary>
    Private m_isReductionActiv As Boolean = False
    Private m_isBoostActiv As Boolean = False
    Private m_isAlarmCondition As Boolean = False


    ''' <summary>
    ''' Set from the protocol type in the constructor; IsOpcua can overwrite it later.
    ''' </summary>
    Private m_isOPCUA As Boolean = False

    Public Property IsOpcua As Boolean
        Get
            Return m_isOPCUA
        End Get
        Set(value As Boolean)
            m_isOPCUA = value
        End Set
    End Property

    ''' <summary>
    ''' Each overload appends one ZoneRequest in call order. The overloads differ only in which
    ''' value field is set: none, Value, StringValue or UInt32Value.
    ''' </summary>
    Friend Sub AddZoneRequest(ByVal ZoneNo As Integer, ByVal ParaTyp As ZoneRequest.eParameterTyp, ByVal ParaRequest As ZoneRequest.eRequestTyp)
        m_ZoneRequests.Add(New ZoneRequest(ZoneNo, ParaTyp, ParaRequest))
    End Sub

    Friend Sub AddZoneRequest(ByVal ZoneNo As Integer, ByVal ParaTyp As ZoneRequest.eParameterTyp, ByVal ParaRequest As ZoneRequest.eRequestTyp, ByVal Value As Double)
        m_ZoneRequests.Add(New ZoneRequest(ZoneNo, ParaTyp, ParaRequest, Value))
    End Sub

    Friend Sub AddZoneRequest(ByVal ZoneNo As Integer, ByVal ParaTyp As ZoneRequest.eParameterTyp, ByVal ParaRequest As ZoneRequest.eRequestTyp, ByVal Value As String)
        m_ZoneRequests.Add(New ZoneRequest(ZoneNo, ParaTyp, ParaRequest, Value))
    End Sub

    Friend Sub AddZoneRequest(ByVal ZoneNo As Integer, ByVal ParaTyp As ZoneRequest.eParameterTyp, ByVal ParaRequest As ZoneRequest.eRequestTyp, ByVal Value As UInt32)
        m_ZoneRequests.Add(New ZoneRequest(ZoneNo, ParaTyp, ParaRequest, Value))
    End Sub

    ''' <summary>
    ''' Replaces all three flags together, so each call must pass the full current state.
    ''' </summary>
    Public Sub UpdateDeviceStatus(ByVal isAlarmCondition As Boolean, ByVal isReductionActiv As Boolean, ByVal isBoostActiv As Boolean)
        Me.m_isAlarmCondition = isAlarmCondition
        Me.m_isReductionActiv = isReductionActiv
        Me.m_isBoostActiv = isBoostActiv
    End Sub

    Public ReadOnly Property isAlarmCondition() As Boolean
        Get
            Return m_isAlarmCondition
        End Get
    End Property

    Public ReadOnly Property isReductionActiv() As Boolean
        Get
            Return m_isReductionActiv
        End Get
    End Property

    Public ReadOnly Property isBoostActiv() As Boolean
        Get
            Return m_isBoostActiv
        End Get
    End Property

    ''' <summary>
    ''' Only ptSellatorModbus protocols can set the OPC UA flag; any exception in the checks leaves
    ''' it False.
    ''' </summary>
    Friend Sub New(ByVal Protocol As IProtocol)
        m_Protocol = Protocol
        m_ZoneRequests = New ZoneRequests
        Try
            If Protocol.ProtocolTyp = Protocols.eProtocolTyp.ptSellatorModbus Then
                ' A ProtocolModbus copies its own isOPCUA setting, while a
                ' ProtocolSerielOPCUAModbus is always treated as OPC UA. Any other type reporting
                ' ptSellatorModbus leaves the flag False.
                If TypeOf (Protocol) Is ProtocolModbus Then
                    Dim Protocol2 As ProtocolModbus = Protocol
                    m_isOPCUA = Protocol2.isOPCUA
                ElseIf TypeOf (Protocol) Is ProtocolSerielOPCUAModbus Then
                    m_isOPCUA = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property Protocol() As IProtocol
        Get
            Return m_Protocol
        End Get
    End Property

    Public ReadOnly Property ZoneRequests() As ZoneRequests
        Get
            Return m_ZoneRequests
        End Get
    End Property

End Class

''' <summary>
''' A plain list of ZoneRequest that keeps the order in which requests were added.
''' </summary>
Public Class ZoneRequests
    Inherits List(Of ZoneRequest)
End Class

''' <summary>
''' One parameter read or write for one zone. It holds the request, a result that starts at
''' rrNotSet, one of three typed value fields and status flags that are filled in later.
''' </summary>
Public Class ZoneRequest

#Region " Classspecific declarations"
    ''' <summary>
    ''' Numbers are reused across device families; for example 1 is ptElotechDeviceID,
    ''' ptFanucTempActual, ptModbusTCPZoneTempActual and ptEngelSetPoint. A comparison against one
    ''' of these names also matches the others with the same number, and ToString may return any of
    ''' them, so the value is only meaningful together with the protocol in use.
    ''' </summary>
    Enum eParameterTyp As Integer
        ptElotechBoostTimer = 146
        ptElotechDeviceID = 1
        ptElotechSoftwareVersion = 2
        ptElotechClampsTemp = 3
        ptElotechReserved = 4
        ptElotechTempOffset = 24
        ptElotechSensor = 26
        ptElotechCurrentRest = 18
        ptElotechTempSetPoint_1 = 33
        ptElotechTempSetPoint_2_Reduction = 34
        ptElotechTempSetPoint_3_Boost = 35
        ptElotechTempSetPointMin = 43
        ptElotechTempSetPointMax = 44
        ptElotechCurrentBorder = 58
        ptElotechTempALARM_Low = 56
        ptElotechTempALARM_High = 57

        ptElotech_P_Parameter = 64
        ptElotech_I_Parameter = 65
        ptElotech_D_Parameter = 66
        ptElotechRateLevelManual = 98
        ptElotechRateLevelStartUp = 106
        ptElotechRateLevelBorder = 100
        ptElotechRateLevelTempBorder = 97
        ptElotechStartupTime = 108
        ptElotechStartupSync = 111
        ptElotechADAOnOff = 136
        ptElotechAdjusterModeOnOff = 139
        ptElotechTempActual = 16
        ptElotechCurrentActual = 17
        ptElotechTempSetPointActual = 32
        ptElotechRateLevelActual = 96
        ptElotechStatusWord1 = 112
        ptElotechStatusWord2 = 120
        ptArburgZoneIsActiv = 128
        ptArburgTempSetpoint = 129
        ptArburgRateLevel = 130

        ptFanucTempActual = 1
        ptFanucTempSetpoint = 2
        ptFanucRateLevel = 3
        ptFanucCurrentActual = 4
        ptFanucStateWord1 = 5
        ptFanucStateWord2 = 6
        ptFanucLimitValueLow = 26
        ptFanucLimitValueHigh = 27
        ptFanucTempUnit = 94
        ptFanucAdaption = 200

        ''' <summary>
        ''' The ModbusTCP names fall into blocks: 1–16 per zone, 101–104 per group, 201–213 per
        ''' device, 301–310 per tool, and 501.
        ''' </summary>
        ptModbusTCPZoneTempActual = 1
        ptModbusTCPZoneTempSetPoint = 2
        ptModbusTCPZoneRatelevel = 3
        ptModbusTCPZoneRateLevelAverage = 4
        ptModbusTCPZoneCurrentActual = 5
        ptModbusTCPZoneCurrentSetPoint = 6
        ptModbusTCPZoneSW1 = 7
        ptModbusTCPZoneOperationMode = 8
        ptModbusTCPZoneAdaption = 9
        ptModbusTCPZonePID_P_Value = 10
        ptModbusTCPZonePID_I_Value = 11
        ptModbusTCPZonePID_D_Value = 12
        ptModbusTCPZoneGroup = 13
        ptModbusTCPZoneReduction = 14
        ptModbusTCPZoneBoost = 15
        ptModbusTCPZoneRatelevelSetPoint = 16

        ptModbusTCPGroupLeckageRateLevelAverage = 101
        ptModbusTCPGroupLeckageRateLevelBorder = 102
        ptModbusTCPGroupisLeckControlled = 103
        ptModbusTCPGroupHeatupForwardLevel = 104

        ptModbusTCPDeviceSW1 = 201
        ptModbusTCPDeviceOperationMode = 202
        ptModbusTCPDeviceFTPOperation = 203
        ptModbusTCPDeviceOnOff = 204
        ptModbusTCPDeviceToolZoneCount = 205
        ptModbusTCPDeviceSoftwareVersion = 206
        ptModbusTCPDeviceSerialNumber = 207
        ptModbusTCPDeviceActualTool = 208
        ptModbusTCPDeviceToolNoHigh = 209
        ptModbusTCPDeviceToolNoLow = 210
        ptModbusTCPDeviceReductionOnOff = 211
        ptModbusTCPDeviceBoostOnOff = 212
        ptModbusTCPDeviceCreateTool = 213

        ptModbusTCPToolZoneCount = 301
        ptModbusTCPToolStartupTime = 302
        ptModbusTCPToolMinTemp = 303
        ptModbusTCPToolMaxTemp = 304
        ptModbusTCPToolTempLOwerLevel = 305
        ptModbusTCPToolTempUpperLevel = 306
        ptModbusTCPToolCurrentAlarmBand = 307
        ptModbusTCPToolMaxBoostTime = 308
        ptModbusTCPToolReductionDelay = 309
        ptModbusTCPToolStartupType = 310


        ptModbusTCPRunTimeStart = 501

        ''' <summary>
        ''' The names with values from 10001 upward sit outside every range used by the other
        ''' families, so these values are unique.
        ''' </summary>
        ptModbusSerialNumber = 10001
        ptModbusModel = 10002
        ptModbusUserMachineName = 10003
        ptModbusLocationName = 10004
        ptModbusTimeZoneOffset = 10005
        ptModbusSetMachineTime = 10006
        ptModbusDeviceMappingNumber = 10007
        ptModbusIdentifyDevice = 10008
        ptModbusSoakingTime = 10009
        ptModbusBakingTime = 10010
        ptModbusName = 10101
        ptModbusThermocoupleType = 10102
        ptModbusUpperTolerance = 10103
        ptModbusLowerTolerance = 10104
        ptModbusReferenceZone = 10105
        ptModbusCheckTriac = 10106
        ptModbusCheckSensorBreak = 10107
        ptModbusCheckOverTemp = 10108
        ptModbusCheckUnderTemp = 10109
        ptModbusCheckOverCurrent = 10110
        ptModbusCheckUnderCurrent = 10111
        ptModbusCheckLeakage = 10112
        ptModbusCheckForErrorsCombined = 10113
        ptModbusSerialIP = 10114
        ptModbusSerialSubnet = 10115
        ptModbusSerialUpdateAvailable = 10116
        ptModbusCheckDMSError = 10117
        ptModbusCheckNVSError = 10118
        ptModbusCheckPolError = 10119
        ptModbusZonesOn = 10120
        ptModbusReferenceZoneActivate = 10121
        ptModbusUpperOutput = 10122
        ptModbusTCPZoneAdaptionFlag = 10123
        ptModbusCheckDiagMode = 10124
        ptModbusZoneManual = 10125
        ptModbusZoneOn = 10126
        ptModbusSetClosedLoopMode = 10127
        ptModbusSetConnectedClientCount = 10128
        ptModbusGetCurrentTime = 10129
        ptModbusOPCUA_Variant = 10130
        ptModbusMinValue = 10131
        ptModbusMaxValue = 10132
        ptModbusVersionString = 10133
        ptModbusEvenHeatUp = 10134
        ptModbusHeatUpGroup = 10135
        ptModbus = 10136
        ptModbusDeviceStatus = 10500
        ptModbusZoneStatus = 10501

        ptEngelSetPoint = 1
        ptEngelOptimize = 2
        ptEngelClosedLoopControl = 3
        ptEngelStandBy = 4

    End Enum

    ''' <summary>
    ''' Stored as given and exposed through RequestTyp.
    ''' </summary>
    Enum eRequestTyp As Integer
        rtSendParameter = &H10
        rtWriteParameter = &H20
        rtWriteParameterPermanent = &H21
    End Enum

    ''' <summary>
    ''' Every constructor sets rrNotSet (-1), so any other value means the request has been
    ''' processed.
    ''' </summary>
    Enum eRequestResult As Integer
        rrNotSet = -1
        rrNoError = 0
        rrOutOfRange = 4
        rrInvalidZoneNo = 5
        rrParameterIsReadOnly = 6
        rrErrorSavingParameter = &HFE
    End Enum

#End Region

    Private m_ZoneNo As Integer
    Private m_ParameterTyp As eParameterTyp
    Private m_RequestResult As eRequestResult
    Private m_RequestTyp As eRequestTyp
    Private m_Value As Double
    Private m_StringValue As String
    Private m_isEnabled As Boolean
    Private m_hasSensorError As Boolean
    Private m_hasOverCurrent As Boolean
    Private m_isTempWarning As Boolean
    Private m_UInt32Value As UInt32

    ''' <summary>
    ''' Leaves StringValue as Nothing and UInt32Value at 0; the explicit Value = 0 matches the
    ''' field's default.
    ''' </summary>
    Friend Sub New(ByVal ZoneNo As Integer, ByVal ParameterTyp As eParameterTyp, ByVal ParameterRequest As eRequestTyp)
        m_ZoneNo = ZoneNo
        m_ParameterTyp = ParameterTyp
        m_RequestTyp = ParameterRequest
        m_RequestResult = eRequestResult.rrNotSet
        m_Value = 0
    End Sub

    Friend Sub New(ByVal ZoneNo As Integer, ByVal ParameterTyp As eParameterTyp, ByVal ParameterRequest As eRequestTyp, ByVal Value As Double)
        m_ZoneNo = ZoneNo
        m_ParameterTyp = ParameterTyp
        m_RequestTyp = ParameterRequest
        m_RequestResult = eRequestResult.rrNotSet
        m_Value = Value
    End Sub

    ''' <summary>
    ''' Value stays at its default of 0 here, so code reading a string request must use StringValue.
    ''' </summary>
    Friend Sub New(ByVal ZoneNo As Integer, ByVal ParameterTyp As eParameterTyp, ByVal ParameterRequest As eRequestTyp, ByVal Value As String)
        m_ZoneNo = ZoneNo
        m_ParameterTyp = ParameterTyp
        m_RequestTyp = ParameterRequest
        m_RequestResult = eRequestResult.rrNotSet
        m_StringValue = Value
    End Sub

    Friend Sub New(ByVal ZoneNo As Integer, ByVal ParameterTyp As eParameterTyp, ByVal ParameterRequest As eRequestTyp, ByVal Value As UInt32)
        m_ZoneNo = ZoneNo
        m_ParameterTyp = ParameterTyp
        m_RequestTyp = ParameterRequest
        m_RequestResult = eRequestResult.rrNotSet
        m_UInt32Value = Value
    End Sub

    Public ReadOnly Property ZoneNo() As Integer
        Get
            Return m_ZoneNo
        End Get
    End Property

    Public Property RequestResult() As eRequestResult
        Get
            Return m_RequestResult
        End Get
        Set(ByVal value As eRequestResult)
            m_RequestResult = value
        End Set
    End Property

    Public ReadOnly Property RequestTyp() As eRequestTyp
        Get
            Return m_RequestTyp
        End Get
    End Property

    Public ReadOnly Property ParameterTyp() As eParameterTyp
        Get
            Return m_ParameterTyp
        End Get
    End Property

    ''' <summary>
    ''' isTempWarning defaults to False, so a call that omits it clears a warning set earlier.
    ''' </summary>
    Public Sub UpdateZoneStatus(ByVal isEnabled As Boolean, ByVal hasSensorError As Boolean, ByVal hasOverCurrent As Boolean, Optional ByVal isTempWarning As Boolean = False)
        Me.m_isEnabled = isEnabled
        Me.m_hasSensorError = hasSensorError
        Me.m_hasOverCurrent = hasOverCurrent
        Me.m_isTempWarning = isTempWarning
    End Sub

    Public ReadOnly Property isEnabled() As Boolean
        Get
            Return m_isEnabled
        End Get
    End Property

    Public ReadOnly Property hasSensorError() As Boolean
        Get
            Return m_hasSensorError
        End Get
    End Property

    Public ReadOnly Property hasOverCurrent() As Boolean
        Get
            Return m_hasOverCurrent
        End Get
    End Property

    ''' <summary>
    ''' Only the Double constructor or this setter gives Value something other than 0.
    ''' </summary>
    Public Property Value() As Double
        Get
            Return m_Value
        End Get
        Set(ByVal value As Double)
            m_Value = value
        End Set
    End Property

    Public Property StringValue() As String
        Get
            Return m_StringValue
        End Get
        Set(ByVal value As String)
            m_StringValue = value
        End Set
    End Property

    Public ReadOnly Property IsTempWarning As Boolean
        Get
            Return m_isTempWarning
        End Get
    End Property
    Public Property UInt32Value() As UInt32
        Get
            Return m_UInt32Value
        End Get
        Set(ByVal value As UInt32)
            m_UInt32Value = value
        End Set
    End Property
End Class


''' <summary>
''' Serves Modbus requests over a serial line using Modbus TCP style framing. The worker thread
''' collects bytes, each complete frame becomes a ModbusCommand for ServeCommand subscribers, and
''' the reply is written back on the same port.
''' </summary>
Public Class OPCOverSerial

    ''' <summary>
    ''' Written by StartServer and StopServer and read by the worker loop on another thread.
    ''' </summary>
    Private m_Running As Boolean = True

    Public Delegate Sub ServeCommandEventHandler(ModCom As ModbusCommand)

    ''' <summary>
    ''' Raised on the worker thread, synchronously, before the reply is built. A handler fills Data
    ''' for reads or sets ExceptionCode. With no subscriber, reads are answered with zero registers.
    ''' </summary>
    Public Event ServeCommand As ServeCommandEventHandler

    Private m_SerialPort As IO.Ports.SerialPort

    Private WorkerThread As Threading.Thread


    Public Sub StartServer()

        m_Running = True
        ' The port is opened here, so a caller learns of a port that fails to open. It is fixed at
        ' COM2, 115200 baud, 8 data bits, even parity, one stop bit; the peer has to use the same
        ' settings.
        m_SerialPort = New IO.Ports.SerialPort("COM2", 115200, IO.Ports.Parity.Even, 8, IO.Ports.StopBits.One)
        ' Both buffers are enlarged to 10000 bytes from the port's defaults.
        m_SerialPort.ReadBufferSize = 10000
        m_SerialPort.WriteBufferSize = 10000

        m_SerialPort.Open()
        ' The thread starts only after Open succeeds, so the worker never sees a closed port at
        ' startup.
        WorkerThread = New Threading.Thread(AddressOf Worker)
        WorkerThread.Start()
    End Sub


    ''' <summary>
    ''' Clearing the flag stops the loop, and closing the port makes a blocked Read throw, which
    ''' ends the thread. Abort and a Join of up to 500 ms follow if the thread is still running.
    ''' Port errors are ignored so shutdown carries on.
    ''' </summary>
    Public Sub StopServer()
        m_Running = False
        Try
            m_SerialPort.Close()
        Catch ex As Exception

        End Try
        If WorkerThread IsNot Nothing Then
            WorkerThread.Abort()
            WorkerThread.Join(500)
        End If
    End Sub

    ''' <summary>
    ''' Accumulates received bytes and hands them to a frame parser until the server stops. Any
    ''' exception, including the one raised when StopServer closes the port, ends the thread
    ''' silently.
    ''' </summary>
    Private Sub Worker()

        Try
            ' Dim buffer(2000) gives 2001 bytes, but each Read asks for at most 1500 of them.
            Dim buffer(2000) As Byte


            ' Bytes persist across reads here, so a frame split over several reads is parsed once
            ' its last byte arrives.
            Dim ReceiveBuffer As New List(Of Byte)
            Dim Stream As IO.Stream = m_SerialPort.BaseStream

            Dim UpdateMode As Boolean = True
            While m_Running

                ' Blocks until data arrives; ReadBytes can be smaller than 1500, and only that
                ' many bytes are appended.
                Dim ReadBytes As Integer = Stream.Read(buffer, 0, 1500)

                ReceiveBuffer.AddRange(buffer.Take(ReadBytes))

                ' Chooses which parser consumes ReceiveBuffer; both remove the frames they handle
                ' and leave any incomplete tail.
                If UpdateMode Then
                    HandleUpdateMode(ReceiveBuffer, m_SerialPort.BaseStream)
                Else
                    ExtractPackets(ReceiveBuffer, m_SerialPort.BaseStream)
                End If

            End While
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Answers every complete frame at the front of the buffer and leaves a partial frame for the
    ''' next read. Header layout: bytes 0–1 transaction id, 2–3 protocol id, 4–5 length, 6 unit, 7
    ''' function code; then offset at 8–9 and count or value at 10–11.
    ''' </summary>
    Private Sub HandleUpdateMode(buffer As List(Of Byte), Stream As IO.Stream)
        While buffer.Count >= 6
            Dim RecBuffer() As Byte
            Dim FrameLength As Integer = 0
            Try
                ' The frame is parsed from a snapshot array while the list itself is trimmed.
                RecBuffer = buffer.ToArray

                ' Protocol id must be 0 and the high length byte 0, which limits a frame to 255
                ' bytes after the header. Otherwise the stream is out of step, everything buffered
                ' is dropped, and parsing restarts with the next read.
                If RecBuffer(2) <> 0 Or RecBuffer(3) <> 0 Or RecBuffer(4) <> 0 Then
                    'Error Old Buffer bad...
                    buffer.Clear()
                    Exit Sub
                End If


                ' Big-endian length of everything after byte 5. Header 00 01 00 00 00 06 gives
                ' Size 6 and a 12-byte frame.
                Dim Size As Integer = GetUShortFromByte(RecBuffer, 4)


                ' Not enough bytes yet: leave the buffer untouched and wait for more data.
                If buffer.Count >= 6 + Size Then
                    FrameLength = 6 + Size

                    ' Fewer than 6 bytes cannot hold unit, function code, offset and count, so the
                    ' frame is skipped without a reply.
                    If Size < 6 Then
                        buffer.RemoveRange(0, FrameLength)
                        Continue While
                    End If

                    Dim ModCom As ModbusCommand


                    ModCom = New ModbusCommand(RecBuffer(7))
                    ModCom.TransId = GetUShortFromByte(RecBuffer, 0)
                    ModCom.Unit = RecBuffer(6)
                    ModCom.Offset = GetUShortFromByte(RecBuffer, 8)
                    ModCom.Count = GetUShortFromByte(RecBuffer, 10)
                    ' Sized from the requested count so a read handler can fill it; a count of 0
                    ' gives an empty array.
                    ModCom.Data = New UInt16(ModCom.Count - 1) {}

                    Select Case ModCom.FunctionCode
                        ' Reads need nothing more from the frame; the handler supplies the
                        ' registers.
                        Case ModbusCommand.FunctionCodes.ReadInputRegister, ModbusCommand.FunctionCodes.ReadHoldingRegister

                        Case ModbusCommand.FunctionCodes.WriteSingleRegister
                            ' For this function, bytes 10–11 carry the value to write, not a
                            ' count.
                            ModCom.Count = 1
                            ModCom.Data = New UInt16(0) {}
                            ModCom.Data(0) = GetUShortFromByte(RecBuffer, 10)

                        Case ModbusCommand.FunctionCodes.WriteMultipleRegisters
                            ' Byte 12 holds the byte count and is skipped; values start at 13.
                            ' Count 2 needs 13 + 4 = 17 bytes, so a frame with Size below 11 is
                            ' discarded unanswered.
                            If 13 + ModCom.Count * 2 > FrameLength Then
                                buffer.RemoveRange(0, FrameLength)
                                Continue While
                            End If
                            For ii As Integer = 0 To ModCom.Count - 1
                                ModCom.Data(ii) = GetUShortFromByte(RecBuffer, 13 + ii * 2)
                            Next
                    End Select
                    RaiseEvent ServeCommand(ModCom)

                    Dim SendBuffer() As Byte
                    SendBuffer = GetToSendBuffer(ModCom)
                    Stream.Write(SendBuffer, 0, SendBuffer.Length)
                    ' The frame is removed only after the reply is written; if the handler or
                    ' Write throws, the catch block removes it instead.
                    buffer.RemoveRange(0, Size + 6)
                Else
                    Exit While
                End If


            Catch ex As Exception
                ' When the frame was complete, only that frame is dropped and parsing continues
                ' with the next one. Otherwise the whole buffer is cleared and control returns to
                ' the read loop.
                If FrameLength > 0 AndAlso buffer.Count >= FrameLength Then
                    buffer.RemoveRange(0, FrameLength)
                Else
                    buffer.Clear()
                    Exit Sub
                End If
            End Try
        End While

    End Sub


    ''' <summary>
    ''' Writes big-endian: 4660 (&amp;H1234) becomes &amp;H12 at Offset and &amp;H34 at Offset + 1.
    ''' </summary>
    Private Sub WriteUShortToBuffer(value As UInt16, ByRef Buffer() As Byte, Offset As Integer)
        Buffer(Offset) = value \ 256
        Buffer(Offset + 1) = value Mod 256
    End Sub

    ''' <summary>
    ''' Reads big-endian: bytes 01 2C give 256 + 44 = 300.
    ''' </summary>
    Private Function GetUShortFromByte(ByRef buffer As Byte(), Offset As Integer) As UInt16
        Return buffer(Offset) * 256 + buffer(Offset + 1)
    End Function

    ''' <summary>
    ''' Builds the reply frame. The transaction id and unit are echoed, the protocol id is 0, and
    ''' the length field is derived from the array size.
    ''' </summary>
    Private Function GetToSendBuffer(modbusCommand As ModbusCommand) As Byte()

        Dim ReturnBuffer() As Byte

        If modbusCommand.ExceptionCode = 0 Then


            Select Case modbusCommand.FunctionCode
                Case ModbusCommand.FunctionCodes.ReadHoldingRegister
                    ' ReDim gives 9 + 2·Count bytes: 6 header, unit, function code, byte count,
                    ' then the data. Count 3 yields 15 bytes.
                    ReDim ReturnBuffer(8 + modbusCommand.Count * 2)
                Case ModbusCommand.FunctionCodes.WriteSingleRegister
                    ' Both write replies use 12 bytes, echoing offset and either the written value
                    ' or the count.
                    ReDim ReturnBuffer(11)
                Case ModbusCommand.FunctionCodes.WriteMultipleRegisters
                    ReDim ReturnBuffer(11)
                Case Else
                    ' Any other function code, read input registers included, gets a 9-byte frame
                    ' with only unit and function code set.
                    ReDim ReturnBuffer(8)
            End Select
        Else
            ' Exception replies are 9 bytes: header, unit, function code with bit 7 set, and the
            ' exception code.
            ReDim ReturnBuffer(8)
        End If


        WriteUShortToBuffer(modbusCommand.TransId, ReturnBuffer, 0)
        WriteUShortToBuffer(0, ReturnBuffer, 2)
        ' Length counts everything after byte 5: 15 − 6 = 9 for a three-register read, 6 for
        ' writes, 3 for exceptions.
        WriteUShortToBuffer(ReturnBuffer.Length - 6, ReturnBuffer, 4)

        ReturnBuffer(6) = modbusCommand.Unit
        If modbusCommand.ExceptionCode = 0 Then
            ReturnBuffer(7) = modbusCommand.FunctionCode

            Select Case modbusCommand.FunctionCode
                Case ModbusCommand.FunctionCodes.ReadHoldingRegister

                    ' Byte count of the data; a Count above 127 does not fit in a byte and throws,
                    ' so the caller's catch drops the frame without a reply.
                    ReturnBuffer(8) = modbusCommand.Count * 2
                    For ii As Integer = 0 To modbusCommand.Count - 1
                        WriteUShortToBuffer(modbusCommand.Data(ii), ReturnBuffer, 9 + ii * 2)
                    Next
                Case ModbusCommand.FunctionCodes.WriteSingleRegister
                    WriteUShortToBuffer(modbusCommand.Offset, ReturnBuffer, 8)
                    WriteUShortToBuffer(modbusCommand.Data(0), ReturnBuffer, 10)
                Case ModbusCommand.FunctionCodes.WriteMultipleRegisters
                    WriteUShortToBuffer(modbusCommand.Offset, ReturnBuffer, 8)
                    WriteUShortToBuffer(modbusCommand.Count, ReturnBuffer, 10)
            End Select
        Else
            ' Adding &H80 marks the reply as an exception; function 3 is answered with &H83.
            ReturnBuffer(7) = modbusCommand.FunctionCode + &H80
            ReturnBuffer(8) = modbusCommand.ExceptionCode


        End If

        Return ReturnBuffer
    End Function

    ''' <summary>
    ''' Parses and answers frames by the same rules as HandleUpdateMode, step for step, so any
    ''' change to the framing has to be made in both.
    ''' </summary>
    Private Sub ExtractPackets(buffer As List(Of Byte), Stream As IO.Stream)
        While buffer.Count >= 6
            Dim RecBuffer() As Byte
            Dim FrameLength As Integer = 0
            Try
                RecBuffer = buffer.ToArray

                ' Same resynchronisation rule: a nonzero protocol id or length high byte discards
                ' everything buffered.
                If RecBuffer(2) <> 0 Or RecBuffer(3) <> 0 Or RecBuffer(4) <> 0 Then
                    'Error Old Buffer bad...
                    buffer.Clear()
                    Exit Sub
                End If


                Dim Size As Integer = GetUShortFromByte(RecBuffer, 4)


                If buffer.Count >= 6 + Size Then
                    FrameLength = 6 + Size

                    If Size < 6 Then
                        buffer.RemoveRange(0, FrameLength)
                        Continue While
                    End If

                    Dim ModCom As ModbusCommand


                    ModCom = New ModbusCommand(RecBuffer(7))
                    ModCom.TransId = GetUShortFromByte(RecBuffer, 0)
                    ModCom.Unit = RecBuffer(6)
                    ModCom.Offset = GetUShortFromByte(RecBuffer, 8)
                    ModCom.Count = GetUShortFromByte(RecBuffer, 10)
                    ModCom.Data = New UInt16(ModCom.Count - 1) {}

                    Select Case ModCom.FunctionCode
                        Case ModbusCommand.FunctionCodes.ReadInputRegister, ModbusCommand.FunctionCodes.ReadHoldingRegister

                        Case ModbusCommand.FunctionCodes.WriteSingleRegister
                            ModCom.Count = 1
                            ModCom.Data = New UInt16(0) {}
                            ModCom.Data(0) = GetUShortFromByte(RecBuffer, 10)

                        Case ModbusCommand.FunctionCodes.WriteMultipleRegisters
                            ' Values begin at byte 13 after the byte-count byte; a frame shorter
                            ' than 13 + 2·Count is dropped without a reply.
                            If 13 + ModCom.Count * 2 > FrameLength Then
                                buffer.RemoveRange(0, FrameLength)
                                Continue While
                            End If
                            For ii As Integer = 0 To ModCom.Count - 1
                                ModCom.Data(ii) = GetUShortFromByte(RecBuffer, 13 + ii * 2)
                            Next
                    End Select
                    RaiseEvent ServeCommand(ModCom)

                    Dim SendBuffer() As Byte
                    SendBuffer = GetToSendBuffer(ModCom)
                    Stream.Write(SendBuffer, 0, SendBuffer.Length)
                    buffer.RemoveRange(0, Size + 6)
                Else
                    Exit While
                End If


            Catch ex As Exception
                ' Drops only the failed frame when its full length was known; otherwise the buffer
                ' is cleared and control returns to the worker loop.
                If FrameLength > 0 AndAlso buffer.Count >= FrameLength Then
                    buffer.RemoveRange(0, FrameLength)
                Else
                    buffer.Clear()
                    Exit Sub
                End If
            End Try
        End While

    End Sub


End Class
