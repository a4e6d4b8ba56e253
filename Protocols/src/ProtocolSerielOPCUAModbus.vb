' Runs a serial OPC UA bridge: Init starts an OPCOverSerial server, and every ModbusCommand it
' raises goes to ServerCommands. ServerCommands turns register offsets into ZoneRequest parameter
' types and scales the register words into values. It gathers them in a DeviceRequest and raises
' ParameterRequest, so the handler fills in each request's result and value. It then turns the
' first failed result into a Modbus exception code. For reads, it writes the values back into
' Command.Data, scaled the opposite way. Init must run before any command can arrive, and Close
' stops the server only once Init has created it.
Option Explicit On
Option Strict On


Imports System.IO.Ports
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Text


Public Class ProtocolSerielOPCUAModbus
    Implements IProtocol

    ''' <summary>
    ''' Semicolon-separated list of setting options from the constructor; PossibleSettingStrings
    ''' splits it on each call.
    ''' </summary>
    Dim m_SettingStrings As String
    Dim m_DefaultSetting As String
    ''' <summary>
    ''' Set by Init together with m_DeviceID, from the caller's arguments.
    ''' </summary>
    Dim m_DeviceZoneCount As Integer
    Dim m_DeviceID As Integer
    Dim m_ProtocolTyp As Protocols.eProtocolTyp
    Dim m_InterfaceTyp As Protocols.eInterfaceTyp
    Public Const ConstNAME As String = "OPCUA"

    Public isOPCUA As Boolean = True
    Public Event LogDebugEntry(ByVal Zustand As String) Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection(ByVal connected As Boolean) Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo(ByVal Info As String) Implements IProtocol.DebugInfo
    Public Event LogEntry(ByVal Zustand As String) Implements IProtocol.LogEntry
    ''' <summary>
    ''' Raised with the Modbus error code text when a handled request comes back rejected, just
    ''' before ServerCommands gives up on the command.
    ''' </summary>
    Private Event DataDiscarded As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived(ByVal ReceivedString As String) Implements IProtocol.DataReceived
    Public Event DataSend(ByVal SendeString As String) Implements IProtocol.DataSend
    ''' <summary>
    ''' Nothing until Init runs; Close checks for this so it does nothing before Init.
    ''' </summary>
    Dim m_ModbusServer As OPCOverSerial

    ''' <summary>
    ''' Raised ByRef with a DeviceRequest. After raising it, the code reads each request's
    ''' RequestResult and Value, so those results come from whatever handles this event.
    ''' </summary>
    Private Event ParameterRequest(ByRef Request As DeviceRequest) Implements IProtocol.RequestFromDevice

    ''' <summary>
    ''' Only stores the arguments; no server exists until Init is called.
    ''' </summary>
    Public Sub New(ByVal Typ As Protocols.eProtocolTyp, _
                   ByVal InterfaceTyp As Protocols.eInterfaceTyp, _
                   ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting

    End Sub

    Public Overrides Function ToString() As String
        Return ConstNAME
    End Function


    ''' <summary>
    ''' Reads and writes clsMain.ApplicationType rather than a field of this instance, so a change
    ''' here is seen by everything else that reads it; Init also overwrites it with Device.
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
    ''' Returns True once the server has started. Any exception while the server is created or
    ''' started is written to LogEntry and gives False, and m_ModbusServer may then hold a server
    ''' that never started.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init

        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID

        clsMain.ApplicationType = IProtocol.eApplicationType.Device
        Try
            m_ModbusServer = New OPCOverSerial
            ' The handler is attached before StartServer so that no command can arrive without
            ' ServerCommands receiving it.
            AddHandler m_ModbusServer.ServeCommand, AddressOf Me.ServerCommands

            m_ModbusServer.StartServer()
            RaiseEvent LogEntry("Init Seriel to OPCUA successfull")

            Return True
        Catch ex As Exception
            RaiseEvent LogEntry("Error init Seriel to OPCUA : " & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rejects a command by setting Command.ExceptionCode and returning early. A successful write
    ''' leaves Data unchanged, and a successful read fills Data. Offset 0 gets code 2, the Modbus
    ''' illegal data address, before any request is built.
    ''' </summary>
    Private Sub ServerCommands(ByVal Command As ModbusCommand)
        Dim oDeviceRequest As New DeviceRequest(Me)

        With Command
            If .Offset = 0 Then
                Command.ExceptionCode = 2
                Exit Sub
            End If
        End With

        oDeviceRequest.IsOpcua = True

        ' Only single or multiple register writes and holding register reads are handled; any
        ' other function code gets code 1, the illegal function.
        Select Case Command.FunctionCode

            ' Each register number i from Offset to Offset+Count-1 is used directly as a parameter
            ' type, and j picks the matching Data word. For example, Offset 10 and Count 3 give
            ' types 10, 11 and 12 from Data(0..2). Running out of Data gives code 3.
            Case ModbusCommand.FunctionCodes.WriteSingleRegister, ModbusCommand.FunctionCodes.WriteMultipleRegisters
                Dim j As Integer = 0
                For i As Integer = Command.Offset To Command.Offset + Command.Count - 1

                    If j >= Command.Data.Length Then
                        Command.ExceptionCode = 3
                        Exit Sub
                    End If

                    Dim value As Double = Command.Data(j)

                    Select Case CType(i, ZoneRequest.eParameterTyp)
                        Case ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, _
                             ZoneRequest.eParameterTyp.ptFanucStateWord2, _
                             ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value

                            ' These types travel in tenths, so a register value of 235 becomes
                            ' 23.5.
                            value /= 10.0#

                        Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, _
                             ZoneRequest.eParameterTyp.ptModbusLowerTolerance, _
                             ZoneRequest.eParameterTyp.ptModbusMinValue, _
                             ZoneRequest.eParameterTyp.ptModbusMaxValue

                            ' The register is offset by 32768 so that negative values fit in an
                            ' unsigned word; 32518 becomes (32518 - 32768) / 10 = -25.0.
                            value -= 32768.0#
                            value /= 10.0#

                        ' For text types the whole of Data, from its first word, is read as one
                        ' string and sent as a single request. i then moves past the registers the
                        ' text used, so normally no further register in this command is handled.
                        Case ZoneRequest.eParameterTyp.ptModbusName, _
                             ZoneRequest.eParameterTyp.ptModbusLocationName, _
                             ZoneRequest.eParameterTyp.ptModbusUserMachineName, _
                             ZoneRequest.eParameterTyp.ptModbusSetMachineTime, _
                             ZoneRequest.eParameterTyp.ptModbusTimeZoneOffset, _
                             ZoneRequest.eParameterTyp.ptModbusSerialIP, _
                             ZoneRequest.eParameterTyp.ptModbusSerialNumber, _
                             ZoneRequest.eParameterTyp.ptModbusGetCurrentTime, _
                             ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant

                            Dim bNameBytes(199) As Byte
                            ' Text uses two UTF-16 bytes per register. At most 200 bytes are
                            ' copied, and the rest of the 200-byte buffer stays zero. Trim(Chr(0))
                            ' then strips those zero characters from both ends.
                            Buffer.BlockCopy(Command.Data, 0, bNameBytes, 0, Math.Min(Command.Data.Length * 2, 200))
                            ' Encoding.Unicode is UTF-16 little-endian, which matches the two
                            ' bytes per register that were copied.
                            Dim strName As String = System.Text.Encoding.Unicode.GetString(bNameBytes, 0, bNameBytes.Length)
                            strName = strName.Trim(Chr(0))

                            oDeviceRequest.AddZoneRequest(Command.Unit, CType(i, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, strName)
                            i += Command.Data.Length

                            Continue For

                        ' Joins the first two words of Data into one 32-bit number, high word
                        ' first; Data(0) = 1 and Data(1) = 2 give 65538. CLng keeps the
                        ' multiplication from overflowing a 16-bit word.
                        Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber

                            If Command.Data.Length < 2 Then
                                Command.ExceptionCode = 3
                                Exit Sub
                            End If

                            Dim DeviceMapping As UInt32 = CType(CLng(Command.Data(0)) * 65536 + Command.Data(1), UInt32)
                            oDeviceRequest.AddZoneRequest(Command.Unit, CType(i, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, DeviceMapping)
                            i += Command.Data.Length

                            Continue For
                    End Select

                    ' Types with no special case are sent unscaled, one request per register, and
                    ' only this path moves j on to the next Data word.
                    oDeviceRequest.AddZoneRequest(Command.Unit, CType(i, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtWriteParameterPermanent, value)
                    j += 1

                Next

            ' Fixed offsets pick a ready-made list of requests whose order sets the register
            ' layout, and any other offset builds one request per register.
            Case ModbusCommand.FunctionCodes.ReadHoldingRegister

                If Command.Offset = 501 Then

                    ' Used for Reading complete Device Config
                    ' Return all Parameters of this Device
                    Dim oDeviceZoneFirstNo As Integer = Math.Max(CInt(Command.Unit), 1)

                    ' A separate request asks for the zone count before the main list is built.
                    ' The event is raised straight away, so Value holds the count afterwards.
                    Dim odr As New DeviceRequest(Me)
                    odr.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolZoneCount, ZoneRequest.eRequestTyp.rtSendParameter, 0.0#)
                    RaiseEvent ParameterRequest(odr)

                    Dim oDeviceToolZoneCount As Integer = CInt(odr.ZoneRequests(0).Value) ' Device Zone count

                    ' The block is two device words plus five words per zone, from the first zone
                    ' to the zone count. With a count of 4 and unit 2, zones 2 to 4 allow 3 * 5 +
                    ' 2 = 17 registers, so a Count of 18 gets code 2.
                    If Command.Count > (oDeviceToolZoneCount + 1 - oDeviceZoneFirstNo) * 5 + 2 Then
                        Command.ExceptionCode = 2
                        Exit Sub
                    Else

                        ' The tool number, high part then low part, fills the first two registers
                        ' of the block.
                        oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoHigh, ZoneRequest.eRequestTyp.rtSendParameter)
                        oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoLow, ZoneRequest.eRequestTyp.rtSendParameter)

                        ' Five requests per zone, in a fixed order. The write-back maps request j
                        ' to Data word j, so changing this order changes the register layout.
                        For i As Integer = oDeviceZoneFirstNo To oDeviceToolZoneCount
                            oDeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eRequestTyp.rtSendParameter)
                            oDeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                            oDeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptFanucCurrentActual, ZoneRequest.eRequestTyp.rtSendParameter)
                            oDeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eRequestTyp.rtSendParameter)
                            oDeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptModbusTCPZoneSW1, ZoneRequest.eRequestTyp.rtSendParameter)

                        Next
                    End If

                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusName Then
                    ' A single request; the write-back below writes its text into Data starting at
                    ' the first word.
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eRequestTyp.rtSendParameter)

                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusDeviceStatus Then
                    ' Seven device-wide requests on zone 0, answered in this order from the first
                    ' register onward.
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckTriac, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckNVSError, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckDMSError, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceReductionOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPDeviceBoostOnOff, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusCheckDiagMode, ZoneRequest.eRequestTyp.rtSendParameter)


                ElseIf Command.Offset = ZoneRequest.eParameterTyp.ptModbusZoneStatus Then
                    ' Zone Commands
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechClampsTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eRequestTyp.rtSendParameter)


                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneOperationMode, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusReferenceZoneActivate, ZoneRequest.eRequestTyp.rtSendParameter)


                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_I_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_D_Value, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaptionFlag, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusReferenceZone, ZoneRequest.eRequestTyp.rtSendParameter)


                    ' The software version is asked for a second time, so its value also appears
                    ' at this later position in the block.
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eRequestTyp.rtSendParameter)
                    ' This entry is device-wide (zone 0), although it sits inside the per-zone
                    ' list.
                    oDeviceRequest.AddZoneRequest(0, ZoneRequest.eParameterTyp.ptModbusTCPToolMaxBoostTime, ZoneRequest.eRequestTyp.rtSendParameter)

                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneReduction, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusTCPZoneBoost, ZoneRequest.eRequestTyp.rtSendParameter)

                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eRequestTyp.rtSendParameter)

                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckSensorBreak, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckPolError, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckOverTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckUnderTemp, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckOverCurrent, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckUnderCurrent, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusCheckLeakage, ZoneRequest.eRequestTyp.rtSendParameter)


                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusUpperOutput, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusZoneManual, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusZoneOn, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusSetClosedLoopMode, ZoneRequest.eRequestTyp.rtSendParameter)

                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eRequestTyp.rtSendParameter)
                    oDeviceRequest.AddZoneRequest(Command.Unit, ZoneRequest.eParameterTyp.ptModbusMaxValue, ZoneRequest.eRequestTyp.rtSendParameter)


                Else

                    ' Here too the register number is the parameter type. Each request carries its
                    ' Data word, scaled as in the write path, and running out of Data gives code 2
                    ' instead of the write path's 3.
                    Dim j As Integer = 0
                    For i As Integer = Command.Offset To Command.Offset + Command.Count - 1

                        If j >= Command.Data.Length Then
                            Command.ExceptionCode = 2
                            Exit Sub
                        End If

                        Dim value As Double = Command.Data(j)

                        Select Case CType(i, ZoneRequest.eParameterTyp)
                            Case ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                                value /= 10.0#

                            Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eParameterTyp.ptModbusMaxValue
                                value -= 32768.0#
                                value /= 10.0#

                            ' Hundredths: 123 becomes 1.23.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSoftwareVersion
                                value /= 100.0#

                            Case ZoneRequest.eParameterTyp.ptModbusName

                        End Select

                        oDeviceRequest.AddZoneRequest(Command.Unit, CType(i, ZoneRequest.eParameterTyp), ZoneRequest.eRequestTyp.rtSendParameter, value)

                        ' Text and mapping types stand for a block of 50 registers. i += 49 plus
                        ' the loop step lands on the next block, while j advances by only one
                        ' word, so the next request takes the next Data word.
                        Select Case CType(i, ZoneRequest.eParameterTyp)
                            Case ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber, ZoneRequest.eParameterTyp.ptModbusSerialNumber, ZoneRequest.eParameterTyp.ptModbusUserMachineName, ZoneRequest.eParameterTyp.ptModbusLocationName, ZoneRequest.eParameterTyp.ptModbusSerialIP, ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant
                                i += 49
                        End Select

                        j += 1
                    Next

                End If

            Case Else
                Command.ExceptionCode = 1
                Exit Sub
        End Select

        ' The handler answers every request in the list at once, setting RequestResult and, for
        ' reads, the values.
        RaiseEvent ParameterRequest(oDeviceRequest)

        RaiseEvent DebugInfo(ConstNAME)

        Dim Cancel As Boolean = False
        Dim RequestCount As Integer = 0

        ' Stops at the first failed request: an invalid zone gives 2, out of range gives 3 and
        ' read-only gives 1. If none fails, RequestCount ends up as the total number of requests.
        For Each zr As ZoneRequest In oDeviceRequest.ZoneRequests

            RequestCount += 1

            Select Case zr.RequestResult

                Case ZoneRequest.eRequestResult.rrInvalidZoneNo
                    Command.ExceptionCode = 2
                    Cancel = True
                Case ZoneRequest.eRequestResult.rrOutOfRange
                    Command.ExceptionCode = 3
                    Cancel = True
                Case ZoneRequest.eRequestResult.rrParameterIsReadOnly
                    Command.ExceptionCode = 1
                    Cancel = True
            End Select

            ' On failure nothing more is written into Data, and the command returns with the
            ' exception code set.
            If Cancel Then
                RaiseEvent DebugInfo("Error: " & Command.ExceptionCode)
                RaiseEvent DataDiscarded("Modbuss Errorcode: " & Command.ExceptionCode.ToString)
                Exit Sub
            End If
        Next

        ' Writes need nothing more, so only holding register reads copy the results back.
        Select Case Command.FunctionCode

            Case ModbusCommand.FunctionCodes.ReadHoldingRegister

                ' Because i starts at Offset - 1, the expression i - Offset + 1 is the zero-based
                ' Data index. For example, Offset 100 and Count 3 write Data(0), Data(1) and
                ' Data(2).
                Dim j As Integer = 0
                ' The index j selects the ZoneRequest, and the position of i in the range selects
                ' the Data word, so the requests must have been added in the same order as the
                ' registers they answer.
                For i As Integer = Command.Offset - 1 To Command.Offset + Command.Count - 2

                    ' Asking for more registers than there are requests, or than Data holds, gives
                    ' code 2.
                    If j >= RequestCount OrElse j >= Command.Data.Length Then
                        Command.ExceptionCode = 2
                        Exit Sub
                    End If

                    Dim zr As ZoneRequest = oDeviceRequest.ZoneRequests(j)

                    Dim value As Double = zr.Value

                    Select Case zr.ParameterTyp
                        ' The reverse of the incoming scaling: 23.5 goes back to 235.
                        Case ZoneRequest.eParameterTyp.ptElotechDeviceID, ZoneRequest.eParameterTyp.ptElotechSoftwareVersion, ZoneRequest.eParameterTyp.ptFanucStateWord1, ZoneRequest.eParameterTyp.ptFanucStateWord2, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                            value *= 10.0#

                        ' The reverse of the offset: -2.5 becomes -25 and then 32743.
                        Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance, ZoneRequest.eParameterTyp.ptModbusLowerTolerance, ZoneRequest.eParameterTyp.ptModbusMinValue, ZoneRequest.eParameterTyp.ptModbusMaxValue
                            value *= 10.0#
                            value += 32768.0#

                        ' 1.23 goes back to 123.
                        Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSoftwareVersion
                            value *= 100.0#

                        Case ZoneRequest.eParameterTyp.ptModbusName, ZoneRequest.eParameterTyp.ptModbusLocationName, ZoneRequest.eParameterTyp.ptModbusUserMachineName, ZoneRequest.eParameterTyp.ptModbusSerialIP, ZoneRequest.eParameterTyp.ptModbusSerialNumber, ZoneRequest.eParameterTyp.ptModbusGetCurrentTime, ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant

                            ' In Visual Basic, comparing a string with Nothing also matches an
                            ' empty string, so both end up as an empty string before encoding.
                            If zr.StringValue = Nothing Then zr.StringValue = ""

                            Dim byte_array As Byte() = System.Text.Encoding.Unicode.GetBytes(zr.StringValue)

                            Dim int_array(99) As UInt16
                            ' The text is written from its own register's word of Data, limited to
                            ' 200 bytes (100 characters) and never more than Data can hold. Any
                            ' words beyond the text keep their previous content.
                            Buffer.BlockCopy(byte_array, 0, Command.Data, (i - Command.Offset + 1) * 2, Math.Min(Math.Min(byte_array.Length, 200), Buffer.ByteLength(Command.Data) - (i - Command.Offset + 1) * 2))

                            ' A text parameter fills a block of 50 registers with one request, so
                            ' i steps past the whole block and j to the next request.
                            j = j + 1
                            i = i + 49

                            Continue For


                        Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber
                            ' The check requires that the word after i's own position exists in
                            ' Data, since the value needs two words.
                            If Command.Data.Length < i - Command.Offset + 3 Then
                                Command.ExceptionCode = 2
                                Exit Sub
                            End If
                            ' The value is split back into the high word and the low word, in the
                            ' same order the write path expects, at its own registers. Like a text,
                            ' it stands for a block of 50 registers with one request.
                            Command.Data(i - Command.Offset + 1) = CType(zr.UInt32Value \ 65536, UInt16)
                            ' The reverse of the write path: 65538 gives a high word of 1 and a
                            ' low word of 2.
                            Command.Data(i - Command.Offset + 2) = CType(zr.UInt32Value Mod 65536, UInt16)
                            j += 1
                            i += 49

                            Continue For

                    End Select

                    ' CType from Double to UInt16 rounds to the nearest whole number, so 23.46
                    ' scaled to 234.6 is stored as 235.
                    Command.Data(i - Command.Offset + 1) = CType(value, UInt16)

                    j += 1

                Next
        End Select

    End Sub


    ''' <summary>
    ''' Returns the same constant as ToString.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property
    ''' <summary>
    ''' Each semicolon-separated part of the constructor's setting text becomes one entry, and the
    ''' array is rebuilt on every read.
    ''' </summary>
    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            Return m_SettingStrings.Split(";"c)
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


    ''' <summary>
    ''' Only stops the server; the ServeCommand handler that Init attached is not removed here.
    ''' </summary>
    Public Sub Close() Implements IProtocol.Close
        If Not m_ModbusServer Is Nothing Then
            m_ModbusServer.StopServer()
        End If
    End Sub

End Class
