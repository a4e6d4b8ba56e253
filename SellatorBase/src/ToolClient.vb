Imports System
Imports System.Threading
Imports System.IO
Imports System.Collections.Generic
Imports System.Net.Sockets
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Talks to a tool server over TCP port 2600 to list tools, download a tool file and upload tool
''' files or graph data. The server address is looked up through UDP discovery on every call. Each
''' Friend or Public operation copies its arguments into the shared m_param fields and starts a
''' worker thread. It then raises ToolClientEvent with a wait time, and the worker raises it again
''' with 0 from its Finally block. After the event returns, the caller reads whatever the worker
''' left in m_retValue, m_worked or m_SendToServerResult. Every message is an 8-byte header (Int32
''' command, Int32 payload length) followed by the payload. Because the hand-off fields and m_thread
''' are shared, two operations must not run at the same time.
''' </summary>
Public Class ToolClient
    ''' <summary>
    ''' Sent as the Int32 in header bytes 0 to 3. Requests are paired with replies: FileListRequest
    ''' with FileListResonse, FileRequest with FileResponse, and FileAnnouncement plus FileSend with
    ''' FileRecievedConfirmation.
    ''' </summary>
    Enum NetworkCommand
        Unknown = 0
        Init = 1
        InitResponse = 2
        Command = 10
        CommandResponse = 11
        FileListRequest = 20
        FileListResonse = 21
        FileAnnouncement = 22
        FileSend = 23
        FileRecievedConfirmation = 24
        FileRequest = 25
        FileResponse = 26
    End Enum

    ''' <summary>
    ''' The server's status byte is cast straight to this enum, so these numbers must match what the
    ''' server sends. Undefined means no confirmation was received.
    ''' </summary>
    Public Enum eSendToServerResult
        Undefined = -1
        Success = 0
        FailedCommonError = 1
        FailedRFID = 2
    End Enum


    ''' <summary>
    ''' Written by the upload worker and read by SendToolToServer once the event handlers have
    ''' returned.
    ''' </summary>
    Private m_SendToServerResult As eSendToServerResult
    ''' <summary>
    ''' Only a starting value: every worker overwrites it with the discovered address before it
    ''' connects.
    ''' </summary>
    Dim m_ServerIP As String = "127.0.0.1"
    Dim m_Port As Integer = 2600
    ''' <summary>
    ''' Tool names from the last list request; it stays Nothing when no valid list reply arrived.
    ''' </summary>
    Dim m_retValue As String()
    ''' <summary>
    ''' Raised with the expected wait (20000, 10000 or 5000 ms) right after a worker starts, and
    ''' with 0 when that worker finishes, whatever the outcome.
    ''' </summary>
    Public Event ToolClientEvent(ByVal WaitTimeInMS As Integer)

    Property ServerIp() As String
        Get
            Return m_ServerIP
        End Get
        Set(ByVal Value As String)
            m_ServerIP = Value
        End Set
    End Property

    ''' <summary>
    ''' Frame layout: command in bytes 0 to 3, ASCII byte count in bytes 4 to 7, then the text. The
    ''' upper bound 6+n+1 gives n+8 bytes, so for "AB" the frame is 10 bytes and the length field is
    ''' 2. An empty string yields a bare 8-byte header.
    ''' </summary>
    Public Shared Function GetCommandBytes(ByVal cmd As NetworkCommand, ByVal payload As String) As Byte()
        Dim PayloadBytes() As Byte = System.Text.Encoding.Ascii.GetBytes(payload)
        ' ASCII encoding turns any non-ASCII character into a single '?' byte, so the length
        ' always equals the character count.
        Dim retVal(6 + PayloadBytes.Length + 1) As Byte
        PayloadBytes.CopyTo(retVal, 8)
        System.BitConverter.GetBytes(cmd).CopyTo(retVal, 0)
        System.BitConverter.GetBytes(PayloadBytes.Length).CopyTo(retVal, 4)
        Return retVal
    End Function

    ''' <summary>
    ''' Builds only the 8-byte header. The caller writes the size bytes it announces right after it,
    ''' as the upload workers do.
    ''' </summary>
    Public Shared Function GetCommandBytes(ByVal cmd As NetworkCommand, ByVal size As Integer) As Byte()
        Dim retVal(7) As Byte
        System.BitConverter.GetBytes(cmd).CopyTo(retVal, 0)
        System.BitConverter.GetBytes(size).CopyTo(retVal, 4)
        Return retVal
    End Function

    ''' <summary>
    ''' Same layout as the string overload, but the payload is the file's raw bytes, read into one
    ''' buffer of the file's length.
    ''' </summary>
    Public Shared Function GetFileBytes(ByVal cmd As NetworkCommand, ByRef file As String) As Byte()
        Dim fi As FileInfo = New FileInfo(File)
        Dim fs As FileStream = fi.OpenRead()
        Dim tmp(fs.Length - 1) As Byte
        fs.Read(tmp, 0, fs.Length)
        Dim retVal(tmp.Length + 7) As Byte
        tmp.CopyTo(retVal, 8)
        System.BitConverter.GetBytes(cmd).CopyTo(retVal, 0)
        System.BitConverter.GetBytes(tmp.Length).CopyTo(retVal, 4)
        Return retVal
    End Function

    ''' <summary>
    ''' m_param1 and m_param2 carry arguments from the calling method to its worker thread. m_worked
    ''' carries the success flag back.
    ''' </summary>
    Dim m_param1 As String
    Dim m_param2 As String
    Dim m_worked As Boolean
    Dim m_thread As Thread

    ''' <summary>
    ''' Sends the RFID as the request payload, or an empty payload when none is given. The worker
    ''' keeps m_retValue at Nothing unless a list reply arrives.
    ''' </summary>
    Friend Function GetListFromServer(Optional ByVal RFID As String = "") As String()
        m_param1 = ""
        m_retValue = Nothing
        If RFID <> "" Then
            m_param1 = RFID
        End If
        m_thread = New Thread(AddressOf _GetListFromServer)
        m_thread.Start()
        RaiseEvent ToolClientEvent(20000)
        Return m_retValue
    End Function

    ''' <summary>
    ''' The return value is always Nothing; the list reaches the caller only through m_retValue.
    ''' </summary>
    Private Function _GetListFromServer() As String()
        Try
            Dim server As String = clsMain.Base.UdpDiscovery.GetToolServerIP
            ' An empty discovery result ends the call without connecting, but the Finally block
            ' still raises the release event.
            If server = "" Then Return Nothing
            m_ServerIP = server
            Dim serverConnection As TcpClient = New TcpClient(m_ServerIP, m_Port)
            ' A failure to set the timeouts is ignored, and the connection keeps its default
            ' timeouts.
            Try
                serverConnection.SendTimeout = 15000
                serverConnection.ReceiveTimeout = 15000
            Catch ex As Exception
                'no funk!
            End Try
            Dim stream As NetworkStream = serverConnection.GetStream()
            Dim cmd() As Byte = GetCommandBytes(NetworkCommand.FileListRequest, m_param1)
            stream.Write(cmd, 0, cmd.Length)
            ' A one-byte placeholder: GetResponse replaces it with an array of the received
            ' length.
            Dim payload(0) As Byte
            If GetResponse(stream, payload) = NetworkCommand.FileListResonse Then
                m_worked = True
                Dim list As String = System.Text.Encoding.ASCII.GetString(payload, 0, payload.Length)
                ' The reply has the form "name,zones;name,zones". For example, "A,4;B,8;" with
                ' DeviceZoneCount 4 yields only "A".
                Dim listItems As String() = list.Split(";")
                Dim succesList As New List(Of String)

                For Each item As String In listItems
                    Try
                        ' LastIndexOf keeps commas inside the name, so "Mold,X,8" becomes the name
                        ' "Mold,X" with zone count 8. An item with no comma, including the empty
                        ' item after a trailing ';', makes Substring throw and is skipped by the
                        ' Catch.
                        Dim commaPos As Integer = item.LastIndexOf(",")
                        Dim splited(1) As String
                        splited(0) = item.Substring(0, commaPos)
                        splited(1) = item.Substring(commaPos + 1)
                        ' es kann sein, dass der Server über mehr Temperaturzonen verfügt
                        ' als wir!
                        If CType(splited(1), Integer) <= clsMain.Base.SystemSettings.DeviceZoneCount Then
                            succesList.Add(splited(0))
                        End If
                    Catch ex As Exception
                        ' Wenn wir es anscheinend mit einem zu alten Server zu tun haben der die
                        ' Temperaturzonen nicht liefert (oder irgend'nen Mist sonst), ignorieren wir
                        ' dieses Ergebnis;
                    End Try
                Next
                m_retValue = succesList.ToArray()

            End If
            stream.Close()
            serverConnection.Close()
        Catch ex As Exception
        Finally
            RaiseEvent ToolClientEvent(0)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns m_worked as the download worker left it once the event handlers return.
    ''' </summary>
    Friend Function GetToolFromServer(ByVal filename As String, ByVal destFilename As String) As Boolean
        m_param1 = filename
        m_param2 = destFilename

        Dim i As Integer = 5
        m_thread = New Thread(AddressOf _GetToolFromServer)
        m_thread.Start()
        RaiseEvent ToolClientEvent(10000)

        Return m_worked
    End Function

    Private Sub _GetToolFromServer()
        ' Reset first, so a True from an earlier call is never reported for this one.
        m_worked = False

        Dim filename As String = m_param1
        Dim destFilename As String = m_param2

        Try
            Dim server As String = clsMain.Base.UdpDiscovery.GetToolServerIP
            If server = "" Then Return
            m_ServerIP = server
            Dim serverConnection As TcpClient = New TcpClient(m_ServerIP, m_Port)
            Try
                serverConnection.SendTimeout = 15000
                serverConnection.ReceiveTimeout = 15000
            Catch ex As Exception
                'no funk!
            End Try
            Dim stream As NetworkStream = serverConnection.GetStream()
            Dim cmd() As Byte = GetCommandBytes(NetworkCommand.FileRequest, filename)
            stream.Write(cmd, 0, cmd.Length)
            Dim payload(0) As Byte
            ' The whole file arrives as one FileResponse payload. Any other reply command leaves
            ' m_worked False and writes nothing.
            If GetResponse(stream, payload) = NetworkCommand.FileResponse Then
                Dim fi As FileInfo = New FileInfo(destFilename)
                ' FileInfo.Create truncates an existing destination file before the payload is
                ' written.
                Dim fs As FileStream = fi.Create()
                fs.Write(payload, 0, payload.Length)
                fs.Flush()
                fs.Close()
                m_worked = True
            End If
            stream.Close()
            serverConnection.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' Any connection, read or file error reports failure. The Finally block still raises
            ' the release event.
            m_worked = False
            Return
        Finally
            RaiseEvent ToolClientEvent(0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the server's status, or Undefined when no confirmation was received on either
    ''' attempt.
    ''' </summary>
    Friend Function SendToolToServer(ByVal toolname As String, ByVal filename As String) As eSendToServerResult
        m_param1 = toolname
        m_param2 = filename
        m_worked = False

        ' Runs the worker at most twice. The second run happens only when the first left the
        ' result Undefined: no server found, an exception, or a reply other than a confirmation.
        ' Any status the server reports, including a failure, ends the loop.
        For i As Integer = 2 To 1 Step -1
            m_SendToServerResult = eSendToServerResult.Undefined
            m_thread = New Thread(AddressOf _SendToolToServer)
            m_thread.Start()
            RaiseEvent ToolClientEvent(10000)
            If m_SendToServerResult = eSendToServerResult.Undefined Then
                Continue For
            Else
                Exit For
            End If
        Next
        Return m_SendToServerResult
    End Function

    Private Sub _SendToolToServer()
        Dim toolname As String = m_param1
        Dim filename As String = m_param2
        m_worked = False
        m_SendToServerResult = eSendToServerResult.Undefined
        Try
            Dim server As String = clsMain.Base.UdpDiscovery.GetToolServerIP
            CentralLog.Log(CentralLog.eSeverity.Low, CentralLog.eCategory.Operation, "Send tool to: " & server)

            If server = "" Then Return
            m_ServerIP = server
            Dim serverConnection As TcpClient = New TcpClient(m_ServerIP, m_Port)
            Try
                serverConnection.SendTimeout = 15000
                serverConnection.ReceiveTimeout = 15000
            Catch ex As Exception
                'no funk!
            End Try
            Dim stream As NetworkStream = serverConnection.GetStream()

            ' The server receives two frames back to back: a FileAnnouncement carrying the tool
            ' name, then a FileSend header whose payload is the raw file content.
            Dim cmd() As Byte = GetCommandBytes(NetworkCommand.FileAnnouncement, toolname)
            stream.Write(cmd, 0, cmd.Length)
            Dim fi As FileInfo = New FileInfo(filename)

            ' The file length is converted with CInt, so the file must be smaller than
            ' Integer.MaxValue bytes.
            cmd = GetCommandBytes(NetworkCommand.FileSend, CInt(fi.Length))
            stream.Write(cmd, 0, 8)
            Dim fs As FileStream = fi.OpenRead()
            Dim tmp(fi.Length - 1) As Byte
            fs.Read(tmp, 0, fi.Length)
            fs.Close()
            stream.Write(tmp, 0, fi.Length)

            Dim result(0) As Byte
            ' The status is the first payload byte. For example, a reply byte of 2 is stored as
            ' FailedRFID, and m_worked stays False. An empty payload makes result(0) throw, so the
            ' result stays Undefined.
            If GetResponse(stream, result) = NetworkCommand.FileRecievedConfirmation Then
                If result(0) = eSendToServerResult.Success Then
                    m_worked = True
                End If
                m_SendToServerResult = CType(result(0), eSendToServerResult)
            End If
            stream.Close()
            serverConnection.Close()
        Catch ex As Exception
            m_worked = False

            CentralLog.Log(CentralLog.eSeverity.High, CentralLog.eCategory.Operation, "Sending tool failed: " & ex.ToString)
        Finally
            RaiseEvent ToolClientEvent(0)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one reply: the command and length from an 8-byte header in the machine's byte order,
    ''' then exactly that many payload bytes.
    ''' </summary>
    Private Function GetResponse(ByRef stream As NetworkStream, ByRef payload As Byte()) As NetworkCommand
        Dim header(7) As Byte
        stream.Read(header, 0, 8)
        Dim retCmd As NetworkCommand = CType(System.BitConverter.ToInt32(header, 0), NetworkCommand)
        Dim length As Integer = System.BitConverter.ToInt32(header, 4)
        Dim pos As Integer = 0
        ' A length of 0 gives an empty array, and the loop below is skipped.
        ReDim payload(length - 1)
        ' Read may return fewer bytes than asked for, so the loop continues until the announced
        ' length has arrived. A zero-byte read means the peer closed the connection, and an
        ' IOException is thrown.
        While length > 0
            Dim len As Integer = stream.Read(payload, pos, length)
            If len = 0 Then Throw New IO.IOException()
            pos = pos + len
            length = length - len
        End While

        Return retCmd
    End Function

    ''' <summary>
    ''' Uses the same two-frame upload as tools, with a 5000 ms wait. Returns m_worked after the
    ''' event handlers return.
    ''' </summary>
    Public Function SendGraphToServer(ByVal GraphName As String, ByVal Data As String) As Boolean
        m_param1 = GraphName
        m_param2 = Data
        m_worked = False
        m_thread = New Thread(AddressOf _sendGraphToServer)
        m_thread.Start()
        RaiseEvent ToolClientEvent(5000)
        Return m_worked
    End Function

    Private Sub _SendGraphToServer()
        Dim graphName As String = m_param1
        Dim data As String = m_param2
        m_worked = False
        Try
            Dim server As String = clsMain.Base.UdpDiscovery.GetToolServerIP
            If server = "" Then Return
            m_ServerIP = server
            Dim serverConnection As TcpClient = New TcpClient(m_ServerIP, m_Port)
            Try
                serverConnection.SendTimeout = 15000
                serverConnection.ReceiveTimeout = 15000
            Catch ex As Exception
                'no funk!
            End Try
            Dim stream As NetworkStream = serverConnection.GetStream()
            Dim cmd() As Byte = GetCommandBytes(NetworkCommand.FileAnnouncement, graphName)
            stream.Write(cmd, 0, cmd.Length)
            ' The graph name goes out as ASCII and the data as UTF-8. The FileSend length is the
            ' UTF-8 byte count, so "ä" counts as 2.
            Dim tmp() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
            cmd = GetCommandBytes(NetworkCommand.FileSend, tmp.Length)
            stream.Write(cmd, 0, 8)
            stream.Write(tmp, 0, tmp.Length)
            Dim result(0) As Byte
            ' Any confirmation counts as success here; unlike the tool upload, the status byte is
            ' not checked.
            If GetResponse(stream, result) = NetworkCommand.FileRecievedConfirmation Then
                m_worked = True
            End If
            stream.Close()
            serverConnection.Close()
        Catch ex As Exception
            m_worked = False
        Finally
            RaiseEvent ToolClientEvent(0)
        End Try
    End Sub

    ''' <summary>
    ''' Aborts the most recently started worker. Any exception is swallowed, including the one
    ''' thrown when no worker has been started yet.
    ''' </summary>
    Public Sub CancelAction()
        Try
            m_thread.Abort()
        Catch
            'nix
        End Try
    End Sub
End Class
