''' <summary>
''' Starts the panel application and holds the state the rest of the program shares. Main first
''' registers GeneralErrorHandler and sets the screen scale. It then makes sure the System,
''' MasterClear and Tools folders exist and runs a master clear when a flag file is present. After
''' that it creates Base, carries chosen settings over from a master clear, optionally initialises
''' the device from two arguments, and finally shows frmMain modally. The properties and alarm
''' checks read Base and the hardware objects, so they rely on Main having built Base first. The
''' message box helpers create a fresh form per call, except the long-term box, which is kept in a
''' module field.
''' </summary>
Public Module clsMain

    Friend Declare Function KernelIoControl Lib "coredll.dll" (ByVal dwIoControlCode As Integer, _
                                                             ByVal inBuf() As Byte, _
                                                             ByVal inBufSize As Integer, _
                                                             ByVal outBuf() As Byte, _
                                                             ByVal outBufSize As Integer, _
                                                             ByRef bytesReturned As Integer) As Boolean
    '|==================================================================================================|
    '| Members                                                                                          |
    '|==================================================================================================|
    Public Enum ePowerDisplay
        pdWatt = 0
        pdAmpere = 1
    End Enum

    Friend Const CONSTMaxNVSChannels As Integer = 64
    Friend Const CONSTMaxNVSChannelsDisplay As Integer = 32

    ''' <summary>
    ''' Typed as Object; Main sets it to False at start-up.
    ''' </summary>
    Public IsDesignTime As Object

    Public GlobalScale As Drawing.SizeF
    Public GlobalSize As Drawing.Size
    Public WithEvents Base As SellatorBase
    Friend Hardware As Device

    Public isSellatorMouldDoctorFeatureEnabled As Boolean
    Public isSellatorPictureViewFeatureEnabled As Boolean
    Public isLOGBOOKFeatureEnabled As Boolean

    Public frmLogin As frmLogin
    Public frmZoneDialog As frmZoneDialog
    Public frmTextValueInput As frmTextValueInput
    Public frmTest As frmTest
    Public frmLongMessageBox As frmMessageBox

    Public LastReadRFID As String

    Public frmMainRef As frmMain

    '|==================================================================================================|
    '| Shared-Properties                                                                                |
    '|==================================================================================================|
    Public ReadOnly Property MaxSensortTemp() As Double
        Get
            ' Looks up the limit on this module's Hardware field for the sensor type chosen in the
            ' system settings; MaxSensortTempDisplay passes the same value through
            ' Base.GetDisplayTemp.
            Return Hardware.MaxSensorTemp(Base.SystemSettings.SensorType)
        End Get
    End Property

    Public ReadOnly Property MaxSensortTempDisplay() As Double
        Get
            Return Base.GetDisplayTemp(clsMain.MaxSensortTemp)
        End Get
    End Property


    '|==================================================================================================|
    '| Shared-Functions                                                                                 |
    '|==================================================================================================|
    Friend Function isNVSAlarmCondition() As Boolean
        ' Only a tool with NVS channels can raise this alarm. It is then raised when the channel
        ' count was not yet received, the controller's ErrorType is set, the controller is
        ' disconnected, or it reports fewer channels than the tool uses (tool 8, controller 4
        ' gives True). A pending configuration or a running FTP transfer also raises it. Or is
        ' used rather than OrElse, so every controller property is read on each call. The
        ' controller comes from clsPlattformDependent.Hardware, not from this module's Hardware
        ' field.
        Return (Base.Tools.ActiveTool.NVSChannels.Count > 0) AndAlso _
                (Base.Tools.ActiveTool.isNVSChannelCountRecieved = False Or _
                 clsPlattformDependent.Hardware.NVSController.ErrorType Or _
                 clsPlattformDependent.Hardware.NVSController.isConnected = False Or _
                 (Base.Tools.ActiveTool.NVSChannels.Count > clsPlattformDependent.Hardware.NVSController.ChannelCount) Or _
                 clsPlattformDependent.Hardware.NVSController.ConfigPending = True Or _
                 clsPlattformDependent.Hardware.NVSController.IsFtpRunning = True)

    End Function

    Public Function isDMSAlarmCondition() As Boolean
        ' With no DMS channels on the active tool the result is False whatever the other flags
        ' say.
        If Base.Tools.ActiveTool.DmsData.ChannelCount > 0 Then
            If Base.Tools.ActiveTool.DmsData.AlarmConditionGoodBad = True Then
                Return True
            End If
            ' A defined bad curve with the DMS controller offline also raises the alarm, unless
            ' the controller runs in simulation.
            If Base.Tools.ActiveTool.DmsData.BadCurveDefined = True AndAlso _
                Base.Hardware.DMSCtrl.isConnected = False AndAlso _
                Base.Hardware.DMSCtrl.IsSimulation = False Then
                Return True
            End If
        End If
        Return False
    End Function

    Friend Function isInterfaceMonitoringAlarmCondition() As Boolean
        Return Base.SystemState.isInterfaceMonitoringError
    End Function

    ''' <summary>
    ''' Receives exceptions that no code catches, once Main has registered it. It first puts the
    ''' output contacts into a fixed state. If the exception message is exactly "Disconnect", it
    ''' reports a slave disconnect and reboots; otherwise it keeps prompting the user and writing
    ''' the error to a USB stick.
    ''' </summary>
    Private Sub GeneralErrorHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        Dim Message As String
        ' Taken once on entry, so every log block the loop below writes carries the time of the
        ' failure rather than the time a stick was plugged in.
        Dim dt As DateTime = Now

        ' Failures while switching contacts are swallowed so the messages and logging below still
        ' run even when the hardware itself is failing.
        Try
            'Alarm Kontakte aufheben
            With clsPlattformDependent.Hardware
                .SetOutputContact(Device.eOutputContact.Alarm2, False)
                .SetOutputContact(Device.eOutputContact.MainContractor, False)
                ' Alarm1 gets Not AlarmContactInverse: True for a normal contact, False for an
                ' inverted one.
                .SetOutputContact(Device.eOutputContact.Alarm1, Not Base.SystemSettings.AlarmContactInverse)
            End With
        Catch ex As Exception
            'kann nichts mehr gemacht werden....
        End Try

        ' Treats the exception object as an Exception; only its Message text selects the branch
        ' below.
        Message = CType(e.ExceptionObject, Exception).Message

        If Message <> "Disconnect" Then
            ' Each pass asks for a USB stick, tries to write the report, then asks for a restart,
            ' and the cycle starts over. This gives the user a chance to plug in a stick between
            ' passes, and each pass that finds a stick appends one more block to SystemError.txt.
            Do While True
                ShowMessagebox("Device system error!" & Chr(13) & Chr(10) & "Please connect a USB stick to log the error.", _
                               "Internal system error", _
                               MessageBoxButtons.OK)
                Try 'write a file if a USB stick is connected
                    If Base.isUSBStickAvailable = True Then
                        With New IO.FileInfo(IO.Path.Combine(Base.USBStickDirName, "SystemError.txt"))
                            ' AppendText creates SystemError.txt on first use and appends to it
                            ' afterwards, so earlier reports are kept.
                            Using sw As IO.StreamWriter = .AppendText
                                With sw
                                    .WriteLine("-------------------------------------------------------------------------------")
                                    .WriteLine("System Error: " & dt.ToString)
                                    .WriteLine("Exeption:")

                                    .WriteLine(e.ExceptionObject.ToString)
                                    .WriteLine("-------------------------------------------------------------------------------")
                                    .Close()
                                End With
                            End Using
                        End With
                    Else
                        ShowMessagebox("No USB stick found! Please note this error message!" & Chr(13) & Chr(10) & _
                                       "(" & e.ExceptionObject.ToString & ")", _
                                       "Internal system error", _
                                       MessageBoxButtons.OK)
                    End If
                Catch ex As Exception
                    ' If writing fails, for example because the stick is pulled during the write,
                    ' the full exception text is shown instead so it can be noted by hand.
                    ShowMessagebox("Error writing log file! Please note this error message!" & Chr(13) & Chr(10) & _
                                   "(" & e.ExceptionObject.ToString & ")", _
                                   "Internal system error", _
                                   MessageBoxButtons.OK)
                End Try

                ShowMessagebox("Please restart the device!", _
                               "Internal system error", _
                               MessageBoxButtons.OK)
            Loop

        Else
            ShowMessagebox("Paring wurde unterbrochen. Neustart erforderlich", "Slave Disconnect", MessageBoxButtons.OK)
            ShowMessagebox("Paring wurde unterbrochen. Neustart erforderlich", "Slave Disconnect", MessageBoxButtons.OK)
        End If

        ' Reboots through the HAL control code built in RebootCEClass; the result of the call is
        ' not checked.
        Dim resetter As New RebootCEClass
        resetter.ResetPocketPC()

    End Sub

    ''' <summary>
    ''' Entry point. With exactly two arguments, Args(1) must convert to an integer through CInt and
    ''' Args(0) is passed on as text to InitDevice.
    ''' </summary>
    Public Sub Main(ByVal Args() As String)

        Dim BaseDir As IO.DirectoryInfo

        Dim strInstallDir As String
        Dim DictionaryFileInfo As IO.FileInfo
        Dim systemDir As IO.DirectoryInfo
        Dim dirToolMaster As IO.DirectoryInfo
        Dim dirToolStandard As IO.DirectoryInfo
        Dim fi As IO.FileInfo
        Dim DeviceDefaultToolPath As String
        Dim NewTools As Integer

        Dim fiFlagDoMasterClear As IO.FileInfo

        Threading.Thread.CurrentThread.Name = "MainUIThread"
        ' Registered before the folder and settings work below, so exceptions thrown there reach
        ' GeneralErrorHandler.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GeneralErrorHandler

        clsMain.IsDesignTime = False
        ' The forms are laid out for the panel's 800 x 600 screen and scaled to the screen at hand.
        GlobalSize = Screen.PrimaryScreen.Bounds.Size
        ' A 640 x 480 screen gives a scale of 0.8 x 0.8; an 800 x 600 screen gives 1 x 1.
        GlobalScale = New SizeF(GlobalSize.Width / 800.0F, GlobalSize.Height / 600.0F)

        Dim doMasterclear As Boolean = False

        'GetCurrentInstalldirectory
        strInstallDir = System.Reflection.Assembly.GetExecutingAssembly.Location
        If strInstallDir.Substring(0, 5).ToUpper = "FILE:" Then  'to handle COREDLL.EXE 1.0
            strInstallDir = strInstallDir.Substring(8)
        End If

        'Check for mastercleat flag
        BaseDir = New IO.DirectoryInfo(IO.Path.GetDirectoryName(strInstallDir))
        systemDir = New IO.DirectoryInfo(IO.Path.Combine(BaseDir.FullName, "System"))
        ' The folders are created up front because the master clear and init steps call GetFiles
        ' and CopyTo on them.
        If Not systemDir.Exists Then systemDir.Create()

        dirToolMaster = New IO.DirectoryInfo(IO.Path.Combine(systemDir.FullName, "MasterClear"))
        If Not dirToolMaster.Exists Then dirToolMaster.Create()

        dirToolStandard = New IO.DirectoryInfo(IO.Path.Combine(BaseDir.FullName, "Tools"))
        If Not dirToolStandard.Exists Then dirToolStandard.Create()

        fiFlagDoMasterClear = New IO.FileInfo(IO.Path.Combine(BaseDir.FullName, "DoMasterClear.txt"))
        ' A DoMasterClear.txt file next to the executable asks for the system folder to be reset
        ' to the copies kept in System\MasterClear.
        If fiFlagDoMasterClear.Exists = True Then

            'remove current FTF
            fi = New IO.FileInfo(IO.Path.Combine(systemDir.FullName, "FactoryDefaultTool.FTF"))
            ' FileInfo.Delete does not throw when the file is missing, so a clear on a device
            ' without this file passes here.
            fi.Delete()
            fi = New IO.FileInfo(IO.Path.Combine(systemDir.FullName, "TelroZo.old"))
            ' CopyTo below does not overwrite, so the previous TelroZo.old is removed only when a
            ' current TelroZo.ini will replace it. Without a current ini the older backup stays
            ' and is the one read back after Base is built.
            If fi.Exists AndAlso IO.File.Exists(IO.Path.Combine(systemDir.FullName, "TelroZo.ini")) Then fi.Delete()

            'make a Copy of the old settings
            fi = New IO.FileInfo(IO.Path.Combine(systemDir.FullName, "TelroZo.ini"))
            If fi.Exists Then fi.CopyTo(IO.Path.Combine(systemDir.FullName, "TelroZo.old"))

            'delete current TelroZo.ini
            fi.Delete()

            'remove current Dictionaries 
            For Each DictionaryFileInfo In New IO.DirectoryInfo(systemDir.FullName).GetFiles("Dictionary*.txt")
                DictionaryFileInfo.Delete()
            Next

            'Copy Factory default
            fi = New IO.FileInfo(IO.Path.Combine(dirToolMaster.FullName, "FactoryDefaultTool.FTF"))
            ' These copies need FactoryDefaultTool.FTF and TelroZo.ini in the MasterClear folder;
            ' a missing source makes CopyTo throw.
            fi.CopyTo(IO.Path.Combine(systemDir.FullName, "FactoryDefaultTool.FTF"))

            'Copy Factory default
            fi = New IO.FileInfo(IO.Path.Combine(dirToolMaster.FullName, "TelroZo.ini"))
            fi.CopyTo(IO.Path.Combine(systemDir.FullName, "TelroZo.ini"))

            'Copy dictionary
            For Each DictionaryFileInfo In New IO.DirectoryInfo(dirToolMaster.FullName).GetFiles("Dictionary*.txt")
                DictionaryFileInfo.CopyTo(IO.Path.Combine(systemDir.FullName, DictionaryFileInfo.Name))
            Next

            'remove all FTF-Files
            For Each fi In New IO.DirectoryInfo(dirToolStandard.FullName).GetFiles
                fi.Delete()
            Next

            'Flag-File löschen
            fiFlagDoMasterClear.Delete()

            doMasterclear = True

        End If

        'Step 2: Set IO-Write directory
        Base = New SellatorBase(BaseDir, SellatorBase.ePlattformType.WindowsCE, False)
        ' Only a restored backup is reported; AllFailed and Unknown carry on without a message.
        Select Case Base.SystemSettings.LoadIniStatus
            Case eLoadIniStatus.Ok
                'nothing to do
            Case eLoadIniStatus.Backup_Restored
                ShowMessagebox(Base.Language.GetText("msgBackupRestored", "Achtung, Backup der Einstellungen wurde wiederhergestellt!"), _
                               Base.Language.GetText("msgWarning", "Warnung"), _
                               MessageBoxButtons.OK)
            Case eLoadIniStatus.AllFailed
                'nothing to do
            Case eLoadIniStatus.Unknown
                'nothing to do
        End Select

        ' The mould doctor is off on either of the two installation types and on otherwise;
        ' picture view and logbook are set on here.
        isSellatorMouldDoctorFeatureEnabled = Not Base.isZENNOTROInstallation And Not Base.isEVNEVEXInstallation
        isSellatorPictureViewFeatureEnabled = True
        isLOGBOOKFeatureEnabled = True


        ' After a master clear the factory settings are loaded and the fields below are copied in
        ' from TelroZo.old. Mains, language, protocols, device ID, network interface, sensor type
        ' and temperature unit therefore survive the reset, while every other setting keeps its
        ' factory value.
        If doMasterclear = True Then
            'MasterClear Systemsettings einlesen und einige Werte übernehmen!
            Base.CreateMasterClearSystemSettings(IO.Path.Combine(systemDir.FullName, "TelroZo.old"))

            Dim msct As SystemSettings = Base.MasterClearSystemSettings

            Base.SystemSettings.MainsConnector = msct.MainsConnector
            Base.SystemSettings.MainsFrequency = msct.MainsFrequency
            Base.SystemSettings.MainsVoltage = msct.MainsVoltage
            Base.SystemSettings.LanguageNo = msct.LanguageNo
            Base.SystemSettings.ProtocolSerial = msct.ProtocolSerial
            Base.SystemSettings.ProtocolSettingsSerial = msct.ProtocolSettingsSerial

            Base.SystemSettings.ProtocolEthernet = msct.ProtocolEthernet
            Base.SystemSettings.ProtocolSettingsEthernet = msct.ProtocolSettingsEthernet

            Base.SystemSettings.DeviceID = msct.DeviceID

            Base.SystemSettings.NetworkInterface = msct.NetworkInterface

            Base.SystemSettings.SensorType = msct.SensorType 'add 18-5-2011
            Base.SystemSettings.TempUnit = msct.TempUnit 'add 18-5-2011
        End If

        ' With two arguments such as "X" and "8", InitDevice receives 8 and "X". After the init,
        ' an InitDone.txt flag is appended and the MasterClear folder is refilled from the now
        ' initialised system files, so a later master clear returns to this state. Old tools are
        ' then imported.
        If Args.Count = 2 Then
            Base.SystemSettings.InitDevice(CInt(Args(1)), Args(0))

            With New IO.FileInfo(IO.Path.Combine(BaseDir.FullName, "InitDone.txt"))
                With .AppendText
                    .WriteLine("This is a FLAG file")
                    .WriteLine("The device init is done!")
                    .WriteLine("")
                    .WriteLine("SN=" & Base.SystemSettings.SerialNumber)
                    .WriteLine("ZoneCount=" & Base.SystemSettings.DeviceZoneCount.ToString)
                    .Close()
                End With
            End With

            'remove all FTF-Files
            For Each fi In New IO.DirectoryInfo(dirToolMaster.FullName).GetFiles
                fi.Delete()
            Next
            fi = New IO.FileInfo(IO.Path.Combine(systemDir.FullName, "FactoryDefaultTool.FTF"))
            fi.CopyTo(IO.Path.Combine(dirToolMaster.FullName, "FactoryDefaultTool.FTF"))

            fi = New IO.FileInfo(IO.Path.Combine(systemDir.FullName, "TelroZo.ini"))
            fi.CopyTo(IO.Path.Combine(dirToolMaster.FullName, "TelroZo.ini"))


            For Each DictionaryFileInfo In New IO.DirectoryInfo(systemDir.FullName).GetFiles("Dictionary*.txt")
                DictionaryFileInfo.CopyTo(IO.Path.Combine(dirToolMaster.FullName, DictionaryFileInfo.Name))
            Next

            'Import old tools
            ' Their zones are made for this device's boards: the driver (frmMain starts it later) gives
            ' the controller type and the hardware diagnosis the zones read.
            Base.Hardware = New DRV_TR4_CB1(Base.SystemSettings.SlaveIp)
            Base.ControllerType = Base.Hardware.ControllerTyp
            DeviceDefaultToolPath = IO.Path.Combine(dirToolStandard.FullName, Base.Tools.DeviceDefaultToolFileName)
            If IO.File.Exists(DeviceDefaultToolPath) Then IO.File.Delete((DeviceDefaultToolPath))

            ' The number of imported tools picks the outcome: above zero shows the count and
            ' appends a V1Update.txt flag file, zero only confirms the init.
            NewTools = Base.Tools.ImportV1Tools
            If NewTools > 0 Then
                ShowMessagebox(NewTools.ToString & " moulds imported!", _
                               "JETmasterTP Update", _
                               MessageBoxButtons.OK)
                With New IO.FileInfo(IO.Path.Combine(BaseDir.FullName, "V1Update.txt"))
                    With .AppendText
                        .WriteLine("This is a FLAG file")
                        .WriteLine("The device was updated from V1 to V2!")
                        .WriteLine("")
                        .WriteLine("SN=" & Base.SystemSettings.SerialNumber)
                        .WriteLine("ZoneCount=" & Base.SystemSettings.DeviceZoneCount.ToString)
                        .Close()
                    End With
                End With

            Else
                ShowMessagebox("Device init is done!", _
                               "Device init", _
                               MessageBoxButtons.OK)
            End If


        End If

        ' The cursor is changed only when the advanced settings define ShowCursor; otherwise it
        ' stays as the platform left it.
        If Base.AdvancedSettings.isDefinedShowCursor = True Then
            If Base.AdvancedSettings.ShowCursor = True Then
                System.Windows.Forms.Cursor.Show()
            Else
                System.Windows.Forms.Cursor.Hide()
            End If
        End If


        'Step 3: start main form
        frmMainRef = New frmMain
        ' ShowDialog blocks until the main form closes, and Main returns after that.
        frmMainRef.ShowDialog()

    End Sub

    ''' <summary>
    ''' Takes (Message, Caption) but passes them on as (Caption, Message); a new form is created for
    ''' each call.
    ''' </summary>
    Public Function ShowMessagebox(ByVal Message As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons) As DialogResult
        Dim mbox As New frmMessageBox
        Return mbox.ShowMessageBox(Caption, Message, Buttons)
    End Function

    Public Sub ShowMessagebox(ByVal Message As String, ByVal Caption As String)
        Dim mbox As New frmMessageBox
        mbox.ShowMessageBox(Caption, Message)
    End Sub

    ''' <summary>
    ''' Same argument swap as ShowMessagebox; the result type comes from frmCopyMessageBox.
    ''' </summary>
    Public Function ShowCopyMessagebox(ByVal Message As String, ByVal Caption As String) As frmCopyMessageBox.CopyMessageBoxResult
        Dim mbox As New frmCopyMessageBox
        Return mbox.ShowCopyMessageBox(Caption, Message)
    End Function

    ''' <summary>
    ''' Keeps one box in frmLongMessageBox across calls. With show True it shows that box again, or
    ''' a new one, with an empty caption. With show False it closes the box and clears the field,
    ''' creating one first if none exists.
    ''' </summary>
    Public Sub ShowLongTermMessagebox(ByVal Message As String, ByVal show As Boolean)

        If frmLongMessageBox Is Nothing Then
            frmLongMessageBox = New frmMessageBox
        End If

        If show = False Then
            frmLongMessageBox.Close()
            frmLongMessageBox = Nothing
        Else
            frmLongMessageBox.ShowMessageBoxLong("", Message, MessageBoxButtons.YesNoCancel)
        End If

    End Sub

    Public Sub ShowHelpBox(ByVal Typ As SellatorBase.eHelpTyp)
        ' A new help form is created for each call and shown for the given help type.
        Dim HelpBox As New frmHelp
        HelpBox.ShowHelpDialog(Typ)
    End Sub


End Module
