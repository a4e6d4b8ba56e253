' Speaks the ARBURG serial protocol as the device side. Init opens a SerialPort from a
' comma-separated setting string. Each DataReceived event appends the incoming bytes to m_Buffer
' and calls MainProcess, which cuts that buffer into address-framed blocks. Only blocks whose
' command address belongs to this device are checksum-checked and answered; every other complete
' block is dropped. A valid command becomes a DeviceRequest raised through ParameterRequest, and
' the answer frame is built from that request after the handlers return. m_LastReceivedDeviceID
' carries the sender from MainProcess to SendNAK.
Imports System.IO
Imports System.IO.Ports

''' <summary>
''' Created only through the Friend constructor, so instances come from inside this assembly.
''' </summary>
Public Class ProtocolARBURG
    Implements IProtocol
    'V106 - 29.01.2013 - BUG: a log entry is written when no log file is configured
    'V105 - 06.11.2012 - BUG: the "isRampActiv" flag was not set correctly on all zones (PNetSellator Version 1.2.0.70)
    'V104 - 02.07.2012 - BUG: Solved PNetSellator Bug 7640 -  "tty to Overrs232" does not work on Linux System
    'V103 - 27.06.2011 - BUG (Mantis Ticket 7019): the buffer of serialports are too small: (ARBURG and Wittmann)
    'V102 - 01.01.2011 - A2 KW49 - ADD: ARBURG A2 protcol is implemented
    'V101 - 23.12.2010 - KW50 - ADD: new "Init(DeviceID, ZoneCount, Port, SettingString, FirstZoneNo) function (overwrites the standard "init" function)
    'V100 - 16.10.2010 - Initial Version (this protocol version was taken from the old "TTY Modul" ProtocolARBURGA1.)

#Region "Members"
    ''' <summary>
    ''' Frames are classified by their address byte: 49 to 80 are reply addresses and 177 to 208,
    ''' the same range plus 128, are command addresses. Own means the address belongs to this
    ''' device. Only OwnCommand blocks are checked and answered.
    ''' </summary>
    Private Enum eBlockType
        Undefine = -1
        OwnReceived = 0
        ForeignReceived = 1
        OwnCommand = 2
        ForeignCommand = 3
    End Enum
    ''' <summary>
    ''' A1 gives the whole device one address that carries every zone in one frame. A2 gives each
    ''' zone its own address, starting at FirstZoneNo, with one zone per frame.
    ''' </summary>
    Private Enum eARBURGProtocolTyp
        A1_MultiChannel = 1
        A2_SingleChannel = 2
    End Enum


    Private m_SettingStrings As String 'Setting string at initialization (e.g. "2400,8,N,1;4800,7,N,1;9600,8,E,1;19200,8,N,1;")
    Private m_DefaultSetting As String
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_FirstZoneNo As Integer
    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp
    Private Const ConstNAME = "ARBURG"          'Displayed protocol inside PNetSellator
    Private m_ARBURGProtocolTyp As eARBURGProtocolTyp
    ''' <summary>
    ''' Address offset of the last own command (address minus 176), kept for SendNAK; -1 until a
    ''' command arrives.
    ''' </summary>
    Private m_LastReceivedDeviceID As Integer = -1


    Public Event LogDebugEntry As IProtocol.LogDebugEntryEventHandler Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection As IProtocol.LogMoxaConnectionEventHandler Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo As IProtocol.DebugInfoEventHandler Implements IProtocol.DebugInfo

    Public Event LogEntry As IProtocol.LogEntryEventHandler Implements IProtocol.LogEntry
    Private Event DataDiscarded As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived As IProtocol.DataReceivedEventHandler Implements IProtocol.DataReceived

    Public Event DataSend As IProtocol.DataSendEventHandler Implements IProtocol.DataSend
    Private WithEvents m_IO As SerialPort
    ''' <summary>
    ''' Received bytes not yet consumed, grown by m_IO_DataReceived and trimmed by MainProcess;
    ''' Nothing when empty.
    ''' </summary>
    Private m_Buffer() As Byte
    Private m_CallbackBuffer(999) As Byte
    ''' <summary>
    ''' Set in the constructor from whether the marker file exists beside the assembly.
    ''' </summary>
    Private m_isRS232overTTY As Boolean = True
    ''' <summary>
    ''' Timestamp of the last own command in 100 ns ticks; debug entries divide the difference by
    ''' 10000 to report milliseconds.
    ''' </summary>
    Private m_Ticks As Long
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Sets clsMain.ApplicationType to Device application-wide, not just for this instance.
    ''' </summary>
    Friend Sub New(ByVal Typ As Protocols.eProtocolTyp, ByVal InterfaceTyp As Protocols.eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
        clsMain.ApplicationType = IProtocol.eApplicationType.Device

        Dim FileName As String = Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        If FileName.StartsWith("file:///") Then FileName = FileName.Substring("file://".Length)
        m_isRS232overTTY = File.Exists(IO.Path.Combine(Path.GetDirectoryName(FileName), "TTYToverRS232.TXT"))
    End Sub
#End Region


    ''' <summary>
    ''' Yields e.g. "ARBURG (TTY)"; other interface types give just the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Buffer As String = ConstNAME
        Select Case m_InterfaceTyp
            Case Protocols.eInterfaceTyp.itRS232 : Buffer &= " (RS232)"
            Case Protocols.eInterfaceTyp.itRS485 : Buffer &= " (RS485)"
            Case Protocols.eInterfaceTyp.itTTY : Buffer &= " (TTY)"
        End Select
        Return Buffer
    End Function


    ReadOnly Property DefaultSettingString() As String Implements IProtocol.DefaultSettingString
        Get
            Return m_DefaultSetting
        End Get
    End Property

    ''' <summary>
    ''' Expects baud,databits,parity,stopbits,type, e.g. "9600,8,N,1,A2". Resets m_Buffer so bytes
    ''' from an earlier session are not parsed. Returns False only when port setup or opening fails.
    ''' The fifth field is read before the Try, so a shorter string other than the legacy one throws
    ''' to the caller.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init

        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        m_Buffer = Nothing

        'Hotfix für bestehende Projekte ( per download generiert und kein Arbrug -Protokoll typ spezifiziert ) BOF
        Dim Buffer As String = SettingString
        ' The legacy value without a type field is treated as A1, giving "4800,8,E,1,A1".
        If SettingString = "4800,8,E,1" Then Buffer &= ",A1"    'Old Arburg configurations
        'Hotfix für bestehende Projekte ( per download generiert und kein Arbrug -Protokoll typ spezifiziert )  EOF

        Select Case Buffer.Split(",")(4)
            ' A type other than A1 or A2 leaves m_ARBURGProtocolTyp unchanged. While it matches
            ' neither enum value, as before the first successful Init, MainProcess classifies no
            ' block as own or foreign.
            Case "A1"
                m_ARBURGProtocolTyp = eARBURGProtocolTyp.A1_MultiChannel
                m_DeviceID = DeviceID
                ' A1 zones are always numbered from 1, so FirstZoneNo is not used here.
                m_FirstZoneNo = 1
            Case "A2"
                m_ARBURGProtocolTyp = eARBURGProtocolTyp.A2_SingleChannel
                ' In A2 the own zone addresses run from FirstZoneNo to FirstZoneNo +
                ' DeviceZoneCount - 1.
                m_FirstZoneNo = FirstZoneNo
                m_DeviceID = DeviceID
        End Select


        Try
            ' Assigning the WithEvents field wires m_IO_DataReceived to this port.
            m_IO = New SerialPort(Port.ToString)
            With m_IO
                .BaudRate = CInt(Buffer.Split(",")(0)) '4800,7,N,1
                .DataBits = CInt(Buffer.Split(",")(1))

                ' Parity letters other than E, O or N leave the SerialPort default.
                Select Case Buffer.Split(",")(2).ToUpper
                    Case "E", "EVEN" : .Parity = IO.Ports.Parity.Even
                    Case "O", "ODD" : .Parity = IO.Ports.Parity.Odd
                    Case "N", "NONE" : .Parity = IO.Ports.Parity.None
                End Select


                ' CInt of "1" or "2" converts directly to StopBits.One or StopBits.Two.
                .StopBits = CInt(Buffer.Split(",")(3))
                .ReadBufferSize = 1024  'V103 --> the buffer of serialports are too small
                .Handshake = IO.Ports.Handshake.None
                ' A threshold of 1 raises DataReceived as soon as one byte is available; it is not
                ' set on Linux.
                If clsMain.isLinux = False Then .ReceivedBytesThreshold = 1
                .Open()
            End With
            RaiseEvent LogEntry("Init port " & Port.ToString & " successfull")
            Return True
        Catch ex As Exception
            RaiseEvent LogEntry("Error open port: " & ex.ToString)
            Return False
        End Try
    End Function

    ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property
    ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            ' A trailing semicolon, as in the example setting string, yields a final empty entry.
            Return m_SettingStrings.Split(";")
        End Get
    End Property

#Region "Main Process"


    ''' <summary>
    ''' Loops over m_Buffer, taking one complete block per pass until the buffer is empty. Returns
    ''' early, leaving m_Buffer for the next DataReceived, when no classifiable block start is found
    ''' or the first one found is not yet complete. Any exception discards both the port's input
    ''' buffer and m_Buffer.
    ''' </summary>
    Private Sub MainProcess()
        Dim LastErrBlockType As eBlockType = eBlockType.Undefine
        Dim Buffer() As Byte = Nothing
        Dim BlockStart, BlockSize, BlockEnd As Integer

        Dim DataBlockReceived As Boolean
        Dim Index As Integer = 0
        DataBlockReceived = False

        Dim blockType As eBlockType
        Try
            Do Until DataBlockReceived
                blockType = eBlockType.Undefine
                BlockSize = -1
                BlockStart = -1
                BlockEnd = -1
                Index = -1

                If m_Buffer.Length > 4 Then
                    ' A block start is an 'A' command byte four bytes after the address byte. The
                    ' loop bound requires at least four more bytes after the 'A', so a buffer
                    ' under 9 bytes is never scanned.
                    For i As Integer = 4 To m_Buffer.Length - 5
                        If (m_Buffer(i) = Asc("A")) Then
                            Index = i
                            blockType = eBlockType.Undefine


                            ' The three bytes between the address and the command byte hold the
                            ' block length in the hex coding read by GetPseudoAsciiValue.
                            Dim DeviceAddress As Integer = m_Buffer(Index - 4)

                            ' Range 49 to 80 is 48 plus 1 to 32, so A1 device 2 replies as 50.
                            If DeviceAddress >= 49 And DeviceAddress <= 80 Then         '64 Gerätetypen sind in der Spezifikation angegeben
                                Select Case m_ARBURGProtocolTyp
                                    Case eARBURGProtocolTyp.A1_MultiChannel
                                        If DeviceAddress = (48 + m_DeviceID) Then            'Ist die Empfangene Adresse für diese Modul
                                            blockType = eBlockType.OwnReceived
                                        Else
                                            blockType = eBlockType.ForeignReceived
                                        End If
                                    Case eARBURGProtocolTyp.A2_SingleChannel
                                        ' Example for A2 with FirstZoneNo 3 and 2 zones: addresses
                                        ' 51 and 52 are own.
                                        If DeviceAddress >= (48 + m_FirstZoneNo) And DeviceAddress <= 48 + m_FirstZoneNo + (m_DeviceZoneCount - 1) Then
                                            'V102
                                            blockType = eBlockType.OwnReceived
                                        Else
                                            blockType = eBlockType.ForeignReceived
                                        End If
                                End Select
                            End If

                            ' Command addresses are the reply address plus 128, so A1 device 2 is
                            ' commanded at 178.
                            If DeviceAddress >= 177 And DeviceAddress <= 208 Then         '64 Gerätetypen sind in der Spezifikation angegeben
                                Select Case m_ARBURGProtocolTyp
                                    Case eARBURGProtocolTyp.A1_MultiChannel
                                        If DeviceAddress = (176 + m_DeviceID) Then            'Ist die Empfangene Adresse für diese Modul
                                            blockType = eBlockType.OwnCommand
                                        Else
                                            blockType = eBlockType.ForeignCommand
                                        End If
                                    Case eARBURGProtocolTyp.A2_SingleChannel
                                        ' With FirstZoneNo 3 and 2 zones, commands at 179 and 180
                                        ' are own.
                                        If DeviceAddress >= (176 + m_FirstZoneNo) And DeviceAddress <= 176 + m_FirstZoneNo + (m_DeviceZoneCount - 1) Then
                                            blockType = eBlockType.OwnCommand
                                        Else
                                            blockType = eBlockType.ForeignCommand
                                        End If
                                End Select
                            End If

                            ' An 'A' whose address byte lies in neither range is treated as data,
                            ' and the scan continues.
                            If blockType <> eBlockType.Undefine Then
                                ' Example: length bytes 48, 49, 58 read as hex "01A", a 26-byte
                                ' block counted from the address byte through both checksum bytes.
                                BlockSize = GetPseudoAsciiValue(m_Buffer(Index - 4 + 1), m_Buffer(Index - 4 + 2), m_Buffer(Index - 4 + 3))
                                ' Returning here keeps every buffered byte, including any before
                                ' BlockStart, so the block is retried when more data arrives.
                                If m_Buffer.Length - (Index - 4) < BlockSize Then
                                    'Not enough bytes in the input buffer | wait for next cycle
                                    Exit Sub
                                End If
                                BlockStart = Index - 4
                                BlockEnd = Index - 4 + BlockSize - 1
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' Also reached when only unclassifiable bytes remain; they stay in m_Buffer.
                If BlockStart = -1 Then
                    'No more startbyte found; exit from loop
                    Exit Sub
                End If


                '///////////////////////////////
                Dim ARBURGBuffer(BlockSize - 1) As Byte
                With m_IO
                    For i As Integer = 0 To BlockSize - 1
                        ARBURGBuffer(i) = m_Buffer(BlockStart + i)
                    Next
                    ' Only own commands are verified and answered; own replies and foreign blocks
                    ' are just removed from the buffer below.
                    If blockType = eBlockType.OwnCommand Then
                        ' Stored before the checksum test, so SendNAK can address the sender even
                        ' for a bad block.
                        m_LastReceivedDeviceID = ARBURGBuffer(0) - 176
                        m_Ticks = Now.Ticks
                        Dim CheckSum() As Byte = GetCheckSum(ARBURGBuffer)
                        ' The last two bytes must equal the checksum over all preceding bytes.
                        If ARBURGBuffer(ARBURGBuffer.Length - 2) <> CheckSum(0) Or ARBURGBuffer(ARBURGBuffer.Length - 1) <> CheckSum(1) Then
                            SendNAK()
                            RaiseEvent LogDebugEntry("NAK transmittet")
                        ElseIf ARBURGBuffer(4) = Asc("A") Then
                            Dim StartZone As Integer = 1
                            Dim ZoneCount As Integer = 0

                            Select Case m_ARBURGProtocolTyp
                                ' An A1 frame has 5 header bytes, 5 bytes per zone and 2 checksum
                                ' bytes. For example, 27 bytes give (27-7)/5 = 4 zones, capped at
                                ' the configured count.
                                Case eARBURGProtocolTyp.A1_MultiChannel '7 + (5Byte * Zonenanzahl) + CRC 2 Byte
                                    StartZone = 1
                                    ZoneCount = (ARBURGBuffer.Length - 7) / 5
                                    If ZoneCount > m_DeviceZoneCount Then ZoneCount = m_DeviceZoneCount
                                Case eARBURGProtocolTyp.A2_SingleChannel '7 + (5Byte * Zonenanzahl) + CRC 2 Byte
                                    ' Example: FirstZoneNo 3 and command address 180 give 180-176
                                    ' = 4, then 4-3+1 = 2, the second configured zone.
                                    StartZone = ARBURGBuffer(0) - 176
                                    StartZone = StartZone - m_FirstZoneNo + 1 'Zonennummer umrechnen, da pndata immer ab "Zone1" pndata füllt (die Zonennummer wird durch den Aubaurgtypen des Devices nicht beeinflusst!)
                                    ZoneCount = 1
                            End Select

                            ' Collects one zone request per addressed zone. It is passed to the
                            ' ParameterRequest handlers and read back to build the answer.
                            Dim DeviceRequest As New DeviceRequest(Me)

                            For i As Integer = StartZone To StartZone + ZoneCount - 1
                                Dim StartPos As Integer = 0
                                Select Case m_ARBURGProtocolTyp
                                    ' In A1, zone i's data starts 5 bytes further per earlier
                                    ' zone: zone 1 at 5, zone 2 at 10.
                                    Case eARBURGProtocolTyp.A1_MultiChannel : StartPos = 5 + (i - 1) * 5
                                    Case eARBURGProtocolTyp.A2_SingleChannel : StartPos = 5
                                End Select



                                Dim zoneBuffer As String = ""
                                zoneBuffer &= Chr(ARBURGBuffer(StartPos))
                                zoneBuffer &= Chr(ARBURGBuffer(StartPos + 1))
                                zoneBuffer &= Chr(ARBURGBuffer(StartPos + 2))
                                zoneBuffer &= Chr(ARBURGBuffer(StartPos + 3))
                                ' Four ASCII decimal digits in tenths, so "2305" gives 230.5.
                                ' Non-digit bytes make CInt throw, which ends processing in the
                                ' Catch below.
                                Dim Value As Double = CInt(zoneBuffer) / 10

                                ' The code byte after the digits selects the parameter: 114
                                ' setpoint, 115 rate level, 97 zone active (value not passed).
                                ' Other codes add no request for that zone.
                                Select Case ARBURGBuffer(StartPos + 4)  '114-->"r" = 72
                                    Case 114
                                        DeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptArburgTempSetpoint, ZoneRequest.eRequestTyp.rtWriteParameter, Value)
                                    Case 115
                                        DeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptArburgRateLevel, ZoneRequest.eRequestTyp.rtWriteParameter, Value)
                                    Case 97
                                        DeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptArburgZoneIsActiv, ZoneRequest.eRequestTyp.rtWriteParameter)
                                End Select
                            Next


                            ' In A1, a frame with fewer zones than configured is padded with
                            ' zone-active requests for the rest. ZoneCount is raised so the answer
                            ' has a slot for every configured zone.
                            If m_ARBURGProtocolTyp = eARBURGProtocolTyp.A1_MultiChannel AndAlso ZoneCount < m_DeviceZoneCount Then
                                '++ Der Arburg kann niemals weniger zonen anwählen als konfiguriert sind, daher muss der zonencount mit werten aufgefüllt werden
                                Dim i As Integer
                                For i = ZoneCount + 1 To m_DeviceZoneCount
                                    'Hier wär ZoneINACTIVE viel besser, ist aber bei diesem Protokoll nicht vorgesehen!
                                    DeviceRequest.AddZoneRequest(i, ZoneRequest.eParameterTyp.ptArburgZoneIsActiv, ZoneRequest.eRequestTyp.rtWriteParameter)
                                Next
                                ZoneCount = m_DeviceZoneCount
                            End If


                            ' RaiseEvent runs the handlers synchronously, so the answer below
                            ' reflects whatever they set on the request.
                            RaiseEvent LogDebugEntry("CMD received T: " & Math.Round((Now.Ticks - m_Ticks) / 10000, 2).ToString)
                            RaiseEvent ParameterRequest(DeviceRequest)

                            ' Answer size is 5 header bytes, 1 device status byte, 6 bytes per
                            ' zone and 2 checksum bytes, so 4 zones give 32.
                            BlockSize = 8 + (ZoneCount * 6)
                            Dim NewBuffer(BlockSize - 1) As Byte

                            'AnswerBuffer Formatieren

                            Select Case m_ARBURGProtocolTyp
                                Case eARBURGProtocolTyp.A1_MultiChannel : NewBuffer(0) = 48 + m_DeviceID
                                ' A2 rebuilds the received command address minus 128, e.g. 48 + 2
                                ' + 3 - 1 = 52 for command 180.
                                Case eARBURGProtocolTyp.A2_SingleChannel : NewBuffer(0) = 48 + StartZone + m_FirstZoneNo - 1 '(siehe oben)
                            End Select

                            ' Length in the same three-digit hex coding: 32 becomes "020", bytes
                            ' 48, 50, 48.
                            Dim PsByte() As Byte = GetPseudoAsciiBytes(BlockSize, 3)
                            NewBuffer(1) = PsByte(0)
                            NewBuffer(2) = PsByte(1)
                            NewBuffer(3) = PsByte(2)
                            NewBuffer(4) = ARBURGBuffer(4) 'Befehl

                            ' Status bytes start at 96, with flags added as low bits; 8 marks an
                            ' alarm condition.
                            Dim StatusByte As Integer = 96

                            If DeviceRequest.isAlarmCondition Then StatusByte += 8
                            NewBuffer(5) = StatusByte 'Fehlerbyte 1

                            For Each ZoneRequest As ZoneRequest In DeviceRequest.ZoneRequests
                                Dim StartPos As Integer = 0
                                Select Case m_ARBURGProtocolTyp
                                    ' Each zone's answer slot is placed by its ZoneNo, 6 bytes per
                                    ' zone from offset 6, so zone 3 starts at 18.
                                    Case eARBURGProtocolTyp.A1_MultiChannel : StartPos = 6 + (ZoneRequest.ZoneNo - 1) * 6
                                    Case eARBURGProtocolTyp.A2_SingleChannel : StartPos = 6
                                End Select


                                ' Four ASCII digits of the value in tenths, as produced by
                                ' GetValueBytes.
                                Dim vByte() As Byte = GetValueBytes(ZoneRequest.Value)
                                NewBuffer(StartPos) = vByte(0)
                                NewBuffer(StartPos + 1) = vByte(1)
                                NewBuffer(StartPos + 2) = vByte(2)
                                NewBuffer(StartPos + 3) = vByte(3)


                                Dim StatusByte1 As Integer = 96 'Status Byte1
                                ' Flags: 1 means the zone is enabled; 2 means reduction is active,
                                ' a device-wide state repeated in each zone.
                                StatusByte1 += IIf(ZoneRequest.isEnabled, 1, 0)             'ZoneAktiv (konfiguriert)  (100x097)
                                StatusByte1 += IIf(DeviceRequest.isReductionActiv, 2, 0)    'ECO an

                                NewBuffer(StartPos + 4) = StatusByte1

                                Dim StatusByte2 As Integer = 96    'Status Byte2
                                ' Overcurrent (2) and sensor error (4) are reported only for
                                ' enabled zones.
                                If ZoneRequest.isEnabled Then StatusByte2 += IIf(ZoneRequest.hasOverCurrent, 2, 0)
                                If ZoneRequest.isEnabled Then StatusByte2 += IIf(ZoneRequest.hasSensorError, 4, 0)
                                NewBuffer(StartPos + 5) = StatusByte2
                            Next

                            ' The checksum slot is still zero here; GetCheckSum skips the last two
                            ' bytes anyway.
                            Dim CS() As Byte = GetCheckSum(NewBuffer)
                            NewBuffer(NewBuffer.Length - 2) = CS(0)
                            NewBuffer(NewBuffer.Length - 1) = CS(1)
                            m_IO.Write(NewBuffer, 0, NewBuffer.Length)

                            RaiseEvent LogDebugEntry("Answer transmitted T: " & Math.Round((Now.Ticks - m_Ticks) / 10000, 2).ToString)

                        End If
                    End If

                End With
                'V103 - 27.06.2011 - BUG (Mantis Ticket 7019): the buffer of serialports are too small: (ARBURG and Wittmann)
                If m_Buffer.Length = BlockEnd + 1 Then
                    ' Nothing marks an empty buffer; m_IO_DataReceived tests for it to start a new
                    ' array.
                    m_Buffer = Nothing
                Else
                    ' Keeps only the bytes after BlockEnd, dropping anything before the block too.
                    ' For example, length 40 and BlockEnd 31 give an 8-byte array.
                    Dim oNewBuffer(m_Buffer.Length - (BlockEnd + 2)) As Byte
                    Array.Copy(m_Buffer, BlockEnd + 1, oNewBuffer, 0, m_Buffer.Length - (BlockEnd + 1))
                    m_Buffer = oNewBuffer
                End If
                'V103 - EOF

                If m_Buffer Is Nothing Then
                    'No more data in input buffer; exit from loop
                End If
                ' The loop continues while data remains, so several blocks delivered together are
                ' handled in one call.
                DataBlockReceived = (m_Buffer Is Nothing)

            Loop
        Catch ex As Exception
            ' Clearing both buffers drops any partial frame, so parsing restarts on fresh data.
            m_IO.DiscardInBuffer()
            m_Buffer = Nothing
            RaiseEvent LogEntry("Error running MainProcess: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a 7-byte frame with reply address 48 + m_LastReceivedDeviceID, length "007" (48, 48,
    ''' 55) and command byte 127. The checksum goes in bytes 5 and 6. Write errors are swallowed.
    ''' </summary>
    Private Sub SendNAK()
        Try
            Dim Length As Integer = 7
            Dim Buffer(Length - 1) As Byte
            Buffer(0) = 48 + m_LastReceivedDeviceID
            Dim PsByte() As Byte = GetPseudoAsciiBytes(Length, 3)
            Buffer(1) = PsByte(0)
            Buffer(2) = PsByte(1)
            Buffer(3) = PsByte(2)
            Buffer(4) = 127
            Dim CS() As Byte

            CS = GetCheckSum(Buffer)
            Buffer(Buffer.Length - 2) = CS(0)
            Buffer(Buffer.Length - 1) = CS(1)
            m_IO.Write(Buffer, 0, Buffer.Length)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sums every byte except the last two and keeps the low byte as two hex digits in the
    ''' pseudo-ASCII coding. For example, a sum of 0x1A3 keeps "A3", giving 58 and 51. The buffer
    ''' must already have its final size, with room for the checksum.
    ''' </summary>
    Private Function GetCheckSum(ByVal Buffer() As Byte) As Byte()
        Dim total As Integer
        Dim ret(1) As Byte
        Dim Buffstring As String
        total = 0

        For j = 0 To Buffer.Length - 1 - 2
            total += Buffer(j)
        Next

        ' BUGFIX with Hex() when value >= 160
        Buffstring = Right("00" & Hex(total), 2)

        For i = 0 To 1
            ' Letters A to F shift down to 58 to 63, so every digit lies in 48 to 63.
            Select Case Buffstring.Substring(i, 1)
                Case "A" To "F"
                    ' for A..F hex digits remove 7 (because in ASCII table there are other characters between "A" and "F")
                    ret(i) = Asc(Buffstring.Substring(i, 1)) - 7
                Case Else
                    ret(i) = Asc(Buffstring.Substring(i, 1))
            End Select
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Rounds to one decimal, scales to tenths and keeps the last four decimal digits as ASCII. For
    ''' example, 230.5 becomes bytes 50, 51, 48, 53, and 5.0 becomes "0050".
    ''' </summary>
    Private Function GetValueBytes(ByVal Value As Double) As Byte()
        Dim Bytes(3) As Byte
        Dim Text As String = Right("0000" & CInt(Math.Round(Value, 1) * 10).ToString, 4)
        For i = 0 To 3
            Bytes(i) = Asc(Text.Substring(i, 1))
        Next
        Return Bytes
    End Function

    ''' <summary>
    ''' Writes Value as ByteCount hex digits, zero-padded on the left and cut to the low digits, in
    ''' the same coding as the checksum. For example, 26 with 3 digits gives "01A", bytes 48, 49,
    ''' 58.
    ''' </summary>
    Private Function GetPseudoAsciiBytes(ByVal Value As Integer, ByVal ByteCount As Integer) As Byte()
        'AsciiHex
        Dim Ret(ByteCount - 1) As Byte
        Dim Buffer As String


        ' BUGFIX with Hex() when value >= 160
        Buffer = Right("0000000000000000000000000000" & Hex(Value), ByteCount)

        For i As Integer = 1 To ByteCount
            Select Case Buffer.Substring(i - 1, 1)
                Case "A" To "F" : Ret(i - 1) = Asc(Buffer.Substring(i - 1, 1)) - 7
                Case Else : Ret(i - 1) = Asc(Buffer.Substring(i - 1, 1))
            End Select
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' Reverses GetPseudoAsciiBytes: bytes 58 to 63 become A to F before parsing as hex, so 48, 49,
    ''' 58 give 26. Bytes that are not hex digits after mapping make Convert.ToInt64 throw, which is
    ''' handled by MainProcess's Catch.
    ''' </summary>
    Private Function GetPseudoAsciiValue(ByVal ParamArray Bytes() As Byte) As Integer
        'AsciiHex
        Dim Buffer As String = ""
        For i As Integer = 0 To Bytes.Length - 1
            Dim bTmp As Integer = Bytes(i)
            If bTmp >= 58 And bTmp <= 63 Then
                Buffer &= Chr(bTmp + 7)
            Else
                Buffer &= Chr(bTmp)
            End If
        Next
        Return Convert.ToInt64(Buffer, 16)
    End Function

#End Region

    ''' <summary>
    ''' Raised by MainProcess for each valid own command; the request's state after the handlers run
    ''' is used for the answer.
    ''' </summary>
    Private Event ParameterRequest As IProtocol.RequestFromDeviceEventHandler Implements IProtocol.RequestFromDevice

    ReadOnly Property ProtocolTyp() As Protocols.eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return m_ProtocolTyp
        End Get
    End Property
    ReadOnly Property InterfaceTyp() As Protocols.eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return m_InterfaceTyp
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes clsMain.ApplicationType, which is application-wide rather than per
    ''' instance.
    ''' </summary>
    Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
        Get
            Return clsMain.ApplicationType
        End Get
        Set(ByVal value As IProtocol.eApplicationType)
            clsMain.ApplicationType = value
        End Set
    End Property

    Sub Close() Implements IProtocol.Close
        ' Leaves the port alone when Init never created one or it is already closed; the log entry
        ' is raised either way.
        If m_IO IsNot Nothing Then If m_IO.IsOpen Then m_IO.Close()
        RaiseEvent LogEntry("COM port closed successfull")
    End Sub

    ''' <summary>
    ''' Handles this class's own LogEntry event with an empty body; other subscribers still receive
    ''' the event.
    ''' </summary>
    Private Sub ProtocolARBURG_LogEntry(ByVal LogText As String) Handles Me.LogEntry

    End Sub


    ''' <summary>
    ''' Called by SerialPort on a secondary thread. Appends the bytes available at entry to m_Buffer
    ''' and then parses; bytes arriving later wait for the next event.
    ''' </summary>
    Private Sub m_IO_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_IO.DataReceived
        With m_IO
            Dim BytetoRead As Integer = .BytesToRead
            If BytetoRead > 0 Then
                If m_Buffer Is Nothing Then
                    ReDim m_Buffer(BytetoRead - 1)
                    .Read(m_Buffer, 0, BytetoRead)
                Else
                    Dim OldLength As Integer = m_Buffer.Length
                    ' ReDim Preserve keeps the pending bytes, and the new ones are read in after
                    ' them at OldLength.
                    ReDim Preserve m_Buffer(m_Buffer.Length - 1 + BytetoRead)
                    .Read(m_Buffer, OldLength, BytetoRead)
                End If
                MainProcess()

            End If
        End With
    End Sub


End Class
