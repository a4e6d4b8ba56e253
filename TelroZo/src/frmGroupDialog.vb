''' <summary>
''' Edits a tool's group rate levels (0 to 95 percent) in a modal dialog and lets the user step
''' between groups. ShowGroupDialog copies every group's values into dialog-temporary fields, shows
''' the form, and commits them only if the dialog ends with OK. Keyboard events write the typed
''' value into the current group's temporary value. The forward and back buttons save that value,
''' move the current group and recompute its neighbours. m_DialogResult is set by the Enter/Exit
''' handler before Close and read once ShowDialog returns.
''' </summary>
Public Class frmGroupDialog
    Inherits Sellator.SellatorForm

    Private m_Tool As Tool
    Private m_ActualGroup As Group
    Private m_PreviousGroup As Group
    Private m_nextGroup As Group
    ''' <summary>
    ''' Closing the form any other way leaves this at its default None, so nothing is committed.
    ''' </summary>
    Private m_DialogResult As DialogResult

    Public Function ShowGroupDialog(ByVal CurrentGroup As Group) As DialogResult
        m_Tool = CurrentGroup.Parent
        m_ActualGroup = CurrentGroup

        ' Temp. Wert für Dialog initialisieren
        For Each Grp As Group In m_Tool.Groups
            ' Every group gets temporary values, because navigation can edit several groups in one
            ' session.
            Grp.InitDialogTempValues()
        Next

        labValueRange.Text = "0..95 %"
        ' ###### Bereichsvorgabe ########################
        With NumericKeyboard
            ' The range matches the label text; the Enter handler checks it before allowing OK.
            .SetRanges(0, 95)
            .ButtonAdaptionVisible = False
            .ShowDecimalDelimiter = False
            .ButtonGroupVisible = False
            .ButtonAllVisible = False
            .ButtonOnOffVisible = False
            .ButtonAdaptionVisible = False
        End With

        ' Neighbours must be found before ShowValues, which reads m_PreviousGroup and m_nextGroup.
        CheckForPrevAndNextGroup()
        ' Wert anzeigen
        ShowValues()

        Base.Language.TranslateForm(Me)
        ' Centres the form on the primary screen, e.g. a 1024-wide screen and a 400-wide form give
        ' x = 512 - 200 = 312.
        Me.Location = New Point(Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2, _
                                Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2)
        Me.ShowDialog()

        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            For Each Grp As Group In m_Tool.Groups
                ' Compared before ConfirmDialogTempValues, after which both values would match.
                Dim isChanged As Boolean = Grp.RateLevel <> Grp.RateLevelDialogTemp
                Grp.ConfirmDialogTempValues()
                ' The group the dialog opened on, or was last moved to, is logged even when its
                ' value did not change.
                If (isChanged OrElse Grp Is m_ActualGroup) AndAlso isLOGBOOKFeatureEnabled AndAlso Base.SystemState.isSystemReadyToLOG Then
                    Base.Tools.ActiveTool.Logbook.LogLeakGroupValueChanged(Grp, Grp.RateLevel)
                End If
            Next
            m_Tool.Save()
        End If


        Return m_DialogResult
    End Function

    Private Sub ShowValues()

        With m_ActualGroup
            Header.Text = Base.Language.GetText("ZoneDialogGroup", "Gruppe") & " " & .Key
            txtValue.Text = .RateLevelDialogTemp.ToString

            ' A later check on isLeakControlled can overwrite this label with the same average.
            If .isLeakControlledDialogTemp Then
                labAvgValue.Text = m_ActualGroup.LeckargeControlRateLevelAvg.ToString("#0.0") & " %"
            Else
                labAvgValue.Text = ""
            End If

            NumericKeyboard.ValueText = .RateLevelDialogTemp.ToString
        End With

        ' LeckageUeberwachung
        If (m_ActualGroup.isLeakControlled) Then
            labAvgValue.Text = m_ActualGroup.LeckargeControlRateLevelAvg.ToString("#0.0") & " %"
        End If

        If Not m_PreviousGroup Is Nothing Then
            labLeftNumber.Text = m_PreviousGroup.Name
        Else
            labLeftNumber.Text = ""
        End If
        If Not m_nextGroup Is Nothing Then
            labRightNumber.Text = m_nextGroup.Name
        Else
            labRightNumber.Text = ""
        End If
        labMainNumber.Text = m_ActualGroup.Name
        btnForward.Enabled = Not m_nextGroup Is Nothing
        btnBack.Enabled = Not m_PreviousGroup Is Nothing

    End Sub

    ''' <summary>
    ''' Enter with an out-of-range value only shows a message and keeps the dialog open.
    ''' </summary>
    Private Sub HandleSpezialButtons(ByVal Key As Sellator.SellatorNumericKeyboard.eExtendedKey) Handles NumericKeyboard.ExtendedKeyPressed

        Select Case Key
            Case SellatorNumericKeyboard.eExtendedKey.skExit
                m_DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()

            Case SellatorNumericKeyboard.eExtendedKey.skEnter
                If NumericKeyboard.isValueOutOfRange Then
                    ShowMessagebox(Base.Language.GetText("msgOutOfRange", "Wert außerhalb des Bereiches!"), Base.Language.GetText("msgHeaderOutOfRange", "Bitte Eingabe überprüfen"), MessageBoxButtons.OK)
                Else
                    m_DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
        End Select
    End Sub

    Private Sub NumericKeyboard_ValueChanged(ByVal ValueText As String, ByVal Value As Double, ByVal isValueOutOfRange As Boolean) Handles NumericKeyboard.ValueChanged
        txtValue.Text = ValueText

        If isValueOutOfRange Then
            txtValue.ForeColor = Color.Red
        Else
            txtValue.ForeColor = Color.Black
            ' Out-of-range values are shown in red but never stored. CInt rounds half to even, so
            ' 12.5 becomes 12.
            m_ActualGroup.RateLevelDialogTemp = CInt(Value)
        End If
    End Sub

    Private Sub HandleChangeGroupAction(Optional ByVal sender As System.Object = Nothing, Optional ByVal e As System.EventArgs = Nothing) Handles btnForward.Click, btnBack.Click
        Dim isNextGroupStatus As Object
        Dim isChangeStatus As Object

        ' Wert sichern, falls gültig
        Try
            ' The current text is saved before switching groups. Conversion errors such as empty
            ' text are swallowed so that navigation still happens.
            If Not NumericKeyboard.isValueOutOfRange Then m_ActualGroup.RateLevelDialogTemp = CInt(Convert.ToDouble(txtValue.Text))
        Catch ex As Exception
        End Try

        ' eine Gruppe vor/zurück
        If sender Is btnForward Then
            If Not m_nextGroup Is Nothing Then
                m_ActualGroup = m_nextGroup
                isChangeStatus = True
                isNextGroupStatus = True
            End If
        ElseIf sender Is btnBack Then
            If Not m_PreviousGroup Is Nothing Then
                m_ActualGroup = m_PreviousGroup
                isChangeStatus = True
                isNextGroupStatus = False
            End If
        End If

        ' poll if there is a next or previous group
        CheckForPrevAndNextGroup()
        ShowValues()

    End Sub

    ''' <summary>
    ''' Walks the groups in collection order. The previous group is the last group with zones before
    ''' the current one, and the next group is the first group with zones after it. For example,
    ''' with A (zones), B (none), C (current), D (none) and E (zones), the previous group is A and
    ''' the next is E.
    ''' </summary>
    Private Sub CheckForPrevAndNextGroup()
        Dim isActGroupReached As Boolean = False
        m_PreviousGroup = Nothing
        m_nextGroup = Nothing

        ' NewGroup is not used by the loop below.
        Dim NewGroup As Group = m_Tool.GetGroupByNo(1)
        For Each Group As Group In m_Tool.Groups
            If Group Is m_ActualGroup Then
                isActGroupReached = True
            Else
                If Group.Zones.Count > 0 Then ' nur wenn auch Zonen vorhanden (da es sonst nicht überwacht...)
                    If Not isActGroupReached Then
                        m_PreviousGroup = Group
                    Else
                        m_nextGroup = Group
                        Exit For
                    End If
                End If
            End If
        Next Group

    End Sub

    ''' <summary>
    ''' Left empty, so moving the header has no effect here.
    ''' </summary>
    Private Sub Header_MoveWindow(ByVal xOffset As Integer, ByVal yOffset As Integer) Handles Header.MoveWindows

    End Sub
End Class
