''' <summary>
''' Edits one tool's settings in a modal dialog and writes the accepted values back to the tool and
''' the hardware controllers. ShowToolSettingsDialog fills the combo boxes, shapes the form for
''' read-only or editable use, loads the tool's values through ShowValues, and blocks in ShowDialog.
''' btnEnter and btnExit only record the result and close the form. Afterwards, an OK result copies
''' every field into the tool, corrects the temperature range, restarts the NVS and DMS servers and
''' saves the tool. The NVS and DMS subforms live as long as this form and are refilled from stored
''' data whenever one of them is cancelled.
''' </summary>
Public Class frmToolSettings
    Inherits SellatorForm
    ''' <summary>
    ''' The pages count up from zero so that HandlePanels can step between them with += 1 and -= 1.
    ''' </summary>
    Private Enum ePage
        PageCommon = 0
        PageExtented = 1
        PageNVS = 2
    End Enum
    Private m_ActualPage As ePage
    ''' <summary>
    ''' Only btnEnter and btnExit set this field. If the form is closed any other way, it keeps its
    ''' default, DialogResult.None, and nothing is applied.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_Tool As Tool
    Private m_showReadOnly As Boolean = False
    Private m_isNewTool As Boolean = False
    ''' <summary>
    ''' Deleting the RFID is only noted here. The tool's RFID is cleared only when the dialog ends
    ''' with OK.
    ''' </summary>
    Private m_RFIDDeleted As Boolean = False
    ''' <summary>
    ''' Both subforms are created once and kept, so values typed into them survive between openings
    ''' until a cancel resets them.
    ''' </summary>
    Private WithEvents m_NVSSettings As New frmNVSSettings
    Private WithEvents m_DMSSettings As New frmDMSSettings

    Public Function ShowToolSettingsDialog(ByVal Tool As Tool, ByVal ShowReadonly As Boolean, Optional ByVal isNewTool As Boolean = False) As DialogResult
        m_Tool = Tool
        m_showReadOnly = ShowReadonly
        m_isNewTool = isNewTool

        ' The item order must match Tool.eHeatupType, because ShowValues selects by
        ' CInt(.HeatupType) and the OK path casts SelectedIndex back to that enum.
        With cmbHeatupType
            .ItemAdd(clsMain.Base.Language.GetText("optHeatupTypStandard", "Standard"))
            .ItemAdd(clsMain.Base.Language.GetText("optHeatupTypZoneSynchronisation", "Synchronisiert (Zonen)"))
            .ItemAdd(clsMain.Base.Language.GetText("optHeatupTypGroupHeatupForward", "Aufheizfolge (Gruppen)"))
        End With
        ' Item order must match Tool.eNVSType and the index tests in m_NVSSettings_NVSTypeIndexChanged: 0 and 2 are
        ' time based, 1 and 3 way based.
        With m_NVSSettings.cmbNVSType
            .ItemAdd(clsMain.Base.Language.GetText("labNVSTimeNoLimitContact", "Zeit (ohne Endlagen Kontakte)"))
            .ItemAdd(clsMain.Base.Language.GetText("labNVSWayNoLimitContact", "Weg (ohne Endlagen Kontakte)"))
            .ItemAdd(clsMain.Base.Language.GetText("labNVSTimeWithLimitContact", "Zeit (mit Endlagen Kontakte)"))
            .ItemAdd(clsMain.Base.Language.GetText("labNVSWayWithLimitContact", "Weg (mit Endlagen Kontakte)"))
        End With
        ' The picture button is always hidden, and its click handler does nothing.
        cmdPictureDialog.Visible = False
        Me.chkAutoAdaption.Visible = m_Tool.isDefaultTool
        labAutoAdaption.Visible = m_Tool.isDefaultTool

        With clsMain.Base
            Me.labIndoorTemp.Visible = .isBZTInstallation
            Me.labIndoorDegrees_Degree.Visible = .isBZTInstallation
            Me.txtIndoorTemp.Visible = .isBZTInstallation
            Me.labZoneCount.Visible = Not .isBZTInstallation
            Me.txtZoneCount.Visible = Not .isBZTInstallation
        End With
        If ShowReadonly Then
            btnEnter.Visible = False
            DisableInputLabelControls(panCommon)
            DisableInputLabelControls(panExtented)
            DisableInputLabelControls(panExtentedNVS)
            chkAutoAdaption.Enabled = False
            cmdPictureDialog.Enabled = False
            cmbHeatupType.Enabled = False
            btnResetZonesToDefaults.Visible = False
            m_NVSSettings.cmbNVSType.Enabled = False
        Else
            ' Resetting zones to defaults is offered only for the default tool, and only to users
            ' at or above ulLevelZero.
            btnResetZonesToDefaults.Visible = m_Tool.isDefaultTool And clsMain.Base.UserLevel >= eUserLevel.ulLevelZero
        End If
        With Me
            ' Sizes the form to fit its buttons and the common panel, then centres it on the
            ' primary screen using half-width and half-height offsets.
            .Height = btnExit.Top + btnEnter.Height + 5
            .Width = panCommon.Left + panCommon.Width + 2
            .Location = New Point(CInt(Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), _
                              CInt(Screen.PrimaryScreen.Bounds.Height() / 2 - Me.Height / 2))
        End With
        ' All three panels sit at the same spot, so HandlePanels switches pages by changing
        ' visibility alone.
        panExtented.Location = panCommon.Location
        panExtentedNVS.Location = panCommon.Location
        ' The zone count is locked for the default tool. The check only touches a field that is
        ' still enabled, so a field disabled by the read-only pass stays disabled.
        If txtZoneCount.Enabled Then txtZoneCount.Enabled = Not m_Tool.isDefaultTool

        ' Translation must come before ShowValues, because ShowValues passes the label texts, such
        ' as labZoneCount.Text, as captions to EnableAutoEdit.
        clsMain.Base.Language.TranslateForm(Me)

        ShowValues(m_Tool)
        m_ActualPage = ePage.PageCommon
        ' Passing Nothing skips the button-name step, so HandlePanels only applies the Common page
        ' set on the line before.
        HandlePanels(Nothing, Nothing)
        Me.ShowDialog()

        Dim SwapTemp As Integer
        Dim ActualZone As Zone
        ' Values are written back only after OK. Cancel, or any other way of closing, leaves the
        ' tool as it was, except for zone resets already made by btnResetZonesToDefaults.
        If m_DialogResult = DialogResult.OK Then
            With m_Tool
                .SetNewZoneCount(CInt(txtZoneCount.Text))
                .BoostTime = CInt(txtBoostTime.Text)
                .HeatCurrentAlarmBand = CInt(txtHeatCurrentAlarmBand.Text)

                ' Entries are in display units and are converted back to system temperatures,
                ' mirroring the GetDisplayTemp conversion used in ShowValues.
                .MaxTemp = clsMain.Base.GetSystemTemp(CInt(txtMaxTemp.Text))
                .MinTemp = clsMain.Base.GetSystemTemp(CInt(txtMinTemp.Text))
                .IndoorTemp = clsMain.Base.GetSystemTemp(CInt(txtIndoorTemp.Text))

                ' An inverted range is swapped. An empty range is widened by 5 on each side and
                ' clamped to 0..500. For example, 200/200 becomes 195/205, and 2/2 becomes 0/7.
                If .MinTemp > .MaxTemp Then
                    SwapTemp = CInt(.MinTemp)
                    .MinTemp = .MaxTemp
                    .MaxTemp = SwapTemp
                ElseIf .MinTemp = .MaxTemp Then
                    .MinTemp -= 5
                    If .MinTemp < 0 Then .MinTemp = 0
                    .MaxTemp += 5
                    If .MaxTemp > 500 Then .MaxTemp = 500
                End If

                ' Only regulation zones are pulled into the new range. With a range of 50..250, a
                ' set point of 300 becomes 250 and one of 30 becomes 50.
                For Each ActualZone In .Zones
                    If ActualZone.ZoneTyp = SellatorBase.eZoneTyp.ztRegulation Then
                        If ActualZone.TempSetPoint(False) < .MinTemp Then
                            ActualZone.TempSetPoint(False) = .MinTemp
                        ElseIf ActualZone.TempSetPoint(False) > .MaxTemp Then
                            ActualZone.TempSetPoint(False) = .MaxTemp
                        End If
                    End If
                Next

                .RateLevelBorder = CInt(txtRateLevelBorder.Text)
                .ReductionTime = CInt(txtReductionTime.Text)
                .SwitchOffDelay = CInt(txtSwitchOffTime.Text)
                .StartupTimeMinutes = CInt(txtStartupTime.Text)
                .StartupPowerReduction = CInt(txtStartupPowerLimitation.Text)
                ' These two are converted with the difference-only routine, so they are treated as
                ' temperature offsets rather than absolute temperatures.
                .TempLowerLevel = clsMain.Base.GetSystemTempDiffOnly(CInt(txtTempLowerLevel.Text))
                .TempUpperLevel = clsMain.Base.GetSystemTempDiffOnly(CInt(txtTempUpperLevel.Text))
                .AutoAdaption = chkAutoAdaption.Checked
                .HeatupType = CType(cmbHeatupType.SelectedIndex, Tool.eHeatupType)
                If m_RFIDDeleted Then .RFID = ""
                .HeatThroughingTimeMinutes = CInt(txtHeatThroughingTime.Text)
                .Comment = txtComment.Text
                .Username = txtContactPerson.Text
                .Material = txtMaterial.Text
                .SGMReadyTime = CInt(txtSGMReadyTime.Text)
                .NVSType = CType(m_NVSSettings.cmbNVSType.SelectedIndex, Tool.eNVSType)
                .NVSWaySensorLenght = CInt(m_NVSSettings.txtWaySensorLenght.Text)
                .NVSCycleTime = CInt(m_NVSSettings.txtCycleTime.Text)
                .SetNewNVSChannelCount(CInt(m_NVSSettings.txtChannelCount.Text))
                ' The NVS server is always stopped. It is started again with the system address
                ' and port only when at least one channel is configured.
                If CInt(m_NVSSettings.txtChannelCount.Text) = 0 Then
                    clsMain.Hardware.NVSController.StopServer()
                Else
                    clsMain.Hardware.NVSController.StopServer()
                    clsMain.Hardware.NVSController.StartServer(clsMain.Base.SystemSettings.NVSAddress, clsMain.Base.SystemSettings.NVSPort)
                End If
                ' The DMS values go to the active tool's DmsData, the same object that
                ' ResetDMSValues fills the subform from, and not to m_Tool.
                With clsMain.Base.Tools.ActiveTool.DmsData
                    .ApplyPrimaryToMainDialogDisplaySettings()
                    ' DialogChannelCount holds the count edited in the DMS subform. It becomes the
                    ' real ChannelCount only here, on OK.
                    .ChannelCount = .DialogChannelCount
                    .CycleTime = CInt(m_DMSSettings.txtCycleTime.Text)
                    .MaxPressure = CInt(m_DMSSettings.txtMaxPressure.Text)
                    .InvertAlarm = m_DMSSettings.chkInvertAlarm.Checked
                    .MaximumBadCountPercentage = CInt(m_DMSSettings.txtMaximumBadCount.Text)
                    ' The reference count is parsed from the selected combo item itself, not from
                    ' its index.
                    .MaximumBadCountReferenceCount = CInt(m_DMSSettings.cmbPerCount.SelectedItem)
                    If .ChannelCount > 0 Then
                        clsMain.Hardware.DMSCtrl.StopServer()
                        clsMain.Hardware.DMSCtrl.StartServer(clsMain.Base.SystemSettings.DMSIpAdress, clsMain.Base.SystemSettings.DMSPort)
                    Else
                        clsMain.Hardware.DMSCtrl.StopServer()
                    End If
                End With

                ' Save runs once, after every field, zone and DMS value has been assigned.
                .Save()
            End With
        End If
        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Matches SellatorInputLabel by exact type, so subclasses are not disabled. Recurses into every
    ''' child container.
    ''' </summary>
    Private Shared Sub DisableInputLabelControls(ByVal Parent As Control)
        Dim actualControl As Control
        For Each actualControl In Parent.Controls
            If (actualControl.[GetType]() Is GetType(SellatorInputLabel)) Then
                actualControl.Enabled = False
            End If
            DisableInputLabelControls(actualControl)
        Next
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        m_DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        m_DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The label reads as drying time when power is at 100 % or the time is 0. Otherwise, for
    ''' example at 60 % and 10 min, it reads as startup duration.
    ''' </summary>
    Private Sub CheckStartupPowerLabels()
        If txtStartupPowerLimitation.Value = 100 Or txtStartupTime.Value = 0 Then
            labStartupTime.Text() = clsMain.Base.Language.GetText("labStartupTime", "Austrocknungszeit")
        Else
            labStartupTime.Text() = clsMain.Base.Language.GetText("labStartUpPowerDuration", "Anfahrdauer")
        End If
    End Sub

    Private Sub ShowValues(ByVal ToolValues As Tool)
        Dim strTempUnit As String = clsMain.Base.SystemSettings.TempUnitString
        Me.Label1_Degree.Text = strTempUnit
        Me.Label10_Degree.Text = strTempUnit
        Me.Label12_Degree.Text = strTempUnit
        Me.Label14_Degree.Text = strTempUnit
        Me._labIndoorDegrees_Degree.Text = strTempUnit
        Dim ZoneCount As Integer
        With ToolValues
            ZoneCount = 0
            ' A new tool that is not the default tool starts with the hardware's potential zone
            ' count, capped at the number of hardware zones. For example, a potential of 24 with
            ' 16 zones gives 16.
            If Not ToolValues.isDefaultTool And m_isNewTool Then
                ZoneCount = clsMain.Base.Hardware.PotentialZoneCount
                If ZoneCount > clsMain.Base.Hardware.Zones.Count Then
                    ZoneCount = clsMain.Base.Hardware.Zones.Count
                End If

            End If
            ' In every other case, or when the hardware reports zero, the tool's own zone count is
            ' shown.
            If ZoneCount = 0 Then ZoneCount = .Zones.Count

            txtZoneCount.EnableAutoEdit(labZoneCount.Text, "", ZoneCount, False, 1, clsMain.Base.SystemSettings.DeviceZoneCount)
            txtBoostTime.EnableAutoEdit(labBoostTime.Text, "min", .BoostTime, False, 0, 15)

            ' The alarm band can be set up to 50 % unless the advanced settings define their own
            ' maximum.
            Dim HeatCurrentAlarmBand As Integer = 50
            If clsMain.Base.AdvancedSettings.IsDefiniedMaxHeatCurrentAlarmBand() Then _
                HeatCurrentAlarmBand = clsMain.Base.AdvancedSettings.MaxHeatCurrentAlarmBand
            txtHeatCurrentAlarmBand.EnableAutoEdit(labHeatCurrentAlarmBand.Text, "%", .HeatCurrentAlarmBand, False, 0, HeatCurrentAlarmBand)

            ' Minimum and maximum temperature both range from 0 up to the sensor type's maximum,
            ' shown in display units. The indoor temperature is limited to 0..100.
            txtMaxTemp.EnableAutoEdit(labMaxTemp.Text, strTempUnit, .MaxTempDisplay, False, _
                                      clsMain.Base.GetDisplayTemp(0), clsMain.Base.GetDisplayTemp(clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType)))
            txtMinTemp.EnableAutoEdit(labMinTemp.Text, strTempUnit, .MinTempDisplay, False, _
                                      clsMain.Base.GetDisplayTemp(0), clsMain.Base.GetDisplayTemp(clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType)))
            txtIndoorTemp.EnableAutoEdit(labIndoorTemp.Text, strTempUnit, .IndoorTempDisplay, False, _
                                      clsMain.Base.GetDisplayTemp(0), clsMain.Base.GetDisplayTemp(100))
            txtRateLevelBorder.EnableAutoEdit(labRateLevelBorder.Text, "%", .RateLevelBorder, False, 10, 100)
            txtReductionTime.EnableAutoEdit(labReductionTime.Text, "min", .ReductionTime, False, 0, 60)
            txtSwitchOffTime.EnableAutoEdit(labSwitchOffTime.Text, "min", .SwitchOffDelay, False, 0, 60)
            ' This field takes labStartupTime's text as its caption before CheckStartupPowerLabels
            ' may change that label two lines later.
            txtStartupTime.EnableAutoEdit(labStartupTime.Text, "min", .StartupTimeMinutes, False, 0, 30)
            txtStartupPowerLimitation.EnableAutoEdit(labStartupPowerLimit.Text, "%", .StartupPowerReduction, False, 1, 100)
            CheckStartupPowerLabels()
            txtTempLowerLevel.EnableAutoEdit(labTempLowerLevel.Text, strTempUnit, .TempLowerLevelDisplay, False, clsMain.Base.GetDisplayTempDiffOnly(0), clsMain.Base.GetDisplayTempDiffOnly(99))
            txtTempUpperLevel.EnableAutoEdit(labTempUpperLevel.Text, strTempUnit, .TempUpperLevelDisplay, False, clsMain.Base.GetDisplayTempDiffOnly(0), clsMain.Base.GetDisplayTempDiffOnly(99))
            txtSGMReadyTime.EnableAutoEdit(labSGMReadyTime.Text, "min", .SGMReadyTime, False, 0, 600)
            Me.chkAutoAdaption.Checked = .AutoAdaption
            cmbHeatupType.SelectedIndex = CInt(.HeatupType)
            txtRFID_ReadOnly.Text = .RFID
            ' With no RFID, the field, its label and the delete button are all hidden. Otherwise
            ' the delete button shows only in editable mode.
            If .RFID = "" Then
                txtRFID_ReadOnly.Visible = False
                labRfID.Visible = False
                btnDeleteRFID.Visible = False
            Else
                btnDeleteRFID.Visible = Not m_showReadOnly
            End If
            txtHeatThroughingTime.EnableAutoEdit(labHeatThroughingTime.Text, "min", .HeatThroughingTimeMinutes, False, 0, 60)
            txtComment.Text = .Comment
            txtContactPerson.Text = .Username
            txtMaterial.Text = .Material
            ' The NVS and DMS subforms are filled here as well, so their values are ready before
            ' either subform is opened.
            ResetNVSValues()
            ResetDMSValues()

        End With
    End Sub

    ''' <summary>
    ''' Fills the NVS subform from m_Tool. It is also called to throw away edits when the NVS
    ''' subform is cancelled.
    ''' </summary>
    Private Sub ResetNVSValues()
        With m_Tool
            m_NVSSettings.txtChannelCount.EnableAutoEdit(clsMain.Base.Language.GetText("labNVSChannel", "Kanäle"), "", _
                                                         .NVSChannels.Count, False, 0, 32)
            m_NVSSettings.txtWaySensorLenght.EnableAutoEdit(RemoveColon(clsMain.Base.Language.GetText("labWaySensorLenght", "Wegaufnehmer")), "mm", _
                                                            .NVSWaySensorLenght, False, 10, 1000)
            m_NVSSettings.txtCycleTime.EnableAutoEdit(RemoveColon(clsMain.Base.Language.GetText("labDMSCycleTime", "Zykluszeit")), "sec", _
                                                      .NVSCycleTime, False, 2, 600)
            m_NVSSettings.cmbNVSType.SelectedIndex = CInt(.NVSType)
            EnableNVSButtons(.NVSChannels.Count > 0)
        End With
        ' These lines run after EnableNVSButtons and override the enabled state that the type
        ' handler set, according to read-only mode.
        m_NVSSettings.txtChannelCount.Enabled = Not m_showReadOnly
        m_NVSSettings.txtCycleTime.Enabled = Not m_showReadOnly
        m_NVSSettings.txtWaySensorLenght.Enabled = Not m_showReadOnly
        m_NVSSettings.cmbNVSType.Enabled = Not m_showReadOnly
        m_NVSSettings.btnEnter.Visible = Not m_showReadOnly

    End Sub

    ''' <summary>
    ''' Removes only the first colon. For example, "Cycle time: x:" becomes "Cycle time  x:".
    ''' </summary>
    Private Function RemoveColon(ByVal s As String) As String
        If s.IndexOf(":") <> -1 Then
            Return s.Remove(s.IndexOf(":"), 1)
        Else : Return s
        End If
    End Function

    Private Sub HandlePanels(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPageRight.Click, btnPageLeft.Click
        If Not sender Is Nothing Then
            Dim ActualButtonName As String
            ' The pressed button is identified by its upper-cased control name, so renaming either
            ' button breaks paging.
            ActualButtonName = CType(sender, SellatorButton).Name.ToUpperInvariant
            If ActualButtonName = "BTNPAGERIGHT" Then
                m_ActualPage += 1
            ElseIf ActualButtonName = "BTNPAGELEFT" Then
                m_ActualPage -= 1
            End If
        End If
        ' The page is clamped to Common..Extented in both directions, and the page-button states
        ' follow from the clamped page.
        If m_ActualPage >= ePage.PageNVS Then
            m_ActualPage = ePage.PageExtented
        ElseIf m_ActualPage < 0 Then
            m_ActualPage = ePage.PageCommon
        End If
        If m_ActualPage = ePage.PageExtented Then
            btnPageRight.Enabled = False
            btnPageLeft.Enabled = True
        ElseIf m_ActualPage = ePage.PageCommon Then
            btnPageRight.Enabled = True
            btnPageLeft.Enabled = False
        Else
            btnPageRight.Enabled = True
            btnPageLeft.Enabled = True
        End If

        ' All panels are hidden first, then the selected one is shown, so exactly one panel is
        ' visible afterwards.
        panExtented.Visible = False
        panCommon.Visible = False
        panExtentedNVS.Visible = False

        Select Case m_ActualPage
            Case ePage.PageCommon
                panCommon.Visible = True
            Case ePage.PageExtented
                panExtented.Visible = True
            Case ePage.PageNVS
                panExtentedNVS.Visible = True
        End Select

    End Sub

    Private Sub txtComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtComment.Click
        Dim KeyBoard As New frmTextValueInput
        ' The field is only replaced when the keyboard dialog returns OK. Any other result keeps
        ' the old text.
        If KeyBoard.ShowTextInputDialog("Anmerkung", txtComment.Text, 30) = Windows.Forms.DialogResult.OK Then
            txtComment.Text = KeyBoard.KeyBoardValue
        End If
    End Sub

    Private Sub txtMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaterial.Click
        Dim KeyBoard As New frmTextValueInput
        If KeyBoard.ShowTextInputDialog("Material", txtMaterial.Text, 30) = Windows.Forms.DialogResult.OK Then
            txtMaterial.Text = KeyBoard.KeyBoardValue
        End If
    End Sub

    Private Sub txtContactPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtContactPerson.Click
        Dim KeyBoard As New frmTextValueInput
        If KeyBoard.ShowTextInputDialog("Ansprechpartner", txtContactPerson.Text, 30) = Windows.Forms.DialogResult.OK Then
            txtContactPerson.Text = KeyBoard.KeyBoardValue
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        clsMain.ShowHelpBox(SellatorBase.eHelpTyp.htToolSetting)
    End Sub

    Private Sub cmdPictureDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPictureDialog.Click
    End Sub

    Private Sub btnResetZonesToDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetZonesToDefaults.Click
        ' This changes the tool's zones at once, outside the OK path in ShowToolSettingsDialog.
        m_Tool.ResetZoneValues()
    End Sub
    Private Sub m_NVSSettings_NVSTypeIndexChanged(ByVal sender As System.Object, ByVal e As Integer) Handles m_NVSSettings.NVSTypeIndexChanged
        ' SetNVSLabels also respects read-only mode, so these lines only matter when the index
        ' falls outside the four known types.
        If m_showReadOnly Then
            m_NVSSettings.txtWaySensorLenght.Enabled = False
            m_NVSSettings.txtCycleTime.Enabled = False
        End If
        ' The way types show the way sensor field and the time types the cycle time. Any other index,
        ' such as -1, hides both inputs.
        If m_NVSSettings.cmbNVSType.SelectedIndex = Tool.eNVSType.Way_WithEndContacts Or m_NVSSettings.cmbNVSType.SelectedIndex = Tool.eNVSType.Way_WithoutEndContacts Then
            Call SetNVSLabels(False)
        ElseIf m_NVSSettings.cmbNVSType.SelectedIndex = Tool.eNVSType.Time_WithEndContacts Or m_NVSSettings.cmbNVSType.SelectedIndex = Tool.eNVSType.Time_WithoutEndContacts Then
            Call SetNVSLabels(True)
        Else
            m_NVSSettings.txtWaySensorLenght.Enabled = False
            m_NVSSettings.txtWaySensorLenght.Visible = False
            m_NVSSettings.txtCycleTime.Enabled = False
            m_NVSSettings.txtCycleTime.Visible = False
        End If
        ' Invalidate makes both fields repaint after their visibility or enabled state has
        ' changed.
        m_NVSSettings.txtCycleTime.Invalidate()
        m_NVSSettings.txtWaySensorLenght.Invalidate()

    End Sub
    ''' <summary>
    ''' When isTime is True, only the cycle-time input, label and unit are shown. When False, only
    ''' the way-sensor ones are shown. Inputs stay disabled in read-only mode.
    ''' </summary>
    Private Sub SetNVSLabels(ByVal isTime)
        m_NVSSettings.txtWaySensorLenght.Enabled = Not isTime And Not m_showReadOnly
        m_NVSSettings.txtWaySensorLenght.Visible = Not isTime
        m_NVSSettings.labWaySensorLenght.Visible = Not isTime
        m_NVSSettings.labNVSmm.Visible = Not isTime
        m_NVSSettings.txtCycleTime.Enabled = isTime And Not m_showReadOnly
        m_NVSSettings.txtCycleTime.Visible = isTime
        m_NVSSettings.labCycleTime.Visible = isTime
        m_NVSSettings.labNVSSeconds.Visible = isTime

    End Sub
    ''' <summary>
    ''' With channels present, the type handler runs again so that only the input matching the
    ''' current type appears. With none, the type and both inputs are hidden.
    ''' </summary>
    Private Sub EnableNVSButtons(ByVal showNVSButtons As Boolean)
        If showNVSButtons Then
            m_NVSSettings_NVSTypeIndexChanged(Nothing, 0)
            m_NVSSettings.cmbNVSType.Visible = True
            m_NVSSettings.labNVSType.Visible = True
        Else
            m_NVSSettings.cmbNVSType.Visible = False
            m_NVSSettings.labNVSType.Visible = False
            m_NVSSettings.txtWaySensorLenght.Visible = False
            m_NVSSettings.labWaySensorLenght.Visible = False
            m_NVSSettings.labNVSmm.Visible = False
            m_NVSSettings.txtCycleTime.Visible = False
            m_NVSSettings.labCycleTime.Visible = False
            m_NVSSettings.labNVSSeconds.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Fired by the NVS subform whenever its channel count changes, so the type controls appear or
    ''' disappear while editing.
    ''' </summary>
    Private Sub m_NVSSettings_NVSChannelCountChanged(ByVal NewValue As Double) Handles m_NVSSettings.NVSChannelCountChanged
        EnableNVSButtons(NewValue > 0)
    End Sub

    Private Sub btnDMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDMS.Click
        ' Cancelling the DMS subform reloads its fields from stored DMS data. In every case its
        ' cycle time is then copied to the NVS subform, so the two fields stay equal.
        If m_DMSSettings.ShowDMSBoxDialog(m_showReadOnly) <> Windows.Forms.DialogResult.OK Then Call ResetDMSValues()
        Me.m_NVSSettings.txtCycleTime.Text = Me.m_DMSSettings.txtCycleTime.Text
    End Sub

    Private Sub ResetDMSValues()
        With clsMain.Base.Tools.ActiveTool.DmsData
            m_DMSSettings.txtDMSChannelCount.EnableAutoEdit(clsMain.Base.Language.GetText("labDMSChannelCount", "Kanäle"), "", .ChannelCount, False, 0, 32)
            m_DMSSettings.txtCycleTime.EnableAutoEdit(clsMain.Base.Language.GetText("labDMSCycleTime", "Zykluszeit"), "sec", .CycleTime, False, 1, 600)
            m_DMSSettings.txtMaxPressure.EnableAutoEdit(clsMain.Base.Language.GetText("labDMSMaxPressure", "Maximaldruck"), "bar", .MaxPressure, False, 100, 2000)
            m_DMSSettings.chkInvertAlarm.Checked = .InvertAlarm
            ' DialogChannelCount is brought back in line with the saved count, throwing away any
            ' count edited in the subform.
            .DialogChannelCount = .ChannelCount
            ' If no combo item equals the stored reference count, the first item stays selected.
            m_DMSSettings.cmbPerCount.SelectedIndex = 0
            For I As Integer = 0 To m_DMSSettings.cmbPerCount.Items.Count - 1
                If CInt(m_DMSSettings.cmbPerCount.Items.Item(I)) = .MaximumBadCountReferenceCount Then
                    m_DMSSettings.cmbPerCount.SelectedIndex = I
                    Exit For
                End If
            Next
            m_DMSSettings.txtMaximumBadCount.EnableAutoEdit(clsMain.Base.Language.GetText("txtMaximumBadCount", "Maximaler Ausschuss"), "%", .MaximumBadCountPercentage, False, 0, 100)
            .ResetPrimaryDialogSettings()
        End With
    End Sub

    Private Sub btnNVS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNVS.Click
        If m_NVSSettings.ShowNVSDialog() <> DialogResult.OK Then
            ResetNVSValues()
        End If
        ' This mirrors btnDMS_Click: the NVS cycle time is copied to the DMS subform after every
        ' open, whether it was accepted or cancelled.
        Me.m_DMSSettings.txtCycleTime.Text = Me.m_NVSSettings.txtCycleTime.Text
    End Sub

    Private Sub btnDeleteRFID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRFID.Click
        ' Only the display is cleared here. The tool's RFID is emptied in the OK path, so Cancel
        ' keeps it.
        m_RFIDDeleted = True
        txtRFID_ReadOnly.Text = ""
        btnDeleteRFID.Visible = False
    End Sub

    ''' <summary>
    ''' Only a change to the power value triggers this. A change to txtStartupTime alone does not
    ''' update the label.
    ''' </summary>
    Private Sub txtStartupPowerLimitation_ValueChanged(ByVal NewValue As Double) Handles txtStartupPowerLimitation.ValueChanged
        CheckStartupPowerLabels()
    End Sub
End Class
