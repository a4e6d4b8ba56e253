''' <summary>
''' Draws a status bar with a red or blue background image, the active tool's name at the left and a
''' status text aligned to the right edge. OnPaint picks one of three paths: a placeholder while no
''' main base object exists, the normal regulation modes, or the diagnostic modes. Each path builds
''' its text again on every paint from the system state and from texts looked up by key in the
''' language object. Besides the bar size no state is kept, so after the state changes callers use
''' UpdateStatusBar to have the new text drawn.
''' </summary>
Public Class SellatorStatusbar
    Inherits Control

    ''' <summary>
    ''' Enforced on every paint, so a size set by the designer or by layout is reset to the screen's
    ''' width and the 35 px of the background image the next time the bar is drawn.
    ''' </summary>
    Private m_BarSize As New Size(clsMain.GlobalSize.Width, 35)

    Public Sub UpdateStatusBar()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Background erase is skipped; each drawing path paints a full background image before its
    ''' text.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'so habe ich ein flacker frei bild
        'do not paint background
        'minnimize flicker
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim strText As String
        Dim fontText As Font
        Dim sizeText As SizeF
        Dim xpos As Integer

        If Me.Size.Height <> m_BarSize.Height Or Me.Size.Width <> m_BarSize.Width Then
            Me.Size = m_BarSize
        End If

        ' In the designer the bar is only resized and nothing is drawn.
        If Me.Site IsNot Nothing Then
            If Me.Site.DesignMode Then
                Exit Sub
            End If
        End If

        ' Without a base object, the blue background and a fixed "Design-Mode" text at the right
        ' are drawn.
        If clsMain.Base Is Nothing Then
            'Hintergrundbild zeichnen
            e.Graphics.DrawImage(My.Resources.StatusBlue, 0, 0)


            'DiagnosticMode - TOOLNAME
            sizeText = New SizeF()
            fontText = New Font("Arial", 16, FontStyle.Bold)

            strText = ""
            xpos = 0

            'Toolname:
            sizeText = e.Graphics.MeasureString(strText, fontText)
            strText = "Design-Mode"
            xpos = m_BarSize.Width - 10 - sizeText.Width
            e.Graphics.DrawString(strText, fontText, Brushes.Black, xpos, 7)
            fontText.Dispose()
            MyBase.OnPaint(e)
        Else

            ' Only these four operation modes draw anything. Any other mode leaves this paint
            ' without drawing.
            Select Case clsMain.Base.SystemState.OperationMode
                Case eOperationMode.RegulationZonesOff, eOperationMode.RegulationZonesOn
                    'Normale Anzeige
                    OnPaintNormalMode(e)

                Case eOperationMode.DiagnoseStopped, eOperationMode.DiagnoseStarted
                    'Anzeige wenn im Diagmode AL eine Störung aufgetreten ist (Entscheidung 23.8.2011)
                    OnPaintDiagnosticMode(e)

            End Select
        End If


    End Sub

    Private Sub OnPaintDiagnosticMode(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim strText As String
        Dim fontText As Font
        Dim sizeText As SizeF
        Dim xpos As Integer
        Dim img As Image = Nothing

        ' The background is red when a TRIAC error or a diagnostic alarm is present, and blue
        ' otherwise. Or evaluates both conditions.
        If clsMain.Base.SystemState.isTRIACError = True Or clsMain.Base.SystemState.isDiagAlarmCondition = True Then
            img = My.Resources.StatusRed
        Else
            img = My.Resources.StatusBlue
        End If

        'Hintergrundbild zeichnen
        e.Graphics.DrawImage(img, 0, 0)

        'DiagnosticMode - TOOLNAME
        sizeText = New SizeF()
        fontText = New Font("Arial", 16, FontStyle.Bold)

        strText = ""
        xpos = 0

        'Toolname:
        If Not clsMain.Base.Tools.ActiveTool Is Nothing Then
            e.Graphics.DrawString(clsMain.Base.Tools.ActiveTool.StatusName, fontText, Brushes.Black, 10, 7)
        End If


        ' A TRIAC error replaces the whole status with the diagnostic, alarm and "TRIAC" texts
        ' joined by " - ".
        If clsMain.Base.SystemState.isTRIACError Then
            strText = strText & clsMain.Base.Language.GetText("StatusTextDiagnostic", "Diagnose") & " - " & clsMain.Base.Language.GetText("StatusTextAlarm", "Alarm") & " - " & "TRIAC"

        Else
            strText = clsMain.Base.Language.GetText("StatusTextDiagnostic", "Diagnose")

            ' A running diagnosis shows the running text. A stopped one shows the tool's last
            ' diagnostic result, and any status value not listed adds nothing after the base text.
            If clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStarted Then
                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextDiagnosticRunning", "Prüfung...")

            Else
                Select Case clsMain.Base.Tools.ActiveTool.DiagnosticStatus
                    Case eToolDiagStatus.Part1OK
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusToolDiagPart1OK", "Elektrik OK")

                    Case eToolDiagStatus.Part1Failed
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusToolDiagPart1Failed", "Fehler Elektrik")

                    Case eToolDiagStatus.Part2OK
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusToolDiagPart2OK", "Zuordnung + Elektrik OK")

                    Case eToolDiagStatus.Part2Failed
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusToolDiagPart2Failed", "Fehler Zuordnung")
                End Select
            End If
        End If

        ' Right-aligns the text 10 px from the right edge. With a bar 800 px wide and text 150 px
        ' wide, xpos = 800 - 10 - 150 = 640. Text wider than the bar gives a negative xpos and is
        ' cut off at the left. The Single width is rounded when it is stored in the Integer xpos.
        sizeText = e.Graphics.MeasureString(strText, fontText)
        xpos = m_BarSize.Width - 10 - sizeText.Width
        e.Graphics.DrawString(strText, fontText, Brushes.Black, xpos, 7)
        fontText.Dispose()
        MyBase.OnPaint(e)
    End Sub

    Private Sub OnPaintNormalMode(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim strText As String
        Dim fontText As Font
        Dim sizeText As SizeF
        Dim xpos As Integer
        Dim img As Image = Nothing

        ' The background is red when an alarm message, an NVS alarm or a DMS alarm is present.
        If clsMain.Base.SystemState.isAlarmMessageCondition = True Or clsMain.isNVSAlarmCondition = True Or clsMain.isDMSAlarmCondition = True Then
            img = My.Resources.StatusRed
        Else
            img = My.Resources.StatusBlue
        End If

        'Hintergrundbild zeichnen
        e.Graphics.DrawImage(img, 0, 0)


        'NormalMode - TOOLNAME
        sizeText = New SizeF()
        fontText = New Font("Arial", 16, FontStyle.Bold)

        strText = ""
        xpos = 0

        'Toolname:
        If clsMain.Base IsNot Nothing AndAlso clsMain.Base.Tools.ActiveTool IsNot Nothing Then
            e.Graphics.DrawString(clsMain.Base.Tools.ActiveTool.StatusName, fontText, Brushes.Black, 10, 7)
        Else
            e.Graphics.DrawString("Design-Mode", fontText, Brushes.Black, 10, 7)
        End If


        'NormalMode - STATUSTEXT
        If Not clsMain.Base Is Nothing Then
            With clsMain.Base.SystemState
                Dim res As String

                ' A TRIAC error shows only the alarm text and "TRIAC". The later NVS, DMS and
                ' interface error parts are not added in this case.
                If .isTRIACError Then
                    strText = strText & clsMain.Base.Language.GetText("StatusTextAlarm", "Alarm") & " - " & "TRIAC"

                Else
                    ' This assignment starts the text anew, so the zones on or off text is always
                    ' the first part.
                    Select Case .OperationMode
                        Case eOperationMode.RegulationZonesOn
                            strText = clsMain.Base.Language.GetText("StatusTextZonesON", "Zonen an")

                        Case eOperationMode.RegulationZonesOff
                            strText = clsMain.Base.Language.GetText("StatusTextZonesOFF", "Zonen aus")
                    End Select

                    ' The watchdog marker is added to the base text with no " - " before it.
                    If .isWatchDogError Then
                        strText = strText & " (@Err)"
                    End If

                    'Falls der Relais1Kontakt auf Alarm steht -> anzeigen
                    If .isAlarm1ContactCondition = True Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextAlarm", "Alarm")
                    End If


                    ' At most one phase is added, and the first true condition wins: startup, then
                    ' heat-up, adaption, heat-through and ready time. Startup adds its remaining
                    ' time in parentheses unless that string is empty.
                    If .isStartupInProcess = True Then
                        res = .StartupRemainingTimeString
                        strText += " - " & clsMain.Base.Language.GetText("StatusTextStartup", "Anfahrschaltung") & IIf(res = "", "", " (" & res & ")")

                    ElseIf .isHeatupInProcessStatusBar Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextHeatUp", "Aufheiz.")

                    ElseIf .isAdaptionInProcess Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextAdaption", "Adaption")

                    ElseIf .isHeatThroughInProcess Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextHeatThrough", "Durchwärmung") & " " & clsMain.Base.Tools.ActiveTool.HeatThroughRemainingPeriodString

                    ElseIf .isSGMReadyTimeInProcess Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextSGMReadyTime", "Bereitschaftszeit") & " " & clsMain.Base.Tools.ActiveTool.SGMReadyTimeRemainingPeriodString
                    End If


                    '******************************************************************
                    'Anzeige Leakage, Boost, Reduktion oder External Alarm 19.4.2011
                    '******************************************************************
                    'Switch on darf nie angezeigt werden
                    If .OperationMode = eOperationMode.RegulationZonesOn Then

                        'ack Kann nur auftreten wenn das System im LeakageState (on) ist -> nur dann die Anzeige machen
                        If .isLeakDetectedAndAcknowledged = True Then
                            ' An acknowledged leak takes priority over a plain leak, so only one
                            ' leak text appears.
                            strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextLeakAcknowledged", "Leckage (Quit)")
                        ElseIf .isLeakDetected = True Then
                            strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextLeak", "Leckage")
                        End If

                        'BoostState
                        Select Case .BoostState
                            ' While waiting for the boost set point, "..." is added, together with
                            ' " (ext)" when the boost was activated from outside.
                            Case eBoostState.asWaitForBoostSetPoint
                                If .isBootsOrReductionExternalActivated Then
                                    strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextBoost", "Boost") & " (ext)" & "..."
                                Else
                                    strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextBoost", "Boost") & "..."
                                End If
                            Case eBoostState.asEnabledIntern
                                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextBoost", "Boost")
                            Case eBoostState.asEnabledExtern
                                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextBoost", "Boost") & " (ext)"
                        End Select

                        'Reduce Machine
                        Select Case .ReductionState
                            Case eReductionState.asEnabledIntern
                                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextReduction", "Absenkung")
                            Case eReductionState.asExternalConfirmed
                                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextExtAlarm", "Ext. Störung")
                            Case eReductionState.asEnabledExternal
                                ' For an external reduction with switch-off delay, "Shutdown..."
                                ' is shown once auto switch-off is activated. Before that, the
                                ' reduction text is followed by "OFF" and the remaining time.
                                If .isSwitchOffDelayEnabled = True Then
                                    'SwitchOffDelay ist früher AUS
                                    If .isAutoSwitchOffActivated = True Then
                                        strText = strText & " - " & "Shutdown..."

                                        'SwitchOffDelay ist später AUS
                                    Else
                                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextReduction", "Absenkung") & " (ext) - " & "OFF " & .RemainingSwichoffTimeText
                                    End If
                                Else
                                    'Reduktion ohne OffVerzögerung (Master wird direkt ausgeschaltet)
                                    strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextReduction", "Absenkung") & " (ext.)"
                                End If
                            Case eReductionState.asTimerStarted
                                strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextExtAcknowledge", "Ext. Störung")
                        End Select

                    End If

                    '*****************************************************************
                    'Meldung die bei einem Fehler Anzeige muss (z.B. wie in ML ~Test)
                    '*****************************************************************
                    If clsMain.isNVSAlarmCondition = True Then
                        ' These error parts come last in any non-TRIAC state. For example, zones
                        ' on with a leak, internal boost and an NVS alarm gives the zones-on,
                        ' leak, boost and NVS texts joined by " - ".
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextNVSError", "NVS ERR")
                    End If
                    If clsMain.isDMSAlarmCondition = True Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("StatusTextDMSError", "DMS ERR")
                    End If
                    If clsMain.Base.SystemState.isInterfaceMonitoringError = True Then
                        strText = strText & " - " & clsMain.Base.Language.GetText("SatusTextInterfaceError", "INTF. ERR")
                    End If
                End If
            End With
        End If

        ' Right-aligned 10 px from the right edge, in the same way as in diagnostic mode.
        sizeText = e.Graphics.MeasureString(strText, fontText)
        xpos = m_BarSize.Width - 10 - sizeText.Width
        e.Graphics.DrawString(strText, fontText, Brushes.Black, xpos, 7)
        fontText.Dispose()
        MyBase.OnPaint(e)
    End Sub
End Class
