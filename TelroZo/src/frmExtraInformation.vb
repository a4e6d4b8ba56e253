''' <summary>
''' A Windows Forms dialog that lists advanced setting name/value pairs and shows a live, filtered
''' view of the in-memory central log. On load it fills the two settings lists once and starts a 100
''' ms timer. Each tick rebuilds the log list from CentralLog.MemoryLog using the severity and
''' category fields. The filter buttons only change those fields, so a new filter appears on the
''' next tick. The export buttons write either every log entry or the filtered entries to a text
''' file in the USB stick directory, and closing the form stops the timer.
''' </summary>
Public Class frmExtraInformation

    ' Initialize Form
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Hintergrundfarbe in Listview anpassen
        lstLog.BackColor = System.Drawing.SystemColors.Control
        lstAdvancedNames.BackColor = System.Drawing.SystemColors.Control
        lstAdvancedValues.BackColor = System.Drawing.SystemColors.Control


        ' Centers the form on the primary screen using the size set by InitializeComponent; for a
        ' 1024-pixel-wide screen and a 400-pixel-wide form, X is 512 - 200 = 312.
        Me.Location = New System.Drawing.Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmExtraInformation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.GetAdvancedSettings()
        ' Start Timer 
        m_Timer.Interval = 100
        ' At 100 ms the log view is rebuilt up to ten times a second while the form is open.
        m_Timer.Enabled = True
    End Sub

    Private Sub GetAdvancedSettings()
        ' Each inner array is read as a name at index 0 and a value at index 1, which go into two
        ' parallel list boxes.
        Dim Settings As String()() = clsMain.Base.AdvancedSettings.getSetValuesAsString()

        ' With no settings, both lists show "None" so they stay the same length.
        If Settings.Count = 0 Then
            Me.lstAdvancedNames.Items.Add("None")
            Me.lstAdvancedValues.Items.Add("None")
        Else
            For Each SettingBlock As String() In Settings
                ' An index failure is swallowed by the empty Catch, so a one-element block adds
                ' its name but no value.
                Try
                    Me.lstAdvancedNames.Items.Add(SettingBlock(0))
                    Me.lstAdvancedValues.Items.Add(SettingBlock(1))
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Me.Close()
    End Sub

    Private Sub frmExtraInformation_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The form is shown once; its timer must not tick after it closes.
        m_Timer.Stop()
    End Sub

    ''' <summary>
    ''' The filters start as the ALL category and Low severity, the same values that btnAll and
    ''' btnAllSeverity set again.
    ''' </summary>
    Private selectedCategorie As CentralLog.eCategory = CentralLog.eCategory.ALL
    Private selectedSeverity As CentralLog.eSeverity = CentralLog.eSeverity.Low

    ''' <summary>
    ''' WithEvents is what lets the Handles clause below bind the Tick event to this timer.
    ''' </summary>
    Private WithEvents m_Timer As New Timer

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        Dim mylist As List(Of String) = CentralLog.MemoryLog.GetSpecificLogs(selectedSeverity, selectedCategorie)
        ' The returned order is reversed before display; exports write the unreversed order.
        mylist.Reverse()
        ' The scroll position is saved before clearing, so the view does not jump to the top on
        ' every refresh.
        Dim myindex As Integer = Me.lstLog.TopIndex
        ' BeginUpdate and EndUpdate hold back repainting while the list is cleared and refilled,
        ' which avoids flicker at this refresh rate.
        Me.lstLog.BeginUpdate()
        Me.lstLog.Items.Clear()
        For Each logeintrag As String In mylist.ToArray()
            Me.lstLog.Items.Add(logeintrag)
        Next
        Me.lstLog.EndUpdate()
        Me.lstLog.TopIndex = myindex

    End Sub

    Private Sub btnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAll.Click
        Me.selectedCategorie = CentralLog.eCategory.ALL
    End Sub

    Private Sub btnOperation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOperation.Click
        Me.selectedCategorie = CentralLog.eCategory.Operation
    End Sub

    Private Sub btnHardware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHardware.Click
        Me.selectedCategorie = CentralLog.eCategory.Hardware
    End Sub

    Private Sub btnInterface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInterface.Click
        Me.selectedCategorie = CentralLog.eCategory.ExternalInterface
    End Sub

    Private Sub btnExportAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportAll.Click

        ' Without a USB stick the click does nothing and shows no message.
        If clsMain.Base.isUSBStickAvailable Then
            Dim writer As IO.TextWriter = Nothing
            Try
                ' File.Create overwrites any existing file, and both export buttons use this same
                ' name, so each export replaces the last one.
                writer = New IO.StreamWriter(IO.File.Create(IO.Path.Combine(clsMain.Base.USBStickDirName, "SellatorLogFile.txt")))

                ' This export ignores the category filter and passes Low severity instead of the
                ' selected one.
                For Each entry As String In CentralLog.MemoryLog.GetAllLogs(CentralLog.eSeverity.Low).ToArray()
                    writer.WriteLine(entry)
                Next
                writer.Close()
            Catch ex As Exception
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen"), "Export", MessageBoxButtons.AbortRetryIgnore)
            Finally
                ' This Close also runs when a write throws, so the file handle is released.
                If writer IsNot Nothing Then writer.Close()
            End Try
        End If


    End Sub

    Private Sub btnAllSeverity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllSeverity.Click
        Me.selectedSeverity = CentralLog.eSeverity.Low
    End Sub

    Private Sub btnMed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMed.Click
        Me.selectedSeverity = CentralLog.eSeverity.Medium
    End Sub

    Private Sub btnHigh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHigh.Click
        Me.selectedSeverity = CentralLog.eSeverity.High
    End Sub

    Private Sub btnExportShown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportShown.Click
        If clsMain.Base.isUSBStickAvailable Then
            Dim writer As IO.TextWriter = Nothing
            Try
                writer = New IO.StreamWriter(IO.File.Create(IO.Path.Combine(clsMain.Base.USBStickDirName, "SellatorLogFile.txt")))

                ' This writes exactly the entries for the current severity and category filter.
                For Each entry As String In CentralLog.MemoryLog.GetSpecificLogs(Me.selectedSeverity, Me.selectedCategorie).ToArray()
                    writer.WriteLine(entry)
                Next
                writer.Close()
            Catch ex As Exception
                clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen"), "Export", MessageBoxButtons.AbortRetryIgnore)
            Finally
                If writer IsNot Nothing Then writer.Close()
            End Try
        End If

    End Sub

    'Call Form.SetDoubleBuffering(YourPanel, True);
    Public Shared Sub SetDoubleBuffering(ByVal control As Control, ByVal value As Boolean)

        ' DoubleBuffered is a protected member of Control, so it can only be set from outside
        ' through reflection with NonPublic and Instance flags.
        Dim controlProperty As System.Reflection.PropertyInfo = GetType(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

        controlProperty.SetValue(control, value, Nothing)

    End Sub
End Class
