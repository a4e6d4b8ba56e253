Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Accepts Modbus TCP clients on one thread and polls them for requests on a second. For each
''' complete request it raises ServeCommand, then writes a reply built from the same command object
''' once the handlers return. This lets handlers set Data or ExceptionCode before the reply is
''' built.
''' </summary>
Public Class ModbusServer
    Private m_Port As Integer
    Private m_ServerAddress As IPAddress
    ''' <summary>
    ''' StartServer sets this to True and StopServer sets it to False, which ends the loops in both
    ''' Listener and Worker.
    ''' </summary>
    Private m_Running As Boolean = True
    Private m_TcpListener As TcpListener
    ''' <summary>
    ''' Listener adds connections and Worker reads and removes them, so every access under normal
    ''' running goes through ListLock.
    ''' </summary>
    Private m_ClientList As New List(Of Connection)
    Private ListenerThread As Thread
    Private WorkerThread As Thread
    Private ListLock As New Object
    Public Event ServeCommand(ByVal ModCom As ModbusCommand)

    ''' <summary>
    ''' Pairs a client socket with the bytes received from it that do not yet make up a complete
    ''' frame.
    ''' </summary>
    Private Class Connection
        Public Client As TcpClient
        Public Buffer As List(Of Byte)
        Public Sub New(ByVal client As TcpClient)
            Me.Client = client
            Me.Buffer = New List(Of Byte)(10000)
        End Sub
    End Class

    Public Sub New(ByVal serverAddress As IPAddress, ByVal port As Integer)
        MyBase.New()
        m_Port = port
        m_ServerAddress = serverAddress
    End Sub

    ''' <summary>
    ''' The listener thread binds the socket itself, so this returns before anyone knows whether
    ''' binding succeeded.
    ''' </summary>
    Public Sub StartServer()
        Me.m_Running = True
        Me.ListenerThread = New Thread(AddressOf Me.Listener)
        Me.ListenerThread.Start()
        Me.WorkerThread = New Thread(AddressOf Me.Worker)
        Me.WorkerThread.Start()
    End Sub

    ''' <summary>
    ''' Stopping the listener first unblocks AcceptTcpClient. Join then waits for each thread to run
    ''' its ThreadAbortException cleanup.
    ''' </summary>
    Public Sub StopServer()
        Me.m_Running = False 'NOTE: This breaks the while condition on all the Worker Threads.
        If Me.ListenerThread IsNot Nothing Then
            Try 'so we don't have to wait for a new connection we close the TCPListener here and then abort the thread we have (rather than somehow signaling it to close itself.
                Me.m_TcpListener.Stop()
            Catch ex As Exception
            End Try
            Me.ListenerThread.Abort()
            Me.ListenerThread.Join()
        End If
        If Me.WorkerThread IsNot Nothing Then
            Me.WorkerThread.Abort()
            Me.WorkerThread.Join()
        End If
    End Sub

    Private Sub Listener()
        While Me.m_Running
            Try
                ' If binding or starting fails, for example because the port is in use, the thread
                ' ends without reporting it.
                Me.m_TcpListener = New TcpListener(m_ServerAddress, m_Port)
                Me.m_TcpListener.Start() 'Start the server and begin listening
            Catch ex As Exception
                Exit Sub
            End Try
            While Me.m_Running
                ' Because of this pause, at most about one client is accepted per second.
                Thread.Sleep(1000)
                Dim client As TcpClient
                Try
                    ' Other exceptions, such as the one raised when the listener is stopped, are
                    ' swallowed and the loop checks m_Running again.
                    client = Me.m_TcpListener.AcceptTcpClient()
                    SyncLock ListLock
                        m_ClientList.Add(New Connection(client))
                    End SyncLock
                Catch ThE As ThreadAbortException
                    Try 'We ended the thread manually from here we can clean up the tcpListener
                        Me.m_Running = False
                        Me.m_TcpListener.Stop()
                    Catch ex As Exception
                    End Try
                    Exit Sub
                Catch ex As Exception
                End Try
            End While
        End While
    End Sub

    Private Sub Worker()
        Dim toRemove As New List(Of Connection)
        Try
            ' Reads ask for at most 1500 bytes, so only part of this 2000-byte buffer is ever
            ' filled.
            Dim receiveBuffer(1999) As Byte
            While Me.m_Running
                SyncLock ListLock
                    For Each conn As Connection In m_ClientList
                        Try
                            While conn.Client.GetStream.DataAvailable 'Basically Checking whether data is available.
                                Dim read As Integer = conn.Client.GetStream.Read(receiveBuffer, 0, 1500)
                                ' ExtractPackets consumes every complete frame and leaves any
                                ' partial frame in conn.Buffer for later reads.
                                conn.Buffer.AddRange(receiveBuffer.Take(read))
                                ExtractPackets(conn.Buffer, conn.Client.GetStream)
                            End While
                            ' A socket that reports readable but has zero bytes available means
                            ' the peer has closed its side.
                            If conn.Client.Client.Poll(0, SelectMode.SelectRead) AndAlso conn.Client.Available = 0 Then 'Peer closed the connection
                                toRemove.Add(conn)
                            End If
                        Catch ex As Exception 'When something goes wrong with the connection
                            toRemove.Add(conn)
                        End Try
                    Next
                End SyncLock
                ' Removal happens after the For Each, because changing m_ClientList during
                ' enumeration would throw.
                For Each conn As Connection In toRemove
                    SyncLock ListLock
                        m_ClientList.Remove(conn)
                    End SyncLock
                    Try
                        conn.Client.Close()
                    Catch exe As Exception
                    End Try
                Next
                toRemove.Clear()
                ' The 100 ms pause sets how often every client is polled.
                Thread.Sleep(100)
            End While
        Catch ex As ThreadAbortException
            For Each conn As Connection In m_ClientList
                Try
                    'Closing all connections
                    conn.Client.Close()
                Catch exe As Exception
                End Try
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Writes big-endian, high byte first: 4660 (0x1234) gives Buffer(Offset)=18 (0x12) and
    ''' Buffer(Offset+1)=52 (0x34).
    ''' </summary>
    Private Sub WriteUShortToBuffer(ByVal value As UShort, ByRef Buffer As Byte(), ByVal Offset As Integer)
        Buffer(Offset) = value \ 256
        Buffer(Offset + 1) = value Mod 256
    End Sub

    Private Function GetUShortFromByte(ByRef buffer As Byte(), ByVal Offset As Integer) As UShort
        Return buffer(Offset) * 256 + buffer(Offset + 1)
    End Function

    ''' <summary>
    ''' The reply is a 7-byte MBAP header plus the PDU. A read of Count=3 gives Byte(14), which is
    ''' 15 bytes: header, function, byte count and 6 data bytes. Write replies are 12 bytes (header,
    ''' function, offset, value or count), and exception replies are 9 bytes.
    ''' </summary>
    Private Function GetToSendBuffer(ByVal command As ModbusCommand) As Byte()
        Dim ToSend() As Byte
        If command.ExceptionCode = 0 Then
            Select Case command.FunctionCode
                Case ModbusCommand.FUNC_READ_MULTIPLE_REGISTERS
                    ToSend = New Byte(7 + 1 + command.Count * 2) {}
                Case ModbusCommand.FUNC_WRITE_SINGLE_REGISTER
                    ToSend = New Byte(11) {}
                Case ModbusCommand.FUNC_WRITE_MULTIPLE_REGISTERS
                    ToSend = New Byte(11) {}
                Case Else
                    ToSend = New Byte(8) {}
            End Select
        Else
            ToSend = New Byte(8) {}
        End If

        WriteUShortToBuffer(command.TransId, ToSend, 0)
        WriteUShortToBuffer(0, ToSend, 2)
        ' The length field counts the bytes after itself, the unit byte plus the PDU. For the
        ' 15-byte read reply that is 9.
        WriteUShortToBuffer(ToSend.Length - 6, ToSend, 4)
        ToSend(6) = command.Unit

        If command.ExceptionCode = 0 Then
            ToSend(7) = command.FunctionCode
            Select Case command.FunctionCode
                Case ModbusCommand.FUNC_READ_MULTIPLE_REGISTERS
                    ToSend(8) = command.Count * 2
                    For i As Integer = 0 To command.Count - 1
                        WriteUShortToBuffer(command.Data(i), ToSend, 9 + i * 2)
                    Next
                Case ModbusCommand.FUNC_WRITE_SINGLE_REGISTER
                    WriteUShortToBuffer(command.Offset, ToSend, 8)
                    WriteUShortToBuffer(command.Data(0), ToSend, 10)
                Case ModbusCommand.FUNC_WRITE_MULTIPLE_REGISTERS
                    WriteUShortToBuffer(command.Offset, ToSend, 8)
                    WriteUShortToBuffer(command.Count, ToSend, 10)
            End Select
        Else
            ' Setting the high bit marks an exception reply, so function 3 is sent back as 0x83,
            ' followed by the code.
            ToSend(7) = command.FunctionCode + &H80
            ToSend(8) = command.ExceptionCode
        End If
        Return ToSend
    End Function

    ''' <summary>
    ''' Each frame starts with a 6-byte header whose bytes 4-5 give the length of the rest. A length
    ''' of 6 means a 12-byte frame is needed before it is handled.
    ''' </summary>
    Private Sub ExtractPackets(ByVal buffer As List(Of Byte), ByVal Stream As NetworkStream)
        While buffer.Count >= 6
            Dim Length As Integer
            Dim bufferArray As Byte()
            Try
                bufferArray = buffer.ToArray
                Length = GetUShortFromByte(bufferArray, 4)

                ' With fewer bytes than that, the loop stops and waits for more data from Worker.
                If buffer.Count >= 6 + Length Then
                    'We recognized a complete command. Now let's see if we should save a line or something and then send the response.
                    Dim command = New ModbusCommand(bufferArray(7))
                    command.TransId = GetUShortFromByte(bufferArray, 0)
                    command.Unit = bufferArray(6)
                    ' Offset and Count come from bytes 8-11 for every function code. For a
                    ' single-register write, bytes 10-11 are really the value, so that case resets
                    ' Count and Data below.
                    command.Offset = GetUShortFromByte(bufferArray, 8)
                    command.Count = GetUShortFromByte(bufferArray, 10)

                    ReDim command.Data(0 To (command.Count - 1))
                    Select Case command.FunctionCode
                        Case ModbusCommand.FUNC_READ_MULTIPLE_REGISTERS, ModbusCommand.FUNC_READ_SINGLE_REGISTER
                            'Do Nothing. No interesting handling here.
                        Case ModbusCommand.FUNC_WRITE_SINGLE_REGISTER
                            command.Count = 1
                            ReDim command.Data(0)
                            command.Data(0) = GetUShortFromByte(bufferArray, 10)
                        Case ModbusCommand.FUNC_WRITE_MULTIPLE_REGISTERS
                            For i As Integer = 0 To command.Count - 1
                                ' Values start at byte 13 because byte 12 of a write-multiple
                                ' request holds the byte count.
                                command.Data(i) = GetUShortFromByte(bufferArray, 13 + i * 2)
                            Next
                    End Select

                    RaiseEvent ServeCommand(command)
                    ' Building the reply after the event means read results that handlers placed
                    ' in Data are sent back.
                    Dim ToSend() As Byte = GetToSendBuffer(command)

                    Stream.Write(ToSend, 0, ToSend.Length)
                    ' Only the handled frame is removed, so any following frame already buffered
                    ' is handled on the next pass.
                    buffer.RemoveRange(0, Length + 6)
                Else
                    Exit While
                End If
            Catch ex As Exception
                Throw
            End Try
        End While
    End Sub
End Class
