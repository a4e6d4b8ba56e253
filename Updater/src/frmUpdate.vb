' Runs an updater window from a subfolder of an installation and copies that subfolder's files up
' into the parent folder. On load it works out both folders from the executable's own location. It
' shows the installed version and any serial number and zone count found in InitDone.txt. It then
' offers either the file update or, when Template.ini is present, the configuration repair. The
' update handler stops the running splash screen, pushes each file through CopyFile, runs the TR4
' and OPCUA steps, and sets the flag and path that the exit handler uses to log a cancel or
' relaunch the splash screen. AddStatusText is the shared progress log.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text


Public Class frmUpdate
    ''' <summary>
    ''' Folder that holds this executable; every update file is read from here or from its
    ''' subfolders.
    ''' </summary>
    Private m_SourceDir As DirectoryInfo
    ''' <summary>
    ''' Parent of the source folder, which is the installation that receives the copied files.
    ''' </summary>
    Private m_DestDir As DirectoryInfo
    ''' <summary>
    ''' Becomes True only after btnUpdate_Click reaches its end, so exiting before that logs "Update
    ''' canceled!".
    ''' </summary>
    Private m_UpdateDone As Boolean = False
    ''' <summary>
    ''' Stays empty unless the update handler killed a running splash screen, in which case
    ''' btnExit_Click relaunches it from this path.
    ''' </summary>
    Private m_SplashScreenPath As String = ""
    ''' <summary>
    ''' Filled from InitDone.txt at load; left as Nothing when that file is missing, and written
    ''' into the template by the repair handler.
    ''' </summary>
    Private m_Init_SN As String
    ''' <summary>
    ''' Zone count from InitDone.txt; stays 0 without that file, which also keeps the serial/zone
    ''' label from being set.
    ''' </summary>
    Private m_Init_ZoneCount As Integer

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Shared Sub Main()
        ' Runs the form's default instance as the application's main window.
        Application.Run(frmUpdate)
    End Sub

    ' U/M function to process unhandled exceptions thrown in the L/M forms code
    Private Shared Sub GeneralErrorHandler(ByVal sender As Object, _
    ByVal e As UnhandledExceptionEventArgs)
        ' Registered on the AppDomain in frmUpdate_Load; it only writes the exception text to
        ' debug output and does not stop the process from ending.
        Dim errorTime As DateTime = Now
        ' For demo, put the error to the Visual Studio debugger output window.
        Debug.WriteLine(e.ExceptionObject.ToString())
    End Sub

    Private Sub frmUpdate_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim currentDomain As AppDomain = AppDomain.CurrentDomain
        ' Add the handler function below to handle unhandled exceptions.
        AddHandler currentDomain.UnhandledException, AddressOf GeneralErrorHandler

        
        ' The update folder is wherever this executable runs from, and the target is always its
        ' parent folder.
        m_SourceDir = New DirectoryInfo(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location))
        m_DestDir = New DirectoryInfo(m_SourceDir.Parent.FullName)

        labDestinationPath.Text = m_DestDir.FullName
        labSourcePath.Text = m_SourceDir.FullName

        Dim myInitDoneFile As New FileInfo(Path.Combine(m_DestDir.FullName, "InitDone.txt"))
        If (myInitDoneFile.Exists) Then
            Dim myStream As StreamReader = myInitDoneFile.OpenText()
            '  lines commonfiguration version and sw version 
            Dim myline As String = ""
            ' The first three lines are read and discarded; only the fourth and fifth carry
            ' values.
            myline = myStream.ReadLine()
            myline = myStream.ReadLine()
            myline = myStream.ReadLine()
            myline = myStream.ReadLine()
            ' Takes the text between the first and second "=", so a fourth line "SN=1234" yields
            ' "1234"; a line with no "=" would throw here.
            m_Init_SN = myline.Split("=")(1)
            myline = myStream.ReadLine()
            ' The fifth line's value is converted implicitly to Integer, so "Zones=4" stores 4.
            m_Init_ZoneCount = myline.Split("=")(1)
            myStream.Close()
            myStream = Nothing
        End If
        ' Comparing Nothing with "" counts as equal in Visual Basic, so without InitDone.txt this
        ' test fails and the label keeps its designer text.
        If (m_Init_SN <> "") And (m_Init_ZoneCount <> 0) Then
            labInitDone.Text = "SN: " & m_Init_SN & " (Zones=" & m_Init_ZoneCount.ToString() & ")"
        End If

        Dim templateIni As FileInfo
        templateIni = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "Template.ini"))
        If (templateIni.Exists) Then
            cmdRepairConfig.Visible = True
        Else
            cmdRepairConfig.Visible = False
        End If
        ' Update and repair are offered as alternatives: with Template.ini present only repair is
        ' possible, without it only update.
        btnUpdate.Enabled = Not templateIni.Exists

        If System.IO.File.Exists(Path.Combine(m_DestDir.FullName, "TelroZoAssembly.exe")) Then
            ' The previous copy is removed because FileInfo.CopyTo without overwrite throws when
            ' the target already exists.
            System.IO.File.Delete(Path.Combine(m_DestDir.FullName, "TelroZoAssembly.exe"))
        End If
        Dim sourceFile As New FileInfo(Path.Combine(m_DestDir.FullName, "TelroZo.exe"))
        If sourceFile.Exists Then
            ' The version is read from a copy rather than from the installed executable, since an
            ' assembly loaded with LoadFrom stays in use by this process and the real file must
            ' remain replaceable by the update.
            sourceFile.CopyTo(Path.Combine(m_DestDir.FullName, "TelroZoAssembly.exe"))

            Dim localAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(Path.Combine(m_DestDir.FullName, "TelroZoAssembly.exe"))

            labVersion.Text = localAssembly.GetName().Version.ToString()


        Else
            labVersion.Text = "N/A"
        End If
    End Sub

    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        If Not m_UpdateDone Then
            AddStatusText("Update canceled!")
        End If
        ' All buttons are disabled first so no other handler can start while the window closes.
        btnUpdate.Enabled = False
        btnExit.Enabled = False
        cmdRepairConfig.Enabled = False
        Me.Close()
        ' restart the splashscreen without update check
        If (m_SplashScreenPath <> "") Then
            Dim splashScreenProcess As New Process
            splashScreenProcess.StartInfo = New ProcessStartInfo
            splashScreenProcess.StartInfo.FileName = m_SplashScreenPath
            splashScreenProcess.StartInfo.Arguments = "-SkipUpdate"
            splashScreenProcess.Start()
        End If
    End Sub

    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        btnExit.Enabled = False
        btnUpdate.Enabled = False

        Dim fPath As String = ""
        ' Returns 0 when no process has that file name; fPath is only kept when a match was found
        ' and killed.
        Dim myPID As Integer = FindProcessPID("SplashScreen.exe", fPath)
        If (myPID > 0) Then
            Dim SplashScreen = Process.GetProcessById(myPID)
            Try
                ' A failed kill is logged and the update continues, with m_SplashScreenPath left
                ' empty so exit will not relaunch anything.
                SplashScreen.Kill()
                m_SplashScreenPath = fPath
                AddStatusText("Splashscreen closed")
            Catch ex As Exception
                AddStatusText(ex.Message)
            End Try
        End If
        Dim sourceFile As FileInfo = Nothing

        'update main application
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "TelroZo.exe"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
        Else
            AddStatusText("No update of TelroZo.exe available")
        End If

        ' Update Service
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "Service.exe"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
        Else
            AddStatusText("No update of Service.exe available")
        End If

        Dim oFInfo As FileInfo

        ' update all dll
        For Each oFInfo In New DirectoryInfo(m_SourceDir.FullName).GetFiles().Where(Function(f) f.Extension.ToUpper() = ".DLL")
            sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, oFInfo.Name))
            CopyFile(sourceFile, m_DestDir)
        Next
        'update language file
        sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "LanguageTexts.txt"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System")))
        Else
            AddStatusText("No update of LanguageTexts.txt available")
        End If

        ' The presence of this marker file is itself the signal; it is copied to the installation
        ' root unchanged.
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "DoMasterClear.txt"))
        If sourceFile.Exists Then
            AddStatusText("DELTA-T Update --> Masterclear after restart!")
            CopyFile(sourceFile, m_DestDir)
        End If

        sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "FactoryDefaultTool.FTF"))
        If (sourceFile.Exists) Then
            AddStatusText("DELTA-T Update!")
            CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System\MasterClear")))
        End If
        sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "TelroZo.ini"))
        If (sourceFile.Exists) Then
            AddStatusText("Defect TelroZo.ini replaced!")
            CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System")))
        End If
        sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "Tools"), "TelroZo.FTF"))
        If (sourceFile.Exists) Then
            AddStatusText("Defect TelroZo.FTF replaced!")
            CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "Tools")))
        End If

        sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "AdvancedSettings.ini"))
        If (sourceFile.Exists) Then
            AddStatusText("AdvancedSettings.ini copied!")
            CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System")))
        End If

        ' copy help images
        Dim HelpDir As String = Path.Combine(m_SourceDir.FullName, "System\Help")
        ' The help subfolder is only read when it exists, and only .jpg files are copied.
        If (Directory.Exists(HelpDir)) Then
            For Each HelpImage As FileInfo In New DirectoryInfo(HelpDir).GetFiles("*.jpg")
                sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System\Help"), HelpImage.Name))
                CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System\Help")))
            Next
        End If


        ' copy language flag files
        Dim LanguageDir As String = Path.Combine(m_SourceDir.FullName, "System\Flags")
        If (Directory.Exists(LanguageDir)) Then
            For Each LanguageFlag As FileInfo In New DirectoryInfo(LanguageDir).GetFiles("*.*")
                sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System\Flags"), LanguageFlag.Name))
                CopyFile(sourceFile, New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System\Flags")))
            Next
        End If

        ' Update diagnostic log files
        Dim oDir As New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System\Diagnostic"))
        If Not (oDir.Exists) Then
            oDir.Create()
            AddStatusText("Create diagnostic sub directory")
        End If
        Dim DiagnosticDir As String = Path.Combine(m_SourceDir.FullName, "System\Diagnostic")
        If (Directory.Exists(DiagnosticDir)) Then
            For Each DiagnosticLog As FileInfo In New DirectoryInfo(DiagnosticDir).GetFiles("*.*")
                sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System\Diagnostic"), DiagnosticLog.Name))
                CopyFile(sourceFile, oDir)
            Next
        End If

        ' Update NVS log files
        Dim NVSDir As New DirectoryInfo(Path.Combine(m_DestDir.FullName, "System\NVS"))
        If Not (NVSDir.Exists) Then
            NVSDir.Create()
            AddStatusText("Create NVS sub directory")
        End If
        Dim NVSPath As String = Path.Combine(m_SourceDir.FullName, "System\NVS")
        If (Directory.Exists(NVSPath)) Then
            For Each NVSLog As FileInfo In New DirectoryInfo(NVSPath).GetFiles("*.*")
                sourceFile = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System\NVS"), NVSLog.Name))
                CopyFile(sourceFile, NVSDir)
            Next
        End If

        'update vncserver
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "WinVNC.exe"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
            AddStatusText("WinVNC Server updated!")
        End If
        'update vncserver settings
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "MobileVNC.INI"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
            AddStatusText("WinVNC Settings updated")
        End If

        'update Slavemode
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "SlaveMode.exe"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
            AddStatusText("MasterSlave updated")
        End If

        'update splashscreen
        sourceFile = New FileInfo(Path.Combine(m_SourceDir.FullName, "SplashScreen.exe"))
        If sourceFile.Exists Then
            CopyFile(sourceFile, m_DestDir)
            AddStatusText("SplashScreen updated")
        End If
        'update tr4 firmware if necessary
        UpdateTR4Firmware()
        'update OPCUA server
        If File.Exists(Path.Combine(m_SourceDir.FullName, "OPCUAUpdate.zip")) Then
            AddStatusText("Waiting for OPCUA Server connection")
            Dim myOPCUpdater As OPCUAUpdater = New OPCUAUpdater
            ' The updater dialog is shown modally, and only when this check returns True;
            ' otherwise nothing is logged for the OPCUA step.
            If (myOPCUpdater.CheckForPicoCore()) Then
                Dim myOPCUpdaterForm As frmOPCUpdater = New frmOPCUpdater(myOPCUpdater)
                myOPCUpdaterForm.ShowDialog()
            End If
        Else
            AddStatusText("No OPCUA update")
        End If


        ' Reached whether or not individual copies failed, because CopyFile logs errors instead of
        ' throwing.
        AddStatusText("Update done")
        m_UpdateDone = True
        btnExit.Enabled = True
    End Sub

    ''' <summary>
    ''' Copies one file into the given folder under the same name, first deleting any existing
    ''' target and then copying with overwrite. Both steps catch their own exceptions. When the full
    ''' destination path contains "OEM" in any letter case, for example "\Oem\Logo.bmp", the failure
    ''' is logged as a short "OEM:" note instead of the full exception text.
    ''' </summary>
    Private Sub CopyFile(ByVal SourceFile As FileInfo, ByVal DestinationDir As DirectoryInfo)
        Dim DestinationFile As String = New FileInfo(Path.Combine(DestinationDir.FullName, SourceFile.Name)).FullName
        Dim statustext As String = "Copy {0} to {1} ..."
        statustext = String.Format(statustext, SourceFile.Name, DestinationFile)
        AddStatusText(statustext)
        Try
            ' A failed delete falls through to the copy attempt, whose overwrite flag may still
            ' replace the file.
            If File.Exists(DestinationFile) Then
                File.Delete(DestinationFile)
            End If
        Catch ex As Exception
            If (DestinationFile.ToUpper().IndexOf("OEM") >= 0) Then
                AddStatusText("OEM: " & SourceFile.Name & " already  in use (no delete)")
            Else
                AddStatusText("Error deleting destination file")
                AddStatusText(ex.ToString())
            End If
        End Try
        Try
            SourceFile.CopyTo(DestinationFile, True)
        Catch ex As Exception
            If (DestinationFile.ToUpper().IndexOf("OEM") >= 0) Then
                AddStatusText("OEM: " & SourceFile.Name & " already  exists (no copy)")
            Else
                AddStatusText("Error copy file")
                AddStatusText(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub AddStatusText(ByVal StatusText As String)
        With Me.lstStatus
            .Items.Add(StatusText)
            ' Selecting the last item scrolls the list so the newest status line stays visible.
            .SelectedIndex = .Items.Count - 1
        End With
    End Sub

    ''' <summary>
    ''' Starts TR4Updater.exe with the quoted path of TR4.HEX when both files are in the update
    ''' folder. It then polls every 250 ms until that process exits. When only one of the two files
    ''' is present, it logs which one is missing. When neither is present, it does nothing.
    ''' </summary>
    Private Sub UpdateTR4Firmware()
        Dim TR4HEX As String = Path.Combine(m_SourceDir.FullName, "TR4.HEX")
        Dim TR4Updater As String = Path.Combine(m_SourceDir.FullName, "TR4Updater.exe")
        If File.Exists(TR4HEX) And File.Exists(TR4Updater) Then
            AddStatusText("TR4 update File found... starting TR4 update...")
            Dim myTR4UpdateProcess As New Process
            With myTR4UpdateProcess
                ' The hex path is wrapped in quotes so a folder name with spaces reaches the
                ' updater as one argument.
                .StartInfo = New ProcessStartInfo(TR4Updater, """" & TR4HEX & """")
                .Start()
            End With
            While Not myTR4UpdateProcess.HasExited
                System.Threading.Thread.Sleep(250)
            End While
            AddStatusText("TR4 update finished.")
        ElseIf File.Exists(TR4HEX) And Not File.Exists(TR4Updater) Then
            AddStatusText("TR4 update file found but no updater application")
        ElseIf Not File.Exists(TR4HEX) And File.Exists(TR4Updater) Then
            AddStatusText("TR4 updater application found but not TR4 update file")
        End If
    End Sub

    ''' <summary>
    ''' Field order and types follow the native process entry record, which is filled by
    ''' Process32First and Process32Next; reordering fields would corrupt the marshalled data.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure PROCESSENTRY
        Public dwSize As UInteger
        Public cntUsage As UInteger
        Public th32ProcessID As UInteger
        Public th32DefaultHeapID As UInteger
        Public th32ModuleID As UInteger
        Public cntThreads As UInteger
        Public th32ParentProcessID As UInteger
        Public pcPriClassBase As Integer
        Public dwFlags As UInteger
        ''' <summary>
        ''' The executable name is marshalled inline as a fixed buffer of MAX_PATH characters, not
        ''' as a pointer.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szExeFile As String
        Public th32MemoryBase As UInteger
        Public th32AccessKey As UInteger
    End Structure

    ''' <summary>
    ''' These native entry points come from toolhelp.dll and coredll.dll, and are used only by
    ''' FindProcessPID to enumerate running processes.
    ''' </summary>
    <DllImport("toolhelp.dll", EntryPoint:="CreateToolhelp32Snapshot", SetLastError:=True)>
    Private Shared Function CreateToolhelp32Snapshot(ByVal flags As UInteger, ByVal processID As UInteger) As IntPtr
    End Function
    <DllImport("toolhelp.dll", EntryPoint:="Process32First")>
    Private Shared Function Process32First(ByVal snapshot As IntPtr, ByRef processEntry As PROCESSENTRY) As Integer
    End Function
    <DllImport("coredll.dll", EntryPoint:="GetModuleFileName", SetLastError:=True)>
    Private Shared Function GetModuleFileName(ByVal hModule As IntPtr, ByVal lpFilename As StringBuilder, ByVal nSize As Integer) As Integer
    End Function
    <DllImport("toolhelp.dll", EntryPoint:="Process32Next")>
    Private Shared Function Process32Next(ByVal snapshot As IntPtr, ByRef processEntry As PROCESSENTRY) As Integer
    End Function
    <DllImport("toolhelp.dll", EntryPoint:="CloseToolhelp32Snapshot")>
    Private Shared Function CloseToolhelp32Snapshot(ByVal snapshot As IntPtr) As Integer
    End Function
    Private Const MAX_PATH As Integer = 260
    Private Const TH32CS_SNAPPROCESS As Integer = 2
    Private Const TH32CS_SNAPNOHEAPS As Integer = &H40000000
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const PROCESS_TERMINATE As Integer = 1

    ''' <summary>
    ''' Walks a process snapshot and, for each entry, asks GetModuleFileName for a path using the
    ''' process ID as the handle. It compares only the lowercased file name part with FileName and
    ''' returns on the first match. If the list ends without a match, it returns IntPtr.Zero, and
    ''' fPath then holds whatever the last lookup produced.
    ''' </summary>
    Public Shared Function FindProcessPID(FileName As String, ByRef fPath As String) As IntPtr
        FileName = FileName.ToLower()
        Dim hSnapshot As IntPtr = CreateToolhelp32Snapshot(TH32CS_SNAPPROCESS Or TH32CS_SNAPNOHEAPS, 0)
        ' Throws a Win32Exception with the native error code when no snapshot could be taken.
        If CInt(hSnapshot) = INVALID_HANDLE_VALUE Then Throw New Win32Exception(Marshal.GetLastWin32Error(), "CreateToolhelp32Snapshot failed.")
        Try
            Dim procEntry As New PROCESSENTRY()
            ' dwSize must hold the marshalled size of the structure before the first
            ' Process32First call.
            procEntry.dwSize = CUInt(Marshal.SizeOf(procEntry))
            Dim pathBuffer As New StringBuilder(1024)
            Dim result As Integer = Process32First(hSnapshot, procEntry)
            ' The enumeration functions return 1 while an entry was filled, so any other value
            ' ends the loop.
            While result = 1
                Dim hProcess As New IntPtr(CInt(procEntry.th32ProcessID))
                GetModuleFileName(hProcess, pathBuffer, pathBuffer.Capacity)
                fPath = pathBuffer.ToString()
                Dim fileName2 As String = Path.GetFileName(pathBuffer.ToString()).ToLower()
                If fileName2 = FileName.ToLower() Then Return hProcess
                result = Process32Next(hSnapshot, procEntry)
            End While
        Finally
            ' Runs on every exit path, including the early return of a match, so the snapshot
            ' handle is always closed.
            CloseToolhelp32Snapshot(hSnapshot)
        End Try
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Replaces TelroZo.ini in the install folder with Template.ini from the update folder,
    ''' filling in the serial number and zone count read at load. For example, with serial "1234"
    ''' and 4 zones, SerialNumber="xxxx" becomes SerialNumber="1234" and DeviceZoneCount="xxxx"
    ''' becomes DeviceZoneCount="4". Without InitDone.txt, an empty serial and a zone count of 0 are
    ''' written.
    ''' </summary>
    Private Sub cmdRepairConfig_Click(sender As Object, e As System.EventArgs) Handles cmdRepairConfig.Click
        ' Exit stays enabled, so the user can still leave after a repair.
        btnUpdate.Enabled = False
        cmdRepairConfig.Enabled = False
        ' delete current configuration
        Dim oFile As FileInfo = New FileInfo(Path.Combine(Path.Combine(m_DestDir.FullName, "System"), "TelroZo.ini"))
        If (oFile.Exists) Then
            oFile.Delete()
            AddStatusText("Config deleted")
        End If
        oFile = Nothing

        Dim TemplateFile As FileInfo = New FileInfo(Path.Combine(Path.Combine(m_SourceDir.FullName, "System"), "Template.ini"))
        Dim myContent As String = ""
        ' Template.ini was only checked at load; if it has been removed since then, OpenText
        ' throws here after the old configuration has already been deleted.
        Dim myStream As StreamReader = TemplateFile.OpenText()
        myContent = myStream.ReadToEnd()
        myStream.Close()
        AddStatusText("Template read out")
        myStream = Nothing
        myContent = myContent.Replace("SerialNumber=""xxxx""", "SerialNumber=""" & m_Init_SN & """")
        myContent = myContent.Replace("DeviceZoneCount=""xxxx""", "DeviceZoneCount=""" & m_Init_ZoneCount.ToString() & """")

        Dim myFile As FileInfo = New FileInfo(Path.Combine(Path.Combine(m_DestDir.FullName, "System"), "TelroZo.ini"))
        ' CreateText creates the file or overwrites it, and WriteLine adds one trailing line break
        ' after the template content.
        Dim myFileStream As StreamWriter = myFile.CreateText()
        myFileStream.WriteLine(myContent)
        myFileStream.Close()
        myFileStream = Nothing
        myFile = Nothing
        AddStatusText("Standard configuration created!")
        AddStatusText("")
        AddStatusText("Please check the system settings!")
        AddStatusText("--> Mains connection (16A / 32A)")
        AddStatusText("--> Interface settings")
        MessageBox.Show("Please check the system settings!", "Standard configuration created (SN " & m_Init_SN & ")", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

    End Sub

    Private Sub Label3_ParentChanged(sender As System.Object, e As System.EventArgs) Handles Label3.ParentChanged

    End Sub
End Class
