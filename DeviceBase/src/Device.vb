''' <summary>
''' Abstract device model that subclasses fill in: a subclass calls CreateController and then
''' CreateZone to build its controllers and zones, CreateZonesDriverValue to add extra values to the
''' zones built so far, and DefineCANBusIdentifier to bind CAN bus ids and commands to the zone and
''' controller values. Every zone lands in the device's own zone list (normal or helper) and also in
''' its parent controller's list, so the same DeviceZone object is reached from both sides.
''' Constructor arguments go to shared members of clsMain, which every Device instance reads back,
''' for example through ControllerTyp. Subclasses report firmware progress and contact changes
''' through the protected Raise methods. A cycle-start signal from the NVS controller is passed on
''' to the DMS controller once one is assigned.
''' </summary>
Public MustInherit Class Device

#Region "Events"
    ''' <summary>
    ''' Raised through RaiseInputContactChangedEvent; each raise carries both flags together, so a
    ''' handler receives the boost and reduction states in one call.
    ''' </summary>
    Public Delegate Sub InputContactChangedEventHandler(ByVal isExternalBoostActiv As Boolean, ByVal isExternalReductionActiv As Boolean)
    Public Event InputContactChanged As InputContactChangedEventHandler

    ''' <summary>
    ''' Raised only through RaiseFirmwareUpdateInfoEvent, because Visual Basic lets only the
    ''' declaring class use RaiseEvent on its events.
    ''' </summary>
    Public Delegate Sub FirmewareUpdateInfoEventHandler(ByVal InfoText As String)
    Public Event FirmewareUpdateInfo As FirmewareUpdateInfoEventHandler
    ''' <summary>
    ''' Raised through RaiseFirmwareUpdateProcessEvent; Percent is passed on as the subclass
    ''' supplies it, with no range check in this class.
    ''' </summary>
    Public Delegate Sub FirmewareUpdateProcessEventHandler(ByVal ProcessText As String, ByVal Percent As Integer)
    Public Event FirmewareUpdateProcess As FirmewareUpdateProcessEventHandler
#End Region

#Region "Member"

    ''' <summary>
    ''' Filled by SetOverwriteMaxSensorTemp; holds at most one entry per sensor type, and a later
    ''' call for the same type replaces the earlier value.
    ''' </summary>
    Protected m_OverwriteSensorDic As New Dictionary(Of eSensorType, Integer)
    ''' <summary>
    ''' Starts at -1 and changes only through SetOverwriteLeakCurrent; protected, so derived classes
    ''' read it directly.
    ''' </summary>
    Protected m_OverwriteLeakCurrent As Integer = -1

    ''' <summary>
    ''' Public and filled by InitDebugPinInfos in the constructor, so it already holds entries when
    ''' the device exists.
    ''' </summary>
    Public DebugPinInfo As New List(Of IODebugInfo)
    ''' <summary>
    ''' Filled by InitDebugPDOInfos in the constructor with eight named entries whose values start
    ''' as the text of -1.
    ''' </summary>
    Public DebugPDOs As New List(Of PDODebugInfo)

#End Region

    ''' <summary>
    ''' The abstract members below are the contract each concrete device implements; no code in this
    ''' base class calls them.
    ''' </summary>
    Public MustOverride Property DiagnosticStateMachine() As eDiagnosticStateMachine
    ''' <summary>
    ''' Two Init overloads describe the zone-to-phase assignment, one as an array and one as three
    ''' Long values; the third overload takes two file paths for a firmware update instead.
    ''' </summary>
    Public MustOverride Function Init(ByVal ZoneCount As Integer, ByVal Phases() As Integer) As Boolean
    Public MustOverride Function Init(ByVal ZoneCount As Integer, Optional ByVal Phase1Zones As Long = 0, Optional ByVal Phase2Zones As Long = 0, Optional ByVal Phase3Zones As Long = 0) As Boolean

    Public MustOverride Function Init(ByVal MM1HexFile As String, ByVal TRMHexFile As String) As Boolean
    Public MustOverride ReadOnly Property isReadyForFirmwareUpdate() As Boolean
    Public MustOverride Function StartFirmwareUpdate() As Boolean

    Public MustOverride Sub SystemBeat(ByVal enableAllZonesOutput As Boolean)
    Public MustOverride Property SensorType() As eSensorType
    Public MustOverride Property Frequency() As eFrequency
    Public MustOverride ReadOnly Property DeviceReady() As Boolean
    Public MustOverride ReadOnly Property SupportSensorTypeSwitch() As Boolean
    Public MustOverride ReadOnly Property SupportsSensorType(ByVal SensorType As eSensorType) As Boolean
    Public MustOverride ReadOnly Property MaxSensorTemp(ByVal SensorType As eSensorType) As Integer
    Public MustOverride Property SinglePhaseOnly() As Boolean
    Public MustOverride ReadOnly Property ErrorCount() As Long

    Public MustOverride Sub SetOutputContact(ByVal Contact As eOutputContact, ByVal Status As Boolean)
    Public MustOverride Function CheckInputContact(ByVal Contact As eInputContact, Optional ByVal CheckOnlyChanges As Boolean = False) As Boolean

    Public MustOverride Function SupportsPublicValueTyp(ByVal ValueType As CANBusValue.eValueType) As Boolean
    Public MustOverride Function SupportsOutputContact(ByVal Contact As eOutputContact) As Boolean

    Public MustOverride ReadOnly Property Supports60Hz() As Boolean

    Public MustOverride ReadOnly Property SupportsCurrentMeasurement() As Boolean
    Public MustOverride Function StartCurrentMeasurement() As Boolean
    Public MustOverride ReadOnly Property isCurrentMeasured() As Boolean
    Public MustOverride Function SetLeakCurrentBorder(ByVal mA_Value As Integer) As Boolean
    Public MustOverride Function isOperationModeSwitchConfirmed(ByVal Zone As DeviceZone, Optional ByVal ResetetFlagIfTrue As Boolean = False) As Boolean
    Public MustOverride ReadOnly Property FirmwareUpdateStatus() As eFWUpdateStatus
    Public MustOverride ReadOnly Property CurrentLeakBorder() As Integer

    Public MustOverride ReadOnly Property SupportsHardwareDiagnostic() As eHardwareDiagnosticAvailible
    Public MustOverride Sub StartHardwareDiagnostic()
    Public MustOverride Sub StopHardwareDiagnostic()
    Public MustOverride ReadOnly Property HardwareDiagnosticDoneOnce() As Boolean
    Public MustOverride ReadOnly Property DiagnosticZonesReadyForNormalOperation() As Boolean

    ''' <summary>
    ''' Main zone list, filled by CreateZone when isHelperZone is False and returned by Zones.
    ''' </summary>
    Private m_Zones As New DeviceZones

    ''' <summary>
    ''' Filled by CreateController and returned by Controller.
    ''' </summary>
    Private m_Controllers As New DeviceControllers

    ''' <summary>
    ''' Zones created with isHelperZone True; not returned by any public property, but they still
    ''' receive CAN identifiers and driver values along with the main zones.
    ''' </summary>
    Private m_HelperZones As New DeviceZones

    ''' <summary>
    ''' Controllers created with isHelperController True, kept apart from the list that Controller
    ''' returns.
    ''' </summary>
    Private m_HelperController As New DeviceControllers

    ''' <summary>
    ''' Each entry records direction, connector pin label, bank, offset within the bank and a
    ''' display text; outputs are added before inputs and the list keeps that order. The method is
    ''' public, so calling it again after construction appends a second, duplicate set.
    ''' </summary>
    Public Sub InitDebugPinInfos()

        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eOut, "J1_54 ", 1, 11, "Neg Flanke schaltet aus"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eOut, "J2_86 ", 2, 20, "DiagnoseRelay"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eOut, "J2_87", 4, 11, "OUT_ALARM "))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eOut, "J2_92 ", 2, 13, "OUT_Res"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eOut, "J2_100", 2, 18, "Hauptschütz"))

        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J1_52", 1, 10, "low = PN"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_73", 4, 17, "DETECT_SP2"))

        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_74", 2, 6, "CODE_SP1_BIT1/8"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_75", 4, 7, "DETECT_SP1"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_76", 2, 7, "CODE_SP2_BIT1/8"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_77", 4, 8, "CODE_SP2_BIT0/8"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_78", 2, 8, "CODE_SP1_BIT2/8"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_79", 4, 6, "CODE_SP1_BIT0/8"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_80", 2, 9, "CODE_SP2_BIT2/8"))

        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_88", 2, 12, "IN_Res1"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_89", 4, 2, "IN_Boost"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_90", 2, 14, "IN_ABS,"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_94 ", 2, 15, "IN_Res0"))
        DebugPinInfo.Add(New IODebugInfo(IODebugInfo.eDirection.eIn, "J2_96", 2, 16, "IN_Taster"))

    End Sub

    ''' <summary>
    ''' Adds two groups of four named entries, each starting with -1 turned into text by
    ''' PDODebugInfo.
    ''' </summary>
    Private Sub InitDebugPDOInfos()

        DebugPDOs.Add(New PDODebugInfo("L1", -1))
        DebugPDOs.Add(New PDODebugInfo("L2", -1))
        DebugPDOs.Add(New PDODebugInfo("L3", -1))
        DebugPDOs.Add(New PDODebugInfo("PTY", -1))

        DebugPDOs.Add(New PDODebugInfo("L1", -1))
        DebugPDOs.Add(New PDODebugInfo("L2", -1))
        DebugPDOs.Add(New PDODebugInfo("L3", -1))
        DebugPDOs.Add(New PDODebugInfo("Null", -1))

    End Sub

#Region "Klassen zur Anzeige von Debug Daten"
    ''' <summary>
    ''' Data holder for one pin in the debug display; the constructor leaves ActualOutput unset.
    ''' </summary>
    Public Class IODebugInfo
        Public Enum eDirection
            eIn
            eOut
            eIO
        End Enum
        ''' <summary>
        ''' Unknown is 0 and therefore the default, so a new IODebugInfo reports Unknown until
        ''' ActualOutput is written.
        ''' </summary>
        Public Enum OutputState
            Unknown = 0
            High = 1
            Low = 2
        End Enum

        Public direction As eDirection
        Public Pin As String
        Public Bank As Integer
        Public Bank_Offset As Integer
        Public Description As String

        Public ActualOutput As OutputState

        Public Sub New(ByVal direction As eDirection, ByVal pin As String, ByVal bank As Integer, ByVal bankOffset As Integer, ByVal description As String)
            Me.direction = direction
            Me.Pin = pin
            Me.Bank = bank
            Me.Bank_Offset = bankOffset
            Me.Description = description
        End Sub
    End Class

    ''' <summary>
    ''' Name and value pair for a debug display, with the value kept as text.
    ''' </summary>
    Public Class PDODebugInfo
        Public Name As String
        Public Value As String

        Public Sub New(ByVal name As String, ByVal value As Double)
            Me.Name = name
            ' CStr formats the Double with the current culture, so -1 becomes "-1" and a fraction
            ' uses the local decimal separator.
            Me.Value = CStr(value)
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Declared WithEvents, so assigning an instance in InitNVSController attaches the Handles
    ''' clause below without further wiring.
    ''' </summary>
    Private WithEvents m_NVSCtrl As NVSController

    ''' <summary>
    ''' Passes the cycle-start flag on to the DMS controller; while DMSCtrl is still Nothing the
    ''' signal is dropped, so DMSCtrl should be assigned before NVS cycles matter.
    ''' </summary>
    Private Sub m_NVSCtrl_NVSCycleStarted(ByVal NVSCycleStarted As Boolean) Handles m_NVSCtrl.NVSCycleStarted
        If Not (m_DMSCtrl Is Nothing) Then
            m_DMSCtrl.ExternCycle(NVSCycleStarted)
        End If
    End Sub

    ''' <summary>
    ''' Assigned from outside through the DMSCtrl property; in this class it is only used to forward
    ''' NVS cycle events.
    ''' </summary>
    Private m_DMSCtrl As DMSCtrl

    Public Property DMSCtrl() As DMSCtrl
        Get
            Return m_DMSCtrl
        End Get
        Set(ByVal value As DMSCtrl)
            m_DMSCtrl = value
        End Set
    End Property

    ''' <summary>
    ''' Written by derived classes; the property is Overridable, so a subclass may also compute the
    ''' value instead of using this field.
    ''' </summary>
    Protected m_PairingDisconnect As Boolean = False
    Public Overridable ReadOnly Property PairingDisconnect() As Boolean
        Get
            Return m_PairingDisconnect
        End Get
    End Property

    ' *******************************************************************************************************************************************************
    '* 08.07.2010 - Anstelle der Anzahl der Zonen wird die Anzahl der Controller übergeben, danach erfolgt die Überschreibung der Geraetetyp-Spefifischen Werte
    '* Aufrufparameter:
    '* CtrlZoneCount (int) - Anzahl der Zonen, die der Controller steuert (zum erzeugen entspr. der Anzahl passender DeviceZones)
    Public Sub New(ByVal CtrlZoneCount As Integer, ByVal CtrlTyp As eControllerType, Optional ByVal SlaveIP As String = "")
        ' The arguments are stored on shared members of clsMain rather than on this instance, so
        ' constructing a second Device overwrites what the first one set. No zones or controllers
        ' are created here; the subclass builds them through CreateController and CreateZone.
        clsMain.CtrlZoneCount = CtrlZoneCount
        clsMain.ControllerTyp = CtrlTyp
        clsMain.SlaveIP = SlaveIP
        InitDebugPinInfos()
        InitDebugPDOInfos()
    End Sub

    ' *******************************************************************************************************************************************************
    ' * 30.05.2010 - Anstelle der RangeArr gibt es jetzt einfach Zones und jede Zone besitzt ihre Hilfseinstellungen für den Rang, Phase, Reglerart etc.
    Public ReadOnly Property Zones() As DeviceZones
        Get
            ' Returns the live list, so zones appear here as soon as CreateZone adds them.
            Return m_Zones
        End Get
    End Property


    Public ReadOnly Property Controller() As DeviceControllers
        Get
            Return m_Controllers
        End Get
    End Property

    Public ReadOnly Property ControllerTyp() As eControllerType
        Get
            ' Read from shared state set in the constructor, so it reflects the Device constructed
            ' most recently.
            Return clsMain.ControllerTyp
        End Get
    End Property


    ''' <summary>
    ''' Creates the NVS controller only on the first call; later calls keep the existing instance
    ''' and ignore their arguments, and the function returns True in every case.
    ''' </summary>
    Public Function InitNVSController(ByVal IPAdress As String, ByVal Port As Integer, ByVal MaxChannelCount As Integer, ByVal AppPath As String, ByVal isSimulation As Boolean) As Boolean
        If (m_NVSCtrl Is Nothing) Then
            m_NVSCtrl = New NVSController(IPAdress, Port, MaxChannelCount, AppPath, isSimulation)
        End If
        Return True
    End Function

    Public ReadOnly Property NVSController() As NVSController
        Get
            Return m_NVSCtrl
        End Get
    End Property

    ''' <summary>
    ''' Inserts the value for a new sensor type or replaces the stored one, so repeated calls for
    ''' the same type never fail on a duplicate key.
    ''' </summary>
    Public Sub SetOverwriteMaxSensorTemp(ByVal OverwriteSensorType As eSensorType, ByVal OverwriteMaxSensorTemp As Integer)
        If m_OverwriteSensorDic.ContainsKey(OverwriteSensorType) Then
            m_OverwriteSensorDic.Item(OverwriteSensorType) = OverwriteMaxSensorTemp
        Else
            m_OverwriteSensorDic.Add(OverwriteSensorType, OverwriteMaxSensorTemp)
        End If
    End Sub

    Public Sub SetOverwriteLeakCurrent(ByVal OverwriteValue As Integer)
        m_OverwriteLeakCurrent = OverwriteValue
    End Sub


    ''' <summary>
    ''' Counts up to the last zone showing activity rather than counting active zones: the result is
    ''' the highest index whose zone reports SensorOK or a current above 0.05, plus one. Example:
    ''' with five zones where only zone 1 has SensorOK and zone 3 draws 0.1, the result is 4, and
    ''' the idle zones 0 and 2 are still counted. With no such zone, or no zones at all, it is 0.
    ''' </summary>
    Public ReadOnly Property PotentialZoneCount() As Integer
        Get
            Dim PotZoneCount As Integer = 0

            For Index As Integer = 0 To Me.Zones.Count - 1
                Dim zone As DeviceZone = Me.Zones.Item(Index)
                ' Or, not OrElse, so CurrentActual is read even when the sensor is already OK; the
                ' result is unaffected.
                If zone.SensorState = DeviceZone.eSensorState.SensorOK Or zone.CurrentActual > 0.05F Then
                    PotZoneCount = Index + 1
                End If
            Next

            Return PotZoneCount
        End Get
    End Property

    ''' <summary>
    ''' These protected wrappers give subclasses their only way to fire the three events declared
    ''' above.
    ''' </summary>
    Protected Sub RaiseFirmwareUpdateInfoEvent(ByVal Infotext As String)
        RaiseEvent FirmewareUpdateInfo(Infotext)
    End Sub
    Protected Sub RaiseFirmwareUpdateProcessEvent(ByVal Processtext As String, ByVal Percent As Integer)
        RaiseEvent FirmewareUpdateProcess(Processtext, Percent)
    End Sub
    Protected Sub RaiseInputContactChangedEvent(ByVal isExternalBoostActiv As Boolean, ByVal isExternalReductionActiv As Boolean)
        RaiseEvent InputContactChanged(isExternalBoostActiv, isExternalReductionActiv)
    End Sub

    ''' <summary>
    ''' This and the pass-through methods below each forward one call to the given zone and add no
    ''' check of their own; a Nothing zone throws.
    ''' </summary>
    Protected Sub SetSubOperationMode(ByVal Zone As DeviceZone, ByVal NewSubMode As DeviceZone.eSubOperationMode)
        Zone.SetSubOperationMode(NewSubMode)
    End Sub

    ''' <summary>
    ''' Number of entries in the value-type enum as counted by clsMain, the same bound
    ''' DefineCANBusIdentifier uses when matching a type to the zone values.
    ''' </summary>
    Protected ReadOnly Property DeviceZoneValueCount() As Integer
        Get
            Return clsMain.GetItemCountForValueTypeEnum()
        End Get
    End Property

    ''' <summary>
    ''' Binds the identifier to every value whose key matches, in every main and helper zone;
    ''' controller values are not touched. Only ValueKey is upper-cased before the compare, so a
    ''' value matches only if its stored key is already upper-case, and a Nothing ValueKey throws.
    ''' </summary>
    Protected Sub DefineCANBusIdentifier(ByVal ValueKey As String, ByVal CobID As Integer, ByVal WriteCommand As Byte, ByVal ReadCommand As Byte, ByVal is16BitValue As Boolean, Optional ByVal Factor As Integer = 1)
        For Each Zone As DeviceZone In m_Zones
            For Each Value As CANBusValue In Zone.Values
                If ValueKey.ToUpper = Value.ValueKey Then
                    Value.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                End If
            Next
        Next

        For Each Zone As DeviceZone In m_HelperZones
            For Each Value As CANBusValue In Zone.Values
                If ValueKey.ToUpper = Value.ValueKey Then
                    Value.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                End If
            Next
        Next
    End Sub

    Protected Sub DefineCANBusIdentifier(ByVal ValueTyp As CANBusValue.eValueType, ByVal CobID As Integer, ByVal WriteCommand As Byte, ByVal ReadCommand As Byte, ByVal is16BitValue As Boolean, Optional ByVal Factor As Integer = 1)
        '' Test, ob die Werte-Instanz vorhanden ist
        For Each Zone As DeviceZone In m_Zones
            ' The Select inside the loop fires only for the Index equal to ValueTyp, so each zone
            ' is configured once when ValueTyp lies between 0 and the enum count minus one, and
            ' not at all otherwise.
            For Index As Integer = 0 To clsMain.GetItemCountForValueTypeEnum() - 1
                Select Case ValueTyp
                    Case Index
                        Zone.Values.GetPublicValue(ValueTyp).DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                End Select
            Next
        Next

        For Each Zone As DeviceZone In m_HelperZones
            For Index As Integer = 0 To clsMain.GetItemCountForValueTypeEnum() - 1
                Select Case ValueTyp
                    Case Index
                        Zone.Values.GetPublicValue(ValueTyp).DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                End Select
            Next
        Next

        ' Each controller in Controller then receives the identifier on the one value matching the
        ' type; types not named in this Select leave the controllers unchanged.
        For Each Controller As DeviceController In m_Controllers
            Select Case ValueTyp
                Case CANBusValue.eValueType.vtBootLoaderVersion
                    Controller.BootloaderVersionValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtSoftwareVersion
                    Controller.SoftwareVersionValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtHardwareVersion
                    Controller.HardwareVersionValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtFrequency
                    Controller.FrequencyValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtSaveParameter
                    Controller.SaveParameterValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtPhase1Zones
                    Controller.Phase1ZonesValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtPhase2Zones
                    Controller.Phase2ZonesValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtPhase3Zones
                    Controller.Phase3ZonesValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtLeakageCurrent
                    Controller.LeakageCurrentValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtStartCurrentMeasurement
                    Controller.StartCurrentMeasurementValue.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtDips
                    Controller.Dips.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)

                Case CANBusValue.eValueType.vtDiagnosticStateMachine
                    Controller.DiagnosticStateMachine.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                Case CANBusValue.eValueType.vtDiagnosticStart
                    Controller.DiagnosticStart.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
                Case CANBusValue.eValueType.vtSinglePhaseOnly
                    Controller.SinglePhaseOnly.DefineCANBusIdentifier(CobID, WriteCommand, ReadCommand, is16BitValue, Factor)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds the driver value only to zones that exist at call time, in both lists; zones created
    ''' later do not get it, so this call belongs after the CreateZone calls.
    ''' </summary>
    Protected Sub CreateZonesDriverValue(ByVal ValueKey As String)
        For Each zone As DeviceZone In m_Zones
            zone.CreateDriverValue(ValueKey)
        Next
        For Each zone As DeviceZone In m_HelperZones
            zone.CreateDriverValue(ValueKey)
        Next
    End Sub


    Protected Sub UpdateRuntimeValueLastAdaptionResult(ByVal Zone As DeviceZone, ByVal Result As DeviceZone.eAdaptionResult)
        Zone.UpdateRuntimeValueLastAdaptionResult(Result)
    End Sub

    Protected Sub UpdateZoneRuntimeValueStatusWort2(ByVal Zone As DeviceZone, ByVal Status As Integer)
        Zone.UpdateZoneRuntimeValueStatusWort2(Status)
    End Sub

    Protected Sub UpdateZoneRuntimeValueTemperatur(ByVal Zone As DeviceZone, ByVal Temperatur As Double)
        Zone.UpdateRuntimeValueTemeratur(Temperatur)
    End Sub

    Protected Sub UpdateZoneRuntimeValueCurrent(ByVal Zone As DeviceZone, ByVal Current As Double)
        Zone.UpdateRuntimeValueCurrent(Current)
    End Sub

    Protected Sub UpdateZoneRuntimeValueRateLevel(ByVal Zone As DeviceZone, ByVal Ratelevel As Integer)
        Zone.UpdateRuntimeValueRateLevel(Ratelevel)
    End Sub

    Protected Sub UpdateZoneRuntimeValueSensorState(ByVal Zone As DeviceZone, ByVal SensorState As DeviceZone.eSensorState)
        Zone.UpdateRuntimeValueSensorState(SensorState)
    End Sub

    Protected Sub UpdateSetZoneError(ByVal Zone As DeviceZone, ByVal ZoneError As DeviceZone.eZoneError, ByVal isError As Boolean)
        Zone.UpdateSetZoneError(ZoneError, isError)
    End Sub

    ' *******************************************************************************************************************************************************
    Protected Function CreateController(ByVal No As Integer, Optional ByVal isHelperController As Boolean = False) As DeviceController
        ' Helper controllers go to a separate list that Controller does not return; either way,
        ' the new controller gets this device as its parent.
        Dim NewController As New DeviceController(No, Me)
        If isHelperController = True Then
            m_HelperController.Add(NewController)
        Else
            m_Controllers.Add(NewController)
        End If
        Return NewController
    End Function

    ' *******************************************************************************************************************************************************
    Protected Function CreateZone(ByVal No As Integer, ByVal ParentController As DeviceController, Optional ByVal isHelperZone As Boolean = False) As DeviceZone
        ' The zone is registered twice: in the device's main or helper list, and in every case in
        ' the parent controller's own Zones. A Nothing ParentController therefore fails at
        ' AddZone, and No is not checked for duplicates.
        Dim NewZone As New DeviceZone(No, ParentController)
        If isHelperZone = True Then
            m_HelperZones.Add(NewZone)
        Else
            m_Zones.Add(NewZone)
        End If
        ParentController.AddZone(NewZone)
        Return NewZone
    End Function

#Region "Diverse Enumns"
    ''' <summary>
    ''' The numeric values double as indices, so a new contact takes the next free number, as
    ''' isDiagAvailable does with 5.
    ''' </summary>
    Public Enum eInputContact
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        ExternalBoost = 0
        ExternalReduction = 1
        ExternalPowerOff = 2
        ExternalReserve = 3
        ExternalTR4 = 4
        '<-- enum erweitert, um dem Inputkontakt isDiagAvailable zuzuweisen
        isDiagAvailable = 5
    End Enum

    ''' <summary>
    ''' As with the inputs, a new output contact takes the next free number, as DiagnosticContractor
    ''' does with 4.
    ''' </summary>
    Public Enum eOutputContact
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        Alarm1 = 0
        MainContractor = 1
        PowerOff = 2
        Alarm2 = 3
        '<-- enum erweitert, um dem Outputkontakt DiagnosticContractor zuzuweisen
        DiagnosticContractor = 4
    End Enum

    '* Regel- und Fühler-Typen
    Public Enum eControllerType
        ''' <summary>
        ''' Board types (0 to 10) and parameter generations (11 to 14) share one enum, so a value
        ''' alone does not say which kind it is.
        ''' </summary>
        Typ_TR4 = 0
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        Typ_TRM = 1
        Typ_R2200 = 2
        Typ_TR16 = 3
        OldController = 4
        SerialCPU = 5
        UC3 = 6
        DR301 = 7
        DR302 = 8
        DR303 = 9
        DR306 = 10
        ' The generations of the zones' PID parameters (a tool keeps both, v1 under the suffix _V1).
        v1 = 11
        v2 = 12
        v2_1 = 13
        v2_2 = 14
        ' The TR4-CB1 boards name no controller of their own and regulate with the v2 parameters.
        NoController = v2
    End Enum

    ''' <summary>
    ''' Keys of m_OverwriteSensorDic and the argument of SupportsSensorType and MaxSensorTemp.
    ''' </summary>
    Public Enum eSensorType
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        Typ_J = 0
        Typ_K = 1
        Typ_L = 2
    End Enum


    ''' <summary>
    ''' Progress steps count up from 0 in order, while the two end states sit at 98 and 99, so a
    ''' test such as Status &gt;= UpdatedSuccessfully finds a finished update whatever its outcome.
    ''' </summary>
    Public Enum eFWUpdateStatus
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        NoSet = 0
        InitDone
        ReadBootLoaderVersion
        ReadSoftwareVersion
        ReadHardwareVersion
        ReadyForDownLoadStart
        ReadyDownLoadMM1
        DownLoadMM1
        ReadyDownLoadTRM
        DownLoadTRM
        ReadyDownLoadTR16
        DownLoadTR16
        UpdatedSuccessfully = 98
        UpdateFailed = 99
    End Enum

    ''' <summary>
    ''' Frequency50Hz is 0, the default of an unassigned field of this type, so such a field reads
    ''' as 50 Hz rather than Unknown.
    ''' </summary>
    Public Enum eFrequency
        '<-- Die Reihnhfolgen dürfen nicht geändert werden ==> Indexregister 25.03.2010
        Frequency50Hz = 0
        Frequency60Hz = 1
        ' Not yet set on the boards.
        Unknown = -1
    End Enum

    ''' <summary>
    ''' Unknown is 0 and therefore the default until a device reports otherwise.
    ''' </summary>
    Public Enum eHardwareDiagnosticAvailible
        Unknown = 0
        Available
        NotAvailable
    End Enum

    ''' <summary>
    ''' NormalModeRunning is 0 and thus the default value of this type.
    ''' </summary>
    Public Enum eDiagnosticStateMachine
        NormalModeRunning = 0
        DiagnosticRunning
        GoToNormalMode
        GoToNormalModeReady
        GoToDiagnostic
        GoToDiagnosticReady
    End Enum

    ''' <summary>
    ''' Byte 0 of a frame that writes a value (CANBusValue.GetWriteCmd): &amp;H2x asks the board to keep
    ''' bytes 4-7 (2B a 16-bit value, 23 four bytes, 2F one byte); the board answers &amp;H60.
    ''' </summary>
    Public Enum eCANBusCommand As Byte
        ValueUp = &H2B
        Write = &H23
        ConfigOnlyNoPolling = &H2F
        Read = &H40
    End Enum

    ''' <summary>
    ''' Byte 0 of a frame that reads a value (CANBusValue.GetReadCmd): &amp;H40 asks the board for it,
    ''' the board answers &amp;H43 with the value in bytes 4-7. 0 for a value that is only written.
    ''' </summary>
    Public Enum eWorkingMode As Byte
        EnableGetValueFromCanBus = &H40
        StartStandby = 0
    End Enum
#End Region

End Class

#Region "DeviceController"
''' <summary>
''' Groups one board's CAN bus values with the zones assigned to it; its constructor is Friend, and
''' in this file instances come from Device.CreateController.
''' </summary>
Public Class DeviceController

    ''' <summary>
    ''' Owning device, set once in the constructor and never changed.
    ''' </summary>
    Private m_Parent As Device
    Private m_No As Integer

    Private m_HardwareVersionValue As CANBusValue
    Private m_SoftwareVersionValue As CANBusValue
    Private m_BootloaderVersionValue As CANBusValue

    Private m_FrequencyValue As CANBusValue

    Private m_SaveParameterValue As CANBusValue

    Private m_Phase1ZonesValue As CANBusValue
    Private m_Phase2ZonesValue As CANBusValue
    Private m_Phase3ZonesValue As CANBusValue

    Private m_LeakageCurrentValue As CANBusValue
    Private m_StartCurrentMeasurementValue As CANBusValue
    ''' <summary>
    ''' Filled through AddZone from Device.CreateZone; it holds the same zone objects as the
    ''' device's own lists.
    ''' </summary>
    Private m_Zones As New DeviceZones
    Private m_Dips As CANBusValue
    Private m_DiagnosticStateMachine As CANBusValue
    Private m_DiagnosticStart As CANBusValue
    Private m_SinglePhaseOnly As CANBusValue

    ''' <summary>
    ''' Collection returned by Values; the constructor replaces this initial instance.
    ''' </summary>
    Private m_ControllerValues As New CANBusValues

    ''' <summary>
    ''' Each value is created with its value type and 0; Device.DefineCANBusIdentifier, given a
    ''' value type, later binds each one through the matching property.
    ''' </summary>
    Friend Sub New(ByVal No As Integer, ByVal Parent As Device)
        m_No = No
        m_Parent = Parent

        m_HardwareVersionValue = New CANBusValue(CANBusValue.eValueType.vtHardwareVersion, 0)
        m_SoftwareVersionValue = New CANBusValue(CANBusValue.eValueType.vtSoftwareVersion, 0)
        m_BootloaderVersionValue = New CANBusValue(CANBusValue.eValueType.vtBootLoaderVersion, 0)
        m_FrequencyValue = New CANBusValue(CANBusValue.eValueType.vtFrequency, 0)
        m_SaveParameterValue = New CANBusValue(CANBusValue.eValueType.vtSaveParameter, 0)

        m_Phase1ZonesValue = New CANBusValue(CANBusValue.eValueType.vtPhase1Zones, 0)
        m_Phase2ZonesValue = New CANBusValue(CANBusValue.eValueType.vtPhase2Zones, 0)
        m_Phase3ZonesValue = New CANBusValue(CANBusValue.eValueType.vtPhase3Zones, 0)

        m_LeakageCurrentValue = New CANBusValue(CANBusValue.eValueType.vtLeakageCurrent, 0)
        m_StartCurrentMeasurementValue = New CANBusValue(CANBusValue.eValueType.vtStartCurrentMeasurement, 0)

        m_Dips = New CANBusValue(CANBusValue.eValueType.vtDips, 0)
        m_DiagnosticStateMachine = New CANBusValue(CANBusValue.eValueType.vtDiagnosticStateMachine, 0)
        m_DiagnosticStart = New CANBusValue(CANBusValue.eValueType.vtDiagnosticStart, 0)
        m_SinglePhaseOnly = New CANBusValue(CANBusValue.eValueType.vtSinglePhaseOnly, 0)

        ' Replaces the collection created with the field, so Values holds only the values added
        ' below, in that order.
        m_ControllerValues = New CANBusValues

        '' Add Values
        m_ControllerValues.Add(m_HardwareVersionValue)
        m_ControllerValues.Add(m_SoftwareVersionValue)
        m_ControllerValues.Add(m_BootloaderVersionValue)
        m_ControllerValues.Add(m_FrequencyValue)
        m_ControllerValues.Add(m_SaveParameterValue)

        m_ControllerValues.Add(m_Phase1ZonesValue)
        m_ControllerValues.Add(m_Phase2ZonesValue)
        m_ControllerValues.Add(m_Phase3ZonesValue)

        m_ControllerValues.Add(m_LeakageCurrentValue)
        m_ControllerValues.Add(m_StartCurrentMeasurementValue)

        m_ControllerValues.Add(m_Dips)
        m_ControllerValues.Add(m_DiagnosticStateMachine)
        m_ControllerValues.Add(m_DiagnosticStart)


    End Sub

    ''' <summary>
    ''' The values added in the constructor, in the order they were added.
    ''' </summary>
    Public ReadOnly Property Values() As CANBusValues
        Get
            Return m_ControllerValues
        End Get
    End Property


    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property


    Public ReadOnly Property Parent() As Device
        Get
            Return m_Parent
        End Get
    End Property

    Public ReadOnly Property SaveParameterValue() As CANBusValue
        Get
            Return m_SaveParameterValue
        End Get
    End Property

    Public ReadOnly Property FrequencyValue() As CANBusValue
        Get
            Return m_FrequencyValue
        End Get
    End Property

    Public ReadOnly Property HardwareVersionValue() As CANBusValue
        Get
            Return m_HardwareVersionValue
        End Get
    End Property


    Public ReadOnly Property SoftwareVersionValue() As CANBusValue
        Get
            Return m_SoftwareVersionValue
        End Get
    End Property

    Public ReadOnly Property BootloaderVersionValue() As CANBusValue
        Get
            Return m_BootloaderVersionValue
        End Get
    End Property

    Public ReadOnly Property Phase1ZonesValue() As CANBusValue
        Get
            Return m_Phase1ZonesValue
        End Get
    End Property

    Public ReadOnly Property Phase2ZonesValue() As CANBusValue
        Get
            Return m_Phase2ZonesValue
        End Get
    End Property

    Public ReadOnly Property Phase3ZonesValue() As CANBusValue
        Get
            Return m_Phase3ZonesValue
        End Get
    End Property

    Public ReadOnly Property LeakageCurrentValue() As CANBusValue
        Get
            Return m_LeakageCurrentValue
        End Get
    End Property

    Public ReadOnly Property StartCurrentMeasurementValue() As CANBusValue
        Get
            Return m_StartCurrentMeasurementValue
        End Get
    End Property

    Public ReadOnly Property Dips() As CANBusValue
        Get
            Return m_Dips
        End Get
    End Property

    Public ReadOnly Property DiagnosticStateMachine() As CANBusValue
        Get
            Return m_DiagnosticStateMachine
        End Get
    End Property

    Public ReadOnly Property DiagnosticStart() As CANBusValue
        Get
            Return m_DiagnosticStart
        End Get
    End Property
    ''' <summary>
    ''' Zones of this controller; the same objects also appear in the owning device's main or helper
    ''' zone list.
    ''' </summary>
    Public ReadOnly Property Zones() As DeviceZones
        Get
            Return m_Zones
        End Get
    End Property

    Public ReadOnly Property SinglePhaseOnly() As CANBusValue
        Get
            Return m_SinglePhaseOnly
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only code in this assembly, such as Device.CreateZone, can attach zones.
    ''' </summary>
    Friend Sub AddZone(ByVal Zone As DeviceZone)
        m_Zones.Add(Zone)
    End Sub
End Class

''' <summary>
''' List of controllers that Device fills through the Add below.
''' </summary>
Public Class DeviceControllers
    Inherits List(Of DeviceController)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Declared Friend, so this Add is reachable only inside the assembly; it adds the item exactly
    ''' as List does.
    ''' </summary>
    Friend Overloads Sub Add(ByVal Item As DeviceController)
        MyBase.Add(Item)
    End Sub
End Class
#End Region
