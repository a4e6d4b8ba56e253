' Stand-in for OpenNETCF.Net.Ftp.FTP, the FTP client the panel used on Windows CE.
' A small working client on the framework's FtpWebRequest, with only the members that
' DeviceBase NVSController and Protocols ProtocolModbus call.
Imports System.IO
Imports System.Net

Namespace OpenNETCF.Net.Ftp

    Public Enum FTPTransferType
        Ascii
        Binary
    End Enum

    Public Class FTP
        Public Event Connected()

        Private ReadOnly m_Host As String
        Private m_Credentials As NetworkCredential
        Private m_Directory As String = ""

        Public Property ConnectionTimeout As Integer = 30000
        Public Property BufferSize As Integer = 8192
        Public Property TransferType As FTPTransferType = FTPTransferType.Binary

        Public Sub New(ByVal host As String)
            m_Host = host
        End Sub

        ''' <summary>Logs in on a worker thread and raises Connected; a failed login shows in the first operation.</summary>
        Public Sub BeginConnect(ByVal user As String, ByVal password As String)
            m_Credentials = New NetworkCredential(user, password)
            Dim worker As New System.Threading.Thread(Sub() RaiseEvent Connected())
            worker.IsBackground = True
            worker.Start()
        End Sub

        Public Property RemoteDirectory As String
            Get
                Return m_Directory
            End Get
            Set(ByVal value As String)
                m_Directory = If(value, "").Trim("/"c)
            End Set
        End Property

        Public Sub ChangeDirectory(ByVal directory As String)
            If directory.StartsWith("/") Then
                RemoteDirectory = directory
            Else
                RemoteDirectory = m_Directory & "/" & directory
            End If
        End Sub

        Public Function GetFileList(ByVal detailed As Boolean) As String
            Dim method As String = If(detailed, WebRequestMethods.Ftp.ListDirectoryDetails, WebRequestMethods.Ftp.ListDirectory)
            Using response As FtpWebResponse = Request("", method).GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Function

        Public Sub DeleteFile(ByVal remoteName As String)
            Request(remoteName, WebRequestMethods.Ftp.DeleteFile).GetResponse().Close()
        End Sub

        Public Sub SendFile(ByVal source As Stream, ByVal remoteName As String)
            Dim req As FtpWebRequest = Request(remoteName, WebRequestMethods.Ftp.UploadFile)
            Using target As Stream = req.GetRequestStream()
                source.CopyTo(target, BufferSize)
            End Using
            req.GetResponse().Close()
        End Sub

        Public Sub GetFile(ByVal remoteName As String, ByVal localName As String, ByVal overwrite As Boolean)
            If File.Exists(localName) AndAlso Not overwrite Then Throw New IOException(localName & " exists")
            Using response As FtpWebResponse = Request(remoteName, WebRequestMethods.Ftp.DownloadFile).GetResponse()
                Using target As FileStream = File.Create(localName)
                    response.GetResponseStream().CopyTo(target, BufferSize)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, because each request opens its own connection with keep-alive
        ''' off and leaves no session to close. The OpenNETCF client instead holds one control
        ''' connection from connect until Disconnect.
        ''' </summary>
        Public Sub Disconnect()
        End Sub

        Private Function Request(ByVal remoteName As String, ByVal method As String) As FtpWebRequest
            Dim path As String = m_Directory
            If remoteName <> "" Then path = If(path = "", remoteName, path & "/" & remoteName)
            If method = WebRequestMethods.Ftp.ListDirectory OrElse method = WebRequestMethods.Ftp.ListDirectoryDetails Then path &= "/"
            Dim req As FtpWebRequest = CType(WebRequest.Create("ftp://" & m_Host & "/" & path.TrimStart("/"c)), FtpWebRequest)
            req.Method = method
            req.Credentials = m_Credentials
            req.Timeout = ConnectionTimeout
            req.UseBinary = (TransferType = FTPTransferType.Binary)
            req.KeepAlive = False
            Return req
        End Function
    End Class

End Namespace
