' Appends timestamped lines to a log file on the USB stick, but only when Protokoll.txt, or
' failing that Protocol.txt, already exists there. The writer is opened lazily and kept open.
' After a write error it is closed, and reopening is tried at most once every 20 seconds.
Imports System.IO

Public Class ProtokollLog
    Private m_LogFileStream As StreamWriter
    Private m_LastTry As Date
    Private Const format As String = "dd.MM.yyyy HH:mm:ss"
    Public Sub Log(ByVal Message As String)
        If clsMain.Base.isUSBStickAvailable Then
            If File.Exists(Path.Combine(clsMain.Base.GetUSBDirName, "Protokoll.txt")) Then
                LogToFile(Message, "Protokoll.txt")
            ElseIf File.Exists(Path.Combine(clsMain.Base.GetUSBDirName, "Protocol.txt")) Then
                LogToFile(Message, "Protocol.txt")
            End If
        End If
    End Sub
    Private Sub LogToFile(ByVal Message As String, ByVal FileName As String)
        Try
            ' m_LastTry starts at the minimum date, so the first call opens the file at once;
            ' AutoFlush pushes each line to the file immediately.
            If m_LogFileStream Is Nothing AndAlso m_LastTry.AddSeconds(20) < Date.Now Then
                m_LastTry = Date.Now
                m_LogFileStream = File.AppendText(Path.Combine(clsMain.Base.GetUSBDirName, FileName))
                m_LogFileStream.AutoFlush = True
                m_LogFileStream.WriteLine(Date.Now.ToString(format) & vbTab & "Log Started")
            End If
            If m_LogFileStream IsNot Nothing Then
                m_LogFileStream.WriteLine(Date.Now.ToString(format) & vbTab & Message)
            End If
        Catch ex As Exception
            Try
                m_LogFileStream.Close()
                m_LogFileStream.Dispose()
                m_LogFileStream = Nothing
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
End Class
