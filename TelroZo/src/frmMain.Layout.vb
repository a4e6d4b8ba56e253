' Switches the main window between its views, keeps the side panels and navigation buttons in step
' with the chosen view, and routes user actions (login, system and tool dialogs, grid, box and
' group clicks) to the matching dialogs. Every view control receives the active tool whenever the
' tool changes, and AdaptZoneCount pushes it again when the zone count changes.
' HandleContractorChange is the single place that sets the main and diagnostic contractor outputs.
' A latch in SystemState.ContractorOverwrite, set at startup and on triac, shutdown or watchdog
' events, blocks later requests unless a caller forces an overwrite. Editing rights for grid cells
' come from IsGridColumnEditable, which both click handling and grid rendering use.
Imports Sellator.SellatorBase

''' <summary>
''' Hauptform der Anwendung Sellator.
''' Stellt Elemente Hauptbildschirm und Leiste zur Verfügung.
''' </summary>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Declarations"

#End Region

#Region "Private Properties"

#End Region

#Region "GUI Layout Manager"

    ''' <summary>Zeigt die aktuelle Form für die entgegengesetzt einzuschalten ist.</summary>
    Private Sub HandleGUILayout(ByVal NewDisplayMode As eDisplayMode)

        ' Layout is suspended while many Visible and Location values change, so the form lays
        ' itself out once at ResumeLayout instead of after every change.
        Me.SuspendLayout()

        '-->Deaktivieren der verschiedenen Waterfalls
        m_SellatorBoxMain.Visible = False
        ' Every view is hidden first so that exactly one view, chosen by the Select below, is
        ' visible afterwards; a mode with no Case leaves all views hidden.
        m_SellatorTempWriter.Visible = False
        m_SellatorDiagnose.Visible = False
        m_SellatorGridMain.Visible = False
        m_SellatorMouldDoctor.Visible = False
        m_SellatorPictureView.Visible = False
        m_SellatorNVSCtrl.Visible = False
        m_SellatorDMS.Visible = False

        '-->entsprechende Ansicht freischalten
        Select Case NewDisplayMode
            Case eDisplayMode.dmMouldDoctor : m_SellatorMouldDoctor.Visible = True
            Case eDisplayMode.dmGrid : m_SellatorGridMain.Visible = True
            Case eDisplayMode.dmBox : m_SellatorBoxMain.Visible = True
            Case eDisplayMode.dmDiagnose : m_SellatorDiagnose.Visible = True
            Case eDisplayMode.dmTempWriter : m_SellatorTempWriter.Visible = True
            Case eDisplayMode.dmPictureView : m_SellatorPictureView.Visible = True
            Case eDisplayMode.dmNVSCtrl : m_SellatorNVSCtrl.Visible = True
            Case eDisplayMode.dmDMS : m_SellatorDMS.Visible = True
        End Select

        '-->Standard Anzeige
        Dim ShowLeft As Boolean = False
        ' These flags are applied only at the end of the method, so the branches below just decide
        ' whether the default panels and the boost and reduction buttons are shown.
        Dim ShowRight As Boolean = False
        Dim ShowBoost As Boolean = False
        Dim ShowReduct As Boolean = False

        '-->Alle Kontrollen unsichtbar machen
        PanelLeftDMS.Visible = False
        ' All mode-specific side panels and the timer labels start hidden; each branch below
        ' switches on only what its mode needs.
        labBoostTimer.Visible = False
        labReductionTimer.Visible = False
        panLeftDiag.Visible = False
        panLeftNVS.Visible = False
        panLeftTempWriter.Visible = False
        panRightDiag.Visible = False

        '===> Anzeige Unterscheidung nach Anzeigemodus <===
        If NewDisplayMode = eDisplayMode.dmMouldDoctor Then
            '-->Info Leiste anzeigen
            panLeftDiag.Location = panLeftDefault.Location
            ' Mould doctor panels take the screen position of the default panels, so the bar looks
            ' the same in every mode. Boost and reduction stay hidden because ShowBoost and
            ' ShowReduct remain False in this branch.
            panLeftDiag.Visible = True
            panRightDiag.Location = panRightDefault.Location
            panRightDiag.Visible = True
            ' The tool diagnostic button is offered only when the hardware reports diagnostics as
            ' Available.
            btnToolDiag.Visible = (clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available)
        ElseIf NewDisplayMode = eDisplayMode.dmNVSCtrl Then
            '-->NVS Anzeige
            panLeftNVS.Location = panLeftDefault.Location
            ' The NVS panel replaces the default left panel in place. The boost and reduction
            ' buttons and their timers stay available.
            panLeftNVS.Visible = True
            panRightDefault.Visible = True
            ShowBoost = True
            ShowReduct = True
            labReductionTimer.Visible = True
            labBoostTimer.Visible = True
        ElseIf NewDisplayMode = eDisplayMode.dmTempWriter Then
            '-->TempWriter Anzeige
            panLeftTempWriter.Location = panLeftDefault.Location
            panLeftTempWriter.Location = New Point(panLeftTempWriter.Location.X, panLeftTempWriter.Location.Y - 5) ' die Bar muss 5 Pixel höher sein, weil sonst die Scrollbar nicht bedient werden kann.
            panLeftTempWriter.Visible = True
            panRightDefault.Visible = True
            ShowBoost = True
            ShowReduct = True
            labReductionTimer.Visible = True
            labBoostTimer.Visible = True
        ElseIf NewDisplayMode = eDisplayMode.dmDMS Then
            '-->DMS Anzeige
            PanelLeftDMS.Location = panLeftDefault.Location
            PanelLeftDMS.Visible = True
            panRightDefault.Visible = True
            ShowBoost = True
            ShowReduct = True
            labReductionTimer.Visible = True
            labBoostTimer.Visible = True
            ' The DMS view gets a system beat and its activation call only when it is selected;
            ' neither happens while the view is hidden.
            m_SellatorDMS.SystemBeat()
            m_SellatorDMS.Activated()
        Else
            '-->Standard
            ShowLeft = True
            ' Every mode without its own branch (grid, box, diagnose, picture view) uses the
            ' default left and right panels.
            ShowRight = True
            ShowBoost = True
            ShowReduct = True
            labReductionTimer.Visible = True
            labBoostTimer.Visible = True
        End If

        '===> Enabled/Disabled von btnDisplayLeft & btnDisplayRight <===
        If NewDisplayMode = eDisplayMode.dmPictureView Then
            ' The branches are tested in order, so the first matching mode wins. The picture view
            ' can only move to the left.
            btnDisplayRight.Enabled = False
            btnDisplayLeft.Enabled = True
        ElseIf ((NewDisplayMode = eDisplayMode.dmTempWriter) And (Not clsMain.isSellatorPictureViewFeatureEnabled)) Then
            btnDisplayRight.Enabled = False
            btnDisplayLeft.Enabled = True
        ElseIf ((NewDisplayMode = eDisplayMode.dmTempWriter) And (clsMain.isSellatorPictureViewFeatureEnabled) And (Not m_Tools.ActiveTool.isLeastOnePictureViewDefined)) Then
            btnDisplayRight.Enabled = False
            btnDisplayLeft.Enabled = True
        ElseIf NewDisplayMode = eDisplayMode.dmGrid Then
            ' All five conditions must hold to allow moving left from the grid. For example, with
            ' the feature on, zones off, setup level and diagnostics available, a single slave
            ' zone (SlaveZoneCount = 1) still disables the button.
            If (clsMain.isSellatorMouldDoctorFeatureEnabled) And (clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff) And (clsMain.Base.UserLevel >= eUserLevel.ulSetupMan) And (clsMain.Base.SystemSettings.SlaveZoneCount = 0) And (clsMain.Hardware.SupportsHardwareDiagnostic <> Device.eHardwareDiagnosticAvailible.NotAvailable) Then
                btnDisplayLeft.Enabled = True
            Else
                btnDisplayLeft.Enabled = False
            End If
            btnDisplayRight.Enabled = True
        ElseIf NewDisplayMode = eDisplayMode.dmMouldDoctor Then
            ' The mould doctor can only be left to the right.
            btnDisplayLeft.Enabled = False
            btnDisplayRight.Enabled = True
        ElseIf ((NewDisplayMode = eDisplayMode.dmDiagnose) AndAlso (clsMain.Base.AdvancedSettings.isDefiniedHideTempWriter AndAlso (clsMain.Base.AdvancedSettings.HideTempWriter))) Then
            ' When the advanced settings define and set HideTempWriter, moving right from the
            ' diagnose view is blocked.
            btnDisplayLeft.Enabled = True
            btnDisplayRight.Enabled = False
        Else
            btnDisplayLeft.Enabled = True
            btnDisplayRight.Enabled = True
        End If

        '-->aktuellen Anzeigemodus merken
        m_DisplayMode = NewDisplayMode

        '-->Kontrollen anzeigen
        panLeftDefault.Visible = ShowLeft
        ' The default panels and boost and reduction buttons get their final visibility here. This
        ' overrides any Visible value the branches set on panRightDefault.
        panRightDefault.Visible = ShowRight
        btnBoost.Visible = ShowBoost
        btnReduction.Visible = ShowReduct

        Me.ResumeLayout()
        ' Invalidate forces a repaint after the layout resumes, so hidden views do not leave stale
        ' pixels.
        Me.Invalidate()

    End Sub

#End Region

#Region "Login/Logout"

    ''' <summary>Mögliche Benutzerlogin bzw. -logouthandlungen.</summary>
    Private Sub HandleLoginLogout(Optional ByVal Inital As Boolean = False)
        ' With Inital = True, nothing is logged on or off; only the buttons and status bar below
        ' are refreshed to match the current user.
        If Inital = False Then
            If clsMain.Base.IsUserLoggedOn Then
                ' A logged-on user is always logged off on a button press, without a dialog.
                clsMain.Base.Logoff() 'force
                m_SellatorGridMain.Refresh()
            Else
                ' A USB key logon is tried first; the logon dialog appears only when it fails.
                If clsMain.Base.LogonByUSBKey() Then
                    m_SellatorGridMain.Refresh()
                Else
                    ' The level is captured before the dialog, because a successful logon changes
                    ' UserLevel.
                    Dim WasLevelZero As Boolean = clsMain.Base.UserLevel = eUserLevel.ulLevelZero
                    If clsMain.frmLogin.ShowLogonDialog = frmLogin.eLoginResults.lrLoggedOn Then
                        ' Only when the previous session was at level zero and the tool has
                        ' temporary changes is the new user asked whether to keep them. Yes passes
                        ' True to ResetTemporaryChangesMadeFlag, No passes False.
                        If WasLevelZero And clsMain.Base.Tools.ActiveTool.TemporaryChangesMade Then
                            Dim Answer As New frmMessageBox
                            If Answer.ShowMessageBox(clsMain.Base.Language.GetText("msgUserLevelChangeCaption", "Benutzer Änderungen übernehmen?"), clsMain.Base.Language.GetText("msgUserLevelChangeQuestion", "Änderungen des vorherigen Benutzers speichern?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                clsMain.Base.Tools.ActiveTool.ResetTemporaryChangesMadeFlag(True)
                            Else
                                clsMain.Base.Tools.ActiveTool.ResetTemporaryChangesMadeFlag(False)
                            End If
                        End If
                        m_SellatorGridMain.Refresh()
                    End If
                End If
            End If
        End If

        '-->Buttons Aktualisieren
        btnLogin.Text = CStr(IIf(clsMain.Base.IsUserLoggedOn, clsMain.Base.Language.GetText("btnLogout", "Logout"), clsMain.Base.Language.GetText("btnLogin", "Login")))

        '-->strikter Zugriff auf System und Tool
        btnSystem.Enabled = clsMain.Base.UserLevel >= eUserLevel.ulAdmin
        ' System settings need admin level and tool management needs setup level; these are
        ' reevaluated after every logon or logoff.
        btnTool.Enabled = clsMain.Base.UserLevel >= eUserLevel.ulSetupMan
        If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
            ' Boost enabling changes only while regulation is on; in other modes the button keeps
            ' its previous Enabled value. It needs no reduction in progress and a level above
            ' ulUser.
            btnBoost.Enabled = (Not clsMain.Base.SystemState.ReductionInProcess) And (clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn) And (clsMain.Base.UserLevel > eUserLevel.ulUser)
        End If

        '-->Statusbar aktualisieren
        labLevel.Text = clsMain.Base.UserLevelText
    End Sub

#End Region

#Region "System / Tool"

    ''' <summary>System Dialog Anzeigen.</summary>
    Private Sub HandleSystem()
        ' Sensor type and mains frequency are captured before the dialog, so only values that
        ' actually changed are pushed to the hardware afterwards.
        Dim OldSensorType As SellatorBase.eSensorType = clsMain.Base.SystemSettings.SensorType
        Dim OldMainsFrequency As Integer = clsMain.Base.SystemSettings.MainsFrequency
        Dim NewSystemDialog As New frmSystem
        ' The dialog receives the hardware's 60 Hz support, whether the controller is not an
        ' OldController, and the current leak border.
        Dim DialogResult As DialogResult = NewSystemDialog.ShowSystemDialog(m_Hardware.Supports60Hz, m_Hardware.ControllerTyp <> Device.eControllerType.OldController, m_Hardware.CurrentLeakBorder)
        '--------------------------------------------------------------------------------------
        If DialogResult = Windows.Forms.DialogResult.OK Then
            '-->Texte overwriten (dobbelt copile gegen löschen)
            clsMain.Base.Language.TranslateForm(Me)
            '-->Buttons übersetzen
            btnLogin.Text = CStr(IIf(clsMain.Base.IsUserLoggedOn, clsMain.Base.Language.GetText("btnLogout", "Logout"), clsMain.Base.Language.GetText("btnLogin", "Login")))

            '-->Prüfen ob Activ Protokoll verwendet werden soll
            HandleActivProtocol()

            If clsMain.Base.SystemSettings.SensorType <> OldSensorType Then

                ' A new sensor type is sent to the hardware before the max temperature is read
                ' back.
                m_Hardware.SensorType = clsMain.Base.SystemSettings.SensorType

                'Einstellungen aus dem Advanced.ini übernehmen
                If clsMain.Base.AdvancedSettings.isDefinedSensorMaxValueTypeJ Then
                    ' Overrides from the advanced settings are written into the platform hardware
                    ' first. MaxSensorTemp below then returns the overridden limit for the active
                    ' type when one is defined.
                    clsPlattformDependent.Hardware.SetOverwriteMaxSensorTemp(Device.eSensorType.Typ_J, clsMain.Base.AdvancedSettings.SensorMaxValueTypeJ)
                End If
                If clsMain.Base.AdvancedSettings.isDefinedSensorMaxValueTypeK Then
                    clsPlattformDependent.Hardware.SetOverwriteMaxSensorTemp(Device.eSensorType.Typ_K, clsMain.Base.AdvancedSettings.SensorMaxValueTypeK)
                End If
                If clsMain.Base.AdvancedSettings.isDefinedSensorMaxValueTypeL Then
                    clsPlattformDependent.Hardware.SetOverwriteMaxSensorTemp(Device.eSensorType.Typ_L, clsMain.Base.AdvancedSettings.SensorMaxValueTypeL)
                End If

                clsMain.Base.SetMaxSensorTemp(clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType))
            End If

            If clsMain.Base.SystemSettings.MainsFrequency <> OldMainsFrequency Then
                ' Mains frequency reaches the hardware only when it differs from the value before
                ' the dialog.
                m_Hardware.Frequency = clsMain.Base.SystemSettings.MainsFrequency
            End If

            'Prüfen, ob beim verlassen des Systemdialogs das Canprocess Zyklisch Zonen aus setzen darf.
            If clsMain.Base.SystemState.OperationMode <> eOperationMode.RegulationZonesOn Then
                ' Leaving the dialog while regulation is not on reapplies the zones-off contractor
                ' state. Because Overwrite is False, this is ignored while the overwrite latch is
                ' set.
                HandleContractorChange(eContractorReason.ToZonesOff, False) ' doppelt abgesichert von den u.a. Stellen
            End If
            '---------------------------------------------------------------------------------------
        ElseIf DialogResult = Windows.Forms.DialogResult.Cancel Then
            '---------------------------------------------------------------------------------------
        ElseIf DialogResult = Windows.Forms.DialogResult.Abort Then
            ' Abort from the system dialog is handled the same way as a click on the device stop
            ' button.
            HandleActions(btnDeviceStop, Nothing)
        End If
    End Sub

    Private Sub HandleBoostReductionAvailability()
        ' Both buttons are always made visible. Each timer label is reset to its placeholder and
        ' shown only if the active tool enables that timer.
        Dim ActiveTool As Tool = clsMain.Base.Tools.ActiveTool

        '-->Boost ausblenden
        btnBoost.Visible = True
        labBoostTimer.Text = "--:--"
        labBoostTimer.Visible = ActiveTool.BoostTimerEnabled

        '-->Reduction ausblenden
        btnReduction.Visible = True
        labReductionTimer.Text = "--.--"
        labReductionTimer.Visible = ActiveTool.ReductionTimerEnabled

        ' Only the local reference is cleared; the tool itself stays active in clsMain.Base.Tools.
        ActiveTool = Nothing
    End Sub

    ''' <summary>
    ''' Runs after the active tool has been replaced. It pushes the new tool to CanProcess and to
    ''' every view, whether or not the zone count changed.
    ''' </summary>
    Public Sub HandleToolSwitch()

        '-->Anzahl der Zonen Merken
        m_LastZoneCount = clsMain.Base.Tools.ActiveTool.Zones.Count

        '-->Boost/Reducation konfigurieren
        HandleBoostReductionAvailability()

        '-->Statusbar aktualisieren
        Me.SellatorStatusbar.UpdateStatusBar()

        '-->Werkzeug für CanProcess Aktualisieren
        m_CanProcess.InitTool(clsMain.Base.Tools.ActiveTool)

        'SellatorMouldDoctor benachrichtigen
        m_SellatorMouldDoctor.SetTool(clsMain.Base.Tools.ActiveTool)

        m_SellatorGridMain.SetTool(clsMain.Base.Tools.ActiveTool)
        ' DeviceZoneCount is cast straight to eBoxType, so its value must match a member of that
        ' enum for the box view to get a valid type.
        Dim myBoxZoneCount As SellatorBox.eBoxType = CType(clsMain.Base.SystemSettings.DeviceZoneCount, SellatorBox.eBoxType)
        m_SellatorBoxMain.SetTool(clsMain.Base.Tools.ActiveTool, myBoxZoneCount)

        'SellatorTempWriter benachrichtigen
        m_SellatorTempWriter.SetTool(clsMain.Base.Tools.ActiveTool)

        'SellatorDiagnose benachrichtigen
        m_SellatorDiagnose.SetTool(clsMain.Base.Tools.ActiveTool)

        'SellatorPictureView benachrichtigen
        m_SellatorPictureView.SetTool(clsMain.Base.Tools.ActiveTool)

        'SellatorNVSCtrl benachrichtigen
        m_SellatorNVSCtrl.SetTool(clsMain.Base.Tools.ActiveTool)

        'SellatorDMS ben.
        m_SellatorDMS.SetTool(clsMain.Base.Tools.ActiveTool)

        '-->S800Cnf Send ForceConfig
        m_ForceConfig = True
    End Sub


    ''' <summary>
    ''' Die Tool-Verwaltung anzeigen lassen und anzeige entsprechend korriegieren.
    ''' </summary>
    Private Sub HandleTool()

        '-->Anzahl der Zonen Merken
        m_LastZoneCount = clsMain.Base.Tools.ActiveTool.Zones.Count

        '-->Toolmanagement anzeigen
        Dim ToolManagement As New frmToolManagement
        ' The zone count is recorded before this modal dialog, so AdaptZoneCount can tell
        ' afterwards whether the edited or selected tool has a different number of zones.
        ToolManagement.ShowToolManagementDialog()

        '-->Boost/Reducation konfigurieren
        HandleBoostReductionAvailability()

        '-->Anzahl der Zonen Vergleichen und Korrigieren
        AdaptZoneCount()
    End Sub

    ''' <summary>
    ''' Returns what frmToolManagement.NewExtern reports. Boost, reduction and views are refreshed
    ''' in the same way as after the tool dialog.
    ''' </summary>
    Public Function CreateNewTool() As Boolean
        '-->Anzahl der Zonen Merken
        m_LastZoneCount = clsMain.Base.Tools.ActiveTool.Zones.Count

        '-->Toolmanagement anzeigen
        Dim ToolManagement As New frmToolManagement
        ' The function name also serves as the local result variable, so the value assigned here
        ' is the one returned below.
        CreateNewTool = ToolManagement.NewExtern()

        '-->Boost/Reducation konfigurieren
        HandleBoostReductionAvailability()

        '-->Anzahl der Zonen Vergleichen und Korrigieren
        AdaptZoneCount()

        Return (CreateNewTool)
    End Function



    ''' <summary>
    ''' Compares the current zone count with m_LastZoneCount, which callers must set before opening
    ''' a tool dialog. Views are given the tool again only when the count differs; with an equal
    ''' count, nothing is reinitialized.
    ''' </summary>
    Private Sub AdaptZoneCount()

        '-->Gui Aktualisieren
        If m_LastZoneCount <> clsMain.Base.Tools.ActiveTool.Zones.Count Then

            '-->Werkzeug für CanProcess Aktualisieren
            m_CanProcess.InitTool(clsMain.Base.Tools.ActiveTool)

            '-->Grid die richtigen Zonen geben
            m_SellatorGridMain.SetTool(clsMain.Base.Tools.ActiveTool)

            '-->SellatorMouldDoctor benachrichtigen
            m_SellatorMouldDoctor.SetTool(clsMain.Base.Tools.ActiveTool)

            '-->S95-Box Aktualisieren
            Dim myBoxZoneCount As SellatorBox.eBoxType = CType(clsMain.Base.SystemSettings.DeviceZoneCount, SellatorBox.eBoxType)
            ' The box view gets the device zone count as its box type, in the same way as in
            ' HandleToolSwitch.
            m_SellatorBoxMain.SetTool(clsMain.Base.Tools.ActiveTool, myBoxZoneCount)

            'SellatorDiagnose benachrichtigen
            m_SellatorDiagnose.SetTool(clsMain.Base.Tools.ActiveTool)

            'SellatorTemp Writer benchrichtigen
            m_SellatorTempWriter.SetTool(clsMain.Base.Tools.ActiveTool)

            'SellatorNVSCtrl benchrichtigen
            m_SellatorNVSCtrl.SetTool(clsMain.Base.Tools.ActiveTool)

            'SellatorDMS ben.
            m_SellatorDMS.SetTool(clsMain.Base.Tools.ActiveTool)
        End If
    End Sub

#End Region

#Region "Display Object Events"

    ''' <summary>GridLayout: Klick auf einen beliebigen Header</summary>
    Private Sub m_SellatorGridMain_HeaderClick(ByVal ColumnType As SellatorBase.eColumnType) Handles m_SellatorGridMain.HeaderClick
        ' Clicking either ampere column toggles the grid's power display between ampere and watt.
        If (ColumnType = eColumnType.ctWorkAmpereActualValue) Or (ColumnType = eColumnType.ctWorkAmpereSetPoint) Then
            'die Anzeige umschalten AMPERE <-> WATT
            If m_SellatorGridMain.PowerDisplay = clsMain.ePowerDisplay.pdAmpere Then
                m_SellatorGridMain.PowerDisplay = clsMain.ePowerDisplay.pdWatt
            Else
                m_SellatorGridMain.PowerDisplay = clsMain.ePowerDisplay.pdAmpere
            End If
        End If

        ' This test is independent of the one above, so a header click can trigger at most one of
        ' the two toggles. The number and group headers switch the row height between single and
        ' double lines.
        If (ColumnType = eColumnType.ctNo) Or (ColumnType = eColumnType.cdGroup) Then
            'Die Höhe der Zeilen im Gridlayout unsschalten: einzeilig  <-> zweizeilig
            m_SellatorGridMain.IsDoubleLines = Not m_SellatorGridMain.IsDoubleLines
        End If
    End Sub

    Private Sub HandleGroupClick(ByVal CurrentGroup As Group)
        ' Tracks whether the user accepted the leak tolerance prompt; accepting it replaces the
        ' group dialog for this click.
        Dim OffsetAdjustmentClicked As Boolean = False

        'Leckagetoleranz temp. erhöhen?
        If (CurrentGroup.isLeakControlled) And (CurrentGroup.LeakDetected) And (CurrentGroup.IncreasedLeakLimit = False) Then
            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgAdjustLeakageOffset", "Leckagetolleranz temporär um 5% erhöhen?"), clsMain.Base.Language.GetText("msgHeaderAdjustLeakageOffset", "Leckagetolleranz anpassen?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                OffsetAdjustmentClicked = True
                CurrentGroup.IncreasedLeakLimit = True
            End If
        End If

        ' Users below setup level get no group dialog. Neither does a click that just raised the
        ' leak limit.
        If (clsMain.Base.UserLevel >= eUserLevel.ulSetupMan) And (OffsetAdjustmentClicked = False) Then
            'Offset-Adjustment nicht akzeptiert - Gruppenmenü anzeigen
            Dim CurrentGroupDialog As New frmGroupDialog
            CurrentGroupDialog.ShowGroupDialog(CurrentGroup)
            ' The auto logoff countdown is restarted after the group dialog closes, because the
            ' user was active.
            clsMain.Base.ResetAutoLogOffProcess()
        End If
    End Sub

    ''' <summary>
    ''' Klick auf Zonenfeld. Öffnet entsprechnd editierbares Feld.
    ''' </summary>
    Private Sub HandleZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As SellatorBase.eColumnType)
        ' Nothing opens unless the same editability rule that the grid uses allows this column.
        ' Every column that IsGridColumnEditable can approve has a case here.
        If IsGridColumnEditable(ColumnType, CurrentZone) Then
            Select Case ColumnType

                Case eColumnType.ctWorkAmpereSetPoint
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtCurrentSetpoint, CurrentZone)
                Case eColumnType.ctTempSetPoint
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempSetPoint, CurrentZone)
                Case eColumnType.ctBoost
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempBoost, CurrentZone)
                Case eColumnType.ctReduction
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempReduction, CurrentZone)
                Case eColumnType.ctTempOffset
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempOffset, CurrentZone)
                Case eColumnType.ctRateLevel
                    ' On a zone with a parallel zone, the rate level is edited as a delta to its
                    ' parallel zone rather than as an absolute level.
                    If CurrentZone.hasParallelZone Then
                        clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtParallelZoneRateLevelDelta, CurrentZone)
                    Else
                        clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtRateLevel, CurrentZone)
                    End If
                Case eColumnType.ctParallelZone
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtParallelZone, CurrentZone)
                Case eColumnType.ctAdjusterOnOff
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtAdjusterOnOff, CurrentZone)
                Case eColumnType.cdGroup
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtGroup, CurrentZone)
                Case eColumnType.ctP, eColumnType.ctI, eColumnType.ctD
                    Dim Type As frmZoneDialog.eDialogType = frmZoneDialog.eDialogType.dtParameter_D
                    Select Case ColumnType
                        Case eColumnType.ctP : Type = frmZoneDialog.eDialogType.dtParameter_P
                        Case eColumnType.ctI : Type = frmZoneDialog.eDialogType.dtParameter_I
                        Case eColumnType.ctD : Type = frmZoneDialog.eDialogType.dtParameter_D
                    End Select
                    clsMain.frmZoneDialog.ShowZoneDialog(Type, CurrentZone)
                Case eColumnType.ctDescription
                    clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtZoneName, CurrentZone)
                Case eColumnType.ctTempUpperLevel, eColumnType.ctTempLowerLevel
                    'Oberen- oder unteren Tempgrenze
                    If ColumnType = eColumnType.ctTempUpperLevel Then
                        clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempUpperLevel, CurrentZone)
                    ElseIf ColumnType = eColumnType.ctTempLowerLevel Then
                        clsMain.frmZoneDialog.ShowZoneDialog(frmZoneDialog.eDialogType.dtTempLowerLevel, CurrentZone)
                    End If
            End Select
            ' Any approved click restarts the auto logoff countdown, even if the dialog is
            ' cancelled.
            clsMain.Base.ResetAutoLogOffProcess()
        End If
    End Sub

    ''' <summary>Regelt die im Anwendungsfall benötigten ContractorÜberschreibungen</summary>
    ''' <param name="Reason">Grund warum das Überschreiben notwendig war. Dient nur zum nachvollziehen für diese Funktion.</param>
    ''' <param name="Overwrite">True: Überschreiben True: nicht Überschreiben. Wenn Operation Mode über True sein muss, ohne die zutuns.</param>
    ''' <remarks>Ersetzt alle HandleContractor Methoden (bis auf eine die Togglescheife für die Zonen).</remarks>
    Private Sub HandleContractorChange(ByVal Reason As eContractorReason, Optional ByVal Overwrite As Boolean = False)
        ' Every request is logged with its reason before any output changes, including requests
        ' later blocked by the latch.
        CentralLog.Log(CentralLog.eSeverity.Low, CentralLog.eCategory.Operation, "HandleContractorChange:" & Reason.ToString)

        ' If querying diagnostic support throws, the exception is swallowed and the hardware is
        ' treated as having no diagnostic contractor.
        Dim SupportsHardwareDiagnostic As Boolean = False
        Try
            SupportsHardwareDiagnostic = (clsMain.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available)
        Catch
        End Try
        Dim PowerCutOff As Boolean = clsMain.Base.SystemSettings.PowerCutOff

        '-->Überschreiben/Nicht Überschreiben

        Select Case Reason

            Case eContractorReason.Triac
                ' Triac, shutdown and watchdog requests always pass the latch, whatever the caller
                ' passed.
                Overwrite = True

            Case eContractorReason.Shutdown
                Overwrite = True

            Case eContractorReason.Watchdog
                Overwrite = True

        End Select

        ' While the latch is set, only forced requests go on. For example, ToZonesOn with
        ' Overwrite = False after StartUp returns here and the main contractor stays off.
        If (clsMain.Base.SystemState.ContractorOverwrite) Then
            If (Overwrite = False) Then
                Exit Sub
            End If
        End If
        'Hier sind wir nur wenn wir überschreiben dürfen...
        clsMain.Base.SystemState.ContractorOverwrite = False


        'Prepare Switch (am Anfang der Funktion Überschreiben!?)
        If (Reason = eContractorReason.PrepareSwitchDiagNorm) Or (Reason = eContractorReason.PrepareSwitchActiveDiagnostic) Then
            If SupportsHardwareDiagnostic Then
                m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, False)
                m_Hardware.SetOutputContact(Device.eOutputContact.DiagnosticContractor, False)
            Else
                m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)
            End If
        Else
            ' Entering diagnosis moves power from the main to the diagnostic contractor when one
            ' exists. Every other reason opens the diagnostic contractor.
            If Reason = eContractorReason.ToDiagnostic Then
                If SupportsHardwareDiagnostic Then
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, False)
                    m_Hardware.SetOutputContact(Device.eOutputContact.DiagnosticContractor, True)
                Else
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)
                End If
            Else
                m_Hardware.SetOutputContact(Device.eOutputContact.DiagnosticContractor, False)
            End If
        End If

        Select Case Reason
            ' Active diagnosis runs on the main contractor, after the diagnostic output was opened
            ' above.
            Case eContractorReason.ToActiveDiagnostic
                '->Wenn wir in die Diagnose gehen wollen
                m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)

            ' With PowerCutOff enabled, zones off means the main contractor is opened; otherwise
            ' it stays closed.
            Case eContractorReason.ToZonesOff
                '-->Toggleschleife, NUR wenn wir im richtigen Mode sind.
                'haben wir eingeschaltete PowerCutOffs?
                If PowerCutOff Then
                    '-->Ausschalten
                    'Ja, dann Contractor ausschalten
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, False)
                Else
                    'zurück auf Normal (wenn nicht PowerCutOff)
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)
                End If

            Case eContractorReason.ToZonesOn
                ' An Toogle: Immer geht sofort wieder an, (z.B. zum einschalten vom Eichgerät)
                m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)

            ' The start and stop of a current measurement toggle the main contractor only when
            ' PowerCutOff is on and regulation is in ZonesOff; in other cases they leave it
            ' unchanged.
            Case eContractorReason.StartCurrentMesurement
                'wenn (immer) PowerCutOff Eingeschaltet ist, dann Toggeln, NUR wenn Temperatur einschalten
                If ((PowerCutOff = True)) And (clsMain.Base.SystemState.SystemRegulationMode = eSystemRegulationMode.ZonesOff) Then
                    'Einschalten
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, True)
                End If

            Case eContractorReason.StopCurrentMesurement
                'wenn (immer) PowerCutOff Eingeschaltet ist, dann Toggeln, NUR wenn Temperatur einschalten
                If ((PowerCutOff = True)) And (clsMain.Base.SystemState.SystemRegulationMode = eSystemRegulationMode.ZonesOff) Then
                    'Ausschalten
                    m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, False)
                End If

            ' These reasons set the latch again and open the main contractor. For example, a
            ' watchdog while latched clears the latch, opens the diagnostic output, then sets the
            ' latch again and opens the main output.
            Case eContractorReason.StartUp, eContractorReason.Triac, eContractorReason.Shutdown, eContractorReason.Watchdog
                clsMain.Base.SystemState.ContractorOverwrite = True
                m_Hardware.SetOutputContact(Device.eOutputContact.MainContractor, False)

        End Select
    End Sub

#End Region

#Region "Grid/Box Click Handler"

    ''' <summary>
    ''' Returns True when leaving the current view is allowed. A question is asked only in mould
    ''' doctor mode, with hardware diagnostics Available and the tool's diagnostic status below
    ''' Part2OK.
    ''' </summary>
    Private Function CheckLeavingDiagnosticButtons() As Boolean
        'der Botton um in die Aktive Diagnose zu gehen wurde geclicked

        If m_DisplayMode <> eDisplayMode.dmMouldDoctor Then
            Return True
        End If

        If clsMain.Base.Hardware.SupportsHardwareDiagnostic <> Device.eHardwareDiagnosticAvailible.Available Then
            Return True
        End If

        If clsMain.Base.Tools.ActiveTool.DiagnosticStatus < eToolDiagStatus.Part2OK Then
            'Hinweis das Mould Doctor nicht korrket verlassen wurde.
            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("txtDiagWarning1", "Verlassen") & vbCrLf & clsMain.Base.Language.GetText("txtDiagWarning2", "Schaden"), clsMain.Base.Language.GetText("txtDiagWarningHeader", "Warnung"), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                'wenn das Program nicht ordentlich Verlassen wurde und ein Werkzeug auages gesesteckt wird soll der PIN Mode nicht aufgerufen werden.
                'also das Zonen ausgesetzt werden.
                m_IgnoreDiagHighCurrent = True 'Überstrom Ignorieren
                'Die Zonen Ignorieren Flagen der jetzigen Zonen setzen
                m_IgnoreNewToolDetection = m_Tools.ActiveTool.Zones.All(Function(Z As Zone) As Boolean
                                                                            Z.CanProcess.IgnoreAbnormalShortCircuitOnStrippingNetwork = True
                                                                            Z.CanProcess.IgnoreTemperatureSensorError = True
                                                                            Return True
                                                                        End Function)
                '->Das Diagnose-Programm darf verlassen werden
                Return True
            End If
        Else
            '-->Das Diagnose-Programm darf verlassen werden
            Return True
        End If

        ' Reached only when the user answers No to the warning, so the view is not left.
        Return False
    End Function

    Private Function IsGridColumnEditable(ByVal ColumnType As SellatorBase.eColumnType, ByVal CurrentZone As Zone) As Boolean
        ' The level is read once here; the AdjusterOnOff and RateLevel cases read
        ' clsMain.Base.UserLevel again, with the same result.
        Dim UserLevel As eUserLevel = clsMain.Base.UserLevel

        ' The temperature setpoint is checked before isActiv, so it is editable from level zero
        ' even on inactive zones. Every other column needs an active zone.
        If (ColumnType = eColumnType.ctTempSetPoint) Then
            Return (UserLevel >= eUserLevel.ulLevelZero)
        ElseIf CurrentZone.isActiv Then
            Select Case ColumnType
                Case eColumnType.cdGroup, eColumnType.ctDescription
                    Return (UserLevel >= eUserLevel.ulSetupMan)
                Case eColumnType.ctBoost, eColumnType.ctReduction, eColumnType.ctTempUpperLevel, eColumnType.ctTempLowerLevel
                    ' Boost, reduction and temperature limits need setup level and a regulation
                    ' zone.
                    Return (UserLevel >= eUserLevel.ulSetupMan) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation)
                Case eColumnType.ctP, eColumnType.ctI, eColumnType.ctD, eColumnType.ctTempOffset
                    Return (UserLevel >= eUserLevel.ulAdmin) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation)
                Case eColumnType.ctAdjusterOnOff
                    ' The adjuster switch is not offered on zones that have a parallel zone.
                    Return (clsMain.Base.UserLevel >= eUserLevel.ulSetupMan) And (Not CurrentZone.hasParallelZone) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation)
                Case eColumnType.ctParallelZone
                    ' A zone can get a parallel zone only if no other zone refers to it as a
                    ' parallel zone and its adjuster is not manual.
                    Return (UserLevel >= eUserLevel.ulSetupMan) And (Not CurrentZone.hasParallelZoneReferences) And (Not CurrentZone.isAdjusterModeManual) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation)
                Case eColumnType.ctRateLevel
                    ' Inside the parentheses, And binds before Or: setup level, or a sensor error
                    ' at a level above ulUser. For example, a level above ulUser but below setup,
                    ' on a regulation zone with a sensor error, passes here and then returns True
                    ' below.
                    If (((UserLevel >= eUserLevel.ulSetupMan) Or (CurrentZone.hasSensorError) And (clsMain.Base.UserLevel > eUserLevel.ulUser))) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation) Then
                        'Wenn der Regler für eine Nicht Parallelzone (Regler manual) oder eine Zone mit Sensorfehler ist kann auch gesteuert werden.
                        If (CurrentZone.isAdjusterModeManual) Or (CurrentZone.hasSensorError) Or (CurrentZone.hasParallelZone) Then
                            'Wir  können über die Leistung steuern
                            Return True
                        End If
                    End If
                    ' A rate level is editable only when the zone is driven by power: manual
                    ' adjuster, sensor error or parallel zone.
                    Return False
                Case eColumnType.ctWorkAmpereSetPoint
                    Return (UserLevel >= eUserLevel.ulSetupMan) And (CurrentZone.ZoneTyp = eZoneTyp.ztRegulation)
                Case Else
                    Return False
            End Select
        End If
        Return False
    End Function

    Private Sub m_SellatorGridMain_RequestIsColumnEditable(ByVal ColumnType As SellatorBase.eColumnType, ByVal CurrentZone As Zone, ByRef isEditable As Boolean) Handles m_SellatorGridMain.RequestIsColumnEditable
        ' The grid asks this through a ByRef flag, so the cells it shows as editable match the
        ' clicks HandleZoneClick accepts.
        isEditable = IsGridColumnEditable(ColumnType, CurrentZone)
    End Sub

    Private Sub m_SellatorGridMain_ZoneClick(ByVal CurrentZone As Zone, ByVal ColumnType As SellatorBase.eColumnType) Handles m_SellatorGridMain.ZoneClick
        ' Clicks that deliver no zone are ignored.
        If CurrentZone IsNot Nothing Then HandleZoneClick(CurrentZone, ColumnType)
    End Sub

    Private Sub m_SellatorBoxMain_ZoneClick(ByVal CurrentZone As Zone) Handles m_SellatorBoxMain.ZoneClick
        If CurrentZone IsNot Nothing Then
            ' The box view passes no column, so a click opens the rate level for zones with a
            ' parallel zone and the temperature setpoint for all others. Both are still subject to
            ' IsGridColumnEditable.
            If CurrentZone.hasParallelZone Then
                HandleZoneClick(CurrentZone, eColumnType.ctRateLevel)
            Else
                HandleZoneClick(CurrentZone, eColumnType.ctTempSetPoint)
            End If
        End If
    End Sub

#End Region

End Class
