' Holds the run-time state of the heating control and derives status, alarm-contact and countdown
' values from it, mostly by combining its own fields with the active tool, system settings and
' hardware reached through clsMain.Base. Setting OperationMode or SystemRegulationMode, and
' calling the Enable/Disable members, changes the stored states and raises OperationModeChanged
' for listeners. A periodic caller is expected to drive GUISystemBeat,
' CalculateIsAlarm1ContactCondition and CalculateIsAlarm2ContactCondition. The alarm properties
' then only return the values stored by the last calculation. Boost and reduction share one
' remaining-time field and one external-activation flag, so whichever enable call came last
' decides that flag.
Option Explicit On
Option Strict Off
Imports SellatorBase

Public Class SystemState

    Public Event OperationModeChanged()
    Private m_ChangesMade As Boolean
    Private m_BoostState As eBoostState
    Private m_ReductionState As eReductionState
    ''' <summary>
    ''' Written by both EnableBoost and EnableReduction, so it reflects only the most recent of
    ''' those calls; GUISystemBeat reads it to pick the external or internal boost state.
    ''' </summary>
    Private m_BoostReductionExternalActivated As Boolean
    Private m_BoostStartTime As Date
    Private m_ReductionActivationTime As Date
    Private m_OperationMode As eOperationMode
    Private m_ActualSynchronisationStepTemp As Double
    ''' <summary>
    ''' Shared countdown for boost and reduction: GUISystemBeat writes it for both, and when both
    ''' run in one tick the reduction value, computed second, is the one left.
    ''' </summary>
    Private m_RemainingTime As TimeSpan
    Private m_DiagZoneIdx As Integer
    Private m_DiagHeatupZones As List(Of Zone)
    Private m_DiagZonesSortedByCurrent As List(Of Zone)

#Region "ZoneDiagnostic"

    Public Property ContractorOverwrite() As Boolean
        Get
            Return m_ContractorOverwrite
        End Get
        Set(ByVal value As Boolean)
            m_ContractorOverwrite = value
        End Set
    End Property

    Public Property DiagZonesSortedByCurrent() As List(Of Zone)
        Get
            If m_DiagZonesSortedByCurrent Is Nothing Then m_DiagZonesSortedByCurrent = New List(Of Zone)
            Return m_DiagZonesSortedByCurrent
        End Get
        Set(ByVal value As List(Of Zone))
            m_DiagZonesSortedByCurrent = value
        End Set
    End Property

    Public Property DiagHeatupZones() As List(Of Zone)
        Get
            If m_DiagHeatupZones Is Nothing Then m_DiagHeatupZones = New List(Of Zone)
            Return m_DiagHeatupZones
        End Get
        Set(ByVal value As List(Of Zone))
            m_DiagHeatupZones = value
        End Set
    End Property

    Public Property DiagZoneIdx() As Integer
        Get
            Return m_DiagZoneIdx
        End Get
        Set(ByVal value As Integer)
            m_DiagZoneIdx = value
        End Set
    End Property

    Public Property ActualSynchronisationStepTemp() As Double
        Get
            Return m_ActualSynchronisationStepTemp
        End Get
        Set(ByVal value As Double)
            m_ActualSynchronisationStepTemp = value
        End Set
    End Property

#End Region

    Public ReadOnly Property StartupRemainingTimeString() As String
        Get
            ' Outside StartUpInProcess there is no countdown to show, so the text is empty.
            If m_SystemRunMode <> eSystemRegulationMode.StartUpInProcess Then Return ""
            ' Remaining seconds are StartupTimeSeconds minus the seconds since m_StartupStartTime;
            ' TimeSpan.ToString gives "hh:mm:ss" and Substring(3) keeps "mm:ss", e.g. 90 s left
            ' gives "00:01:30" and then "01:30".
            Return TimeSpan.FromSeconds(clsMain.Base.Tools.ActiveTool.StartupTimeSeconds - Math.Abs(DateDiff(DateInterval.Second, m_StartupStartTime, Now))).ToString.Substring(3)
        End Get
    End Property

    Private m_SwitchOffActivationTime As Date
    Private m_SwitchOffRemainingTime As TimeSpan
    Private m_AutoSwitchOffActivated As Boolean
    Private m_SystemRunMode As eSystemRegulationMode
    Private m_SystemDiagMode As eSystemDiagMode
    Private m_StartupStartTime As Date

    Private m_isAlarm1ContactCondition As Boolean
    Private m_isAlarm2ContactCondition As Boolean
    Private m_TempBandReachedOneTime As Boolean
    Private m_ContractorOverwrite As Boolean

    Public Property SystemDiagMode() As eSystemDiagMode
        Get
            Return m_SystemDiagMode
        End Get
        Set(ByVal value As eSystemDiagMode)
            m_SystemDiagMode = value
        End Set
    End Property

    Public Property SystemRegulationMode() As eSystemRegulationMode
        Get
            Return m_SystemRunMode
        End Get
        Set(ByVal value As eSystemRegulationMode)
            ' Stamps the start time only on the transition into StartUpInProcess, so setting the
            ' same mode again does not restart the startup countdown.
            If m_SystemRunMode <> eSystemRegulationMode.StartUpInProcess And value = eSystemRegulationMode.StartUpInProcess Then
                m_StartupStartTime = Now
            End If
            ' Entering Regulating restarts the SGM ready wait measured by
            ' isSGMReadyTimeOverstepped; as with the startup stamp, this happens only on a real
            ' change of mode.
            If m_SystemRunMode <> eSystemRegulationMode.Regulating And value = eSystemRegulationMode.Regulating Then
                m_LastSGMReadyTime = Now
            End If
            m_SystemRunMode = value
        End Set
    End Property

    Public ReadOnly Property isAdaptionInProcess() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isAdaptionInProcess
        End Get
    End Property

    Public ReadOnly Property isHeatThroughInProcess() As Boolean
        Get
            ' Heat-through counts as running in its own two modes, and also during heatup or after
            ' heatup when the tool has a non-zero heat-through time configured.
            Return (m_SystemRunMode = eSystemRegulationMode.HeatThroughInProcess Or m_SystemRunMode = eSystemRegulationMode.HeatThroughStart Or
                    (m_SystemRunMode = eSystemRegulationMode.HeatupFinishedOrDisabled And clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds <> 0) Or
                    (m_SystemRunMode = eSystemRegulationMode.HeatupInProcess And clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds <> 0))
        End Get
    End Property

    Public ReadOnly Property isHeatThroughWaitingTimeElapse() As Boolean
        Get
            If m_SystemRunMode = eSystemRegulationMode.HeatThroughInProcess Then
                ' Elapsed seconds are taken as an absolute value, e.g. a start 100 s ago against a
                ' 90 s heat-through time gives True; a configured time of 0 always counts as
                ' elapsed.
                If Math.Abs(CInt(DateDiff(DateInterval.Second, Now, clsMain.Base.Tools.ActiveTool.HeatThroughStartTime))) >= clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds Or clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds = 0 Then Return True
                Return False
            ElseIf m_SystemRunMode = eSystemRegulationMode.HeatThroughStart Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property isStartupWaitingTimeElapse() As Boolean
        Get
            ' Any mode other than StartUpInProcess counts as elapsed, so callers can test this
            ' without checking the mode first.
            If m_SystemRunMode <> eSystemRegulationMode.StartUpInProcess Then Return True
            If (Math.Abs(DateDiff(DateInterval.Second, m_StartupStartTime, Now)) < clsMain.Base.Tools.ActiveTool.StartupTimeSeconds) Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property isStartupInProcess() As Boolean
        Get
            Return m_SystemRunMode = eSystemRegulationMode.StartUpInProcess Or m_SystemRunMode = eSystemRegulationMode.WaitingForStartupProcess
        End Get
    End Property


    ''' <summary>
    ''' HeatupInProcess gibt es auch in der Übergangszeit nach dem Start der Steuerung bis zum Beginn durch Timer oder warten auf 
    ''' Impuls des Start1 Kontaktes. Normal Peformence von hier bis zum Aufheizbeginn
    ''' dauert nur rund 200ms.  HeatupInProcessStatusBar ist im Statusbar Text gleich wie das "bis"-Symbol.
    ''' Das Heatupinprocess wird bei der Diagnose und in der Regelung benutzt.
    ''' </summary>
    Public ReadOnly Property isHeatupInProcess() As Boolean
        Get
            Return m_SystemRunMode = eSystemRegulationMode.HeatupInProcess
        End Get
    End Property


    Public ReadOnly Property isHeatupInProcessStatusBar() As Boolean
        Get
            ' Standard heatup is left out so the status bar marks heatup only for the other heatup
            ' types, while isHeatupInProcess covers all of them.
            Return m_SystemRunMode = eSystemRegulationMode.HeatupInProcess And clsMain.Base.Tools.ActiveTool.HeatupType <> Tool.eHeatupType.Standard
        End Get
    End Property

    Public Property OperationMode() As eOperationMode
        Get
            Return m_OperationMode
        End Get
        Set(ByVal value As eOperationMode)
            m_OperationMode = value
            ' Each operation mode also forces the matching regulation or diagnostic sub-mode; the
            ' run mode is written to the field directly, so the timestamps kept by the
            ' SystemRegulationMode setter are not updated here.
            Select Case m_OperationMode
                Case eOperationMode.RegulationZonesOff
                    m_BoostState = eBoostState.asDisabled
                    m_ReductionState = eReductionState.asDisabled
                    m_SystemRunMode = eSystemRegulationMode.ZonesOff
                Case eOperationMode.RegulationZonesOn
                    m_SystemRunMode = eSystemRegulationMode.ZonesSwitchedOn
                Case eOperationMode.DiagnoseStarted
                    m_SystemDiagMode = eSystemDiagMode.DiagnoseStarted
                Case eOperationMode.DiagnoseStopped
                    m_SystemDiagMode = eSystemDiagMode.DiagnoseStopped
            End Select

            ' Hardware diagnostic is touched only when the device reports it as available.
            If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
                If m_OperationMode = eOperationMode.DiagnoseStopped Then
                    clsMain.Base.Hardware.StartHardwareDiagnostic()
                Else
                    clsMain.Base.Hardware.StopHardwareDiagnostic()
                End If
            End If

            ' Any mode change clears the temperature-band flag, so isSystemReadyToLOG stays False
            ' until CalculateIsAlarm1ContactCondition again finds no alarm.
            m_TempBandReachedOneTime = False
            RaiseEvent OperationModeChanged()
        End Set
    End Property

    Public ReadOnly Property isRegulationMode() As Boolean
        Get
            Return m_OperationMode = eOperationMode.RegulationZonesOff Or
                m_OperationMode = eOperationMode.RegulationZonesOn
        End Get
    End Property

    Public ReadOnly Property isDiagnosticMode() As Boolean
        Get
            Return m_OperationMode = eOperationMode.DiagnoseStarted Or
                m_OperationMode = eOperationMode.DiagnoseStopped
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the "off"/"stopped" variant of the current mode family and disables boost and
    ''' reduction. It writes the fields directly, so neither the run mode nor the diagnostic mode
    ''' changes and no OperationModeChanged event is raised.
    ''' </summary>
    Public Sub Reset()
        If isRegulationMode Then
            m_OperationMode = eOperationMode.RegulationZonesOff
        ElseIf isDiagnosticMode Then
            m_OperationMode = eOperationMode.DiagnoseStopped
        End If
        m_BoostState = eBoostState.asDisabled
        m_ReductionState = eReductionState.asDisabled
    End Sub

    Public ReadOnly Property isBootsOrReductionExternalActivated() As Boolean
        Get
            Return m_BoostReductionExternalActivated
        End Get
    End Property

    ''' <summary>
    ''' The boost does not run yet: it waits in asWaitForBoostSetPoint until GUISystemBeat sees
    ''' every active zone at its boost temperature.
    ''' </summary>
    Public Sub EnableBoost(ByVal ExternalActivated As Boolean)
        m_BoostReductionExternalActivated = ExternalActivated
        m_TempBandReachedOneTime = False
        m_BoostState = eBoostState.asWaitForBoostSetPoint
        ' Restarting the SGM ready time here means the wait is measured again from the moment
        ' boost was requested.
        m_LastSGMReadyTime = Now
        RaiseEvent OperationModeChanged()
    End Sub

    Public Sub DisableBoost()
        m_BoostState = eBoostState.asDisabled
        ' A default TimeSpan is zero, so the shared countdown reads 00:00 after the boost ends.
        m_RemainingTime = New TimeSpan
        RaiseEvent OperationModeChanged()
    End Sub

    Public Sub EnableReduction(ByVal ExternalActivated As Boolean)
        m_BoostReductionExternalActivated = ExternalActivated
        m_ReductionActivationTime = Now
        m_TempBandReachedOneTime = False
        ' An external reduction starts a countdown in asTimerStarted that GUISystemBeat runs down;
        ' an internal one takes effect at once as asEnabledIntern.
        If ExternalActivated Then
            m_ReductionState = eReductionState.asTimerStarted
        Else
            m_ReductionState = eReductionState.asEnabledIntern
        End If
        RaiseEvent OperationModeChanged()
    End Sub

    ''' <summary>
    ''' The GUI's one-second tick of the boost, reduction and switch-off timers (times in minutes):
    ''' a boost starts once every active zone reaches its boost temperature and ends after BoostTime;
    ''' an external reduction takes effect after ReductionTime and switches the device off after
    ''' SwitchOffDelay.
    ''' </summary>
    Public Sub GUISystemBeat()
        Dim Tool As Tool = clsMain.Base.Tools.ActiveTool
        If m_BoostState = eBoostState.asWaitForBoostSetPoint Then
            Dim Reached As Boolean = True
            For Each z As Zone In Tool.Zones
                ' Inactive zones are skipped, so with no active zone at all Reached stays True and
                ' the boost starts on the first beat.
                If z.isActiv AndAlso Not z.isBoostTempReached Then Reached = False
            Next
            If Reached Then
                m_BoostStartTime = Now
                ' The boost start time is stamped here, not in EnableBoost, so BoostTime is
                ' counted from reaching the setpoint, not from the request.
                m_BoostState = If(m_BoostReductionExternalActivated, eBoostState.asEnabledExtern, eBoostState.asEnabledIntern)
                RaiseEvent OperationModeChanged()
            End If
        ElseIf BoostInProcess AndAlso Tool.BoostTimerEnabled Then
            ' Example: BoostTime 10 min and a boost started 125 s ago give 600 - 125 = 475 s,
            ' shown as "07:55"; without BoostTimerEnabled the boost runs until disabled.
            m_RemainingTime = TimeSpan.FromSeconds(Tool.BoostTime * 60 - DateDiff(DateInterval.Second, m_BoostStartTime, Now))
            If m_RemainingTime <= TimeSpan.Zero Then DisableBoost()
        End If
        If m_ReductionState = eReductionState.asTimerStarted Then
            ' Same arithmetic with ReductionTime and the time set by EnableReduction; when it
            ' reaches zero the reduction takes effect through SetReductionTimeToZero.
            m_RemainingTime = TimeSpan.FromSeconds(Tool.ReductionTime * 60 - DateDiff(DateInterval.Second, m_ReductionActivationTime, Now))
            If m_RemainingTime <= TimeSpan.Zero Then SetReductionTimeToZero()
        ElseIf m_ReductionState = eReductionState.asEnabledExternal AndAlso isSwitchOffDelayEnabled Then
            m_SwitchOffRemainingTime = TimeSpan.FromSeconds(Tool.SwitchOffDelay * 60 - DateDiff(DateInterval.Second, m_SwitchOffActivationTime, Now))
            ' The switch-off flag is latched; nothing in this class sets it back to False.
            If m_SwitchOffRemainingTime <= TimeSpan.Zero Then m_AutoSwitchOffActivated = True
        End If
    End Sub

    ''' <summary>Ends the external reduction's countdown: the reduction takes effect now.</summary>
    Public Sub SetReductionTimeToZero()
        m_RemainingTime = TimeSpan.Zero
        m_ReductionState = eReductionState.asEnabledExternal
        ' Starts the switch-off delay that GUISystemBeat counts down while the state is
        ' asEnabledExternal.
        m_SwitchOffActivationTime = Now
        RaiseEvent OperationModeChanged()
    End Sub

    Public Sub ConfirmReduction()
        ' asExternalConfirmed is not counted by ReductionInProcess and stops the switch-off
        ' countdown in GUISystemBeat, which only runs in asEnabledExternal.
        m_ReductionState = eReductionState.asExternalConfirmed
        RaiseEvent OperationModeChanged()
    End Sub

    Public Sub DisableReduction()
        ' Leaving an internal reduction while the interface monitor reports an error clears the
        ' monitor, so isInterfaceMonitoringError returns False until NewInterfaceConnection is
        ' called again.
        If (m_ReductionState = eReductionState.asEnabledIntern And isInterfaceMonitoringError) Then
            ResetInterfaceConnection()
        End If
        m_ReductionState = eReductionState.asDisabled
        m_RemainingTime = New TimeSpan
        ' Restarts the SGM ready wait from the end of the reduction, matching the refresh done in
        ' isSGMReadyTimeInProcess while the reduction lasted.
        m_LastSGMReadyTime = Now
        RaiseEvent OperationModeChanged()
    End Sub

    Public ReadOnly Property BoostState() As eBoostState
        Get
            Return m_BoostState
        End Get
    End Property

    Public ReadOnly Property ReductionState() As eReductionState
        Get
            Return m_ReductionState
        End Get
    End Property

    Public ReadOnly Property BoostInProcess() As Boolean
        Get
            ' asWaitForBoostSetPoint does not count as running, so the boost timer and the boost
            ' alarm-1 exit only apply once the setpoint was reached.
            Return (m_BoostState = eBoostState.asEnabledExtern Or m_BoostState = eBoostState.asEnabledIntern)
        End Get
    End Property

    Public ReadOnly Property RemainingReductionTimeText() As String
        Get
            If m_ReductionState <> eReductionState.asTimerStarted Then Return ""
            Return m_RemainingTime.ToString.Substring(3)
        End Get
    End Property

    Public ReadOnly Property RemainingBoostTimeText() As String
        Get
            If Not clsMain.Base.Tools.ActiveTool.BoostTimerEnabled Then Return ""
            If (m_BoostState = eBoostState.asEnabledExtern Or m_BoostState = eBoostState.asEnabledIntern) Then
                Return m_RemainingTime.ToString.Substring(3)
            Else
                ' Before the boost runs, the configured full BoostTime is shown, e.g. 15 min gives
                ' "00:15:00" and then "15:00".
                Dim ts As New TimeSpan(0, clsMain.Base.Tools.ActiveTool.BoostTime, 0)
                Return ts.ToString.Substring(3)
            End If
        End Get
    End Property

    Public ReadOnly Property RemainingSwichoffTimeText() As String
        Get
            If Not clsMain.Base.Tools.ActiveTool.isSwitchOffDelayEnabled Or m_ReductionState <> eReductionState.asEnabledExternal Then Return ""
            Return m_SwitchOffRemainingTime.ToString.Substring(3)
        End Get
    End Property

    Public ReadOnly Property ReductionInProcess() As Boolean
        Get
            Return (m_ReductionState = eReductionState.asEnabledExternal Or m_ReductionState = eReductionState.asEnabledIntern)
        End Get
    End Property

    Public ReadOnly Property isAutoSwitchOffActivated() As Boolean
        Get
            Return (m_AutoSwitchOffActivated)
        End Get
    End Property

    Public ReadOnly Property isSwitchOffDelayEnabled() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isSwitchOffDelayEnabled
        End Get
    End Property

    Public ReadOnly Property isLeakDetected() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isLeakDetected
        End Get
    End Property

    Public ReadOnly Property isLeakDetectedAndAcknowledged() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isLeakDetectedAndAcknowledged
        End Get
    End Property

    Public ReadOnly Property isAlarmMessageCondition() As Boolean
        Get
            ' Uses the alarm-1 value stored by the last CalculateIsAlarm1ContactCondition; any
            ' boost state other than disabled, including waiting for the setpoint, also raises the
            ' message, and a watchdog error counts unless the settings say to ignore it.
            Return isAlarm1ContactCondition Or isLeakDetected Or Not BoostState = eBoostState.asDisabled Or (isWatchDogError And Not clsMain.Base.SystemSettings.IgnoreWatchDogError)
        End Get
    End Property

    Public ReadOnly Property isTRIACError() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isTRIACError
        End Get
    End Property

    Public ReadOnly Property isWatchDogError() As Boolean
        Get
            Return clsMain.Base.Tools.ActiveTool.isWatchDogError
        End Get
    End Property

#Region "Diagnose"

    ''' <summary>
    ''' Anhand der Status, kann entschieden werden, ob die "Diagnose starten" Taste enabled wird.
    ''' </summary>
    Public ReadOnly Property isDiagStartPossible() As Boolean
        Get
            ' Stays False when no zone is active, so the start button needs at least one active
            ' zone, and every active zone must be in one of the two no-error diagnostic states.
            isDiagStartPossible = False
            Dim atLeastOneZoneIsActiv As Boolean = False
            For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                If z.isActiv Then
                    atLeastOneZoneIsActiv = True
                    Select Case z.Diagnostic.Status
                        Case eZoneDiagStatus.zdePart1NoError, eZoneDiagStatus.zdePart2NoError
                        Case Else
                            Return False
                    End Select
                End If
            Next z
            If atLeastOneZoneIsActiv Then Return True
        End Get
    End Property

    ''' <summary>
    ''' Wird benötigt um zu entscheiden, ob der Diagnose-Stopp-Button aktiviert werden soll.
    ''' </summary>
    Public ReadOnly Property isDiagAlarmCondition() As Boolean
        Get
            ' True as soon as any active zone has a diagnostic status other than the two no-error
            ' states; inactive zones never count.
            isDiagAlarmCondition = False
            For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                If z.isActiv Then
                    Select Case z.Diagnostic.Status
                        Case eZoneDiagStatus.zdePart1NoError, eZoneDiagStatus.zdePart2NoError
                        Case Else
                            Return True
                    End Select
                End If
            Next z
        End Get
    End Property

#End Region

#Region "Rohr KV & HP"

    Public ReadOnly Property isSystemReadyToLOG() As Boolean
        Get
            isSystemReadyToLOG = False
            ' Logging is allowed only with zones on and once the temperature band was reached
            ' since the last mode change, boost or reduction start.
            If OperationMode = eOperationMode.RegulationZonesOn Then
                isSystemReadyToLOG = m_TempBandReachedOneTime
            End If
        End Get
    End Property

    Public ReadOnly Property isAlarm2ContactCondition() As Boolean
        Get
            Return m_isAlarm2ContactCondition
        End Get
    End Property

    Public Sub CalculateIsAlarm2ContactCondition()
        ' Each setting computes the contact in its own way; a setting value not listed here leaves
        ' the previous stored result unchanged.
        Select Case clsMain.Base.SystemSettings.AlarmContactTwoUse
            Case eAlarmContactTwoUse.MonitorZones
                Dim isAlarmContactCondition As Boolean = False
                For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                    ' Only active monitoring zones set to Alarm2 with a temperature warning close
                    ' the contact; the first match ends the scan.
                    If z.isActiv AndAlso z.ZoneTyp = eZoneTyp.ztMonitoring AndAlso
                       z.MonitoringZoneAlarmAction = eMonitoringZoneAlarmAction.Alarm2 AndAlso
                       z.isTempWarning Then
                        isAlarmContactCondition = True
                        Exit For
                    End If
                Next z
                m_isAlarm2ContactCondition = isAlarmContactCondition
            Case eAlarmContactTwoUse.Absenkung
                Dim isAlarmContactCondition As Boolean = False
                ' During a reduction the contact is set, but any active regulation zone with a
                ' temperature warning clears it again.
                If ReductionInProcess Then
                    isAlarmContactCondition = True
                    For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                        If z.isActiv AndAlso z.ZoneTyp = eZoneTyp.ztRegulation AndAlso
                           z.isTempWarning Then
                            isAlarmContactCondition = False
                            Exit For
                        End If
                    Next z
                End If
                m_isAlarm2ContactCondition = isAlarmContactCondition
            Case eAlarmContactTwoUse.Leckage
                m_isAlarm2ContactCondition = isLeakDetected
            Case eAlarmContactTwoUse.AlarmSignal
                Dim isAlarmContactCondition As Boolean = False
                ' Zone warnings count only with zones on and after the tool has reached its alarm
                ' band once, so the heat-up phase does not trigger the contact.
                If OperationMode = eOperationMode.RegulationZonesOn AndAlso clsMain.Base.Tools.ActiveTool.hasReachedAlarmBandOneTime() Then
                    For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                        If z.isActiv Then
                            If z.isCurrentWarning Then
                                isAlarmContactCondition = True
                                Exit For
                            ElseIf z.isTempWarning Then
                                isAlarmContactCondition = True
                                Exit For
                            End If
                        End If
                    Next z
                End If
                ' A detected leak sets the contact regardless of the zone scan when
                ' AlarmContactOnLeak is enabled.
                If isLeakDetected And clsMain.Base.SystemSettings.AlarmContactOnLeak = True Then
                    m_isAlarm2ContactCondition = True
                Else
                    m_isAlarm2ContactCondition = isAlarmContactCondition
                End If
            Case eAlarmContactTwoUse.BoostAlarm
                ' Any boost state except disabled, including waiting for the setpoint, sets the
                ' contact; otherwise an active zone with a good sensor that is still cooling after
                ' a boost keeps it set.
                If Not BoostState = eBoostState.asDisabled Then
                    m_isAlarm2ContactCondition = True
                Else
                    Dim isAlarmContactCondition As Boolean = False
                    For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                        If z.isActiv AndAlso z.SensorState = eSensorState.seNoError AndAlso z.isBoostCoolingPending Then
                            isAlarmContactCondition = True
                            Exit For
                        End If
                    Next z
                    m_isAlarm2ContactCondition = isAlarmContactCondition
                End If
        End Select
    End Sub

    Public ReadOnly Property isAlarm1ContactCondition() As Boolean
        Get
            Return m_isAlarm1ContactCondition
        End Get
    End Property

    Private m_LastSGMReadyTime As Date
    Public Property LastSGMReadyTime As Date
        Get
            Return m_LastSGMReadyTime
        End Get
        Set(value As Date)
            m_LastSGMReadyTime = value
        End Set
    End Property

    Public ReadOnly Property isSGMReadyTimeOverstepped() As Boolean
        Get
            'wenn keine Zeit definiert ist dann muss die Sache abgeschalten werden
            If Not clsMain.Base.Tools.ActiveTool.SGMReadyWaitTimeDefined Then Return False
            ' Example: a last ready time T and SGMReadyTime 30 give True from just after T + 30
            ' min.
            Return (DateTime.Compare(Date.Now, m_LastSGMReadyTime.AddMinutes(clsMain.Base.Tools.ActiveTool.SGMReadyTime)) > 0)
        End Get
    End Property

    ''' <summary>
    ''' This getter has side effects: while boost, reduction or the ExternalReserve input is active
    ''' it moves m_LastSGMReadyTime to now, so the wait restarts from the moment these end. The
    ''' order of checks therefore matters.
    ''' </summary>
    Public ReadOnly Property isSGMReadyTimeInProcess() As Boolean
        Get

            'wenn keine Zeit definiert ist dann muss die Sache abgeschalten werden
            If Not clsMain.Base.Tools.ActiveTool.SGMReadyWaitTimeDefined Then
                'wird immer wieder aktualisiert
                m_LastSGMReadyTime = Now
                Return False
            End If

            'wenn eine Absenkung statt findet, dann wird m_LastSGMReadyTime = Now gesetzt, 
            'damit beim Ende der Absenkung die Zeit neu zählt von diesem Zeitpunkt aus
            If ReductionState <> SellatorBase.eReductionState.asDisabled Then
                m_LastSGMReadyTime = Now
                Return False
            End If

            'wenn eine Boost Programm statt findet, dann wird m_LastSGMReadyTime = Now gesetzt, 
            'damit am Ende des Boost Programms
            'die Zeit neu zählt von dem Zeitpunkt aus
            If BoostState <> eBoostState.asDisabled Then
                m_LastSGMReadyTime = Now
                Return False
            End If

            'der Eingang für die Sperrzeit SGM muss aktiv sein
            If clsMain.Base.Hardware.CheckInputContact(Device.eInputContact.ExternalReserve, False) Then
                m_LastSGMReadyTime = Now
                Return False
            End If

            'Die Regelung muss aktiv sein
            If Not SystemRegulationMode = eSystemRegulationMode.Regulating Then Return False

            ' True only while regulating, with a wait time defined, and before the wait time has
            ' run out.
            Return Not isSGMReadyTimeOverstepped
        End Get
    End Property

    Public Sub CalculateIsAlarm1ContactCondition()
        Dim isAlarmContactCondition As Boolean = False

        ' The checks run in a fixed order and each early exit also skips the update of
        ' m_TempBandReachedOneTime further down, e.g. with zones off the contact is set, and
        ' during a running boost it is cleared before the reduction or startup checks are reached.
        If OperationMode <> eOperationMode.RegulationZonesOn Then
            m_isAlarm1ContactCondition = True
            Exit Sub
        End If

        'boost in process
        If BoostInProcess Then
            m_isAlarm1ContactCondition = False
            Exit Sub
        End If

        If ReductionInProcess Then
            m_isAlarm1ContactCondition = True
            Exit Sub
        End If

        'Adaption, Startup 
        If clsMain.Base.Tools.ActiveTool.isAdaptionInProcess Or isStartupInProcess Then
            m_isAlarm1ContactCondition = True
            Exit Sub
        End If

        'Leakdetected 
        If isLeakDetected And clsMain.Base.SystemSettings.AlarmContactOnLeak = True Then
            m_isAlarm1ContactCondition = True
            Exit Sub
        End If

        'Heatup in Process
        If isHeatThroughInProcess Then
            m_isAlarm1ContactCondition = True
            Exit Sub
        End If

        If clsMain.Base.Tools.ActiveTool IsNot Nothing Then
            For Each Zone As Zone In clsMain.Base.Tools.ActiveTool.Zones
                ' Inactive zones never affect the contact; the first zone that sets the condition
                ' ends the scan.
                If Zone.isActiv Then
                    If Zone.SensorState = eSensorState.seNoError Then
                        If Zone.ZoneTyp = eZoneTyp.ztRegulation Then
                            'Schwelle 1
                            If Zone.isCurrentWarning Then
                                isAlarmContactCondition = True
                                Exit For

                            ElseIf Zone.isTempWarning Then

                                'auf boost die Alarmstatusmeldung nicht abfragen
                                'if not in boost then alarm
                                If Not Zone.isBoostCoolingPending Then
                                    isAlarmContactCondition = True
                                    Exit For
                                End If
                            End If
                        Else
                            'Monitoring-Zone
                            If Zone.MonitoringZoneAlarmAction = eMonitoringZoneAlarmAction.Alarm1 AndAlso Zone.isTempWarning Then
                                isAlarmContactCondition = True
                                Exit For
                            End If
                        End If
                    Else
                        ' With IgnoreAdjusterModeOnSensorError, a zone with a sensor error is
                        ' skipped when it has a parallel zone and alarms otherwise; without it,
                        ' the zone alarms only if it has no parallel zone and is not in manual
                        ' adjuster mode.
                        If clsMain.Base.IgnoreAdjusterModeOnSensorError Then
                            'Regelzone bzgl. Alarmkontakt ignorieren, wenn sie Sensordefekt hat und 
                            'einen Parallelzone hat
                            If Zone.hasParallelZone Then
                                Continue For
                            Else
                                isAlarmContactCondition = True
                                Exit For
                            End If
                        End If
                        'Software-Error
                        If Not Zone.hasParallelZone And Not Zone.isAdjusterModeManual Then
                            isAlarmContactCondition = True
                            Exit For
                        End If
                    End If
                End If
            Next Zone
        End If

        'run into the first this part 
        If Not m_TempBandReachedOneTime And Not isAlarmContactCondition Then
            m_TempBandReachedOneTime = True
        End If

        m_isAlarm1ContactCondition = isAlarmContactCondition

    End Sub

#End Region

#Region "Monitor Schnittstelle Online"

    ''' <summary>
    ''' Set only by NewInterfaceConnection, so no monitoring error can be reported before the first
    ''' connection or after ResetInterfaceConnection.
    ''' </summary>
    Dim m_InterfaceMonitoringInitialized As Boolean
    Dim m_LastInterfaceConnection As DateTime
    Private m_OPCUAClientCount As Integer

    Public ReadOnly Property isInterfaceMonitoringError() As Boolean
        Get

            If Not clsMain.Base.SystemSettings.MonitorInterfaceAktive Then Return False

            'can be checked if interface is avail
            If Not m_InterfaceMonitoringInitialized Then Return False

            'if not accept in two minitues
            If (DateTime.Compare(m_LastInterfaceConnection.AddMinutes(2), DateTime.Now) < 0) Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public Property OPCUAClientCount() As Integer
        Get
            Return m_OPCUAClientCount
        End Get
        Set(ByVal value As Integer)
            m_OPCUAClientCount = value
        End Set
    End Property

    ''' <summary>
    ''' Call on each interface contact; it both restarts the two-minute window and enables
    ''' monitoring.
    ''' </summary>
    Public Sub NewInterfaceConnection()
        m_LastInterfaceConnection = DateTime.Now
        m_InterfaceMonitoringInitialized = True
    End Sub

    Public Sub ResetInterfaceConnection()
        m_InterfaceMonitoringInitialized = False
    End Sub

#End Region

End Class
