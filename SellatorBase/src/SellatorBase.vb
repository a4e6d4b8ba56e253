''' <summary>
''' Acts as the central object of the application: it builds the folder layout, settings, language,
''' tools, network helpers and zone connectors, and exposes them through read-only properties. The
''' PC-and-CE constructor registers the instance in clsMain.Base before anything else, so code
''' reached later through clsMain sees the same object. It also loads the OEM assembly and announces
''' the device over UDP discovery. A master also picks a slave from the discovery replies. User
''' access is a small state machine of level, logged-on flag and an auto-logoff deadline: Logon or
''' LogonByUSBKey enter it, and Logoff or the deadline check leave it. Conversions between stored
''' Celsius values and the display unit, plus the shared enums, complete the class.
''' </summary>
Public Class SellatorBase
#Region "Fields"
    Private m_SystemSettings As SystemSettings
    Private m_MasterClearSystemSettings As SystemSettings
    Private m_Language As Language
    Private m_SystemState As SystemState
    Private m_NetTools As NetTools
    Private m_Tools As Tools
    Private m_ProtokollLog As ProtokollLog
    Private m_ZoneConnectors As ZoneConnectors
    ''' <summary>
    ''' Current access level; Logoff sets it back to SystemSettings.StartUserLevel rather than to a
    ''' fixed level.
    ''' </summary>
    Private m_ActualUserLevel As eUserLevel
    Private m_IsUserLoggedOn As Boolean
    ''' <summary>
    ''' Deadline set by CalculateAutoLogOffTime on each successful logon or reset; isDOAutoLOGOFF
    ''' compares against it.
    ''' </summary>
    Private m_AutoLogOffTime As Date
    ''' <summary>
    ''' Minutes added to Now for the auto-logoff deadline; it is an ordinary instance field, not a
    ''' Const, so each instance holds its own value.
    ''' </summary>
    Private CONSTAutoLogOffMinutes As Integer = 10
    Private m_IgnoreAdjusterModeOnSensorError As Boolean
    Private m_AdvancedSettings As AdvancedSettings
    Private m_Hardware As Device
    ''' <summary>
    ''' Assigning Nothing to a Date gives its default value, so this reads as Date.MinValue until
    ''' the setter is first used.
    ''' </summary>
    Private m_LastOPCUARequest As Date = Nothing
#End Region


#Region "New"

    Public Delegate Sub OPCActionEventHandler(ByVal opcuaAction As eOPCUAAction, ByVal value As Object)

    Public Event OPCUAAction As OPCActionEventHandler

    ''' <summary>
    ''' VB lets only the declaring class raise its events, so other code that wants to trigger
    ''' OPCUAAction goes through this method; each handler receives the action and its untyped
    ''' value.
    ''' </summary>
    Public Sub RaiseOPCUAEvent(ByVal opcuaAction As eOPCUAAction, ByVal value As Object)
        RaiseEvent OPCUAAction(opcuaAction, value)
    End Sub

    Public Property Hardware() As Device
        Get
            Return m_Hardware
        End Get
        Set(value As Device)
            m_Hardware = value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so every instance and every caller reads one version string; Friend allows code in
    ''' the same assembly to set the field without the property.
    ''' </summary>
    Friend Shared m_SoftwareVersion As String = ""
    Public Shared Property SoftwareVersion As String
        Get
            Return m_SoftwareVersion
        End Get
        Set(value As String)
            m_SoftwareVersion = value
        End Set
    End Property

#End Region

#Region "Client/Server"
    Private WithEvents m_ToolClient As ToolClient
#End Region


#Region "Properties"

    Private m_VersionString As String
    Public Property VersionString() As String
        Get
            Return m_VersionString
        End Get
        Set(ByVal value As String)
            m_VersionString = value
        End Set
    End Property

    Private m_UDPDiscovery As UDPDiscovery
    Public ReadOnly Property UdpDiscovery() As UDPDiscovery
        Get
            Return m_UDPDiscovery
        End Get
    End Property


    Public Property NetTools() As NetTools
        Get
            Return m_NetTools
        End Get
        Set(ByVal value As NetTools)
            m_NetTools = value
        End Set
    End Property

    Public Property IgnoreAdjusterModeOnSensorError() As Boolean
        Get
            Return m_IgnoreAdjusterModeOnSensorError
        End Get
        Set(ByVal value As Boolean)
            m_IgnoreAdjusterModeOnSensorError = value
        End Set
    End Property


    Public ReadOnly Property ToolClientProperty() As ToolClient
        Get
            Return m_ToolClient
        End Get
    End Property

    Public ReadOnly Property NetworkTools() As NetTools
        Get
            Return m_NetTools
        End Get
    End Property

    Public ReadOnly Property ZoneConnectors() As ZoneConnectors
        Get
            Return m_ZoneConnectors
        End Get
    End Property

    Public ReadOnly Property SystemSettings() As SystemSettings
        Get
            Return m_SystemSettings
        End Get
    End Property

    ''' <summary>
    ''' Loads a second, independent settings object from the given INI file; until this runs,
    ''' MasterClearSystemSettings is Nothing.
    ''' </summary>
    Public Sub CreateMasterClearSystemSettings(ByVal INIFilename As String)
        m_MasterClearSystemSettings = New SystemSettings(INIFilename)
    End Sub

    Public ReadOnly Property MasterClearSystemSettings() As SystemSettings
        Get
            Return m_MasterClearSystemSettings
        End Get
    End Property
    Public ReadOnly Property isMasterClearSystemSettingsExists() As Boolean
        Get
            ' True only after CreateMasterClearSystemSettings has run at least once.
            Return Not (m_MasterClearSystemSettings Is Nothing)
        End Get
    End Property

    Public ReadOnly Property SystemState() As SystemState
        Get
            Return m_SystemState
        End Get
    End Property


    Public ReadOnly Property Language() As Language
        Get
            Return m_Language
        End Get
    End Property

    Public ReadOnly Property ApplicationPath() As String
        Get
            ' Depends on clsMain.AppPath, which each constructor sets, so reading this before
            ' construction would fail.
            Return clsMain.AppPath.FullName
        End Get
    End Property

    Public Sub SetMaxSensorTemp(ByVal MaxSensorTemp As Integer)
        ' Writes a value held in clsMain, so it affects every reader of clsMain.MaxSensortTemp,
        ' not just this instance.
        clsMain.MaxSensortTemp = MaxSensorTemp
    End Sub

    ' PC only
    Public Sub New(ByVal language As Integer, ByVal AppPath As String)
        ' This constructor only sets up settings from a language number, the app and diagnostic
        ' paths and the language object; tools, network tools, discovery, zone connectors and the
        ' log are not created here, so their properties return Nothing (ProtokollLog excepted,
        ' which creates itself on first use).
        m_SystemSettings = New Sellator.SystemSettings(language)
        Dim path As String = Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        Dim AppDir As String = System.IO.Path.GetDirectoryName(path)
        If AppDir.Substring(0, 5).ToUpper = "FILE:" Then
            AppDir = AppDir.Substring(8)
        End If
        ' The application folder comes from the AppPath argument; the diagnostic folder below is
        ' derived from it as System\Diagnostic.
        clsMain.AppPath = New System.IO.DirectoryInfo(AppPath)
        clsMain.Base = Me

        clsMain.DiagnosticPath = New System.IO.DirectoryInfo(System.IO.Path.Combine(AppPath, "System\Diagnostic"))
        m_Language = New Sellator.Language()

    End Sub

    ''' <summary>
    ''' Replaces the language object outright; later text lookups and file-name suffixes use the new
    ''' object's ShortCut.
    ''' </summary>
    Public Sub SpecialSetLanguage(ByRef lang As Language)
        m_Language = lang
    End Sub

    ' PC AND CE
    Public Sub New(ByVal AppPath As System.IO.DirectoryInfo, ByVal Plattform As Sellator.SellatorBase.ePlattformType, Optional ByVal isSlave As Boolean = False)
        ' Registered first because later steps reach this instance through clsMain.Base, for
        ' example the default tool name check at the end of the constructor.
        clsMain.Base = Me
        clsMain.PlattformType = Plattform
        m_isSlave = isSlave
        clsMain.ClassCreationTime = Now
        m_IgnoreAdjusterModeOnSensorError = False


        ' The OEM assembly must sit beside the application as OEM.DLL and expose the type
        ' Sellator.OEM implementing IOEM; the isXxxInstallation properties read its
        ' DefaultToolName.
        Dim OEMAssembly As System.Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(AppPath.FullName, "OEM.DLL"))
        clsMain.OEMInfo = CType(OEMAssembly.CreateInstance("Sellator.OEM"), IOEM)

        clsMain.AppPath = AppPath
        ' Each folder is created if missing, so later file access under Tools and under the System
        ' subfolders can assume the directories exist.
        clsMain.ToolsPath = New IO.DirectoryInfo(System.IO.Path.Combine(AppPath.FullName, "Tools"))
        If clsMain.ToolsPath.Exists = False Then
            clsMain.ToolsPath.Create()
        End If
        clsMain.SystemPath = New IO.DirectoryInfo(System.IO.Path.Combine(AppPath.FullName, "System"))
        If clsMain.SystemPath.Exists = False Then
            clsMain.SystemPath.Create()
        End If
        clsMain.SystemBackupPath = New IO.DirectoryInfo(System.IO.Path.Combine(clsMain.SystemPath.FullName, "Backup"))
        If clsMain.SystemBackupPath.Exists = False Then
            clsMain.SystemBackupPath.Create()
        End If
        clsMain.FlagPath = New IO.DirectoryInfo(System.IO.Path.Combine(clsMain.SystemPath.FullName, "Flags"))
        If clsMain.FlagPath.Exists = False Then
            clsMain.FlagPath.Create()
        End If
        clsMain.HelpPath = New IO.DirectoryInfo(System.IO.Path.Combine(clsMain.SystemPath.FullName, "Help"))
        If clsMain.HelpPath.Exists = False Then
            clsMain.HelpPath.Create()
        End If
        clsMain.DiagnosticPath = New IO.DirectoryInfo(System.IO.Path.Combine(clsMain.SystemPath.FullName, "Diagnostic"))
        If clsMain.DiagnosticPath.Exists = False Then
            clsMain.DiagnosticPath.Create()
        End If

        m_AdvancedSettings = New Sellator.AdvancedSettings(System.IO.Path.Combine(clsMain.SystemPath.FullName, "AdvancedSettings.ini"))
        m_NetTools = New Sellator.NetTools()
        m_ProtokollLog = New Sellator.ProtokollLog()
        ' Settings are loaded from the INI file in the System folder; this must happen before
        ' discovery because DeviceZoneCount and StartUserLevel are read from it below.
        m_SystemSettings = New Sellator.SystemSettings(System.IO.Path.Combine(clsMain.SystemPath.FullName, "TelroZo.ini"))
        Dim JETmasterV1SystemFile As IO.FileInfo = New IO.FileInfo(System.IO.Path.Combine(clsMain.SystemPath.FullName, "Parameter.XML"))
        ' A Parameter.XML found in the System folder is imported into the settings and deleted
        ' only when the import reports success, so a failed import is retried on the next start.
        If (JETmasterV1SystemFile.Exists) Then
            If (m_SystemSettings.ImportJETmasterV1SystemFile(JETmasterV1SystemFile) = True) Then
                JETmasterV1SystemFile.Delete()
            End If
        End If

        m_SystemState = New Sellator.SystemState()
        m_Language = New Sellator.Language()
        m_Tools = New Sellator.Tools()
        ' Starts at the configured start level with no one logged on; Logon later requires
        ' m_IsUserLoggedOn to be False.
        m_ActualUserLevel = Me.SystemSettings.StartUserLevel
        m_IsUserLoggedOn = False
        ' Shared buffer of 3600 entries (indices 0 to 3599), every one set to Double.NaN.
        clsMain.NANDoubleArray = New Double(3599) {}
        For i As Integer = 0 To 3599
            clsMain.NANDoubleArray(i) = Double.NaN
        Next

        ' Discovery server created with 2600 as its constructor argument; every device announces
        ' itself as a device with OPC UA capability, plus master-searching or slave-searching
        ' depending on isSlave.
        m_UDPDiscovery = New UDPDiscovery(2600)

        m_UDPDiscovery.MyFeatures = DiscoveryData.Features.SellatorGerät
        m_UDPDiscovery.MyFeatures = m_UDPDiscovery.MyFeatures Or DiscoveryData.Features.OPCUA_Capable
        If m_isSlave = False Then
            m_UDPDiscovery.MyFeatures = m_UDPDiscovery.MyFeatures Or DiscoveryData.Features.MasterSearching
        Else
            m_UDPDiscovery.MyFeatures = m_UDPDiscovery.MyFeatures Or DiscoveryData.Features.SlaveSearching
        End If

        m_UDPDiscovery.StartServer()

        m_ToolClient = New ToolClient()

        If m_isSlave = False Then
            ' A master waits two seconds so replies can collect in Discoverd before it scans them;
            ' a slave skips the scan entirely.
            System.Threading.Thread.Sleep(2000)
            For Each d As DiscoveryData In m_UDPDiscovery.Discoverd
                ' Skips replies that do not advertise SlaveSearching, that would push the combined
                ' zone count above 32, or that are not on this machine's subnet. Example: 24 own
                ' zones plus a 10-zone slave gives 34, which is skipped.
                If (CLng(d.SelectedFeatures) And DiscoveryData.Features.SlaveSearching) = 0L Then
                    Continue For
                End If
                If ((d.ZoneCount + m_SystemSettings.DeviceZoneCount) > 32) Then
                    Continue For
                End If

                If (CheckForSameSubnet(d.IpAddress) = False) Then
                    Continue For
                End If
                ' The loop does not stop at a match, so when several slaves qualify the last one
                ' in Discoverd is the one kept in the settings.
                m_SystemSettings.SlaveIp = d.IpAddress
                m_SystemSettings.SlaveZoneCount = d.ZoneCount

                ' Replaces the whole feature set with device and master flags, so the earlier
                ' searching and OPC UA flags are no longer advertised.
                m_UDPDiscovery.MyFeatures = DiscoveryData.Features.SellatorGerät Or DiscoveryData.Features.Master
            Next
        End If


        ' Zone connectors are sized from the device's own zone count, not from the combined count
        ' with a slave.
        m_ZoneConnectors = New Sellator.ZoneConnectors(m_SystemSettings.DeviceZoneCount)
        ' When the remembered tool file name starts with the default tool name, compared
        ' case-insensitively, it is replaced by the device-specific default tool file name;
        ' m_Tools must already exist because clsMain.Base.Tools returns it.
        If (Me.SystemSettings.LastToolFileName.ToUpper.StartsWith(clsMain.Base.Tools.DefaultToolName.ToUpper)) Then
            Me.SystemSettings.LastToolFileName = m_Tools.DeviceDefaultToolFileName
        End If
    End Sub

    ''' <summary>
    ''' Compares the given address with the local address under the local subnet mask; any exception
    ''' from the lookup or from parsing yields False.
    ''' </summary>
    Private Function CheckForSameSubnet(ByVal ipAdd As String) As Boolean
        Dim myIp As String = "000.000.000.000"
        Dim myIpSubnet As String = "000.000.000.000"
        Dim isDHCP As Boolean
        Try
            clsMain.Base.NetworkTools.GetLocalIPAddress(myIp, myIpSubnet, isDHCP)
            Dim slaveIpAdd As Net.IPAddress = Net.IPAddress.Parse(ipAdd)
            Dim slaveIpByte() As Byte = slaveIpAdd.GetAddressBytes
            Dim myIpByte() As Byte = Net.IPAddress.Parse(myIp).GetAddressBytes
            Dim myIpSubnetByte() As Byte = Net.IPAddress.Parse(myIpSubnet).GetAddressBytes

            For i As Integer = 0 To 3
                If ((slaveIpByte(i) Xor myIpByte(i)) And myIpSubnetByte(i)) <> 0 Then
                    Return False
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private m_isSlave As Boolean
    Public ReadOnly Property isSlave() As Boolean
        Get
            Return m_isSlave
        End Get
    End Property

    Public ReadOnly Property AdvancedSettings() As AdvancedSettings
        Get
            Return m_AdvancedSettings
        End Get
    End Property

    Public ReadOnly Property ToolClient() As ToolClient
        Get
            Return m_ToolClient
        End Get
    End Property


    Public ReadOnly Property isZENNOTROInstallation() As Boolean
        Get
            ' Compares the OEM default tool name case-insensitively; the two properties below do
            ' the same with their own names.
            Return clsMain.OEMInfo.DefaultToolName.ToUpper = "ZENNOTRO"
        End Get
    End Property


    Public ReadOnly Property isBZTInstallation() As Boolean
        Get
            Return clsMain.OEMInfo.DefaultToolName.ToUpper = "BZT"
        End Get
    End Property

    Public ReadOnly Property isEVNEVEXInstallation() As Boolean
        Get
            Return clsMain.OEMInfo.DefaultToolName.ToUpper = "EVNEVEX"
        End Get
    End Property

    ''' <summary>
    ''' Default property, so an instance can be indexed directly with a diagnosis status. Example:
    ''' zde3 with ForceEn set gives DIAG_ERR_3_EN.txt in the diagnostic folder. With an empty
    ''' language shortcut the suffix is dropped, giving DIAG_ERR_3.txt.
    ''' </summary>
    Default Public ReadOnly Property DiagInfoFilename(ByVal Typ As eZoneDiagStatus, Optional ByVal ForceEn As Boolean = False) As String
        Get

            ' The number is the enum value, so statuses with explicit values such as zde21 give
            ' DIAG_ERR_21.
            Dim Filename As String = "DIAG_ERR_" & CInt(Typ).ToString
            Dim ls As String
            If ForceEn Then
                ls = "EN"
            Else
                ls = clsMain.Base.Language.ShortCut
            End If
            If ls <> "" Then Filename &= "_" & ls
            Filename &= ".txt"
            Filename = System.IO.Path.Combine(clsMain.DiagnosticPath.FullName, Filename)
            Return Filename
        End Get

    End Property

    Public Enum eHelpTyp
        htGrid
        htBox
        htDiag
        htTempWriter
        htSystemSetting
        htToolSetting
        htToolManagement
    End Enum

    ''' <summary>
    ''' Builds only the file name, without a folder; HelpImage combines it with the help folder.
    ''' Example: htGrid with shortcut DE gives GridView_DE.jpg, or GridView.jpg when ignoreLanguage
    ''' is True.
    ''' </summary>
    Public ReadOnly Property HelpFilename(ByVal Typ As eHelpTyp, ByVal ignoreLanguage As Boolean) As String
        Get
            Dim Filename As String = ""
            Select Case Typ
                Case eHelpTyp.htGrid
                    Filename = "GridView"
                Case eHelpTyp.htBox
                    Filename = "BoxView"
                Case eHelpTyp.htDiag
                    Filename = "DiagView"
                Case eHelpTyp.htSystemSetting
                    Filename = "SystemSettings"
                Case eHelpTyp.htToolSetting
                    Filename = "ToolSettings"
                Case eHelpTyp.htToolManagement
                    Filename = "ToolManagement"
            End Select
            If ignoreLanguage = False Then
                Dim ls As String = clsMain.Base.Language.ShortCut
                If ls <> "" Then Filename &= "_" & ls

            End If
            Filename &= ".jpg"
            Return Filename
        End Get
    End Property

    ''' <summary>
    ''' Tries the language-specific image first, then the language-neutral one, and returns Nothing
    ''' when neither file exists.
    ''' </summary>
    Public Function HelpImage(ByVal Typ As eHelpTyp) As System.Drawing.Image
        Dim Filename As String = System.IO.Path.Combine(clsMain.HelpPath.FullName, HelpFilename(Typ, False))
        If IO.File.Exists(Filename) Then
            Dim bm As New System.Drawing.Bitmap(Filename)
            Return bm
        End If

        Filename = System.IO.Path.Combine(clsMain.HelpPath.FullName, HelpFilename(Typ, True))
        If IO.File.Exists(Filename) Then
            Dim bm As New System.Drawing.Bitmap(Filename)
            Return bm
        End If

        Return Nothing
    End Function

    Public ReadOnly Property isUSBStickAvailable() As Boolean
        Get
            Return clsMain.isUSBStickAvailable()
        End Get
    End Property

    Public ReadOnly Property GetUSBDirName() As String
        Get
            Return clsMain.GetUSBDirName()
        End Get
    End Property

    Public ReadOnly Property USBStickDirName() As String
        Get
            Return clsMain.GetUSBDirName
        End Get
    End Property

    ''' <summary>
    ''' Only reachable with a USB stick present; the stick must hold a Key folder with the key file.
    ''' </summary>
    Public Function LogonByUSBKey() As Boolean

        Dim MasterKeyName As String = ""
        If clsMain.isUSBStickAvailable Then
            Dim FN As String = ""
            ' Master.Key is always checked; the alternative key file is tried only when USB logon
            ' is enabled in the settings and Master.Key is absent.
            FN = System.IO.Path.Combine(clsMain.GetUSBDirName, System.IO.Path.Combine("Key", "Master.Key"))
            If System.IO.File.Exists(FN) Then
                MasterKeyName = FN
            End If

            If Me.SystemSettings.isUSBLogonPossible = True Then
                If MasterKeyName = "" Then
                    FN = System.IO.Path.Combine(clsMain.GetUSBDirName, System.IO.Path.Combine("Key", "JetMaster.Key"))
                    If System.IO.File.Exists(FN) Then
                        MasterKeyName = FN
                    End If
                End If
            End If
        Else
            Return False
        End If

        If MasterKeyName <> "" Then
            Dim KeyContend As String = ""
            Dim sr As System.IO.StreamReader = System.IO.File.OpenText(MasterKeyName)
            KeyContend = sr.ReadToEnd
            sr.Close()
            sr = Nothing

            ' The file content must start with the marker (position 0), not merely contain it; the
            ' master marker grants ulMasterKey and the admin marker grants ulAdmin. Unlike Logon,
            ' this does not refuse when someone is already logged on.
            If KeyContend.IndexOf("<MASTER_KEY_CONTENT>") = 0 Then
                m_ActualUserLevel = eUserLevel.ulMasterKey
                m_IsUserLoggedOn = True
                CalculateAutoLogOffTime()
                Return True
            ElseIf KeyContend.IndexOf("<ADMIN_KEY_CONTENT>") = 0 Then
                m_ActualUserLevel = eUserLevel.ulAdmin
                m_IsUserLoggedOn = True
                CalculateAutoLogOffTime()
                Return True
            End If

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rewrites the user, setup-man and admin passwords with the defaults from the settings; the
    ''' master-key level has no password to reset.
    ''' </summary>
    Public Sub ResetPasswords()
        ChangePasswort(eUserLevel.ulUser, Me.SystemSettings.GetDefaultPassword(eUserLevel.ulUser))
        ChangePasswort(eUserLevel.ulSetupMan, Me.SystemSettings.GetDefaultPassword(eUserLevel.ulSetupMan))
        ChangePasswort(eUserLevel.ulAdmin, Me.SystemSettings.GetDefaultPassword(eUserLevel.ulAdmin))
    End Sub

    Public ReadOnly Property UserLevel() As eUserLevel
        Get
            Return m_ActualUserLevel
        End Get
    End Property

    Public ReadOnly Property UserLevelText() As String
        Get
            ' Names come from the language object with the English text as fallback; an unknown
            ' level returns the untranslated Undefined.
            Select Case m_ActualUserLevel
                Case eUserLevel.ulAdmin
                    Return (clsMain.Base.Language.GetText("AccessLevelAdmin", "Admin"))
                Case eUserLevel.ulLevelZero
                    Return (clsMain.Base.Language.GetText("AccessLevelLevel0", "Level 0"))
                Case eUserLevel.ulMasterKey
                    Return (clsMain.Base.Language.GetText("AccessLevelMasterKey", "Masterkey"))
                Case eUserLevel.ulSetupMan
                    Return (clsMain.Base.Language.GetText("AccessLevelSetupMan", "Setup man"))
                Case eUserLevel.ulUser
                    Return (clsMain.Base.Language.GetText("AccessLevelUser", "User"))
                Case Else
                    Return ("Undefined")
            End Select
        End Get
    End Property

    Public ReadOnly Property IsUserLoggedOn() As Boolean
        Get
            Return m_IsUserLoggedOn
        End Get
    End Property


    ''' <summary>
    ''' Level zero and master key have no stored password, so they are refused with False; every
    ''' other level is written to the settings and returns True.
    ''' </summary>
    Public Function ChangePasswort(ByVal UserLevel As eUserLevel, ByVal Password As String) As Boolean
        Select Case UserLevel
            Case eUserLevel.ulLevelZero
                Return False
            Case eUserLevel.ulMasterKey
                Return False
            Case Else
                Me.SystemSettings.SetPassword(UserLevel, Password)
                Return True
        End Select
    End Function

    Public Function Logon(ByVal UserLevel As eUserLevel, ByVal Password As String) As Boolean
        ' A second logon is refused while a user is logged on; Logoff must run first.
        If m_IsUserLoggedOn = False Then
            Select Case UserLevel
                Case eUserLevel.ulLevelZero
                    Return False
                Case Else
                    ' Plain string comparison against the password stored in the settings; on a
                    ' match the level is taken over and the auto-logoff deadline starts.
                    If Password = Me.SystemSettings.GetPassword(UserLevel) Then
                        m_ActualUserLevel = UserLevel
                        m_IsUserLoggedOn = True
                        CalculateAutoLogOffTime()
                        Return True
                    Else
                        Return False
                    End If
            End Select
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property AutoLogOffTime() As Date
        Get
            Return m_AutoLogOffTime
        End Get
    End Property
    ''' <summary>
    ''' Pushes the deadline forward to Now plus CONSTAutoLogOffMinutes, so activity can keep the
    ''' session alive.
    ''' </summary>
    Public Sub ResetAutoLogOffProcess()
        CalculateAutoLogOffTime()
    End Sub

    Private Sub CalculateAutoLogOffTime()
        m_AutoLogOffTime = Now.AddMinutes(CONSTAutoLogOffMinutes)
    End Sub

    Public Function isDOAutoLOGOFF() As Boolean
        ' True only while someone is logged on and the minute difference from Now to the deadline
        ' has reached zero or gone below; the caller is expected to call Logoff.
        If m_IsUserLoggedOn = True AndAlso DateDiff(DateInterval.Minute, Now, m_AutoLogOffTime) <= 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Sub Logoff()
        m_ActualUserLevel = Me.SystemSettings.StartUserLevel
        m_IsUserLoggedOn = False
    End Sub

    Public ReadOnly Property Tools() As Sellator.Tools
        Get
            Return m_Tools
        End Get
    End Property


    Public Property ControllerType() As Sellator.Device.eControllerType
        Get
            Return Sellator.clsMain.ControllerType
        End Get
        Set(ByVal value As Sellator.Device.eControllerType)
            Sellator.clsMain.ControllerType = value
        End Set
    End Property

#End Region

#Region "Temp Proberty"

    Public ReadOnly Property ProtokollLog() As ProtokollLog
        Get
            ' Created on demand, so the property returns an object even after the PC-only
            ' constructor, which does not create it.
            If m_ProtokollLog Is Nothing Then
                m_ProtokollLog = New Sellator.ProtokollLog()
            End If
            Return m_ProtokollLog
        End Get
    End Property

    Public Property LastOpcuaRequest() As Date
        Get
            Return m_LastOPCUARequest
        End Get
        Set(ByVal value As Date)
            m_LastOPCUARequest = value
        End Set
    End Property

    ''' <summary>
    ''' Values are stored in Celsius. Example: 100 gives 212.0 for Fahrenheit, rounded to one
    ''' decimal, and 373.15 for Kelvin.
    ''' </summary>
    Public Function GetDisplayTemp(ByVal SystemTemp As Double) As Double
        Select Case clsMain.Base.SystemSettings.TempUnit
            Case eTempUnit.tuCelsius
                Return SystemTemp
            Case eTempUnit.tuFahrenheit
                Return Math.Round(((SystemTemp * 1.8) + 32), 1)
            Case eTempUnit.tuKelvin
                Return SystemTemp + 273.15

        End Select
    End Function


    ''' <summary>
    ''' For a temperature difference the offsets drop out: a 10 degree Celsius difference shows as
    ''' 18.0 in Fahrenheit and stays 10 in Kelvin.
    ''' </summary>
    Public Function GetDisplayTempDiffOnly(ByVal SystemTemp As Double) As Double
        Select Case clsMain.Base.SystemSettings.TempUnit
            Case eTempUnit.tuCelsius
                Return SystemTemp
            Case eTempUnit.tuFahrenheit
                Return Math.Round(((SystemTemp * 1.8)), 1)
            Case eTempUnit.tuKelvin
                Return SystemTemp

        End Select
    End Function


    ''' <summary>
    ''' Inverse of GetDisplayTemp. Example: 212 Fahrenheit gives (212 - 32) / 1.8 = 100.0, and
    ''' 373.15 Kelvin gives 100; only the Fahrenheit path rounds to one decimal.
    ''' </summary>
    Public Function GetSystemTemp(ByVal DisplayTemp As Double) As Double
        Select Case clsMain.Base.SystemSettings.TempUnit
            Case eTempUnit.tuCelsius
                Return DisplayTemp
            Case eTempUnit.tuFahrenheit
                Return Math.Round(((DisplayTemp - 32.0) / 1.8), 1)
            Case eTempUnit.tuKelvin
                Return DisplayTemp - 273.15

        End Select
    End Function

    ''' <summary>
    ''' Inverse of GetDisplayTempDiffOnly: only Fahrenheit is scaled by 1.8, with no offset.
    ''' </summary>
    Public Function GetSystemTempDiffOnly(ByVal DisplayTemp As Double) As Double
        Select Case clsMain.Base.SystemSettings.TempUnit
            Case eTempUnit.tuCelsius
                Return DisplayTemp
            Case eTempUnit.tuFahrenheit
                Return Math.Round(((DisplayTemp) / 1.8), 1)
            Case eTempUnit.tuKelvin
                Return DisplayTemp
        End Select
    End Function
#End Region

#Region "Enums"
    Public Enum eTelroZoEdition
        TelroZoLight
        TelroZo

    End Enum
    ''' <summary>
    ''' The regulation states run from 0 to 14, below the flag values, so a state and the flags can
    ''' be combined with Or and separated again by masking.
    ''' </summary>
    Public Enum eSystemRegulationMode
        ZonesOff
        ZonesSwitchedOn
        WaitingForStartupProcess
        StartUpInProcess
        StartupFinishedOrDisabled
        AdaptionInProcess
        AdaptionFinishedOrNotNecessaryOrInitHeatUp
        HeatupInProcess
        HeatupFinishedOrDisabled
        HeatThroughStart
        HeatThroughInProcess
        Regulating
        SGMReadyTimeCountDown
        SGMReadyTimeOverstepped
        InitStartupProcess
        ' Flags of the Modbus operation mode state, above the states of the regulation
        Heat_Currentsetpoint = &H100
        Heat_ParallelLeakController = &H200
        Heat_LeakControlSingleGroups = &H400
    End Enum
    Public Enum eUserLevel
        ulLevelZero
        ulUser
        ulSetupMan
        ulAdmin
        ulMasterKey
    End Enum
    Public Enum eLogTyp
        ltProcessData
        ltInformation
        ltError
    End Enum
    Public Enum eToolLocation
        tlLocal
        tlServer
        tlUSB
        tlNone
    End Enum
    Public Enum eSystemHardwareDiagMode
        DiagnoseStopped
        DiagnoseStarted
        DiagnoseInProccess
        DiagnoseFinished
    End Enum

    Public Enum eTempTendecy
        Equal
        Up
        Down
    End Enum

    Public Enum eToolDiagStatus
        Undefined
        DiagNotDone
        Part1Failed
        Part1OK
        Part2Failed
        Part2OK

    End Enum

    Public Enum eZoneDiagStatus
        zdeDiagNotDone
        zde1
        zde2
        zde3
        zde4
        zde5
        zde6
        zde7
        zde8
        zde9
        zde10
        zde11
        zde12
        ''' <summary>
        ''' Values jump here, so zde21 to zde23 are 21 to 23; these numbers appear in diagnosis file
        ''' names.
        ''' </summary>
        zdePart1NoError = 20
        zde21
        zde22
        zde23
        zdePart2NoError = 30
    End Enum

    Public Enum eOPCUAAction
        ZonesOn
        ZonesOff
        BoostOn
        BoostOff
        ReducionOn
        ReductionOff
        Identify
        SetTime
        Shutdown
    End Enum

    Public Enum eSystemDiagMode
        DiagnoseStopped
        DiagnoseStarted
        DiagnoseInProccess
        DiagnoseFinished
    End Enum

    ''' <summary>Modbus TCP group ids of a zone's groups; 0 is no group.</summary>
    Public Enum eGroupKeys
        None = 0
    End Enum

    Public Enum eZoneTyp
        ztRegulation
        ztMonitoring
        ''' <summary>
        ''' Explicitly 2, directly after the two real zone types.
        ''' </summary>
        none = 2
    End Enum

    Public Enum eZoneRunMode
        zrmStopped
        zrmAdaptionStarting
        zrmAdaptionStarted
        zrmAdaptionReadPID
        zrmAdaptionFinished
        zrmRunningAutoStarting
        zrmRunningAutoStarted
        zrmRunningManuellStarting
        zrmRunningManuellStarted
    End Enum

    Public Enum eSensorState
        seNoError
        seSensorBreak
        seReverseConnect
    End Enum
    Public Enum eSensorType
        Typ_J
        Typ_K
        Typ_L
    End Enum

    Public Enum eReductionState
        asDisabled
        asTimerStarted
        asEnabledExternal
        asExternalConfirmed
        asEnabledIntern
    End Enum

    Public Enum eBoostState
        asDisabled
        asWaitForBoostSetPoint
        asEnabledIntern
        asEnabledExtern
    End Enum

    Public Enum eAlarmContactTwoUse
        BoostAlarm
        AlarmSignal
        Leckage
        MonitorZones
        Absenkung
    End Enum

    Public Enum eHeatUpMode
        hmNormalSetPoint    ' no heatup
        hmReduction     ' reduction active 
        hmStartup       ' startup mode active
    End Enum

    Public Enum eStartupMode
        smNoSpezialStartup
        smDryingTime
        smStartupReduction
    End Enum


    Public Enum eStartType
        Normal
        DirectStartNormal
        DirectStartWithReduction
        StartWithTimer
        NoDiag
    End Enum

    Public Enum ePhaseConnector
        ''' <summary>
        ''' Values start at 1 so they match the phase numbers; 0 is not a defined phase.
        ''' </summary>
        L1 = 1
        L2 = 2
        L3 = 3
    End Enum


    Public Enum eOperationMode
        RegulationZonesOff
        RegulationZonesOn
        DiagnoseStopped
        DiagnoseStarted
    End Enum

    Public Enum ePlattformType
        WindowsCE
        WindowsDesktop
        LinuxEmbedded
    End Enum

    Public Enum eTempUnit
        tuCelsius
        tuFahrenheit
        tuKelvin
    End Enum

    Public Enum eMonitoringZoneAlarmAction
        Alarm1
        Alarm2
        ZonesOFF
    End Enum

    Public Enum eLongTermEntryTyp
        TempActual
        TempSetPoint
        RateLevelActual
    End Enum

    Public Enum eMainsConnector
        CEE16
        CEE32
        CEE63
        CEE125
        CEE189
    End Enum
    Public Enum eMainFrequency
        Hz50
        Hz60
        ''' <summary>
        ''' Negative so it cannot clash with the frequency values 0 and 1.
        ''' </summary>
        NotSet = -1
    End Enum

    Public Enum eColumnType
        ''' <summary>
        ''' Set to -1 so that ctNo starts at 0 and the following columns count upward from there.
        ''' </summary>
        ctUndefined = -1
        ctNo
        cdGroup
        ctDescription
        ctTempActualValue
        ctTempSetPoint
        ctRateLevel
        ctWorkAmpereActualValue
        ctWorkAmpereSetPoint
        ctReduction
        ctBoost
        ctP
        ctI
        ctD
        ctParallelZone
        ctAdjusterOnOff
        ctTempLowerLevel
        ctTempUpperLevel
        ctTempOffset
        tcHysteresis
        ctStatus
    End Enum

    Public Enum eForceToolServer
        OptionalToolServer
        NoToolServer
        ForceToolServer
    End Enum

#End Region

#Region "Constants"
    Public Const FuseCurrent As Integer = 17
    Public Const QuestionableCurrent As Integer = 14
#End Region

End Class
