' Drives a board of four-zone temperature controllers over CAN. Init builds the controllers and
' zones, binds each value type to a CAN object and starts the TR4CB1Driver, which owns the CAN
' port and the input and output contacts. The host then calls SystemBeat over and over. Each beat
' advances the version-read state machine, queues polls and mode writes, and sends every pending
' value as a frame on &H600 plus the controller number. It matches answers back through
' m_SentRequests and copies confirmed values into the zones' runtime values and errors.
' DeviceReady stays False until every controller's bootloader, software and hardware versions are
' confirmed; that last stage also decides 60 Hz and type L support.
Imports DeviceBase
Imports FS.NetDCU.CanPort

''' <summary>
''' Shared fields, so every DRV_TR4_CB1 in the process sees one set: the constructor writes SlaveIP,
''' Init writes DeviceZoneCount and the PairingDisconnect property reads the flag.
''' </summary>
Friend Class clsMain
    Public Shared DeviceZoneCount As Integer
    Public Shared SlaveIP As String = ""
    Public Shared PairingDisconnect As Boolean = False
End Class

Public Class DRV_TR4_CB1
    Inherits Device

    ''' <summary>
    ''' Set only by the four-argument Init; while False, SystemBeat returns at once and nothing is
    ''' polled or sent.
    ''' </summary>
    Private m_InitDone As Boolean
    Private m_SensorTyp As eSensorType = eSensorType.Typ_J
    ''' <summary>
    ''' Stays Unknown until the Frequency setter runs; the getter gives back the last value written,
    ''' not one read from the board.
    ''' </summary>
    Private m_Frequency As eFrequency = eFrequency.Unknown
    ''' <summary>
    ''' Owns the CanBus that SystemBeat, SendWatchDogCmd and the contact methods send and receive
    ''' through.
    ''' </summary>
    Private m_TR4CB1Driver As New TR4CB1Driver

    ''' <summary>
    ''' Starts at the DateTime default, so the first beat after Init is already more than a second
    ''' past it and sends the watchdog at once.
    ''' </summary>
    Private m_WatchDogSendTime As DateTime
    Private m_ErrorCount As Long
    Private m_SkipVersionCounter = 2
    'The highest power up valiue is 50Hz
    Private m_Supports60Hz As Boolean = False
    ''' <summary>
    ''' HandleVersionStateMachine moves this one stage per completed read, in the enum's order, and
    ''' DeviceReady is True only at ReadVersionFinished.
    ''' </summary>
    Private m_VersionReadStatus As eVersionReadStatus = eVersionReadStatus.ReadVersionStatusNotDefined
    ''' <summary>
    ''' False until the hardware-version stage finishes; then True only if every controller's
    ''' software version is 11 or more.
    ''' </summary>
    Private m_SupportsSensorTyp_L As Boolean

    Public Sub New(ByVal slaveIp As String)
        MyBase.New(4, eControllerType.NoController, slaveIp)
        m_SensorTyp = eSensorType.Typ_J

        clsMain.SlaveIP = slaveIp
    End Sub

    Private Enum eVersionReadStatus As Integer
        ReadVersionStatusNotDefined = -1
        ReadBootLoaderVersion = 0
        ReadSoftwareVersion = 1
        ReadHardwareVersion = 2
        ReadVersionFinished = 3
    End Enum

    ''' <summary>
    ''' Single-bit masks tested by CheckZoneError against the status word shifted right by four, so
    ''' zeSensorBreak (2) is bit 5 of RuntimeStatusWord2.
    ''' </summary>
    Private Enum eTR4ZoneErrorFlag As Integer
        zeTRIAC = 1
        zeSensorBreak = 2
        zeSensorSwitch = 4
        zeAdaptionError = 8
        zeCableBreak = 16
        zeWatchDogFailed = 32
    End Enum


    ' The board has no diagnostic relay to switch: a request to go into or out of the hardware
    ' diagnostic is ready at once (StartHardwareDiagnostic, StopHardwareDiagnostic).
    Private m_DiagnosticStateMachine As DeviceBase.Device.eDiagnosticStateMachine = eDiagnosticStateMachine.NormalModeRunning

    ''' <summary>
    ''' The setter lets the caller move the machine on after StartHardwareDiagnostic or
    ''' StopHardwareDiagnostic has put it in a Go...Ready state.
    ''' </summary>
    Public Overrides Property DiagnosticStateMachine() As DeviceBase.Device.eDiagnosticStateMachine
        Get
            Return m_DiagnosticStateMachine
        End Get
        Set(ByVal value As DeviceBase.Device.eDiagnosticStateMachine)
            m_DiagnosticStateMachine = value
        End Set
    End Property

    Public Overrides ReadOnly Property PairingDisconnect() As Boolean
        Get
            Return clsMain.PairingDisconnect
        End Get
    End Property



    Public Overrides ReadOnly Property isCurrentMeasured() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Leak-current border and current measurement always report False here, yet SystemBeat still
    ''' polls each zone's vtCurrent and passes it to the zone's runtime current.
    ''' </summary>
    Public Overrides Function SetLeakCurrentBorder(ByVal mA_Value As Integer) As Boolean
        Return False
    End Function

    Public Overrides Function StartCurrentMeasurement() As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property SupportsCurrentMeasurement() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ErrorCount() As Long
        Get
            Return m_ErrorCount
        End Get
    End Property

    ''' <summary>
    ''' True only after all three version reads are confirmed for every controller; a controller
    ''' that never answers keeps this False.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceReady() As Boolean
        Get
            Return (m_VersionReadStatus = eVersionReadStatus.ReadVersionFinished)
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentLeakBorder() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsHardwareDiagnostic() As DeviceBase.Device.eHardwareDiagnosticAvailible
        Get
            Return eHardwareDiagnosticAvailible.Available
        End Get
    End Property

    ''' <summary>
    ''' No hardware step is needed, so the machine goes straight to the ready state;
    ''' StopHardwareDiagnostic does the same for normal mode.
    ''' </summary>
    Public Overrides Sub StartHardwareDiagnostic()
        m_DiagnosticStateMachine = eDiagnosticStateMachine.GoToDiagnosticReady
    End Sub

    Public Overrides Sub StopHardwareDiagnostic()
        m_DiagnosticStateMachine = eDiagnosticStateMachine.GoToNormalModeReady
    End Sub

    Public Overrides ReadOnly Property HardwareDiagnosticDoneOnce() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property DiagnosticZonesReadyForNormalOperation() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' False before the version reads finish, so a caller asking early gets False even for a board
    ''' that can run 60 Hz.
    ''' </summary>
    Public Overrides ReadOnly Property Supports60Hz() As Boolean
        Get
            Return m_Supports60Hz
        End Get
    End Property

    ''' <summary>
    ''' An entry in the base class's m_OverwriteSensorDic wins; otherwise Typ_K gives 950, Typ_J
    ''' 650, and Typ_L or any other type 500.
    ''' </summary>
    Default Public Overrides ReadOnly Property MaxSensorTemp(ByVal SensorType As eSensorType) As Integer
        Get
            If m_OverwriteSensorDic.ContainsKey(SensorType) Then
                Return m_OverwriteSensorDic.Item(SensorType)
            Else
                Select Case SensorType
                    Case eSensorType.Typ_J
                        Return 650
                    Case eSensorType.Typ_K
                        Return 950
                    Case eSensorType.Typ_L
                        Return 500
                    Case Else
                        Return 500
                End Select
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property SupportSensorTypeSwitch() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Property Frequency() As DeviceBase.Device.eFrequency
        Get
            Return m_Frequency
        End Get
        Set(ByVal value As DeviceBase.Device.eFrequency)
            ' Each controller's FrequencyValue gets the enum's integer value as a write request;
            ' the value is stored only after all controllers have been asked.
            For Each Ctrl As DeviceController In Controller
                Ctrl.FrequencyValue.SendWriteRequest(CType(value, Integer))
            Next

            m_Frequency = value
        End Set
    End Property

    ''' <summary>
    ''' J and K are always supported; L follows the software-version check in
    ''' HandleVersionStateMachine and is False until it has run.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsSensorType(ByVal SensorType As DeviceBase.Device.eSensorType) As Boolean
        Get
            Select Case SensorType
                Case Device.eSensorType.Typ_J
                    Return True
                Case Device.eSensorType.Typ_K
                    Return True
                Case Device.eSensorType.Typ_L
                    Return m_SupportsSensorTyp_L
            End Select
        End Get
    End Property

    Public Overrides Property SinglePhaseOnly() As Boolean
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' The board takes J, K and L as codes 6, 7 and 8. The setter writes that code to every zone's
    ''' vtSensorType value and stores the new type only after all the writes are requested.
    ''' </summary>
    Public Overrides Property SensorType() As DeviceBase.Device.eSensorType
        Get
            Return m_SensorTyp
        End Get
        Set(ByVal value As DeviceBase.Device.eSensorType)

            Dim SetSensorType As Integer = CType(m_SensorTyp, Integer)

            Select Case value
                Case eSensorType.Typ_J
                    SetSensorType = 6
                Case eSensorType.Typ_K
                    SetSensorType = 7
                Case eSensorType.Typ_L
                    SetSensorType = 8
            End Select

            ' Zones are numbered from 1, matching the numbers Init gives them.
            For DevZoneIdx As Integer = 1 To Me.Zones.Count
                Me.Zones.GetZoneByNo(DevZoneIdx).Values.GetPublicValue(DeviceBase.CANBusValue.eValueType.vtSensorType).SendWriteRequest(SetSensorType)
            Next
            m_SensorTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Input contacts are read entirely by the driver object; CheckOnlyChanges is passed through
    ''' unchanged.
    ''' </summary>
    Public Overrides Function CheckInputContact(ByVal Contact As DeviceBase.Device.eInputContact, Optional ByVal CheckOnlyChanges As Boolean = False) As Boolean
        Return m_TR4CB1Driver.CheckInputContact(Contact, CheckOnlyChanges)
    End Function

    Public Overrides Function Init(ByVal MM1HexFile As String, ByVal TRMHexFile As String) As Boolean

    End Function

    ''' <summary>
    ''' Firmware update is not offered: never ready, start returns False and the status stays NoSet.
    ''' </summary>
    Public Overrides ReadOnly Property isReadyForFirmwareUpdate() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function StartFirmwareUpdate() As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property FirmwareUpdateStatus() As DeviceBase.Device.eFWUpdateStatus
        Get
            Return eFWUpdateStatus.NoSet
        End Get
    End Property

    Public Overrides Function Init(ByVal ZoneCount As Integer, ByVal Phases() As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Only ZoneCount is used; the phase masks are ignored. It returns False if the driver's Init
    ''' fails, and an exception anywhere also returns False with m_InitDone cleared.
    ''' </summary>
    Public Overrides Function Init(ByVal ZoneCount As Integer, Optional ByVal Phase1Zones As Long = 0, Optional ByVal Phase2Zones As Long = 0, Optional ByVal Phase3Zones As Long = 0) As Boolean
        clsMain.DeviceZoneCount = ZoneCount

        Try

            ' The controller count is the zone count divided by four and rounded up, so a zone count
            ' that is not a multiple of four still makes whole controllers of four zones. 8 gives
            ' 2 controllers, 6 gives 2 (8 zones), 10 gives 3 (12 zones), and 2 gives 1 (4 zones).
            For ControllerNo As Integer = 1 To (clsMain.DeviceZoneCount + 3) \ 4
                ' Zone numbering runs across controllers: controller 2, zone 3 becomes zone (2 -
                ' 1) * 4 + 3 = 7.
                Dim Ctrl As DeviceController = CreateController(ControllerNo, False)

                For ZoneNo As Integer = 1 To 4
                    CreateZone(((ControllerNo - 1) * 4) + ZoneNo, Ctrl, False)
                Next
            Next

            ' Each call binds one value type to one CAN object, and the rest of the driver looks
            ' values up by type. For example, the actual temperature SystemBeat polls as
            ' vtZoneCurrentTempValue is bound to ID_ERROR_SWITCH_ON_LIMIT_EXCEEDED.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtErrorCode, CANBusValue.eCANBusIdentifier.ID_ERROR_ACTUAL_TEMPERATURE, eCANBusCommand.ValueUp, &H0, True, 10)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneRuntimeStatusWord2, CANBusValue.eCANBusIdentifier.ID_ERROR_REFERENCE_TEMP, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneRuntimeStatusWord, CANBusValue.eCANBusIdentifier.ID_ERROR_CURRENT_TEMPERATURE, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 10)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtTempSetpoint, CANBusValue.eCANBusIdentifier.ID_ERROR_LOAD, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 100)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneCurrentTempValue, CANBusValue.eCANBusIdentifier.ID_ERROR_SWITCH_ON_LIMIT_EXCEEDED, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            ' The three output contacts share ID_ACTIONREQUEST, are never polled
            ' (ConfigOnlyNoPolling) and carry &H60 where the other values carry a working mode.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtOutputContact1, CANBusValue.eCANBusIdentifier.ID_ACTIONREQUEST, eCANBusCommand.ConfigOnlyNoPolling, &H60, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtOutputContact2, CANBusValue.eCANBusIdentifier.ID_ACTIONREQUEST, eCANBusCommand.ConfigOnlyNoPolling, &H60, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtOutputContact3, CANBusValue.eCANBusIdentifier.ID_ACTIONREQUEST, eCANBusCommand.ConfigOnlyNoPolling, &H60, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneReferenceTempCeramic, CANBusValue.eCANBusIdentifier.ID_MOTOR_OFF_TEMPERATURE, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 10)

            'TemperatureDifferentialStartGoal
            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneTemperatureDifferential, CANBusValue.eCANBusIdentifier.ID_MOTOR_ON_TEMPERATURE, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneMotorEngaged, CANBusValue.eCANBusIdentifier.ID_MOTOR_RELAY, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            ' The SensorType setter writes the board codes 6 to 8 through this value.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtSensorType, CANBusValue.eCANBusIdentifier.ID_ZONE_SENSOR_TYPE, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            ' Read by HandleVersionStateMachine in the order bootloader, software, hardware; the
            ' bootloader uses ValueUp while the other two use Read.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtBootLoaderVersion, CANBusValue.eCANBusIdentifier.ID_BOOT_LOADER_VERSION_REQUEST, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            DefineCANBusIdentifier(CANBusValue.eValueType.vtSoftwareVersion, CANBusValue.eCANBusIdentifier.ID_SOFTWARE_VERSION_REQUEST, eCANBusCommand.Read, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtHardwareVersion, CANBusValue.eCANBusIdentifier.ID_HARDWARE_VERSION_REQUEST, eCANBusCommand.Read, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            ' The regulation's values (PID, rate level and its border, the zone's current and its
            ' installed current, the error reading) and the mains frequency: the objects after the
            ' board's own.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtParameter_P, ID_PARAMETER_P, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtParameter_I, ID_PARAMETER_I, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtParameter_D, ID_PARAMETER_D, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtRateLevel, ID_RATE_LEVEL, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtPowerLimit, ID_POWER_LIMIT, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtCurrent, ID_CURRENT, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 100)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtCurrentInit, ID_CURRENT_INIT, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 100)
            DefineCANBusIdentifier(CANBusValue.eValueType.DeviceErrorReading, ID_ERROR_READING, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)
            ' The frequency is written by the Frequency setter only: it is ConfigOnlyNoPolling
            ' and, unlike the others, passes False in the fifth argument.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtFrequency, ID_FREQUENCY, eCANBusCommand.ConfigOnlyNoPolling, eWorkingMode.EnableGetValueFromCanBus, False, 1)

            ' Driver values are created per zone under the enum's name as a string and are kept
            ' apart from the public values; SystemBeat finds them with GetDriverValue and the same
            ' string.
            CreateZonesDriverValue(CANBusValue.eValueType.vtErrorReset.ToString)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtErrorReset.ToString, CANBusValue.eCANBusIdentifier.ID_RESET_ERROR, eCANBusCommand.ValueUp, eWorkingMode.StartStandby, True, 1)

            CreateZonesDriverValue(CANBusValue.eValueType.vtZoneMode.ToString)
            ' The zone mode is a Write-only object; SystemBeat writes it when the board's copy
            ' differs from the mode the zone should run in.
            DefineCANBusIdentifier(CANBusValue.eValueType.vtZoneMode.ToString, CANBusValue.eCANBusIdentifier.ID_SCAN_NODE, eCANBusCommand.Write, 0, False, 1)

            ' The rate level the board runs at is polled on a value of its own; the public one carries what CANProcess writes.
            CreateZonesDriverValue(CANBusValue.eValueType.vtRateLevel.ToString)
            DefineCANBusIdentifier(CANBusValue.eValueType.vtRateLevel.ToString, ID_RATE_LEVEL, eCANBusCommand.ValueUp, eWorkingMode.EnableGetValueFromCanBus, True, 1)

            ' Runs after every identifier is defined, so the driver starts with the full object
            ' set in place.
            Dim Ret As Boolean = m_TR4CB1Driver.Init(ZoneCount)

            If Ret = False Then
                Return False
            End If

            m_InitDone = True

        Catch ex As Exception
            m_InitDone = False
        End Try


        Return m_InitDone

    End Function

    ''' <summary>
    ''' The board needs no confirmation step, so every zone's mode switch counts as confirmed at
    ''' once.
    ''' </summary>
    Public Overrides Function isOperationModeSwitchConfirmed(ByVal Zone As DeviceBase.DeviceZone, Optional ByVal ResetetFlagIfTrue As Boolean = False) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Each contact is given to the driver as a byte index, a bit mask and that mask's inverse in
    ''' 16 bits, for example 64 and &amp;HFFBF for Alarm1. A contact not listed here changes
    ''' nothing.
    ''' </summary>
    Public Overrides Sub SetOutputContact(ByVal Contact As DeviceBase.Device.eOutputContact, ByVal Status As Boolean)
        Select Case Contact
            Case eOutputContact.Alarm1

                'BitNo2 für Kontakt eins
                m_TR4CB1Driver.SetOutputContact(2, 64, &HFFBF%, Status)

            Case eOutputContact.Alarm2

                'Kontakt 3neu
                m_TR4CB1Driver.SetOutputContact(2, 128, &HFF7F%, Status)

            Case eOutputContact.MainContractor

                'BitNo3 Kontakt 2
                m_TR4CB1Driver.SetOutputContact(3, 4, &HFFFB%, Status)

            Case eOutputContact.PowerOff

                'BitNo1 Kontakt 3
                m_TR4CB1Driver.SetOutputContact(3, 2, &HFFFD%, Status)

        End Select
    End Sub

    ''' <summary>
    ''' Every contact returns True, whatever its type.
    ''' </summary>
    Public Overrides Function SupportsOutputContact(ByVal Contact As DeviceBase.Device.eOutputContact) As Boolean
        Select Case Contact
            Case eOutputContact.Alarm1
                Return True
            Case eOutputContact.MainContractor
                Return True
            Case eOutputContact.PowerOff
                Return True
            Case eOutputContact.Alarm2
                Return True
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Every value type returns True; vtDeviceDiagnostics is named only to keep its existing
    ''' comment.
    ''' </summary>
    Public Overrides Function SupportsPublicValueTyp(ByVal ValueType As CANBusValue.eValueType) As Boolean
        Select Case ValueType
            Case CANBusValue.eValueType.vtDeviceDiagnostics
                'Muss supportetwerden, daund die ganzen Get Befehle von der 0815 nicht kommen
                Return True
            Case Else
                Return True
        End Select
    End Function

    ' A request goes to a board on &H600 + its controller number, the answer comes back on &H580 +
    ' that number with the request's object and sub-index (bytes 1-3); &H60 in byte 0 answers a
    ' write, any other answer carries the value read.
    Private Const CAN_ID_REQUEST As Integer = &H600
    Private Const CAN_ANSWER_WRITE As Byte = &H60
    Private Const ID_PARAMETER_P As Integer = &H200D
    Private Const ID_PARAMETER_I As Integer = &H200E
    Private Const ID_PARAMETER_D As Integer = &H200F
    Private Const ID_RATE_LEVEL As Integer = &H2010
    Private Const ID_POWER_LIMIT As Integer = &H2011
    Private Const ID_CURRENT_INIT As Integer = &H2012
    Private Const ID_ERROR_READING As Integer = &H2013
    Private Const ID_FREQUENCY As Integer = &H2014
    Private Const ID_CURRENT As Integer = &H2015
    ''' <summary>
    ''' Maps a RequestKey to the value whose frame was sent. A later request with the same key
    ''' replaces the entry; the shown code never removes one.
    ''' </summary>
    Private m_SentRequests As New Dictionary(Of Long, CANBusValue)

    ''' <summary>
    ''' One beat: the version reads, the polls of the zones' actual temperature, status word, current
    ''' and rate level, the zones' operation modes (a beat with enableAllZonesOutput writes an enabled
    ''' zone's mode, every beat writes Off to a zone that is off or disabled), then every pending read
    ''' and write goes out, the answers confirm their values, and the zones take the values read. The
    ''' watchdog goes out once a second.
    ''' </summary>
    Public Overrides Sub SystemBeat(ByVal enableAllZonesOutput As Boolean)
        ' Before Init succeeds there are no controllers, zones or identifiers to work on.
        If Not m_InitDone Then Exit Sub

        ' Runs first so the version read requests it issues go out in this same beat's send loop.
        HandleVersionStateMachine()

        For Each Zone As DeviceZone In Zones
            ' Only values in rsReady are asked again, so a value still waiting for its answer is
            ' not requested twice.
            For Each Typ As CANBusValue.eValueType In {CANBusValue.eValueType.vtZoneCurrentTempValue, CANBusValue.eValueType.vtZoneRuntimeStatusWord2, CANBusValue.eValueType.vtCurrent}
                If Zone.Values.GetPublicValue(Typ).ValueRequestState = CANBusValue.eValueRequestState.rsReady Then
                    Zone.Values.GetPublicValue(Typ).SendReadRequest()
                End If
            Next
            ' The board's rate level is polled on the driver value; the public vtRateLevel is left
            ' for writes.
            Dim RateLevel As CANBusValue = Zone.Values.GetDriverValue(CANBusValue.eValueType.vtRateLevel.ToString)
            If RateLevel.ValueRequestState = CANBusValue.eValueRequestState.rsReady Then RateLevel.SendReadRequest()

            ' A disabled zone is handled as Off, whatever its OperationMode says.
            Dim Mode As DeviceZone.eOperationMode = DeviceZone.eOperationMode.Off
            If Zone.IsEnabled Then Mode = Zone.OperationMode
            Dim ModeValue As CANBusValue = Zone.Values.GetDriverValue(CANBusValue.eValueType.vtZoneMode.ToString)
            ' Writes only on a change. With enableAllZonesOutput False, a zone in a running mode
            ' is not written, but an Off zone whose board value is not yet Off is. Or and And here
            ' evaluate both sides.
            If (enableAllZonesOutput Or Mode = DeviceZone.eOperationMode.Off) And ModeValue.Value(False) <> Mode Then ModeValue.SendWriteRequest(Mode)
        Next

        For Each Ctrl As DeviceController In Controller
            ' A new list, so adding the zones' values does not change Ctrl.Values.
            Dim CtrlValues As New List(Of CANBusValue)(Ctrl.Values)
            For Each Zone As DeviceZone In Ctrl.Zones
                CtrlValues.AddRange(Zone.Values)
            Next

            For Each Value As CANBusValue In CtrlValues
                Dim Cmd As Byte() = Nothing
                ' Values in any other state produce no frame this beat.
                Select Case Value.ValueRequestState
                    Case CANBusValue.eValueRequestState.rsToBeRead
                        Cmd = Value.GetReadCmd()
                    Case CANBusValue.eValueRequestState.rsToBeWritten
                        Cmd = Value.GetWriteCmd()
                End Select

                If Cmd IsNot Nothing Then
                    ' The value is registered and marked rsTransmitted before the frame goes out,
                    ' so its answer can be matched and the next beat does not send it again.
                    m_SentRequests(RequestKey(Ctrl.No, Cmd)) = Value
                    Value.ValueRequestState = CANBusValue.eValueRequestState.rsTransmitted
                    ' Controller 2's requests go out on &H600 + 2 = &H602.
                    m_TR4CB1Driver.CanBus.WriteTransmitData(CanTransmitFormat.eSTANDART, CAN_ID_REQUEST + Ctrl.No, 0, Cmd)
                End If
            Next
        Next

        Dim ev As New CanEvent
        ' Drains every pending event in this beat; the loop ends when ReadEventData returns
        ' nonzero.
        While m_TR4CB1Driver.CanBus.ReadEventData(ev) = 0
            Dim Value As CANBusValue = Nothing
            ' The answer's identifier Mod 128 gives back the controller number: &H582 is 1410, and
            ' 1410 Mod 128 = 2. The key is built from the answer's own bytes 0 to 3.
            If ev.event_type = CanEventFlags.CAN_EVENT_RX AndAlso m_SentRequests.TryGetValue(RequestKey(ev.data.id Mod 128, ev.data.msg), Value) Then
                ' An answer for a value no longer in rsTransmitted, such as a second answer to one
                ' request, is ignored.
                If Value.ValueRequestState = CANBusValue.eValueRequestState.rsTransmitted Then
                    If ev.data.msg(0) = CAN_ANSWER_WRITE Then
                        Value.ConfirmWrite()
                    Else
                        Value.ConfirmRead(ev.data.msg)
                    End If
                End If
            End If
        End While

        ' Only values confirmed by an answer are copied into the zone's runtime values.
        For Each Zone As DeviceZone In Zones
            Dim Temp As CANBusValue = Zone.Values.GetPublicValue(CANBusValue.eValueType.vtZoneCurrentTempValue)
            If Temp.ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                UpdateZoneRuntimeValueTemperatur(Zone, Temp.Value)
            End If

            Dim Current As CANBusValue = Zone.Values.GetPublicValue(CANBusValue.eValueType.vtCurrent)
            If Current.ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                UpdateZoneRuntimeValueCurrent(Zone, Current.Value)
            End If

            Dim RateLevel As CANBusValue = Zone.Values.GetDriverValue(CANBusValue.eValueType.vtRateLevel.ToString)
            If RateLevel.ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                UpdateZoneRuntimeValueRateLevel(Zone, RateLevel.Value)
            End If

            Dim Status As CANBusValue = Zone.Values.GetPublicValue(CANBusValue.eValueType.vtZoneRuntimeStatusWord2)
            If Status.ValueRequestState = CANBusValue.eValueRequestState.rsConfirmed Then
                ' The status word is stored first because CheckZoneError and
                ' GetActualOperationMode read it back from Zone.RuntimeStatusWord2.
                UpdateZoneRuntimeValueStatusWort2(Zone, CInt(Status.Value))
                UpdateSetZoneError(Zone, DeviceZone.eZoneError.TRIACFailed, CheckZoneError(Zone, eTR4ZoneErrorFlag.zeTRIAC))
                UpdateSetZoneError(Zone, DeviceZone.eZoneError.SensorBreak, CheckZoneError(Zone, eTR4ZoneErrorFlag.zeSensorBreak))
                UpdateSetZoneError(Zone, DeviceZone.eZoneError.POL, CheckZoneError(Zone, eTR4ZoneErrorFlag.zeSensorSwitch))
                UpdateSetZoneError(Zone, DeviceZone.eZoneError.CableBreak, CheckZoneError(Zone, eTR4ZoneErrorFlag.zeCableBreak))
                UpdateSetZoneError(Zone, DeviceZone.eZoneError.WatchDogFailed, CheckZoneError(Zone, eTR4ZoneErrorFlag.zeWatchDogFailed))
                ' Only a set adaption bit changes the last adaption result, to Failed; a clear bit
                ' leaves it as it was.
                If CheckZoneError(Zone, eTR4ZoneErrorFlag.zeAdaptionError) Then
                    UpdateRuntimeValueLastAdaptionResult(Zone, DeviceZone.eAdaptionResult.Failed)
                End If

                ' An adaption the board has taken (its mode in the status word) ends when the board
                ' is back in Off; the zone's mode follows it.
                If Zone.OperationMode = DeviceZone.eOperationMode.Adaption Then
                    If GetActualOperationMode(Zone) = DeviceZone.eOperationMode.Adaption Then
                        ' While the board's low nibble shows Adaption, the sub-mode marks the
                        ' adaption as taken. Once it shows another mode and that mark is set, the
                        ' zone returns to Off.
                        SetSubOperationMode(Zone, DeviceZone.eSubOperationMode.Adaption)
                    ElseIf Zone.SubOperationMode = DeviceZone.eSubOperationMode.Adaption Then
                        Zone.OperationMode = DeviceZone.eOperationMode.Off
                    End If
                End If

                ' A sensor break takes priority over a switched sensor, and the state is OK only
                ' if neither bit is set.
                If CheckZoneError(Zone, eTR4ZoneErrorFlag.zeSensorBreak) Then
                    UpdateZoneRuntimeValueSensorState(Zone, DeviceZone.eSensorState.SensorBreak)
                ElseIf CheckZoneError(Zone, eTR4ZoneErrorFlag.zeSensorSwitch) Then
                    UpdateZoneRuntimeValueSensorState(Zone, DeviceZone.eSensorState.SensorReverse)
                Else
                    UpdateZoneRuntimeValueSensorState(Zone, DeviceZone.eSensorState.SensorOK)
                End If
            End If
        Next

        ' DateDiff counts whole second boundaries crossed, so the watchdog goes out about once a
        ' second while beats keep coming.
        If DateDiff(DateInterval.Second, m_WatchDogSendTime, Now) >= 1 Then
            SendWatchDogCmd()
        End If
    End Sub

    ''' <summary>
    ''' Controller number, object (bytes 1-2) and sub-index (byte 3) of a request or its answer, and
    ''' whether it is a read (&H4x in byte 0), so a write and a read of one object can be under way together.
    ''' </summary>
    Private Function RequestKey(ByVal CtrlNo As Integer, ByVal Frame As Byte()) As Long
        ' Object bytes are taken low byte first. A read of &H2010 sub 0 on controller 2 (&H40,
        ' &H10, &H20, &H00) gives &H100000000 Or &H2000000 Or &H200000 Or &H1000 = &H102201000.
        ' The write answer &H60 has high nibble 6, so its flag is 0, the same as a write
        ' request's.
        Return If(Frame(0) >> 4 = 4, 1L << 32, 0L) Or (CLng(CtrlNo) << 24) Or (CLng(Frame(2)) << 16) Or (CLng(Frame(1)) << 8) Or Frame(3)
    End Function

    Private Sub SendWatchDogCmd()
        ' Byte 0 is 1 and the rest are zero, sent on identifier 0 rather than a controller's &H600
        ' address. It is not put in m_SentRequests, so no answer to it is matched.
        Dim sendata As Byte() = {1, 0, 0, 0, 0, 0, 0, 0}
        m_TR4CB1Driver.CanBus.WriteTransmitData(CanTransmitFormat.eSTANDART, 0, 0, sendata)
        m_WatchDogSendTime = Now
    End Sub

    ''' <summary>
    ''' Each stage sends one read request to every controller. It then stays in its state on later
    ''' calls until every controller reports rsConfirmed. Only then does it request the next
    ''' version, so the reads always run bootloader, then software, then hardware.
    ''' </summary>
    Private Sub HandleVersionStateMachine()

        ' Called once per beat; each stage either waits or sends the next reads and moves on, so a
        ' full pass takes at least four beats.
        Select Case m_VersionReadStatus
            Case eVersionReadStatus.ReadVersionStatusNotDefined
                If m_SkipVersionCounter > 0 Then
                    m_SkipVersionCounter -= 1
                End If

                ' The bootloader reads are requested on the first beat with no wait, and the state
                ' moves on at once.
                For Each Ctrl As DeviceController In Controller
                    Ctrl.BootloaderVersionValue.SendReadRequest()
                Next
                m_VersionReadStatus = eVersionReadStatus.ReadBootLoaderVersion

            Case eVersionReadStatus.ReadBootLoaderVersion
                Dim Finished As Boolean = True
                For Each Ctrl As DeviceController In Controller
                    ' One controller not yet in rsConfirmed holds the whole stage, and this code
                    ' sets no timeout.
                    If Ctrl.BootloaderVersionValue.ValueRequestState <> CANBusValue.eValueRequestState.rsConfirmed Then
                        Finished = False
                    End If
                Next

                If Finished = True Then
                    For Each Ctrl As DeviceController In Controller
                        Ctrl.SoftwareVersionValue.SendReadRequest()
                    Next
                    m_VersionReadStatus = eVersionReadStatus.ReadSoftwareVersion
                End If

            Case eVersionReadStatus.ReadSoftwareVersion
                Dim Finished As Boolean = True

                For Each Ctrl As DeviceController In Controller
                    If Ctrl.SoftwareVersionValue.ValueRequestState <> CANBusValue.eValueRequestState.rsConfirmed Then
                        Finished = False
                    End If
                Next

                If Finished = True Then
                    For Each Ctrl As DeviceController In Controller
                        Ctrl.HardwareVersionValue.SendReadRequest()
                    Next
                    m_VersionReadStatus = eVersionReadStatus.ReadHardwareVersion
                End If

            Case eVersionReadStatus.ReadHardwareVersion
                Dim Finished As Boolean = True

                For Each Ctrl As DeviceController In Controller
                    If Ctrl.HardwareVersionValue.ValueRequestState <> CANBusValue.eValueRequestState.rsConfirmed Then
                        Finished = False
                    End If
                Next

                If Finished = True Then
                    ' True only if every controller's software version is above 3: versions 4 and
                    ' 3 give False.
                    m_Supports60Hz = True
                    For Each Ctrl As DeviceController In Controller
                        'These are old device
                        If CType(Ctrl.SoftwareVersionValue.VersionsNo(True), Double) <= 3 Then
                            m_Supports60Hz = False
                        End If
                    Next

                    'max sensor type
                    m_SupportsSensorTyp_L = True
                    For Each Ctrl As DeviceController In Controller
                        'These are old device
                        If CType(Ctrl.SoftwareVersionValue.VersionsNo(True), Double) < 11 Then
                            m_SupportsSensorTyp_L = False
                        End If
                    Next


                    For Each Ctrl As DeviceController In Controller

                    Next
                    m_VersionReadStatus = eVersionReadStatus.ReadVersionFinished
                End If

            ' The finished state does nothing, so the versions are read only once per driver
            ' instance.
            Case eVersionReadStatus.ReadVersionFinished

        End Select

    End Sub

    Private Function GetActualOperationMode(ByVal Zone As DeviceZone) As DeviceZone.eOperationMode
        ' The low nibble of the status word is the board's mode: &H25 gives mode 5.
        Return CType(Zone.RuntimeStatusWord2 And &HF, DeviceZone.eOperationMode)
    End Function

    Private Function CheckZoneError(ByVal Zone As DeviceZone, ByVal TR4Err As eTR4ZoneErrorFlag) As Boolean

        ' Bits 4 to 14 become error bits 0 to 10: &H0125 gives &H12, which is zeSensorBreak (2)
        ' plus zeCableBreak (16).
        Dim ErrorBitsAvailibleInZoneError As Integer = (Zone.RuntimeStatusWord2 And &H7FFF) >> 4

        If TR4Err = eTR4ZoneErrorFlag.zeAdaptionError Then

        End If


        ' True only when every bit of the flag is set; each flag has one bit, so this tests that
        ' single bit.
        Return ((ErrorBitsAvailibleInZoneError And CType(TR4Err, Integer)) = CType(TR4Err, Integer))

    End Function

End Class
