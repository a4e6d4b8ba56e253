' A modal dialog for one DMS channel's quick settings: the reference, the comparison channel, the
' good/bad tolerance band, the history flags, the grid and the crosshair. It also lets the user
' step to neighbouring channels. ShowQuickSelectDialog stores the display and the channel, resets
' the tool's primary dialog settings and opens the form. Each button handler then changes that
' state and calls CheckButtons, which rebuilds enabled, visible and text states from the current
' channel. Tolerance edits are written into each channel's PrimaryDialogSettings as the user moves
' between channels; Enter applies and saves them, while Exit resets them.
Imports Sellator.Base
Imports Sellator.Base.Drawing
Imports Sellator.Base.Dialogs
Imports System.Drawing
Imports System


Public Class frmDMSQuickSelect


    Dim m_DMS As SellatorDMS
    Dim m_SelectedChannel As DMSChannel
    Dim m_isReadOnly As Boolean
    ''' <summary>
    ''' Set by a value change in either tolerance box; cleared only when the band is copied to all
    ''' channels.
    ''' </summary>
    Dim m_changes As Boolean
    ''' <summary>
    ''' True until the user answers No to copying the tolerance band to all channels; after that,
    ''' moving between channels no longer asks.
    ''' </summary>
    Dim m_OnceAllBounds As Boolean
    ''' <summary>
    ''' True until the user declines setting or deleting references for all channels; a Yes keeps
    ''' the question coming on later clicks.
    ''' </summary>
    Dim m_OnceAllRef As Boolean


    Public Sub ShowQuickSelectDialog(ByVal DMS As SellatorDMS, ByVal selectedChannel As DMSChannel, ByVal isReadOnly As Boolean)
        ' Cuts the form off just below the Enter button, so any controls placed lower stay out of
        ' view.
        Height = btnEnter.Bottom + 10
        m_SelectedChannel = selectedChannel
        m_DMS = DMS
        m_isReadOnly = isReadOnly
        'Reset Data
        clsMain.Base.Tools.ActiveTool.DmsData.ResetPrimaryDialogSettings()
        ' Every session starts with both "apply to all" questions enabled and no pending tolerance
        ' edits.
        m_OnceAllBounds = True
        m_OnceAllRef = True
        m_changes = False

        clsMain.Base.Language.TranslateForm(Me)
        ' CheckButtons reads m_DMS and m_SelectedChannel, so it must run after they are assigned
        ' above.
        CheckButtons()
        ' The halved sizes are Doubles and are converted to integer coordinates, centring the form
        ' on the primary screen.
        Location = New Point(Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2, Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2)
        SellatorHeader.Text = clsMain.Base.Language.GetText("txtDMSHeaderQuickSettings", "Kanal Einstellung")

        ' History flags are only loaded in Details mode, and Enter writes them to every channel
        ' only in that mode.
        If m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details Then
            chkHistory0.Checked = m_SelectedChannel.Settings.ShowHistoric(0)
            chkHistory1.Checked = m_SelectedChannel.Settings.ShowHistoric(1)
        End If

        chkGrid.Checked = clsMain.Base.Tools.ActiveTool.DmsData.ShowGrid
        chkCrossHair.Checked = clsMain.Base.Tools.ActiveTool.DmsData.ShowCrosshair

        If isReadOnly Then
            txtGoodBadUpper.Enabled = False
            txtGoodBadLower.Enabled = False
            btnSetRef.Enabled = False
        End If

        ' Blocks until Enter or Exit closes the form.
        ShowDialog()
    End Sub


    Private Sub CheckButtons()

        ' Details-only controls are switched off first so that each call rebuilds their state from
        ' scratch; the Details block below turns them back on.
        btnSetRef.Enabled = False
        btnRefZone.Enabled = False
        labRefZoneName.Visible = False
        btnSetUnSetComparison.Enabled = False
        chkHistory0.Visible = False
        chkHistory1.Visible = False
        labHistory1.Visible = False
        labHistory0.Visible = False

        btnSetRef.Visible = m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details
        btnSetUnSetComparison.Visible = m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details
        labRefChannel.Visible = m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details
        labGoodBad.Visible = m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details

        If m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details Then

            ' Setting a reference needs a user level above zero and a dialog that is not
            ' read-only.
            btnSetRef.Enabled = clsMain.Base.UserLevel > eUserLevel.ulLevelZero And Not m_isReadOnly


            If m_SelectedChannel.IsReferenceSet Then
                btnSetRef.Text = clsMain.Base.Language.GetText("btnDMSUnset", "Löschen")
            Else
                btnSetRef.Text = clsMain.Base.Language.GetText("btnDMSSet", "Setzen")
            End If

            If m_DMS.ComparisonChannel Is Nothing Then
                btnSetUnSetComparison.Text = clsMain.Base.Language.GetText("btnDMSSet", "Setzen")
            Else
                btnSetUnSetComparison.Text = clsMain.Base.Language.GetText("btnDMSUnset", "Löschen")
            End If


            ' RefZoneNo 0 means no zone. Numbers are 1-based, so zone 2 reads Zones(1), and the
            ' caption is filled only when the number is within Zones.Count.
            btnRefZone.Enabled = Not m_SelectedChannel.Settings.RefZoneNo = 0
            labRefZoneName.Visible = Not m_SelectedChannel.Settings.RefZoneNo = 0
            If Not m_SelectedChannel.Settings.RefZoneNo = 0 And m_SelectedChannel.Settings.RefZoneNo <= clsMain.Base.Tools.ActiveTool.Zones.Count Then
                labRefZoneName.Text = clsMain.Base.Tools.ActiveTool.Zones(m_SelectedChannel.Settings.RefZoneNo - 1).Caption
                labRefZoneName.Visible = True
            End If
            btnSetUnSetComparison.Enabled = True
            chkHistory0.Visible = True
            chkHistory1.Visible = True
            labHistory1.Visible = True
            labHistory0.Visible = True
            chkCrossHair.Checked = clsMain.Base.Tools.ActiveTool.DmsData.ShowCrosshair
        End If
        ' Reloads both tolerance boxes from the current channel's primary settings, so after a
        ' move they show the new channel's values.
        txtGoodBadUpper.EnableAutoEdit(clsMain.Base.Language.GetText("txtDMSGoodBadUpper", "Obere Tolleranz"), "bar", m_SelectedChannel.PrimaryDialogSettings.GoodBadUpperMaxPressureDifference, False, 1, 200, False)
        txtGoodBadLower.EnableAutoEdit(clsMain.Base.Language.GetText("txtDMSGoodBadLower", "Untere Tolleranz"), "bar", m_SelectedChannel.PrimaryDialogSettings.GoodBadLowerMaxPressureDifference, False, 1, 200, False)
        If m_isReadOnly Then
            txtGoodBadUpper.Enabled = False
            txtGoodBadLower.Enabled = False
        Else
            ' Tolerances are editable only once the channel has a reference.
            txtGoodBadUpper.Enabled = m_SelectedChannel.IsReferenceSet
            txtGoodBadLower.Enabled = m_SelectedChannel.IsReferenceSet
        End If
        ' Channel numbers run from 1 to ChannelCount. For example, on channel 1 of 8, Back and the
        ' left label are off, while Forward and the right label (2) are on.
        btnForward.Enabled = m_SelectedChannel.No < clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount
        btnBack.Enabled = m_SelectedChannel.No > 1
        labMainNumber.Text = m_SelectedChannel.No
        labRightNumber.Text = (m_SelectedChannel.No + 1).ToString
        labLeftNumber.Text = (m_SelectedChannel.No - 1).ToString
        labRightNumber.Visible = m_SelectedChannel.No < clsMain.Base.Tools.ActiveTool.DmsData.ChannelCount
        labLeftNumber.Visible = m_SelectedChannel.No > 1
    End Sub

    Private Sub btnRefZone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefZone.Click
        m_DMS.ShowRefZone()
    End Sub

    Private Sub btnSetRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetRef.Click
        Dim AllDlgResult As DialogResult
        ' Asks again on every click while the flag is still True.
        If m_OnceAllRef Then
            If m_SelectedChannel.IsReferenceSet Then
                AllDlgResult = clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgDMSDelRegForAll", "Soll die Referenz für alle Kanäle verworfen werden?"), clsMain.Base.Language.GetText("msgHeaderDelForAll", "Alle löschen?"), MessageBoxButtons.YesNo)
            Else
                AllDlgResult = clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgDMSSetRegForAll", "Soll die Referenz für alle Kanäle übernommen werden?"), clsMain.Base.Language.GetText("msgHeaderSetForAll", "Für alle anwenden?"), MessageBoxButtons.YesNo)
            End If
        End If
        ' The action on all channels follows the selected channel's state. If it has a reference,
        ' every channel's reference is deleted; otherwise every channel takes its current values
        ' as reference, whatever its own state.
        If m_OnceAllRef AndAlso AllDlgResult = Windows.Forms.DialogResult.Yes Then
            If m_SelectedChannel.IsReferenceSet Then
                Dim Channel As DMSChannel
                For Each Channel In clsMain.Base.Tools.ActiveTool.DmsData.Channels()
                    Channel.DelCurrentReference()
                Next
            Else
                Dim Channel As DMSChannel
                For Each Channel In clsMain.Base.Tools.ActiveTool.DmsData.Channels()
                    Channel.SetCurrentAsReference()
                Next
            End If

        Else
            ' A No turns off the question for the rest of the session; from then on only the
            ' selected channel is toggled.
            m_OnceAllRef = False
            If Not m_SelectedChannel Is Nothing Then
                If m_SelectedChannel.IsReferenceSet Then
                    m_SelectedChannel.DelCurrentReference()
                Else
                    m_SelectedChannel.SetCurrentAsReference()
                End If

            End If
        End If
        ' Refreshes the Set/Unset texts and whether the tolerance boxes can be edited now that the
        ' reference state has changed.
        CheckButtons()
    End Sub


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Discards the primary settings written while the user moved between channels; nothing is
        ' saved.
        clsMain.Base.Tools.ActiveTool.DmsData.ResetPrimaryDialogSettings()
        Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Dim channel As DMSChannel
        With clsMain.Base.Tools.ActiveTool.DmsData
            ' The box text is converted implicitly to the property's type.
            m_SelectedChannel.PrimaryDialogSettings.GoodBadUpperMaxPressureDifference = txtGoodBadUpper.Text
            m_SelectedChannel.PrimaryDialogSettings.GoodBadLowerMaxPressureDifference = txtGoodBadLower.Text
            If m_DMS.DisplayMode = SellatorDMS.eDisplayMode.Details Then
                ' In Details mode the history checkboxes are copied to every channel, not only the
                ' selected one.
                For Each channel In .AllChannels()
                    channel.PrimaryDialogSettings.ShowHistoric(0) = chkHistory0.Checked
                    channel.PrimaryDialogSettings.ShowHistoric(1) = chkHistory1.Checked
                Next
            End If
            .ShowGrid = chkGrid.Checked
            .ShowCrosshair = chkCrossHair.Checked
            ' Runs after all primary settings are filled in, then Save persists the tool.
            .ApplyPrimaryToMainDialogDisplaySettings()
        End With
        clsMain.Base.Tools.ActiveTool.Save()
        Close()
    End Sub

    Private Sub btnSetUnSetComparison_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetUnSetComparison.Click
        ' Toggles: an existing comparison channel is cleared; otherwise the selected channel
        ' becomes the comparison channel.
        If Not m_DMS.ComparisonChannel Is Nothing Then
            m_DMS.ComparisonChannel = Nothing
        ElseIf Not m_SelectedChannel Is Nothing Then
            m_DMS.ComparisonChannel = m_SelectedChannel
        End If
        CheckButtons()
    End Sub


    Private Sub HandleMoving(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click, btnForward.Click
        ' Stores the boxes before moving, because CheckButtons will reload them from the next
        ' channel and these values would otherwise be lost.
        m_SelectedChannel.PrimaryDialogSettings.GoodBadUpperMaxPressureDifference = txtGoodBadUpper.Text
        m_SelectedChannel.PrimaryDialogSettings.GoodBadLowerMaxPressureDifference = txtGoodBadLower.Text
        Dim value As Integer
        Dim ResultForAll As DialogResult
        ' Asks only when the band was edited since the last copy and the user has not yet
        ' declined. A Yes copies the band and clears m_changes, while a No stops further asking.
        If m_OnceAllBounds And m_changes Then
            clsMain.Base.Language.GetText("msgHeaderForAll", "Für alle anwenden?")
            ResultForAll = clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgDMSBoundsForAll", "Soll das Alarmband für alle Kanäle übernommen werden?"), clsMain.Base.Language.GetText("msgHeaderForAll", "Für alle anwenden?"), MessageBoxButtons.YesNo)
            If ResultForAll = Windows.Forms.DialogResult.Yes Then
                With clsMain.Base.Tools.ActiveTool.DmsData
                    Dim channel As DMSChannel
                    For Each channel In .AllChannels()
                        channel.PrimaryDialogSettings.GoodBadUpperMaxPressureDifference = txtGoodBadUpper.Text
                        channel.PrimaryDialogSettings.GoodBadLowerMaxPressureDifference = txtGoodBadLower.Text
                    Next
                End With
                m_changes = False
            Else
                m_OnceAllBounds = False
            End If
        End If

        ' Steps one channel forward or back from the current number.
        If sender Is btnForward Then
            value = m_SelectedChannel.No + 1
        ElseIf sender Is btnBack Then
            value = m_SelectedChannel.No - 1
        End If
        With clsMain.Base.Tools.ActiveTool.DmsData
            ' A value above ChannelCount is pulled back to the last channel. CheckButtons disables
            ' Back on channel 1 and Forward on the last channel.
            If value < 0 Then
                value = 1
            ElseIf value > .ChannelCount Then
                value = .ChannelCount
            End If
            ' Channels is zero-based, so channel 4 is Channels(3).
            m_SelectedChannel = .Channels(value - 1)
        End With
        CheckButtons()
    End Sub

    ''' <summary>
    ''' Both tolerance boxes share this handler, so an edit to either marks the band as changed.
    ''' </summary>
    Private Sub txtGoodBadUpper_ValueChanged(ByVal NewValue As Double) Handles txtGoodBadUpper.ValueChanged, txtGoodBadLower.ValueChanged
        m_changes = True
    End Sub
End Class
