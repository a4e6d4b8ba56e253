' LogBook writes a tool's process events as fixed 22-byte binary records to a .RAW file and turns
' them back into localized text lines. LogProcessStart opens a new file and clears the per-zone,
' boost and reduction flags. The Log* methods compare each call with those flags and write a Comes
' or Goes record through AddLogBookEntry only when a state changes. LogProcessEnd closes the file.
' Viewing uses OpenLogBookView, then GetNextLine until it returns "", then CloseLogBookView,
' reading newest first; ExportLogBook reads oldest first, and LogFile takes the mould name and
' start time from each file name.
Imports System.IO
Imports System.Windows
Imports System.Math
Imports System.Threading.Thread

Public Class LogBook
    ''' <summary>
    ''' Local structure holding one log book entry of a tool's/zone's value at a specific time
    ''' </summary>
    Private Structure StructLogDataEntry
        Dim Time As DateTime
        Dim Type As Integer
        Dim Direction As Integer
        Dim ZoneNo As Integer
        Dim TempSetPoint As Integer
        Dim CurrentSetPoint As Double
        Dim TempActual As Integer
        Dim CurrentActual As Double
    End Structure

    ''' <summary>
    ''' These numbers are stored as Int16 in each record at byte 8, so inserting a member in the
    ''' middle would change how existing files are read.
    ''' </summary>
    Private Enum eLogBookEntryType As Integer
        ProcessStart = 0
        TempUpper
        TempLower
        CurrentFailed
        SetPointChanged
        BoostActivated
        ReductionActivated
        ProcessEnd
        Leak
        LeakGroupValueChanged
    End Enum
    ''' <summary>
    ''' Stored as Int16 at byte 10: Comes is 0 and Goes is 1.
    ''' </summary>
    Private Enum eLogEntryDirection As Integer
        Comes
        Goes
    End Enum

    Private m_Tool As Tool
    ''' <summary>
    ''' Indexed directly by ZoneNo (0 to 256, 257 slots) in the Log*Error methods, outside any Try,
    ''' so a zone number outside that range throws to the caller.
    ''' </summary>
    Private m_ZoneTempError(256) As Boolean
    Private m_ZoneLeakError(256) As Boolean
    Private m_ZoneCurrentError(256) As Boolean
    ''' <summary>
    ''' True while an active boost has been logged as Comes, so repeated calls with the same state
    ''' write nothing.
    ''' </summary>
    Private m_BoostError As Boolean
    Private m_ReductionError As Boolean

    ''' <summary>
    ''' Size of a raw data record in the log file. If you change the record layout, adapt the size
    ''' </summary>
    Const RAW_DATA_RECORD_LENGHT As Integer = 22

    ''' <summary>
    ''' Full path of the file being written, or "" when no process log is open; GetLogFiles uses it
    ''' to mark the current file, and OpenLogBookView uses it when no file is given.
    ''' </summary>
    Private m_ActualLogFilename As String = ""
    Private m_FSWrite As FileStream
    ''' <summary>
    ''' Gates every write. Any write failure sets it to False, and only the next LogProcessStart can
    ''' set it to True again.
    ''' </summary>
    Private m_LoggingPossible As Boolean

    Public Sub New(ByVal Parent As Tool)
        m_Tool = Parent
    End Sub

    ''' <summary>
    ''' Return list of available log files.
    ''' </summary>
    Public Function GetLogFiles() As LogFiles
        ' The list holds only what was collected before the first exception, because the Catch
        ' swallows errors silently.
        Dim Result As New LogFiles
        Dim USBOK As Boolean = True
        USBOK = clsMain.isUSBStickAvailable

        Try
            If USBOK Then
                ' First get and manage the log files
                Dim d As New DirectoryInfo(clsMain.GetLogPath)
                ' Sorted newest first by creation time, so the 50 files kept are the most recent
                ' ones.
                For Each file As FileInfo In d.GetFiles(m_Tool.Name & "*.RAW").OrderByDescending(Function(c) c.CreationTime)

                    'Larger amount of log files leads to "UI hangs" due to animating
                    If Result.Count < 50 Then
                        ' Paths are compared after ToUpper, so case differences still mark the
                        ' file that is being written.
                        Result.Add(New LogFile(file, IIf(m_ActualLogFilename.ToUpper = file.FullName.ToUpper, True, False)))
                    Else
                        ' Every file past the 50th is deleted from disk while the list is built.
                        file.Delete()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Return True only if log book is available. Typical useful if method LogProcessStart was not called
    ''' </summary>
    ReadOnly Property isActualLogAvailable() As String
        Get
            Return m_ActualLogFilename <> ""
        End Get
    End Property

    ''' <summary>
    ''' Open log book for viewing. Open new file, set the last entry as actual.
    ''' </summary>
    Public Function OpenLogBookView(Optional ByVal LogFile As LogFile = Nothing) As Boolean
        Dim Filename As String = ""
        ' If no file is specified use the actual log file
        If LogFile Is Nothing Then
            If m_ActualLogFilename = "" Then Return False
            Filename = m_ActualLogFilename
        Else
            Filename = LogFile.FileInfo.FullName
        End If

        ' Open log file and read the last log entry
        Try
            ' The write stream allows reads, and this open allows writes, so the log being written
            ' can be viewed at the same time.
            m_FSRead = New FileInfo(Filename).Open(FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            Return False
        End Try

        ' Set m_ReadPosition to last log entry
        m_ReadPosition = m_FSRead.Length - RAW_DATA_RECORD_LENGHT

        ' The read position points at the start of the last full record. For 5 records (110 bytes)
        ' it is 88; for an empty file it is -22, so GetNextLine returns "" at once.
        Return True
    End Function

    ''' <summary>
    ''' Read one line from the log file. If no more data is available return an empty string
    ''' </summary>
    Public Function GetNextLine() As String
        If Not m_FSRead Is Nothing Then
            ' Reading walks backward one record at a time, for example 88, 66, 44, 22, 0, and then
            ' -22 ends it.
            If m_ReadPosition < 0 Then Return ""

            Dim Data(RAW_DATA_RECORD_LENGHT - 1) As Byte
            m_FSRead.Position = m_ReadPosition
            m_FSRead.Read(Data, 0, RAW_DATA_RECORD_LENGHT)
            Dim s As String = GetLogEntryLine(Data)
            ' Moving the position back here makes the next call return the record before this one.
            m_ReadPosition -= RAW_DATA_RECORD_LENGHT

            Return s
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Close log book after viewing
    ''' </summary>
    Public Sub CloseLogBookView()
        Try
            ' Errors while closing are swallowed.
            If Not m_FSRead Is Nothing Then m_FSRead.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Export actual log book to a text file on USB stick. Return TRUE only if USB stick is available and export was successful
    ''' </summary>
    ''' <remarks>Does not work while the process is running</remarks>
    Public Function ExportLogBook(ByVal LogFile As LogFile) As Boolean
        ' The text file goes to the USB directory under the log's name, with .RAW replaced by
        ' .LOG.
        If clsMain.isUSBStickAvailable Then

            Dim NewFileNameTXT As New FileInfo(Path.Combine(clsMain.GetUSBDirName, LogFile.FileInfo.Name))
            Dim FSRead As FileStream

            ' Open log file and read the last log entry
            Dim s As String
            Dim Data(RAW_DATA_RECORD_LENGHT - 1) As Byte
            ' The log is opened with read sharing, like the viewer, so a log that is still being
            ' written can be opened.
            FSRead = LogFile.FileInfo.Open(FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim SW As StreamWriter = Nothing
            Try

            s = NewFileNameTXT.FullName.Replace(".RAW", ".LOG")
            ' CreateText replaces an existing file, so exporting the same log again overwrites its
            ' content.
            SW = New FileInfo(s).CreateText

            With SW
                ' Header lines come first, followed by one line per record.
                .WriteLine("Device       : TelroZo (SN" & clsMain.Base.SystemSettings.SerialNumber & ")")
                .WriteLine("Mould        : " & LogFile.Mouldname)
                .WriteLine("Process start: " & LogFile.LogCreationTimeInfo)
                .WriteLine("------------------------------------------------------------------------------")

                ' The export walks forward, oldest record first, which is the opposite of
                ' GetNextLine. For a 110-byte file ReadPos takes the values 0, 22, 44, 66 and 88.
                For ReadPos As Long = 0 To FSRead.Length - 1 Step RAW_DATA_RECORD_LENGHT
                    ' A fresh zeroed buffer for each record means a short final read shows zeros
                    ' rather than bytes left over from the previous record.
                    ReDim Data(RAW_DATA_RECORD_LENGHT - 1)
                    FSRead.Position = ReadPos
                    FSRead.Read(Data, 0, RAW_DATA_RECORD_LENGHT)
                    s = GetLogEntryLine(Data)
                    .WriteLine(s)
                Next
            End With

            Finally
                ' Both files are closed even if writing fails. There is no Catch, so the exception
                ' still reaches the caller, and True is returned only after a complete export.
                If Not SW Is Nothing Then SW.Close()
                SW = Nothing
                FSRead.Close()
            End Try

            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Call this function when process is started: Create a new log file and set related values
    ''' </summary>
    Public Sub LogProcessStart()
        m_LoggingPossible = False
        Try
            ' This format must match the parser in the LogFile constructor, which splits on "_"
            ' and reads day, month, year, hour, minute and second as parts 0 to 5.
            Dim time As String = Now.ToString("dd_MM_yyyy_HH_mm_ss")
            If clsMain.Base.isUSBStickAvailable Then
                m_LoggingPossible = True
                ' The name has the form "<tool name>#<time>.RAW", which GetLogFiles finds through
                ' its "<tool name>*.RAW" filter.
                m_ActualLogFilename = Path.Combine(clsMain.GetLogPath, m_Tool.Name & "#" & time & ".RAW")
            End If
            Try
                ' FileMode.Create truncates a file of the same name, which only exists if a start
                ' happens twice within one second; FileShare.Read lets the viewer read it
                ' meanwhile.
                If m_LoggingPossible Then m_FSWrite = New FileInfo(m_ActualLogFilename).Open(FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
            Catch ex As Exception
                m_LoggingPossible = False
            End Try

            ' All zone, boost and reduction states are cleared for the new process.
            For i As Integer = 0 To 256
                m_ZoneTempError(i) = False
                m_ZoneCurrentError(i) = False
                m_ZoneLeakError(i) = False
            Next
            m_BoostError = False
            m_ReductionError = False

            ' Passing Nothing for the value fields stores zeros in the ProcessStart record.
            AddLogBookEntry(eLogBookEntryType.ProcessStart, eLogEntryDirection.Comes, Nothing, Nothing, Nothing, Nothing, Nothing)
        Catch ex As Exception
            m_LoggingPossible = False
        End Try
    End Sub

    Public Sub LogBoostActivation(Activated As Boolean)
        If m_LoggingPossible Then
            ' Only a change of state is written: the calls True, True, False produce one Comes
            ' record and one Goes record.
            If Not m_BoostError And Activated Then
                AddLogBookEntry(eLogBookEntryType.BoostActivated, eLogEntryDirection.Comes, Nothing, Nothing, Nothing, Nothing, Nothing)
                m_BoostError = True
            ElseIf m_BoostError And Not Activated Then
                AddLogBookEntry(eLogBookEntryType.BoostActivated, eLogEntryDirection.Goes, Nothing, Nothing, Nothing, Nothing, Nothing)
                m_BoostError = False
            End If
        End If
    End Sub

    Public Sub LogReductionActivation(Activated As Boolean)

        If m_LoggingPossible Then
            If Not m_ReductionError And Activated Then
                AddLogBookEntry(eLogBookEntryType.ReductionActivated, eLogEntryDirection.Comes, Nothing, Nothing, Nothing, Nothing, Nothing)
                m_ReductionError = True
            ElseIf m_ReductionError And Not Activated Then
                AddLogBookEntry(eLogBookEntryType.ReductionActivated, eLogEntryDirection.Goes, Nothing, Nothing, Nothing, Nothing, Nothing)
                m_ReductionError = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Call this function when process has finished: Set related values
    ''' </summary>
    Public Sub LogProcessEnd()
        ' Nothing is caught if closing succeeds; the flag changes only on an exception.
        Try
            If m_LoggingPossible Then
                AddLogBookEntry(eLogBookEntryType.ProcessEnd, eLogEntryDirection.Comes, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
            ' m_LoggingPossible stays True here. A later Log* call writes to the closed stream,
            ' and the Catch in AddLogBookEntry then turns logging off.
            If Not m_FSWrite Is Nothing Then m_FSWrite.Close()
            m_ActualLogFilename = ""
        Catch ex As Exception
            m_LoggingPossible = False
        End Try
    End Sub

    ''' <summary>
    ''' Upper or Lower is chosen again on every call, so a Goes record can have a different type
    ''' from its Comes record. For example, actual 250 against setpoint 240 comes as TempUpper, and
    ''' actual 238 goes as TempLower; equal values count as Lower.
    ''' </summary>
    Public Sub LogTempError(ByVal ZoneNo As Integer, ByVal TempSetpoint As Integer, ByVal TempActual As Integer, ByVal isError As Boolean)
        If m_LoggingPossible Then
            If Not m_ZoneTempError(ZoneNo) And isError Then
                If TempActual > TempSetpoint Then
                    AddLogBookEntry(eLogBookEntryType.TempUpper, eLogEntryDirection.Comes, ZoneNo, TempSetpoint, Nothing, TempActual, Nothing)
                Else
                    AddLogBookEntry(eLogBookEntryType.TempLower, eLogEntryDirection.Comes, ZoneNo, TempSetpoint, Nothing, TempActual, Nothing)
                End If
                m_ZoneTempError(ZoneNo) = True
            ElseIf m_ZoneTempError(ZoneNo) And Not isError Then
                If TempActual > TempSetpoint Then
                    AddLogBookEntry(eLogBookEntryType.TempUpper, eLogEntryDirection.Goes, ZoneNo, TempSetpoint, Nothing, TempActual, Nothing)
                Else
                    AddLogBookEntry(eLogBookEntryType.TempLower, eLogEntryDirection.Goes, ZoneNo, TempSetpoint, Nothing, TempActual, Nothing)
                End If
                m_ZoneTempError(ZoneNo) = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The group rate uses the CurrentSetPoint slot and the zone average uses the CurrentActual
    ''' slot, so both are stored as tenths (12 becomes 120 and reads back as 12.0) and are shown
    ''' with "%".
    ''' </summary>
    Public Sub LogLeakError(ByVal ZoneNo As Integer, ByVal GroupRateLevel As Integer, ByVal ZoneAVGRateLevel As Integer, ByVal isError As Boolean)
        If m_LoggingPossible Then
            If Not m_ZoneLeakError(ZoneNo) And isError Then
                AddLogBookEntry(eLogBookEntryType.Leak, eLogEntryDirection.Comes, ZoneNo, Nothing, GroupRateLevel, Nothing, ZoneAVGRateLevel)
                m_ZoneLeakError(ZoneNo) = True
            ElseIf m_ZoneLeakError(ZoneNo) And Not isError Then
                AddLogBookEntry(eLogBookEntryType.Leak, eLogEntryDirection.Goes, ZoneNo, Nothing, GroupRateLevel, Nothing, ZoneAVGRateLevel)
                m_ZoneLeakError(ZoneNo) = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Currents are stored as tenths of an ampere. For example, 3.47 becomes 34.7, is rounded to
    ''' the Int16 35, and is shown as "3.50A".
    ''' </summary>
    Public Sub LogCurrentError(ByVal ZoneNo As Integer, ByVal CurrentSetpoint As Double, ByVal CurrentActual As Double, ByVal isError As Boolean)
        If m_LoggingPossible Then
            If Not m_ZoneCurrentError(ZoneNo) And isError Then
                AddLogBookEntry(eLogBookEntryType.CurrentFailed, eLogEntryDirection.Comes, ZoneNo, Nothing, CurrentSetpoint, Nothing, CurrentActual)
                m_ZoneCurrentError(ZoneNo) = True
            ElseIf m_ZoneCurrentError(ZoneNo) And Not isError Then
                AddLogBookEntry(eLogBookEntryType.CurrentFailed, eLogEntryDirection.Goes, ZoneNo, Nothing, CurrentSetpoint, Nothing, CurrentActual)
                m_ZoneCurrentError(ZoneNo) = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The new setpoint is stored in the TempSetPoint slot, which GetLogEntryLine prints for
    ''' SetPointChanged.
    ''' </summary>
    Public Sub LogTempChanged(ByVal ZoneNo As Integer, ByVal NewSetPoint As Integer)
        If m_LoggingPossible Then AddLogBookEntry(eLogBookEntryType.SetPointChanged, eLogEntryDirection.Comes, ZoneNo, NewSetPoint, Nothing, Nothing, Nothing)
    End Sub

    Public Sub LogLeakGroupValueChanged(ByVal Grp As Group, ByVal NewGroupValue As Integer)
        If m_LoggingPossible Then
            ' The group number goes in the ZoneNo slot and the new limit in the TempSetPoint slot.
            AddLogBookEntry(eLogBookEntryType.LeakGroupValueChanged, eLogEntryDirection.Comes, Grp.No, NewGroupValue, Nothing, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Get log data and convert them into readable string
    ''' </summary>
    Private Function GetLogEntryLine(ByVal Data() As Byte) As String
        ' Every line starts with the time and a localized Comes or Goes; a Type that matches no
        ' case leaves only that prefix.
        Dim d As StructLogDataEntry = GetDataStruct(Data)
        Dim s As String
        s = d.Time.ToString("dd.MM.yyyy HH:mm:ss") & ": " & _
        IIf(d.Direction = eLogEntryDirection.Comes, clsMain.Base.Language.GetText("msgLOGEntryComes", "Kommt"), clsMain.Base.Language.GetText("msgLOGEntryGoes", "Geht")) & ": "

        Select Case d.Type
            Case eLogBookEntryType.ProcessStart
                s &= clsMain.Base.Language.GetText("LOGEntryType0", "Process Start")
            Case eLogBookEntryType.ProcessEnd
                s &= clsMain.Base.Language.GetText("LOGEntryType7", "Process End")
            Case eLogBookEntryType.CurrentFailed
                s &= clsMain.Base.Language.GetText("LOGEntryType3", "current error") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryZone", "Zone") & " " & d.ZoneNo.ToString & _
                    " (" & d.CurrentActual.ToString("0.00") & "A " & clsMain.Base.Language.GetText("LOGEntryOf", "of") & " " & d.CurrentSetPoint.ToString("0.00") & "A)"
            Case eLogBookEntryType.SetPointChanged
                s &= clsMain.Base.Language.GetText("LOGEntryType4", "Setpoint changed") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryZone", "Zone") & " " & d.ZoneNo.ToString & _
                    " (" & clsMain.Base.Language.GetText("LOGEntryTo", "to") & " " & d.TempSetPoint.ToString & ")"
            Case eLogBookEntryType.TempUpper
                s &= clsMain.Base.Language.GetText("LOGEntryType2", "Upper temp") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryZone", "Zone") & " " & d.ZoneNo.ToString & _
                    " (" & d.TempActual.ToString & " " & clsMain.Base.Language.GetText("LOGEntryOf", "of") & " " & d.TempSetPoint.ToString & ")"
            Case eLogBookEntryType.TempLower
                s &= clsMain.Base.Language.GetText("LOGEntryType1", "Lower temp") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryZone", "Zone") & " " & d.ZoneNo.ToString & _
                    " (" & d.TempActual.ToString & " " & clsMain.Base.Language.GetText("LOGEntryOf", "of") & " " & d.TempSetPoint.ToString & ")"
            Case eLogBookEntryType.ReductionActivated
                s &= clsMain.Base.Language.GetText("LOGEntryType6", "Reduction activated")
            Case eLogBookEntryType.BoostActivated
                s &= clsMain.Base.Language.GetText("LOGEntryType5", "Boost activated")
            Case eLogBookEntryType.Leak
                s &= clsMain.Base.Language.GetText("LOGEntryType8", "Leak warning") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryZone", "Zone") & " " & d.ZoneNo.ToString & _
                    " (" & d.CurrentActual.ToString("0.0") & "% " & clsMain.Base.Language.GetText("LOGEntryOf", "of") & " " & d.CurrentSetPoint.ToString("0.0") & " Grp.%)"
            Case eLogBookEntryType.LeakGroupValueChanged
                ' The group number is shown as a letter through Chr(No + 64), so group 1 prints as
                ' "A".
                s &= clsMain.Base.Language.GetText("LOGEntryType9", "Leakage limit value changed") & " - " & _
                    clsMain.Base.Language.GetText("LOGEntryGroup", "Group") & " " & Microsoft.VisualBasic.Chr(d.ZoneNo + 64) & "  (" & clsMain.Base.Language.GetText("LOGEntryTo", "to") & " " & d.TempSetPoint.ToString & " %)"
        End Select

        Return s
    End Function

    ''' <summary>
    ''' Record layout: bytes 0-7 hold the FileTime as Int64, then Int16 values at 8 Type, 10
    ''' Direction, 12 ZoneNo, 14 TempSetPoint, 16 CurrentSetPoint×10, 18 TempActual and 20
    ''' CurrentActual×10. That is 22 bytes, which must equal RAW_DATA_RECORD_LENGHT and the offsets
    ''' in GetDataStruct.
    ''' </summary>
    Private Sub AddLogBookEntry(ByVal Type As eLogBookEntryType, ByVal Direction As eLogEntryDirection, ByVal ZoneNo As Integer, ByVal TempSetPoint As Integer, ByVal CurrentSetPoint As Double, ByVal TempActual As Integer, ByVal CurrentActual As Double)
        Try
            If m_LoggingPossible Then
                Dim b() As Byte = Nothing
                ' ToFileTime here and FromFileTime on reading restore the same local time.
                AddByteArray(b, BitConverter.GetBytes(System.DateTime.Now.ToFileTime))
                ' Each value must fit in Int16 (-32768 to 32767). A current of 3300 times 10 gives
                ' 33000, which overflows, and the Catch then turns logging off.
                Dim Value As Int16

                Value = Type
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = Direction
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = ZoneNo
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = TempSetPoint
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = CurrentSetPoint * 10
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = TempActual
                AddByteArray(b, BitConverter.GetBytes(Value))
                Value = CurrentActual * 10
                AddByteArray(b, BitConverter.GetBytes(Value))

                ' The whole record is written at once and flushed, so a reader sharing the file
                ' sees complete records straight away.
                m_FSWrite.Write(b, 0, b.Length)
                m_FSWrite.Flush()
            End If
        Catch ex As Exception
            ' After any failure, logging stays off until the next LogProcessStart.
            m_LoggingPossible = False
        End Try
    End Sub

    ''' <summary>
    ''' Convert a byte array into a structure
    ''' </summary>
    Private Function GetDataStruct(ByVal Data() As Byte) As StructLogDataEntry
        ' Reads the same offsets that AddLogBookEntry writes, using BitConverter with the same
        ' machine byte order.
        Dim Result As StructLogDataEntry
        Dim Value(7) As Byte

        Array.Copy(Data, 0, Value, 0, 8)
        Result.Time = DateTime.FromFileTime(BitConverter.ToInt64(Value, 0))

        ReDim Value(1)
        Array.Copy(Data, 8, Value, 0, 2)
        Result.Type = BitConverter.ToInt16(Value, 0)

        ReDim Value(1)
        Array.Copy(Data, 10, Value, 0, 2)
        Result.Direction = BitConverter.ToInt16(Value, 0)

        ReDim Value(1)
        Array.Copy(Data, 12, Value, 0, 2)
        Result.ZoneNo = BitConverter.ToInt16(Value, 0)

        ReDim Value(1)
        Array.Copy(Data, 14, Value, 0, 2)
        Result.TempSetPoint = BitConverter.ToInt16(Value, 0)

        ReDim Value(1)
        Array.Copy(Data, 16, Value, 0, 2)
        ' Dividing by 10 turns the stored tenths back into amperes, so 35 becomes 3.5.
        Result.CurrentSetPoint = BitConverter.ToInt16(Value, 0) / 10

        ReDim Value(1)
        Array.Copy(Data, 18, Value, 0, 2)
        Result.TempActual = BitConverter.ToInt16(Value, 0)

        ReDim Value(1)
        Array.Copy(Data, 20, Value, 0, 2)
        Result.CurrentActual = BitConverter.ToInt16(Value, 0) / 10

        Return Result
    End Function

    ''' <summary>
    ''' Grows DestArray with ReDim Preserve and copies the new bytes to the end; a Nothing
    ''' destination starts a new array. Eight calls per record build the 22 bytes.
    ''' </summary>
    Private Sub AddByteArray(ByRef DestArray() As Byte, ByVal ArrayToAdd() As Byte)
        Dim Start As Integer = 0
        If DestArray Is Nothing Then
            Start = 0
            ReDim DestArray(ArrayToAdd.Length - 1)
        Else
            Start = DestArray.Length
            ReDim Preserve DestArray(DestArray.Length + ArrayToAdd.Length - 1)
        End If

        For i As Integer = 0 To ArrayToAdd.Length - 1
            DestArray(Start) = ArrayToAdd(i)
            Start += 1
        Next

    End Sub

    ''' <summary>
    ''' Actual read position
    ''' </summary>
    Private m_ReadPosition As Long

    ''' <summary>
    ''' File connection when reading the log book
    ''' </summary>
    Private m_FSRead As FileStream

End Class

''' <summary>
''' Returned by GetLogFiles, newest file first.
''' </summary>
Public Class LogFiles : Inherits List(Of LogFile)
End Class

Public Class LogFile
    ''' <summary>
    ''' Parses names of the form "&lt;mould&gt;#dd_MM_yyyy_HH_mm_ss.RAW". A name without "#" or with
    ''' bad time parts throws here, and inside GetLogFiles that ends the listing.
    ''' </summary>
    Friend Sub New(LogFile As FileInfo, isActualLogFile As Boolean)
        m_LogFile = LogFile
        m_isActualLOGFile = isActualLogFile

        ' Extract stuff from the filename
        Dim h As String = m_LogFile.Name.Replace(".RAW", "")
        Dim p As String() = h.Split("#")
        m_MouldName = p(0)
        ' The split strings are converted implicitly to the Integer parameters of DateTime in the
        ' order year, month, day, hour, minute, second.
        Dim d As DateTime = New DateTime(p(1).Split("_")(2), p(1).Split("_")(1), p(1).Split("_")(0), p(1).Split("_")(3), p(1).Split("_")(4), p(1).Split("_")(5))
        m_LogCreationTimeInfoString = d.ToString("dd.MM.yyyy HH:mm:ss")
    End Sub

    ReadOnly Property Mouldname() As String
        Get
            Return m_MouldName
        End Get
    End Property

    ReadOnly Property isActualLOGFile() As Boolean
        Get
            Return m_isActualLOGFile
        End Get
    End Property
    ReadOnly Property LogCreationTimeInfo() As String
        Get
            Return m_LogCreationTimeInfoString
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' The marker is added only for the file that is currently being written.
        Return m_LogCreationTimeInfoString + IIf(m_isActualLOGFile, " (aktuell)", "")
    End Function

    ReadOnly Property FileInfo() As FileInfo
        Get
            Return m_LogFile
        End Get
    End Property
    Private m_LogFile As FileInfo
    Private m_LogCreationTimeInfoString As String
    Private m_MouldName As String
    Private m_isActualLOGFile As Boolean
End Class
