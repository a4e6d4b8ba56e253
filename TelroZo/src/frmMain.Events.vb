' Handles the main form's events: it brings the device up at start-up, passes requests arriving
' over the serial and Ethernet client protocols to the matching protocol handler on the UI thread,
' and reacts to clicks in the zone views, the DMS curve view and the status bar. The start-up
' timer polls until the hardware is ready. It then settles the mains frequency and diagnostic mode
' through HandleContractorChange and, depending on the start type, starts regulation. Device
' requests are handled only while the operation mode is one of the two regulation modes. A
' one-shot power cut-off timer is re-armed by the zone start button's StoppCurrentMeasurement
' event.
Imports System
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows.forms
Imports System.Threading
Imports System.IO

Imports System.Runtime.InteropServices


Imports System.Drawing.Imaging
Imports System.Drawing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

#Region "Local Variables"


#End Region

#Region "Public Types"
    ''' <summary>
    ''' Reasons passed to HandleContractorChange. In this file StartUp is used while waiting for the
    ''' device, PrepareSwitchDiagNorm on entering and leaving diagnosis, ToZonesOff at start-up, and
    ''' StopCurrentMesurement when the power cut-off timer expires.
    ''' </summary>
    Public Enum eContractorReason
        StartUp                         'von Anfang an oder Relay abgefallen
        ToDiagnostic                    'umschaltung in HART-Diagnose oder SELLATOR Diag
        ToZonesOff                      'Zonen sollen ausgeschaltet werden
        ToZonesOn                       'Zonen sollen eingeschaltet werden
        StartCurrentMesurement          'Trafo auf hochohmig umschalten
        StopCurrentMesurement           'Trafo wieder auf heizen umschalten (sicherheitsrelevant)
        Triac                           'Triac Test starten
        Shutdown                        'System herunterfahren
        Watchdog                        'TP nixehear
        ToActiveDiagnostic              'Ausfall einer Zone oder eine Messung ist fällig
        PrepareSwitchDiagNorm           'Diagnose starten
        PrepareSwitchActiveDiagnostic   'Aktive Diagnose starten
    End Enum

    ''' <summary>
    ''' Kinds of main display. The current value in m_DisplayMode is handed to HandleGuiLayout at
    ''' start-up and to the help box, so help matches the visible view.
    ''' </summary>
    Public Enum eDisplayMode
        dmMouldDoctor
        dmGrid
        dmNVSCtrl
        dmDMS
        dmBox
        dmDiagnose
        dmTempWriter
        dmPictureView
    End Enum

#End Region

#Region "Delegates"
    Private Delegate Sub DelBufferForms()
    ''' <summary>
    ''' Lets a device request raised off the UI thread be run on it through Invoke; an instance is
    ''' created once and cached in m_DelHandleRequestFromDevice.
    ''' </summary>
    Private Delegate Sub DelHandleRequestFromDevice(ByRef Req As DeviceRequest)
    Private Delegate Sub DelHandleRequestFromRFIDReader(ByVal ZoneOnOff As Boolean)
    Private Delegate Sub DelegateHandleRFIDReceive()
    Private Delegate Sub opcDelegate(ByVal opcuaAction As SellatorBase.eOPCUAAction, ByVal value As Object)
#End Region

#Region "Declare API Calls"
    ' Methode zum Speichern von Bitmap Screenshots von Forms
#End Region

#Region "Events"
    ''' <summary>
    ''' Disabling before setting the interval and enabling again restarts the countdown, so a new
    ''' event pushes the cut-off back rather than letting an older countdown fire early.
    ''' </summary>
    Private Sub StoppCurrentMesurement() Handles btnZoneStart.StoppCurrentMeasurement
        m_PowerCutOffTimer.Enabled = False
        ' Not applies only to the first comparison, so the interval is 30 s for every controller
        ' type except SerialCPU, which gets 10 s.
        If Not m_Hardware.ControllerTyp = Device.eControllerType.SerialCPU Or m_Hardware.ControllerTyp = Device.eControllerType.UC3 Then
            m_PowerCutOffTimer.Interval = 30000
        Else
            m_PowerCutOffTimer.Interval = 10000
        End If
        m_PowerCutOffTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Polls until the hardware reports ready; the first ready tick does all start-up work exactly
    ''' once.
    ''' </summary>
    Private Sub m_StartUpTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_StartUpTimer.Tick

        If m_Hardware.DeviceReady Then
            ' Disabled first so a slow message box below cannot let the timer tick again and
            ' repeat start-up.
            m_StartUpTimer.Enabled = False

            ' Appends hardware and firmware numbers from the first controller, rounded by CInt;
            ' e.g. "V2.1" with versions 3 and 12 becomes "V2.1 (H3/F12)", and "V2.1 (H3/F12)D" if
            ' hardware diagnostics are available.
            labSWVersion.Text = labSWVersion.Text & " (H" & CInt(m_Hardware.Controller(0).HardwareVersionValue.VersionsNo(True)) & "/F" & CInt(m_Hardware.Controller(0).SoftwareVersionValue.VersionsNo(True)) & ")"

            'Softwareversion um D erweitern wenn DiagBox-Softwareversion vorhanden
            If clsMain.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then labSWVersion.Text = labSWVersion.Text & "D"

            '60Hz unterstützung? Wenn nein, und es soll trotzdem mit 60Hz gefahren werden
            If m_Hardware.Supports60Hz = False And clsMain.Base.SystemSettings.MainsFrequency = eMainFrequency.Hz60 Then
                ' Answering No powers the box down, through the PowerOff output contact when the
                ' hardware has one and through InitShutdown otherwise; Yes keeps running and
                ' rewrites the stored setting to 50 Hz.
                If clsMain.ShowMessagebox("The System does not support 60Hz! Reset the system to 50 Hz?", "No 60 Hz Support", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    If m_Hardware.SupportsOutputContact(Device.eOutputContact.PowerOff) = True Then
                        m_Hardware.SetOutputContact(Device.eOutputContact.PowerOff, False)
                    Else
                        InitShutdown(False) 'soll verhindern das die SELLATOR BOX ausgeht!!!
                    End If
                Else
                    clsMain.Base.SystemSettings.MainsFrequency = eMainFrequency.Hz50
                End If

            End If
            ' The frequency is pushed to the hardware only when it supports 60 Hz and a frequency
            ' is set; otherwise the hardware keeps its own setting.
            If m_Hardware.Supports60Hz = True Then
                If clsMain.Base.SystemSettings.MainsFrequency <> eMainFrequency.NotSet Then
                    m_Hardware.Frequency = clsMain.Base.SystemSettings.MainsFrequency
                End If
            End If

            btnDeviceStop.Enabled = True
            btnZoneStart.Enabled = True

            ' With a Normal start, the reported diagnostic support decides the first state:
            ' Unknown just lays out the GUI; Available switches the contactor to diagnosis, marks
            ' the mode DiagnoseStopped, opens the diagnostic view and starts current measurement
            ' if supported; NotAvailable switches zones off and stops hardware diagnostics.
            If clsMain.Base.SystemSettings.StartType = eStartType.Normal Then
                Select Case clsMain.Hardware.SupportsHardwareDiagnostic
                    Case Device.eHardwareDiagnosticAvailible.Unknown
                        HandleGuiLayout(m_DisplayMode)
                    Case Device.eHardwareDiagnosticAvailible.Available
                        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, True)
                        clsMain.Base.SystemState.OperationMode = eOperationMode.DiagnoseStopped
                        ChangeDisplayModeToHardwareDiag()
                        If clsMain.Hardware.SupportsCurrentMeasurement Then clsMain.Hardware.StartCurrentMeasurement()
                    Case Device.eHardwareDiagnosticAvailible.NotAvailable
                        'SYS-Hardware hat keine Diag - Ausgabe der Messwerte muß ausgeschaltet bleiben (sonst gibts Messwerte)
                        HandleContractorChange(eContractorReason.ToZonesOff, True)
                        HandleGuiLayout(m_DisplayMode)
                        clsMain.Hardware.StopHardwareDiagnostic()
                End Select
            Else
                ' Every other start type switches zones off and stops hardware diagnostics,
                ' whatever diagnostic support the hardware reports.
                HandleContractorChange(eContractorReason.ToZonesOff, True)
                HandleGuiLayout(m_DisplayMode)

                '8Durch das ausschalten der anderen Zonen läuft der Computer immer ohne
                'Lüfter Hardware Diagnostic zu verwenden
                clsMain.Hardware.StopHardwareDiagnostic()
            End If

            'Wenn gewünscht mit steuern starten
            Select Case clsMain.Base.SystemSettings.StartType
                ' Both start types simulate a press of the zone start button, so regulation starts
                ' without user input; for Normal this runs after the diagnostic setup above.
                Case eStartType.DirectStartNormal, eStartType.Normal
                    HandleActions(btnZoneStart, Nothing)
            End Select

            ' Reached only once the device is ready, so the backup is made after any frequency
            ' correction made above.
            clsMain.Base.SystemSettings.CreateBackupIni()

        Else
            'Nochmal versuchen später
            m_StartUpTimer.Interval = 1000
            ' Re-sends the StartUp reason each second until the device is ready.
            HandleContractorChange(eContractorReason.StartUp, False)
        End If

    End Sub

    Private Sub m_Tools_ActivToolChanged(ByVal NewTool As Tool) Handles m_Tools.ActivToolChanged
        HandleToolSwitch()
    End Sub


    ''' <summary>
    ''' The end of CAN diagnosis sends the same reason used to enter it, with False instead of True
    ''' as the second argument.
    ''' </summary>
    Private Sub m_CanProcess_DiagFinished() Handles m_CanProcess.DiagFinished
        'Diagnose ist fertig
        HandleContractorChange(eContractorReason.PrepareSwitchDiagNorm, False)
    End Sub

    ''' <summary>
    ''' Captures the form into a screen-sized bitmap and saves it as JPEG to the USB stick; without
    ''' a stick nothing is saved and no message appears, and any exception is swallowed.
    ''' </summary>
    Private Sub SellatorStatusbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SellatorStatusbar.Click
        Try
            ' The counter rises before the USB check and on failure too, so numbers can be
            ' skipped. It restarts at 0 with each run, e.g. Sellator_TP_SN1234_1.JPG.
            m_ScreenShotCounter += 1
            Dim FileName As String = "Sellator_TP_SN" & clsMain.Base.SystemSettings.SerialNumber & "_" & m_ScreenShotCounter.ToString & ".JPG"
            With clsMain.Base
                If .isUSBStickAvailable = True Then
                    m_Buffer = New Bitmap(Windows.Forms.Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)

                    Dim G As Graphics = Graphics.FromImage(m_Buffer)
                    Dim S As Graphics = Me.CreateGraphics()
                    ' Only Me.Width by Me.Height pixels are copied from the form's surface; the
                    ' rest of the screen-sized bitmap stays empty.
                    BitBlt(G.GetHdc, 0, 0, Me.Width, Me.Height, S.GetHdc, 0, 0, &HCC0020)

                    If File.Exists(FileName) Then File.Delete(FileName)
                    m_Buffer.Save(Path.Combine(.USBStickDirName, FileName), ImageFormat.Jpeg)
                    G.ReleaseHdc() : G.Dispose() : S.ReleaseHdc() : S.Dispose()

                    clsMain.ShowMessagebox("Bildschirminhalt exportiert", "Screenshot")
                End If

            End With
        Catch ex As Exception
        End Try

    End Sub


    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        clsMain.ShowHelpBox(m_DisplayMode)
    End Sub

    ''' <summary>
    ''' Shares DebugInfo with the two log handlers, so each such event is logged and a status of
    ''' exactly "OPCUA" also stamps the time of the last OPC UA request.
    ''' </summary>
    Private Sub m_ClientProtocol_DebugInfo(ByVal Status As String) Handles m_ClientProtocolSerial.DebugInfo, m_ClientProtocolEthernet.DebugInfo
        If Status = "OPCUA" Then
            clsMain.base.LastOpcuaRequest = Date.Now
        End If
    End Sub

    ''' <summary>
    ''' One handler for all seven serial protocol events; each entry is the protocol object's
    ''' ToString followed by the event text, separated by tabs.
    ''' </summary>
    Private Sub LogSerialEvent(ByVal DataHexStr As String) Handles m_ClientProtocolSerial.LogEntry, _
                                m_ClientProtocolSerial.LogDebugEntry, _
                                m_ClientProtocolSerial.LogMoxaConnection, _
                                m_ClientProtocolSerial.DebugInfo, _
                                m_ClientProtocolSerial.DataSend, _
                                m_ClientProtocolSerial.DataReceived, _
                                m_ClientProtocolSerial.DataError
        clsMain.Base.ProtokollLog.Log("Log:" & vbTab & vbTab & m_ClientProtocolSerial.ToString & vbTab & DataHexStr)
    End Sub

    Private Sub LogEthernetEvent(ByVal DataHexStr As String) Handles m_ClientProtocolEthernet.LogEntry, _
                                m_ClientProtocolEthernet.LogDebugEntry, _
                                m_ClientProtocolEthernet.LogMoxaConnection, _
                                m_ClientProtocolEthernet.DebugInfo, _
                                m_ClientProtocolEthernet.DataSend, _
                                m_ClientProtocolEthernet.DataReceived, _
                                m_ClientProtocolEthernet.DataError
        clsMain.Base.ProtokollLog.Log("Log:" & vbTab & vbTab & m_ClientProtocolEthernet.ToString & vbTab & DataHexStr)

    End Sub

    Private Sub m_ClientProtocolSerial_OnRequestFromDevice(ByRef Req As DeviceRequest) Handles m_ClientProtocolSerial.RequestFromDevice
    End Sub


    Private Sub m_ClientProtocolEthernet_OnRequestFromDevice(ByRef Req As DeviceRequest) Handles m_ClientProtocolEthernet.RequestFromDevice

    End Sub


    ''' <summary>
    ''' Runs for both protocols; in any other operation mode the request is dropped. Invoke blocks
    ''' the protocol's thread until the UI thread has handled the request.
    ''' </summary>
    Private Sub m_ClientProtocol_RequestFromDevice(ByRef Req As DeviceRequest) Handles m_ClientProtocolSerial.RequestFromDevice, m_ClientProtocolEthernet.RequestFromDevice


        Select Case clsMain.Base.SystemState.OperationMode
            Case eOperationMode.RegulationZonesOff, eOperationMode.RegulationZonesOn
                If m_DelHandleRequestFromDevice Is Nothing Then m_DelHandleRequestFromDevice = New DelHandleRequestFromDevice(AddressOf HandleRequestFromDevice)
                Me.Invoke(m_DelHandleRequestFromDevice, Req)
        End Select
    End Sub

    Private Sub HandleRequestFromDevice(ByRef Req As DeviceRequest)
        Try
            ' OPC UA requests do not count as a new interface connection and do not light the
            ' receive or send indicators.
            If Req.IsOpcua = False Then clsMain.Base.SystemState.NewInterfaceConnection()
            If Req.Protocol.ProtocolTyp <> eProtocolTyp.ptOPCUA Then picRSxxxReceive.Visible = True

            Select Case Req.Protocol.ProtocolTyp
                ' Sellator Modbus and OPC UA share one handler; protocol types not listed get no
                ' handler but still light the send indicator.
                Case eProtocolTyp.ptSellatorModbus, eProtocolTyp.ptOPCUA
                    m_SellatorModbus.HandleSellatorModbusProtocol(Req)    'Zonen Check (wenn noch kein Tool vorhanden)

                Case eProtocolTyp.ptEltotech
                    m_Elotech.HandleElotechProtocol(Req)

                Case eProtocolTyp.ptARBURG
                    m_Arburg.HandleArburgProtocol(Req)

                Case eProtocolTyp.ptFANUC
                    m_Fanuc.HandleFANUCProtocol(Req)

                Case eProtocolTyp.ptEngel
                    m_Engel.HandleEngelProtocol(Req)

            End Select


            ' Not reached when a handler throws, because the exception is swallowed below, so the
            ' send indicator stays off for that request.
            If Req.Protocol.ProtocolTyp <> eProtocolTyp.ptOPCUA Then picRSxxxSend.Visible = True
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Clicking either work-ampere column header toggles the mould doctor's power display between
    ''' ampere and watt; other headers do nothing.
    ''' </summary>
    Private Sub m_SellatorMouldDoctor_HeaderClick(ByVal ColumnType As eColumnType) Handles m_SellatorMouldDoctor.HeaderClick
        If ColumnType = SellatorMouldDoctor.eColumnType.ctWorkAmpereActualValue Or ColumnType = SellatorMouldDoctor.eColumnType.ctWorkAmpereSetPoint Then
            If m_SellatorMouldDoctor.PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                m_SellatorMouldDoctor.PowerDisplay = clsMain.ePowerDisplay.pdWatt
            Else
                m_SellatorMouldDoctor.PowerDisplay = clsMain.ePowerDisplay.pdAmpere
            End If
        End If

    End Sub

    ''' <summary>
    ''' The detail dialog opens only from the status column and only when the raw status is neither
    ''' of the two no-error values.
    ''' </summary>
    Private Sub m_SellatorMouldDoctor_ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As SellatorMouldDoctor.eColumnType) Handles m_SellatorMouldDoctor.ZoneClick
        If ColumnType = SellatorMouldDoctor.eColumnType.ctStatus Then
            If CurrentZone.Diagnostic.RawStatus <> eZoneDiagStatus.zdePart1NoError And _
            CurrentZone.Diagnostic.RawStatus <> eZoneDiagStatus.zdePart2NoError Then
                With New frmDiagDetails
                    .ShowDiagDetailDialog(CurrentZone)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the temperature writer and DMS views; clicks that carry no zone are ignored.
    ''' </summary>
    Private Sub m_SellatorTempWriter_ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As eColumnType) Handles m_SellatorTempWriter.ZoneClick, m_SellatorDMS.ZoneClick
        If CurrentZone IsNot Nothing Then HandleZoneClick(CurrentZone, ColumnType)
    End Sub
    ''' <summary>
    ''' Keeps the main grid at the origin and the size of its parent whenever the form is resized.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If m_SellatorGridMain IsNot Nothing Then
            With m_SellatorGridMain
                .Location = New System.Drawing.Point(0, 0)
                .Size = .Parent.Size
            End With
        End If
    End Sub

    ''' <summary>
    ''' The picture view reports no column, so its clicks are handled as status-column clicks.
    ''' </summary>
    Private Sub m_SellatorPictureView_ZoneClick(ByVal CurrentZone As Zone) Handles m_SellatorPictureView.ZoneClick
        If CurrentZone IsNot Nothing Then HandleZoneClick(CurrentZone, eColumnType.ctStatus)
    End Sub

    ''' <summary>
    ''' One-shot: the timer disables itself after every tick. Current measurement is stopped only if
    ''' the cut-off setting is on and zones are still off when it fires.
    ''' </summary>
    Private Sub m_PowerCutOffTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PowerCutOffTimer.Tick
        If clsMain.base.SystemSettings.PowerCutOff = True And m_SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
            HandleContractorChange(eContractorReason.StopCurrentMesurement, False)
        End If
        m_PowerCutOffTimer.Enabled = False

    End Sub

    Private Sub m_SellatorNVSCtrl_Channel_Click(ByVal ChannelNo As Integer) Handles m_SellatorNVSCtrl.Channel_Click
        ' Only users at master-key level or above can open a channel; lower levels get no reaction
        ' at all.
        If clsMain.Base.UserLevel >= SellatorBase.eUserLevel.ulMasterKey Then
            If m_Hardware.NVSController.isCycleStarted = False Then
                With New frmChannelDialog
                    .ShowChannelDialog(frmChannelDialog.eChannelDialogType.SettingsMode, ChannelNo, m_Hardware.NVSController)
                End With
            Else
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgCycleStarted", "Zyklus bereits gestartet!"), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.OK)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A positive WaitTime means a tool-client request started, zero or less that it ended.
    ''' m_ToolClientEnded balances the two: starting from 0, a start takes it to -1 and shows the
    ''' wait form, and the end brings it back to 0. If the end came first (1), the start takes it to
    ''' 0 and no form is shown.
    ''' </summary>
    Private Sub ToolClientEventHandler(ByVal WaitTime As Integer)
        'Anzeige "bitte warten" während RFID lesen
        If WaitTime > 0 Then
            If m_frmWaitFor Is Nothing Then
                m_frmWaitFor = New frmWaitFor()
                ' Integer division is used here, e.g. a WaitTime of 2550 gives 25. A request that
                ' ended before the wait form listened for its end shows none.
                If Threading.Interlocked.Decrement(m_ToolClientEnded) < 0 Then m_frmWaitFor.ShowDelayed(WaitTime \ 100)
                ' The form is released as soon as ShowDelayed returns, so a later request creates
                ' a new one.
                m_frmWaitFor.Dispose()
                m_frmWaitFor = Nothing
            Else
                ' A start while a form already exists only decrements the counter, so its matching
                ' end still balances it.
                Threading.Interlocked.Decrement(m_ToolClientEnded)
            End If
        Else
            ' Raised on the client's thread; the wait form sees the end itself and closes on the UI thread.
            Threading.Interlocked.Increment(m_ToolClientEnded)
        End If

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Runs its body only once per installation: the flag file next to the executable marks it
    ''' done, and it is created even when the address was left unchanged.
    ''' </summary>
    Private Sub CheckForNVSIP()

        Dim myLocation As String = [Assembly].GetExecutingAssembly().Location

        ' Get rid off the FILE: to make things work properly
        If myLocation.Substring(0, 5).ToUpper() = "FILE:" Then
            ' Cuts 8 characters, the length of a three-slash file URL prefix.
            myLocation = myLocation.Substring(8)
        End If

        Dim objDir As DirectoryInfo = New DirectoryInfo(Path.GetDirectoryName(myLocation))

        If Not File.Exists(Path.Combine(objDir.FullName, "NVSIPInitDone.txt")) Then
            ' The fixed local address is written only when the Ethernet protocol setting is 0.
            If clsMain.Base.SystemSettings.ProtocolEthernet = 0 Then
                'Schreibt die Ethernetadresse
                clsMain.Base.NetworkTools.SetLocalIPAddress("172.25.254.10", "255.255.255.0", False)
            End If

            Dim objFile As FileInfo = New FileInfo(Path.Combine(objDir.FullName, "NVSIPInitDone.txt"))
            ' AppendText creates the flag file, which is then filled with the serial number and
            ' zone count.
            Dim objW As StreamWriter = objFile.AppendText()
            objW.WriteLine("This is a FLAG file")
            If clsMain.Base.SystemSettings.ProtocolEthernet = 0 Then
                objW.WriteLine("IP Address set to 172.25.254.10!")
            Else
                objW.WriteLine("IP Address not changed (IP-Proto active")
            End If
            objW.WriteLine("")
            objW.WriteLine("SN=" & clsMain.base.SystemSettings.SerialNumber)
            objW.WriteLine("ZoneCount=" & clsMain.Base.SystemSettings.DeviceZoneCount.ToString)
            objW.Close()
            objW = Nothing
            objFile = Nothing
        End If

    End Sub
    Private Sub btnDMSback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDMSback.Click
        m_SellatorDMS.ResetZoom()
    End Sub

    Private Sub btnDMSSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDMSSelect.Click
        m_SellatorDMS.SelectPressed()
    End Sub

    ''' <summary>
    ''' Export(True) returns False when the curve file already exists; only then is the user asked
    ''' whether to overwrite. Export(False) does the actual write.
    ''' </summary>
    Private Sub btnDMSExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDMSExport.Click
        If clsMain.Base.isUSBStickAvailable = True Then
            Dim Overwrite As Boolean = True
            If m_SellatorDMS.Export(True) = False Then 'Checken ob Datei schon vorhanden ist
                If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgCurveFileExist", "Kurvendatei existiert bereits. Überschreiben?"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    Overwrite = False
                End If
            End If
            If Overwrite = True Then
                If m_SellatorDMS.Export(False) = False Then
                    clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
                Else
                    clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOperationDone", "Vorgang abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
                End If
            End If
        Else
            'kein USB Stick da
            'Checken ob Tool Server da ist
            If clsMain.Base.Tools.isToolServerAvailable = True Then
                If m_SellatorDMS.Export(False) = False Then
                    clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportError", "Fehler beim Export!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
                Else
                    clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
                End If
            Else

                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNoUSBStick", "Kein USB Stick gefunden!"), clsMain.Base.Language.GetText("msgExport", "Export"), MessageBoxButtons.OK)
            End If
        End If
    End Sub


    Public Sub StartIdentify()
        ' Arms the identify counter with 10.
        m_IdentifyDeviceCounter = 10
    End Sub

    Private Sub btnToolDiag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolDiag.Click
        Try
            ' Any exception from the modal diagnostic dialog is swallowed.
            m_DiagnosticDialog.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Test Area"

    Private Sub btnDisplayLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayLeft.Click

    End Sub

    Private Sub btnDiagStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiagStart.Click
    End Sub
#End Region

End Class
