''' <summary>
''' Sends log entries to a set of registered loggers and keeps the recent ones in memory. Log passes
''' each entry to every active logger in LoggerList. The module constructor registers one active
''' MemoryLogger and publishes it as MemoryLog; it keeps a bounded, lock-protected queue that
''' GetAllLogs and GetSpecificLogs filter into text lines.
''' </summary>
Public Module CentralLog

    Public Enum eSeverity
        Low = 0
        Medium = 1
        High = 2
        Fatal = 3
    End Enum

    Public Enum eCategory
        All = 0
        Operation = 1
        Hardware = 2
        ExternalInterface = 3
    End Enum

    ''' <summary>
    ''' Loggers are called in the order they were added; only the module constructor adds to this
    ''' list.
    ''' </summary>
    Private LoggerList As New List(Of ISellatorLogger)

    Private interalLogger As FileLogger

    Public Class SellatorLogObject
        Public Severity As eSeverity
        Public Category As eCategory
        Public Message As String
        Public logTime As Date


        Public Sub New(ByVal severity As eSeverity, ByVal category As eCategory, ByVal message As String)
            Me.Severity = severity
            Me.Category = category
            Me.Message = message
            ' The time is taken when the entry is created, which is when Log is called.
            Me.logTime = DateTime.Now()
        End Sub


        Public Overrides Function ToString() As String
            Return String.Format("Severity: {0}, Category: {1}, Message: {2}, LogTime: {3}", Severity, Category, Message, logTime)
        End Function

    End Class

    Public MustInherit Class ISellatorLogger

        Public isActive As Boolean
        Public minimumSeverity As eSeverity
        Public ToIgnoreCategories As List(Of eCategory)
        Public LoggerName As String

        Public MustOverride Sub Log(ByVal Severity As eSeverity, ByVal Category As eCategory, ByVal Message As String)
    End Class

    Public Sub Log(ByVal Severity As eSeverity, ByVal Category As eCategory, ByVal Message As String)
        For Each item In LoggerList
            If item.isActive = True Then
                item.Log(Severity, Category, Message)
            End If
        Next
    End Sub

    Public Class FileLogger
        Inherits ISellatorLogger

        Public Sub New()
            LoggerName = "FileLogger"
        End Sub

        Public Overloads Overrides Sub Log(ByVal Severity As eSeverity, ByVal Category As eCategory, ByVal Message As String)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public MemoryLog As MemoryLogger

    Public Class MemoryLogger
        Inherits ISellatorLogger

        Private ReadOnly MemoryQueue As New Queue(Of SellatorLogObject)(1200)
        Private MaxEntries As Integer = 1000

        Private myLock As New Object()

        Public Sub New()
            LoggerName = "MemoryLogger"
        End Sub

        Public Overloads Overrides Sub Log(ByVal Severity As eSeverity, ByVal Category As eCategory, ByVal Message As String)
            ' The lock lets Log run from several threads while GetAllLogs and GetSpecificLogs
            ' iterate over the same queue.
            SyncLock myLock
                ' The count is checked before enqueuing, so the queue holds at most MaxEntries + 1
                ' entries: at 1000 it grows to 1001, and from then on each new entry drops the
                ' oldest.
                If MemoryQueue.Count > MaxEntries Then
                    MemoryQueue.Dequeue()
                End If
                MemoryQueue.Enqueue(New SellatorLogObject(Severity, Category, Message))
            End SyncLock

        End Sub

        Public Function GetAllLogs(ByVal MinimumSeverityToShow As eSeverity) As List(Of String)
            SyncLock myLock
                Dim rList As New List(Of String)
                For Each item In MemoryQueue
                    ' Severities compare by their numbers, Low 0 to Fatal 3, so asking for Medium
                    ' returns Medium, High and Fatal entries, oldest first.
                    If CInt(item.Severity) >= CInt(MinimumSeverityToShow) Then
                        rList.Add(item.ToString())
                    End If
                Next
                Return rList
            End SyncLock
        End Function

        Public Function GetSpecificLogs(ByVal MinimumSeverityToShow As eSeverity, ByVal SpecialCategory As eCategory) As List(Of String)
            ' All means no category filter, and it is handled by GetAllLogs before this method
            ' takes the lock.
            If SpecialCategory = eCategory.All Then
                Return GetAllLogs(MinimumSeverityToShow)
            End If
            SyncLock myLock
                Dim rList As New List(Of String)
                For Each item In MemoryQueue
                    If CInt(item.Severity) >= CInt(MinimumSeverityToShow) And SpecialCategory = item.Category Then
                        rList.Add(item.ToString())
                    End If
                Next
                Return rList
            End SyncLock
        End Function

    End Class

    Private Class DebugLogger
        Inherits ISellatorLogger

        Public Sub New()
            LoggerName = "DebugLogger"
        End Sub

        Public Overloads Overrides Sub Log(ByVal Severity As eSeverity, ByVal Category As eCategory, ByVal Message As String)
            Throw New NotImplementedException()
        End Sub
    End Class


    ''' <summary>
    ''' As a module constructor this runs once, before the module is first used, so MemoryLog is set
    ''' before any logging happens.
    ''' </summary>
    Sub New()
        Dim myMemoryLogger = New MemoryLogger() With {.isActive = True}
        MemoryLog = myMemoryLogger
        LoggerList.Add(myMemoryLogger)
    End Sub

End Module
