''' <summary>
''' Drives the heating zones of a tool through a CAN device. The work runs as a periodic tick. Each
''' ProcessTool call steps the system-level diagnosis or regulation state machine, which keeps its
''' position in the shared clsMain.Base.SystemState between calls. It then reconciles every tool
''' zone with the device zone at its ZoneIndex. InitTool must be called first: until then a tick
''' does nothing, and the first tick after it only switches device zones off and sends setpoints.
''' Most device changes are request/confirm handshakes on CAN values (rsReady, write or read,
''' rsConfirmed), so a mode change can span several ticks and is simply retried each tick. Progress
''' is reported through the LogInfo and DiagFinished events.
''' </summary>
Class CANProcess
    ''' <summary>
    ''' Every per-zone exchange goes through m_Hardware.Zones(ZoneIndex), so each tool zone's
    ''' ZoneIndex has to address an existing device zone.
    ''' </summary>
    Private WithEvents m_Hardware As Device
    ''' <summary>
    ''' Nothing until InitTool is called; ProcessTool_V2 returns at once while it is Nothing.
    ''' </summary>
    Private m_Tool As Tool
    ''' <summary>
    ''' False right after InitTool; the next tick runs the one-off device initialisation instead of
    ''' the state machines and then sets it True.
    ''' </summary>
    Private m_ToolInitDone As Boolean
    ''' <summary>
    ''' Number of device zones; during tool initialisation, indices from the tool's zone count up to
    ''' this value minus one are switched off and disabled.
    ''' </summary>
    Private m_DeviceZoneCount As Integer
    ''' <summary>
    ''' Set when the heat-through wait has elapsed, so later passes through HeatupFinishedOrDisabled
    ''' go straight to Regulating; cleared again in ZonesSwitchedOn.
    ''' </summary>
    Private m_HeatThroughDone As Boolean = False
    ''' <summary>
    ''' OperationMode of the previous tick reduced to "zones on or not"; compared with the current
    ''' mode to detect the switch-on and switch-off edges for the current measurement.
    ''' </summary>
    Private m_LastStateZonesON As Boolean = False
    ''' <summary>
    ''' True from StartCurrentMeasurement until the tick on which the device reports
    ''' isCurrentMeasured; also cleared on the switch-off edge and by InitTool.
    ''' </summary>
    Private m_CurrentMeasurementStarted As Boolean = False
    ''' <summary>
    ''' Tick counter for the DiagnoseStarted wait, incremented once per tick while the counting
    ''' condition holds and reset to 0 on every tick spent in DiagnoseStopped; compared with 4 and
    ''' 20.
    ''' </summary>
    Private WaitForContractSecundes As Integer = 0
    ''' <summary>
    ''' Neue Data vorhanden
    ''' </summary>
    ''' <param name="LogMessage">Log Message</param>
    ''' <param name="Typ">Typ des Logging</param>
    ''' <remarks></remarks>
    Public Event LogInfo(ByVal LogMessage As String, ByVal Typ As SellatorBase.eLogTyp)
    ''' <summary>
    ''' Raised from the DiagnoseFinished branch directly after OperationMode is set to
    ''' DiagnoseStopped, which moves the next tick out of the diagnosis branch.
    ''' </summary>
    Public Event DiagFinished()

    ''' <summary>
    ''' Stored reduction and boost states used for edge detection in the regulation branch; when a
    ''' stored value is lsNotSet, the current state is recorded and reported as a change.
    ''' </summary>
    Private m_LastReductionState As eLastState
    Private m_LastBoostState As eLastState
    ''' <summary>
    ''' Recomputed on every tick of the regulation branch other than ZonesSwitchedOn; True only on
    ''' the tick where the state flipped or was first recorded.
    ''' </summary>
    Private m_ReductionStateChanged As Boolean
    Private m_BoostStateChanged As Boolean
    ''' <summary>
    ''' Set when the startup waiting time elapses; it stops a second startup phase and makes
    ''' isStartupProcessNessassary return False until ZonesSwitchedOn clears it.
    ''' </summary>
    Private m_StartupProcessDone As Boolean

    ''' <summary>
    ''' Tri-state memory of a boolean condition, where lsNotSet means no earlier value has been
    ''' recorded.
    ''' </summary>
    Private Enum eLastState
        lsDisabled = 0
        lsEnabled = 1
        lsNotSet = 2
    End Enum


    ''' <summary>
    ''' Stores the device and its zone count, and copies the configured sensor type into the device;
    ''' ProcessZone later passes it to MaxSensorTemp when updating each zone's actual temperature.
    ''' </summary>
    Friend Sub New(ByVal Hardware As Device, ByVal DeviceZoneCount As Integer)
        m_Hardware = Hardware
        m_DeviceZoneCount = DeviceZoneCount
        m_Hardware.SensorType = clsMain.Base.SystemSettings.SensorType
    End Sub

    ''' <summary>
    ''' Assigns the tool and re-arms both the one-off initialisation and the switch-on current
    ''' measurement. The heat-through and startup flags are not touched here; ZonesSwitchedOn resets
    ''' those.
    ''' </summary>
    Public Sub InitTool(ByVal Tool As Tool)
        m_Tool = Tool
        m_ToolInitDone = False
        m_LastStateZonesON = False
        m_CurrentMeasurementStarted = False
    End Sub

    ''' <summary>
    ''' Public tick entry point; all work is delegated to ProcessTool_V2.
    ''' </summary>
    Public Sub ProcessTool()
        ProcessTool_V2()
    End Sub

    ''' <summary>
    ''' Returns True only when three things hold: the tool has startup enabled, every active,
    ''' non-monitoring zone outside adjuster mode reports isTempReadyForStartup, and the startup
    ''' phase has not completed. When no zone qualifies the loop leaves Result at True. Example:
    ''' startup enabled, zones A (ready) and B (not ready) both active and regulated. The loop stops
    ''' at B and the result is False.
    ''' </summary>
    Public Function isStartupProcessNessassary() As Boolean

        Dim Result As Boolean = True
        'check for InitDataHeatThrough
        If m_Tool.isStartupEnabled Then
            Dim allFinished As Boolean = True
            For Each CurrentZone As Zone In m_Tool.Zones
                ' Adjuster-summary and monitoring zones are left out of the check; the first
                ' qualifying zone that is not ready ends the loop.
                If CurrentZone.isActiv And Not CurrentZone.isAdjusterModeSummary And Not (CurrentZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                    If Not CurrentZone.isTempReadyForStartup Then
                        Result = False
                        Exit For
                    End If
                End If
            Next CurrentZone
        Else
            Result = False
        End If
        ' m_StartupProcessDone overrides the zone check, so after the startup wait has elapsed
        ' this returns False until the next ZonesSwitchedOn.
        Return Result And Not m_StartupProcessDone
    End Function

    ''' <summary>
    ''' One tick runs in this order: optional switch-on current measurement, a system beat, then
    ''' either the one-off tool initialisation or the diagnosis/regulation state machine, followed
    ''' by per-zone processing and a final beat. State changes made in one tick are acted on in the
    ''' next, except in the regulation branch, where the inner Select reads the state after the
    ''' reduction and boost reactions.
    ''' </summary>
    Private Sub ProcessTool_V2()

        If m_Tool Is Nothing Then Exit Sub

        ' Current measurement on switch-on. The branch exits before m_LastStateZonesON is updated,
        ' so the "was off, is on" test stays true on later ticks. Trace: tick 1 starts the
        ' measurement and exits. Ticks 2..n exit while isCurrentMeasured is False. On the tick it
        ' turns True the flag is cleared, the tick continues normally, and m_LastStateZonesON
        ' becomes True.
        If m_Hardware.SupportsCurrentMeasurement Then
            If Not m_LastStateZonesON And clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then
                'alle Zonen wurden angeschlatet
                If Not m_CurrentMeasurementStarted Then
                    m_Hardware.StartCurrentMeasurement()
                    m_CurrentMeasurementStarted = True
                    ' While measuring, the beat keeps zone outputs disabled, and the early exit
                    ' skips the state machines and zone processing for the whole tick.
                    m_Hardware.SystemBeat(enableAllZonesOutput:=False)
                    Exit Sub
                Else
                    If m_Hardware.isCurrentMeasured Then
                        m_CurrentMeasurementStarted = False
                    Else
                        m_Hardware.SystemBeat(enableAllZonesOutput:=False)
                        Exit Sub
                    End If
                End If
            ElseIf m_LastStateZonesON And clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff Then
                'alle Zonen wurden ausgeschalten
                m_Hardware.SetLeakCurrentBorder(387)
                ' On the switch-off edge the device gets the fixed leak current border 387, and
                ' the measurement flag is cleared so the next switch-on measures afresh.
                m_CurrentMeasurementStarted = False
            End If
        End If

        ' Recorded for edge detection on the next tick; it is reached only when no measurement is
        ' pending.
        m_LastStateZonesON = clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn

        ' Outputs are enabled in regulation and also while diagnosis is started, so the zone under
        ' test can heat. The closing beat of the tick enables outputs only for RegulationZonesOn.
        m_Hardware.SystemBeat(enableAllZonesOutput:=clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Or _
                              clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStarted)
        ' First tick after InitTool. Each tool zone's device zone is switched Off and sent the
        ' zone's effective setpoint. Neither state machine nor ProcessZone runs on this tick.
        If Not m_ToolInitDone Then
            'Tool ist geladen worden
            'Set all deactive Zones to deactiv
            For Each CurrentZone As Zone In m_Tool.Zones

                'Init RateLevelBorder and TempSetPoint and TempAlarmBorder
                With CurrentZone
                    m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off
                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtTempSetpoint).SendWriteRequest(.TempSetPointEffectiv)

                End With

            Next CurrentZone

            ' Device zones past the tool's zone count are switched off and disabled. Example: a
            ' 6-zone tool on an 8-zone device disables indices 6 and 7. If the tool has as many
            ' zones as the device or more, the loop runs zero times.
            For i = m_Tool.Zones.Count To m_DeviceZoneCount - 1
                m_Hardware.Zones(i).OperationMode = DeviceZone.eOperationMode.Off
                m_Hardware.Zones(i).IsEnabled = False
            Next i


            ' The init flag is set only after this beat, so the state machines start on the next
            ' call.
            m_Hardware.SystemBeat(enableAllZonesOutput:=clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn)
            m_ToolInitDone = True

        Else

            ' All state lives in the shared SystemState. OperationMode selects diagnosis or
            ' regulation, and SystemDiagMode and SystemRegulationMode hold the position inside
            ' each machine across ticks.
            With clsMain.Base.SystemState

                Select Case .OperationMode
                    Case SellatorBase.eOperationMode.DiagnoseStarted

                        Select Case .SystemDiagMode
                            ' While diagnosis has not started, the counter is held at 0, so the
                            ' DiagnoseStarted wait counts from the last tick spent here.
                            Case SellatorBase.eSystemDiagMode.DiagnoseStopped
                                'auf Start vom TransportDiag warten
                                WaitForContractSecundes = 0
                            ' The counter advances only when the device has no hardware diagnostic
                            ' or that diagnostic is in NormalModeRunning; otherwise this state
                            ' waits without counting.
                            Case SellatorBase.eSystemDiagMode.DiagnoseStarted
                                'auf das kontaktieren der FingerHaende warten
                                'die RawCurrent wird in der AD Routine angefahren und kontinuierlich überwacht
                                If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.NotAvailable OrElse _
                                   clsMain.Base.Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.NormalModeRunning Then
                                    'nur die eingebaute Hardware Diag unterstützen dieses Feature
                                    'wenn die Hardware Diag fertig ist, diese beachten
                                    WaitForContractSecundes += 1
                                    ' allFeedBack turns False as soon as any active zone reports a
                                    ' CurrentActualValue of exactly 0.
                                    Dim allFeedBack As Boolean = True
                                    For Each CurrentZone As Zone In m_Tool.Zones
                                        With CurrentZone
                                            If .isActiv And .CurrentActualValue = 0 Then
                                                allFeedBack = False
                                                Exit For
                                            End If
                                        End With
                                    Next CurrentZone
                                    ' If every active zone shows current, the per-zone diagnosis
                                    ' starts on the 5th counted tick (counter > 4). Without full
                                    ' feedback it still starts on the 21st (counter > 20), so a
                                    ' zone without current cannot hold the diagnosis back.
                                    If (allFeedBack And WaitForContractSecundes > 4) Or
                                        ((Not allFeedBack) And WaitForContractSecundes > 20) Then

                                        'alle Zonen die am Tool angeschlossen sind machen Feedback
                                        'NoSensor Zone ist bereits auf not active
                                        .DiagZoneIdx = 0
                                        ' Resets the shared diagnosis state: the index into the
                                        ' sorted list, the record of zones already seen heating,
                                        ' and each zone's step, where step 0 means not yet
                                        ' started.
                                        .DiagHeatupZones = Nothing
                                        For Each CurrentZone As Zone In m_Tool.Zones

                                            'wechsle in die Diagnostic Steuerung
                                            'starte die Diagnostic - WaitForHeatUp
                                            CurrentZone.Diagnostic.ActualStep = 0
                                        Next CurrentZone

                                        'Sortierliste der auszuführenden Zonen Diag erstellen
                                        .DiagZonesSortedByCurrent = Nothing
                                        ' Only active zones are queued. Sort uses the Zone type's
                                        ' own comparison, and the resulting order is the order in
                                        ' which zones are tested, one at a time.
                                        For Each CurrentZone As Zone In m_Tool.Zones
                                            If CurrentZone.isActiv Then
                                                .DiagZonesSortedByCurrent.Add(CurrentZone)
                                            End If
                                        Next

                                        'Liste Sortieren
                                        .DiagZonesSortedByCurrent.Sort()

                                        ' From the next tick on, ProcessZone drives only the zone
                                        ' at DiagZoneIdx in adjuster mode and keeps every other
                                        ' active zone Off.
                                        .SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseInProccess
                                    End If
                                End If

                            ' One zone is examined per pass. It alone is heated, and other zones
                            ' whose temperature tendency rises are attributed to it. Step 0 starts
                            ' the test, step 1 records compare temperatures, and later steps
                            ' evaluate the tendencies.
                            Case SellatorBase.eSystemDiagMode.DiagnoseInProccess
                                'die Zonen wie sie im Array 
                                'SystemState.DiagZonesSortedByCurrent
                                'sortiert sind einzeln durchlaufen und bewerten
                                Dim CurrentZone As Zone = .DiagZonesSortedByCurrent(.DiagZoneIdx)

                                ' DateDiff(Second, Now, start) is negative for a start time in the
                                ' past, hence Math.Abs. A step counts as finished once that many
                                ' seconds reach StepDuration.
                                If CurrentZone.Diagnostic.ActualStep > 0 Then
                                    'Zone Diagnostic ist gestartet
                                    If Math.Abs(DateDiff(DateInterval.Second, Now, CurrentZone.Diagnostic.ActualStepStartTime)) >= CurrentZone.Diagnostic.StepDuration Then
                                        'Step fertig
                                        If CurrentZone.Diagnostic.ActualStep = 1 Then
                                            'erster Step wert kann aufgezeichnet werden
                                            For Each Zone As Zone In m_Tool.Zones
                                                ' After step 1 every tool zone saves its compare
                                                ' temperature, and the zone moves to step 2 without
                                                ' any evaluation on this pass.
                                                Zone.SaveDiagCompareTempValue()
                                            Next
                                            CurrentZone.Diagnostic.ActualStep += 1
                                        Else
                                            'war irgendeine heizung noch aktiv
                                            Dim ActiveZones As New List(Of Zone)
                                            ' Candidates are active, non-parallel zones whose
                                            ' DiagTempTendency is Up and that have not already
                                            ' been attributed to an earlier tested zone through
                                            ' DiagHeatupZones.
                                            For Each Zone As Zone In m_Tool.Zones
                                                If Zone.isActiv And Not Zone.hasParallelZone AndAlso _
                                                    Zone.DiagTempTendency = SellatorBase.eTempTendecy.Up _
                                                    AndAlso Not .DiagHeatupZones.Contains(Zone) Then
                                                    ActiveZones.Add(Zone)
                                                End If
                                            Next
                                            ' The outcome depends on how many zones heat. None on
                                            ' the last step gives zde21. None with steps left
                                            ' advances one step. Exactly the tested zone gives
                                            ' zdePart2NoError. Exactly one other zone gives zde22
                                            ' and is recorded as CorrespondZone. Any other count
                                            ' gives zde23. Example with DiagStepsCount 3: nothing
                                            ' heats on step 2, so step 3 follows; nothing heats on
                                            ' step 3 either, so the result is zde21.
                                            If ActiveZones.Count = 0 And CurrentZone.Diagnostic.ActualStep = CurrentZone.Diagnostic.DiagStepsCount Then
                                                CurrentZone.Diagnostic.Status = SellatorBase.eZoneDiagStatus.zde21
                                            ElseIf ActiveZones.Count = 0 And CurrentZone.Diagnostic.ActualStep < CurrentZone.Diagnostic.DiagStepsCount Then
                                                CurrentZone.Diagnostic.ActualStep += 1
                                            ElseIf ActiveZones.Count = 1 And ActiveZones(0).No = CurrentZone.No Then
                                                'Zone ist Parallel und beheizt sich selbst
                                                CurrentZone.Diagnostic.Status = SellatorBase.eZoneDiagStatus.zdePart2NoError
                                            ElseIf ActiveZones.Count = 1 And Not ActiveZones(0).No = CurrentZone.No Then
                                                'fehler zone knnte angeschlossen werden

                                                CurrentZone.Diagnostic.CorrespondZone = ActiveZones(0)
                                                CurrentZone.Diagnostic.Status = SellatorBase.eZoneDiagStatus.zde22
                                            Else
                                                'es gibt mehr als eine aktive Zone
                                                CurrentZone.Diagnostic.Status = SellatorBase.eZoneDiagStatus.zde23
                                            End If
                                            'die Heizenden Zonen melden
                                            For Each activeZone In ActiveZones
                                                ' Zones seen heating are kept, so they are not
                                                ' counted again for zones tested later in the list.
                                                .DiagHeatupZones.Add(activeZone)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Zone wurde angeschwalten
                                    If CurrentZone.isActiv And Not CurrentZone.hasParallelZone Then
                                        'Dauerfeuer testen 
                                        CurrentZone.Diagnostic.ActualStep = 1
                                        'wenn noch nicht fertig, wird sie in der naechsten 
                                        'Statemachine runde bearbeitet
                                    Else
                                        'zone ist nicht mehr aktiv
                                        CurrentZone.Diagnostic.Status = SellatorBase.eZoneDiagStatus.zdePart2NoError
                                    End If
                                End If

                                ' A zone counts as finished when its status is anything other than
                                ' zdePart1NoError, so that value must be in place while a zone's
                                ' test is running. At the last index the diagnosis moves to
                                ' DiagnoseFinished instead of advancing.
                                If CurrentZone.Diagnostic.Status <> SellatorBase.eZoneDiagStatus.zdePart1NoError Then
                                    'zone fertig
                                    If .DiagZoneIdx < .DiagZonesSortedByCurrent.Count - 1 Then
                                        'aktuelle Zone ist fertig, wechsle zur naechsten Zone 
                                        .DiagZoneIdx += 1
                                    Else
                                        'sind alle bearbeitet, wechsle in die Abschlussphase
                                        .SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseFinished
                                    End If
                                End If
                            ' Setting OperationMode to DiagnoseStopped leaves the DiagnoseStarted
                            ' branch, so this block and DiagFinished run on a single tick;
                            ' SystemDiagMode stays DiagnoseFinished here.
                            Case SellatorBase.eSystemDiagMode.DiagnoseFinished

                                'Summary - generiert ersetzt durch Bestätigung
                                'wird von der SPS gemacht

                                'Systemzustand erneuern
                                .OperationMode = SellatorBase.eOperationMode.DiagnoseStopped
                                RaiseEvent DiagFinished()
                        End Select

                    ' Regulation sequence. ZonesSwitchedOn chooses the entry state. The other
                    ' states then lead through startup, adaption, heat-up and heat-through to
                    ' Regulating. Adaption can interrupt heat-up, heat-through and regulation.
                    Case SellatorBase.eOperationMode.RegulationZonesOn

                        Select Case .SystemRegulationMode

                            Case SellatorBase.eSystemRegulationMode.ZonesSwitchedOn
                                ' Each switch-on re-arms startup and heat-through and prepares a
                                ' normal setpoint heat-up.
                                m_HeatThroughDone = False
                                m_StartupProcessDone = False
                                'Heatup
                                'zonen setzten
                                m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)

                                ' The next state is chosen only once the device reports its zones
                                ' ready for normal operation. Until then this branch repeats every
                                ' tick and re-initialises the normal heat-up.
                                If m_Hardware.DiagnosticZonesReadyForNormalOperation Then
                                    ' Tools with startup reduction go directly to
                                    ' StartUpInProcess, with a heat-up target that matches the
                                    ' current reduction state. Other tools enter
                                    ' InitStartupProcess only if isStartupProcessNessassary;
                                    ' otherwise startup is skipped.
                                    If m_Tool.StartupMode = SellatorBase.eStartupMode.smStartupReduction Then
                                        'der HeatUpMode wird anhand des Reduzierungsstatus bestimmt
                                        If clsMain.Base.SystemState.ReductionInProcess Then
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmReduction)
                                        Else
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                        End If
                                        clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess
                                    ElseIf isStartupProcessNessassary() Then

                                        clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.InitStartupProcess
                                    Else
                                        .SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                    End If
                                End If

                            Case Else

                                'Wechsel des Reduzierungsstatus ermitteln
                                If m_LastReductionState = eLastState.lsNotSet Then
                                    ' IIf returns Object, so the result is converted back with
                                    ' CType.
                                    m_LastReductionState = CType(IIf(clsMain.Base.SystemState.ReductionInProcess, eLastState.lsEnabled, eLastState.lsDisabled), eLastState)
                                    m_ReductionStateChanged = True
                                ElseIf (m_LastReductionState = eLastState.lsEnabled And Not clsMain.Base.SystemState.ReductionInProcess) Or
                                    (m_LastReductionState = eLastState.lsDisabled And clsMain.Base.SystemState.ReductionInProcess) Then
                                    m_ReductionStateChanged = True
                                    m_LastReductionState = CType(IIf(clsMain.Base.SystemState.ReductionInProcess, eLastState.lsEnabled, eLastState.lsDisabled), eLastState)
                                Else
                                    m_ReductionStateChanged = False
                                End If

                                'Wechsel des Boost Status ermitteln
                                If m_LastBoostState = eLastState.lsNotSet Then
                                    m_LastBoostState = CType(IIf(Not clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled, eLastState.lsEnabled, eLastState.lsDisabled), eLastState)
                                    m_BoostStateChanged = True
                                ElseIf (m_LastBoostState = eLastState.lsEnabled And clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled) Or
                                    (m_LastBoostState = eLastState.lsDisabled And Not clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled) Then
                                    m_BoostStateChanged = True
                                    m_LastBoostState = CType(IIf(Not clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled, eLastState.lsEnabled, eLastState.lsDisabled), eLastState)
                                Else
                                    m_BoostStateChanged = False
                                End If

                                ' Reaction to reduction switching on. A startup-reduction tool
                                ' restarts StartUpInProcess at the reduction target unless startup
                                ' already ran. Any other tool heats to the startup target if
                                ' startup is still needed, otherwise to the reduction target.
                                If m_ReductionStateChanged And clsMain.Base.SystemState.ReductionInProcess Then
                                    'Reduzierung wurde eingeschaltet
                                    If m_Tool.StartupMode = SellatorBase.eStartupMode.smStartupReduction Then
                                        If Not m_StartupProcessDone Then
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmReduction)
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess
                                        Else
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                        End If
                                    ElseIf isStartupProcessNessassary() Then
                                        m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmStartup)
                                        .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupInProcess
                                    Else
                                        m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmReduction)
                                        .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupInProcess
                                    End If
                                ElseIf m_ReductionStateChanged And Not clsMain.Base.SystemState.ReductionInProcess And clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled Then
                                    'Reduzierung wurde ausgeschaltet
                                    If m_Tool.StartupMode = SellatorBase.eStartupMode.smStartupReduction Then
                                        ' Reaction to reduction switching off; it is ignored while
                                        ' boost is active. A startup-reduction tool returns to
                                        ' StartUpInProcess at the normal target if startup has not
                                        ' run, otherwise to StartupFinishedOrDisabled. Any other
                                        ' tool re-decides through InitStartupProcess.
                                        If Not m_StartupProcessDone Then
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess
                                        Else
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                        End If
                                    Else
                                        .SystemRegulationMode = SellatorBase.eSystemRegulationMode.InitStartupProcess
                                    End If
                                End If

                                ' Boost switching on while no reduction runs goes straight to
                                ' Regulating with a normal setpoint heat-up, bypassing the startup
                                ' and heat-up states.
                                If Not clsMain.Base.SystemState.ReductionInProcess AndAlso (m_BoostStateChanged And Not clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled) Then
                                    'Boost wurde eingeschaltet
                                    .SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating
                                    m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                End If

                                ' Reads the mode after the reactions above, so a state they just
                                ' set is executed in this same tick.
                                Select Case .SystemRegulationMode

                                    Case SellatorBase.eSystemRegulationMode.InitStartupProcess
                                        ' Repeats the ZonesSwitchedOn choice but also honours
                                        ' m_StartupProcessDone. A tool without startup reduction
                                        ' first heats to its startup target, and the end of that
                                        ' heat-up leads back to StartUpInProcess.
                                        If m_Tool.StartupMode = SellatorBase.eStartupMode.smStartupReduction Then
                                            If Not m_StartupProcessDone Then
                                                'der HeatUpMode wird anhand des Reduzierungsstatus bestimmt
                                                If clsMain.Base.SystemState.ReductionInProcess Then
                                                    m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmReduction)
                                                Else
                                                    m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                                End If
                                                clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess
                                            Else
                                                clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                            End If
                                        ElseIf isStartupProcessNessassary() Then
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmStartup)
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupInProcess
                                        Else
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                        End If

                                    ' No action here; the regulation stays in
                                    ' WaitingForStartupProcess until SystemRegulationMode is
                                    ' changed outside this Select.
                                    Case SellatorBase.eSystemRegulationMode.WaitingForStartupProcess
                                    ' Waits for isStartupWaitingTimeElapse. The flag set then
                                    ' blocks another startup phase until the next ZonesSwitchedOn.
                                    ' With reduction active, the tool then heats to the reduction
                                    ' target, and the end of that heat-up leads to Regulating.
                                    Case SellatorBase.eSystemRegulationMode.StartUpInProcess
                                        'Testzeit ablaufen lassen, wenn NewSetpointWaite >=0 ist

                                        If clsMain.Base.SystemState.isStartupWaitingTimeElapse Then
                                            'bei SonderDButton switch muss hier noch der einmaligen StartUp Prozess abgehandelt werden

                                            m_StartupProcessDone = True

                                            If clsMain.Base.SystemState.ReductionInProcess Then
                                                m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmReduction)
                                                .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupInProcess
                                            Else
                                                .SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                                'weiter nach CheckAdaptionNesassary
                                            End If
                                        End If


                                    ' Automatic adaption is entered only from this point, after
                                    ' startup or the reduction heat-up has run. The heat-up is
                                    ' prepared at normal setpoints for when adaption ends.
                                    Case SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled
                                        'Adaptionsvariable Abprüfen
                                        If clsMain.Base.Tools.ActiveTool.isAutomaticAdaptionNesassary Then
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess
                                            'Variable für Adaption wird zurückgesetzt
                                            'Adaption soll erst stattfinden nachdem der Startup Prozess bzw. die Reduzierungs Heizphase durchgelaufen ist
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                        Else
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionFinishedOrNotNecessaryOrInitHeatUp
                                        End If
                                    ' Holds until the active tool reports no adaption in process.
                                    ' The per-zone adaption itself is run by ProcessZone, which
                                    ' starts it only while the system is in Regulating or
                                    ' AdaptionInProcess.
                                    Case SellatorBase.eSystemRegulationMode.AdaptionInProcess

                                        'warten bis alle Zonen ihre Adaption beendet haben
                                        If clsMain.Base.Tools.ActiveTool.isAdaptionInProcess Then
                                            'wenn es mindestens eine Adaption gibt, dann bleibe solange in
                                            'diesem State bis alle ADA Zonen fertig sind
                                        Else
                                            'Alle ADA Zonen sind fertig beende die State bereich
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionFinishedOrNotNecessaryOrInitHeatUp
                                        End If

                                    ' Unconditionally prepares a normal setpoint heat-up and moves
                                    ' to HeatupInProcess, so the tool heats to its normal
                                    ' setpoints after adaption or when none was needed.
                                    Case SellatorBase.eSystemRegulationMode.AdaptionFinishedOrNotNecessaryOrInitHeatUp
                                        'set Temp Values to MinReduction Value betweend Tool Mininum Temp and Tool On Temp

                                        'Heatup
                                        'zonen setzten
                                        m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)

                                        .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupInProcess

                                    ' RunHeatUp returning False is treated as heat-up complete.
                                    ' The next state follows from the mode given to the last
                                    ' InitHeatUp: normal goes to HeatupFinishedOrDisabled, startup
                                    ' back to StartUpInProcess to wait its time, and reduction
                                    ' directly to Regulating.
                                    Case SellatorBase.eSystemRegulationMode.HeatupInProcess
                                        'heatup Routine
                                        If Not m_Tool.RunHeatUp Then
                                            Select Case m_Tool.HeatUpMode
                                                Case SellatorBase.eHeatUpMode.hmNormalSetPoint
                                                    clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatupFinishedOrDisabled
                                                Case SellatorBase.eHeatUpMode.hmStartup
                                                    clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess
                                                Case SellatorBase.eHeatUpMode.hmReduction
                                                    clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating
                                            End Select
                                        Else
                                            'der Start up Prozess wurde unterbrochen durch einen Adaption CyCLE
                                            'nach Adaption Cycle den HeatUp Prozess wieder anstoben
                                            If clsMain.Base.Tools.ActiveTool.isAdaptionNesassary And
                                                Not m_Tool.HeatUpMode = SellatorBase.eHeatUpMode.hmStartup Then
                                                'wenn der Startup Prozess bereits durchgelaufen ist
                                                'soll der In diesem Zustand noch auftretende Adaptionscycle
                                                'nicht mehr angestoben werden
                                                'Variable für Adaption wird zurückgesetzt
                                                'Adaption soll erst stattfinden nachdem der Startup Prozess durchgelaufen ist,
                                                'da sonst Probleme mit dem auslesen der TempActualValues entstehen (Nullwerte)
                                                m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                                ' While heating, a required adaption interrupts the
                                                ' heat-up unless the mode is hmStartup. The heat-up
                                                ' is re-initialised at normal setpoints, so after
                                                ' adaption the
                                                ' AdaptionFinishedOrNotNecessaryOrInitHeatUp state
                                                ' restarts it.
                                                clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess
                                            End If
                                        End If

                                    Case SellatorBase.eSystemRegulationMode.HeatupFinishedOrDisabled
                                        'initialsiere CurrentSetPoint of all active Zones with
                                        'Tool.TempStartup() or TooTempOn() wenn zeit ist 0

                                        'Heatup
                                        'zonen setzten
                                        m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)

                                        ' Heat-through runs only when the tool has a non-zero
                                        ' heat-through time and it has not completed since the
                                        ' last switch-on. Example: after an adaption that began in
                                        ' Regulating, this goes straight to Regulating. After one
                                        ' that interrupted heat-through, heat-through starts again
                                        ' from HeatThroughStart.
                                        If Not clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds = 0 And Not m_HeatThroughDone Then
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatThroughStart
                                        Else
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating
                                        End If

                                    ' The heat-through period is timed from the moment every zone
                                    ' is inside its temperature alarm band, not from the end of
                                    ' the heat-up; until then an adaption request can still divert
                                    ' the sequence.
                                    Case SellatorBase.eSystemRegulationMode.HeatThroughStart
                                        'warte bis alle Zonen den StartTemp bzw. Reduktionstemp
                                        If clsMain.Base.Tools.ActiveTool.hasAllZonesReachedTempAlarmBand Then
                                            'Zone Ada down Resetten

                                            clsMain.Base.Tools.ActiveTool.HeatThroughStartTime = Now
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.HeatThroughInProcess
                                        Else
                                            'check for Adaption auch in dieser Phase Möglich
                                            If clsMain.Base.Tools.ActiveTool.isAdaptionNesassary Then
                                                'Dann Adaption starten
                                                m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                                .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess
                                            End If
                                        End If


                                    ' After the heat-through time the flag stops heat-through on
                                    ' later passes. An adaption that interrupts this phase leaves
                                    ' the flag False, so heat-through later starts over from
                                    ' HeatThroughStart.
                                    Case SellatorBase.eSystemRegulationMode.HeatThroughInProcess
                                        'warte bis HeatTHrough Time abgelaufen ist
                                        If .isHeatThroughWaitingTimeElapse Then
                                            'Durchheizzeit vorüber
                                            'Bank Signal vom Tool

                                            m_HeatThroughDone = True
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating

                                        Else
                                            'check for Adaption auch in dieser Phase Möglich
                                            If clsMain.Base.Tools.ActiveTool.isAdaptionNesassary Then
                                                'Dann Adaption starten
                                                m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)

                                                .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess
                                            End If
                                        End If

                                    ' Both checks run on the same tick. An adaption request
                                    ' switches to AdaptionInProcess, and separately an overstepped
                                    ' SGM ready time disables boost and turns reduction off
                                    ' through the SystemState methods.
                                    Case SellatorBase.eSystemRegulationMode.Regulating
                                        'Bank Signal vom Tool das die SGM bereit ist
                                        If clsMain.Base.Tools.ActiveTool.isAdaptionNesassary Then
                                            'Dann Adaption starten
                                            m_Tool.InitHeatUp(SellatorBase.eHeatUpMode.hmNormalSetPoint)
                                            .SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess
                                        End If
                                        If .isSGMReadyTimeOverstepped Then
                                            'Reduktions Beheizungsphase ende
                                            'wird durch den ersten CB senden der Reduktion aus dem Reduzustand geholt.
                                            'da die SGM die maximale rückwärts Reduktionszeit ausgeschöpft hat.
                                            .DisableBoost()
                                            .EnableReduction(False)
                                        End If
                                End Select
                        End Select

                End Select
            End With


            'Process all Zones
            For Each CurrentZone As Zone In m_Tool.Zones
                ' Zones are processed only on ticks after tool initialisation; each call
                ' reconciles one tool zone with its device zone.
                ProcessZone(CurrentZone)
            Next CurrentZone

            ' Closing beat of the tick; unlike the first beat, it enables outputs only in
            ' RegulationZonesOn.
            m_Hardware.SystemBeat(enableAllZonesOutput:=clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn)

        End If

    End Sub

    Private Function xInitHeatUp() As Boolean
        Select Case clsMain.Base.Tools.ActiveTool.HeatupType
            Case Tool.eHeatupType.Standard
                If m_Tool.StartupTimeSeconds = 0 Then
                    Return False
                Else
                    Return True
                End If

            Case Tool.eHeatupType.ZoneSynchronisation
                'In diesem Modus synchronisieren sich alle Werte auf einen
                'gemeinsamen Punkt, um sich dort "zu treffen"
                With clsMain.Base.SystemState
                    .ActualSynchronisationStepTemp = 0
                    'kleinste Start um anzufahren finden
                    With clsMain.Base.Tools.ActiveTool
                        clsMain.Base.SystemState.ActualSynchronisationStepTemp = clsMain.Base.Tools.ActiveTool.MaxTemp

                        'maxtemp
                        For Each Zone As Zone In .Zones
                            With Zone
                                If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                                    If .isActiv And Not (.hasSensorError) And .TempActualValue < clsMain.Base.SystemState.ActualSynchronisationStepTemp Then
                                        clsMain.Base.SystemState.ActualSynchronisationStepTemp = .TempActualValue
                                    End If
                                End If
                            End With
                        Next Zone


                        'round down
                        clsMain.Base.SystemState.ActualSynchronisationStepTemp -= clsMain.Base.SystemState.ActualSynchronisationStepTemp Mod 5
                        'round up
                        clsMain.Base.SystemState.ActualSynchronisationStepTemp += 10
                        For Each Zone As Zone In .Zones
                            With Zone
                                If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                                    'neue Solltemp für die Zone ermitteln

                                    If .isActiv And clsMain.Base.SystemState.ActualSynchronisationStepTemp >= .HeatupReferenceTemp Then
                                        .TempSynchronisationStep = .HeatupReferenceTemp
                                    Else
                                        .TempSynchronisationStep = clsMain.Base.SystemState.ActualSynchronisationStepTemp
                                    End If
                                End If
                            End With
                        Next Zone
                        'Synchronsationtemp ermitteln
                    End With
                    Return True
                End With
            Case Tool.eHeatupType.GroupHeatupForward
                'Heatup gruppenweise
                clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel = 1
                Return True
        End Select
    End Function

    Private Function xRunHeatUp() As Boolean
        Dim HeatUpFinished As Boolean = True

        Select Case clsMain.Base.Tools.ActiveTool.HeatupType

            Case Tool.eHeatupType.Standard
                'diesen HeatUp soll es nicht mehr geben
                'Start up Up Time kann als Max Hadware Limit definiert werden, in der der Tool
                'vom StartTemp auf die gewünschte TempSetPoints angehoben wird
                'danach geht der Tool auf Regelbetrieb
                'ReductionTime kann dann als Bucket Anhebungszeit Live um auf den TempSetpoints zu bleiben

                HeatUpFinished = False
            Case Tool.eHeatupType.ZoneSynchronisation
                With clsMain.Base.Tools.ActiveTool
                    Dim SynchronisationStepActualReached As Boolean = True
                    'test ob alle aktuellen Synchronsationstempreatren erreicht wurden oder nähern && SGM
                    For Each Zone As Zone In .Zones
                        With Zone
                            If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                                Select Case m_Tool.HeatUpMode
                                    Case SellatorBase.eHeatUpMode.hmNormalSetPoint
                                        'wichtig - es muss sowohl die aktuellen Synchronisationstemperatur MIT
                                        'einem kleinen Versatz als auch der Startup temp überschritten sein
                                        If .isActiv And Not .isAdjusterModeSummary And Not .hasSensorError And Not .hasParallelZone And
                                            .TempSynchronisationStep < .TempSetPoint Then
                                            SynchronisationStepActualReached = False
                                            Exit For
                                        End If

                                    Case SellatorBase.eHeatUpMode.hmReduction
                                        'furReduktion ausschauen

                                        'wichtig - es muss sowohl die aktuellen Synchronisationstemperatur MIT
                                        'einem kleinen Versatz als auch der Reduktion Temp überschritten sein
                                        If .isActiv And Not .isAdjusterModeSummary And Not .hasSensorError And Not .hasParallelZone And
                                            .TempSynchronisationStep < .TempReduction Then
                                            SynchronisationStepActualReached = False
                                            Exit For
                                        End If

                                    Case SellatorBase.eHeatUpMode.hmStartup
                                        If .isActiv And Not .isAdjusterModeSummary And Not .hasSensorError And Not .hasParallelZone And
                                            .TempSynchronisationStep < .TempStartup Then
                                            SynchronisationStepActualReached = False
                                            Exit For
                                        End If
                                End Select
                            End If
                        End With
                    Next Zone

                    If SynchronisationStepActualReached Then
                        'Alle aktive Zonen haben Synchronisationtemperatur erreicht
                        HeatUpFinished = False
                    Else
                        'prüfen ob alle Synchronisations Temperaturen angefahren sind 
                        'also jeder auch den Wert 
                        SynchronisationStepActualReached = True
                        For Each Zone As Zone In .Zones
                            With Zone
                                If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                                    If .isActiv And Not .isAdjusterModeSummary And Not .hasSensorError And Not .isSynchronisationStepReached Then
                                        SynchronisationStepActualReached = False
                                        Exit For
                                    End If
                                End If
                            End With
                        Next Zone

                        If SynchronisationStepActualReached Then
                            'neuen Synchronisationstep einstellen
                            'Synchronisationtemp ermitteln
                            clsMain.Base.SystemState.ActualSynchronisationStepTemp += 10
                            'neue Solltemp für die Zone ermitteln
                            For Each Zone As Zone In .Zones
                                With Zone
                                    If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                                        .TempSynchronisationStep = clsMain.Base.SystemState.ActualSynchronisationStepTemp
                                    End If
                                End With
                            Next Zone
                        End If
                    End If
                End With
            Case Tool.eHeatupType.GroupHeatupForward

                'Heatup gruppen- bzw forwardLevel weise

                Dim CurrentForwardLevelReached As Boolean = True
                'test ob alle aktuellen ForwardLevel die im Tool eingetragen sind
                For Each Zone As Zone In clsMain.Base.Tools.ActiveTool.Zones
                    With Zone
                        If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                            If .isActiv AndAlso .hasGroup AndAlso (.Group.isHeatupForwardLevelDefined And .Group.HeatupForwardLevel <= clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel) Then
                                'Zone gehört zur aktuellen Vorheizgruppe
                                If Not .hasHeatupReferenceTempReached Then
                                    'Mindestens eine Zone der Forwardgruppen hat Ihren FinalWert noch nicht erreicht
                                    'Also weiter Hochheizen (bis entweder alle finalen Werte erreicht sind, oder
                                    'die SGM das Bankignal sendet
                                    CurrentForwardLevelReached = False
                                    Exit For
                                End If
                            End If
                        End If
                    End With
                Next Zone
                If CurrentForwardLevelReached Then
                    'Wenn alle Zonen aller bisher definierten ForwardLevel erreicht bzw überschritten haben
                    'Gehe zum naechstem Forwardlevel aber nur, wenn es noch Zonen im naechsten
                    'Forwardlevel gibt
                    clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel += 1
                    If clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel > clsMain.Base.Tools.ActiveTool.MaxHeatupForwardLevel Then
                        'Keine Heatup ForwardLevel mehr vorhanden.
                        HeatUpFinished = False
                    End If
                End If
        End Select
        If Not HeatUpFinished Then
            'prüfen ob alle Zonen die am Tool angeschlossen sind 
            'ihre Reduktions-Solltemp erreicht haben
            Dim finish As Boolean
            finish = True
            For Each CurrentZone As Zone In m_Tool.Zones
                With CurrentZone
                    If Not (.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                        If .isActiv And Not .isAdjusterModeSummary And Not .hasSensorError Then
                            If Not .hasHeatupReferenceTempReached Then
                                finish = False
                            End If
                        End If
                    End If
                End With
            Next CurrentZone
            HeatUpFinished = Not finish
        End If
        Return HeatUpFinished

    End Function

    ''' <summary>
    ''' Per-zone work on each tick. While the device zones are ready, it picks and advances the
    ''' zone's run mode (stopped, diagnosis, adaption, PID or adjuster). It then always pushes
    ''' changed values to the device and copies errors, temperature, rate level and currents back
    ''' into the zone. Run-mode changes go through request/confirm steps, so reaching a new mode can
    ''' take several ticks.
    ''' </summary>
    Private Sub ProcessZone(ByVal CurrentZone As Zone)

        With CurrentZone

            ' The device enable mirrors isActiv on every tick, so deactivating a zone in the tool
            ' disables its device zone on the next tick.
            m_Hardware.Zones(.ZoneIndex).IsEnabled = .isActiv

            ' Until the device reports its zones ready, no run-mode change happens, but the value
            ' exchange further down still runs.
            If m_Hardware.DiagnosticZonesReadyForNormalOperation = True Then
                'Hardware has ready Zones - Zustand bezieht sich auf alle Zonen

                If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff Or
                        clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStopped Or
                        Not .isActiv Then

                    'System ist im Zustand aus
                    'alle Zonen Core auf INIT
                    'alle Sollwerte auf 0
                    If Not m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off Then
                        ' OperationMode is assigned only when it differs, so an already-off device
                        ' zone is not switched again each tick. zrmStopped is the starting point
                        ' from which regulation later chooses adaption, PID or adjuster mode.
                        m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off
                    End If

                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmStopped)
                ElseIf .isActiv Then

                    Select Case clsMain.Base.SystemState.OperationMode

                        ' Only the zone at DiagZoneIdx in the sorted list is driven in adjuster
                        ' mode, and only if it has no parallel zone. AndAlso keeps the list from
                        ' being indexed outside DiagnoseInProccess. Every other active zone is
                        ' forced Off and stopped.
                        Case SellatorBase.eOperationMode.DiagnoseStarted
                            'System ist im Zustand Diagnose
                            'ermittel Zone Diag CANSignal

                            If (clsMain.Base.SystemState.SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseInProccess AndAlso
                                clsMain.Base.SystemState.DiagZonesSortedByCurrent.Item(clsMain.Base.SystemState.DiagZoneIdx).No = .No) And
                                Not .hasParallelZone Then
                                'Diag Mode Aktiv
                                StartAdjusterMode(CurrentZone)
                            Else
                                'Default Run Mode 
                                'Regelbetrieb gesperrt
                                If Not m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off Then
                                    m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off
                                End If
                                CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmStopped)
                            End If

                        Case SellatorBase.eOperationMode.RegulationZonesOn

                            'System ist IM Zustand Regelbetrieb
                            'States: Init, ada, pid, adjust active

                            'Check Init State
                            Select Case .RunMode

                                ' A setpoint below 0.01 in magnitude is treated as unset and
                                ' replaced by the installed current. Adaption is chosen only when
                                ' the zone needs it and the system is Regulating or
                                ' AdaptionInProcess. Otherwise adjuster-summary or sensor-error
                                ' zones go to adjuster mode and the rest to PID. The exception is
                                ' StartupFinishedOrDisabled, where the zone stays stopped this
                                ' tick.
                                Case SellatorBase.eZoneRunMode.zrmStopped

                                    'zone in init State
                                    'Wechsle nach Adaption und in Puffer-Modus
                                    If Math.Abs(CurrentZone.CurrentSetPoint) < 0.01 Then CurrentZone.CurrentSetPoint = CurrentZone.CurrentInstalledValue

                                    If .isAdaptionNecessaryANDPossible And
                                        (clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating Or
                                         clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess) Then
                                        'Adaptionsmodus

                                        StartAdaptionMode(CurrentZone)
                                    ElseIf Not clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled Then
                                        'Wechsel auf Keine Ada
                                        If .isAdjusterModeSummary Or .hasSensorError Then
                                            'wechsel auf Stellerbetrieb
                                            StartAdjusterMode(CurrentZone)
                                        Else
                                            'wechsel auf PID Regelung
                                            StartPIDMode(CurrentZone)
                                        End If
                                    End If
                                ' Adaption run modes in order: Starting waits for the device to
                                ' confirm the mode, Started watches the device until it leaves
                                ' adaption, ReadPID collects the computed parameters, and Finished
                                ' hands over to PID or adjuster mode.
                                Case SellatorBase.eZoneRunMode.zrmAdaptionStarting, _
                                 SellatorBase.eZoneRunMode.zrmAdaptionStarted, _
                                  SellatorBase.eZoneRunMode.zrmAdaptionReadPID, _
                                   SellatorBase.eZoneRunMode.zrmAdaptionFinished

                                    'Check Adaption State
                                    'Adaptionsmodus
                                    Select Case CurrentZone.RunMode

                                        Case SellatorBase.eZoneRunMode.zrmAdaptionStarting
                                            'Senden Max Stellgrad ohne abzuwarten
                                            CheckAndSetNextZoneRunMode(CurrentZone, SellatorBase.eZoneRunMode.zrmAdaptionStarted)
                                            ' MaxAdaCurrent is reset on every tick spent in
                                            ' Starting, including the tick on which the switch is
                                            ' confirmed, so the peak is tracked from the start of
                                            ' Started.
                                            .MaxAdaCurrent = 0
                                        Case SellatorBase.eZoneRunMode.zrmAdaptionStarted
                                            ' Peak current over the run is the largest of the
                                            ' actual current, the installed current and the
                                            ' previous peak. Example: actual 2.1, installed 2.5
                                            ' and previous 2.3 give 2.5.
                                            .MaxAdaCurrent = Math.Max(.CurrentActualValue, Math.Max(.CurrentInstalledValue, .MaxAdaCurrent))
                                            'Regelmodus ist NULL - ada war durchgehend aktiv
                                            'Hardware aktiv
                                            If m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Off Then
                                                'Laut Event wird Ada nicht unterstützt
                                                If m_Hardware.Zones(.ZoneIndex).LastAdaptionResult = DeviceZone.eAdaptionResult.Failed Then
                                                    RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgeschlossen (mit Fehler)", SellatorBase.eLogTyp.ltInformation)
                                                    .Parameter_P = 33.33
                                                    .Parameter_I = 150
                                                    .Parameter_D = 30
                                                    .CANUpdateParameter_P(.Parameter_P)
                                                    .CANUpdateParameter_I(.Parameter_I)
                                                    .CANUpdateParameter_D(.Parameter_D)
                                                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionFinished)

                                                    'erst hier fertig checken und ggf. Ada unterbrechen
                                                    .isAdaptionDone = True
                                                Else

                                                    'PID start Read
                                                    RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgeschlossen (Erfolgreich --> PID Werte angefordert...)", SellatorBase.eLogTyp.ltInformation)
                                                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).SendReadRequest()
                                                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).SendReadRequest()
                                                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).SendReadRequest()

                                                    'Regelmodus ist NULL - ada war durchgehend aktiv

                                                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionReadPID)
                                                    'erst hier fertig checken und ggf. Ada unterbrechen
                                                    .isAdaptionDone = True
                                                End If
                                            ElseIf Not CurrentZone.hasAdaptionRequestFlag Then
                                                'nun nicht mehr mit Adaption beschäftigt

                                                RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgebrochen (Durch Rücksetzen des ADA Flags)", SellatorBase.eLogTyp.ltInformation)
                                                ' If the zone's adaption request flag is cleared
                                                ' while the device is still adapting, the zone's
                                                ' existing parameters are written back and adaption
                                                ' is marked finished; the device mode is changed
                                                ' later by StartPIDMode or StartAdjusterMode.
                                                .CANUpdateParameter_P(.Parameter_P)
                                                .CANUpdateParameter_I(.Parameter_I)
                                                .CANUpdateParameter_D(.Parameter_D)
                                                CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionFinished)
                                                'erst hier fertig checken und ggf. Ada unterbrechen
                                                .isAdaptionDone = True
                                            End If

                                            'Runtime Adaption checken
                                            If .ADARuntimeMinutes > 30 Then
                                                ' Runtime limit: once ADARuntimeMinutes exceeds 30,
                                                ' adaption ends whatever the device state, even on
                                                ' the same tick as one of the branches above.
                                                CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionFinished)
                                                .isAdaptionDone = True
                                            End If


                                        Case SellatorBase.eZoneRunMode.zrmAdaptionReadPID

                                            'marken wenn Read PID request liefen
                                            Dim PReadDone As Boolean = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed
                                            Dim IReadDone As Boolean = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed
                                            Dim DReadDone As Boolean = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed

                                            If PReadDone And IReadDone And DReadDone Then
                                                'WaitForPIDReadFinish
                                                'Lese PID Werte -- negativ fall zurück in PidMode

                                                Dim PVal, IVal, DVal As Double

                                                PVal = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).Value
                                                ' A P of 0 is replaced by 1 before validation. A
                                                ' value of -1 in any of the three marks a failed
                                                ' read, and then none of them is applied.
                                                If PVal = 0 Then PVal = 1 ' Error gefunden <0 - 1-10 ist gültig
                                                IVal = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).Value
                                                DVal = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).Value

                                                If Not PVal = -1 And Not IVal = -1 And Not DVal = -1 Then
                                                    'institute PID SOLL Werte
                                                    .CANUpdateParameter_P(PVal)
                                                    .CANUpdateParameter_I(IVal)
                                                    .CANUpdateParameter_D(DVal)

                                                    'Regulation at CurrentValue point

                                                    .CurrentSetPoint = .CurrentInstalledValue

                                                    ' Setpoint fallback when the previous choice is
                                                    ' effectively zero: first the installed current,
                                                    ' then the actual current, then the adaption peak.
                                                    ' Example: installed 0, actual 0 and peak 3.2 give
                                                    ' 3.2.
                                                    If Math.Abs(.CurrentSetPoint) < 0.01 Then .CurrentSetPoint = .CurrentActualValue
                                                    If Math.Abs(.CurrentSetPoint) < 0.01 Then .CurrentSetPoint = .MaxAdaCurrent

                                                    RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgeschlossen (PID wurden gelesen)", SellatorBase.eLogTyp.ltInformation)
                                                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionFinished)

                                                Else
                                                    RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgeschlossen (Fehler: PID=-1)", SellatorBase.eLogTyp.ltInformation)
                                                    RaiseEvent LogInfo("CANBus - Zone " & .ZoneIndex.ToString & " : Adaption abgeschlossen (PID=" & PVal.ToString & "," & IVal.ToString & "," & DVal.ToString & ")", SellatorBase.eLogTyp.ltError)

                                                    ' On -1 the zone still finishes adaption but keeps
                                                    ' its previous parameters; two messages are logged,
                                                    ' the second at error level with the values read.
                                                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionFinished)
                                                End If
                                            End If

                                        ' Finished is left on the first tick on which the chosen
                                        ' start method completes its handshake; until then
                                        ' StartAdjusterMode or StartPIDMode is called again on
                                        ' every tick.
                                        Case SellatorBase.eZoneRunMode.zrmAdaptionFinished
                                            'um diesen Status zu erlangen muss man zuerst die Adaption laufen gelassen haben
                                            'die Adaption endet mit Ende des Adaptionscyceles und des PID ReadCycle
                                            If .isAdjusterModeSummary Then
                                                StartAdjusterMode(CurrentZone)
                                            Else
                                                StartPIDMode(CurrentZone)
                                            End If
                                            'wichtig Zone ist eventuell jetzt im Regelbetrieb oder wird auf Stellerbetrieb geschaltet

                                    End Select


                                ' Adjuster mode. Starting waits for the device to confirm Manual.
                                ' Started switches to adaption under the same conditions as
                                ' zrmStopped, or to PID once the zone is no longer an
                                ' adjuster-summary zone.
                                Case SellatorBase.eZoneRunMode.zrmRunningManuellStarting, _
                                 SellatorBase.eZoneRunMode.zrmRunningManuellStarted

                                    'Zone ist im Stellerbetrieb

                                    Select Case CurrentZone.RunMode

                                        Case SellatorBase.eZoneRunMode.zrmRunningManuellStarting
                                            CheckAndSetNextZoneRunMode(CurrentZone, SellatorBase.eZoneRunMode.zrmRunningManuellStarted)

                                        Case SellatorBase.eZoneRunMode.zrmRunningManuellStarted
                                            If .isAdaptionNecessaryANDPossible And
                                                    (clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating Or
                                                     clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess) Then
                                                'adaptionsmodus
                                                StartAdaptionMode(CurrentZone)
                                            ElseIf Not .isAdjusterModeSummary Then
                                                'wichtig Zone ist eventuell jetzt im Regelbetrieb oder wird auf Stellerbetrieb geschaltet
                                                'wechsel auf PID Regelung
                                                StartPIDMode(CurrentZone)
                                            End If

                                    End Select

                                ' PID mode mirrors the adjuster case. Starting waits for
                                ' confirmation of AutomaticPID. Started switches to adaption when
                                ' required, or to adjuster mode when the zone becomes an
                                ' adjuster-summary zone.
                                Case SellatorBase.eZoneRunMode.zrmRunningAutoStarting, _
                                    SellatorBase.eZoneRunMode.zrmRunningAutoStarted

                                    Select Case CurrentZone.RunMode

                                        Case SellatorBase.eZoneRunMode.zrmRunningAutoStarting
                                            CheckAndSetNextZoneRunMode(CurrentZone, SellatorBase.eZoneRunMode.zrmRunningAutoStarted)

                                        Case SellatorBase.eZoneRunMode.zrmRunningAutoStarted
                                            'wichtig Zone ist eventuell jetzt im Regelbetrieb oder wird auf Stellerbetrieb geschaltet
                                            If .isAdaptionNecessaryANDPossible And
                                            (clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.Regulating Or
                                            clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionInProcess) Then
                                                'adaptionsmodus
                                                StartAdaptionMode(CurrentZone)
                                            ElseIf .isAdjusterModeSummary Then
                                                StartAdjusterMode(CurrentZone)
                                            End If
                                    End Select
                            End Select

                    End Select


                End If ' true für Zone Off
            End If

            ' The value exchange runs on every tick regardless of run mode or device readiness;
            ' each changed flag that reports True leads to a write of the matching value to the
            ' device zone.
            If CurrentZone.CANBusTempSetPointEffectivChanged Then
                'Min Max Schwellwert - Anheben.
                'der Minimale Wert wird erst als letztes Readback frei gegeben

                If m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtTempSetpoint).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                    'Minimal Werte freigeben
                    m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtTempSetpoint).SendWriteRequest(CurrentZone.CANTempSetPointEffectiv)
                Else
                    'den Max Wert einschrauben
                    m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtTempSetpoint).SendWriteRequest(CurrentZone.CANTempSetPointEffectiv)
                End If
            End If

            If CurrentZone.CANBusRateLevelEffectivChanged Then
                ' The effective rate level is written and logged with the value sent.
                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).SendWriteRequest(CurrentZone.CANRateLevelEffectiv)
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & ": Stellgrad Uebertragen (" & CurrentZone.CANRateLevelEffectiv.ToString & ")", SellatorBase.eLogTyp.ltInformation)
            End If

            If CurrentZone.CANBusParameter_P_Changed Then
                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).SendWriteRequest(CurrentZone.Parameter_P)
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & ": P-Wert Uebertragen", SellatorBase.eLogTyp.ltInformation)
            End If
            If CurrentZone.CANBusParameter_I_Changed Then
                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).SendWriteRequest(CurrentZone.Parameter_I)
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & ": I-Wert Uebertragen", SellatorBase.eLogTyp.ltInformation)
            End If
            If CurrentZone.CANBusParameter_D_Changed Then
                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).SendWriteRequest(CurrentZone.Parameter_D)
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & ": D-Wert Uebertragen", SellatorBase.eLogTyp.ltInformation)
            End If
            ' The power-limit value receives the zone's RateLevelBorder.
            If CurrentZone.CANBusRateLevelBorderChanged Then
                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtPowerLimit).SendWriteRequest(CurrentZone.RateLevelBorder)
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & ": Stellgrad Uebertragen (" & CurrentZone.CANRateLevelEffectiv.ToString & ")", SellatorBase.eLogTyp.ltInformation)
            End If

            ' Only on devices that support DeviceErrorReading. Whenever that value is idle
            ' (rsReady), the fixed value 15 is written to it; in any other request state nothing
            ' is sent.
            If m_Hardware.SupportsPublicValueTyp(CANBusValue.eValueType.DeviceErrorReading) Then

                Select Case m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.DeviceErrorReading).ValueRequestState
                    Case CANBusValue.eValueRequestState.rsReady
                        m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.DeviceErrorReading).SendWriteRequest(15)
                    Case Else
                        'Error Bits geben sich selbst frei
                End Select

            End If

            ' Error flags are copied from the device on every tick, with the current true or false
            ' result of CheckZoneError, together with the second runtime status word.
            CurrentZone.CANUpdateIsTRIACError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.TRIACFailed))
            CurrentZone.CANUpdateIsWatchDogError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.WatchDogFailed))
            CurrentZone.CANUpdateIsPhaseError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.PhaseError))
            CurrentZone.CANUpdateIsKTYError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.KTYError))
            CurrentZone.CANUpdateIsPolError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.POL))
            CurrentZone.CANUpdateIsCableBreak(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.CableBreak))
            CurrentZone.CANUpdateCANSummaryZoneState(m_Hardware.Zones(CurrentZone.ZoneIndex).RuntimeStatusWord2)
            CurrentZone.CANUpdateIsSensorBreakError(m_Hardware.Zones(CurrentZone.ZoneIndex).CheckZoneError(DeviceZone.eZoneError.SensorBreak))

            ' Logged on every tick while the TRIAC error flag is set, not only when it first
            ' appears.
            If CurrentZone.isTRIACError Then
                RaiseEvent LogInfo("Triac Error  - Zone " & CurrentZone.ZoneIndex.ToString, SellatorBase.eLogTyp.ltInformation)
            End If

            'cal device specific max temp value and store it to zone
            CurrentZone.CANUpdateTempActualValue(m_Hardware.Zones(CurrentZone.ZoneIndex).TempActual, m_Hardware.MaxSensorTemp(m_Hardware.SensorType))


            ' The temperature update above passes the device's maximum for the sensor type set in
            ' the constructor; the device's actual rate level is then copied into the zone.
            CurrentZone.CANUpdateRateLevel(m_Hardware.Zones(CurrentZone.ZoneIndex).RatelevelActual)

            'Parallel Zonen berücksichtigen 
            If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn AndAlso _
               CurrentZone.hasParallelZoneReferences Then
                'hier nur wenn System Heizbereich ist und ein Tool geladen ist und über das Tool der Master
                'anhand von ParallelToParallel ermittelt werden kann

                For Each thisZone As Zone In CurrentZone.ParallelZones
                    ' Parallel zones are served through the zone that lists them, only while
                    ' regulation is on. Each one whose effective rate level changed receives it,
                    ' followed by an extra beat with outputs enabled.
                    If thisZone.CANBusRateLevelEffectivChanged Then
                        'Slave Zonen<->Master Zonen
                        m_Hardware.Zones(thisZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).SendWriteRequest(thisZone.CANRateLevelEffectiv)
                        RaiseEvent LogInfo("CANBus - ParallelZone " & thisZone.ZoneIndex.ToString & ": Stellgrad Uebertragen (" & thisZone.CANRateLevelEffectiv.ToString & ")", SellatorBase.eLogTyp.ltInformation)
                        m_Hardware.SystemBeat(enableAllZonesOutput:=clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn)
                    End If
                Next
            End If

            'store current value of hardware readed current values
            CurrentZone.CANUpdateCurrentActualValue(m_Hardware.Zones(CurrentZone.ZoneIndex).CurrentActual)
            ' Installed current. Devices without vtCurrentInit take the live actual current on
            ' every tick. Otherwise it is read from vtCurrentInit, and only while the zone is
            ' stopped.
            If Not m_Hardware.SupportsPublicValueTyp(CANBusValue.eValueType.vtCurrentInit) Then
                CurrentZone.CANUpdateCurrentInstalledValue(m_Hardware.Zones(CurrentZone.ZoneIndex).CurrentActual)
            Else
                If CurrentZone.RunMode = SellatorBase.eZoneRunMode.zrmStopped Then
                    'auch im Tooldiagnose Automatik muss beim ersten Anschlagen eine Messung stattfinden können
                    If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff Or
                      clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStopped Then
                        'Re-initial CurrentInstalledValue if we go to the ControllerState "INIT" because the Contoller("Poti") can changed after ControllerState "OFF" and "TRAILER"
                        'Gibt den eingestellten maximalstrom an dem die Zone anschlägt (muss mit dem Trailer und dem Controller aufgenommen werden)
                        Select Case m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtCurrentInit).ValueRequestState
                            ' Read handshake while the system is off or diagnosis is stopped:
                            ' rsReady sends a read request, rsConfirmed copies the value on each
                            ' such tick, and the in-flight states just wait.
                            Case CANBusValue.eValueRequestState.rsReady
                                m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtCurrentInit).SendReadRequest()
                            Case CANBusValue.eValueRequestState.rsConfirmed
                                CurrentZone.CANUpdateCurrentInstalledValue(m_Hardware.Zones(CurrentZone.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtCurrentInit).Value)
                            Case CANBusValue.eValueRequestState.rsToBeRead, _
                                 CANBusValue.eValueRequestState.rsTransmitted, _
                                 CANBusValue.eValueRequestState.rsToBeWritten
                                'start-up mode

                        End Select
                    Else
                        ' Otherwise, during DiagnoseInProccess, a stopped zone that still has no
                        ' installed current takes the live actual current.
                        If clsMain.Base.SystemState.SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseInProccess AndAlso CurrentZone.CurrentInstalledValue = 0 Then
                            CurrentZone.CANUpdateCurrentInstalledValue(m_Hardware.Zones(CurrentZone.ZoneIndex).CurrentActual)
                        End If
                    End If
                End If
            End If

            'store Raw Current Value from DiagnosticResult
            If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
                ' With hardware diagnostic available, the actual current is also kept as
                ' DiagnosticRawCurrent on every tick.
                CurrentZone.DiagnosticRawCurrent = m_Hardware.Zones(CurrentZone.ZoneIndex).CurrentActual
            End If
        End With
    End Sub


    Private Sub StartPIDMode(ByVal CurrentZone As Zone)
        'zonen mit init eigenen losfahr Profilen

        Dim P, I, D As Boolean
        With CurrentZone
            P = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsReady
            I = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsReady
            D = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsReady

            If P And I And D Then
                'PID Werte einstellen P:4 I:10 D:3
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).SendWriteRequest(IIf(CurrentZone.Parameter_P = 0, 4, CurrentZone.Parameter_P))
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).SendWriteRequest(IIf(CurrentZone.Parameter_I = 0, 10, CurrentZone.Parameter_I))
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).SendWriteRequest(IIf(CurrentZone.Parameter_D = 0, 3, CurrentZone.Parameter_D))
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : PID uebertragen", SellatorBase.eLogTyp.ltInformation)
            Else
                P = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed
                I = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed
                D = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed
                If P And I And D Then
                    'wait-exit-condition
                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsReady

                    'Stellgrad Grenze setzen
                    m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtPowerLimit).SendWriteRequest(.RateLevelBorder)

                    'Regelbetrieb mit PID Werte schalten.
                    m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.AutomaticPID
                    CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmRunningAutoStarting)

                    RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : Auf Regelbetrieb geschalten", SellatorBase.eLogTyp.ltInformation)

                Else
                    RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : PID Paremeter noch nicht alle bestaetigt....", SellatorBase.eLogTyp.ltInformation)


                    P = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                    I = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                    D = m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsReady

                    If P Or I Or D Then
                        RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : PID Paremeter Status Reset auf REDAY!!!", SellatorBase.eLogTyp.ltInformation)
                        m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_P).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                        m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_I).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                        m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtParameter_D).ValueRequestState = CANBusValue.eValueRequestState.rsReady
                    End If

                    ' end wait-exit-condition
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Two-step switch to Manual. With the rate level idle, the first call writes
    ''' RateLevelEffectiv. Once that write is confirmed, the state is reset, the tool-wide
    ''' RateLevelBorder (not the zone value used by PID and adaption) becomes the power limit, the
    ''' device goes to Manual and the zone to zrmRunningManuellStarting. In the in-flight states
    ''' nothing happens and the caller retries on the next tick.
    ''' </summary>
    Private Sub StartAdjusterMode(ByVal CurrentZone As Zone)

        With CurrentZone
            If m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).ValueRequestState = CANBusValue.eValueRequestState.rsReady Then
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).SendWriteRequest(.RateLevelEffectiv)
            ElseIf m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                'nur Relevant wenn Zone.ParallelZone.Count=0 und nicht deaktive ist. (Dann NeverMeetFlag up)
                'mit dem Log sollte Nachgedacht werden!!!
                'wichtig: alle parallelen Zonen müssen dann mitgeschaltet werden!!!

                'Zone wurde auf utz geschalten
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel).ValueRequestState = CANBusValue.eValueRequestState.rsReady

                'Stellgrad Grenze vom Tool setzen
                m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtPowerLimit).SendWriteRequest(m_Tool.RateLevelBorder)

                'Wechsel auf Stellerbetrieb 
                m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Manual
                RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : Auf Stellerbetrieb geschalten", SellatorBase.eLogTyp.ltInformation)

                CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmRunningManuellStarting)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Switches in a single call without waiting for any confirmation: power limit from the zone's
    ''' RateLevelBorder, device to Adaption, zone to zrmAdaptionStarting. The device mode is
    ''' confirmed later through CheckAndSetNextZoneRunMode in the Starting state.
    ''' </summary>
    Private Sub StartAdaptionMode(ByVal CurrentZone As Zone)
        'Start Adaption
        With CurrentZone

            'Limiere Stellgrad auf StellgradBorder Wert
            m_Hardware.Zones(.ZoneIndex).Values.GetPublicValue(CANBusValue.eValueType.vtPowerLimit).SendWriteRequest(CurrentZone.RateLevelBorder)

            'Wechsel auf Adaptionsbetrieb 
            m_Hardware.Zones(.ZoneIndex).OperationMode = DeviceZone.eOperationMode.Adaption
            CurrentZone.SetRunMode(SellatorBase.eZoneRunMode.zrmAdaptionStarting)

            RaiseEvent LogInfo("CANBus - Zone " & CurrentZone.ZoneIndex.ToString & " : Auf Adaption geschalten", SellatorBase.eLogTyp.ltInformation)

        End With

    End Sub


    ''' <summary>
    ''' Moves the zone to NextZoneRunMode and returns True only when the device confirms the zone's
    ''' operation mode switch; otherwise the zone stays put and False is returned. The callers here
    ''' ignore the result and simply call again on the next tick.
    ''' </summary>
    Private Function CheckAndSetNextZoneRunMode(ByVal CurrentZone As Zone, ByVal NextZoneRunMode As SellatorBase.eZoneRunMode) As Boolean
        With m_Hardware
            If .isOperationModeSwitchConfirmed(.Zones(CurrentZone.ZoneIndex), True) Then
                'aus dem Startmodus auf Regelbetrieb PID -> OperationMode- für PID schalten
                CurrentZone.SetRunMode(NextZoneRunMode)
                Return True
            Else
                Return False
            End If
        End With
    End Function

End Class
