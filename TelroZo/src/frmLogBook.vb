''' <summary>
''' Lists the active tool's log files in a combo box and shows the lines of the selected file in a
''' list box, reading them through the Logbook's view calls. ShowLogBookDialog fills the combo,
''' selects the first file, loads its lines and then shows the form modally. Each change of
''' selection reloads the list, and Exit closes the view before closing the form.
''' </summary>
Public Class frmLogBook

	Public Sub New()

		InitializeComponent()
		lstLogBook.BackColor = SystemColors.Control

	End Sub

	''' <summary>
	''' Zeigt die LOG-Einträge für das eingestellte Protokoll an
	''' </summary>
	Public Function ShowLogBookDialog() As System.Windows.Forms.DialogResult
		Dim LogFile As LogFile

		' The form ends 5 pixels below the Exit button and is centred on the primary screen.
		Me.Height = Me.btnExit.Top + Me.btnExit.Height + 5
		Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), _
									(Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2))
		Base.Language.TranslateForm(Me)

		With Base.Tools.ActiveTool.Logbook
			' Alle LogBook Dateien in der Combobox eintragen
			For Each LogFile In .GetLogFiles()
				cmbLOGs.ItemAdd(LogFile)
			Next

			If cmbLOGs.ItemsCount > 0 Then
				cmbLOGs.SelectedIndex = 0
				cmbLOGs.Enabled = True
				InitLOGEntriesList()
			Else
				' The combo is disabled before the text placeholder is added, so
				' InitLOGEntriesList never casts that string to LogFile.
				cmbLOGs.Enabled = False
				cmbLOGs.ItemAdd(Base.Language.GetText("msgNoDataAvailabe", "Keine Daten vorhanden"))
				cmbLOGs.SelectedIndex = 0
				lstLogBook.Items.Add(Base.Language.GetText("msgNoDataAvailabe", "Keine Daten vorhanden"))
			End If
		End With

		Return Me.ShowDialog()

	End Function


	Private Sub InitLOGEntriesList()
		Dim sBuf As String

		lstLogBook.Items.Clear()
		btnExport.Enabled = False

		With Base.Tools.ActiveTool.Logbook
			' Any earlier view is closed before a new one is opened.
			.CloseLogBookView()

			Dim LogFile As LogFile = Nothing
			If ((cmbLOGs.SelectedIndex <> -1) And cmbLOGs.Enabled) Then
				LogFile = CType(cmbLOGs.SelectedItem, LogFile)
				' Only a file other than the current log can be exported, and only in
				' RegulationZonesOff mode.
				btnExport.Enabled = (Not LogFile.isActualLOGFile And Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff)
			End If

			.OpenLogBookView(LogFile)

			sBuf = .GetNextLine()
			' In VB, Nothing also equals "", so the loop stops at the first empty line as well as
			' at the end.
			While sBuf <> ""
				Me.lstLogBook.Items.Add(sBuf)

				sBuf = .GetNextLine()
			End While
		End With
	End Sub

	Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
		Base.Tools.ActiveTool.Logbook.CloseLogBookView()
		Me.Close()
	End Sub

	Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
		' LOG Buch exportieren
		Dim LogFile As LogFile = Nothing
		If cmbLOGs.SelectedIndex <> -1 Then
			LogFile = CType(cmbLOGs.SelectedItem, LogFile)
		End If
		With Base.Tools.ActiveTool.Logbook
			If .ExportLogBook(LogFile) Then
				ShowMessagebox(Base.Language.GetText("msgExportDone", "Export abgeschlossen"), "Export", System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore)
			End If
		End With
	End Sub

	Private Sub cmbLOGs_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmbLOGs.SelectedIndexChanged
		InitLOGEntriesList()
	End Sub

End Class
