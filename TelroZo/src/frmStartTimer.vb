''' <summary>
''' Lets the user choose a start moment, counts down to it and then closes with a result saying how
''' the program should start. The date and time buttons change m_StartTime in 1-day or 15-minute
''' steps, and ShowAndCheckStartTime keeps it at or above m_MinStartTime. The start button locks the
''' inputs and enables TimerStartup, whose ticks show the remaining time until the moment is
''' reached. Exit and direct start stay usable throughout, and each closes the form at once.
''' </summary>
Public Class frmStartTimer

    ''' <summary>
    ''' Cancel is the enum's zero value, so m_StartTimerResult reads Cancel on any close that sets
    ''' nothing else.
    ''' </summary>
    Public Enum eStartTimerResult
        Cancel
        StartNormal
        StartWithReduction
    End Enum

    Private m_StartTimerResult As eStartTimerResult
    Private m_StartTime As Date
    Private m_MinStartTime As Date
    Private m_HeaderExtensionLenght As Integer

    ''' <summary>
    ''' The clamp runs before the labels are set, so the display never shows a time below the
    ''' minimum; with a 10:00 minimum, 10:10 minus 15 minutes gives 09:55, which is raised to 10:00.
    ''' </summary>
    Private Sub ShowAndCheckStartTime()
        If m_StartTime < m_MinStartTime Then
            m_StartTime = m_MinStartTime
        End If

        labDate.Text = m_StartTime.ToString("dd.MM.yyyy")
        labTime.Text = m_StartTime.ToString("HH.mm")
    End Sub

    Private Sub frmStartTimer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        With Me
            .Left = Screen.PrimaryScreen.Bounds.Width / 2 - .Width / 2
            .Top = Screen.PrimaryScreen.Bounds.Height / 2 - .Height / 2
        End With
        With HeaderStartTimer
            .Left = 5
            .Top = 5
            .Width = Me.Width - 10
        End With
    End Sub

    Private Sub HandleMainAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDateAdd.Click, btnDateMinus.Click, btnTimeAdd.Click, btnTimeMinus.Click, btnExit.Click, btnStart.Click, btnDirectStart.Click
        ' Branches on the uppercased control Name, so renaming a button in the designer silently
        ' drops it out of its case.
        Select Case CType(sender, SellatorButton).Name.ToUpperInvariant
            Case "BTNDATEADD"
                m_StartTime = m_StartTime.AddDays(1)
                ShowAndCheckStartTime()
            Case "BTNDATEMINUS"
                m_StartTime = m_StartTime.AddDays(-1)
                ShowAndCheckStartTime()
            Case "BTNTIMEADD"
                m_StartTime = m_StartTime.AddMinutes(15)
                ShowAndCheckStartTime()
            Case "BTNTIMEMINUS"
                m_StartTime = m_StartTime.AddMinutes(-15)
                ShowAndCheckStartTime()
            Case "BTNSTART"
                ' Arms the countdown only for a future time; otherwise the click does nothing.
                ' Locking the inputs keeps m_StartTime fixed while the timer polls it.
                If m_StartTime > Now Then
                    btnDateAdd.Enabled = False
                    btnDateMinus.Enabled = False
                    btnTimeAdd.Enabled = False
                    btnTimeMinus.Enabled = False
                    btnStart.Enabled = False
                    chkStartWithReduction.Enabled = False
                    clsMain.Base.SystemSettings.StartTimerDateTime = m_StartTime
                    TimerStartup.Enabled = True
                End If
            Case "BTNEXIT"
                TimerStartup.Enabled = False
                m_StartTimerResult = eStartTimerResult.Cancel
                Me.Close()
            Case "BTNDIRECTSTART"
                TimerStartup.Enabled = False
                m_StartTimerResult = eStartTimerResult.StartNormal
                Me.Close()
        End Select
    End Sub

    Private Sub TimerStartup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStartup.Tick
        Dim diff As TimeSpan

        ' The checkbox is read only here, at the moment of starting.
        If Now >= m_StartTime Then
            TimerStartup.Enabled = False
            HeaderStartTimer.Text = clsMain.Base.Language.GetText("HeaderStartTimer", "Start Timer")
            If chkStartWithReduction.Checked Then
                m_StartTimerResult = eStartTimerResult.StartWithReduction
            Else
                m_StartTimerResult = eStartTimerResult.StartNormal
            End If
            Me.Close()
        Else
            diff = m_StartTime.Subtract(Now)
            HeaderStartTimer.Text = clsMain.Base.Language.GetText("HeaderStartTimer", "Start Timer") & " - "
            ' Picks the coarsest nonzero unit: 1 day 2 h 5 min left shows "1.2:05 Day/Hrs/Min",
            ' and 45 min 7 s shows "45:07 Min/Sec".
            If diff.Days > 0 Then
                With HeaderStartTimer
                    .Text &= diff.Days.ToString & "." & diff.Hours.ToString & ":" & diff.Minutes.ToString("00") & " Day/Hrs/Min"
                End With
            Else
                If diff.Hours > 0 Then
                    With HeaderStartTimer
                        .Text &= diff.Hours.ToString & ":" & diff.Minutes.ToString("00") & " Hrs/min"
                    End With
                Else
                    With HeaderStartTimer
                        .Text &= diff.Minutes.ToString("00") & ":" & diff.Seconds.ToString("00") & " Min/Sec"
                    End With
                End If
            End If
        End If
    End Sub

End Class
