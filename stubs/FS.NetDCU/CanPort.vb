' Stand-in for FS.NetDCU.CanPort, the CAN port of the panel ("CID1:") with the TR4-CB1 heater boards
' behind it. There is no bus here: the boards are a store of the values the driver writes, keyed by
' node (the CAN id's low 7 bits), object index (bytes 1-2, low byte first) and sub-index (byte 3).
' A write request (command byte &H2x) keeps bytes 4-7 and is answered &H60; a read request (&H4x) is
' answered &H43 with the kept bytes (0 for a value never written). The answer goes to the queue that
' ReadEventData hands out, on CAN id &H580 + node. Frames to id 0 (the watchdog) need no answer.
' SetValue and GetValue set or look at a board's value from outside (e.g. an actual temperature); a try
' sets values in the text file $FSNETDCU_BOARDS (default CID1.txt in the working folder), one
' "node index sub value" a line (index as &H2005 or 8197, the value raw); the file is taken again at
' the next read request after each change.
' Only the members DRV_TR4_CB1 NetworkPairing and DRV_TR4_CB1 call.
Namespace FS.NetDCU

    Public Class CanPort

        Public Enum CanTransmitFormat
            eSTANDART = 0
        End Enum

        <Flags()>
        Public Enum CanEventFlags As UInteger
            CAN_EVENT_RX = 1
        End Enum

        Public Class CanTime
            Public high As UInteger
            Public low As UInteger
        End Class

        Public Class CanTransmitData
            Public dlc As Byte
            Public id As UInteger
            Public rtr As Byte
            Public msg As Byte()
        End Class

        Public Class CanEvent
            Public arbitration As Integer
            Public lost As UInteger
            Public time As CanTime
            Public event_type As CanEventFlags
            Public data As CanTransmitData
        End Class

        Public Class CanAcceptanceFilter
            Public code As UInteger
            Public mask As UInteger
        End Class

        ' The boards behind the port, shared so that a test or a try reaches the ones the driver opened.
        Private Shared ReadOnly s_Boards As New Dictionary(Of Long, Byte())
        Private ReadOnly m_Events As New Queue(Of CanEvent)
        Private m_Baudrate As Integer
        Private m_Filter As New CanAcceptanceFilter
        Private m_CommMask As CanEventFlags

        Public Sub New(ByVal portName As String, ByVal desiredAccess As Integer)
        End Sub

        Public Sub HandleErrorsViaReturn(ByVal viaReturn As Boolean)
        End Sub

        Public Function SetBaudrate(ByVal baudrate As Integer) As Integer
            m_Baudrate = baudrate
            Return 0
        End Function

        Public Function GetBaudrate(ByRef baudrate As Integer) As Integer
            baudrate = m_Baudrate
            Return 0
        End Function

        Public Function ReadAcceptanceFilter(ByRef filter As CanAcceptanceFilter) As Integer
            filter.code = m_Filter.code
            filter.mask = m_Filter.mask
            Return 0
        End Function

        Public Function WriteAcceptanceFilter(ByVal filter As CanAcceptanceFilter) As Integer
            m_Filter.code = filter.code
            m_Filter.mask = filter.mask
            Return 0
        End Function

        Public Function GetCommMask(ByRef mask As CanEventFlags) As Integer
            mask = m_CommMask
            Return 0
        End Function

        Public Function SetCommMask(ByVal mask As CanEventFlags) As Integer
            m_CommMask = mask
            Return 0
        End Function

        ''' <summary>0 when an event was read, 1 when none is waiting.</summary>
        Public Function ReadEventData(ByRef ev As CanEvent) As Integer
            SyncLock m_Events
                If m_Events.Count = 0 Then Return 1
                ev = m_Events.Dequeue()
            End SyncLock
            Return 0
        End Function

        Public Function WriteTransmitData(ByVal fmt As CanTransmitFormat, ByVal id As UInteger, ByVal rtr As Byte, ByVal msg As Byte()) As Integer
            Dim node As Integer = CInt(id And &H7FUI)
            If node = 0 OrElse msg Is Nothing OrElse msg.Length < 8 Then Return 0
            Dim key As Long = BoardKey(node, msg(1) Or (CInt(msg(2)) << 8), msg(3))
            Dim answer As Byte() = {0, msg(1), msg(2), msg(3), 0, 0, 0, 0}
            Select Case msg(0) >> 4
                Case 2
                    SyncLock s_Boards
                        s_Boards(key) = {msg(4), msg(5), msg(6), msg(7)}
                    End SyncLock
                    answer(0) = &H60
                Case 4
                    TakeBoardsFile()
                    SyncLock s_Boards
                        If s_Boards.ContainsKey(key) Then Array.Copy(s_Boards(key), 0, answer, 4, 4)
                    End SyncLock
                    answer(0) = &H43
                Case Else
                    Return 0
            End Select
            Dim ev As New CanEvent
            ev.time = New CanTime
            ev.event_type = CanEventFlags.CAN_EVENT_RX
            ev.data = New CanTransmitData With {.dlc = 8, .id = CUInt(&H580 + node), .msg = answer}
            SyncLock m_Events
                m_Events.Enqueue(ev)
            End SyncLock
            Return 0
        End Function

        ''' <summary>Sets a board's value from outside, as the board itself would (e.g. an actual temperature, raw, unscaled).</summary>
        Public Shared Sub SetValue(ByVal node As Integer, ByVal index As Integer, ByVal subIndex As Integer, ByVal value As Integer)
            SyncLock s_Boards
                s_Boards(BoardKey(node, index, subIndex)) = BitConverter.GetBytes(value)
            End SyncLock
        End Sub

        ''' <summary>A board's value as last written (raw, unscaled), Nothing when never written.</summary>
        Public Shared Function GetValue(ByVal node As Integer, ByVal index As Integer, ByVal subIndex As Integer) As Integer?
            SyncLock s_Boards
                Dim data As Byte() = Nothing
                If s_Boards.TryGetValue(BoardKey(node, index, subIndex), data) Then Return BitConverter.ToInt32(data, 0)
            End SyncLock
            Return Nothing
        End Function

        Private Shared s_BoardsFileTime As Date

        Private Shared Sub TakeBoardsFile()
            Dim path As String = Environment.GetEnvironmentVariable("FSNETDCU_BOARDS")
            If String.IsNullOrEmpty(path) Then path = "CID1.txt"
            If Not IO.File.Exists(path) OrElse IO.File.GetLastWriteTimeUtc(path) = s_BoardsFileTime Then Return
            s_BoardsFileTime = IO.File.GetLastWriteTimeUtc(path)
            For Each line As String In IO.File.ReadAllLines(path)
                Dim t As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If t.Length = 4 Then SetValue(CInt(t(0)), CInt(Val(t(1))), CInt(t(2)), CInt(Val(t(3))))
            Next
        End Sub

        Private Shared Function BoardKey(ByVal node As Integer, ByVal index As Integer, ByVal subIndex As Integer) As Long
            Return (CLng(node) << 24) Or (CLng(index) << 8) Or subIndex
        End Function
    End Class

End Namespace
