Imports System.IO
Imports System.Xml

'changes here should be added to the load framework! Do not forget this!!
Public Class SystemSettings


    ''' <summary>
    ''' Upper bound for the DMS address tables: the constructors use it to size and fill the IP and
    ''' subnet lists, ReadXMLFile stops copying stored entries at this count, and DmsDisplayStrings
    ''' produces exactly this many labels, "DMS 1" to "DMS 10".
    ''' </summary>
    Public Const DMS_Max_IPs As Integer = 10

    ''Property containing the Filename of the Velrafen.lnk file
    Private m_Filename As String = ""
    ''Level 1 Password - default: "1111"
    Private m_PW_Level_1 As String = ""
    ''Level 2 Password - default: "2222"
    Private m_PW_Level_2 As String = ""
    ''Level 3 Password - default: "3333" 
    Private m_PW_Level_3 As String = ""
    ''Number of Zones available
    Private m_DeviceZoneCount As Integer
    ''' <summary>
    ''' Persisted under the attribute name "USBLogon". ReadXMLFile treats only a case-insensitive
    ''' "True" as true, so any other stored text turns USB logon off.
    ''' </summary>
    Private m_isUSBLogonPossible As Boolean = True
    ''' <summary>
    ''' Stored as "PWChangesAllowed". The file-less constructor sets it to True again, so newly
    ''' created settings always allow password changes.
    ''' </summary>
    Private m_PWChangesAllowed As Boolean = True
    ''Serialnumber of the device (store during the first init procedure)
    Private m_SerialNumber As String = ""
    ''0 -> German - 1 -> English (default:0)
    Private m_Language As Integer
    ''Close the alarmcontact if there is an alarm = FALSE, Open it = TRUE
    Private m_AlarmContactInverse As Boolean
    ''Close the alarmcontact if there is an alarm = FALSE, Open it = TRUE
    Private m_Alarm2ContactInverse As Boolean
    ''High Level = FALSE -> Reduction ; Low Level = True -> Reduction
    Private m_ExternalReductionInverse As Boolean
    ''Property defineing the Starttype (Standard, Z0, NoDiag, None)
    Private m_StartType As SellatorBase.eStartType
    ''MainsVoltage - 3 Phases with 130°
    Private m_MainsVoltage As Integer
    ''Mains frequency to calc the right pid parameters (50 or 60Hz)
    Private m_MainsFrequency As SellatorBase.eMainFrequency
    ''System has one fuse less, the alarm contact will opend if a fuse goes down
    Private m_MainsConnector As SellatorBase.eMainsConnector = SellatorBase.eMainsConnector.CEE16
    ''' <summary>
    ''' Load resets this to True before reading, so a settings file without an "AlarmContactOnLeak"
    ''' attribute yields True rather than the value left from an earlier read.
    ''' </summary>
    Private m_AlarmContactOnLeak As Boolean = True
    ''In which way is the alarmcontact 2 used
    Private m_Alarm2ContactUse As SellatorBase.eAlarmContactTwoUse = SellatorBase.eAlarmContactTwoUse.BoostAlarm
    ''Show the temp in C or F
    Private m_TempUnit As SellatorBase.eTempUnit
    ''User Level the system starts with - change must be check here and all places in which level-zero is set!
    Private m_StartUserLevel As SellatorBase.eUserLevel

    ''Devicemode - Should debug messages be send to the serialprotocol - not implemented
    Private m_SendDebugMessages As Boolean
    ''Last protocol active (0 = No, 1 to x = Fanuc to DeviceDefined, coded in ProtocolConstants)
    Private m_ProtocolSerial As Integer
    ''the device number of the selected Device - Serialprotocol
    Private m_ProtocolSettingsSerial As String
    ''Last protocol active (0 = No, 1 to x = Fanuc to DeviceDefined, coded in ProtocolConstants)
    Private m_ProtocolEthernet As Integer
    ''the device number of the selected Device - Serialprotocol
    Private m_ProtocolSettingsEthernet As String = ""

    ''Only for internal use -> here to read JetMaster V1 protocol numbers
    Private m_OldProtokoll As Integer
    ''First visible zone (default 1)
    Private m_FirstDisplayZoneNo As Integer = 1
    ''ZoneID
    Private m_DeviceID As Integer = 1

    'Modbus/TCP and Moxa
    Private m_isStandardProtocolActiv As Boolean = False

    ''Not saved in IniFile, last tool filename of the System
    Private m_LastToolFileName As String = ""

    ''' <summary>
    ''' Has no setter. It only changes when ReadXMLFile reads "IgnoreWatchDogError" or when the
    ''' file-less constructor resets it, but Save still writes it back each time.
    ''' </summary>
    Private m_IgnoreWatchDogError As Boolean = False
    ''' <summary>
    ''' One-shot flag read through isDeviceJustStarted. Load sets it to True again, so each freshly
    ''' loaded instance reports a start exactly once.
    ''' </summary>
    Private m_isDeviceJustStarted As Boolean = True

    ''Sensortype J or K
    Private m_SensorType As SellatorBase.eSensorType

    ''' <summary>
    ''' Persisted as "PowerCutOff". It is reset to False only on the file-less path; on the load
    ''' path it keeps its False initializer unless the file sets it.
    ''' </summary>
    Private m_PowerCutOff As Boolean = False


#Region "Password Handler"

    ''' <summary>
    ''' Factory passwords for the three numbered levels. ResetPasswords and the file-less
    ''' constructor copy them into the live fields, and GetDefaultPassword returns them without
    ''' touching the stored ones.
    ''' </summary>
    Private Const CONSTDefault_PW_Level_1 As String = "1111"
    Private Const CONSTDefault_PW_Level_2 As String = "2222"
    Private Const CONSTDefault_PW_Level_3 As String = "3333"


    ''' <summary>
    ''' Filled only by LoadModbusFTPSettings from the ModBusFTP.def file. WriteXMLToFile never
    ''' writes it, so it does not survive in the main settings file.
    ''' </summary>
    Private m_FTP_Server As String = ""
    ''' <summary>
    ''' True as soon as the definition file supplied a non-empty SERVERNAME line. The other FTP
    ''' values are not checked, so username, password or start directory may still be empty.
    ''' </summary>
    Public ReadOnly Property isModbusFTPSettingsAvailable() As Boolean
        Get
            Return m_FTP_Server <> ""
        End Get

    End Property
    Public ReadOnly Property FTP_Server() As String
        Get
            Return m_FTP_Server
        End Get
    End Property

    Private m_FTP_Username As String = ""
    ''' <summary>
    ''' Like the server name, the username, password and start directory have no setters. They only
    ''' change when LoadModbusFTPSettings reads matching keys, and missing keys keep their previous
    ''' values.
    ''' </summary>
    Public ReadOnly Property FTP_Username() As String
        Get
            Return m_FTP_Username
        End Get
    End Property

    Private m_FTP_UserPassword As String = ""
    Public ReadOnly Property FTP_UserPassword() As String
        Get
            Return m_FTP_UserPassword
        End Get
    End Property

    Private m_FTP_StartDirectrory As String = ""
    Public ReadOnly Property FTP_StartDirectrory() As String
        Get
            Return m_FTP_StartDirectrory
        End Get
    End Property

    ''' <summary>
    ''' Fixed file name that LoadModbusFTPSettings reads and ImportModbusFTPSettings writes. Both
    ''' combine it with clsMain.SystemPath, so the two always refer to the same location.
    ''' </summary>
    Public ReadOnly Property ModBusFTPDefinitionFilename() As String
        Get
            Return "ModBusFTP.def"
        End Get
    End Property

    ''' <summary>
    ''' Fixed file name used the same way by LoadMoxaSettings and ImportMoxaSettings inside
    ''' clsMain.SystemPath.
    ''' </summary>
    Public ReadOnly Property MoxaDefinitionFilename() As String
        Get
            Return "Moxa.def"
        End Get
    End Property

    ''' <summary>
    ''' Consuming getter: reading it changes state. The first read after construction or Load
    ''' returns True and clears the flag, and every later read returns False.
    ''' </summary>
    Public ReadOnly Property isDeviceJustStarted() As Boolean
        Get
            ' Trace: the flag is True after Load, so the first caller gets True and the field
            ' becomes False; a second caller falls through to the final Return and gets False.
            If m_isDeviceJustStarted Then
                m_isDeviceJustStarted = False
                Return True
            End If
            Return m_isDeviceJustStarted
        End Get
    End Property

    ''' <summary>
    ''' Defaults that stay in effect until LoadMoxaSettings finds IPADDRESS or PORT lines. Neither
    ''' value is written to the XML settings file, and the port is kept as text.
    ''' </summary>
    Private m_Moxa_IP As String = "172.25.254.30"
    Private m_Moxa_Port As String = "4001"

    ''' <summary>
    ''' Returns the same field as MoxaIp; the two properties are interchangeable.
    ''' </summary>
    Public ReadOnly Property MoxaIpProperty() As String
        Get
            Return m_Moxa_IP
        End Get
    End Property

    ''' <summary>
    ''' Dirty flag shared by most setters. Save clears it, and a successful Load clears it too. It
    ''' is set to True after a backup had to be restored, so callers can see that saving is needed.
    ''' </summary>
    Private m_ChangesMade As Boolean = False
    ''' <summary>
    ''' No initializer, so it stays Nothing until ReadXMLFile finds "NetworkInterface" or the
    ''' property is set. WriteAttributeString then receives Nothing for it.
    ''' </summary>
    Private m_NetworkInterface As String

    ''' <summary>
    ''' Setting any value marks the settings as changed. DateTime.MinValue is the value that
    ''' isStartTimerDateTimeDefined treats as "no timer".
    ''' </summary>
    Public Property StartTimerDateTime As DateTime
        Get
            Return m_StartTimerDateTime
        End Get
        Set(value As DateTime)
            m_StartTimerDateTime = value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' The result is derived only from StartTimerDateTime: a timer counts as defined exactly when
    ''' the stored time differs from DateTime.MinValue.
    ''' </summary>
    Public Property isStartTimerDateTimeDefined As Boolean
        Get
            Return m_StartTimerDateTime <> DateTime.MinValue
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Defaults to the optional mode. ReadXMLFile can raise it to ForceToolServer through either
    ''' the legacy "UseOnlyServerTools" flag or the numeric "ForceToolServer" attribute.
    ''' </summary>
    Private m_ForceToolServer As SellatorBase.eForceToolServer = SellatorBase.eForceToolServer.OptionalToolServer
    ''' <summary>
    ''' Convenience check: True only for the ForceToolServer mode, so every other enum value,
    ''' including OptionalToolServer, reports False.
    ''' </summary>
    Public ReadOnly Property UseOnlyServerTools() As Boolean
        Get
            Return m_ForceToolServer = SellatorBase.eForceToolServer.ForceToolServer
        End Get
    End Property
    Public Property ForceToolServer() As SellatorBase.eForceToolServer
        Get
            Return m_ForceToolServer
        End Get
        Set(value As SellatorBase.eForceToolServer)
            m_ForceToolServer = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Declared As Object but holding strings. The properties convert them back to String, and
    ''' WriteXMLToFile uses CStr before writing.
    ''' </summary>
    Private m_SerialOPCUA_IP As Object = "172.25.254.50"
    Private m_SerialOPCUA_Subnet As Object = "255.255.255.0"

    ''' <summary>
    ''' NVS values are held as Object too. The port is never loaded or saved, so NVSPort always
    ''' returns 7350 converted from this string; address and mask are persisted.
    ''' </summary>
    Private m_NVS_Port As Object = "7350"
    Private m_NVS_Address As Object = "172.25.254.20"
    Private m_NVS_SubNetMask As Object = "255.255.255.0"

    ''' <summary>
    ''' Single DMS address and mask. The constructors also copy them into every slot of the
    ''' multiple-IP and subnet lists before any file is read.
    ''' </summary>
    Private m_DMS_IPAdress As String = "172.25.254.40"
    Private m_DMS_SubNetMask As String = "255.255.255.0"
    Private m_DMS_AdditionalIPs As Integer = 0
    ''Only holds the size of the list, no entrys.
    Private m_DMS_Port As Integer = 7360

    ''' <summary>
    ''' Index into the DMS lists. Neither the setter nor ReadXMLFile checks it against DMS_Max_IPs.
    ''' </summary>
    Private m_DMS_SelectedIPIndex As Integer = 0

    Private m_ToolServerIP As String = "0.0.0.0"

    ''' <summary>
    ''' Left at the Date default, which equals DateTime.MinValue, so isStartTimerDateTimeDefined is
    ''' False until a time is loaded or set.
    ''' </summary>
    Private m_StartTimerDateTime As DateTime

    Public Property ToolServerIP() As String
        Get
            Return m_ToolServerIP
        End Get
        Set(ByVal value As String)
            m_ToolServerIP = value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' The getter returns a clone, so a caller editing the returned array does not alter the stored
    ''' list. The setter, by contrast, keeps the caller's array itself.
    ''' </summary>
    Public Property DmsMultipleSubList() As String()
        Get
            Return m_DMS_MultipleSubList.Clone()
        End Get
        Set(ByVal value() As String)
            m_DMS_MultipleSubList = value
            m_ChangesMade = True
        End Set
    End Property
    Private m_DMS_MultipleSubList() As String
    ''' <summary>
    ''' Same copy-out and store-by-reference behaviour as DmsMultipleSubList. Index positions in the
    ''' two lists belong together, address to mask.
    ''' </summary>
    Public Property DmsMultipleIpList() As String()
        Get
            Return m_DMS_MultipleIPList.Clone()

        End Get
        Set(ByVal value() As String)
            m_DMS_MultipleIPList = value
            m_ChangesMade = True
        End Set
    End Property
    Private m_DMS_MultipleIPList() As String
    ''' <summary>
    ''' Stored without a range check; keeping it between 0 and DMS_Max_IPs - 1 is up to the caller.
    ''' </summary>
    Public Property DmsSelectedIpIndex() As Integer
        Get
            Return m_DMS_SelectedIPIndex
        End Get
        Set(ByVal value As Integer)
            m_DMS_SelectedIPIndex = value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Persisted as "DeviceMappingNumber". ReadXMLFile reads it with UInteger.Parse, so a negative
    ''' or non-numeric value throws, and the whole read is then reported as failed.
    ''' </summary>
    Private m_DeviceMappingNumber As UInteger
    ''' <summary>
    ''' Both names start as Nothing and are written and read as plain attributes, "UserMachineName"
    ''' and "LocationName".
    ''' </summary>
    Private m_UserMachineName As String
    Private m_LocationName As String
    ''Must be declared with default, else the loadinierror event cant be used
    Private m_LoadIniStatus As eLoadIniStatus = eLoadIniStatus.Unknown
    Private m_MonitorInterfaceSetting As Boolean


    ''' <summary>
    ''' Persisted as "DefaultGateway". The setter does not mark the settings as changed, so a new
    ''' value only reaches the file when some other action calls Save.
    ''' </summary>
    Private m_DefaultGateway As String = "0.0.0.0"

    Public Property DefaultGateway() As String
        Get
            Return m_DefaultGateway
        End Get
        Set(ByVal value As String)
            m_DefaultGateway = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the "Alarm2ContactUse" attribute. It is written as the enum's integer value and read
    ''' back by implicit conversion of the attribute text.
    ''' </summary>
    Public Property AlarmContactTwoUse As SellatorBase.eAlarmContactTwoUse
        Get
            Return m_Alarm2ContactUse
        End Get
        Set(value As SellatorBase.eAlarmContactTwoUse)
            m_Alarm2ContactUse = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Holds 0 default and is not writen into a file, only for the SlavePresenter = 0 ; Master >0
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SlaveZoneCount() As Integer
        Get
            ' Added to m_DeviceZoneCount in DeviceZoneCount. Because it is not saved, every new
            ' instance starts with 0 slave zones.
            Return m_SlaveZoneCount
        End Get
        Set(ByVal value As Integer)
            m_SlaveZoneCount = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only in memory with an empty default, like SlaveZoneCount; WriteXMLToFile does not
    ''' write it.
    ''' </summary>
    Public Property SlaveIp() As String
        Get
            Return m_SlaveIP
        End Get
        Set(ByVal value As String)
            m_SlaveIP = value
        End Set
    End Property
    Private m_SlaveIP As String = ""
    Private m_SlaveZoneCount As Integer = 0


    ''The timeperiode, in which temperatureschanges will be save in every zone
    Private m_TempWriterScaleTimeSec As Integer = -1
    ''A temperature change (in 0,1°C) for which a save process should be started
    Private m_TempWriterScaleTemp As Integer = -1

    ''' <summary>
    ''' Defaults to True. It is written as the Boolean itself and read back through implicit
    ''' conversion of the attribute text.
    ''' </summary>
    Private m_ExternalReductionLockIn As Boolean = True

    ''' <summary>
    ''' Setting it does not set m_ChangesMade; the value is persisted on the next Save.
    ''' </summary>
    Public Property NetworkInterface As String
        Get
            Return m_NetworkInterface
        End Get
        Set(value As String)
            m_NetworkInterface = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the address loaded from the definition file, or the built-in default if no IPADDRESS
    ''' line was found.
    ''' </summary>
    Public ReadOnly Property MoxaIp() As String
        Get
            Return m_Moxa_IP
        End Get
    End Property

    ''' <summary>
    ''' Port as text from the definition file's PORT line; callers have to convert it themselves if
    ''' they need a number.
    ''' </summary>
    Public ReadOnly Property MoxaPort() As String
        Get
            Return m_Moxa_Port
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Shared default for level zero and the master key in GetDefaultPassword; those levels have no
    ''' stored password.
    ''' </summary>
    Const CONST_DEFAULT_PASSWORD As String = ""

#Region "Public Properties"

    ''' <summary>
    ''' Maps a user level to its factory password without reading the stored passwords.
    ''' </summary>
    Public Function GetDefaultPassword(ByVal UserLevel As SellatorBase.eUserLevel) As String
        Select Case UserLevel
            Case SellatorBase.eUserLevel.ulLevelZero, SellatorBase.eUserLevel.ulMasterKey
                Return CONST_DEFAULT_PASSWORD
            Case SellatorBase.eUserLevel.ulUser
                Return CONSTDefault_PW_Level_1
            Case SellatorBase.eUserLevel.ulSetupMan
                Return CONSTDefault_PW_Level_2
            Case SellatorBase.eUserLevel.ulAdmin
                Return CONSTDefault_PW_Level_3
        End Select
        ' Reached only for a level with no matching Case, so callers can tell an unknown level
        ' apart from every known one.
        Return "Undefined"
    End Function
    ''' <summary>
    ''' Returns the currently stored password for one of the three numbered levels.
    ''' </summary>
    Public Function GetPassword(ByVal UserLevel As SellatorBase.eUserLevel) As String
        Select Case UserLevel
            ' This Case has no body, so level zero and the master key leave the Select and get the
            ' same final result as an unknown level.
            Case SellatorBase.eUserLevel.ulLevelZero, SellatorBase.eUserLevel.ulMasterKey
            Case SellatorBase.eUserLevel.ulUser
                Return m_PW_Level_1
            Case SellatorBase.eUserLevel.ulSetupMan
                Return m_PW_Level_2
            Case SellatorBase.eUserLevel.ulAdmin
                Return m_PW_Level_3
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Changes one stored password and writes the settings file at once, instead of only marking
    ''' them as changed.
    ''' </summary>
    Public Sub SetPassword(ByVal UserLevel As SellatorBase.eUserLevel, ByVal NewPassword As String)
        Select Case UserLevel
            ' Level zero and the master key leave early, so no file is written for them.
            Case SellatorBase.eUserLevel.ulLevelZero, SellatorBase.eUserLevel.ulMasterKey
                Exit Sub
            Case SellatorBase.eUserLevel.ulUser
                m_PW_Level_1 = NewPassword
            Case SellatorBase.eUserLevel.ulSetupMan
                m_PW_Level_2 = NewPassword
            Case SellatorBase.eUserLevel.ulAdmin
                m_PW_Level_3 = NewPassword
        End Select
        ' Runs for any level that did not exit early, including values with no matching Case.
        ' Because Save writes every field and clears m_ChangesMade, it also writes other pending
        ' changes.
        Save()
    End Sub
    ''' <summary>
    ''' Returns all three levels to the factory constants and writes them through Save at once.
    ''' </summary>
    Public Sub ResetPasswords()
        m_PW_Level_1 = CONSTDefault_PW_Level_1
        m_PW_Level_2 = CONSTDefault_PW_Level_2
        m_PW_Level_3 = CONSTDefault_PW_Level_3
        Save()
    End Sub
    Public Property PWChangesAllowed() As Boolean
        Get
            Return m_PWChangesAllowed
        End Get
        Set(ByVal Value As Boolean)
            m_PWChangesAllowed = Value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Load resets this to the user level before reading, so a file without a start-level attribute
    ''' starts at that level.
    ''' </summary>
    Public Property StartUserLevel() As SellatorBase.eUserLevel
        Get
            Return m_StartUserLevel
        End Get
        Set(ByVal NewLevel As SellatorBase.eUserLevel)
            'Save property
            m_StartUserLevel = NewLevel
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Reports the sum of the device's own zones and the in-memory slave zones, for example 8 + 4 =
    ''' 12; only the device's own part is persisted.
    ''' </summary>
    Public ReadOnly Property DeviceZoneCount() As Integer
        Get
            Return m_DeviceZoneCount + m_SlaveZoneCount
        End Get
    End Property
    ''' <summary>
    ''' Writes the new zone count and serial number to disk at once. A serial number other than
    ''' "None" also makes DeviceInitNessassary return False afterwards.
    ''' </summary>
    Public Sub InitDevice(ByVal ZoneCount As Integer, ByVal SerialNumber As String)
        m_DeviceZoneCount = ZoneCount
        m_SerialNumber = SerialNumber
        Save()
    End Sub

    Public Property ProtocolSerial() As Integer
        Get
            Return m_ProtocolSerial
        End Get
        Set(ByVal value As Integer)
            m_ProtocolSerial = value
            m_ChangesMade = True
        End Set
    End Property
    Public Property ProtocolSettingsSerial() As String
        Get
            Return m_ProtocolSettingsSerial
        End Get
        Set(ByVal value As String)
            m_ProtocolSettingsSerial = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property ProtocolEthernet() As Integer
        Get
            Return m_ProtocolEthernet
        End Get
        Set(ByVal value As Integer)
            m_ProtocolEthernet = value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value unchanged. The getter reports two specific legacy names under
    ''' upper-case alternatives and returns every other value as stored.
    ''' </summary>
    Public Property ProtocolSettingsEthernet() As String
        Get
            If m_ProtocolSettingsEthernet = "Euromap 82.2" Then
                Return "ARBURG"
            ElseIf m_ProtocolSettingsEthernet = "Engel" Then
                Return "ENGEL"
            Else : Return m_ProtocolSettingsEthernet
            End If
        End Get
        Set(ByVal value As String)
            m_ProtocolSettingsEthernet = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' The setter does not mark the settings as changed; the value is saved as "ProtocolDeviceID"
    ''' on the next Save.
    ''' </summary>
    Public Property DeviceID() As Integer
        Get
            Return m_DeviceID
        End Get
        Set(ByVal value As Integer)
            m_DeviceID = value
        End Set
    End Property

    ''' <summary>
    ''' Nummer der ersten angezeigten Zone
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FirstDisplayZoneNo() As Integer
        Get
            ' The getter clamps as well as the setter because ReadXMLFile writes
            ' "PROTOCOLFIRSTZONENO" straight into the field; a stored 0 or negative number still
            ' reads as 1.
            If m_FirstDisplayZoneNo <= 0 Then
                Return 1
            Else : Return m_FirstDisplayZoneNo
            End If
        End Get
        Set(ByVal value As Integer)
            ' Check Input
            If value <= 0 Then
                ' Invalid response - use default value
                m_FirstDisplayZoneNo = 1
            Else
                ' Assign the response
                m_FirstDisplayZoneNo = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nummer der letzten angezeigten Zone
    ''' </summary>
    ''' <param name="ZoneCount">Anzahl de in Physikalisch vorhandenen Zonen</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LastDisplayZoneNo(ByVal ZoneCount As Integer) As Integer
        ' Last display number for a run of zones. With FirstDisplayZoneNo 5 and ZoneCount 8 it
        ' returns 5 + 8 - 1 = 12.
        Return FirstDisplayZoneNo + ZoneCount - 1
    End Function

    ''' <summary>
    ''' Gibt die angezeigte Nummer der Zone an
    ''' </summary>
    ''' <param name="PhysicalZoneNo">Physikalische Zonennummer als 1-Basierend</param>
    ''' <returns>Angezeigte Zonennummer</returns>
    ''' <remarks></remarks>
    Public Function GetDisplayZoneNo(ByVal PhysicalZoneNo As Integer) As Integer
        ' Shifts a 1-based physical number by the display offset. With FirstDisplayZoneNo 5,
        ' physical zone 1 becomes 1 + 4 = 5.
        Return PhysicalZoneNo + (FirstDisplayZoneNo - 1)
    End Function

    ''' <summary>
    ''' Gibt die Physikalische Nummer der Zone an
    ''' </summary>
    ''' <param name="DisplayZoneNo">Angezeigte Zonennummer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPhysicalZoneNo(ByVal DisplayZoneNo As Integer) As Integer
        ' Inverse of GetDisplayZoneNo. With FirstDisplayZoneNo 5, display number 12 maps back to
        ' 12 - 5 + 1 = 8; there is no range check.
        Return DisplayZoneNo - FirstDisplayZoneNo + 1
    End Function

    Public Property TempUnit() As SellatorBase.eTempUnit
        Get
            Return m_TempUnit
        End Get
        Set(ByVal NewUnit As SellatorBase.eTempUnit)
            'Save property
            m_TempUnit = NewUnit
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Symbol derived from TempUnit; any enum value other than Celsius or Fahrenheit gives an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property TempUnitString() As String
        Get
            Select Case TempUnit
                Case SellatorBase.eTempUnit.tuCelsius
                    Return "°C"
                Case SellatorBase.eTempUnit.tuFahrenheit
                    Return "°F"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Return the Serialnumber of the Device
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SerialNumber() As String
        Get
            Return m_SerialNumber
        End Get
    End Property


    ''' <summary>
    ''' Volts of 3 Phase System - for calculate -> maybe display
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MainsVoltage() As Integer
        Get
            Return m_MainsVoltage
        End Get
        Set(ByVal NewVoltage As Integer)
            'Save property
            m_MainsVoltage = NewVoltage
            m_ChangesMade = True
        End Set
    End Property

    Public Property MainsFrequency() As SellatorBase.eMainFrequency
        Get
            Return m_MainsFrequency
        End Get
        Set(ByVal NewFrequency As SellatorBase.eMainFrequency)
            'Save property
            m_MainsFrequency = NewFrequency
            m_ChangesMade = True
        End Set
    End Property

    Public Property MainsConnector() As SellatorBase.eMainsConnector
        Get
            Return m_MainsConnector
        End Get
        Set(ByVal value As SellatorBase.eMainsConnector)
            m_MainsConnector = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Value to which the complete current should be limit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxCurrentPhase() As Double
        Get
            ' Rating per connector type; an enum value not listed falls through and the property
            ' returns 0, the default for Double.
            Select Case m_MainsConnector
                Case SellatorBase.eMainsConnector.CEE16
                    Return 16
                Case SellatorBase.eMainsConnector.CEE32
                    Return 32
                Case SellatorBase.eMainsConnector.CEE63
                    Return 63
                Case SellatorBase.eMainsConnector.CEE125
                    Return 125
                Case SellatorBase.eMainsConnector.CEE189
                    Return 189
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Gibt für das verwendete Netzkabel die Maximal zulässige Leistung zurück
    ''' </summary>
    ''' <remarks>Zurückgegebener Leistungswert basiert aus Erfahrungswerten. Kann auch individuell niedriger sein.</remarks>
    Public ReadOnly Property MaxMainsConnectorPower() As Double
        Get
            ' Fixed value per connector, with the same fall-through to 0 as MaxCurrentPhase for
            ' unlisted connector values.
            Select Case m_MainsConnector
                Case SellatorBase.eMainsConnector.CEE16
                    Return 11040
                Case SellatorBase.eMainsConnector.CEE32
                    Return 22080
                Case SellatorBase.eMainsConnector.CEE63
                    Return 43570
                Case SellatorBase.eMainsConnector.CEE125
                    Return 86250
                Case SellatorBase.eMainsConnector.CEE189
                    Return 130410
            End Select
        End Get
    End Property


    Public Property AlarmContactInverse() As Boolean
        Get
            Return m_AlarmContactInverse
        End Get
        Set(ByVal NewMode As Boolean)
            'setup property 
            m_AlarmContactInverse = NewMode
            m_ChangesMade = True
        End Set
    End Property


    Public Property Alarm2ContactInverse() As Boolean
        Get
            Return m_Alarm2ContactInverse
        End Get
        Set(ByVal NewMode As Boolean)
            'setup property 
            m_Alarm2ContactInverse = NewMode
            m_ChangesMade = True
        End Set
    End Property

    Public Property ExternalReductionInverse() As Boolean
        Get
            Return m_ExternalReductionInverse
        End Get
        Set(ByVal NewMode As Boolean)
            'setup property
            m_ExternalReductionInverse = NewMode
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property DeviceInitNessassary() As Boolean
        Get
            ' The file-less constructor stores "None", so a newly created settings file reports
            ' that initialisation is needed until InitDevice stores a real serial number. The
            ' comparison ignores case.
            Return SerialNumber.ToUpper() = "NONE"
        End Get
    End Property

    Public Property StartType() As SellatorBase.eStartType
        Get
            Return m_StartType
        End Get
        Set(ByVal NewMode As SellatorBase.eStartType)
            'setup properties
            m_StartType = NewMode
            m_ChangesMade = True
        End Set
    End Property

    Public Property LanguageNo() As Integer
        Get
            Return m_Language
        End Get
        Set(ByVal NewLanguageNo As Integer)
            'Change Language Setting
            m_Language = NewLanguageNo
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' Unlike most setters, this one calls Save at once, so every change of the last tool file name
    ''' also writes all other pending settings.
    ''' </summary>
    Public Property LastToolFileName() As String
        Get
            Return m_LastToolFileName
        End Get
        Set(ByVal value As String)
            m_LastToolFileName = value
            Save()
        End Set
    End Property
    Public Property PowerCutOff() As Boolean
        Get
            Return m_PowerCutOff
        End Get
        Set(ByVal value As Boolean)
            m_PowerCutOff = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' m_NVS_Port is an Object holding the string "7350". It is converted to Integer here, and
    ''' nothing else assigns it.
    ''' </summary>
    Public ReadOnly Property NVSPort() As Integer
        Get
            Return m_NVS_Port
        End Get
    End Property
    ''' <summary>
    ''' The getter converts the Object field back to String. ReadXMLFile fills it from
    ''' "NVSIPADDRESS".
    ''' </summary>
    Public Property NVSAddress() As String
        Get
            Return m_NVS_Address
        End Get
        Set(ByVal value As String)
            m_NVS_Address = value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' Unlike NVSAddress, this setter does not mark the settings as changed.
    ''' </summary>
    Public Property NVSSubNetMask() As String
        Get
            Return m_NVS_SubNetMask
        End Get
        Set(ByVal value As String)
            m_NVS_SubNetMask = value
        End Set
    End Property
    ''' <summary>
    ''' Lets callers decide whether Save is needed. It stays True after a backup restore until the
    ''' next Save.
    ''' </summary>
    Public ReadOnly Property ChangesMade() As Boolean
        Get
            Return m_ChangesMade
        End Get
    End Property
    Public Property SensorType() As SellatorBase.eSensorType
        Get
            Return m_SensorType
        End Get
        Set(ByVal value As SellatorBase.eSensorType)
            m_SensorType = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property AlarmContactOnLeak() As Boolean
        Get
            Return m_AlarmContactOnLeak
        End Get
        Set(ByVal value As Boolean)
            m_AlarmContactOnLeak = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property SendDebugMessages() As Boolean
        Get
            Return m_SendDebugMessages
        End Get
        Set(ByVal value As Boolean)
            m_SendDebugMessages = value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Read-only to callers; see the field for the only places that assign it.
    ''' </summary>
    Public ReadOnly Property IgnoreWatchDogError() As Boolean
        Get
            Return m_IgnoreWatchDogError
        End Get
    End Property

    Public Property isUSBLogonPossible() As Boolean
        Get
            Return m_isUSBLogonPossible
        End Get
        Set(ByVal value As Boolean)
            m_isUSBLogonPossible = value
            m_ChangesMade = True
        End Set
    End Property

#End Region

#Region "New / Load / Save"


    ''' <summary>
    ''' Builds settings in memory without reading or writing a file. The settings file path is a
    ''' file named "System" next to the executing assembly, and it is only written if Save is later
    ''' called.
    ''' </summary>
    Public Sub New(ByVal language As Integer)
        ' The zone count is given this placeholder value; the file-less path of the other
        ' constructor uses 8 instead.
        m_DeviceZoneCount = 999
        ' ReDim takes an upper bound, and the loop below fills indexes 0 to DMS_Max_IPs - 1 with
        ' the single DMS address and mask as defaults.
        ReDim m_DMS_MultipleIPList(DMS_Max_IPs)
        ReDim m_DMS_MultipleSubList(DMS_Max_IPs)
        For count As Integer = 0 To DMS_Max_IPs - 1
            m_DMS_MultipleIPList(count) = m_DMS_IPAdress
            m_DMS_MultipleSubList(count) = m_DMS_SubNetMask
        Next
        m_Filename = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "System")
        ' Goes through the property rather than the field, so ChangesMade is already True when
        ' this constructor returns.
        LanguageNo = language
    End Sub

    ''' <summary>
    ''' Loads the given settings file if it exists. Otherwise it fills in factory defaults and
    ''' creates the file at once with Save.
    ''' </summary>
    Friend Sub New(ByVal SettingFileName As String)
        m_Filename = SettingFileName
        ' The DMS lists are filled with defaults before Load, so list slots that the file does not
        ' supply keep the single DMS address and mask.
        ReDim m_DMS_MultipleIPList(DMS_Max_IPs)
        ReDim m_DMS_MultipleSubList(DMS_Max_IPs)
        For count As Integer = 0 To DMS_Max_IPs - 1
            m_DMS_MultipleIPList(count) = m_DMS_IPAdress
            m_DMS_MultipleSubList(count) = m_DMS_SubNetMask
        Next
        If File.Exists(m_Filename) Then
            'Reads the settings from the file
            m_FirstDisplayZoneNo = 1
            ' First zone and sensor type are preset before Load so a file without those attributes
            ' still gives zone 1 and type J.
            m_SensorType = SellatorBase.eSensorType.Typ_J
            ' Load can throw if the main file and every backup fail; the exception then leaves the
            ' constructor.
            Load()
        Else
            'Define and save new settings in this class
            m_PW_Level_1 = CONSTDefault_PW_Level_1
            m_PW_Level_2 = CONSTDefault_PW_Level_2
            m_PW_Level_3 = CONSTDefault_PW_Level_3
            m_PWChangesAllowed = True
            ' This marker is what DeviceInitNessassary checks for.
            m_SerialNumber = "None"
            m_DeviceZoneCount = 8
            m_Language = 1
            m_AlarmContactInverse = False
            m_Alarm2ContactInverse = False
            m_ExternalReductionInverse = False

            m_AlarmContactOnLeak = True
            m_MainsVoltage = 230
            m_MainsFrequency = SellatorBase.eMainFrequency.Hz50
            ' Factory choices for a new file: 230 V, 50 Hz, NoDiag start, Celsius and the user
            ' level.
            m_StartType = SellatorBase.eStartType.NoDiag
            m_LastToolFileName = ""
            m_TempUnit = SellatorBase.eTempUnit.tuCelsius
            m_StartUserLevel = SellatorBase.eUserLevel.ulUser
            m_isDeviceJustStarted = True
            m_IgnoreWatchDogError = False
            m_ProtocolSerial = 0
            m_ProtocolSettingsSerial = ""
            m_FirstDisplayZoneNo = 1
            m_SensorType = SellatorBase.eSensorType.Typ_J
            m_DeviceID = 1
            m_isUSBLogonPossible = True
            m_PowerCutOff = False

            ' -1 is the default for both temperature-writer scales, and the field initializers use
            ' the same value.
            m_TempWriterScaleTimeSec = -1
            m_TempWriterScaleTemp = -1

            m_Alarm2ContactUse = SellatorBase.eAlarmContactTwoUse.BoostAlarm
            m_StartTimerDateTime = DateTime.MinValue

            ' Writes the defaults so that the next start finds a file and takes the Load path;
            ' Save also clears ChangesMade.
            Save()
        End If

    End Sub

    Public Property DMSPort() As Integer
        Get
            Return m_DMS_Port
        End Get
        Set(ByVal value As Integer)
            m_DMS_Port = value
            m_ChangesMade = True
        End Set
    End Property
    Public Property DMSIpAdress() As String
        Get
            Return m_DMS_IPAdress
        End Get
        Set(ByVal value As String)
            m_DMS_IPAdress = value
            m_ChangesMade = True
        End Set
    End Property
    Public Property DMSSubNetMask() As String
        Get
            Return m_DMS_SubNetMask
        End Get
        Set(ByVal value As String)
            m_DMS_SubNetMask = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Holds a count only. The address lists themselves are kept in the multiple-IP and subnet
    ''' arrays.
    ''' </summary>
    Public Property DMSAdditionalIPs() As Integer
        Get
            Return m_DMS_AdditionalIPs
        End Get
        Set(ByVal value As Integer)
            m_DMS_AdditionalIPs = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property TempWriterScaleTimeSec() As Integer
        Get
            Return m_TempWriterScaleTimeSec
        End Get
        Set(ByVal value As Integer)
            m_TempWriterScaleTimeSec = value
            m_ChangesMade = True
        End Set
    End Property
    Public Property TempWriterScaleTemp() As Integer
        Get
            Return m_TempWriterScaleTemp
        End Get
        Set(ByVal value As Integer)
            m_TempWriterScaleTemp = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property ExternalReductionLockIn() As Boolean
        Get
            Return m_ExternalReductionLockIn
        End Get
        Set(ByVal value As Boolean)
            m_ExternalReductionLockIn = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property DeviceMappingNumber() As UInteger
        Get
            Return m_DeviceMappingNumber
        End Get
        Set(ByVal value As UInteger)
            m_DeviceMappingNumber = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property UserMachineName() As String
        Get
            Return m_UserMachineName
        End Get
        Set(ByVal value As String)
            m_UserMachineName = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property LocationName() As String
        Get
            Return m_LocationName
        End Get
        Set(ByVal value As String)
            m_LocationName = value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Set by Load: Ok after a good main file, Backup_Restored when a backup had to be read,
    ''' AllFailed just before ReadBackup throws.
    ''' </summary>
    Public ReadOnly Property LoadIniStatus() As eLoadIniStatus
        Get
            Return m_LoadIniStatus
        End Get
    End Property

    ''' <summary>
    ''' The setter does not mark the settings as changed; the value is persisted as
    ''' "MonitorInterface" and read back with Boolean.Parse.
    ''' </summary>
    Public Property MonitorInterfaceSetting() As Boolean
        Get
            Return m_MonitorInterfaceSetting
        End Get
        Set(ByVal value As Boolean)
            m_MonitorInterfaceSetting = value
            'Probably no changes record needed
        End Set
    End Property

    ''' <summary>
    ''' True only when the monitor setting is on and at least one of the serial or Ethernet protocol
    ''' codes is non-zero. For example, setting on with serial 0 and Ethernet 2 gives True; setting
    ''' off always gives False.
    ''' </summary>
    Public ReadOnly Property MonitorInterfaceAktive() As Boolean
        Get
            ''Serial Monitor Settings are active if the aktive ProtocolCode is > 1 (<0 isnt allow)
            'Ethernet ist now also allowed zero=disabel , choose ProtocolTCP here if NVS is the default!
            If m_MonitorInterfaceSetting AndAlso ((ProtocolEthernet <> 0) Or ProtocolSerial <> 0) Then
                Return True
            Else : Return False
            End If
        End Get
    End Property

    '  New DMS Compatible Changes
    Public ReadOnly Property DmsDisplayStrings() As String()
        Get
            ' Builds one label per DMS slot, numbered from 1 to match what users see; index 0 in
            ' the lists is labelled "DMS 1".
            Dim returnValue As New List(Of String)
            For count As Integer = 1 To DMS_Max_IPs
                returnValue.Add("DMS " & count.ToString)
            Next
            Return returnValue.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Converts the Object field to String. The values are persisted as "SerialOPCUA_IP" and
    ''' "SerialOPCUA_Subnet".
    ''' </summary>
    Public Property SerialOPCUA_IP() As String
        Get
            Return m_SerialOPCUA_IP
        End Get
        Set(ByVal value As String)
            m_SerialOPCUA_IP = value
            m_ChangesMade = True
        End Set
    End Property


    Public Property SerialOPCUA_Subnet() As String
        Get
            Return m_SerialOPCUA_Subnet
        End Get
        Set(ByVal value As String)
            m_SerialOPCUA_Subnet = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Copies the given file over ModBusFTP.def in the system path. It does not reload, so the
    ''' in-memory FTP values only change after LoadModbusFTPSettings runs again.
    ''' </summary>
    Public Function ImportModbusFTPSettings(ByVal ModbusFTPSettingsINIFile As FileInfo) As Boolean
        If ModbusFTPSettingsINIFile.Exists Then
            ModbusFTPSettingsINIFile.CopyTo(System.IO.Path.Combine(clsMain.SystemPath.FullName, ModBusFTPDefinitionFilename), True)
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' JetMaster V1 Settings werden importiert, die Gespeichert Version post dann auf V1 flashen
    ''' Das File dier EXE befindet sich unter C:\JetMaster V 1\System\Velrafen.ini
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ImportJETmasterV1SystemFile(ByVal OldSysINIFile As FileInfo) As Boolean
        ' Reads an older element-based settings file in which each setting is an element whose
        ' text holds the value, then saves the result in the current format.
        Dim xmlr As XmlTextReader = Nothing
        Try
            xmlr = New XmlTextReader(OldSysINIFile.FullName)
            ' With the resolver set to Nothing, the reader does not fetch external entities or
            ' DTDs while parsing the imported file.
            xmlr.XmlResolver = Nothing
            ' Each recognised element is followed by one extra Read that moves the reader onto its
            ' text node, and Value then holds the setting.
            While xmlr.Read
                Select Case xmlr.NodeType
                    Case XmlNodeType.Element

                        ' XML-Methode wird ohne Rücksicht auf Groß- und Kleinschreibung der Elementnamen die Übereinstimmung mit 
                        ' Element- bzw. Attributnamen überprüfen.
                        Select Case xmlr.Name.ToUpper
                            ' Assigned through implicit conversion from the text, so a non-numeric
                            ' value throws and the import ends in the Catch with False.
                            Case "ZonenAnzahl".ToUpper
                                xmlr.Read()
                                m_DeviceZoneCount = xmlr.Value
                            ' Values above 8 are replaced by language 2; values from 0 to 8 are
                            ' taken as they are.
                            Case "Sprache".ToUpper
                                xmlr.Read()
                                'Bug heiß so in original
                                If CInt(xmlr.Value) > 8 Then
                                    LanguageNo = 2
                                Else : LanguageNo = xmlr.Value
                                End If

                            Case "Netzspannung".ToUpper
                                xmlr.Read()
                                MainsVoltage = xmlr.Value
                            ' Only 50 and 60 change the frequency; any other number leaves the
                            ' current setting untouched.
                            Case "Netzfrequenz".ToUpper
                                xmlr.Read()
                                Dim value As Integer = xmlr.Value
                                If value = 50 Then
                                    MainsFrequency = SellatorBase.eMainFrequency.Hz50
                                ElseIf value = 60 Then
                                    MainsFrequency = SellatorBase.eMainFrequency.Hz60
                                End If
                            ' Only a value of 1 selects level zero; every other number selects the
                            ' user level.
                            Case "StartLevel0".ToUpper
                                xmlr.Read()
                                If CInt(xmlr.Value) = 1 Then
                                    StartUserLevel = SellatorBase.eUserLevel.ulLevelZero
                                Else : StartUserLevel = SellatorBase.eUserLevel.ulUser
                                End If
                            ' 0 selects Celsius, and any other number selects Fahrenheit.
                            Case "Einheit".ToUpper
                                xmlr.Read()
                                Dim TempValue As Integer = xmlr.Value()
                                If TempValue = 0 Then
                                    TempUnit = SellatorBase.eTempUnit.tuCelsius
                                Else : TempUnit = SellatorBase.eTempUnit.tuFahrenheit
                                End If
                            ' Compared with the upper-cased element name like the other cases;
                            ' "SN" is already upper case, so no ToUpper is needed here.
                            Case "SN"
                                xmlr.Read()
                                m_SerialNumber = xmlr.Value
                            ' Only 1 makes the alarm contact inverse; every other number clears
                            ' it.
                            Case "Alarmkontakt".ToUpper
                                xmlr.Read()
                                m_AlarmContactInverse = CInt(xmlr.Value) = 1
                        End Select
                End Select
            End While
            xmlr.Close()

            ' Persists the imported values in the current XML format; Save also clears the dirty
            ' flag that the property setters set.
            Save()
            Return True
        Catch ex As Exception
            ' Values assigned before the failing element stay in memory but are not saved, and the
            ' method returns False.
            If xmlr IsNot Nothing Then
                xmlr.Close()
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the main file, falls back to the numbered backups if that fails, and then loads the
    ''' two side definition files.
    ''' </summary>
    Private Sub Load()
        'Defaults, that are not altert from the ini file
        m_isDeviceJustStarted = True
        ' These fields are reset before reading so that values missing from the file take these
        ' defaults and not values from an earlier read.
        m_AlarmContactOnLeak = True
        m_MainsConnector = SellatorBase.eMainsConnector.CEE16
        m_StartUserLevel = SellatorBase.eUserLevel.ulUser
        'try to readfile from file, if no error - file is correct.
        Dim ReadSuccesfull As Boolean = ReadXMLFile(m_Filename)
        'If Reading of main file wasn't OK, try to read the Backup, if necessary backups
        If ReadSuccesfull = True Then
            ' A clean read means memory matches the file, so nothing is pending.
            m_ChangesMade = False
            m_LoadIniStatus = eLoadIniStatus.Ok
        Else
            'load Status
            m_LoadIniStatus = eLoadIniStatus.Backup_Restored

            ' ReadXMLFile may have applied some attributes before failing; the backup read then
            ' overwrites those it contains. ReadBackup throws if nothing can be read.
            ReadBackup()
            ' Marked dirty so that the caller can see the main file still holds unreadable data
            ' and should be rewritten by Save.
            m_ChangesMade = True
        End If

        ' Runs after either path; missing definition files simply leave the built-in values in
        ' place.
        LoadModbusFTPSettings()

        LoadMoxaSettings()

    End Sub

    ''' <summary>
    ''' Returns True only if the whole file parsed. Values are applied to the fields as they are
    ''' met, so a failure partway through leaves the earlier ones set.
    ''' </summary>
    Private Function ReadXMLFile(ByVal filename As String) As Boolean
        Dim xmlr As XmlReader = Nothing
        Dim tmpCount As Integer
        Dim tempInt, protokollcode As Integer
        Try
            xmlr = New XmlTextReader(filename)
            ' Stops the reader from resolving external resources while reading the settings file.
            DirectCast(xmlr, XmlTextReader).XmlResolver = Nothing
            With xmlr
                While .Read

                    ' Only the SystemSettings element is acted on; the root element and any others
                    ' are passed over.
                    Select Case .NodeType

                        ' element (tag)
                        Case XmlNodeType.Element
                            'Start of majony of elements
                            Select Case .Name.ToUpper()
                                Case "SYSTEMSETTINGS"
                                    ' The loop steps through the element's attributes with
                                    ' MoveToNextAttribute and dispatches on each upper-cased name,
                                    ' so the order of attributes in the file only matters where
                                    ' cases depend on each other.
                                    For tmpCount = 0 To .AttributeCount
                                        'Read Attributes
                                        .MoveToNextAttribute()
                                        Select Case .Name.ToUpper()

                                            Case "PW_LEVEL_1"
                                                m_PW_Level_1 = .Value
                                            Case "PW_LEVEL_2"
                                                m_PW_Level_2 = .Value
                                            Case "PW_LEVEL_3"
                                                m_PW_Level_3 = .Value
                                            Case "USBLOGON"
                                                ' Boolean attributes count as true only when the
                                                ' text equals "True" ignoring case; anything else,
                                                ' including "1", reads as false.
                                                m_isUSBLogonPossible = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "SERIALNUMBER"
                                                m_SerialNumber = .Value
                                            Case "DEVICEZONECOUNT"
                                                ' Numeric attributes use implicit conversion from
                                                ' text, so one non-numeric value throws and sends
                                                ' the whole read to the Catch.
                                                m_DeviceZoneCount = .Value
                                            Case "LANGUAGE"
                                                m_Language = .Value
                                            Case "ALARMCONTACTINVERSE"
                                                m_AlarmContactInverse = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "ALARM2CONTACTINVERSE"
                                                m_Alarm2ContactInverse = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "ALARM2CONTACTUSE"
                                                ' The integer text is converted straight to the
                                                ' enum, matching how WriteXMLToFile stores it with
                                                ' CInt.
                                                m_Alarm2ContactUse = .Value
                                            Case "EXTERNALREDUCTIONINVERSE"
                                                m_ExternalReductionInverse = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "ALARMCONTACTONLEAK"
                                                m_AlarmContactOnLeak = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "MAINSVOLTAGE"
                                                m_MainsVoltage = .Value
                                            Case "MAINSFREQUENCY"
                                                ' Accepts only 50 or 60, and any other number falls
                                                ' back to 50 Hz. A non-numeric value throws here
                                                ' too.
                                                Select Case CInt(.Value)
                                                    Case 50
                                                        m_MainsFrequency = SellatorBase.eMainFrequency.Hz50
                                                    Case 60
                                                        m_MainsFrequency = SellatorBase.eMainFrequency.Hz60
                                                    Case Else
                                                        m_MainsFrequency = SellatorBase.eMainFrequency.Hz50
                                                End Select
                                            Case "MAINSCONNECTOR"


                                                ' Accepts both small index values and the ampere
                                                ' ratings 16, 32 and 63. A value that matches no
                                                ' Case leaves the CEE16 default set by Load.
                                                tempInt = .Value
                                                Select Case tempInt
                                                    Case 0, 16
                                                        m_MainsConnector = SellatorBase.eMainsConnector.CEE16
                                                    Case 1, 32
                                                        m_MainsConnector = SellatorBase.eMainsConnector.CEE32
                                                    Case 2, 63
                                                        m_MainsConnector = SellatorBase.eMainsConnector.CEE63
                                                    Case 3
                                                        m_MainsConnector = SellatorBase.eMainsConnector.CEE125
                                                    Case 4
                                                        m_MainsConnector = SellatorBase.eMainsConnector.CEE189
                                                End Select
                                            Case "STARTTYPE"
                                                m_StartType = .Value
                                            Case "SENSORTYPE"
                                                m_SensorType = .Value
                                            Case "TEMPUNIT"
                                                m_TempUnit = .Value
                                            ' Legacy flag that can only lower the start level to
                                            ' level zero. If "STARTUSERLEVEL" follows it in the
                                            ' file, that value wins.
                                            Case "STARTWITHLEVELZERO"
                                                If .Value.ToUpper = Boolean.TrueString.ToUpper Then
                                                    m_StartUserLevel = SellatorBase.eUserLevel.ulLevelZero
                                                End If
                                            Case "STARTUSERLEVEL"
                                                m_StartUserLevel = .Value
                                            Case "LASTTOOLFILENAME"
                                                m_LastToolFileName = .Value
                                            Case "IGNOREWATCHDOGERROR"
                                                m_IgnoreWatchDogError = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "SENDDEBUGMESSAGES"
                                                m_SendDebugMessages = (.Value.ToUpper = Boolean.TrueString.ToUpper)

                                            ' Legacy single protocol code: values up to 4 become
                                            ' the serial protocol, while 5 moves to Ethernet
                                            ' protocol 1 and turns serial off. The code is
                                            ' remembered for "PROTOCOLSETTINGS".
                                            Case "PROTOCOL"
                                                m_OldProtokoll = .Value
                                                If CInt(.Value) <= 4 Then
                                                    m_ProtocolSerial = .Value
                                                ElseIf CInt(.Value) = 5 Then
                                                    m_ProtocolSerial = 0
                                                    m_ProtocolEthernet = 1
                                                End If
                                            ' Routes the legacy settings string by the remembered
                                            ' code, so it must come after "PROTOCOL". If it comes
                                            ' first, the code is still 0 and the string goes to
                                            ' the serial settings.
                                            Case "PROTOCOLSETTINGS"
                                                'Old Variante, noch erkennen in welchem Format die Variante geschrieben ist und
                                                'Serial oder ethernet hier zu suchen.
                                                If m_OldProtokoll <= 4 Then 'Serial
                                                    m_ProtocolSettingsSerial = .Value
                                                ElseIf m_OldProtokoll = 5 Then 'Ethernet
                                                    m_ProtocolSettingsEthernet = .Value
                                                End If
                                            ' Attributes written by the current WriteXMLToFile.
                                            ' When they appear after the legacy ones, they
                                            ' override what the legacy cases set.
                                            Case "PROTOCOLSERIAL"
                                                m_ProtocolSerial = .Value
                                            Case "PROTOCOLSETTINGSSERIAL"
                                                m_ProtocolSettingsSerial = .Value
                                            Case "PROTOCOLETHERNET"
                                                m_ProtocolEthernet = .Value


                                            Case "PROTOCOLSETTINGSETHERNET"
                                                m_ProtocolSettingsEthernet = .Value
                                            Case "PROTOCOLFIRSTZONENO"
                                                m_FirstDisplayZoneNo = .Value
                                            Case "PROTOCOLDEVICEID"
                                                m_DeviceID = .Value

                                            ' When true, this forces Ethernet protocol 2 with the
                                            ' "FTP-Settings" settings name. A later
                                            ' "PROTOCOLETHERNET" attribute still overrides it.
                                            Case "ISMODBUSTCPIPACTIV"
                                                m_isStandardProtocolActiv = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                                'Default Values Einstellung
                                                If m_isStandardProtocolActiv = True Then
                                                    m_ProtocolEthernet = 2
                                                    m_ProtocolSettingsEthernet = "FTP-Settings"
                                                End If
                                            Case "POWERCUTOFF"
                                                m_PowerCutOff = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "NVSIPADDRESS"
                                                m_NVS_Address = .Value

                                            Case "NetworkInterface".ToUpper
                                                m_NetworkInterface = .Value

                                            Case "NVSSUBNETMASK"
                                                m_NVS_SubNetMask = .Value

                                            Case "PWCHANGESALLOWED"
                                                m_PWChangesAllowed = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "TEMPWRITERSCALETIME"
                                                m_TempWriterScaleTimeSec = .Value
                                            Case "TEMPWRITERSCALETEMP"
                                                m_TempWriterScaleTemp = .Value
                                            Case "EXTERNALREDUCTIONLOCKIN"
                                                ' Converted implicitly from the text WriteXMLToFile
                                                ' produced from the Boolean, so "True" and "False"
                                                ' round-trip.
                                                m_ExternalReductionLockIn = .Value

                                                ' DMS values
                                            Case "DMSIPADDRESS"
                                                m_DMS_IPAdress = .Value
                                            Case "DMSSUBNETMASK"
                                                m_DMS_SubNetMask = .Value
                                            ' Only the count of extra addresses; the address lists
                                            ' themselves come from the DMS_Multiple attributes.
                                            Case "DMSADDITIONALADDRESSES"
                                                m_DMS_AdditionalIPs = .Value
                                            Case "LocationName".ToUpper
                                                m_LocationName = .Value
                                            Case "UserMachineName".ToUpper
                                                m_UserMachineName = .Value
                                            Case "DeviceMappingNumber".ToUpper
                                                ' UInteger.Parse throws on a negative or non-numeric
                                                ' value, and that fails the whole read.
                                                m_DeviceMappingNumber = UInteger.Parse(.Value)
                                            Case "MonitorInterface".ToUpper
                                                ' Boolean.Parse accepts only true or false text; any
                                                ' other value fails the whole read.
                                                m_MonitorInterfaceSetting = Boolean.Parse(.Value)

                                            Case "StartTimerDateTime".ToUpper
                                                ' Written with DateTime.ToString and read with
                                                ' CDate, so both sides follow the current culture
                                                ' settings.
                                                m_StartTimerDateTime = CDate(.Value)
                                            Case "ToolServerIP".ToUpper
                                                m_ToolServerIP = .Value
                                            ' Legacy flag that can only switch the tool server to
                                            ' forced; a false value leaves the current mode alone.
                                            Case "UseOnlyServerTools".ToUpper
                                                If Boolean.Parse(.Value) Then
                                                    m_ForceToolServer = SellatorBase.eForceToolServer.ForceToolServer
                                                End If
                                            Case "ForceToolServer".ToUpper
                                                ' A value that is not a valid unsigned number is
                                                ' swallowed here, and the previous mode stays set
                                                ' without failing the read.
                                                Try
                                                    m_ForceToolServer = CType(CUInt(.Value), SellatorBase.eForceToolServer)
                                                Catch ex As Exception

                                                End Try
                                            Case "DefaultGateway".ToUpper
                                                m_DefaultGateway = .Value
                                            Case "DMS_SelectedIPIndex".ToUpper
                                                ' Parsed as UInteger before being stored in the
                                                ' Integer field, so a negative value fails the whole
                                                ' read.
                                                m_DMS_SelectedIPIndex = UInteger.Parse(.Value)

                                            Case "DMS_MultipleIPList".ToUpper
                                                Try
                                                    ' The list is stored as one semicolon-joined string.
                                                    ' Leading parts overwrite list entries by index up
                                                    ' to DMS_Max_IPs, entries without a part keep their
                                                    ' defaults, and errors are swallowed.
                                                    Dim SubValues As String() = .Value.Split(";")
                                                    If Not SubValues Is Nothing Then
                                                        For valuecount As Integer = 0 To DMS_Max_IPs - 1
                                                            If SubValues.Length - 1 > valuecount Then
                                                                m_DMS_MultipleIPList(valuecount) = SubValues(valuecount)
                                                            End If
                                                        Next
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            Case "DMS_MultipleSubList".ToUpper
                                                Try
                                                    ' Same splitting rule as the IP list, applied to the
                                                    ' subnet masks, so the two lists stay aligned by
                                                    ' index.
                                                    Dim SubValues As String() = .Value.Split(";")
                                                    If Not SubValues Is Nothing Then
                                                        For valuecount As Integer = 0 To DMS_Max_IPs - 1
                                                            If SubValues.Length - 1 > valuecount Then
                                                                m_DMS_MultipleSubList(valuecount) = SubValues(valuecount)
                                                            End If
                                                        Next
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            Case "SerialOPCUA_IP".ToUpper
                                                m_SerialOPCUA_IP = .Value
                                            Case "SerialOPCUA_Subnet".ToUpper
                                                m_SerialOPCUA_Subnet = .Value
                                        End Select

                                    Next


                            End Select
                    End Select
                End While
                ' Closing inside the Try; on failure the Catch below closes the reader instead.
                .Close()
            End With
            Return True
        Catch
            ' The nested Try keeps a failing Close, or a reader that was never created, from
            ' hiding the False result.
            Try
                xmlr.Close()
            Catch
            End Try
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses ModBusFTP.def as KEY=VALUE lines. Returns False without changing anything when the
    ''' file is missing and True after reading it.
    ''' </summary>
    Public Function LoadModbusFTPSettings() As Boolean
        Dim ModBusFTPDefinitionLnkFile As New System.IO.FileInfo(Path.Combine(clsMain.SystemPath.FullName, ModBusFTPDefinitionFilename))
        If ModBusFTPDefinitionLnkFile.Exists = True Then

            ' The reader is only closed after the loop finishes, so an exception while reading
            ' leaves it open.
            Dim FileReader As StreamReader = ModBusFTPDefinitionLnkFile.OpenText
            Dim tmp_line As String
            While Not (FileReader.EndOfStream)
                tmp_line = FileReader.ReadLine
                If tmp_line <> "" Then
                    ' A line must split into exactly two parts, so a value that itself contains
                    ' "=" makes the line be skipped.
                    Dim SplitData() As String = tmp_line.Split("=")
                    If SplitData.Count = 2 Then
                        If SplitData(0) <> "" AndAlso SplitData(1) <> "" Then 'Unimportant
                            ' Keys are compared upper-cased and trimmed, and values are trimmed,
                            ' so " username = x " sets the username to "x". Unknown keys are
                            ' ignored.
                            Select Case SplitData(0).ToUpper.Trim
                                Case "SERVERNAME"
                                    Me.m_FTP_Server = SplitData(1).Trim
                                Case "USERNAME"
                                    Me.m_FTP_Username = SplitData(1).Trim
                                Case "USERPASSWORD"
                                    Me.m_FTP_UserPassword = SplitData(1).Trim
                                Case "STARTDIRECTORY"
                                    Me.m_FTP_StartDirectrory = SplitData(1).Trim
                            End Select
                        End If
                    End If
                End If
            End While
            FileReader.Close()
            FileReader = Nothing
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Same KEY=VALUE format as the FTP file, reading only IPADDRESS and PORT into the fields that
    ''' MoxaIp and MoxaPort return.
    ''' </summary>
    Public Function LoadMoxaSettings() As Boolean
        Dim MoxaDefinitionLnkFile As New System.IO.FileInfo(Path.Combine(clsMain.SystemPath.FullName, MoxaDefinitionFilename))
        If MoxaDefinitionLnkFile.Exists = True Then

            Dim FileReader As StreamReader = MoxaDefinitionLnkFile.OpenText
            Dim tmp_line As String
            While Not (FileReader.EndOfStream)
                tmp_line = FileReader.ReadLine
                If tmp_line <> "" Then
                    Dim SplitData() As String = tmp_line.Split("=")
                    If SplitData.Count = 2 Then
                        If SplitData(0) <> "" AndAlso SplitData(1) <> "" Then 'Unimportant
                            Select Case SplitData(0).ToUpper.Trim
                                Case "IPADDRESS"
                                    Me.m_Moxa_IP = SplitData(1).Trim
                                Case "PORT"
                                    Me.m_Moxa_Port = SplitData(1).Trim
                            End Select
                        End If
                    End If
                End If
            End While
            FileReader.Close()
            FileReader = Nothing
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Keeps a ring of five numbered copies in the Backup folder under the application's System
    ''' directory. This ring is separate from the single Backup.xml that Save keeps beside the
    ''' settings file.
    ''' </summary>
    Public Sub CreateBackupIni()
        Dim BackupPath As String = Path.Combine(clsMain.Base.ApplicationPath, "System")
        BackupPath = Path.Combine(BackupPath, "Backup")
        Dim BackupPathDirInfo As New DirectoryInfo(BackupPath)
        If BackupPathDirInfo.Exists = False Then
            BackupPathDirInfo.Create()
        End If

        ' Writes into the first missing slot. If all five files exist, nothing is written at all.
        For count As Integer = 1 To 5
            If File.Exists(Path.Combine(BackupPath, "Velrafen-" & count)) = False Then
                'Create the new file
                Me.WriteXMLToFile(New FileInfo(Path.Combine(BackupPath, "Velrafen-" & count)))
                ' Delete the old file
                Dim NextFile As FileInfo
                ' After writing, the next slot is deleted, with slot 5 wrapping round to 1, so one
                ' gap always marks where the next write goes and the slot before it holds the
                ' newest copy. Trace: writing 3 deletes 4; writing 5 deletes 1.
                If count = 5 Then
                    NextFile = New FileInfo(Path.Combine(BackupPath, "Velrafen-" & "1"))
                Else
                    NextFile = New FileInfo(Path.Combine(BackupPath, "Velrafen-" & count + 1))
                End If
                If NextFile.Exists = True Then
                    NextFile.Delete()
                End If
                ' Fertig, daher wird die Schleife unterbrochen
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the newest ring copy by looking for the first gap and reading the slot just before it,
    ''' then falls back to older copies by deleting unreadable ones.
    ''' </summary>
    Private Sub ReadBackup()
        Dim vfi As String
        vfi = System.Reflection.Assembly.GetExecutingAssembly().GetName.CodeBase

        Dim BackupPath As String = Path.Combine(clsMain.Base.ApplicationPath, "System")
        BackupPath = Path.Combine(BackupPath, "Backup")
        ' Starts at slot 5 so that a gap at slot 1 picks slot 5, which is the newest after the
        ' ring wraps round.
        Dim LastBackupPath As String = Path.Combine(BackupPath, "Velrafen-" & "5")
        ' Trace: slots 1, 2, 4 and 5 exist and 3 is missing, so slot 2 is read.
        For count As Integer = 1 To 5
            If File.Exists(Path.Combine(BackupPath, "Velrafen-" & count)) = True Then
                LastBackupPath = Path.Combine(BackupPath, "Velrafen-" & count)
            Else
                ' If the slot before the gap does not exist either, the scan goes on, and later
                ' existing slots become the candidate for the next gap.
                If File.Exists(LastBackupPath) Then
                    ' ReadXMLFile applies values directly to the fields, so a successful read here
                    ' fills the instance without a second step.
                    If ReadXMLFile(LastBackupPath) = True Then
                        'File is now read
                        Exit Sub
                    Else
                        'Delete corrupt File
                        File.Delete(LastBackupPath)
                        ' Deleting the bad copy moves the first gap one slot earlier, so the
                        ' recursive call tries the next older copy. It ends when a copy reads or
                        ' none remain.
                        Me.ReadBackup()
                        Exit Sub
                    End If
                End If
            End If
        Next
        ' Reached when no gap led to a readable copy, for example with no backups at all or with
        ' all five slots filled. Load's exception then leaves the constructor.
        Me.m_LoadIniStatus = eLoadIniStatus.AllFailed
        ' invalid return
        Throw New Exception("No velrafen.ini found.")
    End Sub


    ''' <summary>
    ''' Writes the settings to a temporary file first and swaps it in afterwards, keeping the
    ''' previous file as Backup.xml in the same directory.
    ''' </summary>
    Public Sub Save()
        'create the temp file
        Dim CurFile As New FileInfo(m_Filename)
        'Delete Files
        Dim NewFile As New FileInfo(Path.Combine(CurFile.Directory.FullName, "Temp.xml"))
        ' A leftover Temp.xml from an earlier interrupted save is removed so that the writer
        ' starts an empty file.
        If NewFile.Exists = True Then
            NewFile.Delete()
        End If
        'creates the xml data
        WriteXMLToFile(NewFile)

        ' change the Temp-file to the ini and copy the ini to a backup
        NewFile.Refresh()
        ' NewFile is rebuilt for the same path; the MoveTo below uses this object.
        NewFile = New FileInfo(Path.Combine(CurFile.Directory.FullName, "Temp.xml"))
        'Datei wird vorher zu einem Backup
        Dim BackupFile As New FileInfo(Path.Combine(CurFile.Directory.FullName, "Backup.xml"))
        ' Only one Backup.xml is kept, and each save replaces it with the file that is about to be
        ' overwritten.
        If BackupFile.Exists = True Then
            BackupFile.Delete()
        End If
        ' The current file is copied away before it is deleted, and the new file is moved in only
        ' after the data has been fully written. An exception while writing therefore leaves the
        ' current file in place.
        If CurFile.Exists = True Then
            'Copy File to backup file
            CurFile.CopyTo(BackupFile.FullName)
            'Delete the current File
            CurFile.Delete()
        End If
        ' rename the temporary File to the final name
        NewFile.MoveTo(CurFile.FullName)

        'SettingsHasChanged. Saving is done
        m_ChangesMade = False

    End Sub

    ''' <summary>
    ''' Writes every persisted field as an attribute of one SystemSettings element. The attribute
    ''' names match the cases in ReadXMLFile once upper-cased, so renaming one on either side breaks
    ''' the round trip.
    ''' </summary>
    Private Sub WriteXMLToFile(ByVal NewFile As FileInfo)
        ' The file is written as UTF-16 through Encoding.Unicode. XmlTextReader detects this when
        ' the file is read back.
        Dim WriteINIFile As New XmlTextWriter(NewFile.FullName, System.Text.Encoding.Unicode)
        With WriteINIFile
            'Write Header
            .WriteStartDocument()
            ' Write anfang
            .WriteStartElement("telroZo")
            ' The root carries a version attribute, but ReadXMLFile does not look at it.
            .WriteAttributeString("Version", "1")
            'write Main Parameter
            .WriteStartElement("SystemSettings")

            .WriteAttributeString("PW_Level_1", m_PW_Level_1)
            .WriteAttributeString("PW_Level_2", m_PW_Level_2)
            .WriteAttributeString("PW_Level_3", m_PW_Level_3)
            .WriteAttributeString("USBLogon", m_isUSBLogonPossible.ToString)
            .WriteAttributeString("SerialNumber", m_SerialNumber)
            .WriteAttributeString("DeviceZoneCount", m_DeviceZoneCount.ToString)
            .WriteAttributeString("Language", m_Language.ToString)
            .WriteAttributeString("AlarmContactInverse", m_AlarmContactInverse.ToString)
            .WriteAttributeString("Alarm2ContactInverse", m_Alarm2ContactInverse.ToString)

            ' Enums are written as their integer values, and ReadXMLFile converts the text
            ' straight back to the enum.
            .WriteAttributeString("Alarm2ContactUse", CInt(m_Alarm2ContactUse).ToString)
            .WriteAttributeString("ExternalReductionInverse", m_ExternalReductionInverse.ToString)
            .WriteAttributeString("ExternalReductionLockIn", m_ExternalReductionLockIn)

            .WriteAttributeString("AlarmContactOnLeak", m_AlarmContactOnLeak.ToString)
            .WriteAttributeString("MainsVoltage", m_MainsVoltage.ToString)


            ' Only the two known frequencies are written; for any other enum value the attribute
            ' is left out, and reading then keeps whatever value the field already has.
            Select Case m_MainsFrequency
                Case SellatorBase.eMainFrequency.Hz50
                    .WriteAttributeString("MainsFrequency", "50")
                Case SellatorBase.eMainFrequency.Hz60
                    .WriteAttributeString("MainsFrequency", "60")
            End Select
            ' The integer is passed where a string is expected and is converted implicitly;
            ' ReadXMLFile accepts both index and ampere forms for this attribute.
            .WriteAttributeString("MainsConnector", CInt(m_MainsConnector))

            .WriteAttributeString("StartType", CInt(m_StartType))
            .WriteAttributeString("SensorType", CInt(m_SensorType).ToString)
            .WriteAttributeString("TempUnit", CInt(m_TempUnit).ToString)
            .WriteAttributeString("StartUserLevel", CInt(m_StartUserLevel).ToString)

            .WriteAttributeString("LastToolFileName", m_LastToolFileName)

            .WriteAttributeString("IgnoreWatchDogError", m_IgnoreWatchDogError.ToString)
            .WriteAttributeString("SendDebugMessages", m_SendDebugMessages.ToString)

            'New ProtokolWriting
            .WriteAttributeString("ProtocolSerial", m_ProtocolSerial.ToString)
            .WriteAttributeString("ProtocolsettingsSerial", m_ProtocolSettingsSerial)

            .WriteAttributeString("ProtocolEthernet", m_ProtocolEthernet.ToString)
            .WriteAttributeString("ProtocolsettingsEthernet", m_ProtocolSettingsEthernet)


            .WriteAttributeString("ProtocolFirstZoneNo", m_FirstDisplayZoneNo.ToString)
            .WriteAttributeString("ProtocolDeviceID", m_DeviceID.ToString)

            .WriteAttributeString("PWChangesAllowed", m_PWChangesAllowed.ToString)

            .WriteAttributeString("PowerCutOff", m_PowerCutOff.ToString)


            .WriteAttributeString("NVSIPAddress", CStr(m_NVS_Address))
            .WriteAttributeString("NVSSubNetMask", CStr(m_NVS_SubNetMask))
            .WriteAttributeString("NetworkInterface", Me.m_NetworkInterface)
            'additional DMS

            ' DMS New trying
            .WriteAttributeString("DMSIPAddress", m_DMS_IPAdress)
            .WriteAttributeString("DMSSubNetMask", m_DMS_SubNetMask)
            .WriteAttributeString("DMSAdditionalAddresses", CStr(m_DMS_AdditionalIPs))
            ' The lists are joined with ";" to match the Split in ReadXMLFile, so an address
            ' containing a semicolon would shift the entries that follow it.
            .WriteAttributeString("DMS_MultipleIPList", String.Join(";", m_DMS_MultipleIPList))
            .WriteAttributeString("DMS_MultipleSubList", String.Join(";", m_DMS_MultipleSubList))
            .WriteAttributeString("DMS_SelectedIPIndex", CStr(m_DMS_SelectedIPIndex))


            .WriteAttributeString("TempWriterScaleTime", m_TempWriterScaleTimeSec.ToString)
            .WriteAttributeString("TempWriterScaleTemp", m_TempWriterScaleTemp.ToString)

            .WriteAttributeString("LocationName", Me.m_LocationName)
            .WriteAttributeString("DeviceMappingNumber", Me.m_DeviceMappingNumber.ToString)
            .WriteAttributeString("UserMachineName", Me.m_UserMachineName)
            .WriteAttributeString("SerialOPCUA_IP", CStr(Me.m_SerialOPCUA_IP))
            .WriteAttributeString("SerialOPCUA_Subnet", CStr(Me.m_SerialOPCUA_Subnet))
            .WriteAttributeString("ForceToolServer", CInt(Me.m_ForceToolServer).ToString)

            .WriteAttributeString("DefaultGateway", Me.m_DefaultGateway.ToString)

            .WriteAttributeString("MonitorInterface", Me.m_MonitorInterfaceSetting.ToString)


            '- Timer data
            .WriteAttributeString("StartTimerDateTime", Me.m_StartTimerDateTime.ToString)
            ' Written last; attribute order matters only where reading depends on it, and
            ' WriteXMLToFile writes none of the legacy attributes.
            .WriteAttributeString("ToolServerIP", Me.m_ToolServerIP)

            ' Two WriteEndElement calls close SystemSettings and then the root element before the
            ' file is flushed and closed.
            .WriteEndElement()
            .WriteEndElement()

            .Flush()
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Copies the given file over the definition file in the system path. As with the FTP import,
    ''' the IP and port in memory only change after LoadMoxaSettings runs.
    ''' </summary>
    Public Function ImportMoxaSettings(ByVal MoxaSettingsINIFile As FileInfo) As Boolean
        If MoxaSettingsINIFile.Exists Then
            MoxaSettingsINIFile.CopyTo(System.IO.Path.Combine(clsMain.SystemPath.FullName, MoxaDefinitionFilename), True)
            Return True
        Else
            Return False
        End If
    End Function


#End Region
End Class
