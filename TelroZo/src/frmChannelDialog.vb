' - user interface to set all channel values

Partial Public Class frmChannelDialog

    ''' <summary>
    ''' SettingsMode shows the open/close value panel with copy and paste. ManualMode hides that
    ''' panel and shows the valve buttons. ShowChannelDialog lays the form out according to the
    ''' value it receives.
    ''' </summary>
    Public Enum eChannelDialogType
        SettingsMode = 0
        ManualMode = 1
    End Enum

    ' declaraitions: private
    Private m_ActualChannelNo As Integer
    ''' <summary>
    ''' Set on every ShowChannelDialog call and read only by the layout switch there.
    ''' </summary>
    Private m_DialogType As eChannelDialogType
    ''' <summary>
    ''' btnEnter_Click sets this to OK and btnExit_Click sets it to Cancel. ShowChannelDialog
    ''' returns it once the modal loop ends. If the form is closed any other way, it keeps its
    ''' previous value.
    ''' </summary>
    Private m_DialogResult As DialogResult
    ''' <summary>
    ''' Declared WithEvents so that m_NVSCtrl_NVSAction receives the controller's NVSAction events.
    ''' Setting it to Nothing at the end of ShowChannelDialog also detaches that handler.
    ''' </summary>
    Private WithEvents m_NVSCtrl As NVSController
    ''' <summary>
    ''' Set to True after the first alarm warning in HandleManuell, so the warning appears at most
    ''' once per form instance unless SetIgnore changes it.
    ''' </summary>
    Private m_IgnoreError As Object = False
    ''' <summary>
    ''' Snapshot taken by btnCopy_Click, in the same ten-slot layout as m_CurrentValues.
    ''' </summary>
    Private m_CopyPasteData(9) As Decimal
    ''' <summary>
    ''' Absolute values of the channel on screen. Index (n-1)*2 holds the open value of step n and
    ''' (n-1)*2+1 holds its close value, for n = 1..5; for example, step 3 uses indices 4 and 5.
    ''' Relative mode changes only how the values are displayed. A -1 at index 0 marks a step-1 open
    ''' at "start".
    ''' </summary>
    Private m_CurrentValues(9) As Decimal
    ''' <summary>
    ''' Becomes True after a copy passes validation; SetActive combines it with the channel's active
    ''' flag to enable paste.
    ''' </summary>
    Private m_CopyButtonStatus As Boolean = False
    ''' <summary>
    ''' Shared across instances so the next dialog opens in the absolute/relative mode last chosen.
    ''' It stays Nothing until the first toggle.
    ''' </summary>
    Private Shared m_LastStateWasAbs As Object
    ''' <summary>
    ''' True for absolute input, False for relative; flipped only by PictureBox_Absolute_Click.
    ''' </summary>
    Private m_IsAbs As Object = True

    ''' <summary>
    ''' Lets NVSAction status updates be marshalled to the form's thread through Invoke.
    ''' </summary>
    Private Delegate Sub DelShowValveStatus(ByVal Text As String, ByVal isOpen As Boolean)

    ' methodes: public

    Public Function ShowChannelDialog(ByVal DialogType As eChannelDialogType, ByVal ActualChannelNo As Integer, Optional ByVal NVSCtrl As NVSController = Nothing) As DialogResult

        ' 1: Variblen initialisieren
        m_ActualChannelNo = ActualChannelNo
        m_DialogType = DialogType
        m_NVSCtrl = NVSCtrl

        ' The header text is assigned after the form translation, so this mode-specific text is
        ' what shows.
        clsMain.Base.Language.TranslateForm(Me)

        ' 2: Aussehen je nach Ansicht anpassen
        If m_DialogType = eChannelDialogType.SettingsMode Then
            Header.Text = clsMain.Base.Language.GetText("HeaderNVSettings", "Kanal Einstellungen")
        Else
            Header.Text = clsMain.Base.Language.GetText("HeaderNVSManual", "Manuelle Steuerung")
        End If
        ' sichern
        btnCopy.Enabled = False
        btnPaste.Enabled = False
        btnPaste.Visible = False
        btnCopy.Visible = False

        Select Case m_DialogType
            Case eChannelDialogType.SettingsMode
                ' Einstellungen
                panManual.Visible = False
                ' The manual panel is hidden in settings mode, so the form is trimmed to the
                ' settings panel's right edge.
                Me.Width = panSetting.Right + 5
                btnCopy.Enabled = True
                btnPaste.Visible = True
                btnCopy.Visible = True
            Case eChannelDialogType.ManualMode
                ' Manuelle Steuerung
                ' Ventile oeffnen
                panSetting.Visible = False
                ' The channel selector is stacked under the header and the manual panel under the
                ' selector, and the form is sized to fit. OK and Exit are hidden here and only
                ' repositioned.
                panChangeChannel.Top = Header.Bottom + 2
                panChangeChannel.Left = 8
                panManual.Top = panChangeChannel.Bottom
                panManual.Left = 8
                Me.Width = panManual.Right + 16
                Me.Height = panManual.Bottom + 5
                btnEnter.Visible = False
                btnExit.Visible = False
                btnEnter.Top = panManual.Top + panManual.Height + 5
                btnExit.Top = panManual.Top + panManual.Height + 5
        End Select

        ' Centres the form on the primary screen. For a 1920-pixel-wide screen and a 400-pixel
        ' form, x = 960 - 200 = 760.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        ' 3: Anzeige und Steuerelemente initialisieren
        If m_ActualChannelNo = 0 Then m_ActualChannelNo = 1
        ' -- Kanaele zuruecksetzen
        For Ind = 0 To clsMain.Base.Tools.ActiveTool.NVSChannels.Count - 1
            ' Each channel's dialog scratch values are reset before editing. All edits in this
            ' dialog go to DialogTemp and reach the live channel values only in the OK branch
            ' below.
            clsMain.Base.Tools.ActiveTool.NVSChannels(Ind).ResetDialogTempValues()
        Next

        Dim ControlNameIndex As Integer
        Dim CurrentControl As Control
        ' -- Einheiten anpassen
        For ControlNameIndex = 1 To 5
            ' The unit labels LabUnit1..LabUnit5 take the active tool's unit text.
            CurrentControl = GetControlByName(panSetting.Controls, "LabUnit" & ControlNameIndex.ToString)
            CurrentControl.Text = clsMain.Base.Tools.ActiveTool.NVSUnitText
        Next

        ' -- Anzeige initialisieren
        HandleMoving(Nothing, Nothing)
        ' HandleMoving, called above with a Nothing sender, skips validation and stepping and only
        ' loads the channel into the fields. CheckAbsRel then sets the mode icon and column
        ' labels.
        CheckAbsRel()

        ' 4: Dialog anzeigen
        Me.ShowDialog()
        ' --> Durch Benutzer beendet

        ' 5: Auswertung vornehmen
        If m_DialogResult = Windows.Forms.DialogResult.OK Then

            ' The channel still on screen exists only in the controls, so GetDisplayValue and
            ' ApplyValues store it into its DialogTemp first. Channels left earlier were stored
            ' when navigating away. Every channel's scratch steps 1..5 and active flag are then
            ' copied into its live values.
            With clsMain.Base.Tools.ActiveTool
                GetDisplayValue()
                ApplyValues()

                ' -- NVS Kanale abgleichen
                For KanalIndex = 0 To .NVSChannels.Count - 1
                    For ControlNameIndex = 1 To 5
                        .NVSChannels(KanalIndex).SetOpenValue(ControlNameIndex, .NVSChannels(KanalIndex).DialogTemp.GetOpenValue(ControlNameIndex))
                        .NVSChannels(KanalIndex).SetCloseValue(ControlNameIndex, .NVSChannels(KanalIndex).DialogTemp.GetCloseValue(ControlNameIndex))
                    Next
                    .NVSChannels(KanalIndex).IsActive = .NVSChannels(KanalIndex).DialogTemp.IsActive
                Next
            End With

            ' -- Wenn Exit-Knopf, ignorieren
        End If

        ' Releasing the controller detaches the WithEvents handler, so no NVSAction events reach
        ' this form after it returns.
        m_NVSCtrl = Nothing

        ' 3: Dialog schließen und Rückgabe uebergeben
        Return m_DialogResult
    End Function

    ' manuelle Steuerung
    Private Sub HandleManuell(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnValveOpen.Click, btnValveClose.Click, btnValveAllClose.Click, btnValveAllOpen.Click
        ' fehler anzeigen (nur wenn noetig)
        If clsMain.Base.SystemState.isAlarm1ContactCondition And Not m_IgnoreError Then
            ' Shown when the alarm-1 contact condition holds and the warning has not been
            ' suppressed. The command below is still sent after the message box returns.
            clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgNVSWarningNotReady", "Gerät nicht bereit! Bedienen der NVS könnte Schäden verursachen."), clsMain.Base.Language.GetText("HeaderNVSError", "Gerät nicht Bereit"), MessageBoxButtons.OK)
            m_IgnoreError = True
        End If

        ' Dispatches on the uppercased button name, so sender must be a SellatorButton. Every
        ' branch uses m_NVSCtrl, the controller passed to ShowChannelDialog.
        Select Case DirectCast(sender, SellatorButton).Name.ToUpperInvariant
            Case "BTNVALVEOPEN"
                ' The single-channel command takes the 1-based number shown on screen.
                m_NVSCtrl.SendSetChannel(m_ActualChannelNo, True)
                labValveStateManuell.Text = clsMain.Base.Language.GetText("labStatusOpen", "Open")
            Case "BTNVALVECLOSE"
                m_NVSCtrl.SendSetChannel(m_ActualChannelNo, False)
                labValveStateManuell.Text = clsMain.Base.Language.GetText("labStatusClose", "Close")
            Case "BTNVALVEALLOPEN"
                ' The all-channels command is sent with 0 as its channel argument.
                m_NVSCtrl.SendSetAllChannels(0, True)
                labValveStateManuell.Text = clsMain.Base.Language.GetText("labStatusOpen", "Open")
            Case "BTNVALVEALLCLOSE"
                m_NVSCtrl.SendSetAllChannels(0, False)
                labValveStateManuell.Text = clsMain.Base.Language.GetText("labStatusClose", "Close")
        End Select
    End Sub

    ''' <summary>
    ''' Looks up a direct child of panSetting by exact, case-sensitive name and returns Nothing when
    ''' none matches. Callers dereference the result, so the designer names txtON1..5, txtOFF1..5
    ''' and LabUnit1..5 must exist there.
    ''' </summary>
    Private Function GetControlByName(ByRef controls As Control.ControlCollection, ByVal name As String) As Control
        For Each ctrl As Control In panSetting.Controls
            If ctrl.Name = name Then
                Return ctrl
            End If
        Next
        Return Nothing
    End Function

    ' methodes: private

    Private Sub HandleMoving(ByVal sender As Object, ByVal e As EventArgs) Handles btnForward.Click, btnBack.Click

        Dim Valresult As Integer

        With clsMain.Base.Tools.ActiveTool

            ' A button click validates and stores the current entries before stepping. The initial
            ' call with Nothing goes straight to loading and display.
            If sender IsNot Nothing Then
                'Fehlerprüfung
                GetDisplayValue()

                ' CheckValues re-reads the fields itself through GetDisplayValue.
                Valresult = CheckValues()
                Select Case Valresult
                    Case 1 ' Korrigiert
                        clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgChangesInChannel", "Es wurden automatische Anpassungen an dern Werten druchgeführt." & vbCrLf & "Bitte überprüfen und erneut bestätigen"), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                    Case 2  ' Fehler
                        clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgBadChannelSettings", "Ungültige Angaben." & vbCrLf & "Bitte überprüfen und anpassen."), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                End Select
                ' Any nonzero result counts as True, so the dialog stays on the current channel
                ' without storing anything and the user can correct the values.
                If Valresult Then Exit Sub

                ' Values are stored before the number changes, so they land in the channel being
                ' left.
                ApplyValues()
                If sender Is btnForward Then
                    m_ActualChannelNo += 1
                ElseIf sender Is btnBack Then
                    m_ActualChannelNo -= 1
                End If
            End If

            ' The upper clamp uses the tool's channel count; with 8 channels, 9 becomes 8.
            If m_ActualChannelNo < 0 Then
                m_ActualChannelNo = 1
            ElseIf m_ActualChannelNo > .NVSChannels.Count Then
                m_ActualChannelNo = .NVSChannels.Count
            End If

            ' The side labels show the neighbouring numbers; at either end the label becomes "--"
            ' and that arrow is disabled. For example, channel 8 of 8 shows 7 on the left and "--"
            ' on the right. When a controller is present, forward also stops at its ChannelCount.
            labMainNumber.Text = m_ActualChannelNo.ToString
            btnForward.Enabled = True : btnBack.Enabled = True
            labRightNumber.Text = (m_ActualChannelNo + 1).ToString
            labLeftNumber.Text = (m_ActualChannelNo - 1).ToString
            If m_ActualChannelNo = 1 Then
                labLeftNumber.Text = "--" : labRightNumber.Text = (m_ActualChannelNo + 1).ToString : btnBack.Enabled = False
            End If
            If m_ActualChannelNo = .NVSChannels.Count OrElse (m_NVSCtrl IsNot Nothing AndAlso m_ActualChannelNo = m_NVSCtrl.ChannelCount) Then
                labRightNumber.Text = "--" : labLeftNumber.Text = (m_ActualChannelNo - 1).ToString : btnForward.Enabled = False
            End If

            ' ... anzeige Status
            If m_NVSCtrl IsNot Nothing Then
                ' NVSCurrentStatus.Channel is indexed from 0, hence the -1. Only the button that
                ' would change the valve's state stays visible.
                If m_ActualChannelNo > 0 Then
                    labValveStateManuell.Text = If(m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen, clsMain.Base.Language.GetText("labStatusOpen", "Open"), clsMain.Base.Language.GetText("labStatusClose", "Close"))
                    btnValveOpen.Visible = Not m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen
                    btnValveClose.Visible = m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen
                End If
            End If

            'setzen der Werte
            For Ind = 1 To 5
                ' The new channel's scratch steps are loaded into the m_CurrentValues layout
                ' before they are displayed.
                m_CurrentValues(((Ind - 1) * 2)) = .NVSChannels(m_ActualChannelNo - 1).DialogTemp.GetOpenValue(Ind)
                m_CurrentValues(((Ind - 1) * 2) + 1) = .NVSChannels(m_ActualChannelNo - 1).DialogTemp.GetCloseValue(Ind)
            Next

            'update anzeige
            SetDisplayValues()
            HandleValueChange()
            ' The input fields are enabled or disabled according to the channel's scratch active
            ' flag.
            SetActive(.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive)
        End With
        SetDisplayValues()
    End Sub

    ''' <summary>
    ''' Writes m_CurrentValues into the current channel's DialogTemp, steps 1..5. Callers refresh
    ''' m_CurrentValues from the fields first, or stale values would be stored.
    ''' </summary>
    Private Sub ApplyValues()
        For Ind = 1 To 5
            clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.SetOpenValue(Ind, m_CurrentValues((Ind - 1) * 2))
            clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.SetCloseValue(Ind, m_CurrentValues(((Ind - 1) * 2) + 1))
        Next
    End Sub


    ''' <summary>
    ''' Cancel makes ShowChannelDialog skip the write-back, so all scratch edits are discarded.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click, btnExit2.Click
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns the ten fields into absolute values. In relative mode, each nonzero field is a delta
    ''' added to the sum of the nonzero fields before it, and a zero stays 0. For example, relative
    ''' 2, 3, 4, 1 becomes 2, 5, 9, 10.
    ''' </summary>
    Private Sub GetDisplayValue()
        Dim sellatorOFF As SellatorInputLabel
        Dim sellatorON As SellatorInputLabel
        Dim alter As Decimal
        alter = 0
        ' After each step, a zero step-1 open field whose ZeroAlias is "start" is stored as -1,
        ' the marker that CheckValues and SetDisplayValues recognise.
        For Ind = 1 To 5
            sellatorON = Me.GetControlByName(Me.Controls, "txtON" & Ind.ToString)
            sellatorOFF = Me.GetControlByName(Me.Controls, "txtOFF" & Ind.ToString)
            If m_IsAbs Then
                m_CurrentValues(((Ind - 1) * 2)) = sellatorON.Value
                m_CurrentValues(((Ind - 1) * 2) + 1) = sellatorOFF.Value
            Else
                If sellatorON.Value <> 0 Then
                    m_CurrentValues(((Ind - 1) * 2)) = sellatorON.Value + alter
                    alter += sellatorON.Value
                Else
                    m_CurrentValues(((Ind - 1) * 2)) = 0
                End If

                If sellatorOFF.Value <> 0 Then
                    m_CurrentValues(((Ind - 1) * 2) + 1) = sellatorOFF.Value + alter
                    alter += sellatorOFF.Value
                Else
                    m_CurrentValues(((Ind - 1) * 2) + 1) = 0
                End If
            End If


            'Hack für @ON = 0
            If Ind = 1 And sellatorON.Value = 0 And sellatorON.ZeroAlias = "start" Then m_CurrentValues(((Ind - 1) * 2)) = (-1)
        Next
    End Sub


    ' Anzeige aktualisieren

    Private Sub SetDisplayValues()
        Dim sellatorOFF As SellatorInputLabel
        Dim sellatorON As SellatorInputLabel
        Dim Alter As Decimal
        Alter = 0

        For Ind = 1 To 5
            sellatorON = Me.GetControlByName(Me.Controls, "txtON" & Ind.ToString)
            sellatorOFF = Me.GetControlByName(Me.Controls, "txtOFF" & Ind.ToString)
            ' In absolute mode the stored values go to the fields unchanged.
            If m_IsAbs Then
                sellatorON.Value = m_CurrentValues(((Ind - 1) * 2))
                sellatorOFF.Value = m_CurrentValues(((Ind - 1) * 2) + 1)
            Else
                'Anzeige RelativeDaten
                'Bei Relativdaten für Werte ON,OFF <> 0
                ':: ON DELTA []
                ' seitenanpassung ON
                If m_CurrentValues(((Ind - 1) * 2)) <> 0 Then
                    ' In relative mode, each nonzero value is shown as its difference from the
                    ' previous nonzero value; for example, 2, 5, 9, 10 displays as 2, 3, 4, 1. A
                    ' negative base is reset to 0, so a -1 marker followed by 5 shows the close
                    ' value as 5.
                    sellatorON.Value = m_CurrentValues(((Ind - 1) * 2)) - Alter
                    Alter = m_CurrentValues(((Ind - 1) * 2))
                    If Alter < 0 Then Alter = 0
                Else
                    sellatorON.Value = 0
                End If
                ' seitenanpassung OFF / ON
                If m_CurrentValues(((Ind - 1) * 2) + 1) <> 0 Then
                    sellatorOFF.Value = m_CurrentValues(((Ind - 1) * 2) + 1) - Alter
                    Alter = m_CurrentValues(((Ind - 1) * 2) + 1)
                Else
                    sellatorOFF.Value = 0
                End If
            End If

            'Hack für @ON = 0
            If Ind = 1 And m_CurrentValues(((Ind - 1) * 2)) = (-1) Then sellatorON.ZeroAlias = "start"
            ' The -1 marker never appears in a field. Step 1 is tagged with ZeroAlias "start" on
            ' the line above and its field is shown as 0.
            If sellatorON.Value = -1 Then sellatorON.Value = 0
        Next
        'Durchführen der Maskenlogic
        HandleValueChange()
    End Sub

    ''' <summary>
    ''' Only a result of 0 closes the form with OK. Otherwise a message is shown and the dialog
    ''' stays open.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnter.Click
        Select Case CheckValues()
            Case 0  'Alles OK
                m_DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Case 1  ' Checkerror ok
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgChangesInChannel", "Es wurden automatische Anpassungen an dern Werten druchgeführt." & vbCrLf & "Bitte überprüfen und erneut bestätigen"), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
            Case 2
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgBadChannelSettings", "Ungültige Angaben." & vbCrLf & "Bitte überprüfen und anpassen."), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
        End Select
    End Sub


    ''' <summary>
    ''' Walks ON1, OFF1, ON2 and so on. Each nonzero value must exceed the largest value so far. The
    ''' first zero ends the sequence, and every value after it must be zero. Returns 0 when valid
    ''' and 2 at the first violation. For example, 2, 5, 9, 10, 0… passes; 2, 5, 4 fails at ON2; 2,
    ''' 0, 3 fails because a value follows the end.
    ''' </summary>
    Private Function CheckValues() As Integer
        Dim set_off As Decimal
        Dim set_on As Decimal
        Dim MaxValueSoFar As Double
        Dim isEndReached As Boolean
        ' Geladene Werte abrufen
        GetDisplayValue()

        ' Werte prüfen
        ' 1. Wert 0- next
        ' 2. prüfen ob daten ist
        MaxValueSoFar = 0
        isEndReached = False

        For Ind = 1 To 5
            set_on = m_CurrentValues(((Ind - 1) * 2))
            set_off = m_CurrentValues(((Ind - 1) * 2) + 1)

            ' Once the sequence has ended, a positive open value is invalid.
            If isEndReached And set_on > 0 Then Return 2

            If set_on > MaxValueSoFar Then
                MaxValueSoFar = set_on
            ElseIf (set_on = (-1) And Ind = 1) Then
                MaxValueSoFar = (-1)
            ElseIf set_on = 0 Then
                isEndReached = True
            Else
                'On Überschritten
                Return 2
            End If

            ' A zero open value also requires its close value to be zero.
            If isEndReached And set_off <> 0 Then Return 2

            If set_off = 0 Then
                isEndReached = True
            ElseIf set_off > 0 And isEndReached Then
                Return 2
            ElseIf set_off > MaxValueSoFar Then
                MaxValueSoFar = set_off
            Else
                'OFF Überschritten
                Return 2
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Reconfigures every field's editor after any change. In absolute mode the range runs from the
    ''' largest value so far to NVSMaxInputValue, so entries cannot fall below earlier steps. In
    ''' relative mode the range runs from 0 to NVSMaxInputValue minus the deltas before it. With a
    ''' maximum of 100 and relative ON1 = 20, OFF1 = 30, ON2 is capped at 50.
    ''' </summary>
    Private Sub HandleValueChange() Handles txtON1.ValueChanged, txtOFF1.ValueChanged, txtOFF2.ValueChanged, txtON2.ValueChanged, txtOFF3.ValueChanged, txtON3.ValueChanged, txtOFF4.ValueChanged, txtON4.ValueChanged, txtOFF5.ValueChanged, txtON5.ValueChanged
        Dim sellatorON As SellatorInputLabel
        Dim sellatorOFF As SellatorInputLabel
        Dim currentValue As Double = 0
        Dim blankFound As Boolean = False
        Dim currentAlter As Decimal = 0
        For Ind = 1 To 5
            sellatorON = Me.GetControlByName(Me.Controls, "txtON" & Ind.ToString)
            sellatorOFF = Me.GetControlByName(Me.Controls, "txtOFF" & Ind.ToString)

            If m_IsAbs Then
                sellatorON.EnableAutoEdit(clsMain.Base.Language.GetText("labChannel", "Channel") & " " & Ind.ToString & " " & clsMain.Base.Language.GetText("labOpen", "Open"), clsMain.Base.Tools.ActiveTool.NVSUnitText, sellatorON.Text, True, currentValue, clsMain.Base.Tools.ActiveTool.NVSMaxInputValue, True)
                sellatorON.ForeColor = Color.Black
            Else
                sellatorON.EnableAutoEdit(clsMain.Base.Language.GetText("labChannel", "Channel") & " " & Ind.ToString & " " & clsMain.Base.Language.GetText("labOpen", "Open"), clsMain.Base.Tools.ActiveTool.NVSUnitText, sellatorON.Text, True, 0, clsMain.Base.Tools.ActiveTool.NVSMaxInputValue - currentAlter, True)
                currentAlter += sellatorON.Value
            End If

            'Clean Meassurement
            If sellatorON.Text = 0 And Ind = 1 Then
                sellatorON.ZeroAlias = "start"
            ElseIf sellatorON.Value = 0 And Not blankFound Then
                blankFound = True
            Else
                sellatorON.ZeroAlias = "--"
            End If

            'OFFTime roll back
            Try
                ' The running maximum becomes the lower bound of the next field in absolute mode.
                ' Exceptions from reading Value are swallowed.
                If sellatorON.Value > currentValue Then currentValue = sellatorON.Value
            Catch ex As Exception
            End Try

            If m_IsAbs Then
                sellatorOFF.EnableAutoEdit(clsMain.Base.Language.GetText("labChannel", "Channel") & " " & Ind.ToString & " " & clsMain.Base.Language.GetText("labClose", "Close"), clsMain.Base.Tools.ActiveTool.NVSUnitText, sellatorOFF.Text, True, currentValue, clsMain.Base.Tools.ActiveTool.NVSMaxInputValue, True)
                sellatorOFF.ForeColor = Color.Black
            Else
                sellatorOFF.EnableAutoEdit(clsMain.Base.Language.GetText("labChannel", "Channel") & " " & Ind.ToString & " " & clsMain.Base.Language.GetText("labClose", "Close"), clsMain.Base.Tools.ActiveTool.NVSUnitText, sellatorOFF.Text, True, 0, clsMain.Base.Tools.ActiveTool.NVSMaxInputValue - currentAlter, True)
                currentAlter += sellatorOFF.Value
            End If

            ' A zero close value gets "end" only if no zero came before it; for example, 2, 5, 9,
            ' 0 labels OFF2 "end".
            If sellatorOFF.Text = 0 And Not blankFound Then
                sellatorOFF.ZeroAlias = "end"
                blankFound = True
            Else
                sellatorOFF.ZeroAlias = "--"
            End If

            'OFFTime roll back
            Try
                If sellatorOFF.Value > currentValue Then currentValue = sellatorOFF.Value
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Only Status events are handled. When the event arrives off the form's thread, Invoke
    ''' marshals ShowValveStatus onto it; otherwise the delegate is called directly. The status
    ''' shown is always for the channel on screen.
    ''' </summary>
    Private Sub m_NVSCtrl_NVSAction(ByVal EventTyp As NVSController.eCommandIdentifier, ByVal Valve As NVSValve, ByVal WayOrTimeOrChannelCount As Double, ByVal ErrorCode As NVSController.eErrorCode) Handles m_NVSCtrl.NVSAction
        Dim ControlStatus As New DelShowValveStatus(AddressOf ShowValveStatus)
        Select Case EventTyp

            Case NVSController.eCommandIdentifier.Status
                ' Wenn Status empfangen
                If Me.InvokeRequired Then
                    ' Anzeige nicht direkte Methode
                    If m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen Then
                        Me.Invoke(ControlStatus, New Object() {clsMain.Base.Language.GetText("labStatusOpen", "Open"), m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen})
                    Else
                        Me.Invoke(ControlStatus, New Object() {clsMain.Base.Language.GetText("labStatusClose", "Close"), m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen})
                    End If
                Else
                    ' Anzeigen
                    If m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen Then
                        ControlStatus.Invoke(clsMain.Base.Language.GetText("labStatusOpen", "Open"), m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen)
                    Else
                        ControlStatus.Invoke(clsMain.Base.Language.GetText("labStatusClose", "Close"), m_NVSCtrl.NVSCurrentStatus.Channel(m_ActualChannelNo - 1).isOpen)
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Shows the state text and leaves visible only the button that would reverse it.
    ''' </summary>
    Private Sub ShowValveStatus(ByVal Text As String, ByVal isOpen As Boolean)
        labValveStateManuell.Text = Text
        btnValveOpen.Visible = Not isOpen
        btnValveClose.Visible = isOpen
    End Sub

    ''' <summary>
    ''' Exposes m_IgnoreError; setting it to True before ShowChannelDialog suppresses the alarm
    ''' warning in HandleManuell.
    ''' </summary>
    Public Property SetIgnore() As Boolean
        Get
            Return m_IgnoreError
        End Get
        Set(ByVal value As Boolean)
            m_IgnoreError = value
        End Set
    End Property

    ''' <summary>
    ''' On a passing check, the ten values are snapshotted. Paste is enabled only if the current
    ''' channel is active.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        GetDisplayValue()
        Select Case CheckValues()
            Case 0  'Alles OK
            Case 1  ' Checkerror ok
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgChangesInChannel", "Es wurden automatische Anpassungen an dern Werten druchgeführt." & vbCrLf & "Bitte überprüfen und erneut bestätigen"), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                Exit Sub
            Case 2
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgBadChannelSettings", "Ungültige Angaben." & vbCrLf & "Bitte überprüfen und anpassen."), clsMain.Base.Language.GetText("HeaderNVS", "NVS Steuerung"), MessageBoxButtons.AbortRetryIgnore)
                Exit Sub
        End Select
        If clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive Then
            btnPaste.Enabled = True
        End If
        m_CopyButtonStatus = True
        For Ind = 0 To 9
            m_CopyPasteData(Ind) = m_CurrentValues(Ind)
        Next
    End Sub

    ''' <summary>
    ''' Overwrites the on-screen values and redisplays them. The channel's DialogTemp changes only
    ''' later through ApplyValues, when navigating or on OK.
    ''' </summary>
    Private Sub btnPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPaste.Click

        For Ind = 0 To 9
            m_CurrentValues(Ind) = m_CopyPasteData(Ind)
        Next
        Me.SetDisplayValues()
    End Sub

    ''' <summary>
    ''' Paste needs both an active channel and an earlier copy. The button caption is read back from
    ''' the channel's scratch active flag.
    ''' </summary>
    Private Sub SetActive(ByVal setActive As Boolean)
        Dim ctrl As Control

        For Ind As Integer = 1 To 5
            ctrl = Me.GetControlByName(panSetting.Controls, "txtON" & Ind.ToString) : ctrl.Enabled = setActive : ctrl.Refresh()
            ctrl = Me.GetControlByName(panSetting.Controls, "txtOFF" & Ind.ToString) : ctrl.Enabled = setActive : ctrl.Refresh()
        Next
        btnPaste.Enabled = setActive And m_CopyButtonStatus
        If clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive Then
            btnOnOff.Text = clsMain.Base.Language.GetText("btnDeactivate", "Deaktivieren")
        Else
            btnOnOff.Text = clsMain.Base.Language.GetText("btnActivate", "Aktivieren")
        End If
    End Sub

    ''' <summary>
    ''' Toggles only the scratch flag; the live channel receives it on OK.
    ''' </summary>
    Private Sub btnOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnOff.Click
        clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive = Not clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive
        Me.SetActive(clsMain.Base.Tools.ActiveTool.NVSChannels(m_ActualChannelNo - 1).DialogTemp.IsActive)
    End Sub

    ''' <summary>
    ''' m_IsAbs starts as True, so when the last dialog ended in relative mode, a simulated toggle
    ''' click switches this one to relative before ShowChannelDialog loads a channel.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'init AbsRel
        If m_LastStateWasAbs IsNot Nothing AndAlso Not m_LastStateWasAbs Then PictureBox_Absolute_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Shows the icon for the current mode and swaps the column captions between the absolute and
    ''' relative wording.
    ''' </summary>
    Private Sub CheckAbsRel()
        PictureBox_Relative.Visible = Not m_IsAbs
        PictureBox_Absolute.Visible = m_IsAbs
        If m_IsAbs Then
            labValveOpen.Text = clsMain.Base.Language.GetText("txtNVSToOpen", "Öffnen")
            labValveClose.Text = clsMain.Base.Language.GetText("txtNCSToClose", "Schließen")
        Else
            labValveOpen.Text = clsMain.Base.Language.GetText("txtNVSClose", "Zu")
            labValveClose.Text = clsMain.Base.Language.GetText("txtNVSOpen", "Auf")
        End If
    End Sub

    ''' <summary>
    ''' Order matters. The fields are read in the old mode before the flip and redisplayed in the
    ''' new mode after it. Absolute 2, 5 thus shows as relative 2, 3; reversing the order would
    ''' misread the numbers. The new mode is also remembered for the next dialog.
    ''' </summary>
    Private Sub PictureBox_Absolute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputMode.Click, PictureBox_Relative.Click, PictureBox_Absolute.Click
        GetDisplayValue()
        m_IsAbs = Not m_IsAbs
        m_LastStateWasAbs = m_IsAbs
        Me.SetDisplayValues()
        CheckAbsRel()
    End Sub
End Class
