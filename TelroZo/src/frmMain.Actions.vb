' Turns button presses on the main form into machine actions: display mode switches, diagnostics
' start and stop, zone regulation on and off, boost, reduction, data export and device shutdown.
' Each path changes the operation mode in clsMain.Base.SystemState and switches contactors through
' HandleContractorChange. It also enables or disables the related buttons and usually finishes
' with HandleGUILayout. OPC UA commands come in on another thread, are marshalled onto the UI
' thread and replayed as presses of the same buttons, so they pass the same button-enabled checks.
' HandleActivProtocol rebuilds the serial and Ethernet protocol clients from the system settings;
' it closes any running clients first.
Imports System.Threading
Imports Microsoft.Win32
Imports Sellator.SellatorBase

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region "GUI Actions"
  ''' <summary>
  ''' Shared click handler; the branch is chosen from the sender's name, and names that match no
  ''' branch still reach the auto log-off reset at the end.
  ''' </summary>
  Friend Sub HandleActions(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ' Drops the three-letter prefix, so "btnZoneStart" gives "ZONESTART". The sender must be a
    ' SellatorButton, or the cast throws; its name must have at least three characters.
    Dim senderName As String = CType(sender, SellatorButton).Name.ToUpperInvariant.Substring(3)

    ' Opens the panel dialog so the user can choose a display mode; -1 means no choice was made,
    ' and the handler then ends without changing anything.
    If senderName = "SELECT" Then
      ' A False result from CheckLeavingDiagnosticButtons stops the switch before the dialog is
      ' shown.
      If CheckLeavingDiagnosticButtons() = False Then Return

      Dim NewDisplayMode As Integer = -1
      m_PannelSelect.RefreshPannels()
      m_PannelSelect.ShowPannelDialog(NewDisplayMode)

      If NewDisplayMode = -1 Then
        Exit Sub
      End If
  
      Dim eNewDisplayMode As eDisplayMode = CType(NewDisplayMode, eDisplayMode)

      ' Entering the mould doctor mode from another mode sets up a stopped diagnosis: contactors
      ' are prepared, the old diagnosis status is cleared and start stays disabled.
      If m_DisplayMode <> eNewDisplayMode Then
        If eNewDisplayMode = eDisplayMode.dmMouldDoctor Then
          HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)

          clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStopped
          'if changed from diag to to norm then reset diag-status
          clsMain.Base.Tools.ActiveTool.ResetDiagStatus()

          btnDiagStart.Enabled = False
          SetDiagStopButton(False)

          ' Current measurement is started only when the hardware reports diagnostic support as
          ' Available.
          If m_Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
            StartCurrentMesurement()
          End If
        End If
      End If

      ' Leaving the mould doctor mode turns the zones off and switches the contactors back. This
      ' test and the one above can never both hold for one choice.
      If m_DisplayMode = eDisplayMode.dmMouldDoctor And m_DisplayMode <> eNewDisplayMode Then
        clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff
        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)
      End If

      If NewDisplayMode <> -1 Then
        HandleGUILayout(eNewDisplayMode)
      End If
    ElseIf senderName = "TempWriterZoomInX".ToUpper Then
      m_SellatorTempWriter.XZoomIn()
    ElseIf senderName = "TempWriterZoomOutX".ToUpper Then
      m_SellatorTempWriter.XZoomOut()
    ElseIf senderName = "TempWriterZoomInY".ToUpper Then
      m_SellatorTempWriter.YZoomIn()
    ElseIf senderName = "TempWriterZoomOutY".ToUpper Then
      m_SellatorTempWriter.YZoomOut()
    ElseIf senderName = "TempWriterDetails".ToUpper Then
      m_SellatorTempWriter.ToggleDetails()
    ElseIf senderName = "NVSACKNOWLEDGE" Then
      ' Below setup man level the press does nothing and shows no message.
      If clsMain.Base.UserLevel >= eUserLevel.ulSetupMan Then
        m_Hardware.NVSController.AcknowledgeError()
      End If
    ElseIf senderName = "NVSMANUAL" Then
      If clsMain.Base.UserLevel >= eUserLevel.ulSetupMan Then
        ' Manual NVS operation needs an NVS controller that is connected and has not started a
        ' cycle, and the active tool must have at least one NVS channel.
        If m_Hardware.NVSController.isCycleStarted = False And _
            m_Hardware.NVSController.isConnected = True And _
            clsMain.Base.Tools.ActiveTool.NVSChannels.Count > 0 Then
          Dim ChannelDlg As New frmChannelDialog
          ' While the alarm 1 contact condition is set, the user must confirm with Yes. The dialog
          ' is then told to ignore that condition through SetIgnore.
          If clsMain.Base.SystemState.isAlarm1ContactCondition Then
            Dim response As DialogResult = clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNVSWarningNotReady", "Gerät nicht bereit! Bedienen der NVS könnte Schäden verursachen. Dennoch fortfahren?"), clsMain.Base.Language.GetText("HeaderNVSError", "Gerät nicht Bereit"), MessageBoxButtons.YesNo)
            If response <> DialogResult.Yes Then
              Exit Sub
            Else
              ChannelDlg.SetIgnore = True
            End If
          End If
          ChannelDlg.ShowChannelDialog(frmChannelDialog.eChannelDialogType.ManualMode, 0, m_Hardware.NVSController)
        Else
          ' The result of this message box is not read, so each of its buttons just closes it.
          clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNotConnectedOrCycleStarted", "Nicht verbunden oder Zyklus bereits gestartet!"), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
        End If
      End If
    ElseIf senderName = "CURVEEXPORT" Then
      ' A USB stick takes precedence over the tool server. Only the USB path runs the
      ' ExportCurveData(True) call before writing.
      If clsMain.Base.isUSBStickAvailable Then
        With clsMain.Base.Tools.ActiveTool
          Dim writeResult As Boolean = True
          ' A False result from the True call leads to the overwrite prompt. Per the message text,
          ' that means a curve file already exists.
          Dim CanWrite As Boolean = .ExportCurveData(True)
          If CanWrite = False Then
            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgCurveFileExist", "Kurvendatei existiert bereits. Überschreiben?"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
              writeResult = False
            End If
          End If

          ' The real export runs unless the user answered No to the overwrite prompt.
          If writeResult = True Then
            If .ExportCurveData(False) = False Then
              clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
            Else
              clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOperationDone", "Vorgang abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
            End If
          End If
        End With
      ElseIf clsMain.Base.Tools.isToolServerAvailable Then
        ' Server export writes at once, with no existence check and no overwrite prompt.
        With clsMain.Base.Tools.ActiveTool
          If .ExportCurveData(False) = False Then
            clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
          Else
            clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
          End If
        End With
      Else
        clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNoUSBStick", "Kein USB Stick gefunden!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
      End If
    ElseIf senderName = "PROTOCOL" Then
      ' Same flow as the curve export, but for the diagnostic report: the True call checks first,
      ' the False call writes.
      If clsMain.Base.isUSBStickAvailable Then
        With clsMain.Base.Tools.ActiveTool
          Dim writeResult As Boolean = True
          Dim CanWrite As Boolean = .ExportDiagnosticReport(True)
          If CanWrite = False Then
            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgDiagReportExist", "Protokoll existiert bereits. Überschreiben?"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
              writeResult = False
            End If
          End If

          If writeResult = True Then
            If .ExportDiagnosticReport(False) = False Then
              clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
            Else
              clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOperationDone", "Vorgang abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
            End If
          End If
        End With
      ElseIf clsMain.Base.Tools.isToolServerAvailable Then

        With clsMain.Base.Tools.ActiveTool
          If .ExportDiagnosticReport(False) = False Then
            clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
          Else
            clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
          End If
        End With
      Else
        clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNoUSBStick", "Kein USB Stick gefunden!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
      End If
    ElseIf senderName = "DIAGSTART" Then
      ' Starting a diagnosis locks the right display button and the select button, so the mode
      ' cannot change while it runs. The stop button takes over from the start button.
      HandleContractorChange(eContractorReason.PrepareSwitchActiveDiagnostic, False)

      clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStarted
      btnDisplayRight.Enabled = False 'Prevent Display change
      btnDiagStart.Enabled = False  'Disable start button

      btnSelect.Enabled = False
      SetDiagStopButton(True)
    ElseIf senderName = "DIAGSTOP" Then
      ' When the stop button's ClickDelay equals 3, the press becomes a full device stop with new
      ' tool detection suppressed. The nested call resets auto log-off itself, so Exit Sub skips
      ' nothing.
      If btnDiagStop.ClickDelay = 3 Then
        m_IgnoreNewToolDetection = True
        HandleActions(btnDeviceStop, Nothing)
        Exit Sub
      Else
        ' A normal stop restores normal contactor preparation and unlocks the display buttons.
        ' Start stays disabled, so a new diagnosis cannot begin straight away.
        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)

        clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStopped
        btnDisplayRight.Enabled = True      'Reenable Display Change
        btnSelect.Enabled = True

        btnDiagStart.Enabled = False
        SetDiagStopButton(False)
      End If
    ElseIf senderName = "LOGIN" Then
      ' The layout is redrawn for the current mode because the visible controls depend on the user
      ' level.
      HandleLoginLogout(False)
      HandleGUILayout(m_DisplayMode)
    ElseIf senderName = "ZONESTART" Then
      ' Zone start toggles on the current operation mode. In any other mode, such as a diagnose
      ' mode, nothing changes, but the DMS is still told the mode below.
      Select Case clsMain.Base.SystemState.OperationMode

        Case eOperationMode.RegulationZonesOn 'Zone Stop
          clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff
          clsMain.Base.Tools.ActiveTool.Logbook.LogProcessEnd()

          ' Contactors are switched only when the diagnostic zones report ready for normal
          ' operation; the operation mode changes either way.
          If m_Hardware.DiagnosticZonesReadyForNormalOperation Then
            HandleContractorChange(eContractorReason.ToZonesOff, False)
          End If

          btnBoost.Enabled = False
          btnReduction.Enabled = False
          btnZoneStart.Text = "ON"
          btnZoneStart.ButtonType = SellatorButton.eButtonType.btStart
          btnCurveExport.Enabled = True
          btnDeviceStop.Enabled = True
          ' Stopping the zones also calls ResetInterfaceConnection and gives back curve export and
          ' device stop, which are locked while the zones run.
          clsMain.Base.SystemState.ResetInterfaceConnection()

          HandleGUILayout(m_DisplayMode)

        Case eOperationMode.RegulationZonesOff 'Zone Start
          clsMain.Base.Tools.ActiveTool.ResetFlaghasReachedAlarmBandOneTime()

          'initiate startype
          Dim NextLayerNeedToDisplayed As Boolean = False
          ' Start types not listed below leave NextLayerNeedToDisplayed False, so nothing starts
          ' and only the layout is refreshed.
          Dim startWithReduction As Boolean = False

          'has Parts
          Select Case clsMain.Base.SystemSettings.StartType
            Case eStartType.DirectStartNormal, eStartType.Normal, eStartType.NoDiag

              NextLayerNeedToDisplayed = True

            Case eStartType.DirectStartWithReduction
              startWithReduction = True
              NextLayerNeedToDisplayed = True

            Case eStartType.StartWithTimer

              ' With a start timer, the dialog result chooses the start. Cancel leaves the zones
              ' off; the other two results start normally or with reduction.
              Dim TimerDialog As New frmStartTimer()
              Dim ShowDialogResult As frmStartTimer.eStartTimerResult = TimerDialog.ShowStartTimerDialog()

              Select Case ShowDialogResult
                Case frmStartTimer.eStartTimerResult.Cancel
                  'stop regular
                  NextLayerNeedToDisplayed = False
                Case frmStartTimer.eStartTimerResult.StartNormal
                  'start regular
                  NextLayerNeedToDisplayed = True
                Case frmStartTimer.eStartTimerResult.StartWithReduction
                  'start with reduction
                  startWithReduction = True
                  NextLayerNeedToDisplayed = True
              End Select
          End Select

          'check after start-timer
          If NextLayerNeedToDisplayed Then
            If m_Hardware.DiagnosticZonesReadyForNormalOperation Then
              HandleContractorChange(eContractorReason.ToZonesOn, False)
            End If

            clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn

            clsMain.Base.Tools.ActiveTool.Logbook.LogProcessStart()

            ' Boost is offered only above plain user level, while reduction is always offered once
            ' the zones are running.
            btnBoost.Enabled = clsMain.Base.UserLevel > eUserLevel.ulUser
            btnReduction.Enabled = True
            btnCurveExport.Enabled = False
            btnZoneStart.Text = "OFF"
            btnZoneStart.ButtonType = SellatorButton.eButtonType.btStop
            btnDeviceStop.Enabled = False

            'initiate HeatupType
            Dim AtLeastOneZoneEvenHeatUpWasSetOnce As Boolean = False
            ' These three flags are collected only from active zones whose OPC UA even heat-up
            ' value was set at least once. Group keys are mapped for every zone whose group was
            ' set once, active or not.
            Dim AtLeastOneZoneEvenHeatUp As Boolean = False
            Dim AtLeastOneZoneEvenHeatUpGroup As Boolean = False
            For Each cZone As Zone In clsMain.Base.Tools.ActiveTool.Zones
              If cZone.isActiv Then
                If cZone.OpcuaEvenHeatUpWasSetOnce Then
                  AtLeastOneZoneEvenHeatUpWasSetOnce = True
                  If cZone.OPCUAEvenHeatUp Then
                    AtLeastOneZoneEvenHeatUp = True
                    If cZone.OpcuaEvenHeatUpGroup <> eGroupKeys.None Then
                      AtLeastOneZoneEvenHeatUpGroup = True
                    End If
                  End If
                End If
              End If
              If cZone.OpcuaEvenHeatUpGroupWasSetOnce Then
                cZone.GroupKey = clsMain.Base.Tools.ActiveTool.Groups.ModbusTCPGroupIDToKey(cZone.OpcuaEvenHeatUpGroup)
              End If
            Next
            ' Heat-up type: any grouped even heat-up gives GroupHeatupForward, with all zones
            ' remapped to their groups; even heat-up without groups gives ZoneSynchronisation;
            ' otherwise Standard. Example: one active zone set once with even heat-up on and group
            ' None gives ZoneSynchronisation. If no zone was ever set, HeatupType stays as it was.
            If AtLeastOneZoneEvenHeatUpWasSetOnce Then
              If AtLeastOneZoneEvenHeatUp Then
                If AtLeastOneZoneEvenHeatUpGroup Then
                  For Each cZone As Zone In clsMain.Base.Tools.ActiveTool.Zones
                    cZone.GroupKey = clsMain.Base.Tools.ActiveTool.Groups.ModbusTCPGroupIDToKey(cZone.OpcuaEvenHeatUpGroup)
                  Next
                  clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.GroupHeatupForward
                Else
                  clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.ZoneSynchronisation
                End If
              Else
                clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.Standard
              End If
            End If
          End If


          ' Reduction is switched on only after a start has actually happened, so a cancelled
          ' timer dialog enables nothing.
          If NextLayerNeedToDisplayed And startWithReduction Then
            m_SystemState.EnableReduction(False)
          End If

          HandleGUILayout(m_DisplayMode)
      End Select

      ' Runs after both the stop and the start branch, so the DMS always gets the operation mode
      ' that is in force after the press.
      m_SellatorDMS.ChangedRunMode(clsMain.Base.SystemState.OperationMode)
    ElseIf senderName = "DEVICESTOP" Then
      ' The zones are switched off and both start and stop are locked first, so no further press
      ' can act during the shutdown wait.
      clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff
      btnDeviceStop.Enabled = False
      btnZoneStart.Enabled = False

      ' Tool settings are saved only for setup man level and above; for lower levels, changes are
      ' not stored on shutdown.
      If clsMain.Base.UserLevel >= eUserLevel.ulSetupMan Then
        clsMain.Base.Tools.ActiveTool.Save()
      End If
      HandleContractorChange(eContractorReason.Shutdown, False)
      m_Hardware.SetOutputContact(Device.eOutputContact.ALARM1, False)
      m_Hardware.SetOutputContact(Device.eOutputContact.ALARM2, False)
      ' The UI thread is blocked for about two seconds in total. DoEvents between the sleeps lets
      ' pending messages, such as repaints of the disabled buttons, be handled.
      System.Windows.Forms.Application.DoEvents()
      Threading.Thread.Sleep(1000)
      System.Windows.Forms.Application.DoEvents()
      Threading.Thread.Sleep(1000)
      System.Windows.Forms.Application.DoEvents()
      InitShutdown(True)
    ElseIf senderName = "SYSTEM" Then
      HandleSystem()
    ElseIf senderName = "TOOL" Then
      HandleTool()
    ElseIf senderName = "DISPLAYLEFT" Then
      ' Display modes are stepped through as integers. Modes for NVS control and DMS are skipped
      ' while the active tool has no channels for them. For example, if one step left lands on
      ' dmDMS and DmsData.ChannelCount is 0, the loop moves one further.
      Dim DisplayModeNextLeft As Integer = m_DisplayMode - 1
      Dim NewDisplayMode As eDisplayMode = DisplayModeNextLeft


      While (NewDisplayMode = eDisplayMode.dmNVSCtrl And clsMain.Base.Tools.ActiveTool.NVSChannels.Count = 0) Or _
          (NewDisplayMode = eDisplayMode.dmDMS And clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount = 0)
        DisplayModeNextLeft = DisplayModeNextLeft - 1
        NewDisplayMode = DisplayModeNextLeft
      End While


      ' Moving left from the grid into the mould doctor mode sets up a stopped diagnosis the same
      ' way as a choice made in the select dialog. Unlike the right button, this branch does not
      ' call CheckLeavingDiagnosticButtons.
      If m_DisplayMode = eDisplayMode.dmGrid And NewDisplayMode = eDisplayMode.dmMouldDoctor Then
        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)

        clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStopped
        'if changed from diag to to norm then reset diag-status
        clsMain.Base.Tools.ActiveTool.ResetDiagStatus()

        btnDiagStart.Enabled = False
        SetDiagStopButton(False)

        If m_Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
          StartCurrentMesurement()
        End If
      End If
      HandleGUILayout(NewDisplayMode)
    ElseIf senderName = "DISPLAYRIGHT" Then
      If CheckLeavingDiagnosticButtons() = False Then Return
      Dim DisplayModeNextRight As Integer = m_DisplayMode + 1
      Dim NewDisplayMode As eDisplayMode = DisplayModeNextRight
      While (NewDisplayMode = eDisplayMode.dmNVSCtrl And clsMain.Base.Tools.ActiveTool.NVSChannels.Count = 0) Or _
           (NewDisplayMode = eDisplayMode.dmDMS And clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount = 0)

        DisplayModeNextRight = DisplayModeNextRight + 1
        NewDisplayMode = DisplayModeNextRight
      End While

      ' Moving right from the mould doctor mode to the grid switches the zones off and prepares
      ' the contactors for normal operation.
      If m_DisplayMode = eDisplayMode.dmMouldDoctor And NewDisplayMode = eDisplayMode.dmGrid Then
        clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff
        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)
      End If
      HandleGUILayout(NewDisplayMode)

    ElseIf senderName = "REDUCTION" Then
      ' Each press moves reduction on by one step: disabled turns on, internally enabled turns
      ' off, a running timer is set to zero, and an externally requested reduction is confirmed.
      Select Case m_SystemState.ReductionState
        Case eReductionState.asDisabled
          m_SystemState.EnableReduction(False)
        Case eReductionState.asEnabledIntern
          m_SystemState.DisableReduction()
        Case eReductionState.asTimerStarted
          m_SystemState.SetReductionTimeToZero()
        Case eReductionState.asEnabledExternal
          m_SystemState.ConfirmReduction()
      End Select
    ElseIf senderName = "BOOST" Then
      ' Boost is switched off both while running and while waiting for its set point; any other
      ' boost state ignores the press.
      Select Case m_SystemState.BoostState
        Case eBoostState.asDisabled
          m_SystemState.EnableBoost(False)
        Case eBoostState.asEnabledIntern, eBoostState.asWaitForBoostSetPoint
          m_SystemState.DisableBoost()
      End Select
    End If

    ' Every press, matched or not, restarts the automatic log-off.
    clsMain.Base.ResetAutoLogOffProcess()
  End Sub

  ''' <summary>
  ''' notifyUser is read with CBool, and only the DR301 branch uses it. DR302 pulses the PowerOff
  ''' contact for 100 ms, DR303 and DR301 clear it, and DR306 shuts Windows down.
  ''' m_ShutdownCounterFlag is set for every controller type, including types with no branch here.
  ''' </summary>
  Private Sub InitShutdown(Optional ByVal notifyUser As Object = False)
    Select Case m_Hardware.ControllerTyp
      Case Device.eControllerType.DR302
        m_Hardware.SetOutputContact(Device.eOutputContact.PowerOff, True)
        System.Threading.Thread.Sleep(100)
        m_Hardware.SetOutputContact(Device.eOutputContact.PowerOff, False)

      Case Device.eControllerType.DR303
        m_Hardware.SetOutputContact(Device.eOutputContact.PowerOff, False)

      Case Device.eControllerType.DR301
        If CBool(notifyUser) = True Then
          clsMain.ShowMessagebox("Gerät erst nach 60 Sekunden vom Netz trennen!", "Windows wird heruntergefahren", MessageBoxButtons.OK)
        End If
        m_Hardware.SetOutputContact(Device.eOutputContact.PowerOff, False)
      Case Device.eControllerType.DR306
        clsPlattformDependent.ShutdownWindows()
    End Select
    m_ShutdownCounterFlag = 1
  End Sub
#End Region

#Region "OPCUA"
  Private Sub HandleOPCUAActionInvoker(ByVal opcuaAction As eOPCUAAction, _
                                       ByVal value As Object)
    ' Control.Invoke runs HandleOPCUAAction on the form's UI thread and waits for it, so OPC UA
    ' callbacks can touch controls.
    Invoke(New opcDelegate(AddressOf HandleOPCUAAction), New Object() {opcuaAction, value})
  End Sub

  Private Sub HandleOPCUAAction(ByVal opcuaAction As eOPCUAAction, _
                                  ByVal value As Object)

    ' Each remote command replays a button press only if the state differs and the button is
    ' enabled. That way remote control obeys the same user level and mode locks as the screen.
    Select Case opcuaAction
      Case eOPCUAAction.ZonesOn
        If (clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff) And btnZoneStart.Enabled Then
          HandleActions(btnZoneStart, Nothing)
        End If
      Case eOPCUAAction.ZonesOff
        If (clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn) And btnZoneStart.Enabled Then
          HandleActions(btnZoneStart, Nothing)
        End If
      Case eOPCUAAction.BoostOn
        If Not clsMain.Base.SystemState.BoostInProcess Then
          If btnBoost.Enabled Then HandleActions(btnBoost, Nothing)
        End If

      Case eOPCUAAction.BoostOff
        If clsMain.Base.SystemState.BoostInProcess Then
          If btnBoost.Enabled Then HandleActions(btnBoost, Nothing)
        End If

      Case eOPCUAAction.Identify
        StartIdentify()

      Case eOPCUAAction.ReducionOn
        If Not clsMain.Base.SystemState.ReductionInProcess Then
          If btnReduction.Enabled Then HandleActions(btnReduction, Nothing)
        End If

      Case eOPCUAAction.ReductionOff
        If clsMain.Base.SystemState.ReductionInProcess Then
          If btnReduction.Enabled Then HandleActions(btnReduction, Nothing)
        End If
      Case eOPCUAAction.SetTime
        ' value must convert to a date with CDate, or this call throws.
        frmSystemDateTime.DelayedSetSystemDateTime(CDate(value), True)
      Case eOPCUAAction.shutdown
        ' Shutdown skips the enabled check, so it works even while btnDeviceStop is disabled
        ' during running zones.
        HandleActions(btnDeviceStop, Nothing)
    End Select
  End Sub
#End Region

#Region "Protokoll"
  ''' <summary>
  ''' Re-applies the protocol settings by closing and logging any running serial and Ethernet
  ''' clients before new ones are created. Both fields are Nothing when the matching protocol is
  ''' off.
  ''' </summary>
  Private Sub HandleActivProtocol()

    If m_ClientProtocolSerial IsNot Nothing Then
      clsMain.Base.ProtokollLog.Log("Stopped:" + Chr(9) + m_ClientProtocolSerial.ToString())
      m_ClientProtocolSerial.Close()
      m_ClientProtocolSerial = Nothing
    End If

    If m_ClientProtocolEthernet IsNot Nothing Then
      clsMain.Base.ProtokollLog.Log("Stopped:" + Chr(9) + m_ClientProtocolEthernet.ToString())
      m_ClientProtocolEthernet.Close()
      m_ClientProtocolEthernet = Nothing
    End If

    With New Protocols(clsMain.Base)

      ' An index above the count of available protocols is reset to 0 in the settings themselves,
      ' and 0 means no protocol on that channel.
      If clsMain.Base.SystemSettings.ProtocolSerial > .CountSerial Then clsMain.Base.SystemSettings.ProtocolSerial = 0
      If clsMain.Base.SystemSettings.ProtocolEthernet > .CountEthernet Then clsMain.Base.SystemSettings.ProtocolEthernet = 0

      ' The serial client starts only if a serial protocol is selected and the Ethernet index is
      ' not 5.
      If clsMain.Base.SystemSettings.ProtocolSerial <> 0 And _
          clsMain.Base.SystemSettings.ProtocolEthernet <> 5 Then
        m_ClientProtocolSerial = .GetSerialProtocolByIndex(clsMain.Base.SystemSettings.ProtocolSerial)

        clsMain.Base.ProtokollLog.Log("Started:" + Chr(9) + m_ClientProtocolSerial.ToString())

        'Set registry settings for COM2 (RS232 or RS485)
        Dim SerialKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("drivers\builtin\Serial1", True)
        If SerialKey IsNot Nothing Then
          If m_ClientProtocolSerial.InterfaceTyp = Protocols.eInterfaceTyp.itRS485 Then
            SerialKey.SetValue("RS485", 1, RegistryValueKind.DWord)
            SerialKey.SetValue("DLL", "ffsdisk\TelroZo\fsV210_serial_RS485.dll", RegistryValueKind.String)
          Else
            SerialKey.SetValue("RS485", 0, RegistryValueKind.DWord)
            SerialKey.SetValue("DLL", "fsV210_serial.dll", RegistryValueKind.String)
          End If

          Try
            Process.Start("ndcucfg.exe", "-c ""reg save""")
          Catch ex As Exception
            clsMain.ShowMessagebox("Error saving protocol settings in registry", "Interface", MessageBoxButtons.OK)
          End Try
        End If

        ' The serial client is always bound to COM2. If Init fails, a message is shown but the
        ' client stays assigned.
        If Not m_ClientProtocolSerial.Init(clsMain.Base.SystemSettings.DeviceID, _
                                           clsMain.Base.SystemSettings.DeviceZoneCount, _
                                           "COM2", _
                                           clsMain.Base.SystemSettings.ProtocolSettingsSerial, _
                                           clsMain.Base.SystemSettings.FirstDisplayZoneNo) Then
          clsMain.ShowMessagebox("Fail to INIT serial protocol", "Interface", MessageBoxButtons.OK)
        End If
      End If

      If clsMain.Base.SystemSettings.ProtocolEthernet <> 0 Then
        m_ClientProtocolEthernet = .GetEthernetProtocolByIndex(clsMain.Base.SystemSettings.ProtocolEthernet)

        clsMain.Base.ProtokollLog.Log("Started:" + Chr(9) + m_ClientProtocolEthernet.ToString())

        Dim InitString As String = clsMain.Base.SystemSettings.ProtocolSettingsEthernet

        ' Certain keywords in the Ethernet settings are replaced by a comma-separated string built
        ' from other settings. FTP-SETTINGS and OPCUA-IP both give server, user name, password and
        ' start directory; MOXA-SETTINGS gives MoxaIp followed by MoxaPort. Any other text is
        ' passed to Init unchanged.
        Select Case InitString.ToUpper
          Case "FTP-SETTINGS", "OPCUA-IP"
            With clsMain.Base.SystemSettings
              InitString = .FTP_Server & "," & .FTP_Username & "," & .FTP_UserPassword & "," & .FTP_StartDirectrory
            End With
          Case "MOXA-SETTINGS"
            With clsMain.Base.SystemSettings
              InitString = .MoxaIp & "," & .MoxaPort
            End With
        End Select

        ' No port name is given for Ethernet. As with the serial client, a failed Init leaves the
        ' client assigned.
        If Not m_ClientProtocolEthernet.Init(clsMain.Base.SystemSettings.DeviceID, _
                                             clsMain.Base.SystemSettings.DeviceZoneCount, _
                                             "", _
                                             InitString, _
                                             clsMain.Base.SystemSettings.FirstDisplayZoneNo) Then
          clsMain.ShowMessagebox("Fail to INIT Ethernet protocol", "Interface", MessageBoxButtons.OK)
        End If
      End If
    End With
  End Sub

#End Region


End Class
