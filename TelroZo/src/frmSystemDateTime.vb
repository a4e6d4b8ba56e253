Partial Class frmSystemDateTime

    ''' <summary>
    ''' Reads the device clock (local time) into the value the dialog edits.
    ''' </summary>
    Private Sub GetSystemDateTime()
        Dim st As New SYSTEMTIME
        GetLocalTime(st)
        m_NewDateTime = New Date(st.Year, st.Month, st.Day, st.Hour, st.Minute, st.Second, st.Milliseconds)
    End Sub

    ''' <summary>
    ''' Writes the edited value to the device clock: as UTC when isUTCTime, else as local time.
    ''' </summary>
    Private Sub SetSystemDateTime(ByVal isUTCTime As Boolean)
        Dim st As New SYSTEMTIME
        With st
            .Year = CUShort(m_NewDateTime.Year)
            .Month = CUShort(m_NewDateTime.Month)
            .DayOfWeek = CUShort(m_NewDateTime.DayOfWeek)
            .Day = CUShort(m_NewDateTime.Day)
            .Hour = CUShort(m_NewDateTime.Hour)
            .Minute = CUShort(m_NewDateTime.Minute)
            .Second = CUShort(m_NewDateTime.Second)
            .Milliseconds = CUShort(m_NewDateTime.Millisecond)
        End With
        If isUTCTime Then
            SetSystemTime(st)
        Else
            SetLocalTime(st)
        End If
    End Sub

End Class
