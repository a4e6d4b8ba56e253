' Moves framed requests and answers over either a serial port or a TCP connection, depending on
' the interface type fixed at construction. Init opens the serial port or starts a background TCP
' reader. Both receive paths append incoming bytes to the shared m_Buffer and then call
' MainProcess, which cuts LF…CR blocks off the front of that buffer. In device mode each block is
' parsed as a request, handed to RequestFromDevice subscribers through a DeviceRequest, and
' answered over the same link. In GUI mode each block is raised as AnswerReceived. Init must run
' before anything is received or sent, and Close tears down whichever link it set up.
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Constants
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Threading


''' <summary>
''' One instance serves one device number over one link. The interface type chosen at construction
''' decides between the serial and TCP paths in Init, MainProcess and Close.
''' </summary>
Public Class ProtocolEloTech
    Implements IProtocol

    'Type = ProtocolTyp Enum
    'InterfaceTyp = InterfaceTyp Enum
    Private m_SettingStrings As String
    Private m_DefaultSetting As String
    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer
    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp
    ''' <summary>
    ''' Returned by both Name and ToString; ToString also appends the interface label.
    ''' </summary>
    Private Const ConstNAME As String = "Standard"

    Public Event LogDebugEntry As IProtocol.LogDebugEntryEventHandler Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection As IProtocol.LogMoxaConnectionEventHandler Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo As IProtocol.DebugInfoEventHandler Implements IProtocol.DebugInfo
    Public Event LogEntry As IProtocol.LogEntryEventHandler Implements IProtocol.LogEntry
    Public Event DataError As IProtocol.DataErrorEventHandler Implements IProtocol.DataError
    Public Event DataReceived As IProtocol.DataReceivedEventHandler Implements IProtocol.DataReceived
    Public Event DataSend As IProtocol.DataSendEventHandler Implements IProtocol.DataSend

    ''' <summary>
    ''' Background reader started by Init for TCP. Close and a repeated Init stop it with Abort,
    ''' which TCPWorker catches to leave its loop.
    ''' </summary>
    Private m_EthernetThread As System.Threading.Thread
    Private m_TCPClient As Net.Sockets.TcpClient
    ''' <summary>
    ''' Init overwrites host and port from the setting string before the worker thread connects.
    ''' </summary>
    Private m_TCPMoxaIP As String = "172.25.254.30"
    Private m_TCPMoxaPort As Integer = 4001

    ''' <summary>
    ''' Declared WithEvents so m_IO_DataReceived follows whichever port Init last created.
    ''' </summary>
    Private WithEvents m_IO As System.IO.Ports.SerialPort
    ''' <summary>
    ''' Bytes received but not yet consumed as complete frames; Nothing means empty. Both receive
    ''' paths append here, and MainProcess trims consumed frames off the front.
    ''' </summary>
    Private m_Buffer() As Byte
    Private m_CallbackBuffer As Byte() = New Byte(999) {}
    ''' <summary>
    ''' Serialises the append-and-parse step of the serial DataReceived handler.
    ''' </summary>
    Private m_LockObj As Object = "LOCK"
    ''' <summary>
    ''' Raised in GUI mode for each complete frame, parsed as an answer from a device.
    ''' </summary>
    Public Event AnswerReceived(ByVal Cmd As ELOTECHCommand)

    Enum eApplicationType
        atDevice
        atGUI
    End Enum


    ''' <summary>
    ''' Only records the settings; no port or connection is opened until Init.
    ''' </summary>
    Friend Sub New(ByVal Typ As Sellator.Protocols.eProtocolTyp, ByVal InterfaceTyp As Sellator.Protocols.eInterfaceTyp, _
            ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
    End Sub

    Public Overrides Function ToString() As String
        Dim Name As String = ProtocolEloTech.ConstNAME
        Select Case m_InterfaceTyp
            Case Protocols.eInterfaceTyp.itRS232
                Name &= " (RS232)"
            Case Protocols.eInterfaceTyp.itRS485
                Name &= " (RS485)"
            Case Protocols.eInterfaceTyp.itTTY
                Name &= " (TTY)"
            Case Protocols.eInterfaceTyp.itTCP
                Name &= " (Moxa)"
        End Select
        Return Name
    End Function


    ''' <summary>
    ''' Stored in clsMain.ApplicationType rather than in the instance. Init forces it to Device, and
    ''' MainProcess reads it to choose between answering and raising AnswerReceived.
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
    ''' Returns True once the link is set up and False after logging any exception. Serial settings
    ''' are "baud,databits,parity,stopbits", e.g. "9600,8,E,1". TCP settings are "host,port".
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        m_DeviceZoneCount = DeviceZoneCount
        m_DeviceID = DeviceID
        clsMain.ApplicationType = IProtocol.eApplicationType.Device

        'Settings: Baudrate, Databit, parity, stopbits (EVEN,2,9600,8,1)
        Try
            If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                'COM
                Try
                    ' Closing a previous port first lets Init run again on the same instance;
                    ' errors while closing are ignored.
                    If Not m_IO Is Nothing Then
                        If m_IO.IsOpen Then m_IO.Close()
                    End If
                Catch ex As Exception

                End Try
                m_IO = New Ports.SerialPort(Port.ToString)
                With m_IO
                    ' The numeric fields are converted implicitly, so a non-numeric or missing
                    ' field throws and Init returns False.
                    .BaudRate = SettingString.Split(",")(0)
                    .DataBits = SettingString.Split(",")(1)
                    ' Parity text that matches none of these cases leaves the port's default
                    ' parity.
                    Select Case SettingString.Split(",")(2).ToUpper
                        Case "E", "EVEN"
                            .Parity = Ports.Parity.Even
                        Case "O", "ODD"
                            .Parity = Ports.Parity.Odd
                        Case "N", "NONE"
                            .Parity = Ports.Parity.None
                    End Select
                    .StopBits = SettingString.Split(",")(3)
                    .ReadBufferSize = 1024
                    If Not clsMain.isLinux Then
                        ' A threshold of 1 raises DataReceived as soon as one byte is available.
                        ' On Linux the property is not set.
                        .ReceivedBytesThreshold = 1
                    End If
                    .Handshake = Ports.Handshake.None
                    .Open()
                    ' Bytes left over from before the open are dropped, so the first frame starts
                    ' from fresh input.
                    .DiscardInBuffer()
                    .DiscardOutBuffer()
                End With

                m_IO.DtrEnable = True

                RaiseEvent LogEntry("Init port COM" & Port.ToString & " successfull")
                Return True
            Else
                'Moxa
                Me.m_TCPMoxaIP = SettingString.Split(",")(0)
                Me.m_TCPMoxaPort = SettingString.Split(",")(1)

                Try
                    If Not m_TCPClient Is Nothing Then
                        m_TCPClient.Close()
                        m_TCPClient = Nothing
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Not m_EthernetThread Is Nothing Then
                        ' The old worker is aborted; TCPWorker catches ThreadAbortException and
                        ' closes its client.
                        m_EthernetThread.Abort()
                        m_EthernetThread = Nothing
                    End If
                Catch ex As Exception

                End Try

                m_EthernetThread = New Thread(AddressOf TCPWorker)
                m_EthernetThread.Start()

                RaiseEvent LogEntry("Init TCP port successfull")

                ' True only means the worker started. Connecting happens on that thread, and its
                ' failures are only logged there.
                Return True
            End If

        Catch ex As Exception
            RaiseEvent LogEntry("Error init COM or UDP port: " & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs until aborted. It connects, reads chunks, appends them to m_Buffer and parses them. A
    ''' clean close by the remote side reconnects at once, while an exception is logged and followed
    ''' by a 5-second wait before reconnecting.
    ''' </summary>
    Private Sub TCPWorker()

        Dim Buffer(2000) As Byte

        While 1 = 1

            Try
                Me.m_TCPClient = New Net.Sockets.TcpClient
                Me.m_TCPClient.Connect(System.Net.IPAddress.Parse(Me.m_TCPMoxaIP), m_TCPMoxaPort)

                Do
                    Dim c As Integer = 0
                    ' Reads at most 1500 bytes into the 2001-byte scratch buffer; a result of 0
                    ' means the remote side closed the connection.
                    c = Me.m_TCPClient.GetStream().Read(Buffer, 0, 1500)

                    If c = 0 Then
                        RaiseEvent LogMoxaConnection(False)
                        Exit Do
                    End If

                    RaiseEvent LogMoxaConnection(True)

                    If c > 0 Then
                        ' Appends the c new bytes after the pending ones. For example, 3 pending
                        ' bytes plus 5 read gives an 8-byte buffer with the new bytes starting at
                        ' index 3.
                        If m_Buffer Is Nothing Then
                            ReDim m_Buffer(c - 1)
                            Buffer.Take(c).ToArray.CopyTo(m_Buffer, 0)
                        Else
                            Dim oldLen As Integer = m_Buffer.Length
                            ReDim Preserve m_Buffer(m_Buffer.Length - 1 + c)
                            Array.Copy(Buffer, 0, m_Buffer, oldLen, c)
                        End If

                    End If

                    ' Parsing after every chunk lets completed frames be answered while the
                    ' connection stays open.
                    MainProcess()
                Loop

            Catch thre As Threading.ThreadAbortException
                RaiseEvent LogMoxaConnection(False)

                Try
                    m_TCPClient.Close()
                Catch ex As Exception

                End Try
                Exit While
            Catch ex As Exception
                RaiseEvent LogEntry("Error " & ex.ToString & " in UDPServerWorker")
                RaiseEvent LogMoxaConnection(False)
                Threading.Thread.Sleep(5000)
            End Try
            ' Releases the closed or failed client before the next pass creates a new one.
            Try
                m_TCPClient.Close()
            Catch ex As Exception

            End Try
        End While

    End Sub

    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ProtocolEloTech.ConstNAME
        End Get
    End Property

    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            ' Splits the constructor's setting list on semicolons; an empty list yields one empty
            ' entry.
            Return m_SettingStrings.Split(";")
        End Get
    End Property




   
    ''' <summary>
    ''' Repeatedly extracts the first complete LF…CR block from m_Buffer, handles it, and removes it
    ''' together with everything before it. A partial frame at the end is kept until more bytes
    ''' arrive.
    ''' </summary>
    Private Sub MainProcess()
        Try

            If Not m_Buffer Is Nothing Then
                ' Without both an LF and a CR somewhere there can be no complete frame, so the
                ' buffer is left to grow.
                If Contains(m_Buffer, 10) And Contains(m_Buffer, 13) Then
                    Dim NextLoopPos As Boolean = True
                    Dim Data() As Byte = Nothing
                    Dim BlockStarted As Boolean = False
                    Dim EndPos As Integer = -1
                    Dim StartPos As Integer = -1
                    ' Each pass handles one frame. The loop stops when no complete frame is found
                    ' or the buffer becomes empty.
                    While Not m_Buffer Is Nothing And NextLoopPos
                        StartPos = -1
                        EndPos = -1
                        NextLoopPos = False
                        Data = Nothing
                        BlockStarted = False

                        For i As Integer = 0 To m_Buffer.Length - 1
                            ' A later LF restarts the block, so the frame is the bytes between the
                            ' last LF before the first following CR and that CR. For example, [41,
                            ' LF, 31, LF, 32, CR] yields Data = [32].
                            If m_Buffer(i) = 10 Then 'IF START OF BLOCK
                                Data = Nothing
                                BlockStarted = True
                                StartPos = i
                            ElseIf m_Buffer(i) = 13 Then  'BLOCK END
                                If BlockStarted Then
                                    NextLoopPos = True
                                    EndPos = i
                                    'einen Block gefunden
                                    Exit For
                                Else
                                    ' A CR seen before any LF is skipped; it lies before StartPos
                                    ' and is dropped when the next frame is consumed.
                                    BlockStarted = False
                                    Data = Nothing
                                End If
                            Else
                                If BlockStarted Then
                                    If Data Is Nothing Then
                                        ReDim Data(0)
                                        Data(0) = m_Buffer(i)
                                    Else
                                        ' Grows Data by one element and stores the byte in the new
                                        ' last slot.
                                        ReDim Preserve Data(Data.Length)
                                        Data(Data.Length - 1) = m_Buffer(i)
                                    End If
                                End If
                            End If
                        Next

                        If NextLoopPos Then
                            If clsMain.ApplicationType = IProtocol.eApplicationType.Device Then
                                Dim CMD As ELOTECHCommand
                                Try
                                    CMD = New ELOTECHCommand(Data, ELOTECHCommand.eCommandDirection.DEVICE_RequestFromGUI)
                                    RaiseEvent DataReceived(clsMain.GetHexDataString(Data))

                                    ' Frames addressed to another device number get no answer but
                                    ' are still removed from the buffer below.
                                    If CMD.DeviceNo = m_DeviceID Then
                                        ' A command whose result is already set after parsing
                                        ' skips the request event and is answered as is.
                                        If CMD.CommandResult = ELOTECHCommand.eCommandResult.NotSet Then
                                            Dim InterfaceRequest As DeviceRequest = ConvertToInterfaceRequest(CMD)
                                            ' Subscribers fill in each zone request's value and
                                            ' result, and UpdateWithInterfaceRequest copies them
                                            ' back into the command's parameters and result.
                                            RaiseEvent ParameterRequest(InterfaceRequest)
                                            UpdateWithInterfaceRequest(InterfaceRequest, CMD)
                                            If CMD.CommandResult = ELOTECHCommand.eCommandResult.NotSet Then
                                                CMD.CommandResult = ELOTECHCommand.eCommandResult.Undefined
                                            End If
                                        End If
                                        CMD.ChangeCommandTypToAnswerToGUI()

                                        Dim SendData() As Byte = CMD.GetCommandByteArray()

                                        If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                                            ' RTS is raised for the write and dropped only after
                                            ' the flush and a 16 ms pause. This happens for RS-485
                                            ' or when the clsMain hardware check returns true.
                                            If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Or clsMain.isPicoMOD_A9_installed() Then m_IO.RtsEnable = True
                                            m_IO.Write(SendData, 0, SendData.Length)
                                            m_IO.BaseStream.Flush()
                                            System.Threading.Thread.Sleep(16)
                                            If m_InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Or clsMain.isPicoMOD_A9_installed() Then m_IO.RtsEnable = False
                                        Else
                                            ' The answer goes back over the same TCP client the
                                            ' request arrived on.
                                            Me.m_TCPClient.GetStream().Write(SendData, 0, SendData.Length)
                                        End If
                                        RaiseEvent DataSend(clsMain.GetHexDataString(SendData))

                                    End If
                                Catch ex As Exception
                                    ' A frame that fails to parse or be answered is reported but
                                    ' still consumed, so it does not block later frames.
                                    RaiseEvent DataError("Wrong Block: " & clsMain.GetHexDataString(Data))
                                End Try
                            Else
                                'GUI
                                Dim Cmd As New ELOTECHCommand(Data, ELOTECHCommand.eCommandDirection.GUI_AnswerFromDevice)
                                RaiseEvent AnswerReceived(Cmd)

                            End If

                            ' Removes everything up to and including the CR. For example, a 7-byte
                            ' buffer with the CR at index 4 keeps the 2 bytes from index 5. Bytes
                            ' before the LF are reported as discarded only when some bytes remain.
                            If m_Buffer.Length = EndPos + 1 Then
                                m_Buffer = Nothing
                            Else
                                ' The upper bound is Length - EndPos - 2, so the array holds
                                ' exactly the Length - EndPos - 1 bytes after the CR.
                                Dim Data2(m_Buffer.Length - EndPos - 2) As Byte
                                Array.Copy(m_Buffer, EndPos + 1, Data2, 0, m_Buffer.Length - EndPos - 1)
                                m_Buffer = Data2
                                If StartPos <> 0 Then
                                    RaiseEvent DataError("Discarded bytes: " & StartPos.ToString)
                                End If
                            End If
                        End If


                    End While
                End If

            End If

        Catch ex As Exception
            ' An unexpected failure reports and then drops the whole pending buffer, so parsing
            ' restarts with the next bytes received.
            RaiseEvent DataError("MainProcess: " & clsMain.GetHexDataString(m_Buffer))
            m_Buffer = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Linear scan that stops at the first match; an empty array gives False.
    ''' </summary>
    Private Function Contains(ByVal Source() As Byte, ByVal Part As Byte) As Boolean
        Dim b As Boolean = False
        For i As Integer = 0 To Source.Length - 1
            If Source(i) = Part Then
                b = True
                Exit For
            End If
        Next
        Return b
    End Function

    ''' <summary>
    ''' Labels one received byte for display: ASCII digits become their value (55 gives "7"), A–F
    ''' stay letters, LF and CR become START and END, and anything else is marked with its number.
    ''' </summary>
    Private Function GetByteVal(ByVal Val As Integer) As String
        If Val >= 48 And Val <= 57 Then '0-9
            Return (Val - 48).ToString
        ElseIf Val >= 65 And Val <= 70 Then 'A-F
            Return Chr(Val)
        ElseIf Val = 10 Then
            Return "START"
        ElseIf Val = 13 Then
            Return "END"
        Else
            Return "@err " & Val.ToString
        End If
    End Function

    ''' <summary>
    ''' Builds one zone request per parameter, all on the command's zone. For example, a command for
    ''' zone 3 with two parameters yields two zone requests for zone 3, each carrying the
    ''' parameter's code and decoded value.
    ''' </summary>
    Private Function ConvertToInterfaceRequest(ByVal Cmd As ELOTECHCommand) As DeviceRequest

        Dim ReturnValue As DeviceRequest = New DeviceRequest(Me)

        For Each Para As ELOTECHParameter In Cmd.Parameters
            ' Command codes other than the four listed leave RequestTyp at the enum's zero value.
            Dim RequestTyp As ZoneRequest.eRequestTyp
            Select Case Cmd.CommandCode
                Case ELOTECHCommand.eCommandCode.cmdSendParameter, ELOTECHCommand.eCommandCode.cmdSendParameters
                    RequestTyp = ZoneRequest.eRequestTyp.rtSendParameter
                Case ELOTECHCommand.eCommandCode.cmdWriteParameter
                    RequestTyp = ZoneRequest.eRequestTyp.rtWriteParameter
                Case ELOTECHCommand.eCommandCode.cmdWriteParameterPermanent
                    RequestTyp = ZoneRequest.eRequestTyp.rtWriteParameterPermanent

            End Select

            ReturnValue.AddZoneRequest(Cmd.ZoneNo, Para.ParameterCode, RequestTyp, Para.Value)

        Next

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Copies results back after the request event. Each zone request updates the first parameter
    ''' with the same code, and the command result becomes the first non-rrNoError result met, or
    ''' NoError if there is none.
    ''' </summary>
    Private Sub UpdateWithInterfaceRequest(ByVal InterfaceRequest As DeviceRequest, ByVal CMD As ELOTECHCommand)

        With CMD
            Dim CommandResult As ELOTECHCommand.eCommandResult = ELOTECHCommand.eCommandResult.NotSet
            For Each ZoneRequest As ZoneRequest In InterfaceRequest.ZoneRequests
                For Each Para As ELOTECHParameter In CMD.Parameters
                    If Para.ParameterCode = ZoneRequest.ParameterTyp Then
                        If CommandResult = ELOTECHCommand.eCommandResult.NotSet Then
                            ' Only the first error is kept. For example, if the first zone request
                            ' reports rrNoError and the second reports an error, the command gets
                            ' the second one's result.
                            If ZoneRequest.RequestResult <> ZoneRequest.eRequestResult.rrNoError Then
                                CommandResult = ZoneRequest.RequestResult
                            End If
                        End If
                        ' The value is copied whether or not that zone request succeeded.
                        Para.Value = ZoneRequest.Value
                        Exit For
                    End If
                Next
            Next

            If CommandResult = ELOTECHCommand.eCommandResult.NotSet Then
                .CommandResult = ELOTECHCommand.eCommandResult.NoError
            Else
                .CommandResult = CommandResult
            End If
        End With

    End Sub



    Public ReadOnly Property ProtocolTyp() As Sellator.Protocols.eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return m_ProtocolTyp
        End Get
    End Property
    Public ReadOnly Property InterfaceTyp() As Sellator.Protocols.eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return m_InterfaceTyp
        End Get
    End Property

    ''' <summary>
    ''' For serial, pending bytes are discarded before closing. For TCP, the client is closed and
    ''' the worker aborted, with errors ignored.
    ''' </summary>
    Public Sub Close() Implements IProtocol.Close
        If m_InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
            If Not m_IO Is Nothing Then
                If m_IO.IsOpen Then
                    m_IO.DiscardInBuffer()
                    m_IO.DiscardOutBuffer()
                    m_IO.Close()
                End If
            End If
        Else
            Try
                m_TCPClient.Close()
            Catch ex As Exception

            End Try

            Try
                m_EthernetThread.Abort()
            Catch ex As Exception

            End Try
        End If
        ' Raised unconditionally, so listeners see the link as down even if nothing was open.
        RaiseEvent LogMoxaConnection(False)
    End Sub

    ''' <summary>
    ''' Appends exactly the bytes reported available to m_Buffer, reading them directly into the
    ''' enlarged array at the old length, then parses.
    ''' </summary>
    Private Sub m_IO_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_IO.DataReceived
        SyncLock m_LockObj
            With m_IO
                Dim AnzByteSerial As Integer = .BytesToRead
                If AnzByteSerial > 0 Then
                    If m_Buffer Is Nothing Then
                        ReDim m_Buffer(AnzByteSerial - 1)
                        .Read(m_Buffer, 0, AnzByteSerial)
                    Else
                        Dim oldLen As Integer = m_Buffer.Length
                        ReDim Preserve m_Buffer(m_Buffer.Length - 1 + AnzByteSerial)
                        .Read(m_Buffer, oldLen, AnzByteSerial)
                    End If
                End If
            End With

            ' Parsing inside the lock keeps a second handler call from appending while frames are
            ' being cut off.
            MainProcess()
        End SyncLock

    End Sub

    ''' <summary>
    ''' Raised by MainProcess in device mode with the converted request; handlers must set each zone
    ''' request's result and value.
    ''' </summary>
    Private Event ParameterRequest As IProtocol.RequestFromDeviceEventHandler Implements IProtocol.RequestFromDevice

    ''' <summary>
    ''' Builds a GUI-to-device request for a single parameter; the overload below takes a parameter
    ''' group instead.
    ''' </summary>
    Public Function ClientCreateCommand(ByVal DeviceNo As Integer, ByVal ZoneNo As Integer, ByVal CommandCode As ELOTECHCommand.eCommandCode, ByVal Parameter As ZoneRequest.eParameterTyp) As ELOTECHCommand
        Return New ELOTECHCommand(DeviceNo, ZoneNo, CommandCode, Parameter, ELOTECHCommand.eCommandDirection.GUI_RequestToDevice)
    End Function
    Public Function ClientCreateCommand(ByVal DeviceNo As Integer, ByVal ZoneNo As Integer, ByVal CommandCode As ELOTECHCommand.eCommandCode, ByVal GroupCode As ELOTECHCommand.eGroupCode) As ELOTECHCommand
        Return New ELOTECHCommand(DeviceNo, ZoneNo, CommandCode, GroupCode, ELOTECHCommand.eCommandDirection.GUI_RequestToDevice)
    End Function


    ''' <summary>
    ''' Writes the encoded command to the serial port opened by Init, without the RTS switching used
    ''' by the device answer path.
    ''' </summary>
    Public Sub ClientSendCommand(ByVal Cmd As ELOTECHCommand)
        Dim SendData() As Byte = Cmd.GetCommandByteArray()
        m_IO.Write(SendData, 0, SendData.Length)
    End Sub

End Class
