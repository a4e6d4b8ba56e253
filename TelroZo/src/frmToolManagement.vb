' Modal tool management dialog that switches one form between a button menu and three list modes
' (load, delete, export) and runs the chosen action on the tool store in Base.Tools. InitFormMode
' sets m_FormMode and lays out the matching panel. InitLoadDeleteImport or InitExport then fills
' the combo boxes, and InitToolList fills lstTools from the location mapped through m_index, so a
' list mode must be set and filled before Enter is pressed. The main buttons all go through
' HandleMainAction, which branches on the button name and, for Enter, on m_FormMode; the search
' buttons reuse it by calling it with a chosen sender. Copies, saves and new tools are first
' called with a True flag as a check and only carried out by a second call with False, and a
' failed check is handled as an already existing target.
Imports SellatorBase

Public Class frmToolManagement

    'Local Variables and Helper Function
    Private m_DialogResult As DialogResult

    ''' <summary>
    ''' Selects the visible panel and what Enter does: fmMenue shows the button menu, fmLoad and
    ''' frmDelete share the tool list panel, fmExport shows the destination and range panel.
    ''' </summary>
    Private Enum eFormMode
        fmMenue
        fmLoad
        fmExport
        frmDelete

    End Enum
    Private m_FormMode As eFormMode
    ''' <summary>
    ''' Maps each position in cmbToolLocations to a location and is filled by InitLoadDeleteImport,
    ''' with unused slots holding tlNone. Example: local, server and USB listed give tlLocal,
    ''' tlServer, tlUSB; delete mode with only a USB stick gives tlLocal, tlUSB, tlNone.
    ''' </summary>
    Private m_index(2) As eToolLocation
    ''' <summary>
    ''' Entry for cmdExportDestination that pairs a display name with the location the export code
    ''' acts on.
    ''' </summary>
    Friend Structure comboBoxEntry
        Dim Name As String
        Dim location As eToolLocation
        Public Sub New(ByVal name As String, ByVal location As eToolLocation)
            Me.Name = name
            Me.location = location
        End Sub

        ''' <summary>
        ''' The combo box displays ToString, so the user sees Name while the code reads location.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Structure

    Private m_LoadSuccessful As Boolean = False

    ''' <summary>
    ''' Set only by LoadExtern; makes Exit close the form with Abort instead of only returning to
    ''' the menu.
    ''' </summary>
    Private m_CloseOnExit As Boolean

    ''' <summary>
    ''' Tool found through btnSearchExport_Click; the load branch reads it instead of the list
    ''' selection when the sender is btnSearchExport.
    ''' </summary>
    Private m_SelectedTool As ToolFileItem

    Public Sub New()
        InitializeComponent()
        Me.lstTools.BackColor = System.Drawing.SystemColors.Control
    End Sub

    ''' <summary>
    ''' Opens the form at the menu, translates its texts and adjusts the buttons for the operation
    ''' mode before showing it modally; returns m_DialogResult rather than the result of ShowDialog.
    ''' </summary>
    Public Function ShowToolManagementDialog() As DialogResult
        InitFormMode(eFormMode.fmMenue)
        Base.Language.TranslateForm(Me)

        ' With regulation zones on, tools cannot be loaded, created or saved under a new name, and
        ' the edit button is relabelled because the settings dialog then receives True for this
        ' state.
        If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
            Me.btnToolLoad.Enabled = False
            Me.btnToolNew.Enabled = False
            Me.btnToolSaveAs.Enabled = False
            Me.btnToolEdit.Text = Base.Language.GetText("btnToolShow", "Anzeigen")
        Else
            Me.btnToolEdit.Text = Base.Language.GetText("btnToolEdit", "Bearbeiten")
        End If
        If Not isLOGBOOKFeatureEnabled Then
            btnToolLogBook.Visible = False
        End If

        Me.ShowDialog()

        Return Me.m_DialogResult
    End Function

    ''' <summary>
    ''' Single handler for the main buttons, branching on the upper-cased button name.
    ''' btnSearchExport is not in the Handles list but reaches the Enter branch through
    ''' btnSearchExport_Click, which passes it as sender.
    ''' </summary>
    Private Sub HandleMainAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolNew.Click, btnToolLoad.Click, btnToolSaveAs.Click, btnToolEdit.Click, btnToolExport.Click, btnToolDelete.Click, btnExit.Click, btnEnter.Click, btnToolLogBook.Click
        Select Case DirectCast(sender, Sellator.SellatorButton).Name.ToUpperInvariant
            Case "BTNEXIT"
                ' From the menu, Exit closes with Cancel; from a list mode it only returns to the
                ' menu.
                If Me.m_FormMode = eFormMode.fmMenue Then
                    Me.m_DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                Else
                    InitFormMode(eFormMode.fmMenue)
                End If

                ' When opened through LoadExtern, Exit also closes the form with Abort, so the
                ' caller of LoadExtern gets Abort from ShowDialog.
                If Me.m_CloseOnExit Then
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                    Me.Close()
                End If


            Case "BTNENTER", "BTNSEARCHEXPORT"
                Dim CopyToServer As Boolean

                ' Load imports the chosen tool or all listed tools and makes one active; delete
                ' removes the selected tool; export copies local tools to USB or server.
                Select Case m_FormMode
                    Case eFormMode.fmLoad
                        Dim ActiveCombboxEntry As comboBoxEntry = CType(Me.cmdExportDestination.SelectedItem, comboBoxEntry)
                        If ActiveCombboxEntry.location = eToolLocation.tlUSB Then
                            CopyToServer = False
                        End If
                        If ActiveCombboxEntry.location = eToolLocation.tlServer Then
                            CopyToServer = True
                        End If

                        ' Import all: each listed tool is copied to local storage, and a
                        ' conflicting tool prompts per tool until the user picks yes-with-all,
                        ' after which conflicts are overwritten silently with a progress box.
                        ' Example: five tools with conflicts at the second and fourth;
                        ' yes-with-all at the second overwrites the fourth while showing "name
                        ' (4\5)".
                        If Me.chkImportAll.Checked = True Then
                            Dim AllreadyAskedForAll As Boolean = False
                            Dim copyResult As Boolean
                            Dim MaxCount As Integer = Me.lstTools.Items.Count
                            Dim ActCount As Integer = 0


                            For Each ToolItem As ToolFileItem In Me.lstTools.Items
                                ActCount += 1
                                ' A True result means no conflict, so the real copy with False
                                ' follows at once.
                                copyResult = ToolItem.CopyTo(eToolLocation.tlLocal, True)

                                If copyResult = True Then
                                    ToolItem.CopyTo(eToolLocation.tlLocal, False)
                                    Continue For
                                End If

                                If Not AllreadyAskedForAll Then
                                    Dim msgResult As frmCopyMessageBox.CopyMessageBoxResult = ShowCopyMessagebox(ToolItem.ToString, Base.Language.GetText("msgLoadExternal", "Laden von externem Speicher"))
                                    ' Yes copies this tool only, cancel stops the loop and leaves
                                    ' later tools uncopied, and any other answer skips the tool so
                                    ' that the next conflict prompts again.
                                    If msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYes Or msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYesWithAll Then
                                        ToolItem.CopyTo(eToolLocation.tlLocal, False)
                                    End If
                                    AllreadyAskedForAll = (msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYesWithAll)

                                    If msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrCancel Then
                                        Exit For
                                    End If
                                Else
                                    ToolItem.CopyTo(eToolLocation.tlLocal, False)
                                    ' The buttons stay disabled during silent overwriting, and
                                    ' DoEvents lets the progress box repaint inside the loop.
                                    Me.btnEnter.Enabled = False
                                    Me.btnExit.Enabled = False

                                    ShowLongTermMessagebox(ToolItem.Toolname & " (" & ActCount & "\" & MaxCount & ")", True)
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                            Next

                            ' Restores the buttons and hides the progress box; the done message
                            ' appears even when the loop ended through cancel.
                            Me.btnEnter.Enabled = True
                            Me.btnExit.Enabled = True
                            ShowLongTermMessagebox("", False)

                            ShowMessagebox(Base.Language.GetText("msgImportDone", "Import abgeschlossen"), "Import", MessageBoxButtons.AbortRetryIgnore)
                            InitFormMode(eFormMode.fmMenue)
                            Exit Select
                        End If


                        Dim ToolFileItem As ToolFileItem
                        Dim result As Boolean

                        ' The search-export path supplies its tool through m_SelectedTool;
                        ' otherwise the list selection is used.
                        If DirectCast(sender, Sellator.SellatorButton).Name.ToUpperInvariant = "BTNSEARCHEXPORT" Then
                            ToolFileItem = Me.m_SelectedTool
                        Else
                            ToolFileItem = Me.lstTools.SelectedItem
                        End If


                        ' Local tools need no copy. For other locations a failed check is treated
                        ' as an existing local copy and the user is asked to overwrite; declining
                        ' leaves result False and returns to the menu.
                        result = True
                        If ToolFileItem.Location <> eToolLocation.tlLocal Then
                            result = ToolFileItem.CopyTo(eToolLocation.tlLocal, True)
                            If result Then
                                If ToolFileItem.CopyTo(eToolLocation.tlLocal, False) Then
                                    ShowMessagebox(Base.Language.GetText("msgImportDone", "Import abgeschlossen"), "Import", MessageBoxButtons.AbortRetryIgnore)
                                Else
                                    ShowMessagebox(Base.Language.GetText("msgImportFailed", "Import Fehlgeschlagen"), "Import", MessageBoxButtons.AbortRetryIgnore)
                                    result = False
                                End If
                            Else
                                If ShowMessagebox(String.Format(Base.Language.GetText("msgToolExist", "Werkzeug {0} existiert bereits.") & vbNewLine & Base.Language.GetText("msgToolExistOverrideQuestion", "Überschreiben?"), ToolFileItem.ToString), Base.Language.GetText("msgLoadExternal", "Laden von externem Speicher"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                    If ToolFileItem.CopyTo(eToolLocation.tlLocal, False) Then
                                        ShowMessagebox(Base.Language.GetText("msgImportDone", "Import abgeschlossen"), "Import", MessageBoxButtons.AbortRetryIgnore)
                                        result = True
                                    Else
                                        ShowMessagebox(Base.Language.GetText("msgImportFailed", "Import Fehlgeschlagen"), "Import", MessageBoxButtons.AbortRetryIgnore)
                                        result = False
                                    End If
                                End If
                            End If
                        End If

                        ' The tool is read back from local storage, where the import has placed
                        ' it.
                        If result Then
                            Dim SrcTool As Tool = Base.Tools.GetLocalToolByFilename(ToolFileItem.Filename)
                            Dim isLoadConfirmed As Boolean = True

                            ' A tool comment is shown and the load must be confirmed; the zone
                            ' check below can still refuse a load the user has confirmed.
                            If SrcTool.Comment <> "" Then
                                isLoadConfirmed = ShowMessagebox(Base.Language.GetText("msgToolComment", "Anmerkung zum Werkzeug:") & vbNewLine & SrcTool.Comment, Base.Language.GetText("msgHeaderLoadToolQuestion", "Werkzeug laden?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes
                            End If

                            ' Check for maxZoneCount when loading a tool into the device (only the original tool data!)
                            If SrcTool.OriginalZoneCount > Base.SystemSettings.DeviceZoneCount Then
                                ' Example: a tool with 12 original zones on a device set to 10
                                ' zones shows this message and is not loaded, whatever the answer
                                ' to the comment prompt.
                                ShowMessagebox(Base.Language.GetText("msgTooHighZoneCount", "Werkzeug kann nicht geladen werden, da es zu viele Zonen enthält"), "Import", MessageBoxButtons.OK)
                                isLoadConfirmed = False
                            End If

                            If isLoadConfirmed Then
                                ' Set active Tool
                                Base.Tools.ActiveTool = Base.Tools.GetLocalToolByFilename(ToolFileItem.Filename)

                                ' In server-only mode with the server reachable, the tool that was
                                ' just loaded counts as current, so the flag marking it as
                                ' possibly outdated is reset.
                                If Base.SystemSettings.UseOnlyServerTools And Base.Tools.isToolServerAvailable Then
                                    Base.Tools.ResetActiveToolMayBeNotUpTodateFlag()
                                End If

                                ' The load is already done by setting ActiveTool; the form only
                                ' closes with Cancel.
                                Me.m_DialogResult = Windows.Forms.DialogResult.Cancel
                                Me.Close()
                                m_LoadSuccessful = True

                            Else
                                InitFormMode(eFormMode.fmMenue)
                            End If
                        Else
                            InitFormMode(eFormMode.fmMenue)
                        End If
                    Case eFormMode.frmDelete
                        ' In delete mode the list never contains the active tool or the device
                        ' default tool (InitToolList filters them out), so neither can be deleted
                        ' here.
                        Dim ToolFileItem As ToolFileItem = Me.lstTools.SelectedItem
                        If ShowMessagebox(String.Format(Base.Language.GetText("msgDeleteToolQuestion", "Werkzeug {0} löschen?"), ToolFileItem.ToString), Base.Language.GetText("msgDeleteTool", "Werkzeug löschen"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            ToolFileItem.Delete()
                        End If
                        InitFormMode(eFormMode.fmMenue)
                    Case eFormMode.fmExport
                        ' Export writes to the location of the chosen destination entry; range
                        ' index 0 exports only the active tool, index 1 every local tool.
                        Dim ActiveCombboxEntry As comboBoxEntry = CType(Me.cmdExportDestination.SelectedItem, comboBoxEntry)
                        Dim ExportTo As eToolLocation
                        Dim actCounter As Integer = 0
                        Dim MaxCounter As Integer
                        If ActiveCombboxEntry.location = eToolLocation.tlUSB Then
                            ExportTo = eToolLocation.tlUSB
                        End If
                        If ActiveCombboxEntry.location = eToolLocation.tlServer Then
                            ExportTo = eToolLocation.tlServer
                        End If

                        Dim AllreadyAskedForAll As Boolean = False
                        Dim ExportFailed As Boolean = False

                        ' Total for the "(n\max)" progress text, counted from a separate listing
                        ' of the local tools.
                        MaxCounter = Base.Tools.GetToolFileItems(eToolLocation.tlLocal, "").Count

                        For Each ToolFile As ToolFileItem In Base.Tools.GetToolFileItems(eToolLocation.tlLocal, "")
                            Dim ExportTool As Boolean = False
                            ' With the single-tool range only the file matching the active tool's
                            ' filename (compared case-insensitively) is exported, and no progress
                            ' box is shown.
                            If Me.cmbExportRange.SelectedIndex = 0 Then
                                ExportTool = ToolFile.Filename.ToUpper = Base.Tools.ActiveTool.Filename.ToUpper
                            Else
                                ExportTool = True
                                Me.btnEnter.Enabled = False
                                Me.btnExit.Enabled = False
                                actCounter += 1

                                ShowLongTermMessagebox(ToolFile.Toolname & " (" & actCounter & "\" & MaxCounter & ")", True)
                                System.Windows.Forms.Application.DoEvents()

                            End If

                            If ExportTool Then
                                ' The check result is kept in CopyToServer; True means no conflict
                                ' at the destination, so the real copy follows.
                                CopyToServer = ToolFile.CopyTo(ExportTo, True)

                                If CopyToServer Then
                                    If ToolFile.CopyTo(ExportTo, False) = True Then
                                        ' For a single tool the result is reported at once and the
                                        ' loop ends; in all-tools mode successes continue silently
                                        ' and failures only set ExportFailed for the summary.
                                        If Me.cmbExportRange.SelectedIndex = 0 Then
                                            If ExportTo = eToolLocation.tlServer Then
                                                ShowMessagebox(Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), "Export", MessageBoxButtons.AbortRetryIgnore)
                                            Else
                                                ShowMessagebox(Base.Language.GetText("msgExportDone", "Export abgeschlossen"), "Export", MessageBoxButtons.AbortRetryIgnore)
                                            End If
                                            Exit For
                                        End If
                                    Else
                                        If Me.cmbExportRange.SelectedIndex = 0 Then
                                            If ExportTo = eToolLocation.tlServer Then
                                                ShowMessagebox(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen") & " " & ToolFile.LastServerErrorText, "Export", MessageBoxButtons.AbortRetryIgnore)
                                            Else
                                                ShowMessagebox(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen"), "Export", MessageBoxButtons.AbortRetryIgnore)
                                            End If
                                            If ToolFile.Location = eToolLocation.tlServer Then
                                                Base.UdpDiscovery.ClearList()
                                            End If
                                            Exit For
                                        End If
                                        ' Reached only in all-tools mode, since the single-tool
                                        ' case has already left the loop.
                                        ExportFailed = True
                                    End If
                                    Continue For
                                End If

                                'From Here On Export Error
                                If Not AllreadyAskedForAll Then
                                    ' A conflict at the destination prompts per tool until
                                    ' yes-with-all is chosen; after that, later conflicts are
                                    ' overwritten without asking.
                                    Dim msgResult As frmCopyMessageBox.CopyMessageBoxResult = ShowCopyMessagebox(ToolFile.ToString, Base.Language.GetText("msgExport", "Export"))
                                    If msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYes Or msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYesWithAll Then
                                        If ToolFile.CopyTo(ExportTo, False) = True Then
                                            If Me.cmbExportRange.SelectedIndex = 0 Then
                                                If ExportTo = eToolLocation.tlServer Then
                                                    ShowMessagebox(Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), "Export", MessageBoxButtons.AbortRetryIgnore)
                                                Else
                                                    ShowMessagebox(Base.Language.GetText("msgExportDone", "Export abgeschlossen"), "Export", MessageBoxButtons.AbortRetryIgnore)
                                                End If
                                            End If
                                        Else
                                            ExportFailed = True
                                            ' Failed overwrites show the server error text; USB
                                            ' failures are only recorded in ExportFailed.
                                            If ExportTo = eToolLocation.tlServer Then
                                                ShowMessagebox(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen") & " " & ToolFile.LastServerErrorText, "Export", MessageBoxButtons.AbortRetryIgnore)
                                            End If
                                        End If
                                    End If
                                    AllreadyAskedForAll = (msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrYesWithAll)

                                    ' Cancel stops the export and makes the all-tools summary
                                    ' report a failure.
                                    If msgResult = frmCopyMessageBox.CopyMessageBoxResult.cmbrCancel Then
                                        ExportFailed = True
                                        Exit For
                                    End If
                                Else
                                    ' After yes-with-all the tool is overwritten directly, and a
                                    ' server failure names both the error text and the tool.
                                    If ToolFile.CopyTo(ExportTo, False) = False Then
                                        ExportFailed = True
                                        If ExportTo = eToolLocation.tlServer Then
                                            ShowMessagebox(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen") & " " & ToolFile.LastServerErrorText & " - " & ToolFile.Toolname, "Export", MessageBoxButtons.AbortRetryIgnore)
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        btnEnter.Enabled = True
                        btnExit.Enabled = True
                        ShowLongTermMessagebox("", False)
                        ' The summary message is shown only for the all-tools range; the
                        ' single-tool case already reported inside the loop. A failed copy or a
                        ' cancel is reported as a failed export.
                        If Me.cmbExportRange.SelectedIndex = 1 Then
                            If ExportFailed Then
                                ShowMessagebox(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen"), "Export", MessageBoxButtons.AbortRetryIgnore)
                            ElseIf ExportTo = eToolLocation.tlServer Then
                                ShowMessagebox(Base.Language.GetText("msgExportDoneServer", "Export zum Server abgeschlossen!"), "Export", MessageBoxButtons.AbortRetryIgnore)
                            Else
                                ShowMessagebox(Base.Language.GetText("msgExportDone", "Export abgeschlossen"), "Export", MessageBoxButtons.AbortRetryIgnore)
                            End If
                        End If
                        InitFormMode(eFormMode.fmMenue)
                End Select


            ' Save-as asks for a new name; a cancelled dialog or an empty entry leaves Result
            ' False and changes nothing.
            Case "BTNTOOLSAVEAS"
                Dim Toolname As String = ""
                Dim Result As Boolean
                Dim Dial As New frmTextValueInput
                Dim Headline As String = String.Format(Base.Language.GetText("msgSaveToolAs_1", "Werkzeug {0} speichern unter..."), Base.Tools.ActiveTool.Name)
                Dim DialogResult As DialogResult = Dial.ShowTextInputDialog(Headline, Toolname, 20, True)

                If DialogResult = Windows.Forms.DialogResult.OK Then
                    Toolname = Dial.KeyBoardValue
                Else
                    Result = False
                End If

                If Toolname = "" Then
                    Result = False
                Else
                    ' The True call only checks; False means the name is taken, as the message
                    ' shows, and the real save runs only after a passing check.
                    Result = Base.Tools.ActiveTool.SaveAs(Toolname, True)
                    If Result Then
                        Base.Tools.ActiveTool.SaveAs(Toolname, False)
                    Else
                        ShowMessagebox(String.Format(Base.Language.GetText("msgToolExist", "Werkzeug {0} existiert bereits."), Toolname), Base.Language.GetText("msgSaveToolAs_2", "Speichern unter"), MessageBoxButtons.OK)
                    End If
                End If


                If Result Then
                    ' The saved copy is looked up with the entered name as filename and becomes
                    ' the active tool.
                    Base.Tools.ActiveTool = Base.Tools.GetLocalToolByFilename(Toolname)
                End If

                Me.InitFormMode(eFormMode.fmMenue)

            Case "BTNTOOLNEW"
                Me.CreateNewTool()


            ' Opens the settings of the active tool, passing whether regulation zones are on, then
            ' closes the management form.
            Case "BTNTOOLEDIT"
                Dim frm As New frmToolSettings
                frm.ShowToolSettingsDialog(Base.Tools.ActiveTool, Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn, False)
                Me.m_DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()

            ' Load and delete fill the location list differently: only load offers the server next
            ' to local storage when not in server-only mode.
            Case "BTNTOOLLOAD"
                InitFormMode(eFormMode.fmLoad)
                Me.InitLoadDeleteImport(True)

            Case "BTNTOOLEXPORT"
                InitFormMode(eFormMode.fmExport)
                Me.InitExport()

            Case "BTNTOOLDELETE"
                Me.InitFormMode(eFormMode.frmDelete)
                Me.InitLoadDeleteImport(False)

            Case "BTNTOOLLOGBOOK"
                Dim logBook As New frmLogBook
                logBook.ShowLogBookDialog()
        End Select
        ' Runs after every branch, so m_LoadSuccessful is False whenever this handler returns.
        Me.m_LoadSuccessful = False

    End Sub

    ''' <summary>
    ''' Asks for a name until the dialog is cancelled, the name is empty or the tool is created; a
    ''' taken name shows a message and asks again, passing the last entry back to the dialog. On
    ''' success the new tool becomes active, its settings open with True as the last argument and
    ''' the form closes; otherwise the form returns to the menu.
    ''' </summary>
    Private Function CreateNewTool() As Boolean
        Dim Result As Boolean
        Dim Toolname As String = ""
        Dim TryAgain As Boolean = True

        Do Until Not TryAgain
            Dim Dial As New frmTextValueInput
            Dim DialogResult As DialogResult = Dial.ShowTextInputDialog(Base.Language.GetText("msgNewTool", "Neues Werkzeug"), Toolname, 20, True)

            If DialogResult = Windows.Forms.DialogResult.OK Then
                Toolname = Dial.KeyBoardValue
            Else
                Result = False
                TryAgain = False
                Exit Do
            End If

            If Toolname = "" Then
                Result = False
                TryAgain = False
            Else
                ' The True call only checks; False means a tool of that name exists.
                Result = Base.Tools.CreateNewTool(Toolname, True)
                If Result Then
                    Base.Tools.CreateNewTool(Toolname, False)
                    TryAgain = False
                Else
                    ShowMessagebox(String.Format(Base.Language.GetText("msgToolExist", "Werkzeug {0} existiert bereits."), Toolname), Base.Language.GetText("msgNewTool", "Neues Werkzeug"), MessageBoxButtons.OK)
                    TryAgain = True
                End If
            End If

        Loop

        If Result Then
            Base.Tools.ActiveTool = Base.Tools.GetLocalToolByFilename(Toolname)

            Dim frm As New frmToolSettings
            frm.ShowToolSettingsDialog(Base.Tools.ActiveTool, Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn, True)

            Me.m_DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Return True
        Else
            Me.InitFormMode(eFormMode.fmMenue)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Opens the form straight in load mode for outside callers; Exit then closes with Abort (see
    ''' m_CloseOnExit), and the result of ShowDialog is returned instead of m_DialogResult.
    ''' </summary>
    Public Function LoadExtern() As DialogResult
        m_CloseOnExit = True
        InitFormMode(eFormMode.fmLoad)
        Me.InitLoadDeleteImport(True)
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' Runs the new-tool flow without showing the menu first.
    ''' </summary>
    Public Function NewExtern() As Boolean
        Return CreateNewTool()
    End Function


    ''' <summary>
    ''' Offers USB and server as destinations, each only when available; with neither, a placeholder
    ''' mapped to tlLocal is shown, and Enter and search-export are disabled.
    ''' </summary>
    Private Sub InitExport()
        With Me.cmdExportDestination
            .ItemsClear()
            If Base.Tools.isUSBStickAvailable Then
                .ItemAdd(New comboBoxEntry(Base.Language.GetText("ToolLocationUSB", "Extern (USB)"), eToolLocation.tlUSB))
            End If

            If Base.Tools.isToolServerAvailable Then
                .ItemAdd(New comboBoxEntry(Base.Language.GetText("ToolLocationServer", "Server"), eToolLocation.tlServer))
            End If

            If .ItemsCount = 0 Then
                .ItemAdd(New comboBoxEntry(Base.Language.GetText("ToolLocationNoDestination", "Kein Medium vorhanden"), eToolLocation.tlLocal))
                Me.btnEnter.Enabled = False
                Me.btnSearchExport.Enabled = False
            Else
                Me.btnEnter.Enabled = True
                Me.btnSearchExport.Enabled = True
            End If

            .SelectedIndex = 0
        End With

        ' The range entries keep this order because the export code tests SelectedIndex 0 for the
        ' active tool and 1 for all tools.
        With Me.cmbExportRange
            .ItemsClear()
            .ItemAdd(Base.Language.GetText("ExportRangeActualTool", "Aktuelles Werkzeug"))
            .ItemAdd(Base.Language.GetText("ExportRangeAllTools", "Alle Werkzeuge"))
            .SelectedIndex = 0
        End With

    End Sub
    ''' <summary>
    ''' Fills cmbToolLocations and m_index in the same order, then lists the tools of the first
    ''' entry. In server-only mode with the server reachable only the server is offered; otherwise
    ''' local storage comes first, followed by the server (load only) and USB when present.
    ''' </summary>
    Private Sub InitLoadDeleteImport(Optional ByVal isLoad As Object = False)
        With Me.cmbToolLocations
            .ItemsClear()
            If Base.SystemSettings.UseOnlyServerTools And Base.Tools.isToolServerAvailable Then
                .ItemAdd(Base.Language.GetText("ToolLocationServer", "Server"))
                m_index(0) = eToolLocation.tlServer
                m_index(1) = eToolLocation.tlNone
                m_index(2) = eToolLocation.tlNone

                .SelectedIndex = 0
            Else
                .ItemAdd(Base.Language.GetText("ToolLocationLocal", "Lokal") & " (SN:" & Base.SystemSettings.SerialNumber & ")")
                m_index(0) = eToolLocation.tlLocal
                m_index(1) = eToolLocation.tlNone
                m_index(2) = eToolLocation.tlNone

                If Base.Tools.isToolServerAvailable And isLoad Then
                    .ItemAdd(Base.Language.GetText("ToolLocationServer", "Server"))
                    m_index(1) = eToolLocation.tlServer
                End If

                If Base.Tools.isUSBStickAvailable Then
                    .ItemAdd(Base.Language.GetText("ToolLocationUSB", "Extern (USB)"))
                    ' USB takes the next free slot: index 1 when no server entry was added, index
                    ' 2 after it.
                    If m_index(1) = eToolLocation.tlNone Then
                        m_index(1) = eToolLocation.tlUSB
                    Else
                        m_index(2) = eToolLocation.tlUSB
                    End If
                End If

                .SelectedIndex = 0
            End If

            .Enabled = True
            ' Lists the tools of the entry just selected at index 0.
            InitToolList()
        End With

    End Sub

    ''' <summary>
    ''' Fills lstTools with the tools at the selected location, filtered by mode, and sets up the
    ''' import-all box, which only load mode shows and only server or USB enables.
    ''' </summary>
    Private Sub InitToolList()
        Dim Location As eToolLocation = eToolLocation.tlLocal

        Try
            ' With no selection, or an index past the end of m_index (the empty Catch), Location
            ' stays tlLocal.
            If Me.cmbToolLocations.SelectedIndex <> -1 Then Location = m_index(Me.cmbToolLocations.SelectedIndex)
        Catch
        End Try

        Me.chkImportAll.Visible = False
        Me.labImportAll.Visible = False
        Me.chkImportAll.Checked = False

        Select Case Me.m_FormMode
            Case eFormMode.fmLoad
                Me.chkImportAll.Visible = True
                Me.labImportAll.Visible = True

                Select Case Location
                    Case eToolLocation.tlServer
                        Me.chkImportAll.Enabled = True

                    Case eToolLocation.tlUSB
                        Me.chkImportAll.Enabled = True

                    Case Else
                        Me.chkImportAll.Enabled = False
                End Select

            Case eFormMode.fmExport

            Case eFormMode.frmDelete

        End Select

        Dim result As Boolean
        With Me.lstTools
            .Items.Clear()

            For Each ToolItem As ToolFileItem In Base.Tools.GetToolFileItems(Location, "")
                result = True
                ' Delete mode hides the active tool and the device default tool from the local
                ' list.
                If Me.m_FormMode = eFormMode.frmDelete And ToolItem.Location = eToolLocation.tlLocal Then
                    If HasSameName(ToolItem.Filename, Base.Tools.ActiveTool.Filename) Or HasSameName(ToolItem.Filename, Base.Tools.DeviceDefaultToolFileName) Then
                        result = False
                    End If
                End If

                ' Loading from USB or server hides any file named like the device default tool,
                ' extension ignored.
                If Me.m_FormMode = eFormMode.fmLoad And (ToolItem.Location = eToolLocation.tlUSB Or ToolItem.Location = eToolLocation.tlServer) Then
                    If HasSameName(ToolItem.Filename, Base.Tools.DeviceDefaultToolFileName) Then
                        result = False
                    End If
                End If

                If Me.m_FormMode = eFormMode.fmLoad Then
                    ' Load mode also hides every file whose name begins with the default tool
                    ' name, except the device default file itself. Example: if that name were
                    ' "DEFAULT", "Default_2.xml" would be hidden.
                    If ToolItem.Filename.ToUpper.StartsWith(Base.Tools.DefaultToolName.ToUpper) And Not HasSameName(ToolItem.Filename, Base.Tools.DeviceDefaultToolFileName) Then
                        result = False
                    End If
                End If


                If result Then .Items.Add(ToolItem)
            Next

            ' Enter stays disabled until a tool is selected (lstTools_SelectedIndexChanged) or
            ' import-all is checked.
            Me.btnEnter.Enabled = False

        End With


    End Sub

    ''' <summary>
    ''' Compares names case-insensitively and drops the last extension only when both names contain
    ''' a dot. Example: "Tool.xml" and "TOOL.bak" both become "TOOL" and match; "Tool" and
    ''' "Tool.xml" do not, since only one has a dot.
    ''' </summary>
    Private Function HasSameName(ByVal firstName As String, ByVal secondName As String)
        Dim firstUpper As String = firstName.ToUpper
        Dim secondUpper As String = secondName.ToUpper

        If firstName.Contains(".") And secondName.Contains(".") Then
            firstUpper = firstUpper.Remove(firstUpper.LastIndexOf("."c), firstUpper.Length - firstUpper.LastIndexOf("."c))
            secondUpper = secondUpper.Remove(secondUpper.LastIndexOf("."c), secondUpper.Length - secondUpper.LastIndexOf("."c))
        End If
        Return firstUpper = secondUpper
    End Function

    ''' <summary>
    ''' Sets the mode and lays the form out around that mode's panel; each enum value picks a panel,
    ''' so ActualPanel is set before the layout code uses it.
    ''' </summary>
    Private Sub InitFormMode(ByVal NewMode As eFormMode)
        Me.m_FormMode = NewMode
        Dim ActualPanel As Panel = Nothing

        Select Case Me.m_FormMode
            Case eFormMode.fmMenue
                Me.btnSearch.Visible = False

                Me.btnExit.Visible = True
                Me.btnEnter.Visible = False
                Me.btnEnter.Enabled = True

                ActualPanel = Me.panToolSelect
                Me.panToolSelect.Visible = True
                Me.panToolLoad.Visible = False
                Me.panToolExport.Visible = False
                Me.HeaderTool.Text = Base.Language.GetText("HeaderToolMenue", "Werkzeugverwaltung")

            Case eFormMode.fmLoad
                Me.btnSearch.Visible = True
                Me.btnEnter.Visible = True
                Me.btnExit.Visible = True
                Me.panToolLoad.Visible = True
                Me.panToolSelect.Visible = False
                Me.panToolExport.Visible = False
                ActualPanel = Me.panToolLoad

                Me.HeaderTool.Text = Base.Language.GetText("HeaderToolLoad", "Werkzeug laden")

            Case eFormMode.fmExport
                Me.btnSearch.Visible = False
                Me.btnEnter.Visible = True
                Me.btnExit.Visible = True

                Me.panToolExport.Visible = True
                Me.panToolLoad.Visible = False
                Me.panToolSelect.Visible = False
                ActualPanel = Me.panToolExport

                Me.HeaderTool.Text = Base.Language.GetText("HeaderToolExport", "Werkzeug exportieren")

            Case eFormMode.frmDelete
                Me.btnSearch.Visible = True
                Me.btnEnter.Visible = True
                Me.btnExit.Visible = True

                Me.panToolLoad.Visible = True
                Me.panToolSelect.Visible = False
                Me.panToolExport.Visible = False
                ActualPanel = Me.panToolLoad

                Me.HeaderTool.Text = Base.Language.GetText("HeaderToolDelete", "Werkzeug löschen")

        End Select
        ' Header at the top, panel beneath it, Exit at bottom left, Enter at bottom right and Help
        ' just left of Enter; the form is then sized to fit and centred on the primary screen.
        ' Example: a 400 by 300 panel with a 40-high header puts the panel at (5, 45), the buttons
        ' at top 345 and makes the form 410 wide.
        With Me.HeaderTool
            .Location = New Point(5, 5)
            .Width = ActualPanel.Width - 10
        End With

        ActualPanel.Location = New Point(5, Me.HeaderTool.Height + 5)
        With Me.btnExit
            .Top = Me.HeaderTool.Height + ActualPanel.Height + 5
            .Left = 10
        End With
        With Me.btnEnter
            .Top = Me.HeaderTool.Height + ActualPanel.Height + 5
            .Left = ActualPanel.Width - .Width - 10
        End With
        With Me.btnHelp
            .Top = Me.HeaderTool.Height + ActualPanel.Height + 5
            .Left = Me.btnEnter.Left - Me.btnEnter.Width - 5
        End With

        With Me
            .Size = New Size(ActualPanel.Width + 10, Me.HeaderTool.Height + ActualPanel.Height + Me.btnExit.Height + 10)
            .Location = New Point((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))
        End With
    End Sub
    ''' <summary>
    ''' A change of location relists the tools for the new location.
    ''' </summary>
    Private Sub cmbToolLocations_SelectedIndexChanged(ByVal Sender As Object, _
                                ByVal NewSelectedIndex As Integer) Handles cmbToolLocations.SelectedIndexChanged
        InitToolList()
    End Sub


    ''' <summary>
    ''' Picking a tool enables Enter and unchecks import-all while that box is visible and enabled.
    ''' </summary>
    Private Sub lstTools_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTools.SelectedIndexChanged
        btnEnter.Enabled = True
        If Me.chkImportAll.Visible And Me.chkImportAll.Enabled Then Me.chkImportAll.Checked = False
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelpBox(eHelpTyp.htToolManagement)
    End Sub

    Private Sub cmbToolLocations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbToolLocations.Click

    End Sub

    ''' <summary>
    ''' Enter is enabled exactly while import-all is checked, and checking it clears the list
    ''' selection.
    ''' </summary>
    Private Sub chkImportAll_CheckStateChanged() Handles chkImportAll.CheckStateChanged
        Me.btnEnter.Enabled = Me.chkImportAll.Checked
        If Me.chkImportAll.Visible And Me.chkImportAll.Enabled Then
            If Me.chkImportAll.Checked Then
                Me.lstTools.SelectedItem = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the location in slot 0 of m_index, not the selected one; a match in the current
    ''' list becomes m_SelectedTool, and the Enter branch runs with this button as sender, which the
    ''' load branch recognises.
    ''' </summary>
    Private Sub btnSearchExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchExport.Click
        Dim frm As New frmToolSearch
        If frm.ShowToolSearchDialog(Me.m_index(0), Me.cmbToolLocations.SelectedItem) = Windows.Forms.DialogResult.OK Then
            If frm.SelectedToolName <> "" Then
                For Each toolItem As ToolFileItem In Me.lstTools.Items
                    If toolItem.Toolname.ToUpper = frm.SelectedToolName.ToUpper Then
                        Me.m_SelectedTool = toolItem
                        Me.HandleMainAction(sender, Nothing)
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the selected location; a match in the list is selected and the Enter branch runs as
    ''' if Enter were pressed, loading or deleting it depending on the mode. An empty name or no
    ''' match does nothing.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim frm As New frmToolSearch
        If frm.ShowToolSearchDialog(Me.m_index(Me.cmbToolLocations.SelectedIndex), Me.cmbToolLocations.SelectedItem) = Windows.Forms.DialogResult.OK Then
            If frm.SelectedToolName <> "" Then
                For Each toolItem As ToolFileItem In Me.lstTools.Items
                    If toolItem.Toolname.ToUpper = frm.SelectedToolName.ToUpper Then
                        Me.lstTools.SelectedItem = toolItem
                        Me.HandleMainAction(Me.btnEnter, Nothing)
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub chkImportAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImportAll.Click

    End Sub
End Class
