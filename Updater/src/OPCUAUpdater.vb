' Sends an update archive found beside the running assembly to a device on a serial port. The
' constructor opens the port, and CheckForPicoCore must be called next: it waits for an 11-byte
' request frame, answers it and starts a background thread. That thread sends the whole archive as
' one length-prefixed message, waits for a 7-byte reply, then sends a closing message. Callers
' poll Progress, isDone and isFailed, which the thread sets without any locking.
Imports System.Threading
Imports System.IO
Imports System.IO.Ports

Public Class OPCUAUpdater

    Public Enum eFileTrans As Byte
        CreateFileData = 3
        FileRecieved = 4
        ResendRequest = 5
        AllDone = 6
    End Enum

    ''' <summary>
    ''' The request frame looked for in the incoming bytes. AnswerBytes differs only in its last
    ''' byte (2 instead of 1) and is written back as the acknowledgement.
    ''' </summary>
    Dim ExpectedBytes As Byte() = {0, 1, 0, 0, 6, 0, 3, &H27, &H84, 0, 1}
    Dim AnswerBytes As Byte() = {0, 1, 0, 0, 6, 0, 3, &H27, &H84, 0, 2}

    Dim WithEvents m_SerialPort As SerialPort
    ''' <summary>
    ''' Shared by the request read and WaitForOk. Its 1501 slots cover the 1500-byte reads.
    ''' </summary>
    Dim TmpBuffer As Byte() = New Byte(1500) {}
    Dim Buffer As New List(Of Byte)
    Dim isUpdateMode As Boolean

    Dim m_UpdaterThread As Thread
    Dim m_SourceDir As New DirectoryInfo(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location))
    Dim FolderList As List(Of String) = New List(Of String)
    Dim FileList As List(Of String) = New List(Of String)
    Public Progress As Integer

    Dim m_isDone As Boolean

    ''' <summary>
    ''' The archive is looked for in the same folder as the running assembly.
    ''' </summary>
    Dim FileName As String = Path.Combine(m_SourceDir.FullName, "OPCUAUpdate.zip")

    Dim m_failed As Boolean

    Public Sub New()

        'Try to open COM2
        StartSerial()

    End Sub

    Public Function CheckForPicoCore() As Boolean

        'Check if file exists
        If Not File.Exists(FileName) Then Return False

        ' A read that waits longer than 5 seconds throws, and the Catch turns that into False. If
        ' StartSerial failed, m_SerialPort is Nothing, and the resulting exception ends the same
        ' way.
        m_SerialPort.ReadTimeout = 5000
        Try
            ' Keeps reading until at least 11 bytes are buffered, so a frame split across several
            ' reads is still collected.
            Do
                Dim ReadSize As Integer = m_SerialPort.Read(TmpBuffer, 0, 1500)
                Debug.WriteLine("New Data! " & ReadSize)
                Buffer.AddRange(TmpBuffer.Take(ReadSize))
            Loop While Buffer.Count < 11
            If EvalMessages() = False Then
                Return False
            End If

            Debug.WriteLine("Goto: Update mode")
            m_UpdaterThread = New Thread(New ThreadStart(AddressOf Me.UpdaterThread))
            m_UpdaterThread.Start()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Private Sub StartSerial()

        'Try to read Serial Port
        Try
            m_SerialPort = New SerialPort("COM2", 115200, Parity.Even, 8, StopBits.One)
            m_SerialPort.ReadBufferSize = 10000
            m_SerialPort.WriteBufferSize = 10000
            m_SerialPort.Open()
        Catch ex As Exception
            'To bad, no serial port
        End Try

    End Sub

    Private Function EvalMessages() As Boolean
        'Lets try to eval what our message is about

        Do Until Buffer.Count < 11

            Dim isMatch As Boolean = True
            ' On the first mismatch one leading byte is dropped and the scan restarts. For
            ' example, a frame preceded by 3 stray bytes matches on the fourth pass. Once fewer
            ' than 11 bytes remain, the result is False and nothing more is read.
            For i As Integer = LBound(ExpectedBytes) To UBound(ExpectedBytes)
                If Buffer(i) <> ExpectedBytes(i) Then
                    'Byte wrong, must be garbage. remove byte and try again
                    Buffer.RemoveAt(0)
                    isMatch = False
                    Exit For
                End If
            Next

            If isMatch Then
                m_SerialPort.BaseStream.Write(AnswerBytes, 0, AnswerBytes.Length)
                m_SerialPort.BaseStream.Flush()
                Debug.WriteLine("Update request recieved")
                Return True
            End If
        Loop

        Return False
    End Function

    Private Sub UpdaterThread()

        'Check if file exists
        If Not File.Exists(FileName) Then
            Debug.WriteLine("Bad: File not found")
            Exit Sub
        End If

        ' The order is fixed: send the file, wait for the reply, then send the done message.
        ' m_isDone is set inside WaitForOk, so isDone can report True before SendDone has written
        ' anything.
        Try
            'Transfere file
            SendFile(FileName)

            'Wait for Ok
            If WaitForOk() = True Then
                'Send Done
                SendDone()

                'Close Serial
                CloseSerial()
                Exit Sub
            End If
        Catch ex As Exception
            ' Timeouts and port errors land here and fall through to mark the run as failed.
            Debug.WriteLine(ex.Message)
        End Try

        'Failure End Mode
        m_failed = True

    End Sub

    Private Sub CloseSerial()
        Try
            m_SerialPort.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SendDone()
        Debug.WriteLine("All Done!")

        Dim MsgBytes As New List(Of Byte)
        MsgBytes.Add(eFileTrans.AllDone)
        MsgBytes.AddRange(New Byte() {0, 0}) 'CheckSumm

        ' The 4-byte length comes from BitConverter in machine byte order. It counts the command
        ' byte and the two checksum bytes but not itself, so the message is a length of 3 followed
        ' by 6, 0, 0.
        m_SerialPort.Write(BitConverter.GetBytes(MsgBytes.Count), 0, 4)
        m_SerialPort.Write(MsgBytes.ToArray, 0, MsgBytes.Count)

    End Sub

    Private Function WaitForOk() As Boolean

        'Wait for ok answer
        m_SerialPort.ReadTimeout = 20000
        Dim ReadSize As Integer = 0
        ' Partial reads are accumulated at increasing offsets until 7 bytes arrive. A read that
        ' waits longer than 20 seconds throws, which ends in failure.
        Do While ReadSize < 7
            ReadSize += m_SerialPort.Read(TmpBuffer, ReadSize, 7 - ReadSize)
        Loop

        ' Byte 4 of the reply must equal FileRecieved (4).
        If ReadSize < 7 OrElse TmpBuffer(4) <> eFileTrans.FileRecieved Then
            Debug.WriteLine("BAD response")
            Return False
        End If

        'Otherwise we good
        Debug.WriteLine("Good response")
        m_isDone = True
        Return True

    End Function

    Private Sub SendFile(ByVal fileName As String)

        'Open file and load it to memory
        Dim file As New FileInfo(fileName)
        Dim data As Byte() = New Byte(file.Length - 1) {}
        Dim MsgBytes As New List(Of Byte)
        MsgBytes.Clear()
        Dim stream As FileStream = IO.File.OpenRead(fileName)
        stream.Read(data, 0, file.Length)
        stream.Close()

        Debug.WriteLine("Send file: " & fileName & "   Size: " & file.Length.ToString)

        MsgBytes.Add(eFileTrans.CreateFileData) 'Create File Msg
        MsgBytes.AddRange(data) 'Data
        MsgBytes.AddRange(New Byte() {0, 0}) 'CheckSumm

        'Send message to uC
        m_SerialPort.Write(BitConverter.GetBytes(MsgBytes.Count), 0, 4)
        Dim SendSize As Integer = 0
        Do Until SendSize >= MsgBytes.Count
            ' Chunks of at most 1000 bytes let Progress advance. For a 2503-byte message, the
            ' chunks are 1000, 1000 and 503, giving Progress values of 40, 80 and 100.
            Dim write_size As Integer = Math.Min(MsgBytes.Count - SendSize, 1000)
            m_SerialPort.Write(MsgBytes.ToArray, SendSize, write_size)
            SendSize += write_size
            Progress = CInt(SendSize * 100 / MsgBytes.Count)
            Debug.WriteLine("Sending: " & SendSize & "   of: " & MsgBytes.Count)
        Loop

    End Sub

    Public Function isDone() As Boolean
        Return m_isDone
    End Function

    Public Function isFailed() As Boolean
        Return m_failed
    End Function

End Class
