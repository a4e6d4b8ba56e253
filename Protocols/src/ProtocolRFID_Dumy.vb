''' <summary>
''' Stands in for an RFID reader protocol behind IProtocol without opening any interface. The
''' constructor stores the protocol and interface types and the setting strings, and the read-only
''' properties hand them back unchanged. Init only sets the shared application type to Device and
''' reports success. Close does nothing, and no event is raised anywhere in this class, so
''' subscribers never receive data, errors or log text from it.
''' </summary>
Public Class ProtocolRFID_Dumy
    Implements IProtocol

#Region "Member"

    '--> ApplicationType ist Shared, also nicht doppelt vorhanden!
    Private m_SettingStrings As String
    Private m_DefaultSetting As String

    Private m_DeviceZoneCount As Integer
    Private m_DeviceID As Integer

    Private m_ProtocolTyp As Protocols.eProtocolTyp
    Private m_InterfaceTyp As Protocols.eInterfaceTyp

    ''' <summary>
    ''' Shared by Name and by ToString, so both report the same reader name.
    ''' </summary>
    Private Const ConstNAME As String = "RFID Reader"

    Public Event LogDebugEntry(ByVal DebugLogText As String) Implements IProtocol.LogDebugEntry
    Public Event LogMoxaConnection(ByVal connected As Boolean) Implements IProtocol.LogMoxaConnection
    Public Event DebugInfo(ByVal Status As String) Implements IProtocol.DebugInfo
    Public Event LogEntry(ByVal LogText As String) Implements IProtocol.LogEntry
    ''' <summary>
    ''' Implements IProtocol.DataError under a private name, so handlers can attach only through an
    ''' IProtocol reference.
    ''' </summary>
    Private Event DataDiscarded(ByVal DataHexStr As String) Implements IProtocol.DataError
    Public Event DataReceived(ByVal DataHexStr As String) Implements IProtocol.DataReceived
    Public Event DataSend(ByVal DataHexStr As String) Implements IProtocol.DataSend

    Private m_UDPServer As System.Net.Sockets.UdpClient

    Private m_UDPServerThread As System.Threading.Thread
    Private m_UDPPort As Integer
    Private m_UDP_SGM_IPAddress As String

    Private Event ParameterRequest(ByRef Req As DeviceRequest) Implements IProtocol.RequestFromDevice

#End Region

#Region "Constructor/Destructor"

    ''' <summary>
    ''' SettingStrings is expected as one semicolon-separated list, which PossibleSettingStrings
    ''' later splits.
    ''' </summary>
    Friend Sub New(ByVal Typ As Protocols.eProtocolTyp, ByVal InterfaceTyp As Protocols.eInterfaceTyp, ByVal SettingStrings As String, ByVal DefaultSetting As String)
        m_ProtocolTyp = Typ
        m_InterfaceTyp = InterfaceTyp
        m_SettingStrings = SettingStrings
        m_DefaultSetting = DefaultSetting
    End Sub

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Gives "RFID Reader (Modul)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = ConstNAME
        str &= " (Modul)"
        Return str
    End Function


#End Region

#Region "Enums"

    ''' <summary>
    ''' Erweiterung um Prüfung ob Sender Device oder GUI sein soll
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum eApplicationType
        ''' <summary>
        ''' This enum is not the one the class uses; ApplicationTyp and Init work with
        ''' IProtocol.eApplicationType.
        ''' </summary>
        atDevice = 0
        atGUI = 1
    End Enum

#End Region

#Region "Properties"

    ''' <summary>
    ''' Reads and writes clsMain.ApplicationType, so a value set here is seen by any other code
    ''' reading that value.
    ''' </summary>
    Public Property ApplicationTyp() As IProtocol.eApplicationType Implements IProtocol.ApplicationTyp
        Get
            Return clsMain.ApplicationType
        End Get
        Set(ByVal value As IProtocol.eApplicationType)
            clsMain.ApplicationType = value
        End Set
    End Property

    Public ReadOnly Property DefaultSettingString() As String Implements IProtocol.DefaultSettingString
        Get
            Return m_DefaultSetting
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IProtocol.Name
        Get
            Return ConstNAME
        End Get
    End Property

    Public ReadOnly Property PossibleSettingStrings() As String() Implements IProtocol.PossibleSettingStrings
        Get
            ' For example, "9600,8,N;19200,8,N" yields two entries, and an empty string yields one
            ' empty entry.
            Return m_SettingStrings.Split(";"c)
        End Get
    End Property

    ''' <summary>
    ''' All parameters are ignored and the result is always True; setting Device here overwrites a
    ''' GUI value set earlier.
    ''' </summary>
    Public Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean Implements IProtocol.Init
        clsMain.ApplicationType = IProtocol.eApplicationType.Device '--> Sender setzen

        Init = True
    End Function
    Public ReadOnly Property ProtocolTyp() As Protocols.eProtocolTyp Implements IProtocol.ProtocolTyp
        Get
            Return m_ProtocolTyp
        End Get
    End Property

    Public ReadOnly Property InterfaceTyp() As Protocols.eInterfaceTyp Implements IProtocol.InterfaceTyp
        Get
            Return m_InterfaceTyp
        End Get
    End Property

    ''' <summary>
    ''' Nothing was opened in Init, so nothing needs releasing.
    ''' </summary>
    Public Sub Close() Implements IProtocol.Close

    End Sub

#End Region

End Class
