''' <summary>
''' A modal dialog that edits the sensitivity and reference zone number of the active tool's DMS
''' dialog channels, stepping through them with left and right buttons. ShowChannelSettingDialog
''' resets every channel's secondary settings, loads the requested channel, shows the form modally,
''' and applies the values only if Enter closed it. Navigating writes the current fields into the
''' current channel's secondary settings before m_ActualChannelIndex moves, so edits survive paging.
''' On OK the current channel is written and the secondary settings are copied to the primary
''' display settings.
''' </summary>
Public Class frmChannelSettings
    Inherits Sellator.SellatorForm

    ''' <summary>
    ''' Zero-based index into DialogChannels. The caller's one-based channel 3 becomes index 2.
    ''' </summary>
    Private m_ActualChannelIndex As Integer
    ''' <summary>
    ''' Only btnEnter sets this. Closing through Exit leaves it at its default (DialogResult.None),
    ''' so ApplyValues is skipped.
    ''' </summary>
    Private m_DialogResult As DialogResult

    Public Function ShowChannelSettingDialog(ByVal ActualChannelNo As Integer, ShowReadonly As Boolean) As DialogResult
        m_ActualChannelIndex = ActualChannelNo - 1
        Sellator.Base.Language.TranslateForm(Me)
        PanelChannel.Visible = False
        Me.Header.Text = "Settings"

        'Init
        Me.txtSenitivity.EnableAutoEdit(Sellator.Base.Language.GetText("labDMSSensor", "Sensor"), "pC/bar", Convert.ToDouble(Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.Sensitivity), True, 0, 50, False)
        Me.txtRefZone.EnableAutoEdit(Sellator.Base.Language.GetText("labDMSLinkedZone", "Regelzone"), "", Convert.ToDouble(Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.RefZoneNo), False, 0, Sellator.Base.Tools.ActiveTool.Zones.Count, False)

        Me.PanelChannel.Visible = True
        Me.PanelChannel.Left = 3
        Me.btnLeft.Visible = True
        Me.btnRight.Visible = True
        Me.Height = btnEnter.Bottom + 5
        ' The reset runs after the fields were first filled, so HandleChannelChange refills them
        ' from the reset values.
        For Each Channel In Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels
            Channel.ResetSecondaryDialogSettings()
        Next

        'Init values
        HandleChannelChange()
        ' Centres the dialog on the primary screen's full bounds rather than on its owner.
        Me.Location = New Point((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        ' Hiding Enter leaves Exit as the only way out, so read-only mode can never apply values.
        If ShowReadonly Then
            Me.txtSenitivity.Enabled = False
            Me.txtRefZone.Enabled = False
            Me.chkAutoCount.Enabled = False
            Me.btnEnter.Visible = False
        End If
        Me.ShowDialog()

        ' This runs after ShowDialog returns, reading the text fields of the now closed form.
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            ApplyValues()
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Disables Left on the first channel and Right on the last, then reloads both fields from the
    ''' new channel's secondary settings.
    ''' </summary>
    Private Sub HandleChannelChange()
        Me.btnLeft.Enabled = True
        Me.btnRight.Enabled = True
        If m_ActualChannelIndex = 0 Then Me.btnLeft.Enabled = False
        If m_ActualChannelIndex = Base.Tools.ActiveTool.DmsData.DialogChannels.Length - 1 Then Me.btnRight.Enabled = False

        Me.Header.Text = Sellator.Base.Language.GetText("labDMSChannel", "Kanal") & " " & (m_ActualChannelIndex + 1)
        Dim dms As DMSData = Base.Tools.ActiveTool.DmsData
        Dim ch As DMSChannel = dms.DialogChannels(m_ActualChannelIndex)

        'Fill
        Me.txtSenitivity.EnableAutoEdit(Sellator.Base.Language.GetText("labDMSSensor", "Sensor"), "pC/bar", Convert.ToDouble(Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.Sensitivity), True, 0, 50, False)
        Me.txtRefZone.EnableAutoEdit(Sellator.Base.Language.GetText("labDMSLinkedZone", "Regelzone"), "", Convert.ToDouble(Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.RefZoneNo), False, 0, Sellator.Base.Tools.ActiveTool.Zones.Count, False)

        ch = Nothing
        dms = Nothing

        'Show RefZone
        ShowRefZone()

    End Sub

    Private Sub ShowRefZone()
        Dim dms As DMSData = Base.Tools.ActiveTool.DmsData
        ' Zone number N maps to Zones item N-1. The label text set here is replaced by the check
        ' below, which uses the number typed in the field.
        If dms.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.RefZoneNo > 0 AndAlso Sellator.Base.Tools.ActiveTool.Zones.Item(dms.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.RefZoneNo - 1).Name <> "" Then
            Me.labZoneName.Text = Sellator.Base.Tools.ActiveTool.Zones.Item(dms.DialogChannels(m_ActualChannelIndex).SecondaryDialogSettings.RefZoneNo - 1).Caption 'copy value to read only label
        Else
            Me.labZoneName.Text = ""
        End If
        Dim ch As DMSChannel = dms.DialogChannels(m_ActualChannelIndex)
        ' Zero, a number beyond the zone count, or a zone with an empty name clears the label. The
        ' AndAlso keeps the Item lookup from running with an out-of-range number.
        If CInt(Me.txtRefZone.Text) > 0 And CInt(Me.txtRefZone.Text) <= Sellator.Base.Tools.ActiveTool.Zones.Count AndAlso Sellator.Base.Tools.ActiveTool.Zones.Item(CInt(Me.txtRefZone.Text) - 1).Name <> "" Then
            Me.labZoneName.Text = Sellator.Base.Tools.ActiveTool.Zones.Item(CInt(Me.txtRefZone.Text) - 1).Caption 'copy value to read only label
        Else
            Me.labZoneName.Text = ""
        End If
        ch = Nothing
        dms = Nothing
    End Sub

    Private Sub ApplyToDialogValue()
        Dim dmschannel As DMSChannel = Sellator.Base.Tools.ActiveTool.DmsData.DialogChannels(m_ActualChannelIndex)
        ' CDbl throws if the field text is not numeric.
        dmschannel.SecondaryDialogSettings.Sensitivity = CDec(CDbl(Me.txtSenitivity.Text))
        dmschannel.SecondaryDialogSettings.RefZoneNo = CInt(Me.txtRefZone.Text)
        dmschannel = Nothing
    End Sub

    Private Sub ApplyValues()
        ApplyToDialogValue()
        ' The current channel must be written first, or its last edits would not reach the primary
        ' settings.
        Sellator.Base.Tools.ActiveTool.DmsData.ApplySecondaryToPrimaryDialogDisplaySettings()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        m_DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        ' The fields are captured before HandleChannelChange overwrites them with the next
        ' channel's stored values.
        Dim RefZone As Integer = CInt(Me.txtRefZone.Text)
        Dim Sensitivity As Double = CDbl(Me.txtSenitivity.Text)
        ApplyToDialogValue()
        m_ActualChannelIndex += 1
        HandleChannelChange()

        ' With 5 zones, zone 3 becomes 4 on the next channel, while zone 5 stays 5 and zone 0
        ' stays 0. Sensitivity is copied unchanged.
        If chkAutoCount.Checked Then 'Wenn autocount active dann erhöhen sonst aktuelle Werte übernehmen
            If RefZone + 1 <= Sellator.Base.Tools.ActiveTool.Zones.Count And RefZone <> 0 Then
                Me.txtRefZone.Text = RefZone + 1
            Else
                Me.txtRefZone.Text = RefZone
            End If
            Me.txtSenitivity.Text = Sensitivity
        End If
        ' Refreshes the zone label for a zone number that autocount may have copied in.
        ShowRefZone()

    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        ' Moving left only saves and reloads, with no autocount copying.
        ApplyToDialogValue()
        m_ActualChannelIndex -= 1
        HandleChannelChange()
    End Sub

    Private Sub txtRefZone_ValueChanged(ByVal NewValue As Double) Handles txtRefZone.ValueChanged
        ' Values of zero or below clear the label without any zone lookup.
        If NewValue > 0 Then
            ShowRefZone()
        Else
            Me.labZoneName.Text = ""
        End If
    End Sub

End Class
