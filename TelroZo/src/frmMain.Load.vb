' Prepares the main screen when the form loads. First it writes USB serial driver entries into the
' registry and asks ndcucfg to save them. Next it opens serial ports that feed
' RFIDDataReceivedHandler, then lays out the panels and docks the sub-views. It then connects the
' hardware, retrying if needed, and applies the advanced-settings overrides. Finally it wires
' every SellatorButton to HandleActions and starts the timers. The order matters: m_Hardware must
' be assigned before CANProcess and the NVS control receive it. SetDiagStopButton switches the
' diag/stop button between two states, and ChangeDisplayModeToHardwareDiag uses it when entering
' the mould-doctor view.
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Reflection

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Members"

#Region "Hardware"

    '---Hardware üverwachen

    ''' <summary>
    ''' Private .RFID Member for detecting Diag-Boost....
    ''' </summary>
    ''' <remarks></remarks>

#End Region

#Region "Programm Forms"
#End Region

#Region "Tool-Handling"
#End Region

#End Region

#Region "Methods"

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Every step up to the serial-port loop shares one Try with an empty Catch. If any
        ' registry write fails, for example because the returned key is Nothing or read-only, the
        ' remaining registry entries and all port opening are skipped without any message.
        Try
            ' Die Registy wird nur überschrieben, wenn dies möglich ist. Kann bei manchen Firmenversionen nicht schreiben.
            Dim sName As String = ""
            Dim rk As RegistryKey = Nothing

            '---------------------------------
            sName = "Drivers\USB\ClientDrivers\FTDI_DEVICE"
            ' Each key returned here is written to and then closed before rk is reused for the
            ' next path, so no handle stays open.
            rk = CreateAndGetRegKeyWritable(sName)
            rk.SetValue("DeviceArrayIndex", 6, RegistryValueKind.DWord)
            rk.SetValue("Version", "1.1.0.21", RegistryValueKind.String)
            rk.SetValue("DLL", IO.Path.Combine(clsMain.Base.ApplicationPath, "ftdi_ser.dll"), RegistryValueKind.String)
            rk.SetValue("PreFix", "COM", RegistryValueKind.String)
            rk.SetValue("InitialIndex", 6, RegistryValueKind.DWord)
            rk.SetValue("Index", 6, RegistryValueKind.DWord)

            rk.Close()
            '---------------------------------
            sName = "Drivers\USB\ClientDrivers\USBSER_CLASS"
            rk = CreateAndGetRegKeyWritable(sName)
            rk.SetValue("PreFix", "COM", RegistryValueKind.String)
            rk.SetValue("DLL", "USBSer.DLL", RegistryValueKind.String)
            rk.SetValue("DeviceArrayIndex", 1, RegistryValueKind.DWord)
            rk.SetValue("Index", 6, RegistryValueKind.DWord)
            rk.SetValue("IClass", "{CC5195AC-BA49-48a0-BE17-DF6D1B0173DD}", RegistryValueKind.String)
            rk.SetValue("RxBufferSize", 4000, RegistryValueKind.DWord)
            rk.Close()

            '---------------------------------
            sName = "Drivers\USB\LoadClients\"
            ' Each level of the path is requested in turn and closed at once, because no values
            ' are set on these intermediate keys. Only the leaf keys get values.
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------
            sName = "Drivers\USB\LoadClients\1027"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------

            sName = "Drivers\USB\LoadClients\1027\Default"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------

            sName = "Drivers\USB\LoadClients\1027\Default\255"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------
            sName = "Drivers\USB\LoadClients\1027\Default\255\FTDI_DEVICE"
            rk = CreateAndGetRegKeyWritable(sName)
            rk.SetValue("DLL", IO.Path.Combine(clsMain.Base.ApplicationPath, "ftdi_ser.dll"), RegistryValueKind.String)
            rk.SetValue("PreFix", "COM", RegistryValueKind.String)
            rk.Close()
            '---------------------------------

            sName = "Drivers\USB\LoadClients\"
            ' The same parent key is requested a second time here, so that the second branch
            ' follows the same level-by-level pattern as the first.
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------
            sName = "Drivers\USB\LoadClients\1027_24577"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------

            sName = "Drivers\USB\LoadClients\1027_24577\Default"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------

            sName = "Drivers\USB\LoadClients\1027_24577\Default\255"
            CreateAndGetRegKeyWritable(sName).Close()
            '---------------------------------
            sName = "Drivers\USB\LoadClients\1027_24577\Default\255\FTDI_DEVICE"
            rk = CreateAndGetRegKeyWritable(sName)
            rk.SetValue("DLL", IO.Path.Combine(clsMain.Base.ApplicationPath, "ftdi_ser.dll"), RegistryValueKind.String)
            rk.Close()

            Try
                ' Chr(34) puts quotes around the inner command, so the argument becomes -c "reg
                ' save". Process.Start does not wait for the tool to finish. A failure to launch
                ' only shows a message, and the inner Try lets startup go on to the ports.
                Process.Start("ndcucfg.exe", "-c " + Chr(34) + "reg save" + Chr(34))
            Catch ex As Exception
                clsMain.ShowMessagebox("Error saving protocol settings in registry", "Interface", MessageBoxButtons.OK)
            End Try


            '---------------------------------
            ' Open com-ports for barcode-reader (special Sellator Hardware for tool-identification in this department...)
            For Each sPort As String In System.IO.Ports.SerialPort.GetPortNames()
                ' Every port name reported by the system is opened unless a rule below excludes
                ' it.
                Dim bOpenPort As Boolean = True
                ' COM1 is always excluded. COM2 is excluded only when ProtocolSerial is below 5: a
                ' value of 3 skips COM2, while 5 opens it.
                If sPort.ToUpper = "COM1" Then bOpenPort = False
                If sPort.ToUpper = "COM2" And clsMain.Base.SystemSettings.ProtocolSerial < 5 Then bOpenPort = False ' ONly USB

                If bOpenPort Then
                    ' The loop variable is renamed here, so a reported COM3 is opened as COM6.
                    If sPort = "COM3" Then sPort = "COM6"
                    ' The array grows by one slot for each opened port. ReDim (0) creates the
                    ' first single element. Later, with Length 2, ReDim Preserve (2) gives three
                    ' elements, and the new port goes to index 2.
                    If m_RFIDPorts Is Nothing Then
                        ReDim m_RFIDPorts(0)
                    Else
                        ReDim Preserve m_RFIDPorts(m_RFIDPorts.Length)
                    End If
                    m_RFIDPorts(m_RFIDPorts.Length - 1) = New System.IO.Ports.SerialPort(sPort)
                    With m_RFIDPorts(m_RFIDPorts.Length - 1)
                        .BaudRate = 115200
                        .Parity = Parity.None
                        .DataBits = 8
                        .StopBits = StopBits.One
                        .ReadBufferSize = 50
                        ' A threshold of 1 raises DataReceived as soon as any byte arrives.
                        ' SerialPort raises that event on a thread other than the UI thread.
                        .ReceivedBytesThreshold = 1
                        ' Open runs before the handler is attached. If it throws, for example
                        ' because the port is busy, the outer Catch ends the loop. The unopened
                        ' port stays in the array, and any later ports are never opened.
                        .Open()
                    End With

                    AddHandler m_RFIDPorts(m_RFIDPorts.Length - 1).DataReceived, AddressOf RFIDDataReceivedHandler
                End If
            Next
        Catch ex As Exception

        End Try

        Cursor.Hide()

        ' Formulare vorladen...
        m_FormularBufferThread = New Threading.Thread(AddressOf ThreadBufferForms)
        ' The form-preloading thread runs in parallel with the rest of this Load method.
        m_FormularBufferThread.Start()

        '--------------------
        ' Define main window:
        Dim iBorder As Integer = 12
        Me.Location = New Point(0, 0)
        ' The form fills the whole screen area from clsMain.GlobalSize, and the panels below are
        ' positioned relative to it.
        Me.Size = clsMain.GlobalSize

        With panMain
            .Location = New Point(139, 48)
            ' With an 800x600 form, a 100-wide boost panel and a border of 12, panMain gets a
            ' width of 800-139-100-24 = 537 and a height of 600-48-12 = 540. The boost panel then
            ' sits at 800-100-12 = 688, leaving a 12-pixel gap after panMain's right edge at 676.
            .Size = New Size(Me.Width - panMain.Left - panBoostReduction.Width - (2 * iBorder), _
                             Me.Height - panMain.Top - iBorder)
        End With
        With panBoostReduction  ' Buttonpanel mit Power/Boost-Reduction
            .Left = Me.Width - .Width - iBorder
            .Top = panMain.Top
        End With

        With panRightDefault
            .Left = Me.Width - .Width - iBorder
            ' Top plus the height difference aligns this panel's bottom edge with panMain's bottom
            ' edge.
            .Top = panMain.Top + (panMain.Height - .Height)
        End With
        With panRightDiag
            ' panRightDiag takes exactly the same position as panRightDefault, so the two panels
            ' overlap.
            .Location = panRightDefault.Location
        End With

        With panCommonInfo
            ' Only the vertical position changes: the info panel's bottom edge lines up with
            ' panMain, and its Left stays as designed.
            .Top = panMain.Top + (panMain.Height - .Height)
        End With

        '---Unterform bereitstellen
        m_SellatorMouldDoctor = New SellatorMouldDoctor()
        m_SellatorGridMain = New SellatorGrid()
        m_SellatorBoxMain = New SellatorBox
        m_SellatorTempWriter = New SellatorTempWriter()
        m_SellatorDiagnose = New SellatorDiagnose()
        m_SellatorPictureView = New SellatorPictureView()
        m_SellatorDMS = New SellatorDMS()
        ' The m_SellatorNVSCtrl field holds a SellatorNVCCtrl instance. The names differ, but this
        ' is the control that later receives the hardware reference.
        m_SellatorNVSCtrl = New SellatorNVCCtrl()

        With m_SellatorNVSCtrl
            .Name = "SellatorNVSCtrl"
            .Location = New Point(0, 0)
        End With

        With m_SellatorMouldDoctor
            .Name = "SellatorMouldDoctor"
            .Location = New Point(0, 0)
        End With

        With m_SellatorGridMain
            .Name = "SellatorGridMain"
            .Location = New Point(0, 0)
        End With

        With m_SellatorBoxMain
            .Name = "SellatorBoxMain"
            .Location = New Point(0, 0)
        End With

        With m_SellatorTempWriter
            .Name = "SellatorWriterMain"
            .Location = New Point(0, 0)
        End With

        With m_SellatorDiagnose
            .Name = "SellatorDiagnose"
            .Location = New Point(0, 0)

        End With
        With m_SellatorPictureView
            .Name = "SellatorPictureView"
            .Location = New Point(0, 0)
        End With

        With m_SellatorDMS
            .Name = "SellatorDMS"
            .Location = New Point(0, 0)
        End With

        ' All eight views are added to the same panel at 0,0. After the Fill docking below they
        ' cover the same area, so they overlap.
        panMain.Controls.Add(m_SellatorMouldDoctor)
        panMain.Controls.Add(m_SellatorGridMain)
        panMain.Controls.Add(m_SellatorBoxMain)
        panMain.Controls.Add(m_SellatorTempWriter)
        panMain.Controls.Add(m_SellatorDiagnose)
        panMain.Controls.Add(m_SellatorPictureView)
        panMain.Controls.Add(m_SellatorNVSCtrl)
        panMain.Controls.Add(m_SellatorDMS)


        ' Einen Pannel Select:
        m_PannelSelect = New frmPannelSelect(panMain.Size)


        ' Docking happens after all views are added, so each one resizes to panMain's final size.
        m_SellatorGridMain.Dock = DockStyle.Fill
        m_SellatorBoxMain.Dock = DockStyle.Fill
        m_SellatorMouldDoctor.Dock = DockStyle.Fill
        '---------------
        m_SellatorTempWriter.Dock = DockStyle.Fill
        m_SellatorDiagnose.Dock = DockStyle.Fill
        m_SellatorPictureView.Dock = DockStyle.Fill
        m_SellatorNVSCtrl.Dock = DockStyle.Fill
        '----------
        m_SellatorDMS.Dock = DockStyle.Fill

        ' BZT is special....
        If Base.isBZTInstallation Then
            ' On BZT installations the power label is reused to show the inside temperature, with
            ' a placeholder value until data arrives.
            labPower.Tag = ""
            labPower.Text = "Innenr.Temp."
            labPowerValue.Text = "---"
        End If

        ' Translation runs after the labels above are set and after all sub-views are added to the
        ' form.
        clsMain.Base.Language.TranslateForm(Me)

        HandleLoginLogout(True)

        '---Anzeige der aktuellen Software-Version...

        Dim fi As Integer = Assembly.GetExecutingAssembly().GetName().Version.ToString().LastIndexOf(".")
        labSWVersion.Text = "SW: " & Assembly.GetExecutingAssembly().GetName().Version.ToString().Substring(0, fi)
        Base.VersionString = labSWVersion.Text
        SellatorBase.SoftwareVersion = labSWVersion.Text

        '---Hardwarekommunikation initialisieren
        For i As Integer = 1 To 5
            ' InitHardware is tried up to five times and the loop stops at the first success. The
            ' condition i > 4 is true only on the fifth pass, so the error message appears once,
            ' and only after all five attempts fail.
            If clsPlattformDependent.InitHardware(clsMain.Base.SystemSettings.DeviceZoneCount) Then
                Exit For
            End If
            If i > 4 Then clsMain.ShowMessagebox("Error connect hardware", "Error", MessageBoxButtons.OK)
        Next
        ' Assignment goes ahead even if every attempt failed, so later steps use whatever object
        ' clsPlattformDependent.Hardware returns.
        m_Hardware = clsPlattformDependent.Hardware
        clsMain.Base.ControllerType = m_Hardware.ControllerTyp
        clsMain.Base.Hardware = m_Hardware
        Base.Hardware.DMSCtrl = New DMSCtrl

        If Base.AdvancedSettings.IsDefinedSimulation Then
            clsPlattformDependent.Hardware.DMSCtrl.IsSimulation = clsMain.Base.AdvancedSettings.isSimulation
            m_SellatorNVSCtrl.IsSimulation = clsMain.Base.AdvancedSettings.isSimulation
        End If

        clsMain.Hardware = m_Hardware


        ' Check Advanced-Settings fpr Overwriting the max. sensor value:
        If Base.AdvancedSettings.isDefinedSensorMaxValueTypeJ Then clsPlattformDependent.Hardware.SetOverwriteMaxSensorTemp(Device.eSensorType.Typ_J, Base.AdvancedSettings.SensorMaxValueTypeJ)
        If Base.AdvancedSettings.isDefinedSensorMaxValueTypeK Then clsPlattformDependent.Hardware.SetOverwriteMaxSensorTemp(Device.eSensorType.Typ_K, Base.AdvancedSettings.SensorMaxValueTypeK)
        ' The J and K overrides above are applied first, so the maximum read here for the
        ' configured sensor type already includes them.
        clsMain.Base.SetMaxSensorTemp(clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType))

        ' if we have only down-right the default tool: base.tools.activetool.name=base.tools.DefaultToolname
        ' In this case, we may take the DeviceDefaultTool! (That should be the default medium tool)
        If Base.Tools.ActiveTool.Name.ToUpper = Base.Tools.DefaultToolName.ToUpper Then Base.Tools.ActiveTool = Base.Tools.DeviceDefaultTool
        ' The default-tool replacement runs before the server update, so the server update starts
        ' from the device default tool rather than the plain default tool.
        If base.SystemSettings.UseOnlyServerTools then
            Base.Tools.UpdateActiveToolFromServer
        End If

        ' Check for preset leak:
        If Base.AdvancedSettings.IsDefiniedLeakCurrent_MA Then clsPlattformDependent.Hardware.SetOverwriteLeakCurrent(clsMain.Base.AdvancedSettings.LeakCurrent_mA)

        If Base.AdvancedSettings.IsDefiniedExtraDebugButtons Then
            ' The debug button is shown only when the advanced setting is both defined and true.
            ' Otherwise it stays hidden.
            btnExtraDebug.Visible = Base.AdvancedSettings.ExtraDebugButtons
        Else
            btnExtraDebug.Visible = False
        End If


        '---CAN-Process Objekt
        '----------------------------------------------
        ' Basis-Konfiguration des Hardwareteils:
        m_SellatorNVSCtrl.SetHardwareReference(m_Hardware)
        '----------------------------------------------

        m_CanProcess = New CANProcess(m_Hardware, clsMain.Base.SystemSettings.DeviceZoneCount)

        '---Eigenschaftsvariablen für das Handling der Hauptform
        m_Tools = Base.Tools
        ' These fields take the references held by Base, so the form and Base work on the same
        ' tool and state objects.
        m_SystemState = Base.SystemState

        SellatorStatusbar.UpdateStatusBar()

        Try
        Catch ex As Exception
        End Try

        ' HandleToolSwitch runs after the status bar update and after m_Tools has been set.
        HandleToolSwitch()

        '---Buttons Click-Handler zuweisen
        For Each ctl As Control In Me.Controls
            ' Only direct children of the form and of the panels listed below are wired. A
            ' SellatorButton nested deeper inside another container gets no HandleActions handler.
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In panRightDefault.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In panBoostReduction.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In panRightDiag.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In panLeftDefault.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next
        For Each ctl As Control In panLeftDiag.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next
        For Each ctl As Control In panLeftTempWriter.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In panLeftNVS.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        For Each ctl As Control In PanelLeftDMS.Controls
            If TypeOf ctl Is SellatorButton Then
                AddHandler ctl.Click, AddressOf HandleActions
            End If
        Next

        '---Standardprotokoll aktivieren
        HandleActivProtocol()

        '---Standard Grafische-Oberfläche aktivieren
        HandleGUILayout(eDisplayMode.dmGrid)

        ' Test: 
        CheckForNVSIP()


        ' The system beat timer and the start-up timer are both enabled with a one-second
        ' interval. The power cut-off timer is only created here and is not started.
        m_TimerSystemBeat = New Timer()
        m_TimerSystemBeat.Interval = 1000
        m_TimerSystemBeat.Enabled = True

        m_StartUpTimer = New Timer()
        m_StartUpTimer.Interval = 1000
        m_StartUpTimer.Enabled = True

        m_PowerCutOffTimer = New Timer()

    End Sub

    ''' <summary>
    ''' Enabling shows "DIAG"/"Stop" with no click delay. Disabling shows the translated device
    ''' label and "OFF" with a ClickDelay of 3. The 3-second hint label is visible exactly in the
    ''' disabled state. The button itself is enabled in both cases.
    ''' </summary>
    Private Sub SetDiagStopButton(ByVal enable As Boolean)

        ' New: DIAG and Stop
        Label3SecOffDiag.Visible = Not enable

        btnDiagStop.Enabled = True
        If enable Then
            labDiagStop.Text = "DIAG"
            btnDiagStop.ClickDelay = 0
            btnDiagStop.Text = "Stop"
        Else
            labDiagStop.Text = Base.Language.GetText("labDevice", "Gerät")
            btnDiagStop.ClickDelay = 3
            btnDiagStop.Text = "OFF"
        End If
    End Sub


    ' ---------------------------------------------
    Private Sub ChangeDisplayModeToHardwareDiag()
        ' The diag status is reset and the start button is disabled before measuring, so a new run
        ' does not reuse old results. Setting m_IgnoreNewToolDetection keeps tool detection from
        ' acting during this mode.
        clsMain.Base.Tools.ActiveTool.ResetDiagStatus()
        btnDiagStart.Enabled = False
        SetDiagStopButton(False)
        m_IgnoreDiagHighCurrent = False
        m_IgnoreNewToolDetection = True

        ' Current measurement starts only when the hardware reports diagnostics as Available. Any
        ' other value switches the view without measuring.
        If m_Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
            StartCurrentMesurement()
        End If

        ' m_DisplayMode is set before HandleGUILayout runs, so the layout code sees the
        ' mould-doctor mode already in place.
        m_DisplayMode = eDisplayMode.dmMouldDoctor
        HandleGUILayout(eDisplayMode.dmMouldDoctor)

    End Sub
#End Region

#Region "Components Designer"
#End Region

End Class
