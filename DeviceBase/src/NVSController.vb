Imports OpenNETCF.Net
Imports System.Threading
Imports System.IO

Public Class NVSController
    Public Event NVSAction(ByVal EventTyp As eCommandIdentifier, ByVal Valve As NVSValve, ByVal WayOrTimeOrChannelCount As Double, ByVal Errorcode As eErrorCode)
    Public Event NVSCycleStarted(ByVal CycleStarted As Boolean)
    ''' <summary>
    ''' Forms timers tick on the thread that pumps messages, so SendPing runs there and not on the
    ''' server thread.
    ''' </summary>
    Private WithEvents m_WatchDog As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Private m_TCPClient As System.Net.Sockets.TcpClient
    Private m_ClientThread As Thread
    Private Const MaxComponents As Integer = 3
#Region "NVSServer Komctructor"
    Public Enum ComponentRuntimeState As Integer
        Idle = 0
        Running = 1
        ComponentError = 2
    End Enum


    Public Enum eCommandIdentifier As Integer
        NotSend = 0
        Connect = 1                 ' PC->Wago Verbindung hergestellt, Versionsnummer
        Configuration = 2           ' Konfiguration
        SetReady = 3                ' Ready-Kontakt / Sicherung
        SetChannel = 4              ' Einzelkanal steuern
        SetAllChannels = 6          ' alle Kanäle für OMSP steuern
        ErrorMessage = 8            ' Fehler
        Ping = 9                    ' Regelmäßiges Lebenszeichen
        Status = 10                 ' Kanalstatus, sofern angefordert
        ResetError = 11             ' Fehler-Reset
        ChangeIP = 12               ' IP-Einstellungen ändern
        Restart = 13                ' Restart, max! 1x senden (FlashEPROM)

        Connected_Wago_750_890 = 30
        Connected_Arduino_V1 = 40
    End Enum


    Public Enum eWagoControllerType As Integer
        Wago_750_880 = 0
        Wago_750_890 = 30
        Connected_Arduino_V1 = 40
    End Enum

    Public Enum eControlType As Integer
        Time_WithoutEndContacts = 0 ' Eine Komponente/mehrere Kanäle, gesteuert nur über Zeit, keine Wagoeingänge
        Way_WithoutEndContacts = 1  ' Eine Komponente/mehrere Kanäle, in der Steuerung werden Eingänge verwendet (je Komponente), Wagoeingangskontakte vorhanden
        Time_WithEndContacts = 2    ' Alle Kanäle bis zu Eingang "Everything OK" einschalten, Wagoeingänge  vorhanden
        Way_WithEndContacts = 3     ' Mehr als eine Komponente, die Einzelsteuerung einer Komponente und zugehörige Eingangskontakte vorhanden; Weg zu Schwell/Vergleichwert
    End Enum

    Public Enum eStepType As Integer
        None = 0                     ' leer
        Time_Relative = 1           ' relative Zeit  /  Parameter
        Way_Relative = 2            ' relativer Weg  /  Parameter
    End Enum
    ' Fehlercode name="Error_Type" type="UBYTE" start="1" length="1" value="0-5" Beschreibung=""
    Public Enum eErrorCode As Integer
        NoError
        MissingOpenValve
        MissingCloseValve
        BothValvesOpen
        MissingOpenValveOOP     ' Anzeige "nach Not-Aus (Tür des Systems) immer noch im Fehler"
        MissingCloseValveOOP
    End Enum

    Public Enum eNVSState As Integer
        NotSet = -1
        InitInProcess = 0
        WaitForReady = 1    '  noch keine Konfiguration – oder noch nicht bereit
        Ready = 2           '  Bereit
        NVSError = 3
    End Enum

    Private Const PacketSize As Integer = 80

    Public Class s_Component
        Public Way As Integer
        Public Time As Integer
        Public State As ComponentRuntimeState
        Public InputTimes(4) As Integer
    End Class
    Public Class s_NVSCurrentStatus

        Public lastCommunication As DateTime
        Public currentState As eNVSState
        Public Channel() As s_NVSCurrentChannelStatus
        Public machineClearence As Boolean
        Public DIs(7) As Boolean
        Public Components() As s_Component
        Public WayRaw As Integer
        Public WayPercent As Decimal
        Public WayVoltage As Decimal

        ''' <summary>
        ''' The channel array is sized per controller, while components are always MaxComponents
        ''' (3).
        ''' </summary>
        Public Sub New(ByVal channelCount As Integer)
            lastCommunication = Date.Now
            currentState = eNVSState.NotSet
            ReDim Channel(channelCount - 1)
            ReDim Components(MaxComponents - 1)
            For i As Integer = 0 To MaxComponents - 1
                Components(i) = New s_Component
            Next
        End Sub

    End Class
    Public Structure s_NVSCurrentChannelStatus
        Public isOpen As Boolean
        Public confirmedOpen As Boolean
        Public confirmedClose As Boolean
    End Structure

    ''' <summary>
    ''' This queue is shared between the UI thread (timers and Send* calls) and the server thread,
    ''' so every access is locked.
    ''' </summary>
    Public Class ThreadSafeQueue
        Private m_InternalQueue As New Queue(Of Byte())
        Private m_Lock As New Object

        Public Function Dequeue() As Byte()
            SyncLock m_Lock
                Return m_InternalQueue.Dequeue()
            End SyncLock
        End Function

        Public Sub Enqueue(ByVal item() As Byte)
            SyncLock m_Lock
                m_InternalQueue.Enqueue(item)
            End SyncLock
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                SyncLock m_Lock
                    Return m_InternalQueue.Count
                End SyncLock
            End Get
        End Property

        Public Sub ClearWhereFirstByteIs(ByVal identifier As eCommandIdentifier)
            SyncLock m_Lock
                ' This rebuilds the queue keeping the order of the remaining items, without the
                ' items whose first byte equals the identifier.
                m_InternalQueue = New Queue(Of Byte())(m_InternalQueue.Where(Function(item) item(0) <> identifier))
            End SyncLock
        End Sub
    End Class

    Public ReadOnly Property HasLimitContacts() As Boolean
        Get
            Return m_HasLimitContacts
        End Get
    End Property
    Private m_MaxChannels As Integer
    Private m_Connected As Boolean = False
    Private WithEvents m_FTP As Ftp.FTP
    Private m_CycleStarted As Boolean
    Private m_ConfigurationAvailable As Boolean = False
    Private m_ToSend As New ThreadSafeQueue
    Private m_LastReceipt As eCommandIdentifier
    Private m_ErrorType As eErrorCode = eErrorCode.NoError
    Private m_LastPing As Date
    Private m_NVSCurrentStatus As s_NVSCurrentStatus
    Private m_NVSValves As Sellator.NVSValves
    Private m_ErrorChannel As Integer
    Private m_ErrorFlank As Integer
    Private m_LastReady As Boolean = False
    Private m_IsShutdown As Boolean = False
    Private m_UpdateFilePath As String
    Private m_UpdateVersion As Integer = 0
    Private m_IsFTPRunning As Boolean = False
#Region "Konstruktor - Verbindung verwalten"
    Private m_ConfigPending As Boolean = False
    Private WithEvents m_ConfigTimer As System.Windows.Forms.Timer
    Private m_Type As eControlType
    Private m_Sensor As Long = 0
    Dim m_CurrentChannelCount As Integer
    Dim m_HasLimitContacts As Boolean
    Private m_IpChanged = False
    Private m_LastConnectTry As Date = Date.Now
    Private m_RestartConfirmed As Boolean = False
    Private m_NVSPort As Integer
    Private m_NVSAddress As String
    Private m_IsSimulation As Boolean = False
    Private m_WagoControllerVersion As eWagoControllerType
#End Region
#End Region

    Friend Sub New(ByVal IPAdress As String, ByVal Port As Integer, ByVal MaxChannelCount As Integer, ByVal UpdatePath As String, ByVal IsSimulation As Boolean)
        MyBase.New()
        m_MaxChannels = MaxChannelCount
        m_NVSCurrentStatus = New s_NVSCurrentStatus(MaxChannelCount)
        m_ConfigTimer = New System.Windows.Forms.Timer With {.Interval = 5000, .Enabled = True}
        m_IsSimulation = IsSimulation
        m_NVSPort = Port
        m_NVSAddress = IPAdress
        m_NVSValves = New NVSValves(MaxChannelCount)

        ' check/read updatefile
        m_UpdateFilePath = System.IO.Path.Combine(UpdatePath, System.IO.Path.Combine("System", "NVS"))
        Try
            Dim sr As StreamReader = File.OpenText(System.IO.Path.Combine(m_UpdateFilePath, "Version.txt"))
            If File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "DEFAULT.PRG")) And File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "DEFAULT.CHK")) And
               File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "750_890_DEFAULT.PRG")) And File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "750_890_DEFAULT.CHK")) Then
                ' m_UpdateVersion stays 0 unless Version.txt parses and all four program files
                ' exist. Any exception while reading leaves it at 0.
                m_UpdateVersion = Convert.ToInt32(sr.ReadToEnd())
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Public 
    Public Sub StartServer(ByVal IPAdress As String, ByVal Port As Integer)
        m_NVSPort = Port
        m_NVSAddress = IPAdress
        StartServer()
    End Sub

    'Public 
    Public Sub StartServer()
        If (m_IsSimulation = True) Then
            m_ClientThread = New Thread(AddressOf NVSSimulation)
        Else
            m_ClientThread = New Thread(AddressOf NVSServer)
        End If
        m_ClientThread.Name = "NVSServerThread"
        m_ClientThread.Start()
        ' Each watchdog tick only queues a ping, and the server thread writes it out.
        m_WatchDog.Interval = 500
        m_WatchDog.Enabled = True
    End Sub


    Private Sub NVSSimulation()
        m_CurrentChannelCount = 8
        m_Connected = True
        m_NVSCurrentStatus.currentState = eNVSState.Ready
        Dim SimulationTimer As Double = 0
        ' The simulation loop sleeps 10 ms per pass, so component 0 runs for about 1500 passes
        ' (roughly 15 s) and idles for about 500 (roughly 5 s).
        NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Running

        Do While (m_IsShutdown = False)
            m_NVSCurrentStatus.lastCommunication = Date.Now
            SimulationTimer += 1

            If (SimulationTimer) > 1500 And (NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Running) Then
                SimulationTimer = 0
                NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Idle
            End If

            If (SimulationTimer) > 500 And (NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Idle) Then
                SimulationTimer = 0
                NVSCurrentStatus.Components(0).State = ComponentRuntimeState.Running
            End If

            NVSCurrentStatus.Components(0).Time = SimulationTimer
            NVSCurrentStatus.Components(0).Way = SimulationTimer
            RaiseEvent NVSAction(eCommandIdentifier.Ping, Nothing, SimulationTimer, eErrorCode.NoError)
            Thread.Sleep(10)
        Loop


    End Sub

    Public Sub Restart()
        ' StopServer does not set the shutdown flag, so StartServer can start a fresh thread
        ' afterwards.
        StopServer()
        StartServer()
    End Sub

    Public Sub StopServer()
        m_WatchDog.Enabled = False
        Try
            If (m_TCPClient IsNot Nothing) Then m_TCPClient.Close()
        Catch ex As Exception
            ' Konnte nicht geschlossen werden
        End Try

        Try
            If (m_ClientThread IsNot Nothing) Then m_ClientThread.Abort()
        Catch ex As Exception
            ' Konnte nicht beendet werden
        End Try


    End Sub

    'Private
    Private Sub NVSServer() ' verbindungsaufbau im dauerlauf
        Dim response(PacketSize - 1) As Byte

        Do While (m_IsShutdown = False)
            Try
                ' The watchdog keeps queuing pings every 500 ms while the link is down. These are
                ' dropped before reconnecting so the new link does not start with a backlog, and
                ' queued commands of other types are kept.
                m_ToSend.ClearWhereFirstByteIs(eCommandIdentifier.Ping)
                m_TCPClient = New System.Net.Sockets.TcpClient
                m_TCPClient.Connect(m_NVSAddress, m_NVSPort)
                SendConnected()
                ' Every new connection marks the configuration as pending, so the config timer
                ' resends it after each reconnect.
                m_ConfigPending = True
                m_CurrentChannelCount = 0

                ' m_Connected may still be False after a failed link, so this flag keeps the loop
                ' running until the first full packet arrives.
                Dim NewConnection As Boolean = True    ' Verhindern, dass keine Daten von der Steuerung kommen -> Verbindungsabbruch
                m_LastPing = Date.Now
                Dim networkStream As System.Net.Sockets.NetworkStream = m_TCPClient.GetStream
                ' Schleife um weg zu senden und ankommende events zu verarbeiten
                Do While (m_Connected Or NewConnection)
                    While (m_ToSend.Count > 0)
                        Dim toSendDequeue() As Byte = m_ToSend.Dequeue
                        networkStream.Write(toSendDequeue, 0, toSendDequeue.Count)
                        networkStream.Flush()
                    End While
                    ' Daten abholen
                    While (m_TCPClient.Client.Available >= PacketSize)
                        Dim gelesen As Integer = networkStream.Read(response, 0, PacketSize)
                        If (gelesen <> PacketSize) Then
                            ' Verbindungsfehler ?
                            Throw New System.IO.IOException
                        End If
                        EvalMessage(response)
                        NewConnection = False
                        m_Connected = True
                    End While
                    ' reinitiate connection if we get no answer
                    If (m_CurrentChannelCount = 0) Then
                        If (m_LastConnectTry.AddSeconds(2) < Date.Now) Then
                            SendConnected()
                            m_LastConnectTry = Date.Now
                        End If
                    End If
                    Thread.Sleep(1)

                    ' m_LastPing is only renewed here at connect and when a Ping status packet is
                    ' evaluated. Five seconds without one ends this connection through the
                    ' IOException handler, and the outer loop then reconnects.
                    If (m_LastPing.AddSeconds(5) < Date.Now) Then
                        ' no ping since 5 seconds...ping or connect should be done
                        Throw New System.IO.IOException("Timeout")
                    End If
                Loop
            Catch ex As System.Net.Sockets.SocketException
                m_Connected = False
                Thread.Sleep(1000)
            Catch ex As System.IO.IOException
                m_Connected = False
                Thread.Sleep(1000)
            Catch ex As Exception
                Thread.Sleep(1000)
            End Try
            ' Together with the sleep in the handlers, a failed connection waits about 2 s before
            ' the next attempt.
            Thread.Sleep(1000)
        Loop
    End Sub

#Region "Konvertierfunktionen"

    Private Sub EvalMessage(ByVal b() As Byte)
        ' erste parameter = messageType
        m_NVSCurrentStatus.lastCommunication = Date.Now
        ' The first byte is the message type. Unknown types fall through the Select and are
        ' ignored.
        m_LastReceipt = b(0)

        Select Case m_LastReceipt
            ' erfolgreicheVerbindung; mache ich das erst, wenn die Verbindung zustande kommt, oder sobald das packet ankommt?
            Case eCommandIdentifier.Connect,
                 eCommandIdentifier.Connected_Wago_750_890, eCommandIdentifier.Connected_Arduino_V1

                ' get version information first
                If (m_LastReceipt = eCommandIdentifier.Connected_Wago_750_890) Then
                    m_WagoControllerVersion = eWagoControllerType.Wago_750_890
                ElseIf (m_LastReceipt = eCommandIdentifier.Connect) Then
                    m_WagoControllerVersion = eWagoControllerType.Wago_750_880
                ElseIf (m_LastReceipt = eCommandIdentifier.Connected_Arduino_V1) Then
                    m_WagoControllerVersion = eWagoControllerType.Connected_Arduino_V1
                End If

                m_CurrentChannelCount = b(1)    ' b[1] enthält anzahl der kanäle
                m_Connected = True
                m_NVSCurrentStatus.currentState = b(3)   ' b[3] statusmeldung: 0=Initialisierung, 1 = auf "ready" warten, 2=bereit, 3=keine Konfig vorhanden/Fehler
                m_NVSCurrentStatus.lastCommunication = Date.Now                                ' aktuelle zeit merken
                m_HasLimitContacts = (b(2) <> 0)             ' Wago-limitcontacts vorhanden?
                ' Version auswerten
                ' nach update prüfen
                Dim NVSVersion As Integer = b(4) * 100 + b(5)
                If (NVSVersion <> m_UpdateVersion) Then
                    ' Update der Wago's nur durchführen, da für die Maschinen der Status mit den 7 OMSPs ausgelesen werden muss
                    ' das Update der Arduinos erfolgt direkt ohne zu warten über die NVS.exe
                    ' bei allen wagos (880 und 890) updaten
                    If (m_WagoControllerVersion = eWagoControllerType.Wago_750_880) Or (m_WagoControllerVersion = eWagoControllerType.Wago_750_890) Then
                        UpdateWagoProgram()
                    End If
                End If

            Case eCommandIdentifier.Configuration     ' Konfigurationsbestätigung.
                m_ConfigurationAvailable = True      ' "konfiguration gesendet
                RaiseEvent NVSAction(eCommandIdentifier.Configuration, Nothing, 0, eErrorCode.NoError)

            Case eCommandIdentifier.SetChannel
                Console.WriteLine("Channel " & b(1) & vbTab & (b(2) <> 0))
                ' CInt(True) is -1 in Visual Basic, so an open channel arrives in the event as -1
                ' and a closed one as 0.
                RaiseEvent NVSAction(eCommandIdentifier.SetChannel, m_NVSValves.GetChannelByNo(b(1)), CInt((b(2) <> 0)), eErrorCode.NoError)

            Case eCommandIdentifier.SetAllChannels
                ' reserved
            Case eCommandIdentifier.Ping    ' Statuspaket (Zeit/Weg-Werte usw.)
                ' The unit's state sits in the upper four bits of byte 1, and the lower bits are
                ' read below as inputs. For example, 0x2C = 44 gives 44 \ 16 = 2 (Ready).
                m_NVSCurrentStatus.currentState = b(1) \ 16

                ' fehlercodes
                ' Error_Type Name="Way"
                Dim DIbits As BitArray = BitsToBool(b.Skip(1).Take(1).ToArray)
                ' DIbits[0]- Not aus-eingang
                ' DIbits[1]- nicht benutzt
                ' DIbits[2] Vakuum-eingang
                ' DIbits[3] Limit-Eingang
                NVSCurrentStatus.DIs(0) = DIbits(3)
                NVSCurrentStatus.DIs(1) = DIbits(2)
                NVSCurrentStatus.DIs(2) = DIbits(1)
                NVSCurrentStatus.DIs(3) = DIbits(0)

                NVSCurrentStatus.machineClearence = DIbits(3) 'Notaus (ERROR3-Anzeige)




                ' The top three bits of byte 2 are the error type and the low five bits are the
                ' flank. For example, 0x43 = 67 gives type 2 (BothValvesOpen) and flank 3.
                m_ErrorType = b(2) >> 5                        ' Error_Type Name="Way"                  start="1" length="1" Value=1 kein relativer Weg bzw. Zeitschalter    
                m_ErrorFlank = b(2) Mod 32                     ' Error_Flank Name="Way"                 start="1" length="1" Value=0,1,2,3,4
                m_ErrorChannel = b(3)                          ' Error_Channel Name="Way", Byteposition start="2" length="1" Value=0
                ' The way is a big-endian 16-bit value in bytes 4 and 5.
                m_NVSCurrentStatus.WayRaw = b(4) * 256 + b(5)  ' Way_Byte_H Name="Way", Byteposition     start="3" length="1" Value=0,1,2,3,4 ...7
                ' Way_Byte_L              Name="Way", Byteposition     start="4" length="1" Value=0

                m_NVSCurrentStatus.WayPercent = (m_NVSCurrentStatus.WayRaw / 32768D)
                m_NVSCurrentStatus.WayVoltage = m_NVSCurrentStatus.WayPercent * 10


                Dim hasStarted As Boolean = m_CycleStarted          ' Lets do something only it it changed
                Dim bytePos As Integer = 4
                m_CycleStarted = False
                ' The component blocks start at byte 34, and each takes 15 bytes (state, time
                ' hi/lo, way hi/lo, five input times of two bytes). The three blocks start at 34,
                ' 49 and 64, and the last byte read is 78, inside the 80-byte packet.
                bytePos = 34
                ' Components
                For i As Integer = 0 To MaxComponents - 1   ' Für den Moment 3 Komponentten ( bzw. später konfigurierbar)
                    m_NVSCurrentStatus.Components(i).State = b(bytePos)
                    m_NVSCurrentStatus.Components(i).Time = GetWayOrTimeByHIandLOW(b(bytePos + 1), b(bytePos + 2))
                    m_NVSCurrentStatus.Components(i).Way = GetWayOrTimeByHIandLOW(b(bytePos + 3), b(bytePos + 4))
                    bytePos += 5
                    For x As Integer = 0 To 4
                        m_NVSCurrentStatus.Components(i).InputTimes(x) = GetWayOrTimeByHIandLOW(b(bytePos), b(bytePos + 1))
                        bytePos += 2
                    Next
                    If (m_NVSCurrentStatus.Components(i).State = ComponentRuntimeState.Running) Then
                        m_CycleStarted = True
                    End If
                Next

                ' NVSCycleStarted is raised only when "any component running" changes, not on
                ' every ping.
                If (hasStarted <> m_CycleStarted) Then
                    RaiseEvent NVSCycleStarted(m_CycleStarted)
                End If
                
                ' The ping event carries the way of the second component (index 1).
                Dim Way As Long = NVSCurrentStatus.Components(1).Way
                RaiseEvent NVSAction(eCommandIdentifier.Ping, Nothing, Way, eErrorCode.NoError)
                m_LastPing = Date.Now
            Case eCommandIdentifier.Status
                '/ send periodically, if enabled
                Dim bits As BitArray = BitsToBool(b.Skip(1).Take(8).ToArray())
                For i As Integer = 0 To m_MaxChannels - 1    'channel is open
                    m_NVSCurrentStatus.Channel(i).isOpen = bits(i)
                Next
                bits = BitsToBool(b.Skip(9).Take(8).ToArray())
                For i As Integer = 0 To m_MaxChannels - 1    'channel confirmedClose
                    m_NVSCurrentStatus.Channel(i).confirmedClose = bits(i)
                Next
                bits = BitsToBool(b.Skip(17).Take(8).ToArray())
                For i As Integer = 0 To m_MaxChannels - 1    'channel confirmedOpen
                    m_NVSCurrentStatus.Channel(i).confirmedOpen = bits(i)
                Next
                RaiseEvent NVSAction(eCommandIdentifier.Status, Nothing, Nothing, eErrorCode.NoError)

            Case eCommandIdentifier.SetReady
                RaiseEvent NVSAction(eCommandIdentifier.SetReady, Nothing, Nothing, eErrorCode.NoError)
            Case eCommandIdentifier.ResetError
                RaiseEvent NVSAction(eCommandIdentifier.ResetError, Nothing, Nothing, eErrorCode.NoError)
            Case eCommandIdentifier.ChangeIP
                ' ip changed
                m_IpChanged = True
            Case eCommandIdentifier.Restart
                ' A confirmed restart loses the unit's configuration, so it is marked pending to
                ' be resent.
                m_ConfigPending = True
                m_RestartConfirmed = True
        End Select

    End Sub

    'Private 
    Private Function GetWayOrTimeByHIandLOW(ByVal HI_Byte As Byte, ByVal LOW_Byte As Byte) As Double
        ' Big-endian, e.g. 0x01, 0x2C gives 300.
        Return HI_Byte * 256 + LOW_Byte
    End Function

    'Private 
    Private Function BitsToBool(ByVal b() As Byte) As BitArray
        Return New BitArray(b)
    End Function

#End Region

    Public ReadOnly Property ConfigPending() As Boolean
        Get
            Return m_ConfigPending
        End Get
    End Property

    Public ReadOnly Property IsFtpRunningProperty() As Boolean
        Get
            Return m_IsFTPRunning
        End Get
    End Property

    'Public
    Public ReadOnly Property IsFtpRunning() As Boolean
        Get
            Return m_IsFTPRunning
        End Get
    End Property

    'Private
    Private Sub m_WatchDog_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_WatchDog.Tick
        SendPing()
    End Sub

    'Public
    Public ReadOnly Property NVSValves() As NVSValves
        Get
            Return m_NVSValves
        End Get
    End Property

    'Public
    Public ReadOnly Property isConnected() As Boolean
        Get
            Return m_Connected
        End Get
    End Property

    'Public
    Public ReadOnly Property isCycleStarted() As Boolean
        Get
            Return m_CycleStarted
        End Get
    End Property

    'Public
    Public ReadOnly Property isConfigurationAvailable() As Boolean
        Get
            Return m_ConfigurationAvailable
        End Get
    End Property

    'Public
    Public ReadOnly Property NVSCurrentStatus() As s_NVSCurrentStatus
        Get
            Return m_NVSCurrentStatus
        End Get
    End Property

    'Public
    Public ReadOnly Property ErrorType() As eErrorCode
        Get
            Return m_ErrorType
        End Get
    End Property

    'Public
    Public ReadOnly Property ErrorChannel() As Integer
        Get
            Return m_ErrorChannel
        End Get
    End Property

    'Public
    Public ReadOnly Property ErrorFlank() As Integer
        Get
            Return m_ErrorFlank
        End Get
    End Property

    ''' <summary>
    ''' This only sets a flag. The simulation checks it every pass, and the server loop only between
    ''' connection attempts.
    ''' </summary>
    Public Sub ShutDown()
        m_IsShutdown = True
    End Sub

    'Public
    Public ReadOnly Property ChannelCount() As Integer
        Get
            Return m_CurrentChannelCount
        End Get
    End Property


    ' Sendefunktionen
    Public Sub SendConnected()
        Dim b(PacketSize - 1) As Byte
        b(0) = eCommandIdentifier.Connect   ' 1 für Verbindungsanfrage
        m_ToSend.Enqueue(b)
    End Sub

    Public Sub SendIsReady(ByVal setReady As Boolean)
        ' das ready muss gesenedt werden, um die anlage zu starten
        If (m_IsFTPRunning = True) Then
            ' wenn der feldbusmaster aktualisiert wird, muss die anlage neutral und inaktiv sein
            setReady = False
        End If

        ' Ready is only sent when it changes, except that True is repeated while the unit reports
        ' WaitForReady.
        If (m_LastReady <> setReady) Or (setReady And (m_NVSCurrentStatus.currentState = eNVSState.WaitForReady)) Then
            m_LastReady = setReady
            Dim b(PacketSize - 1) As Byte
            b(0) = eCommandIdentifier.SetReady   ' 3 für is Ready
            ' falls die konfiguration noch aussteht, die gesamte anlage laufen lassen
            If (m_ConfigPending = True) Then
                b(1) = 0
            Else
                ' CByte(True) is 255 in Visual Basic, so "ready" goes out as 255 and "not ready"
                ' as 0.
                b(1) = CByte(setReady) ' toggleBit
            End If
            m_ToSend.Enqueue(b)
        End If
    End Sub

    Public Sub SendSetChannel(ByVal ChannelNo As Integer, ByVal open As Boolean)
        Dim b(PacketSize - 1) As Byte

        b(0) = eCommandIdentifier.SetChannel   ' 4 für Set Channel
        b(1) = ChannelNo ' kanalnummer
        ' CByte(True) is 255, so "open" goes out as 255 and "close" as 0.
        b(2) = CByte(open)
        m_ToSend.Enqueue(b)
    End Sub

    Public Sub SendSetAllChannels(ByVal Component As Integer, ByVal open As Boolean)
        Dim b(PacketSize - 1) As Byte
        b(0) = eCommandIdentifier.SetAllChannels  ' 6 für set Komponente (alle KAnäle)
        b(1) = Component
        b(2) = CByte(open) ' öffnen oder schließen
        m_ToSend.Enqueue(b)
    End Sub

    Public Sub SendPing()
        Dim b(PacketSize - 1) As Byte
        b(0) = eCommandIdentifier.Ping  ' 9 = Ping
        m_ToSend.Enqueue(b)
    End Sub


    Public Sub SendRestart()
        Dim b(PacketSize - 1) As Byte
        b(0) = eCommandIdentifier.Restart ' 13 für restart
        m_ToSend.Enqueue(b)
    End Sub

    Public Function SendNewIP(ByVal NewIPAddress As String, ByVal NewSubnetMask As String, ByVal NewDefaultGateway As String) As Boolean
        Dim b(PacketSize - 1) As Byte
        Dim newIP As System.Net.IPAddress = System.Net.IPAddress.Parse(NewIPAddress)
        Dim newSN As System.Net.IPAddress = System.Net.IPAddress.Parse(NewSubnetMask)
        Dim NewGW As System.Net.IPAddress = System.Net.IPAddress.Parse(NewDefaultGateway)

        ' change ip address
        b(0) = eCommandIdentifier.ChangeIP ' 12 für ipchangecode
        newIP.GetAddressBytes().CopyTo(b, 1)
        newSN.GetAddressBytes().CopyTo(b, 5)
        NewGW.GetAddressBytes().CopyTo(b, 9)
        ' überprüfen, ob die änderungsanfrage angenommen wurde. Wenn sie angenommen wird, kommt eine antwort, ansonsten muss die ftp-servicetätigkeit
        m_ToSend.Enqueue(b)
        m_IpChanged = False
        m_RestartConfirmed = False
        ' This blocks the caller for up to 101 × 50 ms (about 5 s) while the server thread
        ' processes the ChangeIP reply, which sets m_IpChanged.
        For i As Integer = 0 To 100
            If (m_IpChanged) Then
                Return True
            End If
            Thread.Sleep(50)
        Next
        Return False
    End Function

#Region "Neue Konfigurationsfunktionen"

    Private Function SendKonfiguration()
        ' ready-kontakt abschalten, damit keine kollisionen beim update auftreten können
        SendIsReady(False)
        ' The Way types need a non-zero sensor way. Otherwise an exception is thrown and nothing
        ' is queued.
        If ((m_Type = eControlType.Time_WithoutEndContacts) Or
             (m_Type = eControlType.Time_WithEndContacts) Or
             ((m_Type = eControlType.Way_WithoutEndContacts) And (m_Sensor <> 0)) Or
             ((m_Type = eControlType.Way_WithEndContacts) And (m_Sensor <> 0))) Then

            ' write config
            If (Not m_NVSValves Is Nothing) Then

                m_LastReceipt = eCommandIdentifier.NotSend
                ' The configuration packet is 4018 bytes, unlike the fixed 80-byte packets used
                ' everywhere else.
                Dim b(4017) As Byte
                b(0) = eCommandIdentifier.Configuration     ' 2 für configuration
                ' BitConverter is little-endian, so index 1 is the high byte. 500 goes out
                ' big-endian as 0x01, 0xF4.
                b(1) = BitConverter.GetBytes(500)(1)
                b(2) = BitConverter.GetBytes(500)(0) ' b[1] und b[2] needs to be description;  I'll substitute this with watchdog message (500)
                ' laut scripting: Watchdog erwartet in ms

                ' b[3-4] displayed max. sensorway
                b(3) = BitConverter.GetBytes(CInt(m_Sensor * 10))(1)
                ' The sensor way is sent in tenths, e.g. 120 mm gives 1200, sent as 0x04, 0xB0.
                b(4) = BitConverter.GetBytes(CInt(m_Sensor * 10))(0)

                ' identifier
                b(5) = 2     ' Fieldbuscontrol Flag      ' b[5] always = 2 (1.indexed)
                b(6) = &H83  ' Modbus Identifier         ' b[6] Modbus identifier 
                ' Identifier #       Mailbox
                ' Modbus 131 (0x83)  60999 – 62019
                ' Modbus 139 (0x8b)  63999 – 65019
                ' Modbus 147 (0x93)  67999 – 69019
                ' Modbus 155 (0x9b)  71999 – 73019

                For i As Integer = 7 To 11
                    ' Bytes 7 to 11 get the values 2 to 6.
                    b(i) = i - 5
                Next
                ' b[7] to b[7+nOMSP-1] Option for components 1-nOMSP: 1 = waytime, 2=time ... represents boolean statement
                ' b[10](Punkt 08 im scriptdokument) represents relative way (null)...
                ' b[14] Config done
                m_NVSValves.GetWagoArray(b, m_Type)
                m_ToSend.Enqueue(b)
            Else
                Throw New Exception("NVS not connected!")
            End If
        Else
            Throw New Exception("Invalid control type information!")
        End If
        ' The error is only cleared once the configuration packet has been queued.
        m_ErrorType = eErrorCode.NoError
        Return True
    End Function

   
    ' KOnfigurationen starten und aussenden
    Public Sub SendConfig(ByVal ControlType As eControlType, Optional ByVal MaxSensorWayMM As Long = 0)
        m_Sensor = MaxSensorWayMM
        m_Type = ControlType
        ' The configuration is not sent here. The config timer sends it on its next tick, within 5
        ' s.
        m_ConfigPending = True
        SendIsReady(False)
    End Sub

#End Region

#Region "neues Updateverfahren"
    ' update file down
    Private Sub UpdateNVSProgram()
        m_FTP = New Ftp.FTP(m_NVSAddress)
        Try
            m_FTP.BeginConnect("admin", "PASSWORD")
        Catch ex As Exception
            m_IsFTPRunning = False
        End Try
    End Sub

    Private Function UpdateWagoProgram() As Boolean
        If Not (File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "DEFAULT.CHK")) _
           And File.Exists(System.IO.Path.Combine(m_UpdateFilePath, "DEFAULT.PRG"))) Then
            ' one of the files doesn't exist - we can't update
            Return False
        End If
        ' This guard keeps a second update from starting while one runs. The flag is cleared in
        ' FTP_Connected or when BeginConnect throws.
        If (m_IsFTPRunning = False) Then
            m_IsFTPRunning = True
            SendIsReady(False)
            UpdateNVSProgram()
        End If
        Return True
    End Function


    ''' <summary>
    ''' This is raised by the FTP library after BeginConnect, and the whole upload runs inside this
    ''' handler.
    ''' </summary>
    Private Sub FTP_Connected() Handles m_FTP.Connected
        Try
            m_FTP.ConnectionTimeout = 60000
            m_FTP.BufferSize = 60000
            m_FTP.ChangeDirectory("PLC")
            Dim fileList As String = m_FTP.GetFileList(False)
            Dim updateSourceFile As String = ""
            Dim updateChkFile As String = ""

            Select Case m_WagoControllerVersion
                Case eWagoControllerType.Wago_750_880
                    updateSourceFile = "DEFAULT.PRG"
                    updateChkFile = "DEFAULT.CHK"
                Case eWagoControllerType.Wago_750_890
                    updateSourceFile = "750_890_DEFAULT.PRG"
                    updateChkFile = "750_890_DEFAULT.CHK"
            End Select

            ' The files on the unit are always named DEFAULT.*, while the local source files are
            ' chosen by controller type.
            If (fileList.Contains("DEFAULT.PRG")) Then
                m_FTP.DeleteFile("DEFAULT.PRG")
            End If
            If (fileList.Contains("DEFAULT.CHK")) Then
                m_FTP.DeleteFile("DEFAULT.CHK")
            End If

            m_FTP.TransferType = Ftp.FTPTransferType.Ascii
            Dim fileToSend As FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(m_UpdateFilePath, updateChkFile))
            m_FTP.SendFile(fileToSend, "DEFAULT.CHK")
            fileToSend.Close()
            fileToSend = System.IO.File.OpenRead(System.IO.Path.Combine(m_UpdateFilePath, updateSourceFile))
            m_FTP.SendFile(fileToSend, "DEFAULT.PRG")
            fileToSend.Close()
            m_FTP.Disconnect()
            m_IsFTPRunning = False
            ' The restart makes the unit load the new program. The enum notes it must be sent at
            ' most once (flash memory).
            SendRestart()

        Catch ex As Exception
            m_IsFTPRunning = False
        End Try
    End Sub


#End Region
    Public Sub AcknowledgeError()
        m_ErrorType = eErrorCode.NoError
        Dim b(PacketSize - 1) As Byte
        b(0) = eCommandIdentifier.ResetError   ' 11 für Error Acknowledged
        m_ToSend.Enqueue(b)
        ' ready-aktualisierung, falls die anlage vorher in der 'Fehlerzeit' abgeschaltet wurde
        If (m_LastReady) Then
            Dim bR(PacketSize - 1) As Byte
            bR(0) = eCommandIdentifier.SetReady   ' 3 für is Ready
            bR(1) = CByte(m_LastReady) ' toggleBit
            m_ToSend.Enqueue(bR)
        End If
    End Sub

#Region "Konfigurationsmode"
    ''' <summary>
    ''' This runs every 5 s on the UI thread. m_ConfigPending is still True while SendKonfiguration
    ''' sends ready = False, so that packet carries 0. Only after the flag is cleared does
    ''' SendIsReady(True) send the real ready byte. If SendKonfiguration throws, the flag stays set
    ''' and the next tick tries again.
    ''' </summary>
    Private Sub m_ConfigTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ConfigTimer.Tick
        If (m_ConfigPending = True) Then
            Try
                SendKonfiguration()
                m_ConfigPending = False
                SendIsReady(True)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region
End Class
