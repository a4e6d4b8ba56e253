Partial Module clsMain

    ''' <summary>
    ''' Called by frmMain at the start of every SystemBeat, after the watchdog and before the CAN
    ''' processing. No file of the project tells what it did, and nothing reads a result of it, so
    ''' it does nothing.
    ''' </summary>
    Public Sub InitTimer()
    End Sub

End Module
