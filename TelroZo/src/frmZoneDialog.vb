''' <summary>
''' A modal editor for one kind of zone setting, such as set point, boost, PID parameter, group or
''' name, across all zones of the tool that owns the zone it opens on. ShowZoneDialog copies each
''' zone's live values into its DialogTempValues scratch area through ResetTmpDialogValues, then
''' lays out the panels and numeric keyboard for the dialog type and shows the form. While it is
''' open, HandleMainAction steps between zones and redraws, and the handlers change only scratch
''' values, optionally copied to the current zone's group or to all zones. Only when the dialog
''' closes with OK does ShowZoneDialog write changed scratch values back into the zones and their
''' groups; Exit leaves the zones untouched.
''' </summary>
Public Class frmZoneDialog
    ''' <summary>
    ''' One member per editable setting. It selects which zone field ResetTmpDialogValues loads,
    ''' which panel SetLayout shows and which field ShowZoneDialog writes back on OK.
    ''' </summary>
    Public Enum eDialogType
        dtTempSetPoint              'T-Soll'
        dtTempBoost                 'T-over'
        dtTempReduction             'T-under'
        dtTempOffset                'T-offset'
        dtRateLevel                 'RMS-Y (Anteuerung)'
        dtAdjusterOnOff             'STL (Soft Start Lock)'
        dtParallelZone              'Parallelzone'
        dtGroup                     'Gruppe'
        dtParameter_P               'Parameter P'
        dtParameter_I               'Parameter I'
        dtParameter_D               'Parameter D'
        dtZoneName                  'Name'
        dtCurrentSetpoint           'I-Soll'
        dtParallelZoneRateLevelDelta  'Parallele Zone Y-Delta'
        dtTempUpperLevel            'Überwachung Temperatur Grenzwert +'
        dtTempLowerLevel            'Überwachung Temperatur Grenzwert -'
    End Enum

    ''' <summary>
    ''' Scope of an edit. zrZone affects the displayed zone only, zrGroup every zone whose real
    ''' GroupKey equals the displayed zone's, and zrAll every zone of the tool. The Group and All
    ''' keys in HandleSpezialButtons switch between them.
    ''' </summary>
    Private Enum eZoneRange
        zrZone                      'Einzelne Zone'
        zrGroup                     'gesamte Gruppe'
        zrAll                       'alle Zonen'
    End Enum

    ''' <summary>
    ''' Pseudo group key that marks a monitoring zone inside DialogTempValues.GroupKey. It is never
    ''' stored as a zone's real GroupKey: on OK in the group dialog it becomes ZoneTyp ztMonitoring
    ''' with a blank group key.
    ''' </summary>
    Private Const MonitoringZoneString As String = "Mon"

    Dim m_DialogType As eDialogType
    Dim m_Tool As Tool
    Dim m_DialogResult As DialogResult
    Dim m_ZoneRange As eZoneRange
    ''' <summary>
    ''' 1-based position of the displayed zone in m_Tool.Zones. It starts from CurrentZone.No, and
    ''' HandleMainAction reads the zone with Item(m_ActualZoneNo - 1).
    ''' </summary>
    Dim m_ActualZoneNo As Integer
    Dim m_ActualZone As Zone
    ''' <summary>
    ''' Set only around the reset of the dictionary combo on a zone change, so that its
    ''' SelectedIndexChanged handler shows the blank entry without overwriting the new zone's
    ''' scratch name.
    ''' </summary>
    Dim m_DoNotOverwriteZoneName As Boolean

    ''' <summary>
    ''' Stays False only until the first SetFormSize call on this form instance. From the second
    ''' opening onward, GlobalScale is applied to txtValue's geometry and to the form width.
    ''' </summary>
    Dim m_SkipOnce As Boolean = False
    ''' <summary>
    ''' True when the zone shown last is a monitoring zone. HandleMainAction recomputes it on every
    ''' refresh, and after OK it gates the Alarm 2 hint.
    ''' </summary>
    Dim m_LeastOneMonitoringZoneDisplay As Boolean = False

    ''' <summary>
    ''' The order of calls matters here. The fields must be set before ResetTmpDialogValues, which
    ''' reads m_Tool and m_DialogType, and SetLayout reads the scratch values that the reset fills.
    ''' HandleMainAction is then called without a sender so that it only draws the opening zone. The
    ''' result is m_DialogResult, which HandleSpezialButtons sets before it closes the form.
    ''' </summary>
    Public Function ShowZoneDialog(ByVal Type As eDialogType, ByVal CurrentZone As Zone) As DialogResult
        ' Counts the monitoring zones written back with the Alarm2 action. A count above zero can
        ' trigger the system settings hint at the end.
        Dim iMonZoneAlarm2Count As Integer = 0
        m_Tool = CurrentZone.Parent
        m_DialogType = Type
        m_ActualZoneNo = CurrentZone.No
        m_ActualZone = CurrentZone
        If CurrentZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
            m_LeastOneMonitoringZoneDisplay = True
        End If
        '[Heatupforward Combo initialisieren]
        With cmbHeatupForwardLevel
            ' Filled once per form instance. The entries are "Off" followed by 1 to 10, so an
            ' index equals the heatup forward level: index 0 is Off and index 3 is level 3.
            ' HandleMainAction and cmbHeatupForwardLevel_SelectedIndexChanged rely on this.
            If .ItemsCount = 0 Then
                .ItemAdd("Off")
                For i As Integer = 1 To 10
                    .ItemAdd(i.ToString)
                Next
            End If
        End With
        '[/Heatupforward Combo initialisieren]
        If m_SkipOnce Then
            ' txtValue's position is restored on every opening because the zone name layout in
            ' SetLayout widens it to span the navigation buttons.
            txtValue.Left = 98 * GlobalScale.Width
            txtValue.Width = 93 * GlobalScale.Width
        Else
            txtValue.Left = 98
            txtValue.Width = 93
        End If
        labValueRange.Visible = True
        ' Every opening starts in single-zone scope, whatever scope the previous opening ended
        ' with.
        m_ZoneRange = eZoneRange.zrZone
        If m_DialogType = eDialogType.dtZoneName Then
            ' Rebuilt on each zone name opening, with a blank entry at index 0. HandleDictonary
            ' protects that entry from deletion and skips it in its duplicate check.
            With cmbDictonary
                .ItemsClear()
                .ItemAdd("")
                For Each Entry As String In Base.Language.DictionaryEntries
                    .ItemAdd(Entry)
                Next
                .SelectedIndex = 0
                ShowDictonaryEntryCount()
            End With
            chkAutoCounter.Checked = False
        End If

        ' The item order must match the numeric values of MonitoringZoneAlarmAction, because
        ' SelectedIndex and the action are assigned to each other directly.
        With optMonitoringAction
            If .ItemsCount = 0 Then
                .ItemAdd(Base.Language.GetText("MonZoneAlarmAction0", "Alarm 1"))
                .ItemAdd(Base.Language.GetText("MonZoneAlarmAction1", "Alarm 2"))
                .ItemAdd(Base.Language.GetText("MonZoneAlarmAction2", "Zonen aus"))
            End If
        End With
        ResetTmpDialogValues(CurrentZone)
        SetLayout()
        SetFormSize()

        Base.Language.TranslateForm(Me)
        HandleMainAction()
        ' Blocks until HandleSpezialButtons closes the form with OK or Cancel.
        Me.ShowDialog()
        ' Every zone is written back, not only the zones visited. Each case compares the scratch
        ' value with the live display value, so zones the user never changed keep their stored
        ' value. For example, a scratch set point of 230 against a display value of 230 causes no
        ' write.
        If m_DialogResult = DialogResult.OK Then
            For Each Zone As Zone In m_Tool.Zones
                With Zone.DialogTempValues
                    'Activ'
                    If .Activ <> Zone.isActiv Then Zone.isActiv = .Activ
                    'AdaptionRequestFlag'
                    If .AdaptionRequestFlag <> Zone.hasAdaptionRequestFlag(False) Then Zone.hasAdaptionRequestFlag(False) = .AdaptionRequestFlag
                    'Values'
                    Select Case m_DialogType
                        Case eDialogType.dtTempUpperLevel, eDialogType.dtTempLowerLevel
                            ' The limits, boost and offset are converted with
                            ' GetSystemTempDiffOnly, and the set point and reduction with
                            ' GetSystemTemp. These match the display conversions used to load and
                            ' range-check the values.
                            If m_DialogType = eDialogType.dtTempLowerLevel And .Value <> Zone.TempLowerLevelDisplay Then
                                Zone.TempLowerLevel = Base.GetSystemTempDiffOnly((.Value))
                            ElseIf m_DialogType = eDialogType.dtTempUpperLevel And .Value <> Zone.TempUpperLevelDisplay Then
                                Zone.TempUpperLevel = Base.GetSystemTempDiffOnly((.Value))
                            End If
                        Case eDialogType.dtTempSetPoint
                            If .Value <> Zone.TempSetPointDisplay Then
                                ' The property argument is True only when the user is at
                                ' ulLevelZero.
                                Zone.TempSetPoint(Base.UserLevel = SellatorBase.eUserLevel.ulLevelZero) = Base.GetSystemTemp((.Value))
                                If isLOGBOOKFeatureEnabled Then
                                    If Base.SystemState.isSystemReadyToLOG Then
                                        If Zone.isActiv Then
                                            ' Logged only when the feature is enabled, the system
                                            ' is ready to log and the zone is active. The value
                                            ' logged is read back from the zone after the write.
                                            Zone.Parent.Logbook.LogTempChanged(Zone.No, CInt(Zone.TempSetPoint(False)))
                                        End If
                                    End If
                                End If
                            End If
                            ' For monitoring zones at user level ulUser or higher, the alarm
                            ' action and both monitoring limits are written whether or not they
                            ' changed. Each zone with the Alarm2 action raises the counter.
                            If .ZoneType = SellatorBase.eZoneTyp.ztMonitoring Then
                                If Base.UserLevel >= SellatorBase.eUserLevel.ulUser Then
                                    Zone.MonitoringZoneAlarmAction = .MonitoringZoneAlarmAction
                                    If .MonitoringZoneAlarmAction = SellatorBase.eMonitoringZoneAlarmAction.Alarm2 Then
                                        iMonZoneAlarm2Count += 1
                                    End If
                                    Zone.TempMonitoringUpper = Base.GetSystemTempDiffOnly((.TempMonitoringUpper))
                                    Zone.TempMonitoringLower = Base.GetSystemTempDiffOnly((.TempMonitoringLower))
                                End If
                            End If
                        Case eDialogType.dtTempReduction
                            If .Value <> Zone.TempReductionDisplay Then
                                Zone.TempReduction = Base.GetSystemTemp(.Value)
                            End If
                        Case eDialogType.dtTempBoost
                            If .Value <> Zone.TempBoostDisplay Then
                                Zone.TempBoost = Base.GetSystemTempDiffOnly((.Value))
                            End If
                        Case eDialogType.dtTempOffset
                            If .Value <> Zone.TempOffsetDisplay Then
                                Zone.TempOffset = Base.GetSystemTempDiffOnly((.Value))
                            End If
                        Case eDialogType.dtRateLevel
                            ' isErrorRateLevelValue was decided once in ResetTmpDialogValues from
                            ' the zone the dialog opened on. Every zone therefore writes to the
                            ' same one of RateLevelError and RateLevelManual.
                            If .isErrorRateLevelValue Then
                                If .Value <> Zone.RateLevelError Then
                                    Zone.RateLevelError = CInt(.Value)
                                End If
                            Else
                                If .Value <> Zone.RateLevelManual Then
                                    Zone.RateLevelManual = CInt(.Value)
                                End If
                            End If
                        Case eDialogType.dtAdjusterOnOff
                            If .AdjusterMode <> Zone.isAdjusterModeManual Then
                                Zone.isAdjusterModeManual = .AdjusterMode
                            End If
                        Case eDialogType.dtParallelZone
                            If .Value <> Base.SystemSettings.GetDisplayZoneNo(Zone.ParallelZoneNo) Then
                                'Nur übernehmen, wenn die gewählte Zone noch keine Parallelzone hat oder die Zone selbst ist
                                If Not m_Tool.GetZoneByNo(Base.SystemSettings.GetPhysicalZoneNo(CInt(.Value))).hasParallelZone Or .Value = Base.SystemSettings.GetDisplayZoneNo(Zone.No) Then
                                    ' The dialog works in display zone numbers, so the entered
                                    ' number is converted back to a physical zone number before it
                                    ' is stored.
                                    Zone.ParallelZoneNo = Base.SystemSettings.GetPhysicalZoneNo(CInt(.Value))
                                End If
                            End If
                        Case eDialogType.dtParallelZoneRateLevelDelta
                            ' A zone without a parallel zone gets a delta of 0 whenever the
                            ' entered value differs from its current delta.
                            If .Value <> Zone.ParallelZoneRateLevelDelta Then
                                If Zone.hasParallelZone Then
                                    Zone.ParallelZoneRateLevelDelta = CInt(.Value)
                                Else
                                    Zone.ParallelZoneRateLevelDelta = 0
                                End If
                            End If
                        Case eDialogType.dtGroup
                            ' The monitoring pseudo key is turned into the zone type here, and the
                            ' scratch key is blanked so that the following comparison stores an
                            ' empty real group key.
                            If .GroupKey = MonitoringZoneString Then
                                Zone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring
                                .GroupKey = ""
                            Else
                                Zone.ZoneTyp = SellatorBase.eZoneTyp.ztRegulation
                            End If
                            If .GroupKey <> Zone.GroupKey Then
                                Zone.GroupKey = .GroupKey
                            End If
                            ' Copies the group's dialog-time leak control and heatup level into
                            ' its live settings. This runs once for each member zone of the same
                            ' group, with the same result each time.
                            If .GroupKey <> "" Then
                                'Gruppenverwendung
                                Zone.Parent.GetGroupByKey(.GroupKey).isLeakControlled = Zone.Parent.GetGroupByKey(.GroupKey).isLeakControlledDialogTemp
                                Zone.Parent.GetGroupByKey(.GroupKey).HeatupForwardLevel = Zone.Parent.GetGroupByKey(.GroupKey).HeatupForwardLevelTemp
                            End If
                        Case eDialogType.dtParameter_P
                            ' The PID parameters and the current set point are stored as entered,
                            ' without any unit conversion.
                            If .Value <> Zone.Parameter_P Then
                                Zone.Parameter_P = .Value
                            End If
                        Case eDialogType.dtParameter_I
                            If .Value <> Zone.Parameter_I Then
                                Zone.Parameter_I = .Value
                            End If
                        Case eDialogType.dtParameter_D
                            If .Value <> Zone.Parameter_D Then
                                Zone.Parameter_D = .Value
                            End If
                        Case eDialogType.dtZoneName
                            'Zonenname'
                            If .ZoneName <> Zone.Name Then
                                Zone.Name = .ZoneName
                            End If
                        Case eDialogType.dtCurrentSetpoint
                            If .Value <> Zone.CurrentSetPoint Then
                                Zone.CurrentSetPoint = .Value
                            End If
                    End Select
                End With
            Next
        End If
        ' The hint is shown only after OK in the set point dialog, when at least one zone got
        ' Alarm2 and the zone shown last was a monitoring zone.
        If iMonZoneAlarm2Count > 0 Then
            If m_DialogType = eDialogType.dtTempSetPoint Then
                If m_LeastOneMonitoringZoneDisplay Then
                    ' Shown only when Alarm 2 contact use is not already set to MonitorZones.
                    If Base.SystemSettings.AlarmContactTwoUse <> SellatorBase.eAlarmContactTwoUse.MonitorZones Then
                        clsMain.ShowMessagebox(Base.Language.GetText("msgAlarm2ForMonitorZones", "Bitte im System Menü die Einstellung für ALARM 2 anpassen!"), Base.Language.GetText("titleAlarm2ForMonZones", "Verwendung Alarm 2 für Monitor Zonen"), MessageBoxButtons.OK)
                    End If
                End If
            End If
        End If
        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Seeds the scratch values of every zone of the tool. Activ, the adaption flag and the zone
    ''' type are always loaded, and monitoring zones always get the pseudo group key. Beyond those,
    ''' only the fields of the current dialog type are filled, so the write-back in ShowZoneDialog
    ''' compares against fresh values.
    ''' </summary>
    Private Sub ResetTmpDialogValues(ByVal CurrentZone As Zone)
        '' 3. Monitoring Zone und Normale Zone '' 
        For Each Zone As Zone In m_Tool.Zones
            Zone.ResetDialogTempValues()
            With Zone.DialogTempValues
                'Activ'
                .Activ = Zone.isActiv
                'AdaptionRequestFlag'
                .AdaptionRequestFlag = Zone.hasAdaptionRequestFlag(False)
                'ZoneType'
                .ZoneType = Zone.ZoneTyp
                If Zone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                    .GroupKey = MonitoringZoneString
                End If
                'Values'
                Select Case m_DialogType
                    Case eDialogType.dtTempLowerLevel
                        .Value = Zone.TempLowerLevelDisplay
                    Case eDialogType.dtTempUpperLevel
                        .Value = Zone.TempUpperLevelDisplay
                    Case eDialogType.dtTempSetPoint
                        .Value = Zone.TempSetPointDisplay
                        .MonitoringZoneAlarmAction = Zone.MonitoringZoneAlarmAction
                        .TempMonitoringUpper = Zone.TempMonitoringUpperDisplay
                        .TempMonitoringLower = Zone.TempMonitoringLowerDisplay
                    Case eDialogType.dtTempBoost
                        .Value = Zone.TempBoostDisplay
                    Case eDialogType.dtTempReduction
                        .Value = Zone.TempReductionDisplay
                    Case eDialogType.dtTempOffset
                        .Value = Zone.TempOffsetDisplay
                    Case eDialogType.dtRateLevel
                        ' The choice between the error value and the manual value is based on the
                        ' zone the dialog opened on. The error value is used only when that zone
                        ' has a sensor error and is not in manual adjuster mode.
                        If CurrentZone.hasSensorError And CurrentZone.isAdjusterModeManual = False Then
                            .isErrorRateLevelValue = True
                            .Value = Zone.RateLevelError
                        Else
                            .isErrorRateLevelValue = False
                            .Value = Zone.RateLevelManual
                        End If
                    Case eDialogType.dtAdjusterOnOff
                        .AdjusterMode = Zone.isAdjusterModeManual
                    Case eDialogType.dtParallelZone
                        ' Stored as a display zone number, so the keyboard range and the entered
                        ' value use the same numbering.
                        .Value = Base.SystemSettings.GetDisplayZoneNo(Zone.ParallelZoneNo)
                    Case eDialogType.dtGroup
                        .GroupKey = Zone.GroupKey
                        If Zone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                            .GroupKey = MonitoringZoneString
                            ' chkLeakControl is set once per zone in this loop, so the last zone
                            ' decides its state here. HandleMainAction sets it again for each zone
                            ' it displays.
                            Me.chkLeakControl.Visible = False
                        Else
                            Me.chkLeakControl.Visible = True
                        End If
                        If Zone.hasGroup Then
                            ' Prepares the group's dialog-time fields that the leak checkbox and
                            ' the heatup combo edit. A group with several members is initialised
                            ' once per member.
                            Zone.Group.InitDialogTempValues()
                        End If
                    Case eDialogType.dtParameter_P
                        .Value = Zone.Parameter_P
                    Case eDialogType.dtParameter_I
                        .Value = Zone.Parameter_I
                    Case eDialogType.dtParameter_D
                        .Value = Zone.Parameter_D
                    Case eDialogType.dtZoneName
                        .ZoneName = Zone.Name
                    Case eDialogType.dtCurrentSetpoint
                        .Value = Zone.CurrentSetPoint
                    Case eDialogType.dtParallelZoneRateLevelDelta
                        .Value = Zone.ParallelZoneRateLevelDelta
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Hides every panel, then shows the one panel the dialog type needs. panCtrl_1 holds the
    ''' numeric keyboard, panCtrl_2 the adjuster on/off buttons, panCtrl_3 the group buttons and
    ''' panCtrl_4 the name editor. panCtrl_5, the monitoring editor, is switched only by
    ''' HandleMainAction. The value range label and the keyboard limits are set together so that
    ''' they agree.
    ''' </summary>
    Private Sub SetLayout()
        panCtrl_1.Visible = False
        panCtrl_2.Visible = False
        panCtrl_3.Visible = False
        panCtrl_4.Visible = False
        panCtrl_5.Visible = False
        panMainInfo.Visible = False
        Select Case m_DialogType
            Case eDialogType.dtParameter_P, eDialogType.dtParameter_I, eDialogType.dtParameter_D
                Select Case m_DialogType
                    Case eDialogType.dtParameter_P
                        labValueDescription.Text = Base.Language.GetText("ZoneDialogParameterP", "Regler P")
                        labValueRange.Text = "0...100"
                        NumericKeyboard.SetRanges(0, 100)
                        NumericKeyboard.ButtonAdaptionVisible = False
                        ' Only the P parameter and the current set point accept decimals. All
                        ' other numeric types are entered as integers.
                        NumericKeyboard.ShowDecimalDelimiter = True
                    Case eDialogType.dtParameter_I
                        labValueDescription.Text = Base.Language.GetText("ZoneDialogParameterI", "Regler I")
                        labValueRange.Text = "0...1000"
                        NumericKeyboard.SetRanges(0, 1000)
                        NumericKeyboard.ButtonAdaptionVisible = False
                        NumericKeyboard.ShowDecimalDelimiter = False
                    Case eDialogType.dtParameter_D
                        labValueDescription.Text = Base.Language.GetText("ZoneDialogParameterD", "Regler D")
                        labValueRange.Text = "0...200"
                        NumericKeyboard.SetRanges(0, 200)
                        NumericKeyboard.ButtonAdaptionVisible = False
                        NumericKeyboard.ShowDecimalDelimiter = False
                End Select
                With NumericKeyboard
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False

                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtCurrentSetpoint
                labValueDescription.Text = Base.Language.GetText("ZoneDialogParameterCurrentSetpoint", "I-Soll")
                labValueRange.Text = "0...16A"
                With NumericKeyboard
                    .SetRanges(0, 16)
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = False
                    .ButtonAllVisible = False
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = True
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtTempSetPoint
                labValueDescription.Text = Base.Language.GetText("ZoneDialogTempSetPoint", "T-soll")
                With NumericKeyboard
                    ' The initial limits come from the zone the dialog opened on. HandleMainAction
                    ' sets them again for each regulating zone it displays.
                    .SetRanges((m_ActualZone.MinTempDisplay), (m_ActualZone.MaxTempDisplay))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = True
                    .ButtonAdaptionVisible = Base.UserLevel >= SellatorBase.eUserLevel.ulUser
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
                ' Preloads the monitoring editor from the opening zone's scratch values.
                ' HandleMainAction refreshes these boxes again for each monitoring zone it shows.
                txtMonitoringSet.Text = m_ActualZone.DialogTempValues.Value
                txtMonitoringUpper.Text = m_ActualZone.DialogTempValues.TempMonitoringUpper
                txtMonitoringLower.Text = m_ActualZone.DialogTempValues.TempMonitoringLower
                optMonitoringAction.SelectedIndex = m_ActualZone.DialogTempValues.MonitoringZoneAlarmAction
            Case eDialogType.dtTempBoost
                labValueDescription.Text = Base.Language.GetText("ZoneDialogTempBoost", "T-Boost")
                ' Both bounds come from converting 0 and 99 to display units, the same conversion
                ' the keyboard limits on the next lines use.
                labValueRange.Text = "0 ... " & Base.GetDisplayTempDiffOnly(99) & " " & Base.SystemSettings.TempUnitString
                With NumericKeyboard
                    .SetRanges((Base.GetDisplayTempDiffOnly(0)), (Base.GetDisplayTempDiffOnly(99)))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtTempReduction
                labValueDescription.Text = Base.Language.GetText("ZoneDialogReduction", "Abs")
                labValueRange.Text = Base.GetDisplayTemp(0) & " ... " & m_Tool.MaxTempDisplay.ToString & " " & Base.SystemSettings.TempUnitString
                With NumericKeyboard
                    ' The lower bound is 0 converted with GetDisplayTemp. The upper bound is the
                    ' tool's maximum temperature converted the same way.
                    .SetRanges((Base.GetDisplayTemp(0)), (Base.GetDisplayTemp(m_Tool.MaxTemp)))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtTempOffset
                labValueDescription.Text = Base.Language.GetText("ZoneDialogTempOffset", "T-Offset")
                labValueRange.Text = Base.GetDisplayTempDiffOnly(-30) & " .. " & Base.GetDisplayTempDiffOnly(30) & " " & Base.SystemSettings.TempUnitString
                With NumericKeyboard
                    .SetRanges((Base.GetDisplayTempDiffOnly(-30)), (Base.GetDisplayTempDiffOnly(30)))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtRateLevel
                labValueDescription.Text = Base.Language.GetText("ZoneDialogRateLevel", "Y")
                ' The upper limit is the tool's RateLevelBorder, shown as a percentage.
                labValueRange.Text = "0..." & m_Tool.RateLevelBorder.ToString() & "%"
                With NumericKeyboard
                    .SetRanges(0, m_Tool.RateLevelBorder)
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtParallelZoneRateLevelDelta
                labValueDescription.Text = Base.Language.GetText("ZoneDialogParallelZoneRateLevelDelta", "Y (Delta)")
                labValueRange.Text = "-30 .. +30 % (Delta)"
                With NumericKeyboard
                    ' A fixed range of -30 to +30 percent, with no unit conversion.
                    .SetRanges(-30, 30)
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = True
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtAdjusterOnOff
                labValueDescription.Text = Base.Language.GetText("ZoneDialogAdjuster", "STL")
                labValueRange.Text = Base.Language.GetText("RangeOnOff", "On/Off")
                panCtrl_2.Visible = True
            Case eDialogType.dtParallelZone
                labValueDescription.Text = Base.Language.GetText("ZoneDialogParallelZone", "PAR")
                labValueRange.Text = Base.SystemSettings.FirstDisplayZoneNo.ToString & " ... " & Base.SystemSettings.LastDisplayZoneNo(m_Tool.Zones.Count).ToString
                With NumericKeyboard
                    ' The limits are display zone numbers from the first to the last zone of the
                    ' tool. The Group and All keys are hidden, so a parallel zone is assigned to
                    ' one zone at a time. Unlike the other numeric types, the empty default is
                    ' edvInitValue and Enter is explicitly enabled.
                    .SetRanges(Base.SystemSettings.FirstDisplayZoneNo, Base.SystemSettings.LastDisplayZoneNo(m_Tool.Zones.Count))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvInitValue
                    .ButtonGroupVisible = False
                    .ButtonAllVisible = False
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                    .ButtonEnterEnabled = True
                End With
                panCtrl_1.Visible = True
            Case eDialogType.dtGroup
                labValueDescription.Text = Base.Language.GetText("ZoneDialogGroup", "Group")
                labValueRange.Text = "A..H,J,K"
                panCtrl_3.Visible = True
                ' The heatup forward level is offered only when the active tool's HeatupType is
                ' GroupHeatupForward.
                If Base.Tools.ActiveTool.HeatupType <> Tool.eHeatupType.GroupHeatupForward Then
                    labHeatupForwardLevel.Visible = False
                    cmbHeatupForwardLevel.Visible = False
                Else
                    labHeatupForwardLevel.Visible = True
                    cmbHeatupForwardLevel.Visible = True
                End If
            Case eDialogType.dtZoneName
                labValueDescription.Text = Base.Language.GetText("ZoneDialogZoneName", "Name")
                labValueRange.Text = ""
                panCtrl_4.Visible = True
                ' Adding and removing dictionary entries requires user level ulUser or higher.
                btnAddDict.Enabled = Base.UserLevel >= SellatorBase.eUserLevel.ulUser
                btnDictClear.Enabled = Base.UserLevel >= SellatorBase.eUserLevel.ulUser
                ' The name field spans from the left edge of btnBack to the right edge of
                ' btnForward. For example, btnBack.Left 10 and btnForward at Left 240 with Width
                ' 40 give Left 10 and Width 270.
                txtValue.Left = btnBack.Left
                txtValue.Width = btnForward.Left + btnForward.Width - btnBack.Left
                labValueRange.Visible = False
            Case eDialogType.dtTempUpperLevel
                labValueDescription.Text = Base.Language.GetText("ZoneDialogTempUpperLevel", "T-Up")
                labValueRange.Text = "0..." & Base.GetDisplayTempDiffOnly(99) & Base.SystemSettings.TempUnitString
                With NumericKeyboard
                    .SetRanges((Base.GetDisplayTempDiffOnly(0)), (Base.GetDisplayTempDiffOnly(99)))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = False
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
            Case eDialogType.dtTempLowerLevel
                labValueDescription.Text = Base.Language.GetText("ZoneDialogTempLowerLevel", "T-Low")
                labValueRange.Text = "0..." & Base.GetDisplayTempDiffOnly(99) & Base.SystemSettings.TempUnitString
                With NumericKeyboard
                    .SetRanges((Base.GetDisplayTempDiffOnly(0)), (Base.GetDisplayTempDiffOnly(99)))
                    .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvNULL
                    .ButtonGroupVisible = True
                    .ButtonAllVisible = False
                    .ButtonOnOffVisible = False
                    .ButtonAdaptionVisible = False
                    .ShowDecimalDelimiter = False
                End With
                panCtrl_1.Visible = True
                panMainInfo.Visible = True
        End Select
    End Sub


    ''' <summary>
    ''' The width is fixed at 288 before scaling. The height reaches the bottom of the panel the
    ''' dialog type uses plus a 3-pixel margin, and the form is then centred on the primary screen.
    ''' </summary>
    Private Sub SetFormSize()
        Select Case m_DialogType
            Case eDialogType.dtRateLevel, eDialogType.dtTempBoost, eDialogType.dtTempOffset, eDialogType.dtTempReduction, eDialogType.dtTempSetPoint, eDialogType.dtParallelZone, eDialogType.dtParameter_P, eDialogType.dtParameter_I, eDialogType.dtParameter_D, eDialogType.dtCurrentSetpoint, eDialogType.dtParallelZoneRateLevelDelta, eDialogType.dtTempLowerLevel, eDialogType.dtTempUpperLevel
                Me.Size = New Size(288, panCtrl_1.Top + panCtrl_1.Height + 3)
                panCtrl_1.Left = 3
                panCtrl_5.Left = 3
            Case eDialogType.dtAdjusterOnOff
                Me.Size = New Size(288, panCtrl_2.Top + panCtrl_2.Height + 3)
                panCtrl_2.Left = 3
            Case eDialogType.dtGroup
                Me.Size = New Size(288, panCtrl_3.Top + panCtrl_3.Height + 3)
                panCtrl_3.Left = 3
            Case eDialogType.dtZoneName
                Me.Size = New Size(288, panCtrl_4.Top + panCtrl_4.Height + 3)
                panCtrl_4.Left = 3
        End Select
        If m_SkipOnce Then ' Beim ersten Aufruf des Form wird die Break-width falsch errechnet. Daher muß diese mit SkipOnce übersprungen werden
            Me.Width = Me.Width * GlobalScale.Width
        End If
        m_SkipOnce = True
        ' Centring example: on an 800 by 480 screen, a form of 288 by 300 is placed at (256, 90).
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))
    End Sub

    ''' <summary>
    ''' Central step-and-redraw routine. Calls from the Back and Forward buttons move one zone.
    ''' Calls with no sender, from ShowZoneDialog and the other handlers, only redraw the current
    ''' zone. Before any step, the pending input of the zone being left is stored or checked.
    ''' </summary>
    Private Sub HandleMainAction(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing) Handles btnBack.Click, btnForward.Click
        Dim prevZone As Zone = m_ActualZone
        Dim ZoneChanged As Boolean = False
        Dim AutoCounterChanged As Boolean = False
        '' 2.Nächste Zone oder Vorgänger Zone '' 
        Select Case m_DialogType
            Case eDialogType.dtAdjusterOnOff, eDialogType.dtGroup, eDialogType.dtZoneName
                'nothing
            Case Else
                ' For monitoring zones the values are edited in the txtMonitoring boxes rather
                ' than the keyboard, so they are read back into the scratch here before any step.
                If m_ActualZone.DialogTempValues.ZoneType = SellatorBase.eZoneTyp.ztMonitoring Then
                    m_ActualZone.DialogTempValues.Value = CInt(txtMonitoringSet.Text)
                    m_ActualZone.DialogTempValues.TempMonitoringUpper = CInt(txtMonitoringUpper.Text)
                    m_ActualZone.DialogTempValues.TempMonitoringLower = CInt(txtMonitoringLower.Text)
                    m_ActualZone.DialogTempValues.MonitoringZoneAlarmAction = optMonitoringAction.SelectedIndex
                Else
                    ' The range check blocks only a step to another zone, and the user is told
                    ' why. A plain redraw with no sender is never blocked. Out-of-range keyboard
                    ' values are not stored anyway, because NumericKeyboard_ValueChanged ignores
                    ' them.
                    If (sender Is btnForward Or sender Is btnBack) And NumericKeyboard.isValueOutOfRange Then
                        clsMain.ShowMessagebox(Base.Language.GetText("msgOutOfRange", "Wert außerhalb des Bereiches!"), Base.Language.GetText("msgHeaderOutOfRange", "Bitte Eingabe überprüfen"), MessageBoxButtons.OK)
                        Return
                    End If
                End If
        End Select
        If sender Is btnForward Then
            ' Stepping stops at the first and the last zone. Only a forward step allows the name
            ' auto-counter to run.
            If m_ActualZoneNo < m_Tool.Zones.Count Then
                m_ActualZoneNo += 1
                ZoneChanged = True
                AutoCounterChanged = True
            End If
        ElseIf sender Is btnBack Then
            If m_ActualZoneNo > 1 Then
                m_ActualZoneNo -= 1
                ZoneChanged = True
            End If
        End If
        'Logik zur aktivierung der vorwärts- rückwärts Buttons'
        btnForward.Enabled = m_ActualZoneNo < m_Tool.Zones.Count
        btnBack.Enabled = m_ActualZoneNo > 1

        ' Converts the 1-based zone position to the 0-based collection index.
        m_ActualZone = m_Tool.Zones.Item(m_ActualZoneNo - 1)
        m_LeastOneMonitoringZoneDisplay = False
        If m_ActualZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
            m_LeastOneMonitoringZoneDisplay = True
        End If

        ' On a zone change, the dictionary combo goes back to its blank entry while the flag is
        ' set. This keeps the new zone's scratch name from being replaced by an empty string.
        If m_DialogType = eDialogType.dtZoneName And ZoneChanged Then
            m_DoNotOverwriteZoneName = True
            cmbDictonary.SelectedIndex = 0
            m_DoNotOverwriteZoneName = False
            ShowDictonaryEntryCount()
        End If
        ' Only the button that would change the scratch adjuster mode is enabled.
        btnOn.Enabled = Not (m_ActualZone.DialogTempValues.AdjusterMode)
        btnOff.Enabled = m_ActualZone.DialogTempValues.AdjusterMode

        '' 3.Update der AnzeigeElemente '' 
        If m_DialogType = eDialogType.dtTempSetPoint And m_ActualZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
            panCtrl_1.Visible = False
            panCtrl_5.Visible = True
            txtValue.Visible = False
            txtMonitoringSet.EnableAutoEdit(m_ActualZone.Caption, Base.SystemSettings.TempUnitString, m_ActualZone.DialogTempValues.Value, False, Base.GetDisplayTemp(0), MaxSensortTempDisplay, False)
            txtMonitoringUpper.EnableAutoEdit(m_ActualZone.Caption, Base.SystemSettings.TempUnitString, m_ActualZone.DialogTempValues.TempMonitoringUpper, False, 0, Base.GetDisplayTempDiffOnly(99), False)
            txtMonitoringLower.EnableAutoEdit(m_ActualZone.Caption, Base.SystemSettings.TempUnitString, m_ActualZone.DialogTempValues.TempMonitoringLower, False, 0, Base.GetDisplayTempDiffOnly(99), False)
            txtMonitoringUpper.Enabled = Base.UserLevel > SellatorBase.eUserLevel.ulLevelZero
            txtMonitoringLower.Enabled = Base.UserLevel > SellatorBase.eUserLevel.ulLevelZero
            optMonitoringAction.SelectedIndex = m_ActualZone.DialogTempValues.MonitoringZoneAlarmAction
            optMonitoringAction.Enabled = Base.UserLevel > SellatorBase.eUserLevel.ulLevelZero
        Else
            panCtrl_1.Visible = True
            panCtrl_5.Visible = False
            txtValue.Visible = True
        End If
        If m_DialogType = eDialogType.dtGroup Then
            'Ablehnen keine Gruppe zugewiesen da keine aktiven Gruppen verfügbar sind
            If m_ActualZone.DialogTempValues.GroupKey = "" And Not m_ActualZone.DialogTempValues.GroupKey = MonitoringZoneString Then
                If Not prevZone Is Nothing Then  'Falls keine Gruppe Verwendung ist
                    m_ActualZone.DialogTempValues.GroupKey = prevZone.DialogTempValues.GroupKey
                End If
            End If
        End If
        ' Group min/max settings are available only for a real group key, not for a blank key or
        ' the monitoring pseudo key.
        btnGroupMinMaxTemps.Enabled = Not m_ActualZone.DialogTempValues.GroupKey = Nothing And Not m_ActualZone.DialogTempValues.GroupKey = MonitoringZoneString

        '3.Auto count der Zone'
        If m_DialogType = eDialogType.dtZoneName Then
            ' Runs only with the auto-counter checked, after a forward step, and when the new
            ' zone's scratch name is empty. The previous zone's name is split into a text prefix
            ' and a trailing number, and the number is increased by one. For example, "Heat 7"
            ' splits into "Heat " and "7" and gives "Heat 8". A name without a trailing number
            ' gives a single part and is not copied.
            If chkAutoCounter.Checked Then
                If AutoCounterChanged Then
                    Dim strZoneNameSplit As String()
                    If m_ActualZone.DialogTempValues.ZoneName = "" Then
                        If Not prevZone Is Nothing Then
                            strZoneNameSplit = SplitZoneName(prevZone.DialogTempValues.ZoneName)
                            If (strZoneNameSplit.Count = 2) Then
                                If IsNumeric(strZoneNameSplit(1)) Then
                                    m_ActualZone.DialogTempValues.ZoneName = strZoneNameSplit(0) & CInt(strZoneNameSplit(1)) + 1
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The side labels show the neighbouring numbers as the current display number plus or
        ' minus one, and each is visible only while its step button is enabled.
        labMainNumber.Text = Base.SystemSettings.GetDisplayZoneNo(m_ActualZoneNo).ToString
        If btnForward.Enabled Then
            With labRightNumber
                .Visible = True
                .Text = (Base.SystemSettings.GetDisplayZoneNo(m_ActualZoneNo) + 1).ToString
            End With
        Else
            labRightNumber.Visible = False
        End If
        If btnBack.Enabled Then
            With labLeftNumber
                .Visible = True
                .Text = (Base.SystemSettings.GetDisplayZoneNo(m_ActualZoneNo) - 1).ToString
            End With
        Else
            labLeftNumber.Visible = False
        End If

        If m_ZoneRange = eZoneRange.zrGroup Then
            labZoneRange.Text = Base.Language.GetText("ZoneRangeGroup", "Group")
        ElseIf m_ZoneRange = eZoneRange.zrAll Then
            labZoneRange.Text = Base.Language.GetText("ZoneRangeAll", "All")
        Else
            labZoneRange.Text = ""
        End If

        With m_ActualZone
            ' The header uses the zone's live caption and real group key, not the scratch group
            ' chosen in this dialog. It is rewritten only when one of them differs.
            If Header.Text <> m_ActualZone.Caption Or Header.GroupText <> m_ActualZone.GroupKey Then
                Header.Text = m_ActualZone.Caption
                Header.GroupText = m_ActualZone.GroupKey
            End If
            ' The phase connector is shown only when phase definitions exist and the zone is not
            ' marked as a monitoring zone in the scratch values.
            If Base.ZoneConnectors.isPhaseDefinitionAvailable() And Not m_ActualZone.DialogTempValues.GroupKey = MonitoringZoneString Then
                labPhaseConnector.Text = m_ActualZone.Connector.Text
            Else
                labPhaseConnector.Text = ""
            End If
            Select Case m_DialogType
                Case eDialogType.dtTempSetPoint, eDialogType.dtTempBoost, eDialogType.dtTempReduction, eDialogType.dtTempOffset, eDialogType.dtRateLevel, eDialogType.dtParallelZone, eDialogType.dtParameter_P, eDialogType.dtParameter_I, eDialogType.dtParameter_D, eDialogType.dtCurrentSetpoint, eDialogType.dtTempUpperLevel, eDialogType.dtTempLowerLevel
                    txtValue.Text = .DialogTempValues.Value.ToString
                    If .ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                        txtMonitoringSet.Text = .DialogTempValues.Value.ToString
                        txtMonitoringLower.Text = .DialogTempValues.TempMonitoringLower.ToString
                        txtMonitoringUpper.Text = .DialogTempValues.TempMonitoringUpper.ToString
                        optMonitoringAction.SelectedIndex = .DialogTempValues.MonitoringZoneAlarmAction
                        ' For monitoring zones the range label shows the sensor range instead of
                        ' the zone's set point limits.
                        labValueRange.Text = Base.GetDisplayTemp(0) & " ... " & MaxSensortTempDisplay & " " & Base.SystemSettings.TempUnitString
                    Else
                        If m_DialogType = eDialogType.dtTempSetPoint Then
                            labValueRange.Text = m_ActualZone.MinTempDisplay & " ... " & m_ActualZone.MaxTempDisplay & " " & Base.SystemSettings.TempUnitString
                            ' For regulating zones the set point limits follow the zone shown, so
                            ' a step can change both the label and the keyboard range.
                            NumericKeyboard.SetRanges(m_ActualZone.MinTempDisplay, m_ActualZone.MaxTempDisplay)
                        End If
                    End If
                Case eDialogType.dtParallelZoneRateLevelDelta
                    txtValue.Text = .DialogTempValues.Value.ToString
                Case eDialogType.dtAdjusterOnOff
                    txtValue.Text = IIf(.DialogTempValues.AdjusterMode, Base.Language.GetText("AdjusterOn", "On"), Base.Language.GetText("AdjusterOff", "Off"))
                Case eDialogType.dtGroup
                    txtValue.Text = .DialogTempValues.GroupKey
                    'Groupverwendun in abhängigkeit der Gruppenwahl
                    If (Not .DialogTempValues.GroupKey = "") And (Not .DialogTempValues.GroupKey = MonitoringZoneString) Then
                        ' The checkbox shows the group's dialog-time leak flag, which is applied
                        ' to the group only on OK. It is forced off for a blank key or the pseudo
                        ' key.
                        chkLeakControl.Checked = m_ActualZone.Parent.GetGroupByKey(.DialogTempValues.GroupKey).isLeakControlledDialogTemp
                    Else
                        chkLeakControl.Checked = False
                    End If
                    If .DialogTempValues.GroupKey = MonitoringZoneString Then
                        chkLeakControl.Visible = False
                        Me.labLeakControl.Text = Base.Language.GetText("labMonitoringZone", "Überwachungszone")
                    Else
                        chkLeakControl.Visible = True
                        Me.labLeakControl.Text = Base.Language.GetText("labLeakControl", "Leckageueberwachung:")
                    End If
                    If (Not .DialogTempValues.GroupKey = "") And (Not .DialogTempValues.GroupKey = MonitoringZoneString) Then
                        ' The combo index equals the level because item 0 is "Off" and items 1 to
                        ' 10 are the levels.
                        cmbHeatupForwardLevel.SelectedIndex = (m_ActualZone.Parent.GetGroupByKey(.DialogTempValues.GroupKey).HeatupForwardLevelTemp)
                    Else
                        cmbHeatupForwardLevel.SelectedIndex = 0
                    End If
                Case eDialogType.dtZoneName
                    txtValue.Text = .DialogTempValues.ZoneName
            End Select
            txtValue.ForeColor = Color.Black
            ' The keyboard is seeded with the scratch value for every dialog type, so typing
            ' starts from the zone shown.
            NumericKeyboard.ValueText = .DialogTempValues.Value.ToString
            labOnOff.Text = IIf(.DialogTempValues.Activ, Base.Language.GetText("ZoneActivON", "ON"), Base.Language.GetText("ZoneActivOFF", "OFF"))
            labADA.Text = IIf(.DialogTempValues.AdaptionRequestFlag, Base.Language.GetText("ZoneADAActiv", "ADA aktiv"), "")
        End With
    End Sub

    ''' <summary>
    ''' Returns a one-element array holding the whole name, unless the name has at least two
    ''' characters, starts with a non-digit and ends with a digit. In that case it returns two
    ''' elements: the run of non-digits from the start and the run of digits at the end. For
    ''' example, "Zone12" gives {"Zone", "12"} and "12A" gives {"12A"}. In the digit loop,
    ''' ReturnValue(1) starts as Nothing, which VB concatenates as an empty string.
    ''' </summary>
    Private Function SplitZoneName(ByVal ZoneName As String) As String()
        Dim ReturnValue(0) As String
        ReturnValue(0) = ZoneName
        If ZoneName.Length >= 2 Then
            If Not IsNumeric(ZoneName.Substring(0, 1)) And IsNumeric(Microsoft.VisualBasic.Strings.Right(ZoneName, 1)) Then
                ReDim Preserve ReturnValue(1)
                ReturnValue(0) = ""
                Dim szCount As Integer
                For szCount = 0 To ZoneName.Length - 1
                    If Not IsNumeric(ZoneName.Substring(szCount, 1)) Then
                        ReturnValue(0) = ReturnValue(0) & ZoneName.Substring(szCount, 1)
                    Else
                        Exit For
                    End If
                Next
                For szCount2 As Int32 = ZoneName.Length - 1 To 0 Step -1
                    If IsNumeric(ZoneName.Substring(szCount2, 1)) Then
                        ReturnValue(1) = ZoneName.Substring(szCount2, 1) & ReturnValue(1)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' In group or all scope, copies the displayed zone's scratch value to every member, the
    ''' displayed zone included. Nothing is copied in single scope or when the displayed zone's real
    ''' GroupKey is blank. Group membership compares real group keys, not scratch keys.
    ''' </summary>
    Private Sub CopyVALUEToZoneRangeMembers()
        If m_ZoneRange = eZoneRange.zrZone Or (m_ZoneRange = eZoneRange.zrGroup And m_ActualZone.GroupKey = "") Then Exit Sub
        For Each Zone As Zone In m_Tool.Zones
            Dim IsMemberOfZoneRange As Boolean = False
            Select Case m_ZoneRange
                Case eZoneRange.zrGroup
                    If Zone.GroupKey = m_ActualZone.GroupKey Then IsMemberOfZoneRange = True
                Case eZoneRange.zrAll
                    IsMemberOfZoneRange = True
            End Select
            If IsMemberOfZoneRange Then
                Zone.DialogTempValues.Value = m_ActualZone.DialogTempValues.Value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the adaption flag under the same scope rules as CopyVALUEToZoneRangeMembers.
    ''' </summary>
    Private Sub CopyADAtoZoneRangeMembers()
        If m_ZoneRange = eZoneRange.zrZone Or (m_ZoneRange = eZoneRange.zrGroup And m_ActualZone.GroupKey = "") Then Exit Sub
        For Each Zone As Zone In m_Tool.Zones
            Dim IsMemberOfZoneRange As Boolean = False

            Select Case m_ZoneRange
                Case eZoneRange.zrGroup
                    If Zone.GroupKey = m_ActualZone.GroupKey Then IsMemberOfZoneRange = True
                Case eZoneRange.zrAll
                    IsMemberOfZoneRange = True
            End Select
            If IsMemberOfZoneRange Then
                Zone.DialogTempValues.AdaptionRequestFlag = m_ActualZone.DialogTempValues.AdaptionRequestFlag
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the on/off state under the same scope rules as CopyVALUEToZoneRangeMembers.
    ''' </summary>
    Private Sub CopyONOFFtoZoneRangeMembers()
        If m_ZoneRange = eZoneRange.zrZone Or (m_ZoneRange = eZoneRange.zrGroup And m_ActualZone.GroupKey = "") Then Exit Sub
        For Each Zone As Zone In m_Tool.Zones
            Dim IsMemberOfZoneRange As Boolean = False

            Select Case m_ZoneRange
                Case eZoneRange.zrGroup
                    If Zone.GroupKey = m_ActualZone.GroupKey Then IsMemberOfZoneRange = True
                Case eZoneRange.zrAll
                    IsMemberOfZoneRange = True
            End Select
            If IsMemberOfZoneRange Then
                Zone.DialogTempValues.Activ = m_ActualZone.DialogTempValues.Activ
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles the keyboard's extended keys and the Enter and Exit buttons of every panel. For
    ''' every key except Exit, numeric dialogs first reject an out-of-range value, except for a
    ''' monitoring zone in the set point dialog, and store the monitoring editor's boxes. After the
    ''' key's action, the form either closes or is redrawn.
    ''' </summary>
    Private Sub HandleSpezialButtons(ByVal Key As SellatorNumericKeyboard.eExtendedKey) Handles NumericKeyboard.ExtendedKeyPressed
        If Key <> SellatorNumericKeyboard.eExtendedKey.skExit Then
            Select Case m_DialogType
                Case eDialogType.dtAdjusterOnOff, eDialogType.dtGroup, eDialogType.dtZoneName
                    'nothing'
                Case Else
                    If Not (m_DialogType = eDialogType.dtTempSetPoint And m_ActualZone.ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then
                        If Not m_DialogType = eDialogType.dtGroup And NumericKeyboard.isValueOutOfRange Then
                            clsMain.ShowMessagebox(Base.Language.GetText("msgOutOfRange", "Wert außerhalb des Bereiches!"), Base.Language.GetText("msgHeaderOutOfRange", "Bitte Eingabe überprüfen"), MessageBoxButtons.OK)
                            Return
                        End If
                    End If
                    If m_ActualZone.DialogTempValues.ZoneType = SellatorBase.eZoneTyp.ztMonitoring Then
                        m_ActualZone.DialogTempValues.Value = CInt(txtMonitoringSet.Text)
                        m_ActualZone.DialogTempValues.TempMonitoringUpper = CInt(txtMonitoringUpper.Text)
                        m_ActualZone.DialogTempValues.TempMonitoringLower = CInt(txtMonitoringLower.Text)
                        m_ActualZone.DialogTempValues.MonitoringZoneAlarmAction = optMonitoringAction.SelectedIndex
                    End If
            End Select
        End If
        Select Case Key
            Case SellatorNumericKeyboard.eExtendedKey.skExit
                ' Exit skips validation and returns Cancel. ShowZoneDialog writes back only on OK,
                ' so all scratch edits are discarded.
                m_DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Return
            Case SellatorNumericKeyboard.eExtendedKey.skEnter
                m_DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Return
            Case SellatorNumericKeyboard.eExtendedKey.skOnOff, SellatorNumericKeyboard.eExtendedKey.skAdaption
                If Key = SellatorNumericKeyboard.eExtendedKey.skAdaption Then
                    ' Each toggle is applied to the displayed zone and then copied across the
                    ' current scope.
                    m_ActualZone.DialogTempValues.AdaptionRequestFlag = Not m_ActualZone.DialogTempValues.AdaptionRequestFlag
                    Call Me.CopyADAtoZoneRangeMembers()
                Else
                    m_ActualZone.DialogTempValues.Activ = Not m_ActualZone.DialogTempValues.Activ
                    Call Me.CopyONOFFtoZoneRangeMembers()
                End If
            Case SellatorNumericKeyboard.eExtendedKey.skAll
                ' All switches between all zones and the single zone. Switching it on copies the
                ' displayed zone's pending edits to every zone: the value if it differs from
                ' UnChangedValue, and on/off and adaption if they differ from the live zone. For
                ' example, entering 220 on zone 3 and then pressing All sets every zone's scratch
                ' value to 220. Later keyboard entries keep copying while the scope stays zrAll.
                If m_ZoneRange = eZoneRange.zrAll Then
                    m_ZoneRange = eZoneRange.zrZone
                Else
                    m_ZoneRange = eZoneRange.zrAll
                    If m_ActualZone.DialogTempValues.Value <> m_ActualZone.DialogTempValues.UnChangedValue Then
                        Call CopyVALUEToZoneRangeMembers()
                    End If
                    If m_ActualZone.DialogTempValues.Activ <> m_ActualZone.isActiv Then
                        Call CopyONOFFtoZoneRangeMembers()
                    End If
                    If m_ActualZone.DialogTempValues.AdaptionRequestFlag <> m_ActualZone.hasAdaptionRequestFlag(False) Then
                        Call CopyADAtoZoneRangeMembers()
                    End If
                End If
            Case SellatorNumericKeyboard.eExtendedKey.skGroup
                ' Group works like All but limits copying to the displayed zone's group. Pressing
                ' it while All is active switches the scope to the group.
                If m_ZoneRange = eZoneRange.zrGroup Then
                    m_ZoneRange = eZoneRange.zrZone
                Else
                    m_ZoneRange = eZoneRange.zrGroup
                    If m_ActualZone.DialogTempValues.Value <> m_ActualZone.DialogTempValues.UnChangedValue Then
                        Call CopyVALUEToZoneRangeMembers()
                    End If
                    If m_ActualZone.DialogTempValues.Activ <> m_ActualZone.isActiv Then
                        Call CopyONOFFtoZoneRangeMembers()
                    End If
                    If m_ActualZone.DialogTempValues.AdaptionRequestFlag <> m_ActualZone.hasAdaptionRequestFlag(False) Then
                        Call CopyADAtoZoneRangeMembers()
                    End If
                End If
        End Select
        ' The redraw after each non-closing key updates labZoneRange and the on/off and adaption
        ' labels.
        HandleMainAction()
    End Sub

    ''' <summary>
    ''' An out-of-range entry is shown in red and is not stored. A valid entry is stored in the
    ''' displayed zone's scratch value and copied across the current scope.
    ''' </summary>
    Private Sub NumericKeyboard_ValueChanged(ByVal ValueText As String, ByVal Value As Double, ByVal isValueOutOfRange As Boolean) Handles NumericKeyboard.ValueChanged
        txtValue.Text = ValueText
        If isValueOutOfRange Then
            txtValue.ForeColor = Color.Red
        Else
            txtValue.ForeColor = Color.Black
            m_ActualZone.DialogTempValues.Value = Value
            Call CopyVALUEToZoneRangeMembers()
        End If
    End Sub

    ''' <summary>
    ''' The button name decides the adjuster mode. The redraw that follows re-enables only the
    ''' opposite button.
    ''' </summary>
    Private Sub HandleOnOffClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOff.Click, btnOn.Click
        Select Case CType(sender, SellatorButton).Name.ToUpperInvariant
            Case "BTNON"
                m_ActualZone.DialogTempValues.AdjusterMode = True
            Case "BTNOFF"
                m_ActualZone.DialogTempValues.AdjusterMode = False
        End Select
        HandleMainAction()
    End Sub


    ''' <summary>
    ''' Each panel has its own Enter and Exit pair. All of them map to the same keys, so every close
    ''' goes through the checks in HandleSpezialButtons.
    ''' </summary>
    Private Sub HandleExitEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter1.Click, btnEnter2.Click, btnEnter3.Click, btnEnter4.Click, btnExit1.Click, btnExit2.Click, btnExit3.Click, btnExit4.Click
        Select Case CType(sender, SellatorButton).Name.ToUpperInvariant
            Case "BTNENTER1", "BTNENTER2", "BTNENTER3", "BTNENTER4"
                HandleSpezialButtons(SellatorNumericKeyboard.eExtendedKey.skEnter)
            Case "BTNEXIT1", "BTNEXIT2", "BTNEXIT3", "BTNEXIT4"
                HandleSpezialButtons(SellatorNumericKeyboard.eExtendedKey.skExit)
        End Select
    End Sub

    ''' <summary>
    ''' The Tag marks the monitoring and group settings buttons. Every other button, btnGroupBlank
    ''' included, uses its Text as the new scratch group key. The settings dialog edits the group
    ''' with the current scratch key on the active tool.
    ''' </summary>
    Private Sub HandleGroupClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGroupA.Click, btnGroupB.Click, btnGroupC.Click, btnGroupD.Click, btnGroupE.Click, btnGroupF.Click, btnGroupG.Click, btnGroupH.Click, btnGroupJ.Click, btnGroupK.Click, btnMonitoring.Click, btnGroupMinMaxTemps.Click, btnGroupBlank.Click
        If CType(sender, SellatorButton).Tag = "btnMonitoring" Then
            m_ActualZone.DialogTempValues.GroupKey = MonitoringZoneString
        ElseIf CType(sender, SellatorButton).Tag = "btnGroupSettings" Then
            'Die Min Max Punkte editieren'
            Dim GroupToChange As Group = Base.Tools.ActiveTool.GetGroupByKey(m_ActualZone.DialogTempValues.GroupKey)
            Call My.Forms.frmMinMaxTempGroup.ShowMinMaxTempGroupDialog(GroupToChange)
        Else
            m_ActualZone.DialogTempValues.GroupKey = CType(sender, SellatorButton).Text
        End If
        HandleMainAction()
    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Index -1 is ignored. Any other selection is shown in txtValue and becomes the scratch name,
    ''' unless HandleMainAction is only resetting the combo during a zone change.
    ''' </summary>
    Private Sub cmbDictonary_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmbDictonary.SelectedIndexChanged
        If Not NewSelectedIndex = -1 Then
            txtValue.Text = cmbDictonary.SelectedItem.ToString
            If Not m_DoNotOverwriteZoneName Then
                m_ActualZone.DialogTempValues.ZoneName = cmbDictonary.SelectedItem.ToString
            End If
            ShowDictonaryEntryCount()
        End If
    End Sub

    Private Sub ShowDictonaryEntryCount()
        ' The empty-text argument is the localised placeholder shown when the dictionary has no
        ' entries.
        labDictItemCount.Text = cmbDictonary.GetItemCountText(Base.Language.GetText("labDictItemCountEmpty", "(leer)"), True)
    End Sub

    Private Sub txtValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.Click
        '2. Zone Name input'
        If m_DialogType = eDialogType.dtZoneName Then
            ' An accepted text becomes the displayed zone's scratch name, and the redraw shows it
            ' in the header area and the value field.
            If clsMain.frmTextValueInput.ShowTextInputDialog(Header.Text, txtValue.Text, 11, False) = Windows.Forms.DialogResult.OK Then
                txtValue.Text = clsMain.frmTextValueInput.KeyBoardValue
                m_ActualZone.DialogTempValues.ZoneName = clsMain.frmTextValueInput.KeyBoardValue
                HandleMainAction()
            End If
        End If
    End Sub

    Private Sub chkLeakControl_CheckStateChanged() Handles chkLeakControl.CheckStateChanged
        ' Stores the flag in the group's dialog-time field. ShowZoneDialog copies it to the live
        ' group on OK, so Exit discards it.
        If Not m_ActualZone.DialogTempValues.GroupKey = "" Then
            m_ActualZone.Parent.GetGroupByKey(m_ActualZone.DialogTempValues.GroupKey).isLeakControlledDialogTemp = chkLeakControl.Checked
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the selected entry from both the language dictionary and the combo, but never
    ''' the blank entry at index 0. Add stores the current text only if it is not empty and no entry
    ''' from index 1 on matches it ignoring case. It then selects the new entry.
    ''' </summary>
    Private Sub HandleDictonary(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddDict.Click, btnDictClear.Click
        If sender Is btnDictClear Then
            With cmbDictonary
                If .SelectedIndex > 0 Then
                    Base.Language.DictionaryDeleteEntry(.SelectedItem.ToString)
                    .ItemDelete(.SelectedItem)
                    ShowDictonaryEntryCount()
                End If
            End With
        Else
            '1. Texteingabe hinzufügen in alle Dictionarys'
            If Not txtValue.Text = "" Then
                Dim ExistsInDictonary As Boolean = False
                For i As Integer = 1 To cmbDictonary.ItemsCount - 1
                    If txtValue.Text.ToUpper = cmbDictonary.ItemText(i).ToUpper Then ExistsInDictonary = True
                Next
                If Not ExistsInDictonary Then
                    Base.Language.DictionaryAddEntry(txtValue.Text)
                    With cmbDictonary
                        .ItemAdd(txtValue.Text)
                        .SelectedIndex = .ItemsCount - 1
                        ShowDictonaryEntryCount()
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub chkAutoCounter_CheckStateChanged() Handles chkAutoCounter.CheckStateChanged
        If chkAutoCounter.Checked Then
            ' Auto-counting needs a trailing number. A name that does not end in a digit gets " 1"
            ' appended and is saved as the scratch name, so "Heater" becomes "Heater 1".
            If txtValue.Text.Trim.Length > 10 Then txtValue.Text = txtValue.Text.Substring(0, 9)
            If Not IsNumeric(Microsoft.VisualBasic.Strings.Right(txtValue.Text.Trim, 1)) Then
                txtValue.Text = txtValue.Text.Trim & " 1"
                m_ActualZone.DialogTempValues.ZoneName = txtValue.Text
            End If
        End If
    End Sub

    Private Sub cmbHeatupForwardLevel_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmbHeatupForwardLevel.SelectedIndexChanged
        ' Guarded because the combo can change before ShowZoneDialog has set a zone. The index is
        ' stored as the group's HeatupForwardLevelTemp and becomes live only on OK.
        If Not m_ActualZone Is Nothing Then
            If (Not m_ActualZone.DialogTempValues.GroupKey = "") And (Not m_ActualZone.DialogTempValues.GroupKey = MonitoringZoneString) Then
                m_ActualZone.Parent.GetGroupByKey(m_ActualZone.DialogTempValues.GroupKey).HeatupForwardLevelTemp = NewSelectedIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the form by the header's drag offsets and clamps it to the primary screen. For
    ''' example, on an 800-pixel-wide screen a 288-pixel form dragged to X 600 is placed at X 512.
    ''' </summary>
    Private Sub Header_MoveWindow(ByVal xOffset As Integer, ByVal yOffset As Integer) Handles Header.MoveWindows
        Dim WindowLocation As New Point(Me.Location.X + xOffset, Me.Location.Y + yOffset)
        If WindowLocation.X < 0 Then WindowLocation.X = 0
        If WindowLocation.Y < 0 Then WindowLocation.Y = 0
        If WindowLocation.X + Me.Width > Screen.PrimaryScreen.Bounds.Width Then
            WindowLocation.X = Screen.PrimaryScreen.Bounds.Width - Me.Width
        End If
        If WindowLocation.Y + Me.Height > Screen.PrimaryScreen.Bounds.Height Then
            WindowLocation.Y = Screen.PrimaryScreen.Bounds.Height - Me.Height
        End If
        Me.Location = WindowLocation
    End Sub

    ''' <summary>
    ''' Toggles the displayed zone only, without copying across the current scope. It updates the
    ''' label directly instead of running HandleMainAction.
    ''' </summary>
    Private Sub btnOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOnOff.Click
        m_ActualZone.DialogTempValues.Activ = Not (m_ActualZone.DialogTempValues.Activ)
        labOnOff.Text = IIf(m_ActualZone.DialogTempValues.Activ, Base.Language.GetText("ZoneActivON", "ON"), Base.Language.GetText("ZoneActivOFF", "OFF"))
    End Sub

End Class
