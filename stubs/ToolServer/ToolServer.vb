' Stand-in for the tool server, the program on another machine that keeps the tools of all panels and
' that SellatorBase's ToolClient reaches on TCP port 2600 (at the setting ToolServerIP, System\TelroZo.ini). None
' is in the first commit. This one serves the .FTF files of one folder with the commands ToolClient
' sends, one command a connection, each an 8-byte header (command, payload length; Int32, low byte
' first) and its payload:
'   FileListRequest (payload: an RFID or nothing) -> FileListResonse "name.FTF,zones;..." of the tools
'     whose Tool RFID matches (all when none is given); zones is the count of the file's Zone elements.
'   FileRequest (payload: a file name) -> FileResponse with the file's bytes.
'   FileAnnouncement (payload: a file name), then FileSend (payload length: the size) and the bytes ->
'     the file is kept in the folder, FileRecievedConfirmation with one byte: 0 kept, 1 failed.
' Start: ToolServer.exe [folder (default: Tools in the working folder)] [address (default 127.0.0.1)]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml

Public Class Server
    Public Const Port As Integer = 2600

    ' ToolClient.NetworkCommand
    Private Const FileListRequest As Integer = 20
    Private Const FileListResonse As Integer = 21
    Private Const FileAnnouncement As Integer = 22
    Private Const FileRecievedConfirmation As Integer = 24
    Private Const FileRequest As Integer = 25
    Private Const FileResponse As Integer = 26

    Private ReadOnly m_Folder As String
    Private ReadOnly m_Listener As TcpListener

    Public Sub New(ByVal folder As String, ByVal address As String)
        m_Folder = Path.GetFullPath(folder)
        Directory.CreateDirectory(m_Folder)
        m_Listener = New TcpListener(IPAddress.Parse(address), Port)
    End Sub

    Public Sub Start()
        m_Listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            While True
                Dim client As TcpClient = m_Listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                t.Start()
            End While
        Catch ex As SocketException
            ' Stop
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim payload As Byte() = Nothing
                Select Case ReadCommand(stream, payload)
                    Case FileListRequest
                        Dim list As String = ToolList(Encoding.ASCII.GetString(payload))
                        Console.WriteLine("list: " & list)
                        Send(stream, FileListResonse, Encoding.ASCII.GetBytes(list))
                    Case FileRequest
                        Dim name As String = Path.Combine(m_Folder, Path.GetFileName(Encoding.ASCII.GetString(payload)))
                        Console.WriteLine("get: " & name)
                        Send(stream, FileResponse, File.ReadAllBytes(name))
                    Case FileAnnouncement
                        Dim name As String = Path.Combine(m_Folder, Path.GetFileName(Encoding.ASCII.GetString(payload)))
                        Dim data As Byte() = Nothing
                        ReadCommand(stream, data)
                        Dim result As Byte = 0
                        Try
                            File.WriteAllBytes(name, data)
                        Catch ex As Exception
                            result = 1
                        End Try
                        Console.WriteLine("put: " & name & " (" & data.Length & " bytes)")
                        Send(stream, FileRecievedConfirmation, New Byte() {result})
                End Select
            End Using
        Catch ex As Exception
            Console.WriteLine("failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>"name.FTF,zones" of each tool, ";" between, only those with the given RFID when one is given.</summary>
    Private Function ToolList(ByVal rfid As String) As String
        Dim items As New List(Of String)
        Dim files As String() = Directory.GetFiles(m_Folder, "*.FTF")
        Array.Sort(files)
        For Each f As String In files
            Dim zones As Integer = 0
            Dim toolRfid As String = ""
            Try
                Using r As XmlReader = XmlReader.Create(f)
                    While r.Read()
                        If r.NodeType <> XmlNodeType.Element Then Continue While
                        If r.Name.ToUpper() = "ZONE" Then zones += 1
                        If r.Name.ToUpper() = "TOOL" AndAlso r.MoveToAttribute("RFID") Then toolRfid = r.Value
                    End While
                End Using
            Catch ex As XmlException
                Continue For
            End Try
            If rfid = "" OrElse rfid = toolRfid Then items.Add(Path.GetFileName(f) & "," & zones)
        Next
        Return String.Join(";", items)
    End Function

    ''' <summary>Reads one header and its payload (for FileSend: the bytes that follow it); returns the command.</summary>
    Private Shared Function ReadCommand(ByVal stream As NetworkStream, ByRef payload As Byte()) As Integer
        Dim header As Byte() = ReadBytes(stream, 8)
        payload = ReadBytes(stream, BitConverter.ToInt32(header, 4))
        Return BitConverter.ToInt32(header, 0)
    End Function

    Private Shared Function ReadBytes(ByVal stream As NetworkStream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim pos As Integer = 0
        While pos < count
            Dim n As Integer = stream.Read(data, pos, count - pos)
            If n = 0 Then Throw New EndOfStreamException()
            pos += n
        End While
        Return data
    End Function

    ''' <summary>Header and payload in one write: ToolClient reads the 8-byte header with a single Read.</summary>
    Private Shared Sub Send(ByVal stream As NetworkStream, ByVal cmd As Integer, ByVal payload As Byte())
        Dim data(8 + payload.Length - 1) As Byte
        BitConverter.GetBytes(cmd).CopyTo(data, 0)
        BitConverter.GetBytes(payload.Length).CopyTo(data, 4)
        payload.CopyTo(data, 8)
        stream.Write(data, 0, data.Length)
    End Sub
End Class

Module Program
    Sub Main(ByVal args As String())
        Dim folder As String = If(args.Length > 0, args(0), "Tools")
        Dim address As String = If(args.Length > 1, args(1), "127.0.0.1")
        Dim s As New Server(folder, address)
        s.Start()
        Console.WriteLine("Tool server on " & address & ":" & Server.Port & ", folder " & Path.GetFullPath(folder))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
