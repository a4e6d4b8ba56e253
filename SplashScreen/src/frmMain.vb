Option Explicit On
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports System.Windows.Forms.Application
Imports System.Reflection

Public Class frmMain

    ''' <summary>
    ''' Folder of the running executable. Every helper program, InitDone.txt and the Update folder
    ''' are resolved against it.
    ''' </summary>
    Private m_WorkingDir As String = ""
    Private m_MainProgramStared As Boolean = False
    ''' <summary>
    ''' Both counters count one-second timer ticks and are never reset, so each wait happens only
    ''' once per run.
    ''' </summary>
    Private m_UpdateWaitCounter As Integer = 0
    Private m_PairingWaitCounter As Integer = 0
    ''' <summary>
    ''' Set as soon as any child program is started. After that, picSplashScreen_MouseDown ignores
    ''' the hidden service taps.
    ''' </summary>
    Private m_AppStartInProcess As Boolean = False
    Private m_RunningState As eRunningState
    Private m_UpdateProcess As Diagnostics.Process
    Private m_ServiceProcess As Diagnostics.Process

    Private m_InitDone As Boolean

    ''' <summary>
    ''' Filled in by btnSave. They are passed to the main program only when InitDone.txt is missing.
    ''' </summary>
    Private m_SerialNumber As String
    Private m_ZoneCount As String
    Private m_Service1Clicked As Boolean = False
    Private m_Service2Clicked As Boolean = False
    Private m_StartParing As Boolean = False
    Private m_SkipUpdate As Boolean = False
    Private m_OEMInfo As iOEM

    ''' <summary>
    ''' Win32 calls from coredll.dll, used to find and show or hide the Windows CE taskbar window.
    ''' </summary>
    Friend Declare Function FindWindowW Lib "coredll.dll" _
             (ByVal lpClassName As String, ByVal lpWindowName As IntPtr) _
             As IntPtr
    Friend Declare Function ShowWindow Lib "coredll.dll" _
            (ByVal hWnd As IntPtr, ByVal Command As UShort) As Integer
    ''' <summary>
    ''' Steps of the start-up sequence, advanced one step per timer tick. The states that wait for
    ''' user input are left by button handlers, not by the tick.
    ''' </summary>
    Private Enum eRunningState As Integer
        ''' <summary>
        ''' &amp;HFFFFFFFF is -1 as an Integer.
        ''' </summary>
        SplashScreenStarted = &HFFFFFFFF
        CheckForMasterKey = 0
        WaitForServiceStart = 1
        ServiceInProcess = 2
        CheckForDeviceInit = 3
        DeviceInitInProcess = 4
        CheckForUpdate = 5
        WaitforUpdateStart = 6
        DeviceUpdateInProcess = 7
        WaitForPairing = 8
        AppStartInProcess = 9
        AppStarted = 10

    End Enum

    Private Sub New(ByVal args As String())
        InitializeComponent()
        Dim arg As String
        ' Option matching ignores case, so "-SKIPUPDATE" and "-skipupdate" both skip the USB
        ' update check.
        For Each arg In args
            Select Case arg.ToUpper
                Case "-skipupdate".ToUpper
                    m_SkipUpdate = True
            End Select
        Next
    End Sub

    ' Sub Main
    Public Shared Sub Main(ByVal args As String())
        Run(New frmMain(args))
    End Sub 'Main


    ''' <summary>
    ''' Looks up the window by class "HHTaskBar". Passes 0 to ShowWindow to hide it and 1 to show
    ''' it.
    ''' </summary>
    Private Sub HideTaskbar(ByVal HideBar As Boolean)

        Dim hWnd As IntPtr
        hWnd = FindWindowW("HHTaskBar", Nothing)
        ShowWindow(hWnd, CUShort(IIf(HideBar, 0, 1)))
    End Sub 'HideTaskbar

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim MyAssembly As Assembly
        Try

        Catch ex As Exception

        End Try

        m_WorkingDir = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location)

        ' OEM.DLL must sit next to the executable. Its Sellator.OEM type supplies the logo, the
        ' update folder and file names, and the application name used in later steps.
        MyAssembly = Assembly.LoadFrom(System.IO.Path.Combine(m_WorkingDir, "OEM.DLL"))
        m_OEMInfo = CType(MyAssembly.CreateInstance("Sellator.OEM"), iOEM)

        Me.picSplashScreen.Image = m_OEMInfo.SplashScreenLOGO

        System.Windows.Forms.Cursor.Hide()
        Me.WindowState = FormWindowState.Maximized
        HideTaskbar(True)
        m_RunningState = eRunningState.SplashScreenStarted

        ' The one-second tick drives the whole state machine, starting from SplashScreenStarted.
        With Me.TimerRunningState
            .Interval = 1000
            .Enabled = True
        End With

    End Sub

    Private Sub TimerRunningState_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerRunningState.Tick
        ' The timer is stopped during the tick so that slow steps, such as unzipping or waiting on
        ' a message box, cannot start another tick. It is restarted at the end, except in
        ' AppStarted, which returns early and so ends the sequence.
        TimerRunningState.Enabled = False

        Select Case m_RunningState
            Case eRunningState.SplashScreenStarted
                m_RunningState = eRunningState.CheckForMasterKey
            Case eRunningState.CheckForMasterKey
                ' A valid master key leads to the service panel. The state then waits in
                ' WaitForServiceStart until btnStartService is clicked.
                If isMasterKeyAvailable() Then
                    Me.panService.Visible = True
                    HideTaskbar(False)
                    m_RunningState = eRunningState.WaitForServiceStart
                Else
                    m_RunningState = eRunningState.CheckForDeviceInit
                End If

            ' Nothing to do here: btnStartService_Click moves the state on.
            Case eRunningState.WaitForServiceStart

            Case eRunningState.ServiceInProcess
                ' Polled once a second until Service.exe exits. Device-init checking then
                ' continues.
                If m_ServiceProcess.HasExited Then
                    m_RunningState = eRunningState.CheckForDeviceInit
                End If

            Case eRunningState.CheckForDeviceInit
                ' A missing InitDone.txt shows the init panel. DeviceInitInProcess has no Case, so
                ' the timer just keeps ticking until btnSave moves the state on.
                Dim fInfo As New IO.FileInfo(IO.Path.Combine(m_WorkingDir, "InitDone.txt"))
                m_InitDone = fInfo.Exists
                If Not m_InitDone Then
                    Me.panDeviceInit.Visible = True
                    HideTaskbar(False)
                    m_RunningState = eRunningState.DeviceInitInProcess
                Else
                    m_RunningState = eRunningState.CheckForUpdate
                End If

            Case eRunningState.CheckForUpdate
                If Not m_SkipUpdate Then
                    If isUSBDriveAvailable() Then
                        Dim sUpdateDir As String = Path.Combine(GetUSBDirName(), m_OEMInfo.UpdateDirectoryName)
                        If File.Exists(Path.Combine(sUpdateDir, m_OEMInfo.UpdateFileName)) Then
                            Try
                                ' Any old Update folder is removed first. A failure to delete it
                                ' is shown, and extraction then goes on into the existing folder.
                                If IO.Directory.Exists(System.IO.Path.Combine(m_WorkingDir, "Update")) Then
                                    System.IO.Directory.Delete(System.IO.Path.Combine(m_WorkingDir, "Update"), True)
                                End If
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try
                            Dim dirTarget As New DirectoryInfo(Path.Combine(m_WorkingDir, "Update"))
                            If Not dirTarget.Exists Then
                                dirTarget.Create()
                            End If

                            Dim uz As ZipFile = Nothing
                            Try
                            uz = New ZipFile(Path.Combine(sUpdateDir, m_OEMInfo.UpdateFileName))

                            For Each ze As ZipEntry In uz
                                ' Entries with rooted paths or ".." segments are skipped, so
                                ' nothing is written outside the Update folder.
                                If Not IsEntryInsideTarget(ze.Name) Then
                                    Continue For
                                End If
                                If ze.IsDirectory Then
                                    Dim fldNew As New DirectoryInfo(Path.Combine(dirTarget.FullName, ze.Name))
                                    If Not fldNew.Exists Then
                                        fldNew.Create()
                                    End If
                                End If
                                If ze.IsFile Then
                                    If File.Exists(Path.Combine(dirTarget.FullName, ze.Name)) Then
                                        File.Delete(Path.Combine(dirTarget.FullName, ze.Name))
                                    End If

                                    ' Parent folders are created even when the archive has no
                                    ' directory entries for them.
                                    Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dirTarget.FullName, ze.Name)))
                                    Dim inputStream As Stream = uz.GetInputStream(ze)
                                    Dim outputStream As FileStream = Nothing
                                    Try
                                        outputStream = New FileStream(Path.Combine(dirTarget.FullName, ze.Name), FileMode.Create, FileAccess.Write)

                                        ' The buffer is sized from the entry's declared size. If
                                        ' the stream ends early, the loop stops and only the bytes
                                        ' actually read are written.
                                        Dim data(CInt(ze.Size) - 1) As Byte
                                        Dim offset As Integer = 0
                                        Dim count As Integer
                                        Do While offset < data.Length
                                            count = inputStream.Read(data, offset, data.Length - offset)
                                            If count <= 0 Then Exit Do
                                            offset += count
                                        Loop
                                        outputStream.Write(data, 0, offset)
                                    Finally
                                        inputStream.Close()
                                        If outputStream IsNot Nothing Then
                                            outputStream.Close()
                                        End If
                                    End Try
                                End If
                            Next

                            ' After a successful extraction, the update panel waits for
                            ' btnDoUpdate. An exception skips the update and goes to pairing.
                            Me.panUpdate.Visible = True
                            m_RunningState = eRunningState.WaitforUpdateStart
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                                m_RunningState = eRunningState.WaitForPairing
                            Finally
                                If uz IsNot Nothing Then
                                    uz.Close()
                                End If
                            End Try
                        Else
                            m_RunningState = eRunningState.WaitForPairing
                        End If
                    Else
                        m_RunningState = eRunningState.WaitForPairing
                    End If
                Else
                    m_RunningState = eRunningState.WaitForPairing
                End If

            Case eRunningState.WaitforUpdateStart
                m_UpdateWaitCounter += 1
                ' If btnDoUpdate is not clicked within six ticks (more than 5), the update is
                ' skipped and pairing follows.
                If m_UpdateWaitCounter > 5 Then
                    m_RunningState = eRunningState.WaitForPairing
                    Me.panUpdate.Visible = False
                End If
            Case eRunningState.DeviceUpdateInProcess
                ' The pairing panel is shown while Updater.exe runs. Once it exits, the normal
                ' pairing wait follows.
                Me.panPairing.Visible = True
                If m_UpdateProcess.HasExited Then
                    m_RunningState = eRunningState.WaitForPairing
                End If
            Case eRunningState.WaitForPairing
                ' The pairing panel stays up for six ticks. A click on btnPairing in that time
                ' starts SlaveMode instead and ends the sequence.
                Me.panPairing.Visible = True
                m_PairingWaitCounter += 1
                If m_PairingWaitCounter > 5 Then
                    m_RunningState = eRunningState.AppStartInProcess
                End If

            Case eRunningState.AppStartInProcess
                Me.panPairing.Visible = False
                Dim pApp As New Diagnostics.Process
                Try
                    Dim vInfo As New IO.FileInfo(Path.Combine(m_WorkingDir, "winvnc.exe"))
                    ' VNC starts without a prompt only when the USB key file is valid. Otherwise
                    ' the user is asked, as on a demo device.
                    If vInfo.Exists Then
                        If isVNCKeyAvailable() Then
                            Dim p As New Diagnostics.Process
                            p.StartInfo = New ProcessStartInfo(System.IO.Path.Combine(m_WorkingDir, "winvnc.exe"), "")
                            p.Start()
                        Else
                            If MessageBox.Show("Start VNC Server?", Me.m_OEMInfo.ApplicationName + " DEMO Device", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                Dim p As New Diagnostics.Process
                                p.StartInfo = New ProcessStartInfo(System.IO.Path.Combine(m_WorkingDir, "winvnc.exe"), "")
                                p.Start()
                            End If
                        End If
                    End If

                    m_AppStartInProcess = True

                    ' After a device init, the main program gets "serial zones" as its arguments,
                    ' for example "12345 8". It gets no arguments when InitDone.txt exists.
                    pApp.StartInfo = New ProcessStartInfo(System.IO.Path.Combine(m_WorkingDir, "TelroZo.exe"), CStr(IIf(m_InitDone = True, "", m_SerialNumber + " " + m_ZoneCount)))
                    pApp.Start()
                    m_RunningState = eRunningState.AppStarted
                Catch ex As Exception
                    ' The state stays AppStartInProcess, so the next tick repeats this whole step,
                    ' including the VNC start or prompt.
                    MessageBox.Show("Err=" + ex.ToString + vbCrLf + "StartDir=" + m_WorkingDir, "Error starting telroZo GUI")
                End Try

            Case eRunningState.AppStarted
                Return
        End Select
        TimerRunningState.Enabled = True
    End Sub

    Private Sub TextBoxGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZoneCount.GotFocus, txtSerialNumber.GotFocus
        ' Shows the on-screen keyboard while either init text box has focus.
        Me.InputPanelDeviceInit.Enabled = True
    End Sub

    Private Sub TextBoxLostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNumber.LostFocus, txtZoneCount.LostFocus
        Me.InputPanelDeviceInit.Enabled = False
    End Sub

    Private Sub TextBoxTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNumber.TextChanged, txtZoneCount.TextChanged
        ' Save is enabled only for a non-empty serial number and a zone count that is a multiple
        ' of 4 from 4 to 96. For example, 8 enables it, while 10 or 100 disable it.
        If Me.txtSerialNumber.Text <> "" And IsNumeric(Me.txtZoneCount.Text) Then
            Dim Value As Integer = CInt(Me.txtZoneCount.Text)
            If Value >= 4 And Value <= 96 And (Value Mod 4) = 0 Then
                Me.btnSave.Enabled = True
            Else
                Me.btnSave.Enabled = False
            End If
        Else
            Me.btnSave.Enabled = False
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click


        m_SerialNumber = Me.txtSerialNumber.Text
        m_ZoneCount = Me.txtZoneCount.Text
        Me.panDeviceInit.Visible = False
        ' Jumps straight to starting the main program, skipping the update check and the pairing
        ' wait. Because m_InitDone is False, the serial number and zone count are passed along.
        m_RunningState = eRunningState.AppStartInProcess
    End Sub

    Private Sub picSplashScreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSplashScreen.MouseDown

        ' Once any child program has started, the hidden service corners do nothing.
        If m_AppStartInProcess Then
        Else
            ' The check uses inclusive bounds, with tap positions on the picture compared against
            ' each hidden panel's location and size. The two flags are never cleared, so the
            ' corners can be tapped in any order and on separate taps.
            If e.X >= Me.panSellatorService1.Location.X And e.X <= Me.panSellatorService1.Location.X + Me.panSellatorService1.Width Then
                If e.Y >= Me.panSellatorService1.Location.Y And e.Y <= Me.panSellatorService1.Location.Y + Me.panSellatorService1.Height Then
                    m_Service1Clicked = True
                End If
            End If

            If e.X >= Me.panSellatorService2.Location.X And e.X <= Me.panSellatorService2.Location.X + Me.panSellatorService2.Width Then
                If e.Y >= Me.panSellatorService2.Location.Y And e.Y <= Me.panSellatorService2.Location.Y + Me.panSellatorService2.Height Then
                    m_Service2Clicked = True
                End If
            End If

            ' With both corners tapped, the sequence stops, the taskbar and cursor return,
            ' Explorer is started and the splash form closes.
            If m_Service1Clicked And m_Service2Clicked Then
                Me.TimerRunningState.Enabled = False
                HideTaskbar(False)
                System.Windows.Forms.Cursor.Show()
                Try
                    Dim p As New Diagnostics.Process
                    p.StartInfo = New ProcessStartInfo("explorer.exe", "")
                    p.Start()
                Catch ex As Exception
                    MessageBox.Show("Error starting Explorer!")
                End Try

                Me.Close()
            End If


        End If
    End Sub

    Private Sub btnDoUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDoUpdate.Click

        m_UpdateProcess = New Diagnostics.Process
        With Me.m_UpdateProcess
            Try
                m_AppStartInProcess = True
                Dim dirsource As New DirectoryInfo(System.IO.Path.Combine(m_WorkingDir, "Update"))
                ' Runs Updater.exe from the freshly extracted Update folder. If it fails to start,
                ' the update and pairing are skipped and the main program is started.
                .StartInfo = New ProcessStartInfo(System.IO.Path.Combine(dirsource.FullName, "Updater.exe"), "")
                .Start()
                Me.panUpdate.Visible = False
                m_RunningState = eRunningState.DeviceUpdateInProcess
            Catch ex As Exception
                MessageBox.Show("Err=" + ex.ToString + vbCrLf + "StartDir=" + m_WorkingDir, "Error starting Updater GUI")
                m_RunningState = eRunningState.AppStartInProcess
            End Try

        End With

    End Sub

    Private Function isUSBDriveAvailable() As Boolean
        Return Not (GetUSBDirName() = "")
    End Function

    ''' <summary>
    ''' Rejects empty names, rooted paths and any ".." segment split on either slash. For example,
    ''' "bin/app.exe" passes, but "bin/../x" and "\x" fail.
    ''' </summary>
    Private Function IsEntryInsideTarget(ByVal entryName As String) As Boolean
        If entryName Is Nothing OrElse entryName.Length = 0 Then
            Return False
        End If
        If Path.IsPathRooted(entryName) Then
            Return False
        End If
        For Each part As String In entryName.Split(New Char() {"/"c, "\"c})
            If part = ".." Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the full path of the first root folder whose first ten characters, upper-cased,
    ''' equal "/HARD DISK". Returns "" when there is none.
    ''' </summary>
    Private Function GetUSBDirName() As String
        Dim rootdir As New DirectoryInfo("\")
        Dim usbdir As String = ""
        Dim scDirName As String = ""
        For Each scDirInfo As DirectoryInfo In rootdir.GetDirectories
            If scDirInfo.FullName.Length >= 10 Then
                If scDirInfo.FullName.Substring(0, 10).ToUpper = "/HARD DISK" Then
                    usbdir = scDirInfo.FullName
                    Exit For
                End If
            End If

        Next

        Return usbdir
    End Function

    ''' <summary>
    ''' True only when Key\VNC.Key exists on the USB folder and its text begins with
    ''' "&lt;VNC_KEY&gt;". A file without that prefix falls through to the end and returns the
    ''' default False.
    ''' </summary>
    Private Function isVNCKeyAvailable() As Boolean
        Dim filename As String = ""
        If isUSBDriveAvailable() Then
            Dim vncfile As String = ""
            vncfile = Path.Combine(GetUSBDirName(), "Key\VNC.Key")
            If File.Exists(vncfile) Then
                filename = vncfile
            End If
        Else
            Return False
        End If


        If filename <> "" Then
            Dim vncsn As String = ""

            Dim objSW As StreamReader

            objSW = File.OpenText(filename)
            vncsn = objSW.ReadToEnd
            objSW.Close()
            objSW = Nothing

            If vncsn.IndexOf("<VNC_KEY>") = 0 Then
                Return True
            Else

            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same check as isVNCKeyAvailable, applied to Key/Master.Key with the prefix
    ''' "&lt;MASTER_KEY&gt;".
    ''' </summary>
    Private Function isMasterKeyAvailable() As Boolean
        Dim filename As String = ""
        If isUSBDriveAvailable() Then
            Dim vncfile As String = ""
            vncfile = Path.Combine(GetUSBDirName(), "Key/Master.Key")
            If File.Exists(vncfile) Then
                filename = vncfile
            End If
        Else
            Return False
        End If


        If filename <> "" Then
            Dim vncsn As String = ""

            Dim objSW As StreamReader

            objSW = File.OpenText(filename)
            vncsn = objSW.ReadToEnd
            objSW.Close()
            objSW = Nothing

            If vncsn.IndexOf("<MASTER_KEY>") = 0 Then
                Return True
            Else

            End If
        Else
            Return False
        End If
    End Function

    Private Sub btnStartService_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartService.Click

        m_ServiceProcess = New Diagnostics.Process
        With Me.m_ServiceProcess
            Try
                m_AppStartInProcess = True

                ' Runs Service.exe and hides the service panel. The tick then polls until it
                ' exits. If it fails to start, device-init checking continues.
                .StartInfo = New ProcessStartInfo(System.IO.Path.Combine(m_WorkingDir, "Service.exe"), "")
                .Start()
                Me.panService.Visible = False
                m_RunningState = eRunningState.ServiceInProcess

            Catch ex As Exception
                MessageBox.Show("Err=" + ex.ToString + vbCrLf + "StartDir=" + m_WorkingDir, "Error starting Service GUI")
                m_RunningState = eRunningState.CheckForDeviceInit
            End Try

        End With

    End Sub

    Private Sub panSellatorService1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles panSellatorService1.GotFocus
    End Sub

    Private Sub btnPairing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPairing.Click
        ' The button stays disabled, so SlaveMode can be started only once.
        m_StartParing = True
        btnPairing.Enabled = False
        Dim pApp As New Diagnostics.Process
        With pApp
            Try
                m_AppStartInProcess = True
                .StartInfo = New ProcessStartInfo(IO.Path.Combine(m_WorkingDir, "SlaveMode.exe"), "")
                .Start()
                ' AppStarted ends the timer loop, so the main program is not started after
                ' SlaveMode. If the start fails, the state is unchanged and the sequence goes on.
                m_RunningState = eRunningState.AppStarted
            Catch ex As Exception
                MessageBox.Show("Err=" + ex.ToString + vbCrLf + "StartDir=" + m_WorkingDir, "Error starting telroZo GUI")
            End Try
        End With
    End Sub


End Class
