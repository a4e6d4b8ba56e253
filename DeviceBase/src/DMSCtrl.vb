' Drives a measuring device over a line-based TCP protocol, or simulates it with a 20 ms Windows
' Forms timer, and feeds the readings into a DMSData object. StartServer either enables the timer
' or starts a client thread. That thread connects, queries the version and pushes the stored mode
' through ChangedRunMode. It then loops: it writes out m_ToSend, hands each received line to
' EvalMessage, and reconnects after any error or 10 s of silence. Other methods only enqueue
' framed commands under a lock on m_ToSend, and only the client thread writes to the socket. Each
' real or simulated sample raises m_DataCount, which CheckIfResetNeeded uses to end a cycle and
' restart the mode set by ChangedRunMode.
#Region " Imports "

Imports System
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports System.Math

#End Region

Public Class DMSCtrl

#Region " Constants "
    Const UseGen As Integer = 2

#End Region

#Region " Privates "
    ''' <summary>
    ''' Simulation state: the timer drives TestTimerTick, Test_pos counts ticks since the last
    ''' ResetSimulation and selects the phase of the generated curve, and Test_Dic keeps the running
    ''' value per channel.
    ''' </summary>
    Private WithEvents Test_Timer As System.Windows.Forms.Timer
    Private Test_Time As DateTime
    Private Test_pos As Integer
    Private Test_Random As Random
    Private Test_Dic As Dictionary(Of DMSChannel, Decimal)

    ''' <summary>
    ''' Channel number that gets an extra deviation between ticks 181 and 220; ResetSimulation sets
    ''' it to 0 or 1.
    ''' </summary>
    Private m_BadOne As Integer

    Private Const m_BufferSize As Integer = 1500

    Private m_IPAdress As String
    Private m_SubNetMask As String
    Private m_AdditionalIPs As Integer
    Private m_Port As Integer
    Private m_ClientThread As Thread
    Private m_TCPClient As TcpClient
    Private m_TextWriter As TextWriter
    Private m_TextReader As TextReader
    Private m_IsShutdown As Boolean
    Private m_Connected As Boolean
    Private m_ConfirmedConnected As Boolean
    ''' <summary>
    ''' Time of the last line read from the device. Any received line counts as a reply, and
    ''' DMSServer reconnects once this is more than 10 s old.
    ''' </summary>
    Private m_LastPingRecieved As DateTime
    ''' <summary>
    ''' Environment.TickCount when the last keep-alive version query was queued, so such queries go
    ''' out at most once per 1000 ms.
    ''' </summary>
    Private m_LastPingSent As Integer

    ''' <summary>
    ''' Outgoing commands, enqueued by caller threads and dequeued by the client thread, locked on
    ''' the queue itself. It is not cleared on reconnect, so commands queued while offline are sent
    ''' after the next connection, except in simulation where each tick empties it.
    ''' </summary>
    Private m_ToSend As Queue(Of String)
    Private m_HardwareVersion As String
    Private m_SoftwareVersion As String

    ''' <summary>
    ''' Framing for every command is start sign, name, delimiter-separated fields, a trailing
    ''' delimiter and CRLF. For example, SetDO(3, True) yields "$IHMSET,3,1," plus CRLF.
    ''' </summary>
    Const START_String As String = "$"
    Const STOP_String As String = vbCrLf
    Const DELIMITER_String As String = ","

    ''' <summary>
    ''' Run mode last reported by the device in a $IHMRUN reply, not the one last sent; SystemBeat
    ''' compares against it.
    ''' </summary>
    Private m_DMSRunMode As eDMSMode
    Private m_DataCount As Integer
    Private m_StartFromNVS As Boolean
    Private m_ZonesOn As Boolean
    Dim DEBUGLOG As Boolean
    Private DEBUG_Buffer As List(Of String)
    Private m_NVSDefined As Boolean
    ''' <summary>
    ''' Set when the device reports WaitForStart or Off, so the next sample first moves the current
    ''' values to history.
    ''' </summary>
    Private m_HoldValues As Boolean
    ''' <summary>
    ''' Set only by a $IHMIP reply and polled by SetNewIP.
    ''' </summary>
    Private m_ChangeIPWorked As Boolean
    Private m_BadUp As Boolean
#End Region

#Region " Public "

    Public Enum eDMSMode
        Off = 0
        Running = 1
        WaitForStart = 2
        ExternStarted = 3
        Pause = 4
        Reset = 5
    End Enum

    Public Event ChangedValues(ByVal reset As Boolean)
    Public Event InputChanged(ByVal Port As Integer, ByVal isActive As Boolean)
    Public Event NewConnection()

    Public Sub New()
        m_ToSend = New Queue(Of String)
        Test_Timer = New System.Windows.Forms.Timer
        Test_Random = New Random
        Test_Dic = New Dictionary(Of DMSChannel, Decimal)
        _DummyDMSData = New DMSData
    End Sub

    Private m_isSimulation As Boolean
    Public Property IsSimulation() As Boolean
        Get
            Return Me.m_isSimulation
        End Get
        Set(ByVal value As Boolean)
            Me.m_isSimulation = value
        End Set
    End Property

    Private _DummyDMSData As Object
    Private _DmsData As Object

    ''' <summary>
    ''' Public setter but private getter. Until a real DMSData is assigned, reads return the dummy
    ''' created in New instead of Nothing. Assigning Nothing drops the dummy too, so later reads
    ''' return Nothing.
    ''' </summary>
    Public Property m_DmsData() As DMSData
        Private Get
            If _DmsData Is Nothing Then
                Return CType(_DummyDMSData, DMSData)
            End If
            Return CType(_DmsData, DMSData)
        End Get
        Set(ByVal value As DMSData)
            _DmsData = value
            _DummyDMSData = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Stores the endpoint, which DMSServer reads on every connect attempt, then starts either the
    ''' 20 ms simulation timer or the connection thread.
    ''' </summary>
    Public Sub StartServer(ByVal IPAdress As String, ByVal Port As Integer)

        m_Port = Port
        m_IPAdress = IPAdress

        If m_isSimulation Then
            Test_Timer.Interval = 20
            Test_Timer.Enabled = True
        Else
            StartServer()
        End If



    End Sub
    ''' <summary>
    ''' Stops any previous client before starting a new thread, so repeated starts do not leave two
    ''' threads sharing m_TCPClient.
    ''' </summary>
    Private Sub StartServer()
        StopServer()

        If m_isSimulation Then
            Test_Timer.Interval = 20
            Test_Timer.Enabled = True
        Else

            m_ClientThread = New Thread(AddressOf DMSServer)
            m_ClientThread.Name = "DMSClientThread"

            m_ClientThread.Start()
        End If

    End Sub
    ''' <summary>
    ''' Closing the client first makes a blocked connect or read on the client thread fail, then the
    ''' thread is aborted; errors from either step are ignored. In simulation it returns at once and
    ''' leaves the timer running.
    ''' </summary>
    Public Sub StopServer()
        If m_isSimulation Then
            Return
        End If

        Try
            If m_TCPClient IsNot Nothing Then m_TCPClient.Close()
        Catch ex As Exception

        End Try
        Try
            If m_ClientThread IsNot Nothing Then m_ClientThread.Abort()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Takes the mode the system wants and sends it only when the device's reported mode differs.
    ''' Each send also moves current values to history and restarts the sample count. Until a
    ''' $IHMRUN reply updates m_DMSRunMode, every call repeats this. Modes other than WaitForStart
    ''' and Running are ignored.
    ''' </summary>
    Public Sub SystemBeat(ByVal DMSRunMode As eDMSMode, ByVal eOperationMode As DeviceZone.eOperationMode)

        Select Case DMSRunMode

            Case DMSCtrl.eDMSMode.WaitForStart
                ' After an external start through ExternCycle, WaitForStart is turned into
                ' Running.
                If m_StartFromNVS Then
                    If m_DMSRunMode <> eDMSMode.Running Then
                        SendRunMode(DMSCtrl.eDMSMode.Running)
                        m_DMSData.MoveToHistory()
                        m_DataCount = 0
                    End If
                Else
                    ' ExternStarted counts as already waiting, so it is not overwritten by
                    ' WaitForStart.
                    If m_DMSRunMode <> DMSCtrl.eDMSMode.WaitForStart And m_DMSRunMode <> DMSCtrl.eDMSMode.ExternStarted Then
                        SendRunMode(DMSCtrl.eDMSMode.WaitForStart)
                        m_DMSData.MoveToHistory()
                        m_DataCount = 0
                    End If
                End If
            Case DMSCtrl.eDMSMode.Running
                If m_DMSRunMode <> DMSCtrl.eDMSMode.Running Then
                    SendRunMode(DMSCtrl.eDMSMode.Running)
                    m_DMSData.MoveToHistory()
                    m_DataCount = 0
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Commands are dropped while disconnected; on the next connection DMSServer pushes the stored
    ''' mode through ChangedRunMode. For example, Running is encoded as "$IHMRUN,1,". In simulation
    ''' Off stops the timer and restarts the curve, and any other mode resumes it.
    ''' </summary>
    Private Sub SendRunMode(ByVal dmsRunMode As eDMSMode)
        If m_Connected Then
            SyncLock m_ToSend
                m_ToSend.Enqueue(START_String & "IHMRUN" & DELIMITER_String & CInt(dmsRunMode) & DELIMITER_String & STOP_String)
            End SyncLock
            If dmsRunMode = DMSCtrl.eDMSMode.Off Then m_DataCount = 0
        End If
        If m_isSimulation Then
            If dmsRunMode = DMSCtrl.eDMSMode.Off Then
                Test_Timer.Enabled = False
                ResetSimulation()
            Else
                Test_Timer.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Queues the state of a digital output, 1 for close and 0 otherwise; nothing is queued while
    ''' disconnected.
    ''' </summary>
    Public Sub SetDO(ByVal OutputNO As Integer, ByVal close As Boolean)
        If Not m_Connected Then
            Return
        End If
        SyncLock m_ToSend
            m_ToSend.Enqueue(START_String & "IHMSET" & DELIMITER_String & CStr(OutputNO) & DELIMITER_String & IIf(close, 1, 0) & DELIMITER_String & STOP_String)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the client thread until m_IsShutdown is set or the thread is aborted. Each pass
    ''' connects, queries the version, then alternates sending queued commands and reading lines
    ''' until an exception or silence ends it. It then logs, waits 1 s, closes the client and
    ''' connects again.
    ''' </summary>
    Private Sub DMSServer()
        While Not m_IsShutdown
            Try
                m_TCPClient = New TcpClient()
                ' With 5 s timeouts a stalled write or ReadLine throws and leads to a reconnect
                ' instead of hanging the loop.
                m_TCPClient.SendTimeout = 5000
                m_TCPClient.ReceiveTimeout = 5000

                m_TCPClient.Connect(m_IPAdress, m_Port)
                m_TextReader = New StreamReader(m_TCPClient.GetStream())
                m_TextWriter = New StreamWriter(m_TCPClient.GetStream())

                m_TextWriter.Write(START_String & "IHMVER" & DELIMITER_String & "?" & DELIMITER_String & STOP_String)
                Thread.Sleep(50)


                m_TextWriter.Flush()
                ' m_Connected is set before any reply so SendRunMode can queue. isConnected stays
                ' false until the first line arrives and sets m_ConfirmedConnected.
                m_Connected = True
                m_LastPingRecieved = DateTime.Now

                ' Pushes the stored zone and NVS settings to the freshly connected device;
                ' SendRunMode needs m_Connected already true for this.
                ChangedRunMode(Me.m_ZonesOn, Me.m_NVSDefined)
                RaiseEvent NewConnection()

                While m_Connected
                    While m_ToSend.Count > 0
                        Dim message As String
                        SyncLock m_ToSend
                            message = m_ToSend.Dequeue
                        End SyncLock
                        m_TextWriter.Write(message)
                        m_TextWriter.Flush()

                        m_TCPClient.GetStream().Flush()
                        ' Each queued command is flushed on its own and followed by a 10 ms pause.
                        Thread.Sleep(10)
                    End While

                    ' Lines are read only while the socket reports unread bytes; a partial line
                    ' makes ReadLine wait up to the 5 s receive timeout.
                    While m_TCPClient.GetStream.DataAvailable
                        EvalMessage(m_TextReader.ReadLine())
                        m_LastPingRecieved = DateTime.Now
                        CheckIfResetNeeded()

                        m_ConfirmedConnected = True
                    End While
                    Thread.Sleep(1)
                    ' Example: with the last line at t = 0 s, a version query is queued from about
                    ' t = 1 s and then once per second, and after t = 10 s the IOException forces
                    ' a reconnect.
                    If m_LastPingRecieved.AddSeconds(10) < DateTime.Now Then Throw New IOException("Disconnected")
                    If m_LastPingRecieved.AddSeconds(1) < DateTime.Now AndAlso Environment.TickCount - m_LastPingSent > 1000 Then
                        m_LastPingSent = Environment.TickCount
                        SyncLock m_ToSend
                            m_ToSend.Enqueue(START_String & "IHMVER" & DELIMITER_String & "?" & DELIMITER_String & STOP_String)
                        End SyncLock
                    End If
                End While

            Catch ex As SocketException
                ' Every handler clears both flags, so isConnected reports false and SendRunMode
                ' and SetDO stop queuing, then waits 1 s before the next attempt.
                m_Connected = False
                m_ConfirmedConnected = False
                Thread.Sleep(1000)
                CentralLog.Log(CentralLog.eSeverity.Fatal, CentralLog.eCategory.Hardware, "SocketException: " & ex.ToString)
            Catch ex As IOException
                m_Connected = False
                m_ConfirmedConnected = False
                Thread.Sleep(1000)
                CentralLog.Log(CentralLog.eSeverity.Fatal, CentralLog.eCategory.Hardware, "IOException: " & ex.ToString)

            Catch ex As Exception
                m_Connected = False
                m_ConfirmedConnected = False
                Thread.Sleep(1000)
                CentralLog.Log(CentralLog.eSeverity.Fatal, CentralLog.eCategory.Hardware, "Exception: " & ex.ToString)

            End Try

            Try
                ' A new TcpClient is built on each pass, so the old one is closed here whatever
                ' ended the session.
                m_TCPClient.Close()
            Catch ex As Exception
                CentralLog.Log(CentralLog.eSeverity.Fatal, CentralLog.eCategory.Hardware, "Close: " & ex.ToString)
            End Try
        End While
    End Sub

    Public ReadOnly Property isConnected() As Boolean
        Get
            Return m_Connected And Me.m_ConfirmedConnected
        End Get
    End Property

    Private Enum eCommandIdentifier
        Run
        SetSomething
        ResetSomething
        Data
        Version
    End Enum


    ''' <summary>
    ''' Dispatches one received line on its first comma-separated field; lines not starting with
    ''' "$IHM" are ignored. Any exception, such as too few fields or a non-numeric value, clears
    ''' m_Connected. That ends DMSServer's inner loop, so the client is closed and reconnected.
    ''' </summary>
    Private Sub EvalMessage(ByVal s As String)

        If s.StartsWith("$IHMDAT") Then
        End If
        If Not s.StartsWith("$IHM") Then Return

        Dim parts As String() = s.Split(","c)

        If parts.Length = 0 Then Return

        Dim command As eCommandIdentifier

        Try
            Select Case parts(0)

                Case "$IHMDAT"
                    command = eCommandIdentifier.Data
                    If m_HoldValues Then
                        m_HoldValues = False
                        m_DMSData.MoveToHistory()
                    End If
                    m_DataCount += 1

                    ' A data line carries 16 channel values in fields 1 to 16, which CDec parses
                    ' with the current culture.
                    For ix As Integer = 0 To 15

                        m_DMSData.AllChannels(ix).AppendToCurrentValue(CDec(parts(1 + ix)))
                    Next

                    If m_DMSRunMode = eDMSMode.WaitForStart Then

                    End If

                    RaiseEvent ChangedValues(False)
                Case "$IHMRUN"
                    command = eCommandIdentifier.Run
                    ' Field 1 is the numeric mode. For example, "$IHMRUN,2" sets WaitForStart and
                    ' arms m_HoldValues.
                    m_DMSRunMode = CType(CInt(parts(1)), eDMSMode)

                    If m_DMSRunMode = eDMSMode.WaitForStart Or m_DMSRunMode = eDMSMode.Off Then
                        m_HoldValues = True
                    End If
                Case "$IHMSET"
                    command = eCommandIdentifier.SetSomething
                Case "$IHMRESET"
                    command = eCommandIdentifier.ResetSomething
                Case "$IHMVER"
                    ' Any version reply, including answers to keep-alive queries, marks the link
                    ' up; fields 1 and 2 hold hardware and software versions.
                    m_Connected = True

                    command = eCommandIdentifier.Version
                    m_HardwareVersion = parts(1)
                    m_SoftwareVersion = parts(2)
                Case "$IHMGET"
                    ' Field 1 is a 1-based input number, and a 0 in field 2 means active. For
                    ' example, "$IHMGET,3,0" sets DIs(2) to True.
                    Dim ID As Integer = Convert.ToInt32(parts(1))
                    Dim Aktive As Boolean = Convert.ToInt32(parts(2)) = 0
                    m_DMSData.DIs(ID - 1) = Aktive
                    RaiseEvent ChangedValues(False)

                Case "$IHMIP"
                    m_ChangeIPWorked = True

            End Select

        Catch ex As Exception
            m_Connected = False
            CentralLog.Log(CentralLog.eSeverity.Fatal, CentralLog.eCategory.Hardware, "EvalMessage:" & ex.ToString)
        End Try

    End Sub
#End Region

#Region " Testing "

    ''' <summary>
    ''' Emits one simulated sample per channel each tick, then does the same bookkeeping as a
    ''' $IHMDAT line. Test_pos selects the phase: below 40, noise rising 0 to 0.9 per tick; then a
    ''' ramp up to 150; noise from -0.5 to +0.4 below 250; a ramp down to 600; then a slow decay. n
    ''' stays 0, so the first two bounds are 40 and 150.
    ''' </summary>
    Private Sub TestTimerTick() Handles Test_Timer.Tick

        ' The queue is emptied each tick so commands queued during simulation do not pile up.
        SyncLock m_ToSend
            m_ToSend.Clear()
        End SyncLock

        Try
            Dim n As Integer = 0
            For Each item As DMSChannel In Me.m_DmsData.Channels

                Select Case Test_pos
                    Case Is < 40 + n
                        Test_Dic(item) += (Test_Random.Next(0, 10) / 10)

                    Case Is < 150 + n
                        Test_Dic(item) += GetRampStep(40, 150, Test_pos)
                    Case Is < 250
                        Test_Dic(item) += (Test_Random.Next(-5, 5) / 10)
                        ' On the chosen channel, ticks 181 to 200 push the value one way by 0 to
                        ' 4.5 per tick and ticks 201 to 220 push it back, with m_BadUp choosing
                        ' the direction.
                        If m_BadOne = item.No AndAlso Test_pos <= 220 Then
                            If Test_pos > 200 Then
                                If m_BadUp Then
                                    Test_Dic(item) -= (Test_Random.Next(0, 10) / 2)
                                Else
                                    Test_Dic(item) += (Test_Random.Next(0, 10) / 2)
                                End If
                            ElseIf Test_pos > 180 Then
                                If m_BadUp Then
                                    Test_Dic(item) += (Test_Random.Next(0, 10) / 2)
                                Else
                                    Test_Dic(item) -= (Test_Random.Next(0, 10) / 2)
                                End If
                            End If
                        End If
                        ' Keeps the value in this phase from going below zero.
                        Test_Dic(item) = Max(Test_Dic(item), 0D)
                    Case Is < 600
                        Test_Dic(item) -= GetRampStep(250, 600, Test_pos)
                    Case Else
                        Test_Dic(item) -= (Test_Random.Next(0, 5) / 10)
                        Test_Dic(item) = Max(Test_Dic(item), 0D)
                End Select

                item.AppendToCurrentValue(Test_Dic(item))
            Next
            Test_pos += 1
        Catch ex As Exception
            ' A channel missing from Test_Dic throws here. ResetSimulation refills the new
            ' dictionary with a start value for every channel.
            Test_Dic = New Dictionary(Of DMSChannel, Decimal)
            Me.ResetSimulation()
        End Try

        ' Matches the hold, count and cycle-end handling of a real data line, so a simulated cycle
        ' also ends in CheckIfResetNeeded.
        If m_HoldValues Then
            m_HoldValues = False
            m_DMSData.MoveToHistory()
        End If
        m_DataCount += 1
        CheckIfResetNeeded()
        RaiseEvent ChangedValues(False)

    End Sub

    ''' <summary>
    ''' Restarts the simulated curve: Test_pos returns to 0 and each channel gets a start value from
    ''' 0 to 19. Channel 0 or 1 becomes the deviating one, and an even random number sets m_BadUp.
    ''' </summary>
    Public Sub ResetSimulation()
        m_BadOne = Test_Random.Next(0, 2)
        m_BadUp = Test_Random.Next Mod 2 = 0
        For Each item As DMSChannel In Me.m_DMSData.Channels
            Test_pos = 0
            Test_Dic(item) = CDec(Test_Random.Next(0, 20))
            Test_Time = DateTime.Now
        Next
        Me.m_DmsData.MoveToHistory()
    End Sub
    ''' <summary>
    ''' Returns 400 × (f(x) − f(x − 1/range)), with f(x) = x² + x⁸ − x¹⁰ and x = (value − start) /
    ''' (end − start). The steps telescope, so over a whole range they add up to about 400. For
    ''' example, at value 40 of 40..150, x is 0 and the step is 400 × (0 − f(−1/110)) ≈ −0.03.
    ''' </summary>
    Private Function GetRampStep(ByVal startvalue As Integer, ByVal endvalue As Integer, ByVal value As Integer) As Decimal
        Dim _anzahl As Integer = endvalue - startvalue
        Dim _pos As Integer = value - startvalue
        Dim _mod As Double = (_pos / _anzahl)
        Dim _modvor As Double = _mod - (1 / _anzahl)
        Dim _minus As Double = Math.Pow(_modvor, 2) + Math.Pow(_modvor, 8) - Math.Pow(_modvor, 10)
        Dim _plus As Double = Math.Pow(_mod, 2) + Math.Pow(_mod, 8) - Math.Pow(_mod, 10)
        Return CDec((_plus - _minus) * 400)
    End Function
    ''' <summary>
    ''' Returns ((value − start) × 4 / (end − start))² − 4. For example, start 0, end 10 and value 5
    ''' give 2² − 4 = 0.
    ''' </summary>
    Private Function GetN(ByVal startvalue As Integer, ByVal endvalue As Integer, ByVal value As Integer) As Decimal
        Dim _anzahl As Integer = endvalue - startvalue
        Dim _pos As Integer = (value - startvalue) * 4
        Dim _decpos As Decimal = CDec(_pos / _anzahl)
        Dim _ret As Decimal = (_decpos * _decpos) - 4
        Return _ret
    End Function

#End Region

#Region " General "
    ''' <summary>
    ''' True records m_StartFromNVS, which makes SystemBeat keep the device Running, and starts a
    ''' fresh counted cycle. False sends Off, which in simulation also stops the timer and resets
    ''' the curve.
    ''' </summary>
    Public Sub ExternCycle(ByVal CycleStarted As Boolean)
        Me.m_StartFromNVS = CycleStarted

        If CycleStarted Then
            Me.SendRunMode(DMSCtrl.eDMSMode.Running)
            Me.m_DataCount = 0
            Me.m_DMSData.MoveToHistory()
        Else
            SendRunMode(DMSCtrl.eDMSMode.Off)
        End If
    End Sub
    Private Sub CheckIfResetNeeded()
        ' Ends a cycle after more than CycleTime * DMSData.ValuesPerSecond samples. At the simulation's 20 ms tick
        ' that is CycleTime seconds, e.g. CycleTime 10 gives 501 samples.
        If Me.m_DataCount > Me.m_DMSData.CycleTime * DMSData.ValuesPerSecond Then
            SendRunMode(DMSCtrl.eDMSMode.Off)
            Me.m_DataCount = 0
            ' With zones on and NVS defined the device stays Off until ExternCycle starts the
            ' next cycle.
            If Me.m_ZonesOn Then
                If m_NVSDefined Then
                Else
                    ' Zones without NVS go back to waiting for a start on the device.
                    SendRunMode(DMSCtrl.eDMSMode.WaitForStart)
                End If
            Else
                ' Without zones the next cycle starts at once; in simulation the Off above reset
                ' the curve and this re-enables the timer.
                SendRunMode(DMSCtrl.eDMSMode.Running)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Stores the zone and NVS settings for CheckIfResetNeeded and for reconnects, then always
    ''' sends Off before the target mode. The target is WaitForStart for zones without NVS and
    ''' Running without zones.
    ''' </summary>
    Public Sub ChangedRunMode(ByVal ZonesOn As Boolean, ByVal NVSDefined As Boolean)
        Me.m_ZonesOn = ZonesOn
        Me.m_NVSDefined = NVSDefined

        If ZonesOn Then
            If NVSDefined Then
                SendRunMode(DMSCtrl.eDMSMode.Off)
            Else
                SendRunMode(DMSCtrl.eDMSMode.Off)
                SendRunMode(DMSCtrl.eDMSMode.WaitForStart)
            End If
        Else
            SendRunMode(DMSCtrl.eDMSMode.Off)
            SendRunMode(DMSCtrl.eDMSMode.Running)
        End If
        m_DMSData.ZonesOn(ZonesOn)
        Me.m_DMSData.MoveToHistory()
    End Sub
    ''' <summary>
    ''' Queues the new address and subnet zero-padded, then polls up to 1001 times with at least 2
    ''' ms sleeps, roughly 2 s, for the $IHMIP reply; only that reply counts as success. Unlike
    ''' SendRunMode it queues even while disconnected. A malformed subnet throws after the address
    ''' command is already queued.
    ''' </summary>
    Public Function SetNewIP(ByVal newIp As String, ByVal newSubnet As String) As Boolean
        m_ChangeIPWorked = False

        SyncLock m_ToSend
            m_ToSend.Enqueue(START_String & "IHMIP" & DELIMITER_String & PadIPAddr(newIp) & DELIMITER_String & STOP_String)
            m_ToSend.Enqueue(START_String & "IHMSUB" & DELIMITER_String & PadIPAddr(newSubnet) & DELIMITER_String & STOP_String)
        End SyncLock

        For ix As Integer = 0 To 1000
            If m_ChangeIPWorked Then Return True
            Thread.Sleep(2)
        Next

        Return False
    End Function
    Public Function PadIPAddr(ByVal Txt As String) As String

        Dim ip As System.Net.IPAddress = System.Net.IPAddress.Parse(Txt)
        Dim b() As Byte = ip.GetAddressBytes

        Return String.Format("{0:d3}.{1:d3}.{2:d3}.{3:d3}", b(0), b(1), b(2), b(3))

    End Function

#End Region

End Class
