''' <summary>
''' Shows a modal dialog with the diagnostic title, reason and solution texts for one zone and, for
''' some diagnostic statuses, a checkbox offering a corrective action. ShowDiagDetailDialog fills
''' the form from the zone, blocks on ShowDialog, and only after the form closes reads the checkbox
''' and applies the action. The two buttons store their result in m_DialogResult before closing, and
''' that field decides whether the action runs and is what the caller receives. For zde1, zde9 and
''' zde6 the action can be extended, after a Yes/No prompt, to every zone in the same parent with
''' the same status.
''' </summary>
Public Class frmDiagDetails
    ''' <summary>
    ''' Set only by the two buttons; closing the form any other way leaves its earlier value, which
    ''' is DialogResult.None on a fresh instance.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_Zone As Zone


    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Cancel makes ShowDiagDetailDialog skip the whole action block after ShowDialog returns.
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' OK is the only value that lets the checkbox action run once the form has closed.
        m_DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the form from Z, shows it modally, then applies the action chosen by Z's status and
    ''' the checkbox, returning the button result.
    ''' </summary>
    Public Function ShowDiagDetailDialog(ByVal Z As Zone) As DialogResult
        m_Zone = Z

        ' Keeps a 5 pixel margin on each side, e.g. a 400 wide form gives a 390 wide header.
        With HeaderDiagDetails
            .Left = 5
            .Top = 5
            .Width = Me.Width - 10
        End With

        ' Centres on the primary screen: a 1920 wide screen and 400 wide form give x = 960 - 200 =
        ' 760; the / results are converted to Point's integer coordinates.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2))

        ' Runs before the header suffix and label texts below are set, so those assignments come
        ' after whatever the translation writes.
        clsMain.Base.Language.TranslateForm(Me)

        'Localization
        Dim Info As DiagInfomation = m_Zone.Diagnostic.Information

        HeaderDiagDetails.Text &= " - " & m_Zone.Caption

        ' For zde22 the texts are format strings: {0} takes the corresponding zone's caption and
        ' {1} its number, e.g. caption "A" and No 3 turn "{0}/{1}" into "A/3".
        Select Case m_Zone.Diagnostic.RawStatus
            Case SellatorBase.eZoneDiagStatus.zde22
                labReason.Text = String.Format(Info.Reason, m_Zone.Diagnostic.CorrespondZone.Caption, m_Zone.Diagnostic.CorrespondZone.No.ToString)
                labSolution.Text = String.Format(Info.Solution, m_Zone.Diagnostic.CorrespondZone.Caption, m_Zone.Diagnostic.CorrespondZone.No.ToString)
                labTitel.Text = String.Format(Info.Titel, m_Zone.Diagnostic.CorrespondZone.Caption, m_Zone.Diagnostic.CorrespondZone.No.ToString)

            ' Other statuses show the texts verbatim, so any braces in them stay unexpanded.
            Case Else
                labReason.Text = Info.Reason
                labSolution.Text = Info.Solution
                labTitel.Text = Info.Titel

        End Select
        Info = Nothing


        'Zeige Checkboxen je nach lage an..
        Select Case Z.Diagnostic.RawStatus
            ' These statuses share one checkbox; only its label differs, fetched by key with the
            ' German text as fallback.
            Case SellatorBase.eZoneDiagStatus.zde1
                labZoneOnOff.Text = clsMain.Base.Language.GetText("labchkZoneOff", "Zone ausschalten")
                labZoneOnOff.Visible = True
                chkSwitchZoneOnOff.Visible = True

            Case SellatorBase.eZoneDiagStatus.zde9
                labZoneOnOff.Text = clsMain.Base.Language.GetText("labchkZoneOn", "Zone einschalten")
                labZoneOnOff.Visible = True
                chkSwitchZoneOnOff.Visible = True

            Case SellatorBase.eZoneDiagStatus.zde6
                labZoneOnOff.Text = clsMain.Base.Language.GetText("labchkSetCurrentSetPoint", "Sollstrom korrigieren")
                labZoneOnOff.Visible = True
                chkSwitchZoneOnOff.Visible = True

            Case SellatorBase.eZoneDiagStatus.zde11
                labZoneOnOff.Text = clsMain.Base.Language.GetText("labchkIgnoreQuestionableCurrent", "Hohen Strom ignorieren")
                labZoneOnOff.Visible = True
                chkSwitchZoneOnOff.Visible = True

                ' Only zde11 preloads the checkbox from the zone, so an unchecked box on OK clears
                ' the flag rather than leaving it unchanged.
                chkSwitchZoneOnOff.Checked = m_Zone.IgnoreOverCurrent

            ' Hidden here, and the action block has no case for these statuses, so OK changes
            ' nothing.
            Case Else
                labZoneOnOff.Visible = False
                chkSwitchZoneOnOff.Visible = False

        End Select

        ' Blocks until a button or the window closes the form; the checkbox is read only after
        ' this returns.
        Me.ShowDialog()
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            'Aktion auslösen
            Select Case Z.Diagnostic.RawStatus
                Case SellatorBase.eZoneDiagStatus.zde1
                    ' The action runs only when the box is checked; unchecked with OK does nothing
                    ' for this status.
                    If chkSwitchZoneOnOff.Checked Then
                        'Zone deaktivieren
                        m_Zone.isActiv = False

                        'Alle Zonen mit diesem Problem in anderen Zonenboxen deaktivieren?
                        Dim Zones As Zone() = (From zo As Zone In m_Zone.Parent.Zones Where zo.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde1).ToArray

                        ' Zones also contains the current zone, which is already inactive here, so
                        ' the prompt appears only if another matching zone in the parent is still
                        ' active.
                        If (Zones.Any(Function(zo As Zone) zo.isActiv)) Then
                            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOffForAll", "Es gibt mehrere Zonen mit diesem Problem. Alle Betroffenen deaktiveren?"), clsMain.Base.Language.GetText("msgHeaderOffForAll", "Auf mehrere Zonen anwenden?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                ' Walks the parent's zones again with the same status filter
                                ' instead of reusing Zones.
                                For Each otherZone As Zone In m_Zone.Parent.Zones
                                    If otherZone.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde1 Then
                                        'Zone erfüllt gleiches Problem
                                        otherZone.isActiv = False
                                    End If
                                Next
                            End If
                        End If
                    End If

                ' Mirrors the zde1 case, switching the zone and, on Yes, every parent zone with
                ' zde9 on.
                Case SellatorBase.eZoneDiagStatus.zde9 'Zone einschalten
                    If chkSwitchZoneOnOff.Checked Then
                        'Zone aktivieren
                        m_Zone.isActiv = True

                        'Alle Zonen mit diesem Problem in anderen Zonenboxen aktivieren?
                        Dim Zones As Zone() = (From zo As Zone In m_Zone.Parent.Zones Where zo.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde9).ToArray

                        If (Zones.Any(Function(zo As Zone) zo.isActiv)) Then
                            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOnForAll", "Es gibt mehrere Zonen mit diesem Problem. Alle Betroffenen aktivieren?"), clsMain.Base.Language.GetText("msgHeaderOffForAll", "Auf mehrere Zonen anwenden?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                For Each otherZone As Zone In m_Zone.Parent.Zones
                                    If otherZone.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde9 Then
                                        'Zone erfüllt gleiches Problem
                                        otherZone.isActiv = True
                                    End If
                                Next
                            End If
                        End If
                    End If

                ' Copies the installed current into the set point for this zone and, on Yes, for
                ' every parent zone with zde6.
                Case SellatorBase.eZoneDiagStatus.zde6
                    If chkSwitchZoneOnOff.Checked Then
                        'Sollstrom errechnen lassen und anwenden
                        m_Zone.CurrentSetPoint = m_Zone.CurrentInstalledValue

                        'Bei anderen Zonenboxen ebenfalls korrigieren? Es gibt mehrere Zonen mit diesem Problem. Bei allen Betroffenen korrigieren?
                        Dim Zones As Zone() = (From zo As Zone In m_Zone.Parent.Zones Where zo.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde6).ToArray

                        If (Zones.Any(Function(zo As Zone) zo.isActiv)) Then
                            If clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgFixForAll", "Es gibt mehrere Zonen mit diesem Problem. Bei allen Betroffenen korrigieren?"), clsMain.Base.Language.GetText("msgHeaderOffForAll", "Auf mehrere Zonen anwenden?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                For Each otherZone As Zone In m_Zone.Parent.Zones
                                    If otherZone.Diagnostic.RawStatus = SellatorBase.eZoneDiagStatus.zde6 Then
                                        'Zone erfüllt gleiches Problem
                                        otherZone.CurrentSetPoint = otherZone.CurrentInstalledValue
                                    End If
                                Next
                            End If
                        End If
                    End If

                ' Written on every OK whether checked or not, matching the preload done before the
                ' dialog was shown.
                Case SellatorBase.eZoneDiagStatus.zde11
                    m_Zone.IgnoreOverCurrent = chkSwitchZoneOnOff.Checked
            End Select
        End If

        ' Cancel, OK, or the field's earlier value if the form was closed without a button.
        Return m_DialogResult
    End Function

End Class
