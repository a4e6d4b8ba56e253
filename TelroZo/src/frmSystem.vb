''' <summary>
''' Shows the modal system settings dialog. ShowSystemDialog fills the combo boxes and check boxes
''' from Base.SystemSettings, opens the form with ShowDialog, and writes the controls back and calls
''' Save only when the Enter button has set m_DialogResult to OK. Four panels are stacked at
''' panCommon's position to act as pages, and HandlePanels shows the one that matches m_ActualPage.
''' The protocol combo handlers refill the settings combos, then call CheckOPCUAEnableDisable and
''' CheckFirstZoneNoEntry, which hide or show the serial controls and the device ID or first zone
''' field. Several buttons act at once, outside the OK path: they edit IP settings, import files
''' from a USB stick, reset passwords, restart the NVS or DMS servers, or write a master clear flag
''' file and close with Abort.
''' </summary>
Public Class frmSystem

    ''' <summary>
    ''' HandlePanels steps through these values by adding or subtracting 1 and tests PageCommon and
    ''' PageServerandGateway as the two ends. A page added to this enum therefore also needs its own
    ''' panel case and the right end check in HandlePanels.
    ''' </summary>
    Private Enum ePage
        PageCommon = 0
        PageExtented
        PageTCPIPandNVS
        PageServerandGateway
    End Enum

    ''' <summary>
    ''' Index of the page now shown. ShowSystemDialog resets it to PageCommon before every
    ''' ShowDialog, so each call opens on the first page.
    ''' </summary>
    Private m_ActualPage As ePage
    ''' <summary>
    ''' Only btnEnter (OK), btnExit (Cancel) and a confirmed master clear (Abort) set this field. If
    ''' the form closes any other way, it keeps its default value, DialogResult.None, and
    ''' ShowSystemDialog saves nothing.
    ''' </summary>
    Private m_DialogResult As System.Windows.Forms.DialogResult

    ''' <summary>
    ''' Blocks until the form closes and returns how it was closed. The three arguments only affect
    ''' what is shown: they hide or lock the 60 Hz choice and the power cut-off option.
    ''' </summary>
    Public Function ShowSystemDialog(ByVal DeviceSupports60Hz As Boolean, ByVal DeviceSupportPowerCutOff As Boolean, ByVal CurrentLeakBorder_mA As Integer) As System.Windows.Forms.DialogResult

        ' The form is sized to fit the buttons and panCommon, then centred on the primary screen.
        ' For example, an 800 pixel wide screen and a 640 pixel wide form give X = 400 - 320 = 80.
        Me.Height = btnExit.Top + btnEnter.Height + 5
        Me.Width = panCommon.Left + panCommon.Width + 2
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        ' All three other panels are moved onto panCommon so the pages overlap exactly. Switching
        ' pages then only changes which panel is visible.
        With panExtented
            .Location = panCommon.Location
        End With
        With panNVS
            .Location = panCommon.Location
        End With
        With panNVSServerGateway
            .Location = panCommon.Location
        End With

        With cmbLanguage
            ' Languages are added in the order GetLanguages returns them. The index conversion to
            ' and from LanguageNo depends on that order.
            For Each Language As LanguageItem In Base.Language.GetLanguages
                .ItemAdd(Language)
            Next
        End With

        ' TempUnit is stored as the item index: 0 for Celcius, 1 for Fahrenheit.
        With cmbTempUnit
            .ItemAdd("Celcius")
            .ItemAdd("Fahrenheit")
        End With

        ' Loading builds the text "<value> V" to select an item, and saving splits it at the
        ' space. Each entry must therefore keep the format of a number, one space, then V, as in
        ' "230 V".
        With cmbMainsVoltage
            .ItemAdd("115 V")
            .ItemAdd("120 V")
            .ItemAdd("200 V")
            .ItemAdd("220 V")
            .ItemAdd("230 V")
            .ItemAdd("240 V")
        End With
        ' MainsFrequency is stored as the index, so 0 means 50 Hz and 1 means 60 Hz.
        With cmbMainsFrequency
            .ItemAdd("50 Hz")
            .ItemAdd("60 Hz")
        End With
        With cmbMainsConnector
            .ItemAdd("16 A")
            .ItemAdd("32 A")
            .ItemAdd("63 A")
        End With

        ' StartType is stored as the position in this list. Reordering these items changes the
        ' meaning of values already saved.
        With cmbStartType
            .ItemAdd(Base.Language.GetText("optStartTypeNormal", "Normal"))
            .ItemAdd(Base.Language.GetText("optStartTypeDirect", "Direkt"))
            .ItemAdd(Base.Language.GetText("optStartTypeDirectWithReduction", "Direkt (Abs.)"))
            .ItemAdd(Base.Language.GetText("optStartTypeTimer", "Timer"))
            .ItemAdd(Base.Language.GetText("optStartTypeNoDiag", "Ohne Diagnose"))
        End With

        ' StartUserLevel is stored as the index, from 0 to 2, in this order.
        With cmbStartLevel
            .ItemAdd("Level 0")
            .ItemAdd(Base.Language.GetText("AccessLevelUser", "Bediener"))
            .ItemAdd(Base.Language.GetText("AccessLevelSetupMan", "Einrichter"))
        End With

        ' SensorType is stored as the item index and compared with Device.eSensorType values. The
        ' L entry sits at the third position only when the hardware supports it.
        With cmbSensorType
            .ItemAdd("Fe-CuNi (J)")
            .ItemAdd("NiCr-Ni (K)")
            If clsPlattformDependent.Hardware.SupportsSensorType(Device.eSensorType.Typ_L) Then
                .ItemAdd("NiCr-Ni (L)")
            End If
            ' The sensor type selector and its label are visible only if the hardware supports
            ' switching sensors or the current user is an admin.
            If clsPlattformDependent.Hardware.SupportSensorTypeSwitch Or Base.UserLevel = SellatorBase.eUserLevel.ulAdmin Then
                Me.labSensorType.Visible = True
                .Visible = True
            Else
                Me.labSensorType.Visible = False
                .Visible = False
            End If

        End With
        ' AlarmContactTwoUse is stored as the index in this list.
        With cmbAlarm2Use
            .ItemAdd(Base.Language.GetText("Alarm2Opt1", "Boost"))
            .ItemAdd(Base.Language.GetText("Alarm2Opt2", "Produktion"))
            .ItemAdd(Base.Language.GetText("Alarm2Opt3", "Leckage"))
            .ItemAdd(Base.Language.GetText("Alarm2Opt4", "Monitor Zones"))
            .ItemAdd(Base.Language.GetText("Alarm2Opt5", "Absenkung"))
        End With



        ' Index 0 ("---") in each protocol combo means no protocol. Later code compares the serial
        ' SelectedIndex directly with Protocols.eProtocols values, so the order of the non-TCP
        ' protocols from Protocols must line up with that enum.
        cmbSettingsSerial.ItemAdd("---")
        cmbSettingsSerial.SelectedIndex = 0
        cmbSettingsSerial.Enabled = False
        ' The serial list gets every protocol whose interface type is not TCP. ProtocolSerial is
        ' saved as the index within this filtered list.
        With cmbProtocolsSerial
            .ItemAdd("---")
            Dim availableSerialProtocols As New Protocols(Base)
            For Each Protocol As IProtocol In availableSerialProtocols
                If Protocol.InterfaceTyp <> Protocols.eInterfaceTyp.itTCP Then
                    .ItemAdd(Protocol)
                End If
            Next
        End With

        cmbSettingsEthernet.ItemAdd("---")
        cmbSettingsEthernet.SelectedIndex = 0
        cmbSettingsEthernet.Enabled = False
        ' The Ethernet list gets only TCP protocols. ProtocolEthernet is saved as the index within
        ' this filtered list.
        With cmbProtocolsEthernet
            .ItemAdd("---")
            Dim availableSerialProtocols As New Protocols(Base)
            For Each Protocol As IProtocol In availableSerialProtocols
                If Protocol.InterfaceTyp = Protocols.eInterfaceTyp.itTCP Then
                    .ItemAdd(Protocol)
                End If
            Next
        End With

        ' NoToolServer (never) disables btnSetServer in CHeckToolServerButton.
        With cmbForceToolServer
            .ItemAdd(Base.Language.GetText("optToolServerOptional", "Optional"))
            .ItemAdd(Base.Language.GetText("optToolServerNever", "Deaktiviert"))
            .ItemAdd(Base.Language.GetText("optToolServerForced", "Immer"))
        End With

        Me.btnSetDefaultGateway.Visible = True
        Me.labDefaultGateway.Visible = True

        ' Matches the visibility of the serial protocol controls and the first zone field to the
        ' current Ethernet selection. EthernetProtocol_Changed repeats this whenever the Ethernet
        ' protocol changes.
        CheckOPCUAEnableDisable()

        ' The explorer and phase import buttons are shown only to admins. They, and the other
        ' actions that change the system, are enabled only while OperationMode is
        ' RegulationZonesOff.
        Me.btnExplorer.Visible = (Base.UserLevel = SellatorBase.eUserLevel.ulAdmin)
        Me.btnExplorer.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff
        Me.btnImportPhaseDefinition.Visible = (Base.UserLevel = SellatorBase.eUserLevel.ulAdmin)
        Me.btnImportPhaseDefinition.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff
        Me.chkPowerCutOff.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff


        Me.chkPowerCutOff.Visible = DeviceSupportPowerCutOff
        Me.labPowerCutOff.Visible = DeviceSupportPowerCutOff

        Me.btnMasterClear.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff
        Me.btnFTPSettings.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff
        Me.btnIpSettings.Enabled = Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff

        With Base.SystemSettings
            Dim tmpClb As String = ""
            Select Case CurrentLeakBorder_mA
                Case 0
                    tmpClb = " (CLB: NA)"
                Case -1
                    tmpClb = " (CLB: NS)"
                Case Else
                    tmpClb = " (CLB: " & CurrentLeakBorder_mA.ToString & "mA)"
            End Select


            Me.chkPowerCutOff.Checked = .PowerCutOff

            cmbLanguage.SelectedIndex = .LanguageNo - 1 'Language Tabelle beginnt bei 1! Combobox also um einer verschoben
            cmbTempUnit.SelectedIndex = .TempUnit
            cmbMainsVoltage.SelectedItem = .MainsVoltage.ToString & " V"

            ' On a device without 60 Hz, 50 Hz is selected and the combo is locked. Pressing OK
            ' then stores MainsFrequency as 0.
            If DeviceSupports60Hz Then
                cmbMainsFrequency.SelectedIndex = .MainsFrequency
            Else
                cmbMainsFrequency.SelectedIndex = 0
                cmbMainsFrequency.Enabled = False
            End If
            cmbMainsConnector.SelectedIndex = .MainsConnector
            chkAlarmContactInverse.Checked = .AlarmContactInverse
            chkAlarm2ContactInverse.Checked = .Alarm2ContactInverse
            chkAlarmContactOnLeak.Checked = .AlarmContactOnLeak
            chkExternalReductionInverse.Checked = .ExternalReductionInverse
            chkExternalReductionLockIn.Checked = .ExternalReductionLockIn

            cmbStartLevel.SelectedIndex = .StartUserLevel

            ' If the combo rejects a stored StartType, the selection falls back to the first entry
            ' (Normal) instead of stopping the dialog.
            Try
                cmbStartType.SelectedIndex = .StartType
            Catch ex As Exception
                cmbStartType.SelectedIndex = 0
            End Try
            cmbForceToolServer.SelectedIndex = .ForceToolServer

            ' A stored L sensor type on hardware without L support would point past the list, so
            ' the first entry is selected instead.
            If .SensorType = Device.eSensorType.Typ_L And Not clsPlattformDependent.Hardware.SupportsSensorType(Device.eSensorType.Typ_L) Then
                cmbSensorType.SelectedIndex = 0
            Else
                cmbSensorType.SelectedIndex = .SensorType
            End If

            chkUSBLogon.Checked = .isUSBLogonPossible
            cmbAlarm2Use.SelectedIndex = .AlarmContactTwoUse
            cmbProtocolsSerial.SelectedIndex = .ProtocolSerial
            cmbProtocolsEthernet.SelectedIndex = .ProtocolEthernet

            ' The Ethernet settings string is selected by its value, not its index, from the list
            ' the Ethernet protocol selection put into the combo.
            cmbSettingsEthernet.SelectedItem = .ProtocolSettingsEthernet

            'Die Settings Combo Box aktualisieren
            Dim isSerialSettingsSet As Boolean = False
            ' The stored serial settings string is used only if the selected protocol lists it
            ' among its PossibleSettingStrings. Otherwise the protocol's first setting is
            ' selected. This runs after the protocol is selected, so a refill of the settings
            ' combo by SerialProtocol_Changed cannot replace it.
            If cmbProtocolsSerial.SelectedIndex > 0 Then
                Dim Protocol As IProtocol = cmbProtocolsSerial.SelectedItem
                For Each liStr As String In Protocol.PossibleSettingStrings
                    If liStr = .ProtocolSettingsSerial Then
                        isSerialSettingsSet = True
                    End If
                Next
                If isSerialSettingsSet Then
                    cmbSettingsSerial.SelectedItem = .ProtocolSettingsSerial
                Else
                    cmbSettingsSerial.SelectedItem = Protocol.PossibleSettingStrings(0)
                End If
            End If

            ' The monitor interface option is shown only when a serial or an Ethernet protocol
            ' other than "---" is selected.
            Me.labMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
            chkMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
            chkMonitorInterface.Checked = .MonitorInterfaceSetting

            ' The network interface controls are always hidden. Their selection is still saved to
            ' NetworkInterface and passed to the IP settings dialog.
            cmbNetworkInterface.Visible = False
            labNetworkInterface.Visible = False
            chkPWChange.Checked = .PWChangesAllowed

        End With

        ' Shows the flag for the language that was just preselected.
        ShowLanguageFlag()

        ' Translates the form after all controls are filled. Combo items that need translating
        ' were already built with GetText.
        Base.Language.TranslateForm(Me)

        m_ActualPage = ePage.PageCommon

        ' A Nothing sender leaves m_ActualPage as it is, so this call only sets up the panels and
        ' the page button states.
        HandlePanels(Nothing, Nothing)

        ' Modal. The code below runs only after one of the handlers, or the window itself, closes
        ' the form.
        Me.ShowDialog()

        ' Only OK copies the controls into SystemSettings. Cancel and Abort discard the edits in
        ' the controls, but not the changes that buttons have already applied directly.
        If Me.m_DialogResult = Windows.Forms.DialogResult.OK Then
            With Base.SystemSettings
                .PWChangesAllowed = chkPWChange.Checked

                .PowerCutOff = chkPowerCutOff.Checked

                .LanguageNo = cmbLanguage.SelectedIndex + 1 'Language Tabelle beginnt bei 1! Combobox also um einer verschoben
                .TempUnit = cmbTempUnit.SelectedIndex
                ' For example, the item "230 V" splits into "230", which is assigned to
                ' MainsVoltage.
                .MainsVoltage = cmbMainsVoltage.SelectedItem.ToString.Split(" ")(0) 'Mainsvoltage soll als integer abgespeichert werden
                .MainsFrequency = cmbMainsFrequency.SelectedIndex
                .MainsConnector = cmbMainsConnector.SelectedIndex
                .AlarmContactInverse = chkAlarmContactInverse.Checked
                .Alarm2ContactInverse = chkAlarm2ContactInverse.Checked
                .ExternalReductionInverse = chkExternalReductionInverse.Checked
                .AlarmContactOnLeak = chkAlarmContactOnLeak.Checked
                .StartUserLevel = cmbStartLevel.SelectedIndex
                .StartType = cmbStartType.SelectedIndex
                .SensorType = cmbSensorType.SelectedIndex
                .isUSBLogonPossible = chkUSBLogon.Checked
                .AlarmContactTwoUse = cmbAlarm2Use.SelectedIndex

                .ProtocolSerial = cmbProtocolsSerial.SelectedIndex
                ' The settings strings are cleared first and filled only when a real protocol is
                ' selected, so the "---" placeholder is never stored.
                .ProtocolSettingsSerial = ""
                If .ProtocolSerial > 0 Then .ProtocolSettingsSerial = cmbSettingsSerial.SelectedItem
                .ProtocolEthernet = cmbProtocolsEthernet.SelectedIndex
                .ProtocolSettingsEthernet = ""
                If .ProtocolEthernet > 0 Then .ProtocolSettingsEthernet = cmbSettingsEthernet.SelectedItem

                'Festlegen, welche steuerungsrelevante Einstellung für einen Start verwendet wird.
                .FirstDisplayZoneNo = 1
                ' Both values are reset to 1 first so that only the field of the active protocol
                ' carries the entry.
                .DeviceID = 1
                ' These branches use the same conditions as CheckFirstZoneNoEntry: Koax writes the
                ' field to DeviceID, and ModbusRTU with the second settings entry writes it to
                ' FirstDisplayZoneNo. The text is converted implicitly to the numeric setting.
                Select Case cmbProtocolsSerial.SelectedIndex
                    Case Protocols.eProtocols.Koax  'RKL / Koax
                        .DeviceID = txtFirstZoneNo.Text
                    Case Protocols.eProtocols.ModbusRTU
                        If cmbSettingsSerial.SelectedIndex = 1 Then 'Slave
                            .FirstDisplayZoneNo = txtFirstZoneNo.Text
                        End If
                End Select

                .NetworkInterface = cmbNetworkInterface.SelectedItem

                .ExternalReductionLockIn = chkExternalReductionLockIn.Checked
                .MonitorInterfaceSetting = chkMonitorInterface.Checked
                .ForceToolServer = cmbForceToolServer.SelectedIndex
                ' Save runs once, after every field has been assigned.
                .Save()
            End With
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' If nothing is selected (index -1), the current flag picture stays.
    ''' </summary>
    Private Sub ShowLanguageFlag()
        If cmbLanguage.SelectedIndex <> -1 Then
            Dim selectedLanguageItem As LanguageItem = cmbLanguage.SelectedItem
            picFlag.Image = selectedLanguageItem.Image
        End If
    End Sub

    Private Sub frmSystem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Marks the result as OK, which is the only result that makes ShowSystemDialog save the
    ''' settings.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        m_DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks the result as Cancel, so ShowSystemDialog returns without saving.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the flag picture in step with the language the user picks.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As System.Int32) Handles cmbLanguage.SelectedIndexChanged
        ShowLanguageFlag()
    End Sub

    ''' <summary>
    ''' Starts Explorer.exe with no arguments. The button is visible only to admins and enabled only
    ''' while the zones are off.
    ''' </summary>
    Private Sub btnExplorer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExplorer.Click
        Dim appPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)


        Dim StartProg As New System.Diagnostics.Process
        StartProg.StartInfo = New System.Diagnostics.ProcessStartInfo("Explorer.exe", "")
        StartProg.Start()

    End Sub

    ''' <summary>
    ''' Resets the passwords at once, whether the dialog later ends with OK or Cancel. The button is
    ''' then disabled for the rest of this dialog.
    ''' </summary>
    Private Sub btnPWReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPWReset.Click
        Base.SystemSettings.ResetPasswords()
        btnPWReset.Enabled = False
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelpBox(SellatorBase.eHelpTyp.htSystemSetting)
    End Sub

    ''' <summary>
    ''' Opens the date and time dialog on its own. Nothing it does depends on this dialog's result.
    ''' </summary>
    Private Sub btnDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateTime.Click
        Dim frmDT As New frmSystemDateTime
        frmDT.ShowSystemDateTimeDialog()


    End Sub

    ''' <summary>
    ''' After the user confirms, this writes the flag file DoMasterClear.txt in the application path
    ''' and closes with Abort, so none of the settings edited here are saved.
    ''' </summary>
    Private Sub btnMasterClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMasterClear.Click
        If ShowMessagebox(Base.Language.GetText("msgDoMasterClear", "Master clear ausführen?"), "Master clear", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

            Dim MasterClearFileFlagInfo As New IO.FileInfo(IO.Path.Combine(Base.ApplicationPath, "DoMasterClear.txt"))
            ' An existing flag file is left untouched. AppendText creates the file when it is
            ' missing.
            If Not MasterClearFileFlagInfo.Exists Then
                Dim objFileWriter As IO.StreamWriter = MasterClearFileFlagInfo.AppendText()
                objFileWriter.WriteLine("This is a telroZo FLAG")
                objFileWriter.WriteLine("The user want to do a master clear at next device start!")
                objFileWriter.Close()
                objFileWriter = Nothing
            End If
            MasterClearFileFlagInfo = Nothing

            m_DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Compares the selected index with eForceToolServer.NoToolServer. The item order in
    ''' cmbForceToolServer must therefore match that enum's values.
    ''' </summary>
    Private Sub CHeckToolServerButton()
        btnSetServer.Enabled = (Me.cmbForceToolServer.SelectedIndex <> SellatorBase.eForceToolServer.NoToolServer)
    End Sub

    ''' <summary>
    ''' Both controls are hidden first and shown again only for Koax or for ModbusRTU with the
    ''' second settings entry. Every other protocol, or no protocol, leaves them hidden.
    ''' </summary>
    Private Sub CheckFirstZoneNoEntry()

        Me.labFirstZoneNo.Visible = False
        Me.txtFirstZoneNo.Visible = False

        ' While the serial protocol combo is hidden (OPCUA on Ethernet), the field stays hidden
        ' whatever serial protocol is still selected.
        If Not cmbProtocolsSerial.Visible Then Exit Sub

        Select Case cmbProtocolsSerial.SelectedIndex
            Case Protocols.eProtocols.Koax  'RKL Koax
                Me.labFirstZoneNo.Text = Base.Language.GetText("labDeviceID", "Geräte ID:")
                ' The field is filled from the stored DeviceID. It is written back to DeviceID
                ' only when the dialog ends with OK.
                Me.txtFirstZoneNo.EnableAutoEdit(Me.labFirstZoneNo.Text, "", Base.SystemSettings.DeviceID, False, 1, 99, False)
                Me.labFirstZoneNo.Visible = True
                Me.txtFirstZoneNo.Visible = True
            Case Protocols.eProtocols.ModbusRTU 'ModbusRTU
                If cmbSettingsSerial.SelectedIndex = 1 Then 'Slave
                    Me.labFirstZoneNo.Text = Base.Language.GetText("labFirstZoneNo", "Erste Zonen Nr.:")
                    ' The last numeric argument shrinks with the zone count. For example, with
                    ' DeviceZoneCount 24 it is 99 - 24 = 75.
                    Me.txtFirstZoneNo.EnableAutoEdit(Me.labFirstZoneNo.Text, "", Base.SystemSettings.FirstDisplayZoneNo, False, 1, 99 - Base.SystemSettings.DeviceZoneCount, False)
                    Me.labFirstZoneNo.Visible = True
                    Me.txtFirstZoneNo.Visible = True
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the enabled state of btnSetServer in step with the tool server mode.
    ''' </summary>
    Private Sub cmbForceToolServer_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As System.Int32) Handles cmbForceToolServer.SelectedIndexChanged
        CHeckToolServerButton()
    End Sub

    Private Sub SerialProtocol_Changed(ByVal Sender As Object, ByVal NewSelectedIndex As System.Int32) Handles cmbProtocolsSerial.SelectedIndexChanged

        With cmbSettingsSerial

            ' No protocol (index 0 or less) resets the settings combo to a disabled "---". A real
            ' protocol refills it from PossibleSettingStrings and selects the protocol's
            ' DefaultSettingString.
            If NewSelectedIndex <= 0 Then
                .ItemsClear()
                .ItemAdd("---")
                .SelectedIndex = 0
                .Enabled = False
            Else
                Dim Protocol As IProtocol = cmbProtocolsSerial.SelectedItem
                .ItemsClear()
                For Each liStr As String In Protocol.PossibleSettingStrings
                    .ItemAdd(liStr)
                Next
                .SelectedItem = Protocol.DefaultSettingString
                .Enabled = True
            End If

        End With

        ' The name comparison ignores case. The first zone field depends on the serial protocol
        ' and is refreshed only when this combo raised the event.
        If CType(Sender, Control).Name.ToUpper = "cmbProtocolsSerial".ToUpper Then CheckFirstZoneNoEntry()

        Me.labMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
        chkMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
    End Sub


    ''' <summary>
    ''' btnFTPSettings is hidden first and shown again with a caption that depends on the protocol.
    ''' btnFTPSettings_Click chooses its action from that caption, so the substrings in these
    ''' captions must stay in step with it.
    ''' </summary>
    Private Sub EthernetProtocol_Changed(ByVal Sender As Object, ByVal NewSelectedIndex As System.Int32) Handles cmbProtocolsEthernet.SelectedIndexChanged
        Dim OPCUA_ok As Boolean = True
        btnFTPSettings.Visible = False
        With cmbSettingsEthernet

            If NewSelectedIndex <= 0 Then
                .ItemsClear()
                .ItemAdd("---")
                .SelectedIndex = 0
                .Enabled = False
            Else
                Dim Protocol As IProtocol = cmbProtocolsEthernet.SelectedItem
                .ItemsClear()
                For Each liStr As String In Protocol.PossibleSettingStrings
                    .ItemAdd(liStr)
                Next
                .SelectedItem = Protocol.DefaultSettingString
                .Enabled = True
                ' Both of the first two branches set the same caption. A name containing "Std."
                ' gets the FTP import caption, and a name containing "OPCUA" gets the caption that
                ' opens the OPCUA IP dialog.
                If Protocol.Name = "Standard" And Protocol.ToString.Contains("Moxa") Then
                    btnFTPSettings.Text = "Import Moxa Set"
                    btnFTPSettings.Visible = True
                ElseIf Protocol.ToString.Contains("Moxa") Then
                    btnFTPSettings.Text = "Import Moxa Set"
                    btnFTPSettings.Visible = True
                ElseIf Protocol.Name.Contains("Std.") Then
                    btnFTPSettings.Text = "Import FTP Set"
                    btnFTPSettings.Visible = True
                ElseIf Protocol.Name.Contains("OPCUA") And OPCUA_ok Then
                    btnFTPSettings.Text = "OPCUA IP"
                    btnFTPSettings.Visible = True
                End If

            End If

        End With

        Me.labMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
        chkMonitorInterface.Visible = ((Me.cmbProtocolsSerial.SelectedIndex <> 0) Or (Me.cmbProtocolsEthernet.SelectedIndex <> 0))
        ' The OPCUA test runs again because an Ethernet protocol change can hide or show the
        ' serial controls.
        CheckOPCUAEnableDisable()
    End Sub

    ''' <summary>
    ''' An Ethernet protocol whose name contains "OPCUA" hides the serial protocol and settings
    ''' controls. Any other case shows them. The serial selection is kept even while hidden and is
    ''' still saved on OK. Either way, the first zone field is refreshed afterwards, because it
    ''' depends on whether the serial combo is visible.
    ''' </summary>
    Private Sub CheckOPCUAEnableDisable()
        If cmbProtocolsEthernet.SelectedIndex > 0 Then
            Dim EthernetProtocol As IProtocol = cmbProtocolsEthernet.SelectedItem
            If Not EthernetProtocol Is Nothing Then
                If EthernetProtocol.Name.Contains("OPCUA") Then
                    cmbSettingsSerial.Visible = False
                    cmbProtocolsSerial.Visible = False
                    labProtocol.Visible = False
                    labSettings.Visible = False
                    CheckFirstZoneNoEntry()
                    Exit Sub
                End If
            End If
        End If
        cmbSettingsSerial.Visible = True
        cmbProtocolsSerial.Visible = True
        labProtocol.Visible = True
        labSettings.Visible = True
        CheckFirstZoneNoEntry()
    End Sub

    ''' <summary>
    ''' The ModbusRTU first zone field depends on which serial settings entry is selected, so it is
    ''' rechecked on every change.
    ''' </summary>
    Private Sub cmbSettings_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As System.Int32) Handles cmbSettingsSerial.SelectedIndexChanged
        CheckFirstZoneNoEntry()
    End Sub

    ''' <summary>
    ''' Opens the IP settings dialog for the selected network interface. Its result is not used by
    ''' this form.
    ''' </summary>
    Private Sub btnIpSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIpSettings.Click
        Dim frmIPSets As New frmIPSettings
        frmIPSets.ShowIPSettingsDialog(cmbNetworkInterface.SelectedItem)


    End Sub

    Private Sub frmSystem_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' The page buttons are disabled at both ends, so m_ActualPage stays within ePage. Sender must
    ''' be a SellatorButton.
    ''' </summary>
    Private Sub HandlePanels(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageRight.Click, btnPageLeft.Click

        ' A Nothing sender (from ShowSystemDialog) skips the page step. Otherwise the button name,
        ' compared in upper case, moves the page by one in either direction.
        If Not sender Is Nothing Then
            Select Case CType(sender, SellatorButton).Name.ToUpperInvariant
                Case "BTNPAGERIGHT"
                    m_ActualPage += 1
                Case "BTNPAGELEFT"
                    m_ActualPage -= 1
            End Select
        End If


        ' The page buttons are disabled at the ends. On the last page Right is off, and on
        ' PageCommon Left is off.
        If m_ActualPage = ePage.PageServerandGateway Then
            btnPageRight.Enabled = False
            btnPageLeft.Enabled = True
        ElseIf m_ActualPage = ePage.PageCommon Then
            btnPageRight.Enabled = True
            btnPageLeft.Enabled = False
        Else
            btnPageRight.Enabled = True
            btnPageLeft.Enabled = True
        End If

        ' All panels are hidden first, so exactly one stacked page is visible afterwards.
        panCommon.Visible = False
        panExtented.Visible = False
        panNVS.Visible = False
        panNVSServerGateway.Visible = False

        Select Case m_ActualPage
            Case ePage.PageCommon
                panCommon.Visible = True
            Case ePage.PageExtented
                panExtented.Visible = True
            Case ePage.PageTCPIPandNVS
                panNVS.Visible = True
            Case ePage.PageServerandGateway
                panNVSServerGateway.Visible = True
        End Select


    End Sub

    ''' <summary>
    ''' Imports the phase definition file from the USB stick. Each outcome shows a fixed message: no
    ''' stick, file not found, import failed, or import finished.
    ''' </summary>
    Private Sub btnImportPhaseDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportPhaseDefinition.Click
        If Base.isUSBStickAvailable Then
            Dim PhaseDefinitionFileInfo As New IO.FileInfo(IO.Path.Combine(Base.USBStickDirName, Base.ZoneConnectors.PhaseDefinitionFilename))
            If PhaseDefinitionFileInfo.Exists Then
                If Base.ZoneConnectors.ImportPhaseDefinitionFile(PhaseDefinitionFileInfo) Then
                    ShowMessagebox("Import abgeschlossen", "Import L1 L2 L3", MessageBoxButtons.OK)
                Else
                    ShowMessagebox("Fehler beim Import", "Import L1 L2 L3", MessageBoxButtons.OK)
                End If
            Else
                ShowMessagebox("Datei nicht gefunden", "Import L1 L2 L3", MessageBoxButtons.OK)
            End If
        Else
            ShowMessagebox("USB Stick nicht vorhanden", "Import L1 L2 L3", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' The action depends on the caption set by EthernetProtocol_Changed. A caption containing
    ''' "OPCUA" opens the IP dialog for the OPCUA address, and any other caption imports a
    ''' definition file from the USB stick.
    ''' </summary>
    Private Sub btnFTPSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTPSettings.Click
        Dim OPCUA_ok As Boolean = True
        If btnFTPSettings.Text.Contains("OPCUA") And OPCUA_ok Then
            Dim ip As String
            Dim subn As String
            Dim frmIPSets As New frmIPSettings
            ' The dialog starts from the stored OPCUA IP and subnet. On OK the two variables are
            ' assigned straight to SystemSettings, whether this dialog later ends with OK or not.
            ip = Base.SystemSettings.SerialOPCUA_IP
            subn = Base.SystemSettings.SerialOPCUA_Subnet
            If frmIPSets.ShowIPSettingsDialog(ip, subn) = Windows.Forms.DialogResult.OK Then
                Base.SystemSettings.SerialOPCUA_IP = ip
                Base.SystemSettings.SerialOPCUA_Subnet = subn
            End If
        Else
            ' Every caption without the second vendor literal, including "Import FTP Set", is
            ' treated as the Modbus FTP import.
            Dim isModbusFTP As Boolean = Not btnFTPSettings.Text.Contains("Moxa")
            If Base.isUSBStickAvailable Then
                Dim DefinitionFileInfo As IO.FileInfo
                If isModbusFTP Then
                    DefinitionFileInfo = New IO.FileInfo(IO.Path.Combine(Base.USBStickDirName, Base.SystemSettings.ModBusFTPDefinitionFilename))
                Else
                    DefinitionFileInfo = New IO.FileInfo(IO.Path.Combine(Base.USBStickDirName, Base.SystemSettings.MoxaDefinitionFilename))
                End If
                If DefinitionFileInfo.Exists Then
                    Dim resFlag As Boolean
                    If isModbusFTP Then
                        ' The settings are loaded only after a successful import. resFlag is true
                        ' only if both steps succeed.
                        resFlag = Base.SystemSettings.ImportModbusFTPSettings(DefinitionFileInfo)
                        If resFlag Then resFlag = Base.SystemSettings.LoadModbusFTPSettings()
                    Else
                        resFlag = Base.SystemSettings.ImportMoxaSettings(DefinitionFileInfo)
                        If resFlag Then resFlag = Base.SystemSettings.LoadMoxaSettings()
                    End If
                    If resFlag Then
                        If isModbusFTP Then
                            ShowMessagebox("Import abgeschlossen", "Import Modbus FTP Settings", MessageBoxButtons.OK)
                        Else
                            ShowMessagebox("Import abgeschlossen", "Import Moxa Settings", MessageBoxButtons.OK)
                        End If
                    Else
                        If isModbusFTP Then
                            ShowMessagebox("Fehler beim Import", "Import Modbus FTP Settings", MessageBoxButtons.OK)
                        Else
                            ShowMessagebox("Fehler beim Import", "Import Moxa Settings", MessageBoxButtons.OK)
                        End If
                    End If
                Else
                    If isModbusFTP Then
                        ShowMessagebox("Datei nicht gefunden", "Import Modbus FTP Settings", MessageBoxButtons.OK)
                    Else
                        ShowMessagebox("Datei nicht gefunden", "Import Moxa Settings", MessageBoxButtons.OK)
                    End If
                End If
            Else
                If isModbusFTP Then
                    ShowMessagebox("USB Stick nicht vorhanden", "Import Modbus FTP Settings", MessageBoxButtons.OK)
                Else
                    ShowMessagebox("USB Stick nicht vorhanden", "Import Moxa Settings", MessageBoxButtons.OK)
                End If
            End If
        End If
    End Sub

    Private Sub labAlarmContactInverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labAlarmContactInverse.Click

    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The dialog starts with empty strings. On OK the new NVS address and mask are stored, and the
    ''' NVS server is stopped and then started again on the new address with the stored port.
    ''' </summary>
    Private Sub btnNVSIPSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNVSIPSet.Click
        Dim frmIPSets As New frmIPSettings
        Dim ip As String = ""
        Dim subn As String = ""
        If frmIPSets.ShowNVSIPSettingsDialog(ip, subn) = Windows.Forms.DialogResult.OK Then
            Base.SystemSettings.NVSAddress = ip
            Base.SystemSettings.NVSSubNetMask = subn
            Hardware.NVSController.StopServer()
            Hardware.NVSController.StartServer(ip, Base.SystemSettings.NVSPort)
        End If

    End Sub

    Private Sub btnNVSIPChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNVSIPChange.Click
        ' Changing the device IP requires a connected NVS controller with no cycle started.
        If Hardware.NVSController.isConnected = False Or Hardware.NVSController.isCycleStarted = True Then
            ShowMessagebox(Base.Language.GetText("msgNotConnectedOrCycleStarted", "Nicht verbunden oder Zyklus bereits gestartet!"), Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
            Exit Sub
        End If
        Dim frmIPSets As New frmIPSettings
        Dim ip As String = ""
        Dim subn As String = ""
        If frmIPSets.ShowNVSIPSettingsDialog(ip, subn) = Windows.Forms.DialogResult.OK Then
            ' The same check runs again after the modal dialog, because the connection or cycle
            ' state may have changed while it was open.
            If Hardware.NVSController.isConnected = False Or Hardware.NVSController.isCycleStarted = True Then
                ShowMessagebox(Base.Language.GetText("msgNotConnectedOrCycleStarted", "Nicht verbunden oder Zyklus bereits gestartet!"), Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                Exit Sub
            End If


            ' The stored address is changed and the server restarted only if SendNewIP succeeds.
            ' Otherwise the old settings stay and an error message is shown.
            If Hardware.NVSController.SendNewIP(ip, subn, "192.168.1.1") Then
                Base.SystemSettings.NVSAddress = ip
                Base.SystemSettings.NVSSubNetMask = subn
                Hardware.NVSController.StopServer()
                Hardware.NVSController.StartServer(ip, Base.SystemSettings.NVSPort)
            Else
                ShowMessagebox(Base.Language.GetText("msgNVSIPFail", "GeräteIP konnte nicht geändert werden"), Base.Language.GetText("HeaderNVSIPFailHeader", "Fehler bei IP Änderung"), MessageBoxButtons.AbortRetryIgnore)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog edits the DMS address list, the subnet list and the selected index together.
    ''' listIndex must be a valid index into both arrays after the dialog returns.
    ''' </summary>
    Private Sub btnDMSIPSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDMSIPSet.Click
        Dim frmIPSets As New frmIPSettings
        Dim ipList() As String = Base.SystemSettings.DmsMultipleIpList
        Dim subList() As String = Base.SystemSettings.DmsMultipleSubList
        Dim listIndex As Integer = Base.SystemSettings.DmsSelectedIpIndex


        Dim displayStrings() As String = Base.SystemSettings.DmsDisplayStrings

        If frmIPSets.ShowIPSettingsDialogDMS(ipList, subList, listIndex, displayStrings) = Windows.Forms.DialogResult.OK Then
            Base.SystemSettings.DmsMultipleIpList = ipList
            Base.SystemSettings.DmsMultipleSubList = subList

            Base.SystemSettings.DmsSelectedIpIndex = listIndex

            ' The selected list entry becomes the active DMS address. The server is then restarted
            ' on it with the stored DMS port.
            Base.SystemSettings.DMSIpAdress = ipList(listIndex)
            Base.SystemSettings.DMSSubNetMask = subList(listIndex)

            Hardware.DMSCtrl.StopServer()
            Hardware.DMSCtrl.StartServer(ipList(listIndex), Base.SystemSettings.DMSPort)
        End If
    End Sub

    Private Sub btnDMSIPChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDMSIPChange.Click
        ' Requires a connected DMS controller. This is checked again after the modal dialog
        ' because the connection may drop while it is open.
        If Hardware.DMSCtrl.isConnected = False Then
            ShowMessagebox(Base.Language.GetText("msgNotConnectedOrCycleStarted", "Nicht verbunden oder Zyklus bereits gestartet!"), Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
            Exit Sub
        End If

        Dim frmIPSets As New frmIPSettings
        Dim ip As String = Base.SystemSettings.DMSIpAdress
        Dim subn As String = Base.SystemSettings.DMSSubNetMask
        If frmIPSets.ShowIPSettingsDialogDMS(ip, subn) = Windows.Forms.DialogResult.OK Then

            If Hardware.DMSCtrl.isConnected = False Then
                ShowMessagebox(Base.Language.GetText("msgNotConnectedOrCycleStarted", "Nicht verbunden oder Zyklus bereits gestartet!"), Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                Exit Sub
            End If

            ' Only if SetNewIP succeeds are the active address and the selected entry in both
            ' lists replaced. The server is then restarted and the user is told that DMS needs a
            ' manual restart.
            If Hardware.DMSCtrl.SetNewIP(ip, subn) Then
                Base.SystemSettings.DMSIpAdress = ip
                Base.SystemSettings.DMSSubNetMask = subn

                Dim tmpIpList() As String = Base.SystemSettings.DmsMultipleIpList
                Dim tmpSubList() As String = Base.SystemSettings.DmsMultipleSubList

                tmpIpList(Base.SystemSettings.DmsSelectedIpIndex) = ip
                tmpSubList(Base.SystemSettings.DmsSelectedIpIndex) = subn

                ' The arrays are assigned back so the property setters run, whether or not the
                ' getters returned copies.
                Base.SystemSettings.DmsMultipleIpList = tmpIpList
                Base.SystemSettings.DmsMultipleSubList = tmpSubList

                Hardware.DMSCtrl.StopServer()
                Hardware.DMSCtrl.StartServer(ip, Base.SystemSettings.DMSPort)

                ShowMessagebox(Base.Language.GetText("msgDMSRestart", "Manueller Neustart von DMS nötig"), Base.Language.GetText("msgDMSRestartHeader", "Eingriff erforderlich"))
            End If
        End If
    End Sub

    Private Sub panNVS_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panNVS.Paint

    End Sub

    Private Sub labNetworkInterface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labNetworkInterface.Click

    End Sub

    ''' <summary>
    ''' The dialog starts from the stored tool server IP, which is replaced only on OK. The button
    ''' is disabled when the tool server mode is NoToolServer.
    ''' </summary>
    Private Sub btnSetServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetServer.Click
        Dim ip As String
        Dim frmIPSets As New frmIPSettings
        ip = Base.SystemSettings.ToolServerIP


        If frmIPSets.ShowGateWayOrServerIP(ip, True, False) = Windows.Forms.DialogResult.OK Then
            Base.SystemSettings.ToolServerIP = ip
        End If
    End Sub

    ''' <summary>
    ''' Reads the current default gateway and DHCP state from NetTools to fill the dialog. On OK the
    ''' new gateway is applied through NetTools at once, regardless of this dialog's result.
    ''' </summary>
    Private Sub btnSetDefaultGateway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDefaultGateway.Click
        Dim ip As String
        Dim isDHCPEnabled As Boolean
        ip = Base.NetTools.ReadDefaultGateway
        isDHCPEnabled = Base.NetTools.ReadIsDHCP
        Dim frmIPSets As New frmIPSettings
        If frmIPSets.ShowGateWayOrServerIP(ip, False, isDHCPEnabled) = Windows.Forms.DialogResult.OK Then
            Base.NetTools.SetNewDefaultGateway(ip)
        End If
    End Sub
End Class
