' Serves a device's parameters over Modbus TCP. Init reads the settings, picks the listening port
' and starts a ModbusServer whose ServeCommand callbacks go to ServerCommands. ServerCommands
' turns each register read or write into a DeviceRequest of ZoneRequests and raises
' ParameterRequest so the host can fill or apply them. It then maps the results back into
' Command.Data or into a Modbus exception code. A few reserved offsets on unit 0 move tool files
' over FTP: ServerCommands starts an asynchronous connect and polls flags that FTPServerConnected
' sets once it has done the transfer, while tool numbers too large for one register are held
' between calls in m_ToolNo_High and m_ToolNo_Low.
Imports System.Reflection
Imports System.IO
Imports OpenNETCF.Net.Ftp

Public Class ProtocolModbus
    Implements IProtocol

    ''' <summary>
    ''' Semicolon-separated list of accepted setting strings. PossibleSettingStrings splits it, and
    ''' Init checks a non-FTP setting string against it with String.Contains, which is a substring
    ''' test, so any part of the list also passes.
    ''' </summary>
    Private m_SettingStrings As String
    Private m_DefaultSetting As String
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp
    ''' <summary>
    ''' Replaced by the constructor for the OPCUA protocol type; ToString and Name both return it.
    ''' </summary>
    Public ConstNAME As String = "Std. Modb. (TCP)"
    ''' <summary>
    ''' Set only by Init from the protocol type, and stays 0 for other types. ServerCommands
    ''' compares it with 503 to mark requests as OPC UA.
    ''' </summary>
    Private m_NetworkPort As Integer
    ''' <summary>
    ''' Set to True by Init only for the OPCUA protocol type.
    ''' </summary>
    Public isOPCUA As Boolean = False

    Public Event LogDebugEntry(ByVal DebugLogText As String) Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection(ByVal connected As Boolean) Implements IProtocol.LogMoxaConnection 'Nur Ethernet, gemeldet zu Moxa


    Public Event DebugInfo(ByVal Status As String) Implements IProtocol.DebugInfo
    Public Event LogEntry(ByVal LogText As String) Implements IProtocol.LogEntry
    ''' <summary>
    ''' Raised with the Modbus exception code as text whenever a zone request in a batch comes back
    ''' with an error result.
    ''' </summary>
    Private Event DataDiscarded(ByVal DataHexStr As String) Implements IProtocol.DataError
    Public Event DataReceived(ByVal DataHexStr As String) Implements IProtocol.DataReceived
    Public Event DataSend(ByVal DataHexStr As String) Implements IProtocol.DataSend
    ''' <summary>
    ''' Created only when the interface is TCP; Close stops it if it exists.
    ''' </summary>
    Private m_ModbusServer As ModbusServer

#Region "FTP-Server"
    ''' <summary>
    ''' A new FTP client is built for each transfer, and FTPServerConnected works on whichever
    ''' instance is current.
    ''' </summary>
    Private m_FTP_Server As FTP
    Private m_FTP_Local_Directory As String
    Private Enum eFTPDirection
        DownLoad
        UpLoad
    End Enum
    Private m_FTP_Direction As eFTPDirection
    ''' <summary>
    ''' These two flags are the handshake between the threads. ServerCommands clears both, then
    ''' polls m_FTP_OperationDone, and FTPServerConnected sets the success flag first and Done last.
    ''' </summary>
    Private m_FTP_OperationSuccessed As Boolean
    Private m_FTP_OperationDone As Boolean
    ''' <summary>
    ''' Tool number of the transfer in progress; it names both the local and the remote file as
    ''' "&lt;ToolNo&gt;.FTF".
    ''' </summary>
    Private m_FTP_ToolNo As Integer
    ''' <summary>
    ''' Folder "Tools" beside the assembly, which holds the tool files. Unlike the FTP folder, Init
    ''' does not create it.
    ''' </summary>
    Private m_Tools_Directory As String
    ''' <summary>
    ''' These four fields are filled only from a four-part comma-separated setting string in Init;
    ''' otherwise they stay Nothing.
    ''' </summary>
    Private m_FTP_Setting_Server As String
    Private m_FTP_Setting_Username As String
    Private m_FTP_Setting_UserPassword As String
    Private m_FTP_Setting_StartDirectory As String
    ''' <summary>
    ''' The two halves of a tool number combine as 65535 * High + Low, so High 1 and Low 5 give
    ''' 65540. Splitting 70000 gives Low = 70000 Mod 65535 = 4465 and High = (70000 - 4465) / 65535
    ''' = 1.
    ''' </summary>
    Private m_ToolNo_High As Integer
    Private m_ToolNo_Low As Integer
#End Region

    ''' <summary>
    ''' ServerCommands reads each ZoneRequest's Value, RequestResult and string or UInt32 value
    ''' right after RaiseEvent returns. Handlers must therefore fill them before they return.
    ''' </summary>
    Private Event ParameterRequest(ByRef Req As DeviceRequest) Implements IProtocol.RequestFromDevice

    ''' <summary>
    ''' Only stores its arguments; no server or directory is touched until Init.
    ''' </summary>
    Public Sub New(ByVal Typ As Protocols.eProtocolTyp, ByVal InterfaceTyp As Protocols.eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
        If Me.m_ProtocolTyp = Protocols.eProtocolTyp.ptOPCUA Then
            ConstNAME = "OPCUA"
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return ConstNAME
    End Function


    ''' <summary>
    ''' Reads and writes the shared clsMain.ApplicationType, so every instance sees the same value.
    ''' Init also overwrites it with Device.
    ''' </summary>
    Public Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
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

    ''' <summary>
    ''' Returns False for a setting string that is not accepted, for a non-TCP interface, or when
    ''' the server cannot start. An empty SettingString is accepted without any check.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        clsMain.ApplicationType = IProtocol.eApplicationType.Device

        ' A string with exactly four comma fields, such as "a,b,c,d", is taken as server, user,
        ' password and start directory. It is never checked against m_SettingStrings.
        If SettingString <> "" AndAlso SettingString.Split(",").Count = 4 Then
            m_FTP_Setting_Server = SettingString.Split(",")(0)
            m_FTP_Setting_Username = SettingString.Split(",")(1)
            m_FTP_Setting_UserPassword = SettingString.Split(",")(2)
            m_FTP_Setting_StartDirectory = SettingString.Split(",")(3)
        ElseIf SettingString <> "" AndAlso Not m_SettingStrings.Contains(SettingString) Then
            Return False
        End If

        ' Protocol types other than these two leave m_NetworkPort as it was, which is 0 on a first
        ' Init.
        Select Case m_ProtocolTyp
            Case Protocols.eProtocolTyp.ptOPCUA
                m_NetworkPort = 503
                Me.isOPCUA = True
            Case Protocols.eProtocolTyp.ptSellatorModbus
                m_NetworkPort = 502
        End Select

        ' Staging folder beside the assembly, created if missing. FTPServerConnected keeps
        ' FTP_Transfer.FTF there during every transfer.
        m_FTP_Local_Directory = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "FTP")
        If Not Directory.Exists(m_FTP_Local_Directory) Then
            Directory.CreateDirectory(m_FTP_Local_Directory)
        End If
        m_Tools_Directory = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Tools")

        ' Exceptions from creating or starting the server are logged and turned into False. The
        ' handler is attached before StartServer, so no command arrives without it.
        Try
            If m_InterfaceTyp = Protocols.eInterfaceTyp.itTCP Then
                m_ModbusServer = New ModbusServer(System.Net.IPAddress.Any, m_NetworkPort)
                AddHandler m_ModbusServer.ServeCommand, AddressOf ServerCommands
                m_ModbusServer.StartServer()
                RaiseEvent LogEntry("Init Modbus TCP successfull")

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            RaiseEvent LogEntry("Error init Modbus TCP : " & ex.ToString)
            Return False
        End Try
    End Function

    'Quelle: https://en.wikipedia.org/wiki/Modbus
    Private Sub ServerCommands(ByVal Command As ModbusCommand)
        ' Runs once per incoming Modbus command and answers by filling Command.Data or setting
        ' Command.ExceptionCode. Offset 0 is refused first. The tool and FTP offsets are then
        ' handled and exit early. Everything else goes through one generic path that builds
        ' Request, raises it once, checks every result and, for reads only, writes values back
        ' register by register.
        Dim Request As New DeviceRequest(Me)
        With Command
            ' Register 0 is never mapped: it is refused with exception 2 before any request is
            ' raised.
            If .Offset = 0 Then
                Command.ExceptionCode = 2        'illegal address
                Exit Sub
            End If
        End With
        ' Only the main Request gets the OPC UA flag. The mode and tool-number check requests
        ' built below do not.
        If m_NetworkPort = 503 Then
            RaiseEvent DebugInfo("OPCUA")
            Request.IsOpcua = True
        End If

        ' A register write to the FTP-operation offset on unit 0 downloads a tool file from the
        ' FTP server. Data(0) carries the tool number.
        If Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceFTPOperation And (Command.FunctionCode = ModbusCommand.FunctionCodes.WriteSingleRegister Or Command.FunctionCode = ModbusCommand.FunctionCodes.WriteMultipleRegisters) Then 'Request for Toolnummer
            ' A separate request keeps the mode check out of Request. A mode value of 0 is the
            ' only one that lets the transfer start.
            Dim RequestCheckMode As New DeviceRequest(Me)
            RequestCheckMode.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceOperationMode, ZoneRequest.eRequestTyp.rtSendParameter)
            RaiseEvent ParameterRequest(RequestCheckMode)
            If RequestCheckMode.ZoneRequests(0).Value = 0 Then 'Only accept FTP-Download in ProcessMode
                'Siehe: https://technet.microsoft.com/de-de/library/cc758812(v=ws.10).aspx
                m_FTP_ToolNo = Command.Data(0)
                ' A tool number of 0 means the number was sent earlier as two halves. With High 1
                ' and Low 5 the file fetched is 65540.FTF.
                If m_FTP_ToolNo = 0 Then
                    m_FTP_ToolNo = 65535 * m_ToolNo_High + m_ToolNo_Low
                End If
                ' The Connected handler is added to this new instance, and BeginConnect returns at
                ' once; the transfer itself runs in FTPServerConnected.
                m_FTP_Server = New FTP(m_FTP_Setting_Server)
                m_FTP_Direction = eFTPDirection.DownLoad
                m_FTP_OperationDone = False
                m_FTP_OperationSuccessed = False
                With m_FTP_Server
                    AddHandler .Connected, AddressOf FTPServerConnected
                    .BeginConnect(m_FTP_Setting_Username, m_FTP_Setting_UserPassword)
                End With
                ' Holds this command until FTPServerConnected sets m_FTP_OperationDone. The reply
                ' to the client waits for the whole transfer.
                Do Until m_FTP_OperationDone
                    System.Threading.Thread.Sleep(5)
                Loop
                If m_FTP_OperationSuccessed Then
                    'Möglicher Engineereingriff
                Else
                    ' A failed transfer is reported as exception 3, while success sends the write
                    ' back without an exception code.
                    Command.ExceptionCode = 3
                End If
            Else
                Command.ExceptionCode = 1        'illegal Function
            End If
            Exit Sub
        End If

        ' A one-register read of the FTP-operation offset on unit 0 uploads the tool file of the
        ' current tool to the FTP server. If the transfer succeeds, the reply is that tool's
        ' number.
        If Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceFTPOperation And Command.FunctionCode = ModbusCommand.FunctionCodes.ReadHoldingRegister And Command.Count = 1 Then 'Read Toolnummer
            Dim RequestCheckMode As New DeviceRequest(Me)
            RequestCheckMode.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceOperationMode, ZoneRequest.eRequestTyp.rtSendParameter)
            RaiseEvent ParameterRequest(RequestCheckMode)
            If RequestCheckMode.ZoneRequests(0).Value = 0 Then 'Only answer FTP-request in Processmode
                ' A new request replaces the mode check so that ZoneRequests(0) is the
                ' current-tool query.
                RequestCheckMode = New DeviceRequest(Me)
                RequestCheckMode.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool, ZoneRequest.eRequestTyp.rtSendParameter)
                RaiseEvent ParameterRequest(RequestCheckMode)
                m_FTP_ToolNo = RequestCheckMode.ZoneRequests(0).Value
                m_FTP_Server = New FTP(m_FTP_Setting_Server)
                m_FTP_Direction = eFTPDirection.UpLoad
                m_FTP_OperationDone = False
                m_FTP_OperationSuccessed = False
                With m_FTP_Server
                    AddHandler .Connected, AddressOf FTPServerConnected
                    .BeginConnect(m_FTP_Setting_Username, m_FTP_Setting_UserPassword)
                End With
                Do Until m_FTP_OperationDone
                    System.Threading.Thread.Sleep(5)
                Loop
                If m_FTP_OperationSuccessed Then
                    'Möglicher Engineereingriff
                    If m_FTP_ToolNo > 65535 Then
                        ' A tool number above 65535 does not fit one register, so the reply is 0
                        ' and the halves are stored for a later read. For example, 70000 stores
                        ' Low 4465 and High 1.
                        Command.Data(0) = 0

                        m_ToolNo_Low = m_FTP_ToolNo Mod 65535
                        m_ToolNo_High = (m_FTP_ToolNo - m_ToolNo_Low) / 65535
                    Else
                        Command.Data(0) = m_FTP_ToolNo
                    End If
                Else
                    Command.ExceptionCode = 3
                End If
            Else
                Command.ExceptionCode = 1        'illegal Function
            End If
            Exit Sub
        End If

        ' A read at the ToolNoHigh offset splits the current tool number. The high half goes to
        ' Data(0), and the low half to Data(1) only when exactly two registers were asked for.
        If Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoHigh And Command.FunctionCode = ModbusCommand.FunctionCodes.ReadHoldingRegister Then 'Read Toolnummer for Devices with more than 65535 Tools
            Dim RequestToolNumber As New DeviceRequest(Me)


            RequestToolNumber.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool, ZoneRequest.eRequestTyp.rtSendParameter)
            RaiseEvent ParameterRequest(RequestToolNumber)
            Dim Toolnumber As Integer = RequestToolNumber.ZoneRequests(0).Value
            ' Tool 0 clears both halves so that no stale split survives.
            If Toolnumber = 0 Then
                m_ToolNo_High = 0
                m_ToolNo_Low = 0
            Else
                m_ToolNo_Low = Toolnumber Mod 65535
                m_ToolNo_High = (Toolnumber - m_ToolNo_Low) / 65535
            End If
            Command.Data(0) = m_ToolNo_High
            If Command.Data.Length = 2 Then
                Command.Data(1) = m_ToolNo_Low
            End If
            Exit Sub
        ElseIf Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoHigh And Command.FunctionCode = ModbusCommand.FunctionCodes.WriteMultipleRegisters Then 'Write Toolnummer for Devices with more than 65535 Tools
            m_ToolNo_High = Command.Data(0)
            If Command.Data.Length >= 2 Then
                m_ToolNo_Low = Command.Data(1)
            End If
            Exit Sub
        ElseIf Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoLow And Command.FunctionCode = ModbusCommand.FunctionCodes.WriteMultipleRegisters Then 'Write Toolnummer for Devices with more than 65535 Tools
            m_ToolNo_Low = Command.Data(0)
            Exit Sub
        ElseIf Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool And Command.FunctionCode = ModbusCommand.FunctionCodes.WriteMultipleRegisters And Command.Data.Length = 1 Then 'Write Toolnummer for Devices with more than 65535 Tools / Select Tool to production
            Dim Toolnumber As Integer = Command.Data(0)
            If Toolnumber = 0 Then
                Toolnumber = 65535 * m_ToolNo_High + m_ToolNo_Low
                Dim RequestSelectTool As New DeviceRequest(Me)
                ' Sent as rtWriteParameter, not the permanent write type that the generic path
                ' uses.
                RequestSelectTool.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool, ZoneRequest.eRequestTyp.rtWriteParameter, Toolnumber)
                RaiseEvent ParameterRequest(RequestSelectTool)
                If RequestSelectTool.ZoneRequests(0).RequestResult = ZoneRequest.eRequestResult.rrNoError Then
                    'Möglicher Engineeingriff
                Else
                    Command.ExceptionCode = 3
                End If
                Exit Sub
            End If
        ElseIf Command.Unit = 0 And Command.Offset = ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool And Command.FunctionCode = ModbusCommand.FunctionCodes.ReadHoldingRegister And Command.Data.Length = 1 Then 'Read Toolnummer for Devices with more than 65535 Tools
            Dim RequestToolNumber As New DeviceRequest(Me)


            RequestToolNumber.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool, ZoneRequest.eRequestTyp.rtSendParameter)
            RaiseEvent ParameterRequest(RequestToolNumber)
            Dim Toolnumber As Integer = RequestToolNumber.ZoneRequests(0).Value
            If Toolnumber = 0 Then
                m_ToolNo_High = 0
                m_ToolNo_Low = 0
            Else
                m_ToolNo_Low = Toolnumber Mod 65535
                m_ToolNo_High = (Toolnumber - m_ToolNo_Low) / 65535
            End If
            If Toolnumber <= 65535 Then
                Command.Data(0) = Toolnumber
            Else
                Command.Data(0) = 0
            End If
            Exit Sub
        End If

        ' Generic path: the register address is cast straight to eParameterTyp, so each register
        ' number is a parameter.
        Select Case Command.FunctionCode
            Case ModbusCommand.FunctionCodes.WriteSingleRegister, ModbusCommand.FunctionCodes.WriteMultipleRegisters
                ' Index walks Command.Data, while Parameter walks register addresses from Offset;
                ' the two stay in step except where a multi-register value skips ahead.
                Dim Index As Integer = 0
                Dim Value As Double
                For Parameter As Integer = Command.Offset To Command.Offset + Command.Count - 1
                    ' Fewer data words than Count gives exception 3 before ParameterRequest is
                    ' raised, so nothing of this write reaches the host.
                    If Index >= Command.Data.Length Then
                        Command.ExceptionCode = 3        'illegal value
                        Exit Sub
                    End If
                    Value = Command.Data(Index)

                    Select Case CType(Parameter, ZoneRequest.eParameterTyp)
                        ' These registers carry tenths, so a raw value of 235 becomes 23.5.
                        Case ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                            Value /= 10
                        ' These registers are biased by 32768 and then in tenths. Raw 32618 gives
                        ' -150 and then -15.0, and raw 33268 gives 50.0.
                        Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eParameterTyp.ptModbusMaxValue
                            Value -= 32768
                            Value /= 10
                        Case ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eParameterTyp.ptModbusLocationName, ZoneRequest.eParameterTyp.ptModbusUserMachineName, ZoneRequest.eParameterTyp.ptModbusSetMachineTime, ZoneRequest.eParameterTyp.ptModbusTimeZoneOffset, ZoneRequest.eParameterTyp.ptModbusSerialIP, ZoneRequest.eParameterTyp.ptModbusSerialNumber, ZoneRequest.eParameterTyp.ptModbusGetCurrentTime, ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant, ZoneRequest.eParameterTyp.ptModbusVersionString
                            ' String parameters take the whole of Command.Data as text, two bytes
                            ' per register, capped at 100 registers.
                            Dim StringByte(199) As Byte

                            ' Copies at most 200 bytes. The rest of the buffer stays zero, and the
                            ' Trim below removes those padding characters.
                            Buffer.BlockCopy(Command.Data, 0, StringByte, 0, Math.Min(Command.Data.Length * 2, 200))
                            ' Encoding.Unicode is UTF-16 little-endian, so each register holds one
                            ' character.
                            Dim StringText As String = System.Text.Encoding.Unicode.GetString(StringByte, 0, StringByte.Length)
                            StringText = StringText.Trim(ControlChars.NullChar)
                            Request.AddZoneRequest(Command.Unit, CType(Parameter, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, StringText)
                            ' Moves Parameter past the registers the string used; when Count
                            ' equals Data.Length, the loop ends after this step. Index is not
                            ' advanced.
                            Parameter += Command.Data.Length
                            Continue For
                        ' The mapping number is a 32-bit value in Data(0) (high) and Data(1)
                        ' (low), the first two words of the command. Data(0) = 1 and Data(1) = 2
                        ' give 65538.
                        Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber
                            If Command.Data.Length < 2 Then
                                Command.ExceptionCode = 3        'illegal value
                                Exit Sub
                            End If
                            Dim UInt32_Value As UInt32
                            ' CLng widens before the multiply, so a high word up to 65535 times
                            ' 65536 cannot overflow Integer arithmetic.
                            UInt32_Value = CLng(Command.Data(0)) * 65536 + Command.Data(1)
                            Request.AddZoneRequest(Command.Unit, CType(Parameter, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, UInt32_Value)
                            Parameter += Command.Data.Length
                            Continue For
                    End Select

                    ' Every other register becomes one permanent write of its scaled value, in
                    ' register order.
                    Request.AddZoneRequest(Command.Unit, CType(Parameter, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, Value)
                    Index += 1
                Next
            Case ModbusCommand.FunctionCodes.ReadHoldingRegister
                ' Offset 501 reads a status block: two tool-number words, then five words per zone
                ' from StartZonNo up to the zone count. Unit 0 starts at zone 1.
                If Command.Offset = 501 Then
                    Dim StartZonNo As Integer = Math.Max(Command.Unit, 1)
                    Dim RequestZoneCount As New DeviceRequest(Me)

                    RequestZoneCount.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolZoneCount, ZoneRequest.eRequestTyp.rtSendParameter)
                    RaiseEvent ParameterRequest(RequestZoneCount)
                    Dim ZoneCount As Integer = RequestZoneCount.ZoneRequests(0).Value

                    ' The largest Count allowed is five words per zone plus two. With 4 zones and
                    ' unit 0 that is (4 + 1 - 1) * 5 + 2 = 22, and anything above gives exception
                    ' 2.
                    If Command.Count > ((ZoneCount + 1 - StartZonNo) * 5) + 2 Then
                        Command.ExceptionCode = 2               'Illegal address
                        Exit Sub
                    End If

                    ' The reply loop maps the n-th added request to the n-th register. This order
                    ' is therefore the layout of the block.
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoHigh, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoLow, ZoneRequest.eRequestTyp.rtSendParameter)
                    For ZoneNo As Integer = StartZonNo To ZoneCount
                        Request.AddZoneRequest(ZoneNo, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eRequestTyp.rtSendParameter)
                        Request.AddZoneRequest(ZoneNo, ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                        Request.AddZoneRequest(ZoneNo, ZoneRequest.eParameterTyp.ptFanucCurrentActual, ZoneRequest.eRequestTyp.rtSendParameter)
                        Request.AddZoneRequest(ZoneNo, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eRequestTyp.rtSendParameter)
                        Request.AddZoneRequest(ZoneNo, ZoneRequest.eParameterTyp.ptModbusTCPZoneSW1, ZoneRequest.eRequestTyp.rtSendParameter)
                    Next
                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusName Then
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eRequestTyp.rtSendParameter)
                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusVersionString Then
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusVersionString, ZoneRequest.eRequestTyp.rtSendParameter)
                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusDeviceStatus Then
                    'Permanent read values
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    ' With the request above, these seven device-level values fill seven
                    ' consecutive registers from Offset in the order added. A Count above seven
                    ' ends in exception 2 in the reply loop.
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckTriac, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckNVSError, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckDMSError, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceReductionOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceBoostOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckDiagMode, ZoneRequest.eRequestTyp.rtSendParameter)
                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusZoneStatus Then
                    'Permanent read values
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eRequestTyp.rtSendParameter)
                    ' One register per entry in this fixed order. The software-version parameter
                    ' appears at two positions, and the maximum boost time is read from unit 0
                    ' rather than from the addressed zone.
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneOperationMode, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusReferenceZoneActivate, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_I_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_D_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaptionFlag, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusReferenceZone, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPToolMaxBoostTime, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneReduction, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneBoost, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckSensorBreak, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckPolError, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckOverTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckUnderTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckOverCurrent, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckUnderCurrent, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckLeakage, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusUpperOutput, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusZoneManual, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusZoneOn, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusSetClosedLoopMode, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusMaxValue, ZoneRequest.eRequestTyp.rtSendParameter)
                    Request.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechTempActual, ZoneRequest.eRequestTyp.rtSendParameter)
                Else
                    ' Any other read gets one request per register, carrying the client's current
                    ' data word scaled the same way as a write.
                    Dim Value As Double
                    Dim Index As Integer = 0
                    For Parameter As Integer = Command.Offset To Command.Offset + Command.Count - 1
                        ' Data shorter than Count gives exception 3 before anything is requested.
                        If Index >= Command.Data.Length Then
                            Command.ExceptionCode = 3        'illegal value
                            Exit Sub
                        End If
                        Value = Command.Data(Index)

                        Select Case CType(Parameter, ZoneRequest.eParameterTyp)
                            Case ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                                Value /= 10
                            Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eParameterTyp.ptModbusMaxValue
                                Value -= 32768
                                Value /= 10
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSoftwareVersion
                                ' The device software version is in hundredths, so raw 123 becomes
                                ' 1.23.
                                Value /= 100
                            Case ZoneRequest.eParameterTyp.ptModbusName
                        End Select
                        Request.AddZoneRequest(Command.Unit, CType(Parameter, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, Value)
                        Select Case CType(Parameter, ZoneRequest.eParameterTyp)
                            ' These parameters take 50 registers each: the extra 49 plus the loop
                            ' step. This matches the skip in the reply loop, so request order and
                            ' register positions line up.
                            Case ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber, ZoneRequest.eParameterTyp.ptModbusSerialNumber, ZoneRequest.eParameterTyp.ptModbusUserMachineName, ZoneRequest.eParameterTyp.ptModbusLocationName, ZoneRequest.eParameterTyp.ptModbusSerialIP, ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant, ZoneRequest.eParameterTyp.ptModbusVersionString
                                Parameter += 49
                        End Select
                        Index += 1
                    Next
                End If
            ' Only register reads and writes are served, and no request is raised for other
            ' function codes.
            Case Else
                Command.ExceptionCode = 1        'illegal Function
                Exit Sub
        End Select
        ' One event carries the whole batch, and the handlers fill each ZoneRequest's value and
        ' RequestResult.
        RaiseEvent ParameterRequest(Request)

        ' The first failing result decides the exception code, and later results are not looked
        ' at. Results other than these three count as success.
        Dim RequestError As Boolean = False
        For Each ZoneRequest As ZoneRequest In Request.ZoneRequests
            Select Case ZoneRequest.RequestResult
                Case ZoneRequest.eRequestResult.rrInvalidZoneNo
                    Command.ExceptionCode = 2        'illegal address
                    RequestError = True
                Case ZoneRequest.eRequestResult.rrOutOfRange
                    Command.ExceptionCode = 3        'illegal value
                    RequestError = True
                Case ZoneRequest.eRequestResult.rrParameterIsReadOnly
                    Command.ExceptionCode = 1        'illegal Function
                    RequestError = True
            End Select
            If RequestError Then
                RaiseEvent DebugInfo("Error: " & Command.ExceptionCode)
                RaiseEvent DataDiscarded("Modbuss Errorcode: " & Command.ExceptionCode.ToString)
                Exit Sub
            End If
        Next

        ' Only reads fill Command.Data; a successful write returns without an exception code.
        Select Case Command.FunctionCode
            Case ModbusCommand.FunctionCodes.ReadHoldingRegister
                Dim ReqestIndex As Integer = 0
                ' ReqestIndex indexes Request.ZoneRequests, and the position of Parameter in
                ' the range indexes Command.Data. The order in which requests were added is
                ' therefore the register order of the reply.
                For Parameter As Integer = Command.Offset - 1 To Command.Offset + Command.Count - 2                        'Achtung: Modbus start mit 0; Profinet startet mit 1
                    ' Parameter starts at Offset - 1, so Parameter - Offset + 1 is the zero-based
                    ' Data index. Offset 10 and Count 3 give Parameter 9 to 11 and indices 0 to 2.
                    ' Running out of requests or data gives exception 2.
                    If ReqestIndex >= Request.ZoneRequests.Count OrElse ReqestIndex >= Command.Data.Length Then
                        Command.ExceptionCode = 2        'illegal address
                        Exit Sub
                    End If
                    Dim ZoneRequest As ZoneRequest = Request.ZoneRequests(ReqestIndex)
                    Dim Value As Double = ZoneRequest.Value
                    Select Case ZoneRequest.ParameterTyp
                        ' The inverse of the write scaling, so 23.5 goes out as 235.
                        Case ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                            Value *= 10
                        ' Scaled by ten, then biased, so -15.0 becomes -150 and then 32618.
                        Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eParameterTyp.ptModbusMaxValue
                            Value *= 10
                            Value += 32768
                        ' A version of 1.23 goes out as 123.
                        Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSoftwareVersion
                            Value *= 100
                        Case ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eParameterTyp.ptModbusLocationName, ZoneRequest.eParameterTyp.ptModbusUserMachineName, ZoneRequest.eParameterTyp.ptModbusSerialIP, ZoneRequest.eParameterTyp.ptModbusSerialNumber, ZoneRequest.eParameterTyp.ptModbusGetCurrentTime, ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant, ZoneRequest.eParameterTyp.ptModbusVersionString
                            ' A string value of Nothing is replaced with an empty string so
                            ' GetBytes gets text; the registers are then left as they were.
                            If ZoneRequest.StringValue = Nothing Then ZoneRequest.StringValue = ""
                            Dim StringByte() As Byte = System.Text.Encoding.Unicode.GetBytes(ZoneRequest.StringValue)
                            Dim StringUInt16(99) As UInt16
                            ' Copies at most 200 bytes, and never more than Command.Data
                            ' holds, starting at the string's own register. The text is UTF-16
                            ' little-endian, one character per register.
                            Buffer.BlockCopy(StringByte, 0, Command.Data, (Parameter - Command.Offset + 1) * 2, Math.Min(Math.Min(StringByte.Length, 200), (Command.Data.Length - (Parameter - Command.Offset + 1)) * 2))
                            ' One request fills up to 50 registers, so the request index moves by
                            ' one while Parameter moves by 50.
                            ReqestIndex += 1
                            Parameter += 49
                            Continue For
                        Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber
                            ' The two words need two registers from this position. At the first
                            ' register (Parameter = Offset - 1) that means Data.Length of at least
                            ' 2.
                            If Command.Data.Length < Parameter - Command.Offset + 3 Then
                                Command.ExceptionCode = 2        'illegal address
                                Exit Sub
                            End If
                            ' High word first at its own registers: 65538 gives 1 and 2. Like a
                            ' string, it spans 50 registers with one request.
                            Command.Data(Parameter - Command.Offset + 1) = ZoneRequest.UInt32Value \ 65536
                            Command.Data(Parameter - Command.Offset + 2) = ZoneRequest.UInt32Value Mod 65536
                            ReqestIndex += 1
                            Parameter += 49
                            Continue For
                    End Select
                    ' All remaining types use one register per request. The Double is converted
                    ' with Visual Basic rounding, so 234.6 is sent as 235.
                    Command.Data(Parameter - Command.Offset + 1) = Value
                    ReqestIndex += 1
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the FTP client reports a connection and does the whole transfer inside that
    ''' handler. It always ends by setting m_FTP_OperationDone, with success only if every step
    ''' completed, and the polling loop in ServerCommands depends on that.
    ''' </summary>
    Private Sub FTPServerConnected()
        Try
            Dim FileStruktur As New FileInfo(IO.Path.Combine(m_FTP_Local_Directory, "FTP_Transfer.FTF"))
            ' The staging file is deleted first because the upload's CopyTo does not overwrite and
            ' would throw if the file already existed.
            If FileStruktur.Exists Then
                FileStruktur.Delete()
            End If
            Select Case m_FTP_Direction
                Case eFTPDirection.UpLoad
                    ' Upload copies Tools\<ToolNo>.FTF to the staging file and sends it to the
                    ' start directory under the same name. A missing tool file throws and ends as
                    ' a failure.
                    Dim Local_FTF_File As New FileInfo(IO.Path.Combine(m_Tools_Directory, m_FTP_ToolNo.ToString & ".FTF"))
                    Local_FTF_File.CopyTo(FileStruktur.FullName)
                    ' A new FileInfo for the same staging path as FileStruktur.
                    Dim Remote_FTF_File As New FileInfo(IO.Path.Combine(m_FTP_Local_Directory, "FTP_Transfer.FTF"))
                    m_FTP_Server.RemoteDirectory = m_FTP_Setting_StartDirectory
                    ' Using closes the read stream before Disconnect runs.
                    Using FTF_Stream As FileStream = Remote_FTF_File.OpenRead
                        m_FTP_Server.SendFile(FTF_Stream, m_FTP_ToolNo.ToString & ".FTF")
                    End Using
                    m_FTP_Server.Disconnect()
                    Remote_FTF_File = Nothing
                Case eFTPDirection.DownLoad
                    With m_FTP_Server
                        .RemoteDirectory = m_FTP_Setting_StartDirectory
                        ' Download fetches <ToolNo>.FTF from the start directory into the staging
                        ' file.
                        .GetFile(m_FTP_ToolNo.ToString & ".FTF", IO.Path.Combine(m_FTP_Local_Directory, "FTP_Transfer.FTF"), True)
                        .Disconnect()
                    End With
                    ' Overwrites any existing tool file of that number. If the Tools folder does
                    ' not exist, this throws and the transfer counts as failed.
                    FileStruktur.CopyTo(IO.Path.Combine(m_Tools_Directory, m_FTP_ToolNo.ToString & ".FTF"), True)
            End Select
            ' Success is set before Done, so the poller never sees Done together with a stale
            ' success flag.
            m_FTP_OperationSuccessed = True
            m_FTP_OperationDone = True
        Catch ex As Exception
            ' Any failed step disconnects and reports failure, but still sets Done so the waiting
            ' command can answer with exception 3.
            m_FTP_Server.Disconnect()
            m_FTP_OperationSuccessed = False
            m_FTP_OperationDone = True
        End Try
    End Sub

    ''' <summary>
    ''' Same text as ToString.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property

    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            ' Splits on ";", the separator of the list given to the constructor.
            Return m_SettingStrings.Split(";")
        End Get
    End Property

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

    Public Sub Close() Implements IProtocol.Close
        ' Does nothing when no server was created, for example for a non-TCP interface or before
        ' Init.
        If Not m_ModbusServer Is Nothing Then
            m_ModbusServer.StopServer()
        End If
    End Sub
End Class
