''' <summary>
''' Contract shared by every protocol module. Payloads are passed as hex strings, and logging is
''' reported through events.
''' </summary>
Public Interface IProtocol

    ''' <summary>
    ''' Because Req is ByRef, a handler can replace the request object that the raiser continues
    ''' with.
    ''' </summary>
    Event RequestFromDevice(ByRef Req As DeviceRequest)

    Event DataReceived(ByVal DataHexStr As String)
    Event DataSend(ByVal DataHexStr As String)
    'Datenfehler bei Protokollverarbeitung (z.B. von Steuerrechner empfangen)
    Event DataError(ByVal DataHexStr As String)


    Event DebugInfo(ByVal Status As String)
    'Protokollverarbeitung (Wegschreiben von Protokollinformationen)
    Event LogEntry(ByVal LogText As String)
    Event LogDebugEntry(ByVal DebugLogText As String)

    Event LogMoxaConnection(ByVal connected As Boolean)

    ReadOnly Property PossibleSettingStrings() As String()
    'Enthält die mögliche Einstellungs-Zeichenfolge (z.B. "N,8,N" für 8 Bit, No Flow Control, No Parity)
    ReadOnly Property DefaultSettingString() As String
    'Enthält die Zeichenfolge für die Standardeinstellung

    ReadOnly Property Name() As String
    ReadOnly Property ProtocolTyp() As Protocols.eProtocolTyp
    ReadOnly Property InterfaceTyp() As Protocols.eInterfaceTyp

#Region "Enums"

    ''' <summary>
    ''' Erweiterung um Prüfung ob Sender Device oder GUI sein soll
    ''' </summary>
    ''' <remarks></remarks>
    Enum eApplicationType
        Device = 0
        GUI = 1
    End Enum

#End Region

    Property ApplicationTyp() As eApplicationType

    'PortSettingString: Baudrate und Handshaking-Einstellung (z.B. 9600,7,N,O; oder 9600,7,N,S;)
    Function Init(ByVal DeviceID As Integer, ByVal DeviceZoneCount As Integer, ByVal Port As String, ByVal SettingString As String, ByVal FirstZoneNo As Integer) As Boolean
    'Deklaration des Protokolls und Initialisierung der Schnittstelle
    Sub Close()
End Interface
