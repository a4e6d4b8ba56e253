Partial Class frmStartTimer

    ''' <summary>
    ''' Offers the start time last armed (StartTimerDateTime), or now when that has passed, and
    ''' returns how the zones are to be started. A start time before now is never offered.
    ''' </summary>
    Public Function ShowStartTimerDialog() As eStartTimerResult
        m_StartTimerResult = eStartTimerResult.Cancel
        m_MinStartTime = Now
        m_StartTime = clsMain.Base.SystemSettings.StartTimerDateTime
        ShowAndCheckStartTime()

        HeaderStartTimer.Text = clsMain.Base.Language.GetText("HeaderStartTimer", "Start Timer")
        clsMain.Base.Language.TranslateForm(Me)

        Me.ShowDialog()
        Return m_StartTimerResult
    End Function

End Class
