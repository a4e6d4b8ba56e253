''' <summary>
''' Shows a modal dialog for editing a group's upper and lower temperature limits and its rate level
''' border. ShowMinMaxTempGroupDialog centers the form and translates it. It seeds the three editors
''' from the group, bounded by the active tool's limits, then waits on ShowDialog. The button
''' handlers record OK or Cancel before closing. The group is updated only when OK was recorded.
''' </summary>
Public Class frmMinMaxTempGroup
    ''' <summary>
    ''' Read after ShowDialog returns; closing the form any other way leaves it unchanged from its
    ''' previous value.
    ''' </summary>
    Dim m_DialogResult As System.Windows.Forms.DialogResult

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        m_DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Function ShowMinMaxTempGroupDialog(ByVal g As Group) As System.Windows.Forms.DialogResult
        ' No group means nothing to edit, so the form is never shown.
        If g Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
        With Me
            ' With a 1920 px wide screen and a 400 px form, X = 960 - 200 = 760.
            Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))
        End With

        Me.HeaderMinMaxTempGroup.Text = clsMain.Base.Language.GetText("ZoneDialogGroup", "Gruppe") & " " & g.Name

        clsMain.Base.Language.TranslateForm(Me)

        Me.Text = g.Key

        Me.txtMinMaxTempUpper.EnableAutoEdit("+", clsMain.Base.SystemSettings.TempUnitString, g.MaxTempDisplay, True, clsMain.Base.Tools.ActiveTool.MinTempDisplay, clsMain.Base.Tools.ActiveTool.MaxTempDisplay, False)
        Me.txtMinMaxTempLower.EnableAutoEdit("-", clsMain.Base.SystemSettings.TempUnitString, g.MinTempDisplay, True, clsMain.Base.Tools.ActiveTool.MinTempDisplay, clsMain.Base.Tools.ActiveTool.MaxTempDisplay, False)
        Me.txtRateLevelBorder.EnableAutoEdit(labRateLevelBorder.Text, "%", g.RateLevelBorder, False, 0, clsMain.Base.Tools.ActiveTool.RateLevelBorder, False)

        Me.ShowDialog()
        If m_DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Edited values pass through GetSystemTemp before being stored.
            g.MaxTemp = clsMain.Base.GetSystemTemp(Me.txtMinMaxTempUpper.Value)
            g.MinTemp = clsMain.Base.GetSystemTemp(Me.txtMinMaxTempLower.Value)
            g.RateLevelBorder = Me.txtRateLevelBorder.Text
        End If
        Return m_DialogResult
    End Function

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Height = btnExit.Bottom + 5

    End Sub
End Class
