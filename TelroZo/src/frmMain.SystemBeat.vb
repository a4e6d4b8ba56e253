' Runs the main form's periodic heartbeat and reacts to main-form events for system state,
' diagnostic clicks and current measurement. SystemBeat pauses its own timer, does one pass of
' status updates, and re-enables the timer near the end, so passes never overlap. Each pass
' refreshes the OPC UA, NVS, DMS and power displays, drives the Alarm1 and Alarm2 output contacts,
' and follows the external reduction and boost inputs. It also saves changed tool and system
' settings, forwards the beat to whichever view is shown, and handles logbook entries, device
' identification and the switch into hardware diagnostics. The smaller handlers keep button states
' in step when the operation mode changes, pass non-null diagnostic group and zone clicks on, and
' start current measurement when the hardware supports it.
Option Strict Off
Option Explicit On


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Events -> Timer"
#Region "SystemBeat"

    ''' <summary>
    ''' Timer-driven heartbeat of the main form. Later steps read the alarm and reduction state
    ''' computed earlier in the same pass, so the order of the blocks matters.
    ''' </summary>
    Private Sub SystemBeat(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TimerSystemBeat.Tick


      ' The timer is stopped first and started again only near the end. A slow pass therefore
      ' delays the next tick instead of queuing it.
      m_TimerSystemBeat.Enabled = False

      '(x.xx.xx)
      '-------
      'Erst mal WatchDog beruhigen
      '-------
      clsDeviceBase.WatchDogSystemBeat()

      '-------
      'Folgende Funkstionen werden am Anfang ausgeführt, da die Steuerung über BZT evt. 2 sek braucht,
      'die die Tools in das System Latten
      '-------
      clsMain.InitTimer()


      '-------
      'Jetzt wo BZT alle System dort hat, kann das CanModul die Queue abarbeiten und
      'Die Module initalisieren
      '-------
      picOPCUA.Visible = Math.Abs((clsMain.Base.LastOpcuaRequest - Date.Now).TotalSeconds) < 5

      ' The send and receive icons depend on both a recent OPC UA request and the client count.
      ' With a request 3 s ago, 2 clients show both icons and 1 client shows only receive. With no
      ' request in the last 5 s, both icons are hidden.
      If picOPCUA.Visible And clsMain.Base.SystemState.OPCUAClientCount > 1 Then
        picRSxxxSend.Visible = True
        picRSxxxReceive.Visible = True
      ElseIf picOPCUA.Visible And clsMain.Base.SystemState.OPCUAClientCount > 0 Then
        picRSxxxReceive.Visible = True
        picRSxxxSend.Visible = False
      Else
        picRSxxxSend.Visible = False
        picRSxxxReceive.Visible = False
      End If

      ' Processes the CAN tool queue once per beat, after the timer init above has run.
      Call m_CanProcess.ProcessTool()

      '-------------------------------------------------------------
      'Anzeige NVS
      '-------------------------------------------------------------
      If clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0 Then

        ' The NVS status labels appear only when the active tool defines at least one NVS channel;
        ' otherwise the Else branch at the bottom hides them.
        labNVSStatus.Visible = True
        labNVSStatusText.Visible = True

        ' A running FTP transfer takes priority over every other NVS state text.
        If clsMain.Hardware.NVSController.IsFtpRunning Then
          labNVSStatus.Text = clsMain.Base.Language.GetText("labUpdating", "Aktualisieren")
          labNVSStatus.ForeColor = Color.Yellow
        Else

          ' A pending configuration is shown only while the controller is connected; a disconnect
          ' is reported before the readiness check.
          If clsMain.Hardware.NVSController.ConfigPending And clsMain.Hardware.NVSController.isConnected Then
            labNVSStatus.Text = clsMain.Base.Language.GetText("labConfiguration", "Konfigurieren")
            labNVSStatus.ForeColor = Color.Yellow
          ElseIf Not clsMain.Hardware.NVSController.isConnected Then
            labNVSStatus.Text = clsMain.Base.Language.GetText("labDisconnected", "Getrennt")
            labNVSStatus.ForeColor = Color.Red
          ElseIf clsMain.Hardware.NVSController.isConnected Then
            ' "Ready" needs four things: at least one controller channel, limit contacts present
            ' (only for the two "with end contacts" types), machine clearance, and controller
            ' state Ready. If any is missing, the label falls back to "Connected" in white.
            If clsMain.Hardware.NVSController.ChannelCount <> 0 _
                    And IIf(m_Tools.ActiveTool.NVSType = Tool.eNVSType.Time_WithEndContacts Or m_Tools.ActiveTool.NVSType = Tool.eNVSType.Way_WithEndContacts, clsMain.Hardware.NVSController.HasLimitContacts, True) _
                    And m_Hardware.NVSController.NVSCurrentStatus.machineClearence _
                    And m_Hardware.NVSController.NVSCurrentStatus.currentState = NVSController.eNVSState.Ready Then
              labNVSStatus.Text = clsMain.Base.Language.GetText("labBereit", "Bereit")
              labNVSStatus.ForeColor = Color.Green
            Else
              labNVSStatus.Text = clsMain.Base.Language.GetText("labConnected", "Verbunden")
              labNVSStatus.ForeColor = Color.White
            End If

            ' Digital inputs 1 and 2 of the controller status drive the cycle-start and
            ' post-pressure indicators.
            labNVSCycleStart.Visible = m_Hardware.NVSController.NVSCurrentStatus.DIs(1)
            labNVSPostPressure.Visible = m_Hardware.NVSController.NVSCurrentStatus.DIs(2)

          Else
            labNVSStatus.Text = clsMain.Base.Language.GetText("labConnectedError", "Fehler")
            labNVSStatus.ForeColor = Color.Red
            labNVSCycleStart.Visible = False
            labNVSPostPressure.Visible = False
          End If

        End If

        If clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0 Then
          btnNVSManual.Enabled = clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0
          ' For tool types without end contacts, any controller error is acknowledged
          ' automatically on every beat. As a result, btnNVSAcknowledge below normally sees
          ' NoError for these types.
          If m_Tools.ActiveTool.NVSType = Tool.eNVSType.Time_WithoutEndContacts Or m_Tools.ActiveTool.NVSType = Tool.eNVSType.Way_WithoutEndContacts Then
            If m_Hardware.NVSController.ErrorType <> NVSController.eErrorCode.NoError Then m_Hardware.NVSController.AcknowledgeError()
          End If

          btnNVSAcknowledge.Enabled = m_Hardware.NVSController.ErrorType <> NVSController.eErrorCode.NoError

          ' When the tool's NVS channel settings have changed, they are pushed into the
          ' controller's valve table. The table entries are reset first, so channels missing from
          ' the tool do not keep stale values.
          If clsMain.Base.Tools.ActiveTool.isNVSChangesMade Then
            m_Hardware.NVSController.NVSValves.ResetEntries()
            For Each myChannel As NVSChannel In clsMain.Base.Tools.ActiveTool.NVSChannels
              '------------
              'All live Update
              '------------
              m_Hardware.NVSController.NVSValves.GetChannelByNo(myChannel.No).IsActive = myChannel.IsActive
              If myChannel.IsActive Then
                For Index As Integer = 1 To 5
                  ' Each of the 5 steps fills one open/close pair of operations. Index 1 writes
                  ' operations 0 and 1, and Index 5 writes operations 8 and 9.
                  m_Hardware.NVSController.NVSValves.GetChannelByNo(myChannel.No).OnOffOperations(2 * (Index - 1)).WayTime = myChannel.GetOpenValue(Index)
                  m_Hardware.NVSController.NVSValves.GetChannelByNo(myChannel.No).OnOffOperations(2 * (Index - 1) + 1).WayTime = myChannel.GetCloseValue(Index)
                Next Index
              End If
            Next myChannel
            ' Forces a SendConfig below in this same pass, so the edited valve timings reach the
            ' controller.
            m_ForceConfig = True

          End If


          With m_Hardware.NVSController
            If .isConnected Then
              ' This combines three conditions: no alarm-1 contact condition, the controller error
              ' code, and the tool needing no more channels than the controller reports. With
              ' Option Strict Off the combined Boolean result is stored as -1/0 in an Integer.
              Dim myCleareance As Integer = Not clsMain.Base.SystemState.isAlarm1ContactCondition And .ErrorType = NVSController.eErrorCode.NoError And clsMain.Base.Tools.ActiveTool.NVSChannels.Count <= .ChannelCount
              ' Configuration is sent when the controller has no state yet or after a local
              ' change. The flag is cleared only here, so it waits until the controller is
              ' connected.
              If .NVSCurrentStatus.currentState = NVSController.eNVSState.NotSet Or m_ForceConfig Then
                .SendConfig(clsMain.Base.Tools.ActiveTool.NVSType, clsMain.Base.Tools.ActiveTool.NVSWaySensorLenght)
                m_ForceConfig = False
              End If

              ' The readiness/clearance value is sent on every beat while connected, not only when
              ' it changes.
              .SendIsReady(myCleareance)
            End If
          End With
        End If
      Else
        labNVSStatus.Visible = False
        labNVSStatusText.Visible = False
      End If
      '-------------------------------------------------------------
      'Anzeige DMS
      '-------------------------------------------------------------
      If clsMain.Hardware.DMSCtrl.IsSimulation Then
        labDMSVersion.Text = clsMain.Base.Language.GetText("labConnected", "Verbunden") & " (Simu)"

      ElseIf clsMain.Hardware.DMSCtrl.isConnected Then
        labDMSVersion.Text = clsMain.Base.Language.GetText("labConnected", "Verbunden")

      Else
        labDMSVersion.Text = clsMain.Base.Language.GetText("labDisconnected", "Getrennt")
      End If


      ' In this installation type, the last zone (index DeviceZoneCount - 1) serves as the indoor
      ' temperature sensor, and its reading takes over the power labels and the Alarm2 contact.
      If clsMain.Base.isBZTInstallation Then
        'Temp Innenraum 
        Dim myIndoorTemp As Double = m_Hardware.Zones.Item(clsMain.Base.SystemSettings.DeviceZoneCount - 1).TempActual
        ' Only readings above 0 and up to 100 count as valid; anything else shows "---" in red and
        ' sets Alarm2.
        If myIndoorTemp > 0 And myIndoorTemp <= 100 Then
          labPower.Tag = ""
          labPower.Text = "Temp. Innenraum"
          labPowerValue.Text = myIndoorTemp.ToString("##0") & " " & clsMain.Base.SystemSettings.TempUnitString
          If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
            ' A ±2 hysteresis band around the tool's IndoorTemp controls Alarm2. With IndoorTemp
            ' 40, Alarm2 turns on at 42 or more and off at 38 or less; between those values the
            ' contact and the color keep their previous state.
            If myIndoorTemp >= clsMain.Base.Tools.ActiveTool.IndoorTemp + 2 Then
              'Free 4
              m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, True)
              labPowerValue.ForeColor = Color.Red
            ElseIf myIndoorTemp <= clsMain.Base.Tools.ActiveTool.IndoorTemp - 2 Then
              'Free 4
              m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, False)
              labPowerValue.ForeColor = Color.White
            End If
          Else
            ' Outside zone regulation, Alarm2 is released even if the indoor temperature is high.
            m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, False)
            labPowerValue.ForeColor = Color.White
          End If
        Else
          labPower.Tag = ""
          labPower.Text = "Innenr.Temp."
          labPowerValue.Text = "---"
          labPowerValue.ForeColor = Color.Red
          m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, True)
        End If
      End If
      ' Both alarm conditions are recalculated before any contact is written, so the outputs below
      ' use this beat's values.
      m_SystemState.CalculateIsAlarm1ContactCondition()
      m_SystemState.CalculateIsAlarm2ContactCondition()
      If clsMain.Base.SystemState.isAlarm1ContactCondition Or _
          clsMain.isNVSAlarmCondition() Or _
          clsMain.isDMSAlarmCondition() Or _
          clsMain.isInterfaceMonitoringAlarmCondition() Then
        ' The settings flag inverts the physical level. An active alarm writes Not
        ' AlarmContactInverse, and an inactive alarm writes AlarmContactInverse.
        m_Hardware.SetOutputContact(Device.eOutputContact.Alarm1, Not clsMain.Base.SystemSettings.AlarmContactInverse)
      Else
        m_Hardware.SetOutputContact(Device.eOutputContact.Alarm1, clsMain.Base.SystemSettings.AlarmContactInverse)
      End If

      ' Alarm2 follows its own alarm condition only outside the special installation; otherwise it
      ' was already driven by the indoor temperature above.
      If Not clsMain.Base.isBZTInstallation Then
        If clsMain.Base.SystemState.isAlarm2ContactCondition Then
          m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, Not clsMain.Base.SystemSettings.Alarm2ContactInverse)
        Else
          m_Hardware.SetOutputContact(Device.eOutputContact.Alarm2, clsMain.Base.SystemSettings.Alarm2ContactInverse)
        End If
      End If

      ' And binds tighter than Or here. A TRIAC error always takes this path, while a watchdog
      ' error does so only when IgnoreWatchDogError is off.
      If m_SystemState.isTRIACError Or m_SystemState.isWatchDogError And Not clsMain.Base.SystemSettings.IgnoreWatchDogError Then

        ' Zones are switched off and every control except Device Stop is disabled, leaving
        ' stopping as the only operator action.
        clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff

        If m_SystemState.isTRIACError Then
          HandleContractorChange(eContractorReason.Triac, False)
        Else
          HandleContractorChange(eContractorReason.Watchdog, False)
        End If

        btnDeviceStop.Enabled = True
        btnZoneStart.Enabled = False
        btnBoost.Enabled = False
        btnReduction.Enabled = False
        btnLogin.Enabled = False
        btnTool.Enabled = False
        btnSystem.Enabled = False
        btnDiagStart.Enabled = False
        SetDiagStopButton(False)
        btnProtocol.Enabled = False
        btnToolDiag.Enabled = False
      End If

      ' Once the counter is nonzero, it advances by one per beat. Starting from 1, the next beat
      ' reaches 2 and shuts Windows down, which gives roughly one beat of delay.
      If m_ShutdownCounterFlag > 0 Then
        m_ShutdownCounterFlag += 1


        If m_ShutdownCounterFlag >= 2 Then

          '-------
          'Device Down
          '-------
          clsPlattformDependent.ShutdownWindows()

        End If

      End If
      '-------
      'Anzeige errors > 0
      '-------
      If m_Hardware.ErrorCount > 0 Then
        labSWVersion.Text = "SW: " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString & "." & m_Hardware.ErrorCount.ToString
        clsMain.Base.VersionString = labSWVersion.Text
      End If

      ' Boost and reduction are suppressed on interface monitoring errors only when the advanced
      ' setting is both defined and switched on.
      If clsMain.Base.AdvancedSettings.isDefinedAlarmOnInterfaceErrror Then
        '-------
        'Boost und Reduction abschalten
        '-------
        If clsMain.Base.AdvancedSettings.AlarmOnInterfaceErrror Then
          If clsMain.Base.SystemState.isInterfaceMonitoringError Then
            With clsMain.Base.SystemState
              .DisableBoost()
              .EnableReduction(False)
            End With
          End If
        End If
      End If

      '----------------------------------------------------------------------------------
      '(1.00.01)
      '----------------------------------------------------------------------------------
      m_SystemState.GUISystemBeat()



      With m_SystemState

        ' The timer texts are refreshed after GUISystemBeat, so they reflect this beat's state.
        labBoostTimer.Text = m_SystemState.RemainingBoostTimeText
        labReductionTimer.Text = m_SystemState.RemainingReductionTimeText

        '-------
        'Check Auto Shutdown
        '-------
        If .isAutoSwitchOffActivated Then
          HandleContractorChange(eContractorReason.Shutdown, False)
          ' The short sleep after the shutdown contactor change comes before the mode is set to
          ' zones off and shutdown is started.
          System.Threading.Thread.Sleep(100)

          clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff

          ' Unlike the TRIAC/watchdog path, Device Stop is disabled here as well, since shutdown
          ' is already under way.
          btnDeviceStop.Enabled = False
          btnZoneStart.Enabled = False
          btnBoost.Enabled = False
          btnReduction.Enabled = False
          btnLogin.Enabled = False
          btnTool.Enabled = False
          btnSystem.Enabled = False
          btnDiagStart.Enabled = False
          SetDiagStopButton(False)
          btnProtocol.Enabled = False
          btnToolDiag.Enabled = False

          InitShutdown(False)

        End If


      End With

      '-------
      '26.08.16 -> Die Statuszeile wird jede Sek. neu gezeichnet, so kann es nur bei Änderungen sein
      '-------
      Me.SellatorStatusbar.UpdateStatusBar()

      '-------
      'RODOS abfragen
      '-------
      If m_SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
        ' The external reduction input counts as active when the contact state differs from
        ' ExternalReductionInverse. For example, with inverse set, an open contact means
        ' "reduction requested". Case 1 starts reduction, and case 2 reacts when the input goes
        ' inactive.
        Select Case m_SystemState.ReductionState
          Case eReductionState.asDisabled, eReductionState.asEnabledIntern
            If (m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And Not clsMain.Base.SystemSettings.ExternalReductionInverse) Or (Not m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And clsMain.Base.SystemSettings.ExternalReductionInverse) Then

              ' External reduction always overrides boost and leaves only the reduction button
              ' usable.
              m_SystemState.EnableReduction(True)
              m_SystemState.DisableBoost()

              btnReduction.Enabled = True
              btnBoost.Enabled = False
            End If
          Case eReductionState.asTimerStarted, eReductionState.asEnabledExternal, eReductionState.asExternalConfirmed
            If (Not m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And Not clsMain.Base.SystemSettings.ExternalReductionInverse) Or (m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And clsMain.Base.SystemSettings.ExternalReductionInverse) Then

              ' With lock-in, an input drop in state asEnabledExternal calls
              ' EnableReduction(False) instead of ending the reduction. Without lock-in, the
              ' reduction ends and the buttons are restored, with boost allowed only above ulUser.
              If clsMain.Base.SystemSettings.ExternalReductionLockIn _
                And m_SystemState.ReductionState = eReductionState.asEnabledExternal Then
                m_SystemState.EnableReduction(False)
              Else
                m_SystemState.DisableReduction()

                btnReduction.Enabled = True
                btnBoost.Enabled = (clsMain.Base.UserLevel > eUserlevel.ulUser)
              End If
            ElseIf m_SystemState.ReductionState = eReductionState.asExternalConfirmed AndAlso Not m_SystemState.isAlarm1ContactCondition Then
              m_SystemState.EnableReduction(True)
            End If
        End Select


        ' When the tool defines an SGM ready wait time, the boost input only timestamps
        ' LastSGMReadyTime. Otherwise the boost input drives boost directly, but only while
        ' external reduction is inactive.
        If clsMain.Base.Tools.ActiveTool.SGMReadyWaitTimeDefined Then
          If m_Hardware.CheckInputContact(Device.eInputContact.ExternalBoost, False) Then
            clsMain.Base.SystemState.LastSGMReadyTime = Date.Now()
          End If
        Else
          If (Not m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And Not clsMain.Base.SystemSettings.ExternalReductionInverse) Or (m_Hardware.CheckInputContact(Device.eInputContact.ExternalReduction, False) And clsMain.Base.SystemSettings.ExternalReductionInverse) Then

            Select Case m_SystemState.BoostState
              Case eBoostState.asDisabled, eBoostState.asDisabled
                ' An external boost request starts boost and locks both buttons until the input
                ' drops.
                If m_Hardware.CheckInputContact(Device.eInputContact.ExternalBoost, False) Then
                  m_SystemState.EnableBoost(True)
                  btnReduction.Enabled = False
                  btnBoost.Enabled = False
                End If

              Case eBoostState.asEnabledExtern, eBoostState.asWaitForBoostSetPoint
                ' Boost is ended on input drop only if it was started externally. A boost started
                ' from the button is not cancelled by an idle input.
                If Not m_Hardware.CheckInputContact(Device.eInputContact.ExternalBoost, False) And m_SystemState.isBootsOrReductionExternalActivated Then
                  m_SystemState.DisableBoost()

                  btnReduction.Enabled = True
                  btnBoost.Enabled = (clsMain.Base.UserLevel > eUserlevel.ulUser)

                End If
            End Select
          End If
        End If
      End If

      If Not clsMain.Base.isBZTInstallation Then
        Dim myPower As Double = 0

        '----------------------------------------------------------------------------------
        '(1.00.01)
        '----------------------------------------------------------------------------------
        If m_SystemState.isRegulationMode Then
          Select Case m_SystemState.OperationMode
          'Leistung anzeigen Zonen aktiv ggf. Nutzleistung anzeigen
            Case eOperationMode.RegulationZonesOn
              labPower.Text = clsMain.Base.Language.GetText("labPowerUsage", "Verbrauch:")
              myPower = clsMain.Base.Tools.ActiveTool.PowerActual
            Case eOperationMode.RegulationZonesOff
              labPower.Text = clsMain.Base.Language.GetText("labPower", "Leistung:")
              myPower = clsMain.Base.Tools.ActiveTool.PowerActualInstalled
          End Select

          labKilowattHours.Text = clsMain.Base.Tools.ActiveTool.KilowattHours.ToString("######0.0") & " KWh"

          ' Power is held in watts and shown in kW. For example, 12500 shows "12.500 KW", and 0
          ' shows dashes. The red color applies when the power exceeds MaxMainsConnectorPower.
          If (myPower) = 0 Then
            labPowerValue.Text = "-----"
          Else
            labPowerValue.Text = (myPower / 1000).ToString("###0.000") & " KW"

            If myPower > clsMain.Base.SystemSettings.MaxMainsConnectorPower Then
              labPowerValue.ForeColor = Color.Red
            Else
              labPowerValue.ForeColor = Color.White
            End If
          End If

        ElseIf m_SystemState.isDiagnosticMode Then
          labPower2.Text = clsMain.Base.Language.GetText("labPower", "Leistung:")
          myPower = clsMain.Base.Tools.ActiveTool.PowerActualInstalledDiagnostic
          If (myPower) = 0 Then
            labPowerValueDiag.Text = "-----"
          Else
            labPowerValueDiag.Text = (myPower / 1000).ToString("###0.000") & " KW"
          End If

          ' IIf returns Object; with Option Strict Off, the result is converted back to Color on
          ' assignment.
          labPowerValueDiag.ForeColor = IIf(myPower > clsMain.Base.SystemSettings.MaxMainsConnectorPower, Color.Red, Color.Green)

          If clsMain.Base.ZoneConnectors.isPhaseDefinitionAvailable Then
            ' myPower is reused here for phase currents in amperes, each compared against
            ' MaxCurrentPhase.
            myPower = clsMain.Base.Tools.ActiveTool.GetConnectorCurrent(ePhaseConnector.L1)
            labCurrentValueL1.Text = myPower.ToString("###0.0") & " A"
            labCurrentValueL1.ForeColor = IIf(myPower > clsMain.Base.SystemSettings.MaxCurrentPhase, Color.Red, Color.Green)
            myPower = clsMain.Base.Tools.ActiveTool.GetConnectorCurrent(ePhaseConnector.L2)
            labCurrentValueL2.Text = myPower.ToString("###0.0") & " A"
            labCurrentValueL2.ForeColor = IIf(myPower > clsMain.Base.SystemSettings.MaxCurrentPhase, Color.Red, Color.Green)
            myPower = clsMain.Base.Tools.ActiveTool.GetConnectorCurrent(ePhaseConnector.L3)
            labCurrentValueL3.Text = myPower.ToString("###0.0") & " A"
            labCurrentValueL3.ForeColor = IIf(myPower > clsMain.Base.SystemSettings.MaxCurrentPhase, Color.Red, Color.Green)
          Else
            labCurrentValueL1.Text = "N/A"
            labCurrentValueL2.Text = "N/A"
            labCurrentValueL3.Text = "N/A"
          End If
        End If
      End If

      '----------------------------------------------------------------------------------
      '(1.00.01)
      '----------------------------------------------------------------------------------
      Select Case m_SystemState.OperationMode

        ' Diagnostic start also needs the device to be ready; every mode other than
        ' DiagnoseStopped disables the protocol and tool diagnostic buttons.
        Case eOperationMode.DiagnoseStopped
          btnDiagStart.Enabled = m_SystemState.isDiagStartPossible And m_Hardware.DeviceReady
          btnDisplayRight.Enabled = True
          btnSelect.Enabled = True
          btnProtocol.Enabled = True
          btnToolDiag.Enabled = True

        Case Else
          btnProtocol.Enabled = False
          btnToolDiag.Enabled = False
      End Select

      ' Tool changes are saved on the next beat after they are made.
      If clsMain.Base.Tools.ActiveTool.ChangesMade Then
        clsMain.Base.Tools.ActiveTool.Save()

      End If

      '-------
      'Nur alle Minute Speichern
      '-------
      If clsMain.Base.SystemSettings.ChangesMade And m_LastSystemSave.AddMinutes(1).CompareTo(Date.Now) < 0 Then
        m_LastSystemSave = Date.Now
        clsMain.Base.SystemSettings.Save()
      End If

      ' Only the currently shown view receives the beat; hidden views are not updated.
      Select Case m_DisplayMode

        Case eDisplayMode.dmMouldDoctor
          m_SellatorMouldDoctor.SystemBeat()

        Case eDisplayMode.dmGrid
          m_SellatorGridMain.SystemBeat()


        Case eDisplayMode.dmBox
          m_SellatorBoxMain.SystemBeat()


        Case eDisplayMode.dmDiagnose
          m_SellatorDiagnose.SystemBeat()


        Case eDisplayMode.dmTempWriter
          m_SellatorTempWriter.SystemBeat()

        Case eDisplayMode.dmPictureView
          m_SellatorPictureView.SystemBeat()

        Case eDisplayMode.dmNVSCtrl
          m_SellatorNVSCtrl.SystemBeat()

        Case eDisplayMode.dmDMS
          m_SellatorDMS.SystemBeat()

      End Select

      '-------
      'LOGOFF nach der Zeit
      '-------
      If clsMain.Base.isDOAutoLOGOFF() Then
        HandleLoginLogout(False)
      End If

      ' Boost and reduction activity are logged on every beat; zone entries are logged only once
      ' the system reports it is ready to log.
      If clsMain.isLOGBOOKFeatureEnabled Then
        With clsMain.Base.Tools.ActiveTool
          .Logbook.LogBoostActivation(clsMain.Base.SystemState.BoostInProcess)
          .Logbook.LogReductionActivation(clsMain.Base.SystemState.ReductionInProcess)

          If clsMain.Base.SystemState.isSystemReadyToLOG Then
            For Each myCurrentZone As Zone In .Zones
              If myCurrentZone.isActiv Then
                If myCurrentZone.hasSensorError Then
                  ' A zone with a sensor error is logged with -1 as its actual temperature and the
                  ' warning flag set.
                  .Logbook.LogTempError(myCurrentZone.No, CInt(myCurrentZone.TempSetPoint(False)), -1, True)
                Else
                  .Logbook.LogTempError(myCurrentZone.No, CInt(myCurrentZone.TempSetPoint(False)), CInt(myCurrentZone.TempActualValue), myCurrentZone.isTempWarning)
                End If
                .Logbook.LogCurrentError(myCurrentZone.No, myCurrentZone.CurrentSetPoint, myCurrentZone.CurrentActualValue, myCurrentZone.isCurrentWarning)

                If myCurrentZone.hasGroup Then
                  If myCurrentZone.Group.isLeakControlled Then
                    ' Leak entries are written only for active zones in a leak-controlled group.
                    .Logbook.LogLeakError(myCurrentZone.No, myCurrentZone.Group.RateLevel, CInt(myCurrentZone.LeckargeControlRateLevelAvg), myCurrentZone.isLeakDetected)
                  End If
                End If
              End If
            Next
          End If
        End With
      End If

      '-------
      'Ende Reset durchfühnverantwortlicher in der PAIRING Card
      '-------
      If clsMain.Hardware.PairingDisconnect Then
        ' The exception leaves the handler before the timer is re-enabled, so the heartbeat stops
        ' after a pairing disconnect.
        Throw (New Exception("Disconnect"))
      End If

      ' The timer restarts here, before the remaining steps. Because a Forms timer ticks on the UI
      ' thread, the next tick still cannot start until this handler returns.
      m_TimerSystemBeat.Enabled = True


      m_SystemBeatToggle = Not m_SystemBeatToggle

      '-------
      'Identify Device
      '-------
      If m_IdentifyDeviceCounter >= 0 Then
        ' The identify blink alternates the background on every beat while counting down. Starting
        ' at 3, it shows lime, blue, lime, blue, then stops at -1 with the normal blue left in
        ' place.
        If m_IdentifyDeviceCounter Mod 2 = 0 Then
          Me.BackColor = Color.FromArgb(31, 70, 125)
        Else
          Me.BackColor = Color.Lime
        End If
        m_IdentifyDeviceCounter -= 1
      End If

      '-------
      'Das ist eine spez. Kundenaktion:
      'Stop der Produktion, wenn der Monitoring Alram 1 kommt.
      '-------

      Dim myStop As Boolean = False
      If m_SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
        ' During zone regulation, once the alarm band has been reached, a monitoring zone whose
        ' temperature warning maps to action Alarm2 stops production.
        If clsMain.Base.Tools.ActiveTool.hasReachedAlarmBandOneTime Then
          For Each myZone As Zone In clsMain.Base.Tools.ActiveTool.Zones
            If myZone.ZoneTyp = eZoneTyp.ztMonitoring AndAlso (myZone.isTempWarning And myZone.MonitoringZoneAlarmAction = eMonitoringZoneAlarmAction.Alarm2) Then
              myStop = True
              Exit For
            End If
          Next
          '-------
          'Jetzt muss gestoppt werden
          '-------
          If myStop Then
            ' Passing btnZoneStart as the sender makes HandleActions treat this as a press of the
            ' zone start/stop button.
            HandleActions(btnZoneStart, Nothing)
          End If
        End If
      End If

      '-------
      'Diesen Part selber handeln, der Import bietet zuviele Nebenwirkungen 
      '-------
      If clsMain.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available And Not m_StartUpTimer.Enabled Then
        ' All returns True on an empty zone list as well, so a tool with no zones also counts as
        ' unconfigured. The switch happens only with zones off, detection not suppressed and the
        ' dialog closed; any configured zone clears the suppression again.
        If m_Tools.ActiveTool.Zones.All(Function(x) x.ZoneTyp = eZoneTyp.none) Then
          If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
            If Not m_IgnoreNewToolDetection Then
              If Not m_DiagnosticDialog.Visible() Then
                HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, True)
                clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStopped
                ChangeDisplayModeToHardwareDiag()
              End If
            End If
          End If
        Else
          m_IgnoreNewToolDetection = False
        End If
        ' This completes the hardware handshake: the "ready" state advances to "running" before
        ' the contactor change, so the change is issued once.
        If m_Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.GoToDiagnosticReady Then

          m_Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.DiagnosticRunning
          HandleContractorChange(eContractorReason.ToDiagnostic, False)

        End If

        If m_Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.GoToNormalModeReady Then
          m_Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.NormalModeRunning

          ' On the way back to normal mode, the contactor reason is chosen by the current
          ' operation mode; other modes issue no contactor change.
          If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
            HandleContractorChange(eContractorReason.ToZonesOn, False)
          ElseIf clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
            HandleContractorChange(eContractorReason.ToZonesOff, False)

          ElseIf clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStarted Then

            HandleContractorChange(eContractorReason.ToActiveDiagnostic, False)
          End If

        End If

      End If

      ' Forces an immediate repaint of the form after all label and color changes.
      Me.Refresh()
    End Sub

#End Region

#End Region

#Region "Events -> Click"

#End Region

    ''' <summary>
    ''' Recomputes the boost and reduction buttons whenever the mode changes. Boost needs zones on,
    ''' no reduction in process and a user level above ulUser; reduction needs zones on and boost
    ''' disabled.
    ''' </summary>
    Private Sub m_SystemState_OperationModeChanged() Handles m_SystemState.OperationModeChanged
#Region "System Reaction"

      '-------
      'Update Button Boost
      '-------
      With m_SystemState
        labBoostTimer.Text = m_SystemState.RemainingBoostTimeText
        btnBoost.Enabled = Not clsMain.Base.SystemState.ReductionInProcess And .OperationMode = eOperationMode.RegulationZonesOn And clsMain.Base.UserLevel > eUserlevel.ulUser

        labReductionTimer.Text = m_SystemState.RemainingReductionTimeText
        btnReduction.Enabled = (clsMain.Base.SystemState.BoostState = eBoostState.asDisabled And .OperationMode = eOperationMode.RegulationZonesOn)

      End With

      '-------
      'Update Statusbar
      '-------
      Me.SellatorStatusbar.UpdateStatusBar()
#End Region

      ' When the mode falls back to DiagnoseStopped while Stop is still enabled, the stop button
      ' is turned off and Start is re-evaluated against the device's readiness.
      If btnDiagStop.Enabled And m_SystemState.OperationMode = eOperationMode.DiagnoseStopped Then
        SetDiagStopButton(False)
        btnDiagStart.Enabled = m_SystemState.isDiagStartPossible And m_Hardware.DeviceReady
      End If

    End Sub
    ''' <summary>
    ''' Ignores clicks that carry no group.
    ''' </summary>
    Private Sub m_SellatorDiagnose_GroupClick(ByVal CurrentGroup As Group) Handles m_SellatorDiagnose.GroupClick
      If CurrentGroup IsNot Nothing Then
        HandleGroupClick(CurrentGroup)
      End If
    End Sub

    ''' <summary>
    ''' Zone clicks from the diagnostic view always open the temperature setpoint column.
    ''' </summary>
    Private Sub m_SellatorDiagnose_ZoneClick(ByVal CurrentZone As Zone) Handles m_SellatorDiagnose.ZoneClick
      If CurrentZone IsNot Nothing Then
        HandleZoneClick(CurrentZone, eColumnType.ctTempSetPoint)
      End If

    End Sub

#Region "Handle Start Current Measurement"
    ''' <summary>
    ''' The contactor change is made before the hardware measurement is started; without measurement
    ''' support, nothing happens.
    ''' </summary>
    Private Sub StartCurrentMesurement() Handles btnZoneStart.StartCurrentMeasurement
      If m_Hardware.SupportsCurrentMeasurement Then
        HandleContractorChange(eContractorReason.StartCurrentMesurement, False)
        m_Hardware.StartCurrentMeasurement()
      End If
    End Sub

#End Region
End Class
