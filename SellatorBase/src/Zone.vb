''' <summary>
''' Holds the configuration and live state of one heating zone of a tool. It loads and saves the
''' zone as a Zone XML element, and from that state it works out the setpoint, output rate level,
''' warnings and diagnosis status that are exchanged with the controller over CAN. Readings enter
''' through the CANUpdate* methods, which fill a five-value temperature buffer, a 60-sample rate
''' level window, a leak-control window and three 3600-slot history rings. Readers such as
''' TempSetPointEffectiv, RateLevelEffectiv, isTempWarning and the Diagnostic object combine that
''' state with the global system state in clsMain.Base, the parent Tool, the zone's group and its
''' parallel leader zone. Several CANBus*Changed properties compare against the value last handed
''' out by the matching CAN* getter, while the PID ones reset themselves on each read. Nested
''' classes hold the per-controller PID sets, the diagnosis step sequence, the dialog edit buffer
''' and the picture positions.
''' </summary>
Public Class Zone
    Implements IComparable(Of Zone)
#Region "Zone by Hardware: All Values must stored by device"
    ''' <summary>
    ''' Set by every persistent setter and cleared only by Save. ChangesMade also combines it with
    ''' the picture-location flags to decide whether the zone still needs saving.
    ''' </summary>
    Dim m_ChangesMade As Boolean = False
    ''' <summary>
    ''' Raised instead of m_ChangesMade when TempSetPoint is assigned with isTemporär True. Only the
    ''' TemporaryChangesMade setter and the constructors clear it again.
    ''' </summary>
    Dim m_TemporaryChangesMade As Boolean = False
    ''' <summary>
    ''' Keeps the last setpoint that was assigned non-temporarily, or the loaded one. Temporary
    ''' assignments leave it untouched.
    ''' </summary>
    Dim m_TemporaryTempSetPoint As Double

    Private m_Parent As Tool

    Private m_RunMode As SellatorBase.eZoneRunMode
    ''' <summary>
    ''' Initialised when the object is created, so RunModeDuration counts from construction until
    ''' the first SetRunMode call.
    ''' </summary>
    Private m_RunModeStartTime As Date = Now
    Private m_No As Integer
    ''' <summary>
    ''' Hardware channel number, 1-based. ZoneIndex turns it into the 0-based index used for the
    ''' connector lookup. It is kept apart from m_No, which addresses the zone inside the tool's
    ''' zone list.
    ''' </summary>
    Private m_HWNo As Integer
    Private m_Name As String
    Private m_GroupKey As String

    Private m_TempSetPoint As Double
    Private m_TempReduction As Double
    Private m_TempBoost As Double
    ''' <summary>
    ''' The offset is added to the displayed actual temperature. With the offset-for-setpoint
    ''' setting it is also added to the displayed setpoint, and the TempSetPoint setter subtracts it
    ''' again, so the stored setpoint never contains it.
    ''' </summary>
    Private m_TempOffSet As Double = 0
    ''' <summary>
    ''' A value of -1 for either level means the tool's level applies; see TempUpperLevel.
    ''' </summary>
    Private m_TempUpperLevel As Double
    Private m_TempLowerLevel As Double
    Private m_MonitoringZoneAlarmAction As SellatorBase.eMonitoringZoneAlarmAction
    Private m_ADAStartTime As Date

    ''' <summary>
    ''' Counts consecutive CANBusTempSetPointEffectivChanged reads that found no change. When it
    ''' reaches 5 a resend is forced and the count restarts at 0.
    ''' </summary>
    Private m_TempSetPointReNewTime As Integer

    Private m_MaxAdaCurrent As Double

    ''' <summary>
    ''' Exposes the whole PID container, including the parameter set of the controller type that is
    ''' not currently in use.
    ''' </summary>
    Public ReadOnly Property AllPIDs() As PID
        Get
            Return m_PID
        End Get
    End Property
    ''' <summary>
    ''' Created with the controller type known at construction. Parameter_P/I/D and isAdaptionDone
    ''' always work on that type's set.
    ''' </summary>
    Private m_PID As New PID(clsMain.ControllerType)

    Private m_Parameter_P_OldValue As Double = 0
    Private m_Parameter_I_OldValue As Double = 0
    Private m_Parameter_D_OldValue As Double = 0

    ''' <summary>
    ''' 1-based number of the zone whose output this zone copies. It equals m_No when the zone
    ''' regulates on its own.
    ''' </summary>
    Private m_ParallelZone As Integer
    Private m_ParallelZoneRateLevelDelta As Integer = 0
    ''' <summary>
    ''' Mirror of the parallel zone number for OPC UA, where 0 means none. Only the ParallelZoneNo
    ''' setter and this buffer's own property setter write it.
    ''' </summary>
    Private m_parallelZoneNoOpcBuffer As Integer = 0

    Private m_Activ As Boolean = True
    Private m_CurrentSetPoint As Double
    Private m_AdjusterModeManual As Boolean = False
    Private m_RateLevelActual As Integer
    Private m_RateLevelManual As Integer
    ''' <summary>
    ''' Fallback output used while the sensor is faulty. A value of 0 counts as not yet set, which
    ''' lets CANUpdateTempActualValue seed it from RateLevelErrorAverage when a sensor break occurs.
    ''' </summary>
    Private m_RateLevelError As Integer
    Private m_TempCompareValue As Double
    Private m_isOverTemperaturError As Boolean = False
    Private m_CANSummaryZoneState As Integer
    Private m_DialogTemp As ZoneDialogTemp
    Private m_Diagnostic As ZoneDiagnostic

    ''' <summary>
    ''' Builds a zone from a Zone element in three stages: defaults first, then attribute overrides,
    ''' then snapshots that keep the first change checks quiet. Attribute names are matched
    ''' case-insensitively through ToUpper. A boolean attribute is true only when its text equals
    ''' True ignoring case, so any other text reads as False.
    ''' </summary>
    Friend Sub New(ByVal Parent As Tool, ByVal Reader As Xml.XmlReader, Optional ByVal isDocuTool As Boolean = False)

        m_RunMode = SellatorBase.eZoneRunMode.zrmStopped
        m_Parent = Parent
        m_SensorState = SellatorBase.eSensorState.seNoError

        m_TempActualValue = 0
        m_OverTempFlagValue = -1
        m_RateLevelActual = 0
        m_CurrentActualValue = 0
        m_CurrentInstalledValue = 0
        m_CurrentSetPoint = 0
        m_RateLevelError = 0
        m_isReverseConnectPending = False
        m_isBoostCoolingPending = False
        m_BoostRecentlyActive = False

        m_LeckargeControlReady = False
        m_LeckargeControlMemory = New ArrayList
        m_LeckargeControlRateLevelAvg = 0.0

        ' Starts from the tool's levels. A saved TempUpperLevel or TempLowerLevel attribute
        ' replaces them further down; it may be -1, which means inherit.
        m_TempUpperLevel = m_Parent.TempUpperLevel
        m_TempLowerLevel = m_Parent.TempLowerLevel
        m_TempSynchronisationStep = 0

        ' All ten picture slots start unplaced at 0/0, so a slot missing from the PictureLocation
        ' attribute still holds a valid object.
        For i As Integer = 1 To 10
            m_PictureLocations(i - 1) = New ZonePictureLocation(i, 0, 0)
        Next
        ' Gives the zone fresh history rings. They must exist before the first
        ' CANUpdateTempActualValue writes an entry.
        CreateLongTermStorage()

        Dim PictureLocationEntries() As String
        Dim PictureLocationEntry As String
        Dim PictureLocationFields() As String
        Dim PicNo As Integer


        With Reader
            ' Steps through the element's attributes with MoveToNextAttribute and switches on the
            ' upper-cased attribute name.
            For Index As Integer = 0 To .AttributeCount
                .MoveToNextAttribute()

                Select Case .Name.ToUpper
                    Case "NO" : m_No = .Value
                    Case "HWNO" : m_HWNo = .Value
                    Case "NAME" : m_Name = .Value
                    Case "GROUP" : m_GroupKey = .Value

                    Case "ACTIV" : m_Activ = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                    ' Unsuffixed PID and adaption attributes belong to the v2 controller set and
                    ' the _V1 attributes to the v1 set, whatever controller type is currently in
                    ' use.
                    Case "ADAPTIONDONE" : m_PID.SetSpecificAdaDone(Device.eControllerType.v2, (.Value.ToUpper = Boolean.TrueString.ToUpper))
                    Case "ADAPTIONDONE_V1" : m_PID.SetSpecificAdaDone(Device.eControllerType.v1, (.Value.ToUpper = Boolean.TrueString.ToUpper))
                    Case "ADAPTIONREQUEST" : m_hasAdaptionRequest = (.Value.ToUpper = Boolean.TrueString.ToUpper)

                    Case "TEMPSETPOINT" : m_TempSetPoint = clsMain.StringToDouble(.Value)
                    Case "TEMPBOOST" : m_TempBoost = clsMain.StringToDouble(.Value)
                    Case "TEMPREDUCTION" : m_TempReduction = clsMain.StringToDouble(.Value)

                    Case "PARAMETERP" : m_PID.SetSpecificP(Device.eControllerType.v2, clsMain.StringToDouble(.Value))
                    Case "PARAMETERP_V1" : m_PID.SetSpecificP(Device.eControllerType.v1, clsMain.StringToDouble(.Value))
                    Case "PARAMETERI" : m_PID.SetSpecificI(Device.eControllerType.v2, clsMain.StringToDouble(.Value))
                    Case "PARAMETERI_V1" : m_PID.SetSpecificI(Device.eControllerType.v1, clsMain.StringToDouble(.Value))
                    Case "PARAMETERD" : m_PID.SetSpecificD(Device.eControllerType.v2, clsMain.StringToDouble(.Value))
                    Case "PARAMETERD_V1" : m_PID.SetSpecificD(Device.eControllerType.v1, clsMain.StringToDouble(.Value))

                    Case "PARALLELZONE" : m_ParallelZone = .Value
                    Case "PARALLELZONERATELEVELDELTA" : m_ParallelZoneRateLevelDelta = .Value
                    Case "ADJUSTERMODE" : m_AdjusterModeManual = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                    Case "RATELEVEL"
                        ' The manual rate level is also copied into its old-value field, so
                        ' CANBusRateLevelManualChanged starts out false.
                        m_RateLevelManual = clsMain.StringToDouble(.Value)
                        m_RateLevelManual_OldValue = m_RateLevelManual
                    Case "TEMPOFFSET" : m_TempOffSet = clsMain.StringToDouble(.Value)
                    Case "CURRENTSETPOINT" : m_CurrentSetPoint = clsMain.StringToDouble(.Value)

                    Case "PICTURELOCATION"
                        ' Entries are separated by ';' and each has the form
                        ' 'PicNo,WidthPercent,HeightPercent'. For example '3,40,60' places picture
                        ' 3 at 40 % width and 60 % height. PicNo must be 1 to 10, because it
                        ' indexes the ten-slot array.
                        PictureLocationEntries = .Value.Split(";")
                        For Each PictureLocationEntry In PictureLocationEntries
                            PictureLocationFields = PictureLocationEntry.Split(",")
                            PicNo = PictureLocationFields(0)
                            m_PictureLocations(PicNo - 1) = New ZonePictureLocation(PicNo, PictureLocationFields(1), PictureLocationFields(2))
                        Next
                    Case "ZONETYPE" : m_ZoneTyp = .Value
                    Case "TEMPMONITORINGUPPER" : m_TempMonitoringUpper = clsMain.StringToDouble(.Value)
                    Case "TEMPMONITORINGLOWER" : m_TempMonitoringLower = clsMain.StringToDouble(.Value)

                    Case "MONITORINGZONEALARMACTION" : m_MonitoringZoneAlarmAction = .Value

                    ' The documentation-only diagnostic values are taken over only when isDocuTool
                    ' is set; otherwise these attributes are read and dropped.
                    Case "DiagnosticStatus".ToUpper : If isDocuTool Then m_DocuDiagnosticStatus = .Value
                    Case "DiagnosticCurrent".ToUpper : If isDocuTool Then m_DocuDiagnosticCurrent = clsMain.StringToDouble(.Value)
                    Case "DiagnosticCorrespondZone".ToUpper : If isDocuTool Then m_DocuDiagnosticCorrespondZone = .Value
                    Case "DiagnosticDateTime".ToUpper : If isDocuTool Then m_DocuDiagnosticDateTime = .Value

                    Case "TempUpperLevel".ToUpper : m_TempUpperLevel = clsMain.StringToDouble(.Value)
                    Case "TempLowerLevel".ToUpper : m_TempLowerLevel = clsMain.StringToDouble(.Value)
                    ' Goes through the property setter, which only stores the flag and does not
                    ' mark the zone as changed.
                    Case "DiagnosticIgnoreOverCurrent".ToUpper : IgnoreOverCurrent = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                End Select
            Next
        End With

        ' Energy accumulation for KilowattHours starts from scratch. The first read of that
        ' property stamps the start time.
        m_RateLevelCounter = 0
        m_RateLevelSum = 0
        m_RateLevelFirstEntryDateTime = Nothing

        ' Snapshot taken after loading, so CANBusParameter_*_Changed report nothing until a value
        ' really differs from the loaded one.
        m_Parameter_P_OldValue = Parameter_P
        m_Parameter_I_OldValue = Parameter_I
        m_Parameter_D_OldValue = Parameter_D
        ' Loading does not count as a change, and the temporary setpoint starts equal to the
        ' loaded setpoint.
        m_ChangesMade = False
        m_TemporaryChangesMade = False
        m_TemporaryTempSetPoint = m_TempSetPoint
    End Sub

#Region "Docutool"
    ''' <summary>
    ''' The Docu* properties only carry data when the zone was built from XML with isDocuTool set;
    ''' otherwise they keep their defaults.
    ''' </summary>
    Public ReadOnly Property DocuDiagnosticCorrespondZone() As Integer
        Get
            Return m_DocuDiagnosticCorrespondZone
        End Get
    End Property

    Public ReadOnly Property DocuDiagnosticCurrent() As Double
        Get
            Return m_DocuDiagnosticCurrent
        End Get
    End Property


    Public ReadOnly Property DocuDiagnosticStatus() As SellatorBase.eZoneDiagStatus
        Get
            Return m_DocuDiagnosticStatus
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Creates a new zone numbered No on hardware channel No. The upper and lower levels are -1, so
    ''' their getters follow the tool, and the zone is its own parallel zone. The reduction
    ''' temperature comes from the tool, and m_ChangesMade starts True, so the new zone counts as
    ''' unsaved.
    ''' </summary>
    Friend Sub New(ByVal Parent As Tool, ByVal No As Integer)
        m_RunMode = SellatorBase.eZoneRunMode.zrmStopped
        m_Parent = Parent
        m_No = No
        m_HWNo = No
        m_Name = ""
        m_GroupKey = ""
        m_Activ = True

        m_TempActualValue = 0
        m_OverTempFlagValue = -1
        m_TempSetPoint = 0
        m_AdjusterModeManual = False
        m_RateLevelManual = 0
        m_RateLevelError = 0
        m_isReverseConnectPending = False
        m_isBoostCoolingPending = False
        m_BoostRecentlyActive = False

        m_CurrentActualValue = 0
        m_CurrentInstalledValue = 0
        m_CurrentSetPoint = 0

        m_ParallelZone = m_No
        m_ParallelZoneRateLevelDelta = 0
        m_TempBoost = 0
        m_LeckargeControlReady = False
        m_LeckargeControlMemory = New ArrayList
        m_LeckargeControlRateLevelAvg = 0.0
        m_TempSynchronisationStep = 0
        m_TempUpperLevel = -1
        m_TempLowerLevel = -1
        m_TempReduction = m_Parent.ReductionTemp
        m_MonitoringZoneAlarmAction = SellatorBase.eMonitoringZoneAlarmAction.Alarm1

        CreateLongTermStorage()

        For idx As Integer = 1 To 10
            m_PictureLocations(idx - 1) = New ZonePictureLocation(idx, 0, 0)
        Next

        m_RateLevelCounter = 0
        m_RateLevelSum = 0
        m_RateLevelFirstEntryDateTime = Nothing
        m_ChangesMade = True
        m_TemporaryChangesMade = False
        m_TemporaryTempSetPoint = m_TempSetPoint
    End Sub

    ''' <summary>
    ''' True when OPC UA holds a parallel zone number that is not this zone's own number; 0 means
    ''' none.
    ''' </summary>
    Public ReadOnly Property hasOPCUAParallelZone() As Boolean
        Get
            Return (ParallelZoneNoOPCUABuffer <> 0 AndAlso ParallelZoneNoOPCUABuffer <> No)
        End Get
    End Property

    ''' <summary>
    ''' The ParallelZoneNo setter writes this value as 0 or as the leader's number. Writing it here
    ''' does not change ParallelZoneNo itself.
    ''' </summary>
    Public Property ParallelZoneNoOPCUABuffer() As Integer
        Get
            Return m_parallelZoneNoOpcBuffer
        End Get
        Set(ByVal Value As Integer)
            m_parallelZoneNoOpcBuffer = Value
        End Set
    End Property

    'The Value cannot set directly! Because the diferent settings from Tool und Zone
    Private m_RateLevelBorder As Integer = -1
    ''' <summary>
    ''' Last border seen by CANBusRateLevelBorderChanged. The start value -1 makes the first check
    ''' report a change unless the border itself is -1.
    ''' </summary>
    Private m_RateLevelBorder_old As Integer = -1
    ''' <summary>
    ''' Cap written through the RateLevelBorder setter; -1 means no cap.
    ''' </summary>
    Private m_RateLevelBorder_OPC_UA As Integer = -1
    ''' <summary>
    ''' The getter picks a base border and then lets the OPC UA cap only lower it. During
    ''' InitStartupProcess or StartUpInProcess with the tool in startup-reduction mode, the active
    ''' tool's StartupPowerReduction is the base. Otherwise a grouped regulation zone takes its
    ''' group's border and every other zone takes the tool's. Example: a tool border of 80 with an
    ''' OPC UA cap of 60 gives 60, while a cap of 90 still gives 80. The setter only stores the cap.
    ''' </summary>
    Public Property RateLevelBorder() As Integer
        Get
            If (clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.InitStartupProcess Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartUpInProcess) And Parent.StartupMode = SellatorBase.eStartupMode.smStartupReduction Then
                m_RateLevelBorder = clsMain.Base.Tools.ActiveTool.StartupPowerReduction
            ElseIf hasGroup AndAlso ZoneTyp = SellatorBase.eZoneTyp.ztRegulation Then
                m_RateLevelBorder = Group.RateLevelBorder
            Else
                m_RateLevelBorder = Parent.RateLevelBorder
            End If
            If m_RateLevelBorder_OPC_UA <> -1 AndAlso m_RateLevelBorder_OPC_UA < m_RateLevelBorder Then
                m_RateLevelBorder = m_RateLevelBorder_OPC_UA
            End If
            Return m_RateLevelBorder
        End Get
        Set(ByVal value As Integer)
            m_RateLevelBorder_OPC_UA = value
        End Set
    End Property

    Public Property MonitoringZoneAlarmAction() As SellatorBase.eMonitoringZoneAlarmAction
        Get
            Return m_MonitoringZoneAlarmAction
        End Get
        Set(ByVal value As SellatorBase.eMonitoringZoneAlarmAction)
            m_MonitoringZoneAlarmAction = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Converted as a temperature difference, not as an absolute temperature, because the level is
    ''' a band width around the setpoint.
    ''' </summary>
    Public ReadOnly Property TempUpperLevelDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(TempUpperLevel)
        End Get
    End Property

    ''' <summary>
    ''' Copies the tool's current level instead of restoring the -1 inherit marker, so later changes
    ''' to the tool no longer reach this zone.
    ''' </summary>
    Friend Sub ResetUpperTempLevel()
        m_TempUpperLevel = m_Parent.TempUpperLevel
        m_ChangesMade = True
    End Sub

    Friend Sub ResetLowerTempLevel()
        m_TempLowerLevel = m_Parent.TempLowerLevel
        m_ChangesMade = True
    End Sub

    ''' <summary>
    ''' -1 is the inherit marker, and the getter then returns the tool's value. The setter ignores
    ''' an unchanged value, so assigning the same number does not mark the zone as changed.
    ''' </summary>
    Public Property TempUpperLevel() As Double
        Get
            If m_TempUpperLevel <> -1 Then
                Return m_TempUpperLevel
            Else
                Return m_Parent.TempUpperLevel
            End If
        End Get
        Set(ByVal Value As Double)
            If Value <> m_TempUpperLevel Then
                m_TempUpperLevel = Value
                m_ChangesMade = True
            End If
        End Set
    End Property


    Public ReadOnly Property TempLowerLevelDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(TempLowerLevel)
        End Get
    End Property

    ''' <summary>
    ''' Follows the same -1 inherit rule and the same ignore-if-unchanged setter as TempUpperLevel.
    ''' </summary>
    Public Property TempLowerLevel() As Double
        Get
            If m_TempLowerLevel <> -1 Then
                Return m_TempLowerLevel
            Else
                Return m_Parent.TempLowerLevel
            End If
        End Get
        Set(ByVal Value As Double)
            If Value <> m_TempLowerLevel Then
                m_TempLowerLevel = Value
                m_ChangesMade = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' PicNo is 1-based and must be 1 to 10; other values fall outside the ten-slot array.
    ''' </summary>
    Public Function GetPictureLocation(ByVal PicNo As Integer) As ZonePictureLocation
        Return m_PictureLocations(PicNo - 1)
    End Function

    ''' <summary>
    ''' Diese Temperatur ist die alte gültige untere Temperaturgrenze. Sie darf erst geändert werden wenn 
    ''' die Zone wieder den entsprechenden Level erreicht hat (Temp + Lowerlevel). Diese abarbeitung finnet im
    ''' Interface statt
    ''' </summary>
    Dim m_LowerLevel As Double = 0
    ''' <summary>
    ''' 0 means not yet set, so the first read copies the tool's lower level. The setter stores this
    ''' zone's value and then sets the tool's level to the largest value among the active zones.
    ''' Reading the other zones' values first initialises any unset ones from the tool. Example:
    ''' active zones holding 5 and 8 make the tool level 8. If the result is 0, the tool is left
    ''' unchanged.
    ''' </summary>
    Public Property InterfaceTempLowerLevel() As Double
        Get
            If m_LowerLevel = 0 Then m_LowerLevel = Parent.TempLowerLevel
            Return m_LowerLevel
        End Get
        Set(ByVal value As Double)
            m_LowerLevel = value
            Dim NewParentLevel As Double = 0
            Dim ANewParentLevel As Double = 0
            For Each AZone As Zone In Parent.Zones
                If AZone.isActiv Then
                    ANewParentLevel = AZone.InterfaceTempLowerLevel
                    If ANewParentLevel > NewParentLevel Then NewParentLevel = ANewParentLevel
                End If
            Next
            If Not NewParentLevel = 0 Then Parent.TempLowerLevel = NewParentLevel
        End Set
    End Property

    ''' <summary>
    ''' Diese Temperatur ist die alte gültige obere Temperaturgrenze. Sie darf erst geändert werden wenn 
    ''' die Zone wieder den entsprechenden Level erreicht hat (Temp - upperlevel). Diese abarbeitung finnet im
    ''' Interface statt
    ''' </summary>
    Dim m_UpperLevel As Double = 0
    ''' <summary>
    ''' Same pattern for the upper level: the tool receives the largest InterfaceTempUpperLevel
    ''' among the active zones, and 0 leaves it unchanged.
    ''' </summary>
    Public Property InterfaceTempUpperLevel() As Double
        Get
            If m_UpperLevel = 0 Then m_UpperLevel = Parent.TempUpperLevel
            Return m_UpperLevel
        End Get
        Set(ByVal value As Double)
            m_UpperLevel = value
            Dim NewParentLevel As Double = 0
            Dim ANewParentLevel As Double = 0
            For Each AZone As Zone In Parent.Zones
                If AZone.isActiv Then
                    ANewParentLevel = AZone.InterfaceTempUpperLevel
                    If ANewParentLevel > NewParentLevel Then NewParentLevel = ANewParentLevel
                End If
            Next
            If Not NewParentLevel = 0 Then Parent.TempUpperLevel = NewParentLevel
        End Set
    End Property


#Region "System CAN Bus Params"

    ''' <summary>
    ''' Saved leak-control readiness while boost runs or cools. A value of 1 means nothing is saved.
    ''' Otherwise it holds CInt of the saved Boolean, which in VB is -1 for True and 0 for False;
    ''' see CANUpdateRateLevel.
    ''' </summary>
    Private m_LeckargeControlReadyFlag As Integer = 1
    Public ReadOnly Property SummaryZoneStateInfoText() As String
        Get
            Dim HeatupControllerState As Integer
            Dim OutputText As String = m_CANSummaryZoneState.ToString
            ' Masks off bit 15 and shifts out the low four bits, which leaves bits 4 to 14. For
            ' example 291 becomes 291 >> 4 = 18 and is shown as '291 (18)'.
            HeatupControllerState = (m_CANSummaryZoneState And 32767) >> 4
            Return OutputText & " (" & HeatupControllerState.ToString & ")"
        End Get
    End Property

    Public ReadOnly Property Connector() As ZoneConnector
        Get
            ' Indexed by the 0-based hardware index, not by the zone number.
            Return clsMain.Base.ZoneConnectors(ZoneIndex)
        End Get
    End Property

    ''' <summary>
    ''' Synchronisation Phase mit Checkstep
    ''' </summary>
    Dim m_TempSynchronisationStep As Double = 0
    ''' <summary>
    ''' The setter clamps the value to the range 0 to the current setpoint. With setpoint 220, 230
    ''' becomes 220 and -3 becomes 0.
    ''' </summary>
    Public Property TempSynchronisationStep() As Double
        Get
            Return m_TempSynchronisationStep
        End Get

        Set(ByVal Value As Double)
            If Value > TempSetPoint(False) Then
                m_TempSynchronisationStep = TempSetPoint(False)
            Else
                m_TempSynchronisationStep = Value
                If m_TempSynchronisationStep < 0 Then m_TempSynchronisationStep = 0
            End If
        End Set
    End Property

    Public ReadOnly Property isSynchronisationStepReached() As Boolean
        Get
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return True
            ' Counts as reached within 5 degrees below the step, so step 100 is reached from 95
            ' on. Monitoring zones always report reached and never hold synchronisation back.
            Return (TempActualValue >= m_TempSynchronisationStep - 5)
        End Get
    End Property


    Private m_LeckargeControlReady As Boolean
    Public ReadOnly Property LeckargeControlReady() As Boolean
        Get
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return True
            ' Monitoring zones report ready so they never block. For other zones the flag is
            ' driven by CANUpdateRateLevel.
            Return m_LeckargeControlReady
        End Get
    End Property

    ''' <summary>
    ''' Holds up to 60 rate-level samples taken while the zone sits within two degrees of its
    ''' setpoint. m_LeckargeControlRateLevelAvg holds their running sum rather than an average.
    ''' </summary>
    Private m_LeckargeControlMemory As ArrayList
    Private m_LeckargeControlRateLevelAvg As Double

    Public ReadOnly Property LeckargeControlMemoryPercent() As Integer
        Get
            ' Fill level of the 60-sample leak window as a percentage, converted to Integer. 30
            ' samples give 50 and a full window gives 100.
            Return 1 / 60 * 100 * m_LeckargeControlMemory.Count
        End Get
    End Property

    Public ReadOnly Property isLeakDetected() As Boolean
        Get
            'Nur alle 60 Sekunden eine Zone in Leckarge kontrolle nehmen
            'Hier außerdem checken ob die Zone im Leckage Control ist
            'Ist dies nicht der Fall müßen auch keine Gruppen angepaßt werden
            If LeckargeControlReady Then
                ' A zone without a group cannot be compared. Example with a group rate level of
                ' 40: an average of 43 counts as a leak unless the group has IncreasedLeakLimit,
                ' which tolerates up to 40 + LeakAcknowledgedOffset = 45. An average of 46 is a
                ' leak either way.
                If Group Is Nothing Then Return False
                If LeckargeControlRateLevelAvg <= Group.RateLevel Then Return False
                If LeckargeControlRateLevelAvg <= Group.RateLevel + LeakAcknowledgedOffset And Group.IncreasedLeakLimit Then Return False
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property isLeakDetectedInExtendenTolerance() As Boolean
        Get
            'Nur alle 60 Sekunden eine Zone in Leckarge kontrolle nehmen
            'Hier außerdem checken ob die Zone im Leckage Control ist
            'Ist dies nicht der Fall müßen auch keine Gruppen angepaßt werden
            If LeckargeControlReady Then
                ' Complement of the tolerated band in isLeakDetected. It is true only when the
                ' average is above the group rate level but within LeakAcknowledgedOffset of it
                ' and the group has IncreasedLeakLimit, for example 43 against 40.
                If Group Is Nothing Then Return False
                If LeckargeControlRateLevelAvg <= Group.RateLevel Then Return False
                If LeckargeControlRateLevelAvg <= Group.RateLevel + LeakAcknowledgedOffset And Group.IncreasedLeakLimit Then Return True
                Return False
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property LeckargeControlRateLevelAvg() As Double
        Get
            If m_LeckargeControlMemory.Count > 0 Then
                ' Divides the running sum by the sample count; an empty window gives 0.
                Return m_LeckargeControlRateLevelAvg / m_LeckargeControlMemory.Count
            Else
                Return 0
            End If
        End Get
    End Property

    ' Gibt die Zeit seit dem setzten des Status in Sekunden zurück
    Public ReadOnly Property RunModeDuration() As Long
        Get
            ' Seconds since the last SetRunMode call, or since construction. Math.Abs turns a
            ' negative difference into a positive one.
            Return Math.Abs(DateDiff(DateInterval.Second, m_RunModeStartTime, Now))
        End Get
    End Property

    Public ReadOnly Property RunMode() As SellatorBase.eZoneRunMode
        Get
            Return m_RunMode
        End Get
    End Property

    ''' <summary>
    ''' Every call restarts the RunModeDuration clock, even when the mode is unchanged. Entering
    ''' adaption start copies the installed current into the current setpoint. That also makes the
    ''' tool recompute its installed power and marks the zone changed, and it stamps the time that
    ''' ADARuntimeMinutes counts from. Stopping clears the synchronisation step and the 60-sample
    ''' window, so RateLevelActualSoft reads 0 until new updates arrive.
    ''' </summary>
    Public Sub SetRunMode(ByVal NewMode As SellatorBase.eZoneRunMode)
        m_RunMode = NewMode
        m_RunModeStartTime = Now
        If NewMode = SellatorBase.eZoneRunMode.zrmAdaptionStarting Then
            CurrentSetPoint = CurrentInstalledValue
            m_ADAStartTime = Now
        End If
        If NewMode = SellatorBase.eZoneRunMode.zrmStopped Then
            m_TempSynchronisationStep = 0
            m_RateLevelMemory = Nothing
            m_RateLevelAvg = 0
        End If

    End Sub

    Public ReadOnly Property ADARuntimeMinutes() As Integer
        Get
            Return DateDiff(DateInterval.Minute, m_ADAStartTime, Now)
        End Get
    End Property

    Public ReadOnly Property TempStartup() As Double
        Get
            Dim WorkTempSetPoint As Double = m_TempSetPoint
            ' The setpoint capped at 100: 230 gives 100, and 80 stays 80.
            If WorkTempSetPoint < 100 Then Return WorkTempSetPoint
            Return 100
        End Get
    End Property

    ' Gibt an ob die Starttemp. für die Startup-Optimierung erreicht wurde
    Public ReadOnly Property isTempReadyForStartup() As Boolean
        Get
            ' The guard is true when the sensor reports an error or the zone is a monitoring zone.
            ' Both cases count as ready, so the startup is not held back. Otherwise the zone stays
            ' ready while it is still colder than TempStartup.
            If Not (SensorState = SellatorBase.eSensorState.seNoError And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then Return True ' Wenn die Sensoren fehlerhaft sind anlauf starten
            Return (m_TempActualValue < TempStartup)
        End Get
    End Property

    ' Gibt an ob die Starttemp. für die Startup-Optimierung erreicht wurde
    Public ReadOnly Property hasStartupTempReached() As Boolean
        Get
            If Not (SensorState = SellatorBase.eSensorState.seNoError And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then Return True ' Wenn die Sensoren fehlerhaft sind anlauf starten
            ' Uses 2 degrees of hysteresis. Setpoint 230 gives a TempStartup of 100, which counts
            ' as reached above 98.
            Return (m_TempActualValue > TempStartup - 2) ' hist=2
        End Get
    End Property

    Public ReadOnly Property hasHeatupReferenceTempReached() As Boolean
        Get
            If Not (SensorState = SellatorBase.eSensorState.seNoError And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then Return True ' Wenn die Sensoren fehlerhaft sind anlauf starten
            ' HeatupReferenceTemp is 0 for heat-up modes it does not handle, and then any reading
            ' above -2 counts as reached.
            Return (m_TempActualValue > HeatupReferenceTemp - 2) ' hist=2
        End Get
    End Property

    ' Gibt an ob die Reductions Temp. erreicht wurde

    Public ReadOnly Property hasReductionTempReached() As Boolean
        Get
            If Not (SensorState = SellatorBase.eSensorState.seNoError And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring) Then Return True ' Wenn die Sensoren fehlerhaft sind anlauf starten
            ' Same rule against the reduction temperature: a reduction of 150 counts as reached
            ' above 148.
            Return (m_TempActualValue > TempReduction - 2) ' hist=2
        End Get
    End Property

    ' Gibt an ob die Reductions Temp. erreicht wurde über den Normalsetpoint

    Public ReadOnly Property hasSetPointTempReached() As Boolean
        Get
            ' Unlike the checks above, a monitoring zone with a healthy sensor is still compared
            ' with its setpoint.
            If SensorState = SellatorBase.eSensorState.seNoError Then Return (m_TempActualValue > TempSetPoint(False) - 2) ' hist=2
            Return True
        End Get
    End Property

    ' Gibt an ob die Zone noch im Adaptions Modus ist
    Public Function isAdaptionInProcessWrapper() As Boolean
        ' Parameterless function form of isAdaptionInProcess, with the finishing phases excluded.
        Return isAdaptionInProcess(False)
    End Function
    Public ReadOnly Property isAdaptionInProcess(Optional ByVal IncludeADAFinishingProcess As Boolean = False) As Boolean
        Get
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return False

            ' The starting and started phases always count. The read-PID, finished and
            ' running-auto-starting phases count only when IncludeADAFinishingProcess is True.
            Select Case m_RunMode
                Case SellatorBase.eZoneRunMode.zrmAdaptionStarting, SellatorBase.eZoneRunMode.zrmAdaptionStarted
                    Return True
                Case Else
                    Return (IncludeADAFinishingProcess AndAlso (m_RunMode = SellatorBase.eZoneRunMode.zrmAdaptionReadPID Or m_RunMode = SellatorBase.eZoneRunMode.zrmAdaptionFinished Or m_RunMode = SellatorBase.eZoneRunMode.zrmRunningAutoStarting))
            End Select
        End Get
    End Property

    Public ReadOnly Property isCurrentWarning() As Boolean
        Get
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return False

            ' A band of 100 % switches the check off, and this return happens before the TRIAC
            ' flag is looked at. Value is the allowed deviation: setpoint 10 A with band 20 gives
            ' 2 A. That means a warning below 8 A, and also above 12 A unless only under-current
            ' is detected.
            If m_Parent.HeatCurrentAlarmBand = 100 Then Return False
            Dim Value As Double = m_CurrentSetPoint / 100 * m_Parent.HeatCurrentAlarmBand
            Dim hasCurrentWarning As Boolean = False

            If m_isTRIACError Then Return True
            ' With zones switched on the live current is checked. With zones off or during
            ' diagnosis the installed current is used. Other operation modes never warn.
            Select Case clsMain.Base.SystemState.OperationMode

                Case SellatorBase.eOperationMode.RegulationZonesOn
                    If clsMain.Base.AdvancedSettings.DetectOnlyUnderCurrent Then
                        If m_CurrentActualValue < m_CurrentSetPoint - Value Then
                            hasCurrentWarning = True
                        End If
                    Else
                        If m_CurrentActualValue < m_CurrentSetPoint - Value Or m_CurrentActualValue > m_CurrentSetPoint + Value Then
                            hasCurrentWarning = True
                        End If
                    End If

                Case SellatorBase.eOperationMode.RegulationZonesOff, SellatorBase.eOperationMode.DiagnoseStopped, SellatorBase.eOperationMode.DiagnoseStarted
                    If m_CurrentInstalledValue < m_CurrentSetPoint - Value Or m_CurrentInstalledValue > m_CurrentSetPoint + Value Then
                        hasCurrentWarning = True
                    End If

            End Select
            Return hasCurrentWarning
        End Get
    End Property

    Dim m_isBoostCoolingPending As Boolean
    Public ReadOnly Property isBoostCoolingPending() As Boolean
        Get
            Return m_isBoostCoolingPending
        End Get
    End Property

    ''' <summary>
    ''' A boost offset of 0 means no boost is configured.
    ''' </summary>
    Public ReadOnly Property isBoostDefined() As Boolean
        Get
            Return (m_TempBoost <> 0)
        End Get
    End Property


    ''' <summary>What the CAN processing of this zone is told to ignore (set when a Mould Doctor diagnosis is left unfinished).</summary>
    Public Class CanProcessFlags
        Public IgnoreAbnormalShortCircuitOnStrippingNetwork As Boolean
        Public IgnoreTemperatureSensorError As Boolean
    End Class
    Public ReadOnly Property CanProcess As New CanProcessFlags

    ' Gibt an ob die Boost Temp erreicht wurde
    Public ReadOnly Property isBoostTempReached() As Boolean
        Get
            If isBoostDefined And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                ' Counts as reached within 2 degrees, so setpoint 200 with boost 20 is reached
                ' from 218 on.
                Return (m_TempActualValue >= m_TempSetPoint + m_TempBoost - 2) ' hist=2
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property isOverTemperature() As Boolean
        Get
            ' Only evaluated once isTempWarning is set. A sensor error counts as both over- and
            ' under-temperature.
            If isTempWarning Then
                If hasSensorError Then Return True
                If TempActualValue > TempSetPoint(False) + TempUpperLevel Then Return True
                Return False
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property isUnderTemperature() As Boolean
        Get
            If isTempWarning Then
                If hasSensorError Then Return True
                If TempActualValue < TempSetPoint(False) - TempLowerLevel Then Return True
                Return False
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property isTempWarning() As Boolean
        Get
            Dim hasTempWarning As Boolean = False
            ' Monitoring zones use their own band. With setpoint 200 and monitoring limits of 5
            ' each way, anything outside 195 to 205 warns, and so does any sensor error.
            If m_ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                If hasSensorError Then Return True
                Return TempActualValue > TempSetPoint(False) + TempMonitoringUpper Or TempActualValue < TempSetPoint(False) - TempMonitoringLower
            End If

            ' Parallel zones never warn. Manual zones are suppressed as well, unless
            ' IgnoreAdjusterModeOnSensorError is set; then they are checked like closed-loop
            ' zones.
            If clsMain.Base.IgnoreAdjusterModeOnSensorError Then
                If hasParallelZone Then Return False
            ElseIf hasParallelZone Or isAdjusterModeManual Then
                Return False
            End If

            hasTempWarning = hasSensorError
            If hasTempWarning Then Return True

            ' Outside boost, exceeding the upper band by a further clsMain.CONSTFixOverTempValue
            ' always warns, whatever the reduction or cooling state.
            If Not clsMain.Base.SystemState.BoostInProcess AndAlso TempActualValue > TempSetPoint(False) + TempUpperLevel + clsMain.CONSTFixOverTempValue Then Return True

            ' In normal operation the upper limit is setpoint + upper level, widened by the boost
            ' offset while boost cooling is pending, and the lower limit is setpoint - lower
            ' level. With setpoint 200, levels 10/10 and boost 20 the band is 190 to 210, or 190
            ' to 230 while cooling.
            If Not clsMain.Base.SystemState.BoostInProcess And Not clsMain.Base.SystemState.ReductionInProcess Then
                If Not isBoostCoolingPending Then
                    If TempActualValue > TempSetPoint(False) + TempUpperLevel Then hasTempWarning = True
                ElseIf TempActualValue > TempSetPoint(False) + TempBoost + TempUpperLevel Then
                    hasTempWarning = True
                End If
                If m_TempActualValue < TempSetPoint(False) - TempLowerLevel Then hasTempWarning = True
            ElseIf clsMain.Base.SystemState.BoostInProcess Then
                ' During boost the upper limit always includes the boost offset.
                If TempActualValue > TempSetPoint(False) + TempBoost + TempUpperLevel Then hasTempWarning = True
                If m_TempActualValue < TempSetPoint(False) - TempLowerLevel Then hasTempWarning = True
            ElseIf TempActualValue > TempReduction + TempUpperLevel Or TempActualValue < TempReduction - TempLowerLevel Then
                ' The remaining case is reduction without boost, where the band is centred on the
                ' reduction temperature instead of the setpoint.
                hasTempWarning = True
            End If
            Return hasTempWarning
        End Get
    End Property

    Public ReadOnly Property isWatchDogError() As Boolean
        Get
            Return m_isWatchDogError
        End Get
    End Property

    Public ReadOnly Property isOverTemperaturPermanentError() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property isOverTemperaturError() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property isTRIACError() As Boolean
        Get
            Return m_isTRIACError
        End Get
    End Property

    Public ReadOnly Property SensorState() As SellatorBase.eSensorState
        Get
            Return m_SensorState
        End Get
    End Property

    Public ReadOnly Property hasSensorError() As Boolean
        Get
            Return (m_SensorState <> SellatorBase.eSensorState.seNoError)
        End Get
    End Property

    Public Property TemporaryChangesMade() As Boolean
        Get
            Return m_TemporaryChangesMade
        End Get
        Set(ByVal value As Boolean)
            m_TemporaryChangesMade = value
        End Set
    End Property

    Public ReadOnly Property ChangesMade() As Boolean
        Get
            ' The zone is unsaved when its own flag is set or when any of the ten picture
            ' locations reports a change.
            If m_ChangesMade Then Return True
            Dim hasPictureChanges As Boolean = False
            For PicNo As Integer = 1 To 10
                If m_PictureLocations(PicNo - 1).ChangesMade Then
                    hasPictureChanges = True
                    Exit For
                End If
            Next
            Return hasPictureChanges
        End Get
    End Property

    Public ReadOnly Property DialogTempValues() As ZoneDialogTemp
        Get
            ' Created on first use. ResetDialogTempValues drops it, so the next access starts a
            ' fresh buffer whose unchanged-value baselines are captured again.
            If m_DialogTemp Is Nothing Then m_DialogTemp = New ZoneDialogTemp(Me)
            Return m_DialogTemp
        End Get
    End Property

    Public ReadOnly Property Diagnostic() As ZoneDiagnostic
        Get
            ' Created on first use and kept for the zone's lifetime, so the diagnosis step and
            ' status persist between reads.
            If m_Diagnostic Is Nothing Then m_Diagnostic = New ZoneDiagnostic(Me)
            Return m_Diagnostic
        End Get
    End Property

    Public Sub ResetDialogTempValues()
        m_DialogTemp = Nothing
    End Sub

    Public ReadOnly Property Parent() As Tool
        Get
            Return m_Parent
        End Get
    End Property

    Public Property isActiv() As Boolean
        Get
            Return m_Activ
        End Get
        Set(ByVal value As Boolean)
            m_Activ = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property WorkSetPoint() As Double
        Get
            ' Current multiplied by mains voltage; for example 5 A at 230 V gives 1150.
            Return m_CurrentSetPoint * clsMain.Base.SystemSettings.MainsVoltage
        End Get
    End Property

    Public ReadOnly Property WorkActualValue() As Double
        Get
            Return m_CurrentActualValue * clsMain.Base.SystemSettings.MainsVoltage
        End Get
    End Property

    Public ReadOnly Property WorkInstalledValue() As Double
        Get
            Return m_CurrentInstalledValue * clsMain.Base.SystemSettings.MainsVoltage
        End Get
    End Property

    Public ReadOnly Property OhmicResistor() As Double
        Get
            Dim Resistor As Double = 0
            If m_CurrentInstalledValue <> 0 Then
                ' Resistance is mains voltage over installed current, so 230 V / 5 A gives 46. It
                ' is 0 when no current is installed, which avoids a division by zero.
                Resistor = clsMain.Base.SystemSettings.MainsVoltage / m_CurrentInstalledValue
            End If
            Return Resistor
        End Get
    End Property

    Public ReadOnly Property DiagnosticOhmicResistor() As Double
        Get
            ' With hardware diagnosis the resistance comes from the raw diagnostic current: raw 1
            ' gives 40 / (0.1 × 1.414214) - 18 ≈ 264.8. Raw readings below 0.05 and results above
            ' 10000 give 0, and any other result is raised to at least 0.1. Without hardware
            ' diagnosis the plain OhmicResistor is returned.
            If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
                If m_DiagnosticRawCurrent < 0.05 Then Return 0
                If m_DiagnosticRawCurrent <> 0 Then
                    Dim Resistor As Double = 40 / (m_DiagnosticRawCurrent / 10 * 1.414214) - 18
                    If Resistor > 10000 Then Return 0
                    Return Math.Max(Resistor, 0.1)
                End If
                Return 0
            End If
            Return OhmicResistor
        End Get
    End Property

    Public ReadOnly Property DiagnosticCurrent() As Double
        Get
            If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
                ' Current worked back from the diagnostic resistance. A resistance of 0 stands for
                ' no current, so the division is skipped.
                If DiagnosticOhmicResistor = 0 Then Return 0
                Return clsMain.Base.SystemSettings.MainsVoltage / DiagnosticOhmicResistor
            End If
            Return CurrentInstalledValue
        End Get
    End Property

    Public ReadOnly Property DiagnosticWorkActualValue() As Double
        Get
            ' Diagnostic current multiplied by mains voltage; without hardware diagnosis it falls
            ' back to WorkInstalledValue.
            If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available Then
                If DiagnosticOhmicResistor = 0 Then Return 0
                Return DiagnosticCurrent * clsMain.Base.SystemSettings.MainsVoltage
            End If
            Return WorkInstalledValue
        End Get
    End Property

    Public Property CurrentSetPoint() As Double
        Get
            Return m_CurrentSetPoint
        End Get
        Set(ByVal value As Double)
            ' Changing the current setpoint makes the parent tool recompute its installed power
            ' before the change is flagged.
            m_CurrentSetPoint = value
            m_Parent.CalculateToolPowerInstalled()
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property KilowattHours() As Double
        Get
            ' Reading this property changes state. Each read adds one RateLevelActualSoft sample,
            ' and the first read stamps the start time, so the average depends on how often it is
            ' read. Energy is current setpoint × average rate level in percent × mains voltage ×
            ' elapsed hours / 1000. Example: 5 A at an average of 40 % and 230 V over 2 hours
            ' gives 5 × 0.4 × 230 × 2 / 1000 = 0.92.
            If m_RateLevelCounter = 0 Then m_RateLevelFirstEntryDateTime = Now
            m_RateLevelCounter += 1
            m_RateLevelSum += RateLevelActualSoft
            Dim Hours As Double
            Dim Seconds As Double = DateDiff(DateInterval.Second, m_RateLevelFirstEntryDateTime, Now)
            Hours = Seconds / 3600
            Return CurrentSetPoint * (m_RateLevelSum / m_RateLevelCounter / 100) * clsMain.Base.SystemSettings.MainsVoltage * Hours / 1000
        End Get
    End Property

    Public ReadOnly Property CurrentActualValue() As Double
        Get
            Return m_CurrentActualValue
        End Get
    End Property

    Public ReadOnly Property CurrentInstalledValue() As Double
        Get
            Return m_CurrentInstalledValue
        End Get
    End Property

    Public Property Parameter_P() As Double
        Get
            Return m_PID.Parameter_P
        End Get
        Set(ByVal value As Double)
            m_Parameter_P_OldValue = m_PID.Parameter_P
            m_PID.Parameter_P = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Parameter_I() As Double
        Get
            Return m_PID.Parameter_I
        End Get
        Set(ByVal value As Double)
            m_Parameter_I_OldValue = m_PID.Parameter_I
            m_PID.Parameter_I = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Parameter_D() As Double
        Get
            Return m_PID.Parameter_D
        End Get
        Set(ByVal value As Double)
            m_Parameter_D_OldValue = m_PID.Parameter_D
            m_PID.Parameter_D = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property TempSetPointDisplay() As Double
        Get
            ' When setpoints are shown with offset, the offset is added here and subtracted again
            ' in the TempSetPoint setter. So entering 205 with offset 5 stores 200 and shows 205.
            If clsMain.Base.AdvancedSettings.IsDefinedOffsetForSetPoint AndAlso clsMain.Base.AdvancedSettings.OffsetForSetPoint Then
                Return clsMain.Base.GetDisplayTemp(m_TempSetPoint + m_TempOffSet)
            End If
            Return clsMain.Base.GetDisplayTemp(m_TempSetPoint)
        End Get
    End Property

    ''' <summary>
    ''' Sets the stored setpoint without offset handling, over-temperature flag or change flags. It
    ''' also pulls the synchronisation step down if the step would otherwise lie above the new
    ''' setpoint.
    ''' </summary>
    Public Sub InterfaceTempSetPoint(ByVal Value As Double)
        m_TempSetPoint = Value
        If m_TempSetPoint < m_TempSynchronisationStep Then m_TempSynchronisationStep = m_TempSetPoint
    End Sub

    Public ReadOnly Property TemporaryTempSetPoint() As Double
        Get
            Return m_TemporaryTempSetPoint
        End Get
    End Property

    ''' <summary>
    ''' The argument only matters to the setter; the getter always returns the stored setpoint.
    ''' </summary>
    Public Property TempSetPoint(Optional ByVal isTemporär As Boolean = False) As Double
        Get
            Return m_TempSetPoint
        End Get
        Set(ByVal value As Double)
            If clsMain.Base.AdvancedSettings.IsDefinedOffsetForSetPoint AndAlso clsMain.Base.AdvancedSettings.OffsetForSetPoint Then
                value -= m_TempOffSet
            End If
            ' m_OverTempFlagValue remembers the setpoint from before a lowering, and -1 means
            ' none. Lowering 200 to 180 stores 200, a later 190 keeps it, and 210 clears it. The
            ' flag is only written again once it has been cleared.
            If m_OverTempFlagValue <> -1 Then
                If m_OverTempFlagValue < value Then
                    m_OverTempFlagValue = -1
                End If
            ElseIf value < m_TempSetPoint Then
                m_OverTempFlagValue = m_TempSetPoint
            End If
            InterfaceTempSetPoint(value)
            ' A permanent change marks the zone for saving and becomes the new
            ' TemporaryTempSetPoint. A temporary change only raises the temporary flag.
            If Not isTemporär Then
                m_ChangesMade = True
                m_TemporaryTempSetPoint = value
            Else
                m_TemporaryChangesMade = True
            End If
        End Set
    End Property

    Public Property isAdjusterModeManual() As Boolean
        Get
            Return m_AdjusterModeManual
        End Get
        Set(ByVal value As Boolean)
            m_AdjusterModeManual = value
            ' Manual mode and following a parallel zone exclude each other, so switching to manual
            ' points the zone back at itself.
            If m_AdjusterModeManual Then m_ParallelZone = m_No
            m_ChangesMade = True
        End Set
    End Property

    Public Property ClosedLoopMode() As Boolean
        Get
            ' Closed loop means the zone neither follows a parallel zone nor runs in manual mode.
            ' Assigning any value, True or False, clears both, so the zone always ends up in
            ' closed loop.
            Return Not (hasParallelZone Or isAdjusterModeManual)
        End Get
        Set(ByVal value As Boolean)
            ParallelZoneNo = 0
            isAdjusterModeManual = False
        End Set
    End Property

    Public ReadOnly Property isAdjusterModeSummary() As Boolean
        Get
            ' Open loop in effect: the zone follows a parallel zone, has a faulty sensor (and so
            ' uses the error rate level), or runs in manual mode.
            If hasParallelZone Then Return True
            If SensorState <> SellatorBase.eSensorState.seNoError Then Return True
            Return m_AdjusterModeManual
        End Get
    End Property

    Public ReadOnly Property RateLevelEffectiv() As Integer
        Get
            Return CalculateRateLevelEffectiv()
        End Get
    End Property

    ''' <summary>
    ''' Picks the output to send, in priority order. First comes the diagnosis step level when a
    ''' diagnosis is running on this zone, then the leader's value for a parallel zone, then the
    ''' manual level, then the error level for a faulty sensor. A closed-loop zone with a healthy
    ''' sensor reaches the end and returns the Integer default 0. DebugStep records how far the code
    ''' got, so a wrapped exception can report it together with the diagnosis index.
    ''' </summary>
    Private Function CalculateRateLevelEffectiv() As Integer
        Dim DebugStep As Integer = 1
        Dim ErrorText As String
        Try
            DebugStep = 1
            With clsMain.Base.SystemState
                ' The zone under test is the one at DiagZoneIdx in the list of zones sorted by
                ' current.
                If .OperationMode = SellatorBase.eOperationMode.DiagnoseStarted And .SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseInProccess AndAlso .DiagZonesSortedByCurrent(.DiagZoneIdx).No = No Then
                    Return Diagnostic.StepRateLevel
                End If
            End With
            DebugStep = 2
            If hasParallelZone Then
                With ParallelZone
                    If .isAdjusterModeManual Then Return .RateLevelManual
                    If .SensorState <> SellatorBase.eSensorState.seNoError Then Return .RateLevelError
                    ' The delta scales the leader's actual output by a percentage. Leader 60 with
                    ' delta 10 gives 66, and with delta -20 gives 48; the result is converted to
                    ' Integer.
                    If ParallelZoneRateLevelDelta <> 0 Then Return .RateLevelActual + .RateLevelActual / 100 * ParallelZoneRateLevelDelta
                    Return .RateLevelActual
                End With
            End If
            If isAdjusterModeManual Then Return m_RateLevelManual
            If SensorState <> SellatorBase.eSensorState.seNoError Then Return m_RateLevelError
        Catch ex As Exception
            ErrorText = "CalculateRateLevelEffectiv" & vbCrLf
            ErrorText = ErrorText & "DebugStep=" & DebugStep.ToString & vbCrLf
            With clsMain.Base.SystemState
                ErrorText = ErrorText & "DiagZoneIdx=" & .DiagZoneIdx.ToString & vbCrLf
                ErrorText = ErrorText & "DiagZonesSortedByCurrent.count=" & .DiagZonesSortedByCurrent.Count.ToString & vbCrLf
            End With
            ErrorText = ErrorText & "StepRateLevel=" & Diagnostic.StepRateLevel.ToString
            Throw New Exception(ErrorText, ex)
        End Try
    End Function

    Public ReadOnly Property RateLevelActualSoft() As Integer
        Get
            Dim AvgRateLevel As Integer = 0
            ' Average of up to the last 60 rate levels from CANUpdateRateLevel. It is 0 while the
            ' window is empty or after stopping has cleared it.
            If m_RateLevelMemory IsNot Nothing AndAlso m_RateLevelMemory.Count > 0 Then
                AvgRateLevel = m_RateLevelAvg / m_RateLevelMemory.Count
            End If
            Return AvgRateLevel
        End Get
    End Property

    Public ReadOnly Property RateLevelErrorAverage() As Integer
        Get
            ' Estimates a fallback output from the history. It needs an active zone, zones
            ' switched on and at least 130 seconds in the current run mode. It then averages the
            ' 120 history entries 5 to 124 back, skipping the 5 newest. Any NaN or infinite entry,
            ' or any temperature outside setpoint - tool lower level to setpoint + upper level,
            ' gives 0. Example: 120 in-band entries summing to 4800 give 40.
            If Not isActiv Then Return 0
            If clsMain.Base.SystemState.OperationMode <> SellatorBase.eOperationMode.RegulationZonesOn Then Return 0
            If RunModeDuration < 130 Then Return 0

            Dim TempValue, RateValue As Double
            Dim RateSum As Integer = 0
            For SecondIdx As Integer = 5 To 124
                TempValue = GetLongTermStorageValue(SellatorBase.eLongTermEntryTyp.TempActual, SecondIdx)
                RateValue = GetLongTermStorageValue(SellatorBase.eLongTermEntryTyp.RateLevelActual, SecondIdx)
                If Double.IsInfinity(TempValue) Or Double.IsNaN(TempValue) Or Double.IsInfinity(RateValue) Or Double.IsNaN(RateValue) Then Return 0
                If TempValue < TempSetPoint(False) - Parent.TempLowerLevel Then Return 0
                If TempValue > TempSetPoint(False) + TempUpperLevel Then Return 0
                RateSum = RateSum + RateValue
            Next
            RateSum = RateSum / 120
            Return RateSum
        End Get
    End Property

    Public ReadOnly Property RateLevelActual() As Integer
        Get
            Return m_RateLevelActual
        End Get
    End Property

    Public Property RateLevelError() As Integer
        Get
            Return m_RateLevelError
        End Get
        Set(ByVal value As Integer)
            m_RateLevelError = value
        End Set
    End Property

    Public Property RateLevelManual() As Integer
        Get
            Return m_RateLevelManual
        End Get
        Set(ByVal value As Integer)
            m_RateLevelManual_OldValue = m_RateLevelManual
            m_RateLevelManual = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property TempReductionDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(m_TempReduction)
        End Get
    End Property

    Public Property TempReduction() As Double
        Get
            Return m_TempReduction
        End Get
        Set(ByVal value As Double)
            m_TempReduction = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property TempBoostDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempBoost)
        End Get
    End Property

    Public Property TempBoost() As Double
        Get
            Return m_TempBoost
        End Get
        Set(ByVal value As Double)
            m_TempBoost = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property TempOffsetDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempOffSet)
        End Get
    End Property

    Public Property TempMonitoringUpper() As Double
        Get
            Return m_TempMonitoringUpper
        End Get
        Set(ByVal value As Double)
            m_TempMonitoringUpper = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property TempMonitoringLower() As Double
        Get
            Return m_TempMonitoringLower
        End Get
        Set(ByVal value As Double)
            m_TempMonitoringLower = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property TempMonitoringUpperDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempMonitoringUpper)
        End Get
    End Property

    Public ReadOnly Property TempMonitoringLowerDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempMonitoringLower)
        End Get
    End Property

    Public Property TempOffset() As Double
        Get
            Return m_TempOffSet
        End Get
        Set(ByVal value As Double)
            m_TempOffSet = value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property hasParallelZone() As Boolean
        Get
            ' ParallelZoneNo turns invalid numbers into the zone's own number, so this is also
            ' false when the stored value is out of range.
            Return (ParallelZoneNo <> No)
        End Get
    End Property

    ''' <summary>
    ''' Zones of the tool that follow this zone, i.e. whose parallel zone is this one. These are the
    ''' zones that the PID and adaption-done cascades update.
    ''' </summary>
    Public ReadOnly Property ParallelZones() As Zones
        Get
            Dim FoundZones As New Zones
            For Each AZone As Zone In m_Parent.Zones
                If AZone.hasParallelZone AndAlso AZone.ParallelZoneNo = No Then FoundZones.Add(AZone)
            Next
            Return FoundZones
        End Get
    End Property

    Public ReadOnly Property hasParallelZoneReferences() As Boolean
        Get
            Dim hasReferences As Boolean = False
            For Each AZone As Zone In m_Parent.Zones
                If AZone.hasParallelZone AndAlso AZone.ParallelZoneNo = No Then
                    hasReferences = True
                    Exit For
                End If
            Next
            Return hasReferences
        End Get
    End Property

    Public ReadOnly Property ParallelZone() As Zone
        Get
            ' Looks the leader up by position ParallelZoneNo - 1 in the tool's zone list, so zone
            ' numbers must match list positions.
            Return Parent.Zones(ParallelZoneNo - 1)
        End Get
    End Property

    Public Property ParallelZoneRateLevelDelta() As Integer
        Get
            Return m_ParallelZoneRateLevelDelta
        End Get
        Set(ByVal value As Integer)
            m_ParallelZoneRateLevelDelta = value
            m_ChangesMade = True
        End Set
    End Property

    Public Property ParallelZoneNo() As Integer
        Get
            ' Out-of-range numbers fall back to the own number. With 4 zones, both 0 and 7 mean
            ' the zone follows nobody.
            If m_ParallelZone < 1 Or m_ParallelZone > Parent.Zones.Count Then m_ParallelZone = m_No
            Return m_ParallelZone
        End Get
        Set(ByVal value As Integer)
            If value < 1 Or value > Parent.Zones.Count Then
                m_ParallelZone = m_No
            Else
                m_ParallelZone = value
            End If
            ' Following a leader switches manual mode off, while not following resets the
            ' rate-level delta; together these keep the two modes exclusive. The OPC UA mirror
            ' receives 0 for none or the leader's number.
            If hasParallelZone Then
                m_AdjusterModeManual = False
            Else
                m_ParallelZoneRateLevelDelta = 0
            End If
            m_ChangesMade = True
            m_parallelZoneNoOpcBuffer = IIf(m_ParallelZone = No, 0, m_ParallelZone)
        End Set
    End Property

    Public ReadOnly Property TempTendency() As SellatorBase.eTempTendecy
        Get
            ' Compares the newest of the last five temperatures with the oldest, using 0.5 degrees
            ' of hysteresis. For example 200.0 followed by 200.6 is Up. Fewer than five samples
            ' count as Equal.
            If m_LastTempActualValues IsNot Nothing AndAlso m_LastTempActualValues.Count = 5 Then
                If m_LastTempActualValues(m_LastTempActualValues.Count - 1) > m_LastTempActualValues(0) + 0.5 Then Return SellatorBase.eTempTendecy.Up
                If m_LastTempActualValues(m_LastTempActualValues.Count - 1) < m_LastTempActualValues(0) - 0.5 Then Return SellatorBase.eTempTendecy.Down
                Return SellatorBase.eTempTendecy.Equal
            End If
            Return SellatorBase.eTempTendecy.Equal
        End Get
    End Property

    ''' <summary>
    ''' Mean of the buffered temperatures, up to five of them; 0 when nothing has been received yet.
    ''' </summary>
    Private Function GetLastTempAverage() As Double
        Dim Average As Double = 0
        If m_LastTempActualValues IsNot Nothing Then
            For i As Integer = 0 To m_LastTempActualValues.Count - 1
                Average += m_LastTempActualValues(i)
            Next
            Average /= m_LastTempActualValues.Count
        End If
        Return Average
    End Function

    Public ReadOnly Property DiagTempTendency() As SellatorBase.eTempTendecy
        Get
            ' Compares against the temperature saved by SaveDiagCompareTempValue. The hysteresis
            ' is 1 degree for v1 controllers and 0.5 otherwise.
            Dim Hysteresis As Double = 0.5
            If clsMain.ControllerType = Device.eControllerType.v1 Then Hysteresis = 1
            If m_TempActualValue > m_TempCompareValue + Hysteresis Then Return SellatorBase.eTempTendecy.Up
            If m_TempActualValue < m_TempCompareValue - Hysteresis Then Return SellatorBase.eTempTendecy.Down
            Return SellatorBase.eTempTendecy.Equal
        End Get
    End Property

    Public Sub SaveDiagCompareTempValue()
        m_TempCompareValue = m_TempActualValue
    End Sub

    Public ReadOnly Property TempActualValue() As Double
        Get
            Return m_TempActualValue
        End Get
    End Property

    Public ReadOnly Property isActualTempInTwoDegreeRange() As Boolean
        Get
            ' A follower reports its leader's state. Only the lower side is checked, so with
            ' setpoint 200 any reading from 198 upward counts, however hot.
            If hasParallelZone Then Return ParallelZone.isActualTempInTwoDegreeRange
            Return Not hasSensorError AndAlso m_TempActualValue >= m_TempSetPoint - 2
        End Get
    End Property

    Public ReadOnly Property TempActualValueDisplay() As Double
        Get
            ' The offset is always added to the displayed actual temperature, independent of the
            ' setpoint offset setting.
            Return clsMain.Base.GetDisplayTemp(m_TempActualValue + m_TempOffSet)
        End Get
    End Property

    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property

    Public ReadOnly Property DisplayNo() As Integer
        Get
            Return clsMain.Base.SystemSettings.GetDisplayZoneNo(m_No)
        End Get
    End Property

    Public ReadOnly Property ZoneIndex() As Integer
        Get
            Return m_HWNo - 1
        End Get
    End Property

    Dim m_BoostRecentlyActive As Boolean = False
    Dim m_LastBoostCoolingTime As Date
    ''' <summary>
    ''' Last effective setpoint handed out by CANTempSetPointEffectiv. MaxValue makes the first
    ''' change check report a change.
    ''' </summary>
    Private m_TempSetPointEffectiv_OldValue As Double = Double.MaxValue
    ''' <summary>
    ''' Last effective rate level handed out by CANRateLevelEffectiv. Integer.MaxValue makes the
    ''' first change check report a change.
    ''' </summary>
    Private m_RateLevelEffectiv_OldValue As Integer = Integer.MaxValue

    Dim m_isOverTemperaturErrorCounter As Integer = 0
    Dim m_isOverTemperaturErrorLastValue As Boolean = False
    Dim m_isOverTemperaturErrorTime As Date = Nothing
    Dim m_isOverTemperaturPermanentError As Boolean = False

    ''' <summary>
    ''' A zone regulates unless the loaded ZoneType says otherwise. The monitoring limits default to
    ''' 5 degrees each way.
    ''' </summary>
    Dim m_ZoneTyp As SellatorBase.eZoneTyp = SellatorBase.eZoneTyp.ztRegulation
    Dim m_TempMonitoringUpper As Double = 5
    Dim m_TempMonitoringLower As Double = 5

    Private m_DocuDiagnosticStatus As SellatorBase.eZoneDiagStatus
    Private m_DocuDiagnosticCurrent As Double
    Private m_DocuDiagnosticCorrespondZone As Integer
    Private m_DocuDiagnosticDateTime As Date

    Private m_DiagnosticRawCurrent As Double
    Private m_IgnoreOverCurrent As Boolean = False
    ''' <summary>
    ''' Sample count and sum of RateLevelActualSoft for KilowattHours. They are Long so that long
    ''' runs do not overflow.
    ''' </summary>
    Private m_RateLevelCounter As Long
    Private m_RateLevelSum As Long
    Private m_RateLevelFirstEntryDateTime As Date = Nothing
    Public Property IgnoreOverCurrent() As Boolean
        Get
            Return m_IgnoreOverCurrent
        End Get
        Set(ByVal value As Boolean)
            m_IgnoreOverCurrent = value
        End Set
    End Property
#End Region
#End Region
#Region "Zone by Software: All cals must calculatet and all values must be calculate by actual setting"

    Public ReadOnly Property hasGroup() As Boolean
        Get
            ' Only regulation zones can belong to a group, so a monitoring zone with a stored key
            ' reports no group.
            Return (m_GroupKey <> "") And ZoneTyp = SellatorBase.eZoneTyp.ztRegulation
        End Get
    End Property

    Public ReadOnly Property Group() As Group
        Get
            ' Resolved by key through the tool on every read rather than cached, so a changed
            ' GroupKey takes effect at once.
            Return m_Parent.GetGroupByKey(m_GroupKey)
        End Get
    End Property

    Public ReadOnly Property ModbusTCPGroupID() As Integer
        Get
            ' Maps the group letter to a number through its character code: 'A' gives 1 and 'C'
            ' gives 3. Letters after 'I' are shifted down by one, so 'K' gives 10.
            If Not hasGroup Then Return 0
            If Asc(GroupKey) > Asc("I") Then
                Return Asc(GroupKey) - 64 - 1
            Else
                Return Asc(GroupKey) - 64
            End If
        End Get
    End Property

    Public Property GroupKey() As String
        Get
            Return m_GroupKey

        End Get
        Set(ByVal Value As String)
            m_GroupKey = Value
            m_ChangesMade = True
        End Set
    End Property

    Public ReadOnly Property GroupDisplayText As String
        Get
            ' Monitoring zones show 'M' instead of a group key.
            If m_ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                Return "M"
            Else
                Return m_GroupKey
            End If
        End Get
    End Property

    Public Property ZoneTyp() As SellatorBase.eZoneTyp
        Get
            Return m_ZoneTyp
        End Get
        Set(ByVal Value As SellatorBase.eZoneTyp)
            ' Switching to monitoring detaches the zone from its leader and makes every zone that
            ' followed it regulate on its own again. This way no zone stays coupled to a
            ' monitoring zone.
            m_ZoneTyp = Value
            If Value = SellatorBase.eZoneTyp.ztMonitoring Then
                If ParallelZoneNo <> No Then ParallelZoneNo = No
                For Each AZone As Zone In m_Parent.Zones
                    If AZone.hasParallelZone AndAlso AZone.ParallelZoneNo = No Then
                        AZone.ParallelZoneNo = AZone.No
                    End If
                Next
            End If

            m_ChangesMade = True
        End Set
    End Property

#End Region


#Region "Zone Settings by User Interface"
    Public ReadOnly Property Caption() As String
        Get
            ' An unnamed zone is captioned with its display number, for example 'Zone 3'.
            If m_Name = "" Then
                Return "Zone " & DisplayNo.ToString
            Else
                Return m_Name
            End If
        End Get
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
            m_ChangesMade = True
        End Set
    End Property

    ' Diese Flagge wird durch eine fehlermeldung vom 16661 MC gesetzt
    ' diese flagge bedeuted das die zone eine Adaptions anfrage stellt
    ' wird dieser ADA wünsch akzpetiert dann wird diese flagge durch das starten der ADa ausgelöst
    Private m_hasAdaptionRequest As Boolean = False
    ''' <summary>
    ''' Assigning with SourceOPCUA True also sets the remote-defined flag, and no code in this class
    ''' clears that flag again.
    ''' </summary>
    Public Property hasAdaptionRequestFlag(Optional ByVal SourceOPCUA As Boolean = False) As Boolean
        Set(ByVal value As Boolean)
            m_hasAdaptionRequest = value
            m_ChangesMade = True
            If SourceOPCUA Then m_isAdaRemoteDefinied = True
        End Set
        Get
            Return m_hasAdaptionRequest
        End Get
    End Property

    Private m_isAdaRemoteDefinied = False
    Public ReadOnly Property isAdaFlagRemoteDefinied() As Boolean
        Get
            Return m_isAdaRemoteDefinied
        End Get
    End Property

    Public ReadOnly Property isAdaptionNecessaryANDPossible() As Boolean
        Get
            ' Adaption is wanted when it was requested, or when it is not done yet and the tool
            ' adapts automatically. It is possible only with a healthy sensor, a setpoint of at
            ' least 100 and a regulation zone, so a zone with setpoint 90 never qualifies.
            Return (hasAdaptionRequestFlag() Or (Not isAdaptionDone And Parent.AutoAdaption)) And Not hasSensorError And TempSetPoint(False) >= 100 And Not ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring
        End Get
    End Property

    ' Gibt an ob eine ADaption für diese Zone gemacht wurde
    Public Property isAdaptionDone() As Boolean
        Get
            Return m_PID.IsAdaptionDone
        End Get
        Set(ByVal Value As Boolean)
            ' Stored in the PID set of the current controller type. Setting True clears any
            ' pending request and marks every following zone as done too, which recurses through
            ' their own followers.
            m_PID.IsAdaptionDone = Value
            If Value Then
                m_hasAdaptionRequest = False
                If hasParallelZoneReferences Then
                    For Each AZone As Zone In ParallelZones
                        AZone.isAdaptionDone = True
                    Next
                End If
            End If
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Gibt die definierte wert für den Anlaufen für die einzellnen zonen zurück
    ''' </summary>
    Public ReadOnly Property TempSetPointStartup() As Double
        Get
            ' Target temperature chosen from the system state. It is 0 for monitoring zones and
            ' during diagnosis, and a follower takes its leader's value. Otherwise a chain of
            ' adaption, reduction, startup, heat-up and boost cases decides. Reading it during
            ' boost also sets the boost cooling flags.
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return 0
            If hasParallelZone Then Return ParallelZone.TempSetPointStartup

            ' Es wird nicht geheizt wenn man Diagnose fährt!
            If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStarted Or clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.DiagnoseStopped Then Return 0

            Dim StartupTemp As Double = m_TempSetPoint
            If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then
                If isAdaptionInProcess Then
                    StartupTemp = m_TempSetPoint
                ElseIf clsMain.Base.SystemState.ReductionInProcess Then
                    StartupTemp = m_TempReduction
                ElseIf Parent.isAdaptionInProcess And Not isAdaptionInProcess Then
                    ' While other zones of the tool are adapting, this zone holds half its
                    ' setpoint, so 200 gives 100.
                    StartupTemp = (TempSetPoint(False) * 0.5)
                ElseIf clsMain.Base.SystemState.isStartupInProcess Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionFinishedOrNotNecessaryOrInitHeatUp Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled Then
                    StartupTemp = TempStartup
                Else
                    If clsMain.Base.SystemState.isHeatupInProcess Then
                        Select Case Parent.HeatupType
                            Case Tool.eHeatupType.Standard
                                StartupTemp = TempSetPoint(False)
                            Case Tool.eHeatupType.ZoneSynchronisation
                                StartupTemp = TempSynchronisationStep
                            Case Tool.eHeatupType.GroupHeatupForward
                                ' In forward group heat-up, a grouped zone heats only once the
                                ' tool's actual forward level has reached its group's level; other
                                ' zones get 0.
                                If hasGroup AndAlso (Group.isHeatupForwardLevelDefined And Group.HeatupForwardLevel <= Parent.ActualHeatupForwardLevel) Then
                                    StartupTemp = TempSetPoint(False)
                                Else
                                    StartupTemp = 0
                                End If
                        End Select
                    ElseIf clsMain.Base.SystemState.BoostInProcess Or clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asWaitForBoostSetPoint Then
                        ' Reading the value during boost arms boost cooling and restarts the
                        ' 60-second window that CANUpdateTempActualValue keeps through
                        ' m_BoostRecentlyActive.
                        StartupTemp = m_TempSetPoint + m_TempBoost
                        m_isBoostCoolingPending = True
                        m_BoostRecentlyActive = True
                        m_LastBoostCoolingTime = Now
                    End If
                End If
            End If
            ' Final clamp to the range 0 to setpoint + boost. With setpoint 200 and no boost,
            ' nothing above 200 is returned.
            If StartupTemp < 0 Then StartupTemp = 0
            If StartupTemp > m_TempSetPoint + m_TempBoost Then StartupTemp = m_TempSetPoint + m_TempBoost
            Return StartupTemp
        End Get
    End Property

    Private Function CalculateTempSetPointEffectiv() As Double
        Return CalculateTempSetPointEffectiv_V2()
    End Function

    Public ReadOnly Property HeatupReferenceTemp() As Double
        Get
            ' Heat-up target by tool mode: the setpoint, the reduction or the startup temperature.
            ' Any other mode gives the Double default 0.
            Select Case Parent.HeatUpMode
                Case SellatorBase.eHeatUpMode.hmNormalSetPoint
                    Return TempSetPoint(False)
                Case SellatorBase.eHeatUpMode.hmReduction
                    Return TempReduction
                Case SellatorBase.eHeatUpMode.hmStartup
                    Return TempStartup
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Effective setpoint sent to the controller. Diagnosis and zones-off give 0, and a follower
    ''' takes its leader's effective setpoint. A regulating zone walks the same adaption, reduction,
    ''' startup and boost chain as TempSetPointStartup, except that heat-up uses HeatupReferenceTemp
    ''' and the ZonesSwitchedOn and InitStartupProcess states give 0. Reads during boost set the
    ''' cooling flags, so polling this value drives that state.
    ''' </summary>
    Private Function CalculateTempSetPointEffectiv_V2() As Double
        If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then Return 0

        Dim TempSetPointStartup As Double = m_TempSetPoint
        Select Case clsMain.Base.SystemState.OperationMode

            Case SellatorBase.eOperationMode.DiagnoseStopped, SellatorBase.eOperationMode.DiagnoseStarted
                TempSetPointStartup = 0

            Case SellatorBase.eOperationMode.RegulationZonesOff
                TempSetPointStartup = 0

            Case SellatorBase.eOperationMode.RegulationZonesOn
                ' A follower's value is still clamped by its own setpoint + boost at the end. A
                ' leader at 220 with an own setpoint of 200 and no boost sends 200.
                If hasParallelZone Then
                    ' Es wird immer die Temp. der Führungszone angegeben
                    TempSetPointStartup = ParallelZone.TempSetPointEffectiv
                ElseIf clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then
                    If isAdaptionInProcess Then
                        TempSetPointStartup = m_TempSetPoint
                    ElseIf clsMain.Base.SystemState.ReductionInProcess Then
                        TempSetPointStartup = m_TempReduction
                    ElseIf Parent.isAdaptionInProcess And Not isAdaptionInProcess Then
                        TempSetPointStartup = (TempSetPoint(False) * 0.5)
                    ElseIf clsMain.Base.SystemState.isStartupInProcess Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.AdaptionFinishedOrNotNecessaryOrInitHeatUp Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled Then
                        TempSetPointStartup = TempStartup
                    ElseIf clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.ZonesSwitchedOn Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.StartupFinishedOrDisabled Or clsMain.Base.SystemState.SystemRegulationMode = SellatorBase.eSystemRegulationMode.InitStartupProcess Then
                        TempSetPointStartup = 0
                    Else
                        If clsMain.Base.SystemState.isHeatupInProcess Then
                            Select Case Parent.HeatupType
                                Case Tool.eHeatupType.Standard
                                    TempSetPointStartup = HeatupReferenceTemp
                                Case Tool.eHeatupType.ZoneSynchronisation
                                    ' In zone synchronisation the target is the synchronisation
                                    ' step while the zone is below it. Otherwise it is the actual
                                    ' temperature rounded down to a multiple of 5, so 123.4
                                    ' becomes 120. Once the tool's heat-up has finished, the
                                    ' reference temperature applies.
                                    If Parent.HeatUpFinished Then
                                        TempSetPointStartup = HeatupReferenceTemp
                                    ElseIf TempSynchronisationStep > TempActualValue Then
                                        TempSetPointStartup = TempSynchronisationStep
                                    Else
                                        TempSetPointStartup = TempActualValue - (TempActualValue Mod 5)
                                    End If
                                Case Tool.eHeatupType.GroupHeatupForward
                                    ' Grouped zones whose forward level is reached, and all zones
                                    ' once heat-up has finished, aim at the reference temperature.
                                    ' The others follow the synchronisation step up to their
                                    ' setpoint.
                                    If hasGroup AndAlso (Group.isHeatupForwardLevelDefined And Group.HeatupForwardLevel <= Parent.ActualHeatupForwardLevel) Then
                                        TempSetPointStartup = HeatupReferenceTemp
                                    ElseIf Parent.HeatUpFinished Then
                                        TempSetPointStartup = HeatupReferenceTemp
                                    ElseIf TempSynchronisationStep < TempSetPoint(False) Then
                                        TempSetPointStartup = TempSynchronisationStep
                                    Else
                                        TempSetPointStartup = TempSetPoint(False)
                                    End If
                            End Select
                        ElseIf clsMain.Base.SystemState.BoostInProcess Or clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asWaitForBoostSetPoint Then
                            TempSetPointStartup = m_TempSetPoint + m_TempBoost
                            m_isBoostCoolingPending = True
                            m_BoostRecentlyActive = True
                            m_LastBoostCoolingTime = Now
                        End If
                    End If
                End If
        End Select


        If TempSetPointStartup < 0 Then TempSetPointStartup = 0
        If TempSetPointStartup > m_TempSetPoint + m_TempBoost Then TempSetPointStartup = m_TempSetPoint + m_TempBoost
        Return TempSetPointStartup

    End Function

    Public ReadOnly Property TempSetPointEffectiv() As Double
        Get
            Return CalculateTempSetPointEffectiv()
        End Get
    End Property

    Public ReadOnly Property TempSetPointEffectivDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(CalculateTempSetPointEffectiv)
        End Get
    End Property

#End Region

#Region "Internal Error Handling / Error Probleme bei der bearbeitung der Daten"
    Dim m_InternalErrorCounter As Integer

    Public ReadOnly Property isInternalError() As Boolean
        Get
            ' Counts as an internal error after the fourth CountInternalError call without a
            ' reset.
            Return (m_InternalErrorCounter > 3)
        End Get
    End Property

    Public Sub CountInternalError()
        m_InternalErrorCounter += 1
    End Sub

    Public Sub ResetInternalErrorCounter()
        m_InternalErrorCounter = 0
    End Sub

#End Region

#Region "All Long Term Values must only be read"
    ''' <summary>
    ''' SecondIdx 0 is the newest entry, and larger values go back in time. An unknown entry type
    ''' returns the Double default 0.
    ''' </summary>
    Public Function GetLongTermStorageValue(ByVal ValueTyp As SellatorBase.eLongTermEntryTyp, ByVal SecondIdx As Integer) As Double
        Select Case ValueTyp
            Case SellatorBase.eLongTermEntryTyp.RateLevelActual
                Return m_RateLevelValues(CalculateLongTermStorageIndex(SecondIdx))
            Case SellatorBase.eLongTermEntryTyp.TempActual
                Return m_TempValues(CalculateLongTermStorageIndex(SecondIdx))
            Case SellatorBase.eLongTermEntryTyp.TempSetPoint
                Return m_TempSetPointValues(CalculateLongTermStorageIndex(SecondIdx))
        End Select
    End Function

#End Region

#Region "CAN Bus Settings by Hareware / Controller"
    Public ReadOnly Property CANBusTempSetPointEffectivChanged() As Boolean
        Get
            ' Reports a change against the value last taken by CANTempSetPointEffectiv. If nothing
            ' changed, every fifth consecutive read still reports a change, so the setpoint is
            ' resent periodically: reads 1 to 4 return False and read 5 returns True. Evaluating
            ' the setpoint here has the same boost side effects as reading TempSetPointEffectiv.
            If m_TempSetPointEffectiv_OldValue <> CalculateTempSetPointEffectiv() Then
                m_TempSetPointReNewTime = 0
                Return True
            Else
                m_TempSetPointReNewTime += 1
                If m_TempSetPointReNewTime >= 5 Then

                    m_TempSetPointReNewTime = 0
                    Return True

                End If
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property CANBusRateLevelEffectivChanged() As Boolean
        Get
            ' Compares against the value last handed out by CANRateLevelEffectiv. Nothing is
            ' updated here, so the result stays True until that getter is read.
            Return (m_RateLevelEffectiv_OldValue <> CalculateRateLevelEffectiv)
        End Get
    End Property


    Private m_RateLevelManual_OldValue As Integer
    Public ReadOnly Property CANBusRateLevelManualChanged() As Boolean
        Get
            ' True while the manual level differs from the value it had before its last
            ' assignment, or from the loaded value.
            Return (m_RateLevelManual <> m_RateLevelManual_OldValue)
        End Get
    End Property

    Public ReadOnly Property CANBusParameter_P_Changed() As Boolean
        Get
            ' Reading resets the comparison, so each change is reported to exactly one reader.
            Dim ReturnValue As Boolean = (Parameter_P <> m_Parameter_P_OldValue)
            m_Parameter_P_OldValue = Parameter_P
            Return ReturnValue
        End Get
    End Property

    Public ReadOnly Property CANBusParameter_I_Changed() As Boolean
        Get
            Dim ReturnValue As Boolean = (Parameter_I <> m_Parameter_I_OldValue)
            m_Parameter_I_OldValue = Parameter_I
            Return ReturnValue
        End Get
    End Property

    Public ReadOnly Property CANBusParameter_D_Changed() As Boolean
        Get
            Dim ReturnValue As Boolean = (Parameter_D <> m_Parameter_D_OldValue)
            m_Parameter_D_OldValue = Parameter_D
            Return ReturnValue
        End Get
    End Property

    Public ReadOnly Property CANBusRateLevelBorderChanged() As Boolean
        Get
            ' Same read-and-reset pattern, applied to the effective border.
            Dim ReturnValue As Boolean = (RateLevelBorder <> m_RateLevelBorder_old)
            m_RateLevelBorder_old = RateLevelBorder
            Return ReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Takes over a P value reported by the controller. Setting the old value as well keeps
    ''' CANBusParameter_P_Changed from echoing it back. Followers receive the value through their
    ''' normal setter, so they report it as their own change.
    ''' </summary>
    Public Sub CANUpdateParameter_P(ByVal Value As Double)
        Parameter_P = Value
        m_Parameter_P_OldValue = Value
        m_ChangesMade = True
        If hasParallelZoneReferences Then
            For Each AZone As Zone In ParallelZones
                AZone.Parameter_P = Value
            Next
        End If
    End Sub


    ' Änderung bei I Wert von Double nach Integer
    Public Sub CANUpdateParameter_I(ByVal Value As Integer)
        Parameter_I = Value
        m_Parameter_I_OldValue = Value
        m_ChangesMade = True
        If hasParallelZoneReferences Then
            For Each AZone As Zone In ParallelZones
                AZone.Parameter_I = Value
            Next
        End If
    End Sub

    Public Sub CANUpdateIsSensorBreakError(ByVal Value As Boolean)
        m_isSensorBreakError = Value
    End Sub

    Public Sub CANUpdateIsTRIACError(ByVal Value As Boolean)
        m_isTRIACError = Value
    End Sub
    Public Sub CANUpdateCANSummaryZoneState(ByVal SummaryZoneState As Integer)
        m_CANSummaryZoneState = SummaryZoneState
    End Sub

    Public Sub CANUpdateIsWatchDogError(ByVal value As Boolean)
        m_isWatchDogError = value
    End Sub

    ''' <summary>
    ''' Same pattern for D: the own old value is synced, and followers get the value as a change.
    ''' </summary>
    Public Sub CANUpdateParameter_D(ByVal Value As Integer)
        Parameter_D = Value
        m_Parameter_D_OldValue = Value
        m_ChangesMade = True
        If hasParallelZoneReferences Then
            For Each AZone As Zone In ParallelZones
                AZone.Parameter_D = Value
            Next
        End If
    End Sub

    'Erhalte Minuten durchschnitt Rate Level
    Dim m_RateLevelAvg As Double
    Dim m_RateLevelMemory As ArrayList
    ''' <summary>
    ''' Stores the live rate level and keeps a 60-sample sliding window with a running sum for
    ''' RateLevelActualSoft; the 61st sample pushes the oldest one out. It then updates leak
    ''' control, which only runs for active grouped zones whose group is leak-controlled. Everywhere
    ''' else readiness is cleared.
    ''' </summary>
    Public Sub CANUpdateRateLevel(ByVal Value As Integer)
        m_RateLevelActual = Value
        If m_RateLevelMemory Is Nothing Then m_RateLevelMemory = New ArrayList
        m_RateLevelMemory.Add(m_RateLevelActual)
        m_RateLevelAvg += m_RateLevelActual
        If m_RateLevelMemory.Count > 60 Then
            m_RateLevelAvg -= CDbl(m_RateLevelMemory(0))
            m_RateLevelMemory.Remove(m_RateLevelMemory(0))
        End If

        'hier auch gleich gucken ob die Zone in leakagerCondrol steht
        'Wenn ja alle Minute die Zone RateLevel messen
        If isActiv AndAlso hasGroup Then
            If Group.isLeakControlled Then
                ' Hier auch nach Reducation und spul betrieb Abfragen
                If clsMain.Base.SystemState.ReductionState = SellatorBase.eReductionState.asEnabledExternal Or clsMain.Base.SystemState.ReductionState = SellatorBase.eReductionState.asEnabledIntern Then
                    ' Reduction discards the leak window completely.
                    m_LeckargeControlReady = False
                    m_LeckargeControlMemory = New ArrayList
                    m_LeckargeControlRateLevelAvg = 0

                ElseIf clsMain.Base.SystemState.BoostState = SellatorBase.eBoostState.asDisabled Then
                    ' When boost is disabled and not cooling, a readiness saved during boost is
                    ' restored first: a flag of -1 restores True, 0 restores False, and 1 means
                    ' nothing was saved.
                    If Not isBoostCoolingPending Then
                        If m_LeckargeControlReadyFlag <> 1 Then
                            m_LeckargeControlReady = (m_LeckargeControlReadyFlag <> 0)
                        End If
                        m_LeckargeControlReadyFlag = 1
                        ' Samples are collected only within two degrees of the setpoint. The
                        ' window becomes ready on the 61st in-range sample, when the oldest sample
                        ' is dropped and 60 remain. Out of range, a window that is not ready yet
                        ' is discarded, while a ready window keeps its samples and skips this one.
                        If isActualTempInTwoDegreeRange Then
                            m_LeckargeControlMemory.Add(m_RateLevelActual)
                            m_LeckargeControlRateLevelAvg += m_RateLevelActual
                            If m_LeckargeControlMemory.Count > 60 Then
                                m_LeckargeControlRateLevelAvg -= CDbl(m_LeckargeControlMemory(0))
                                m_LeckargeControlMemory.Remove(m_LeckargeControlMemory(0))
                                m_LeckargeControlReady = True
                            End If
                        Else
                            If Not m_LeckargeControlReady Then
                                m_LeckargeControlMemory = New ArrayList
                                m_LeckargeControlRateLevelAvg = 0
                                m_LeckargeControlReady = False
                            End If
                        End If
                    Else
                        ' While boost runs or cools, readiness is saved once (CInt of True is -1)
                        ' and leak evaluation is suspended. The collected samples stay for later.
                        If m_LeckargeControlReadyFlag = 1 Then
                            m_LeckargeControlReadyFlag = CInt(m_LeckargeControlReady)
                        End If
                        m_LeckargeControlReady = False
                    End If
                Else
                    If m_LeckargeControlReadyFlag = 1 Then
                        m_LeckargeControlReadyFlag = CInt(m_LeckargeControlReady)
                    End If
                    m_LeckargeControlReady = False
                End If
            Else
                m_LeckargeControlReady = False
            End If
        Else
            m_LeckargeControlReady = False
        End If
    End Sub

    Public Sub CANUpdateCurrentInstalledValue(ByVal Value As Double)
        m_CurrentInstalledValue = Value
        ' Readings under 0.05 count as no current, so the zero checks in diagnosis treat them as
        ' absent.
        If m_CurrentInstalledValue < 0.05 Then m_CurrentInstalledValue = 0

    End Sub

    Public Property DiagnosticRawCurrent() As Double
        Get
            Return m_DiagnosticRawCurrent
        End Get
        Set(ByVal value As Double)
            m_DiagnosticRawCurrent = value
        End Set
    End Property

    ''' <summary>
    ''' Flags a jump of more than 100 degrees between two consecutive readings while the sensor is
    ''' healthy, for example 150 followed by 260. No jump is detected when the previous reading was
    ''' 0. A reported sensor break counts as true.
    ''' </summary>
    Public Function isSensorBreakTemperaturIncrease() As Boolean
        If SensorState = SellatorBase.eSensorState.seNoError Then
            If Not m_LastTempActualValue = 0 Then
                If m_TempActualValue > m_LastTempActualValue + 100 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf SensorState = SellatorBase.eSensorState.seSensorBreak Then
            Return True
        End If
    End Function

    Dim m_CurrentInstalledValue As Double
    Dim m_isSensorBreakError As Boolean
    Dim m_isTRIACError As Boolean
    Dim m_isWatchDogError As Boolean

    Dim m_TempActualValue As Double
    Dim m_LastTempActualValue As Double
    Dim m_OverTempFlagValue As Double = -1

    Dim m_LastTempActualValues() As Double
    Dim m_CurrentActualValue As Double

    Private m_SensorState As SellatorBase.eSensorState

    Dim m_isReverseConnectPending As Boolean

    ''' <summary>
    ''' Processes one temperature reading in order. It shifts the reading into the five-value trend
    ''' buffer, updates the boost cooling state, derives the sensor state from MaxSensorValue and
    ''' -1, and finally writes one history entry, so the history advances once per reading.
    ''' </summary>
    Public Sub CANUpdateTempActualValue(ByVal Value As Double, ByVal MaxSensorValue As Double)
        m_LastTempActualValue = m_TempActualValue
        m_TempActualValue = Value
        ' The buffer grows up to five values and then shifts left, keeping the newest value at
        ' index 4.
        If m_LastTempActualValues Is Nothing Then
            ReDim m_LastTempActualValues(0)
            m_LastTempActualValues(0) = m_TempActualValue
        Else
            If m_LastTempActualValues.Count < 5 Then
                ReDim Preserve m_LastTempActualValues(m_LastTempActualValues.Count)
                m_LastTempActualValues(m_LastTempActualValues.Count - 1) = m_TempActualValue
            Else
                For i As Integer = 0 To 3
                    m_LastTempActualValues(i) = m_LastTempActualValues(i + 1)
                Next
                m_LastTempActualValues(4) = m_TempActualValue
            End If
        End If

        ' Boost cooling ends once the zone is back at or below setpoint + upper level. Otherwise,
        ' within 60 seconds of the last boost read, a zone that is not in manual mode, has a
        ' healthy sensor and lies between that limit and 20 degrees above it starts cooling. With
        ' setpoint 200 and upper level 10 that band is 210 < T < 230.
        If m_isBoostCoolingPending Then
            If TempActualValue <= TempSetPoint(False) + TempUpperLevel Then m_isBoostCoolingPending = False
        Else
            If m_BoostRecentlyActive Then
                If Not isAdjusterModeManual And SensorState = SellatorBase.eSensorState.seNoError Then
                    If TempActualValue > TempSetPoint(False) + TempUpperLevel And TempActualValue < (TempSetPoint(False) + TempUpperLevel) + 20 Then
                        m_isBoostCoolingPending = True
                        m_BoostRecentlyActive = False
                    End If
                End If
                If Math.Abs(DateDiff(DateInterval.Second, m_LastBoostCoolingTime, Now)) >= 60 Then
                    m_BoostRecentlyActive = False
                End If
            End If
        End If

        ' A reading above MaxSensorValue is a sensor break. A zero error level is then seeded from
        ' RateLevelErrorAverage, so the fallback output starts from the recent average.
        If m_TempActualValue > MaxSensorValue Then
            m_SensorState = SellatorBase.eSensorState.seSensorBreak
            m_isReverseConnectPending = False
            If m_RateLevelError = 0 Then
                m_RateLevelError = RateLevelErrorAverage
            End If
        ElseIf m_TempActualValue < -1 Then
            ' Below -1 the sensor counts as reverse connected, and this state is latched. Later
            ' normal readings keep reporting it until a sensor-break reading clears the latch.
            m_SensorState = SellatorBase.eSensorState.seReverseConnect
            m_isReverseConnectPending = False
            m_isReverseConnectPending = True
        Else
            If Not m_isReverseConnectPending Then
                m_SensorState = SellatorBase.eSensorState.seNoError
            Else
                m_SensorState = SellatorBase.eSensorState.seReverseConnect
            End If
        End If
        CreateLongTermEntry()
    End Sub

    Public ReadOnly Property CANTempSetPointEffectiv() As Double
        Get
            ' Monitoring zones always send 0, and that 0 becomes the comparison value for
            ' CANBusTempSetPointEffectivChanged.
            If ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                m_TempSetPointEffectiv_OldValue = 0
                Return 0
            Else
                Dim TempResult As Double = CalculateTempSetPointEffectiv()
                m_TempSetPointEffectiv_OldValue = TempResult
                Return TempResult
            End If

        End Get
    End Property

    Public ReadOnly Property CANRateLevelEffectiv() As Integer
        Get
            ' The value handed to the controller is remembered for CANBusRateLevelEffectivChanged.
            Dim TempResult As Integer = CalculateRateLevelEffectiv()
            m_RateLevelEffectiv_OldValue = TempResult
            Return TempResult
        End Get
    End Property

    Public Sub CANUpdateCurrentActualValue(ByVal Value As Double)
        m_CurrentActualValue = Value
        If m_CurrentActualValue < 0.05 Then m_CurrentActualValue = 0
    End Sub

    'Die maximale und Mainmum glättung vorhanden sein
    Friend ReadOnly Property MinTemp() As Double
        Get
            ' -1 at group level means no override, so the tool's limit applies.
            If hasGroup AndAlso Not Group.MinTemp = -1 Then
                Return Group.MinTemp
            End If
            Return Parent.MinTemp 'Temp und Zonen sind celsius
        End Get
    End Property

    Friend ReadOnly Property MaxTemp() As Double
        Get
            If hasGroup AndAlso Not Group.MaxTemp = -1 Then
                Return Group.MaxTemp
            End If
            Return Parent.MaxTemp 'Temp und Zonen sind celsius
        End Get
    End Property

    Public ReadOnly Property MinTempDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(MinTemp)
        End Get
    End Property

    Public ReadOnly Property MaxTempDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(MaxTemp)
        End Get
    End Property

#End Region

#Region "CANBus Settings by Software mechanismus"
    ''' <summary>
    ''' Ring index of the newest history entry. Entries are written at decreasing indexes, wrapping
    ''' from 0 to 3599.
    ''' </summary>
    Dim m_WritePointer As Integer = 1

    ''' <summary>
    ''' Three parallel 3600-slot rings for actual temperature, rate level and setpoint, all indexed
    ''' together.
    ''' </summary>
    Dim m_TempValues() As Double
    Dim m_RateLevelValues() As Double
    Dim m_TempSetPointValues() As Double

    Dim m_PictureLocations(9) As ZonePictureLocation

#Region "Long Term Storage Values"

    Friend Function CalculateLongTermStorageIndex(ByVal SecondIdx As Integer) As Integer
        ' Adding SecondIdx to the write pointer walks back to older entries, because writes move
        ' downward. Pointer 3598 with SecondIdx 5 gives 3603, which wraps to 3. Only one wrap is
        ' applied, so SecondIdx must stay below 3600.
        Dim i As Integer = m_WritePointer + SecondIdx
        ' Korrektur Index Zu hoch
        If i > 3599 Then i = i - 3600
        Return i
    End Function

    ''' <summary>
    ''' Returns copies of the three rings ordered newest first. With pointer 100, slots 100 to 3599
    ''' land at 0 to 3499 and slots 0 to 99 at 3500 to 3599. The ByRef arrays are replaced by new
    ''' 3600-element arrays.
    ''' </summary>
    Public Sub GetAllValues(ByRef TempSetPointArray() As Double, ByRef TempActualPointArray() As Double, ByRef RateLevelArray() As Double)
        ReDim TempSetPointArray(3600 - 1)
        ReDim TempActualPointArray(3600 - 1)
        ReDim RateLevelArray(3600 - 1)

        Array.Copy(m_TempSetPointValues, m_WritePointer, TempSetPointArray, 0, 3600 - m_WritePointer)
        Array.Copy(m_TempSetPointValues, 0, TempSetPointArray, 3600 - m_WritePointer, m_WritePointer)
        Array.Copy(m_TempValues, m_WritePointer, TempActualPointArray, 0, 3600 - m_WritePointer)
        Array.Copy(m_TempValues, 0, TempActualPointArray, 3600 - m_WritePointer, m_WritePointer)
        Array.Copy(m_RateLevelValues, m_WritePointer, RateLevelArray, 0, 3600 - m_WritePointer)
        Array.Copy(m_RateLevelValues, 0, RateLevelArray, 3600 - m_WritePointer, m_WritePointer)
    End Sub
#End Region


    ''' <summary>
    ''' Allocates the rings, prefills them from clsMain.NANDoubleArray and resets the pointer to 0,
    ''' so the first entry lands in slot 3599.
    ''' </summary>
    Friend Sub CreateLongTermStorage()
        ReDim m_TempValues(3600 - 1)
        ReDim m_RateLevelValues(3600 - 1)
        ReDim m_TempSetPointValues(3600 - 1)
        '' Standart Werte eingeben
        Array.Copy(clsMain.NANDoubleArray, 0, m_TempValues, 0, clsMain.NANDoubleArray.Length)
        Array.Copy(clsMain.NANDoubleArray, 0, m_RateLevelValues, 0, clsMain.NANDoubleArray.Length)
        Array.Copy(clsMain.NANDoubleArray, 0, m_TempSetPointValues, 0, clsMain.NANDoubleArray.Length)
        m_WritePointer = 0
    End Sub

    ''' <summary>
    ''' Moves the pointer down one slot, wrapping to 3599, and writes the current values there. With
    ''' a faulty sensor the temperature is stored as NaN, which RateLevelErrorAverage rejects.
    ''' Exceptions are swallowed.
    ''' </summary>
    Friend Sub CreateLongTermEntry()

        Try
            m_WritePointer -= 1
            If m_WritePointer < 0 Then m_WritePointer = 3600 - 1
            If m_SensorState = SellatorBase.eSensorState.seNoError Then
                m_TempValues(m_WritePointer) = m_TempActualValue
            Else
                m_TempValues(m_WritePointer) = Double.NaN
            End If
            m_RateLevelValues(m_WritePointer) = RateLevelActual
            m_TempSetPointValues(m_WritePointer) = TempSetPoint(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the zone as one Zone element whose attribute names the XML constructor reads back
    ''' case-insensitively. The picture string joins 'PicNo,Width,Height' entries with ';', and
    ''' building it clears each picture's change flag. Upper and lower levels are written raw, so
    ''' the -1 inherit marker survives a reload. Reading Diagnostic.Status here may evaluate the
    ''' diagnosis state.
    ''' </summary>
    Friend Sub Save(ByVal XMLWriter As Xml.XmlTextWriter)
        m_ChangesMade = False
        Dim PictureLocationText As String
        Dim PicNo As Integer
        With XMLWriter
            .WriteStartElement("Zone")
            .WriteAttributeString("No", m_No.ToString)
            .WriteAttributeString("HWNo", m_HWNo.ToString)
            .WriteAttributeString("Name", m_Name)
            .WriteAttributeString("Group", m_GroupKey)
            .WriteAttributeString("Activ", m_Activ.ToString)
            .WriteAttributeString("AdaptionDone", m_PID.GetSpecificAdaDone(Device.eControllerType.v2).ToString)
            .WriteAttributeString("AdaptionDone_V1", m_PID.GetSpecificAdaDone(Device.eControllerType.v1).ToString)
            .WriteAttributeString("AdaptionRequest", m_hasAdaptionRequest.ToString)
            .WriteAttributeString("TempSetPoint", clsMain.DoubleToString(m_TempSetPoint))
            .WriteAttributeString("TempBoost", clsMain.DoubleToString(m_TempBoost))
            .WriteAttributeString("TempReduction", clsMain.DoubleToString(m_TempReduction))
            .WriteAttributeString("ParameterP", clsMain.DoubleToString(m_PID.GetSpecificP(Device.eControllerType.v2)))
            .WriteAttributeString("ParameterP_V1", clsMain.DoubleToString(m_PID.GetSpecificP(Device.eControllerType.v1)))
            .WriteAttributeString("ParameterI", clsMain.DoubleToString(m_PID.GetSpecificI(Device.eControllerType.v2)))
            .WriteAttributeString("ParameterI_V1", clsMain.DoubleToString(m_PID.GetSpecificI(Device.eControllerType.v1)))
            .WriteAttributeString("ParameterD", clsMain.DoubleToString(m_PID.GetSpecificD(Device.eControllerType.v2)))
            .WriteAttributeString("ParameterD_V1", clsMain.DoubleToString(m_PID.GetSpecificD(Device.eControllerType.v1)))
            .WriteAttributeString("ParallelZone", m_ParallelZone.ToString)
            .WriteAttributeString("ParallelZoneRateLevelDelta", m_ParallelZoneRateLevelDelta.ToString)
            .WriteAttributeString("AdjusterMode", m_AdjusterModeManual.ToString)
            .WriteAttributeString("RateLevel", clsMain.DoubleToString(m_RateLevelManual))
            .WriteAttributeString("TempOffset", clsMain.DoubleToString(m_TempOffSet))
            .WriteAttributeString("CurrentSetPoint", clsMain.DoubleToString(m_CurrentSetPoint))

            PictureLocationText = ""
            For PicNo = 1 To 10
                PictureLocationText = PictureLocationText & PicNo.ToString & "," & m_PictureLocations(PicNo - 1).WidthPercent.ToString & "," & m_PictureLocations(PicNo - 1).HeightPercent.ToString
                If PicNo <> 10 Then PictureLocationText &= ";"
                m_PictureLocations(PicNo - 1).ResetChangeMadeFlag()
            Next
            .WriteAttributeString("PictureLocation", PictureLocationText)

            .WriteAttributeString("DiagnosticStatus", CInt(Diagnostic.Status).ToString)
            ' The installed current is what gets stored as the diagnostic current.
            .WriteAttributeString("DiagnosticCurrent", clsMain.DoubleToString(m_CurrentInstalledValue))
            If Diagnostic.hasCorrespondZone Then
                .WriteAttributeString("DiagnosticCorrespondZone", Diagnostic.CorrespondZone.No.ToString)
            Else
                .WriteAttributeString("DiagnosticCorrespondZone", "0")
            End If
            .WriteAttributeString("DiagnosticIgnoreOverCurrent", CStr(IgnoreOverCurrent))
            .WriteAttributeString("ZoneType", CInt(ZoneTyp).ToString)
            .WriteAttributeString("TempMonitoringUpper", clsMain.DoubleToString(m_TempMonitoringUpper))
            .WriteAttributeString("TempMonitoringLower", clsMain.DoubleToString(m_TempMonitoringLower))
            .WriteAttributeString("MonitoringZoneAlarmAction", CInt(m_MonitoringZoneAlarmAction).ToString)
            .WriteAttributeString("TempUpperLevel", clsMain.DoubleToString(m_TempUpperLevel))
            .WriteAttributeString("TempLowerLevel", clsMain.DoubleToString(m_TempLowerLevel))
            .WriteEndElement()
        End With
        m_ChangesMade = False
    End Sub

    Public Function CompareTo(ByVal other As Zone) As Integer Implements IComparable(Of Zone).CompareTo
        ' Orders zones by actual current, ascending, and any zone sorts after Nothing.
        If other IsNot Nothing Then Return CurrentActualValue.CompareTo(other.CurrentActualValue)
        Return 1
    End Function

#End Region

#Region "Zone Group by Hardware"
    Public Sub CANUpdateIsPhaseError(ByVal checkZoneError As Boolean)
        m_isPhaseError = checkZoneError
    End Sub

    Public Sub CANUpdateIsKTYError(ByVal checkZoneError As Boolean)
        m_isKTYError = checkZoneError
    End Sub

    Public Sub CANUpdateIsPolError(ByVal checkZoneError As Boolean)
        m_isPolError = checkZoneError
    End Sub

    Public Sub CANUpdateIsCableBreak(ByVal checkZoneError As Boolean)
        m_isCableBreak = checkZoneError
    End Sub

    Private m_isPhaseError As Boolean
    Private m_isKTYError As Boolean
    Private m_isCableBreak As Boolean
    Private m_isPolError As Boolean


    Public ReadOnly Property isKTYError() As Boolean
        Get
            Return m_isKTYError
        End Get
    End Property
    Public ReadOnly Property isPolError() As Boolean
        Get
            Return m_isPolError
        End Get
    End Property
    Public ReadOnly Property isCableBreak() As Boolean
        Get
            Return m_isCableBreak
        End Get
    End Property

    Public ReadOnly Property isPhaseError() As Boolean
        Get
            Return m_isPhaseError
        End Get
    End Property

#End Region

#Region "Zone OPCUA on even heat up"

    Private m_OPCUAEvenHeatUp As Boolean
    ''' <summary>
    ''' Each WasSetOnce flag turns True on the first assignment of its property, and nothing in this
    ''' class clears it. So it tells whether the value was ever assigned at all.
    ''' </summary>
    Private m_OPCUAEvenHeatUpWasSetOnce As Boolean

    Public Property MaxAdaCurrent() As Double
        Get
            Return m_MaxAdaCurrent
        End Get
        Set(ByVal value As Double)
            m_MaxAdaCurrent = value
        End Set
    End Property
    Private m_OPCUAEvenHeatUpGroup As Integer
    Private m_OPCUAEvenHeatUpGroupWasSetOnce As Boolean

    Public ReadOnly Property OpcuaEvenHeatUpGroupWasSetOnce() As Boolean
        Get
            Return m_OPCUAEvenHeatUpGroupWasSetOnce
        End Get
    End Property

    Public Property OpcuaEvenHeatUpGroup() As Integer
        Get
            Return m_OPCUAEvenHeatUpGroup
        End Get
        Set(ByVal value As Integer)
            m_OPCUAEvenHeatUpGroup = value
            m_OPCUAEvenHeatUpGroupWasSetOnce = True
        End Set
    End Property

    Public ReadOnly Property OpcuaEvenHeatUpWasSetOnce() As Boolean
        Get
            Return m_OPCUAEvenHeatUpWasSetOnce
        End Get
    End Property

    Public Property OPCUAEvenHeatUp() As Boolean
        Get
            Return m_OPCUAEvenHeatUp
        End Get
        Set(ByVal value As Boolean)
            m_OPCUAEvenHeatUp = value
            m_OPCUAEvenHeatUpWasSetOnce = True
        End Set
    End Property

#End Region

#Region "Zone OPCUA Leakage"

    Private m_LeakAcknowledged As Boolean = False
    ''' <summary>
    ''' Rate-level points by which a zone may exceed its group's rate level before a leak counts,
    ''' when the group has IncreasedLeakLimit.
    ''' </summary>
    Private Const LeakAcknowledgedOffset As Integer = 5

#End Region

    ''' <summary>
    ''' Keeps separate P, I, D and adaption-done values for v1 and v2 controllers, both starting
    ''' from the defaults below. The unspecific properties use the type chosen at construction, with
    ''' v2_1 and v2_2 mapped onto the v2 set. The SetSpecific and GetSpecific methods index the
    ''' dictionary directly, so they only find the keys v1 and v2.
    ''' </summary>
    Public Class PID
        ''' <summary>
        ''' Start values for each controller type's set, used until loaded or adapted values replace
        ''' them.
        ''' </summary>
        Public Const defaultParam_v2_P As Double = 4
        Public Const defaultParam_v2_I As Double = 10
        Public Const defaultParam_v2_D As Double = 3
        Public Const defaultParam_v1_P As Double = 1.5
        Public Const defaultParam_v1_I As Double = 100
        Public Const defaultParam_v1_D As Double = 20

        Private m_ControllerType As Device.eControllerType
        Private m_PIDList As New Dictionary(Of Device.eControllerType, Intern_PID)

        Public Sub New(ByVal controllerType As Device.eControllerType)
            m_ControllerType = controllerType
            Dim APID As New Intern_PID
            APID.m_Parameter_P = defaultParam_v1_P
            APID.m_Parameter_I = defaultParam_v1_I
            APID.m_Parameter_D = defaultParam_v1_D
            APID.m_isAdaptionDone = False
            m_PIDList(Device.eControllerType.v1) = APID
            APID = New Intern_PID
            APID.m_Parameter_P = defaultParam_v2_P
            APID.m_Parameter_I = defaultParam_v2_I
            APID.m_Parameter_D = defaultParam_v2_D
            APID.m_isAdaptionDone = False
            m_PIDList(Device.eControllerType.v2) = APID
        End Sub

        ''' <summary>
        ''' Goes through GetPIDs, so v2_1 and v2_2 write into the v2 set.
        ''' </summary>
        Public Sub SetPIDs(ByVal Controller As Device.eControllerType, ByVal P As Double, ByVal I As Double, ByVal D As Double, ByVal AdaDone As Boolean)
            With GetPIDs(Controller)
                .m_Parameter_P = P
                .m_Parameter_I = I
                .m_Parameter_D = D
                .m_isAdaptionDone = AdaDone
            End With
        End Sub

        ''' <summary>
        ''' v2_1 and v2_2 share the v2 set. Any other type must already be a key, which only v1 and
        ''' v2 are.
        ''' </summary>
        Private Function GetPIDs(ByVal Controller As Device.eControllerType) As Intern_PID
            If Controller = Device.eControllerType.v2_1 Or Controller = Device.eControllerType.v2_2 Then
                Return m_PIDList(Device.eControllerType.v2)
            End If
            Return m_PIDList(Controller)
        End Function

        Public Property Parameter_P() As Double
            Get
                Return GetPIDs(m_ControllerType).m_Parameter_P
            End Get
            Set(ByVal value As Double)
                GetPIDs(m_ControllerType).m_Parameter_P = value
            End Set
        End Property

        Public Property Parameter_I() As Double
            Get
                Return GetPIDs(m_ControllerType).m_Parameter_I
            End Get
            Set(ByVal value As Double)
                GetPIDs(m_ControllerType).m_Parameter_I = value
            End Set
        End Property

        Public Property Parameter_D() As Double
            Get
                Return GetPIDs(m_ControllerType).m_Parameter_D
            End Get
            Set(ByVal value As Double)
                GetPIDs(m_ControllerType).m_Parameter_D = value
            End Set
        End Property

        Public Property IsAdaptionDone() As Boolean
            Get
                Return GetPIDs(m_ControllerType).m_isAdaptionDone
            End Get
            Set(ByVal value As Boolean)
                GetPIDs(m_ControllerType).m_isAdaptionDone = value
            End Set
        End Property

        ''' <summary>
        ''' Indexes the dictionary directly, so Controller must be v1 or v2, the only keys the
        ''' constructor creates.
        ''' </summary>
        Public Sub SetSpecificP(ByVal Controller As Device.eControllerType, ByVal P As Double)
            m_PIDList(Controller).m_Parameter_P = P
        End Sub

        Public Sub SetSpecificI(ByVal Controller As Device.eControllerType, ByVal I As Double)
            m_PIDList(Controller).m_Parameter_I = I
        End Sub

        Public Sub SetSpecificD(ByVal Controller As Device.eControllerType, ByVal D As Double)
            m_PIDList(Controller).m_Parameter_D = D
        End Sub

        Public Sub SetSpecificAdaDone(ByVal Controller As Device.eControllerType, ByVal AdaDone As Boolean)
            m_PIDList(Controller).m_isAdaptionDone = AdaDone
        End Sub

        Public Function GetSpecificP(ByVal Controller As Object) As Double
            Return m_PIDList(Controller).m_Parameter_P
        End Function

        Public Function GetSpecificI(ByVal Controller As Object) As Double
            Return m_PIDList(Controller).m_Parameter_I
        End Function

        Public Function GetSpecificD(ByVal Controller As Object) As Double
            Return m_PIDList(Controller).m_Parameter_D
        End Function

        Public Function GetSpecificAdaDone(ByVal Controller As Object) As Boolean
            Return m_PIDList(Controller).m_isAdaptionDone
        End Function

        Private Class Intern_PID
            Public m_Parameter_P As Double
            Public m_Parameter_I As Double
            Public m_Parameter_D As Double
            Public m_isAdaptionDone As Boolean
        End Class
    End Class

    ''' <summary>
    ''' Runs one zone through a fixed nine-step output sequence and evaluates its diagnosis status
    ''' from current and sensor readings. ActualStep is 1-based, with 0 meaning no step. Step n uses
    ''' m_DiagRateLevels(n-1) percent for m_DiagStepTimes(n-1) seconds; for example step 4 runs at
    ''' 75 % for 3 s, and all steps together take 57 s.
    ''' </summary>
    Public Class ZoneDiagnostic
#Region "Variables"
        Private m_Parent As Zone

        Private m_DiagStatus As SellatorBase.eZoneDiagStatus = SellatorBase.eZoneDiagStatus.zdeDiagNotDone
        Private m_ActualStep As Integer = 0
        Private m_ActualStepStartTime As Date
        ' Typ Bedingungen
        ' Zone an
        ' Prüfen ob Strang 1/0
        Private m_DiagRateLevels() As Double = {0, 50, 0, 75, 0, 100, 0, 50, 0}
        Private m_DiagStepTimes() As Double = {10, 3, 5, 3, 5, 5, 5, 20, 1}

        ''' <summary>
        ''' Zone recorded as corresponding to this one. Save writes its number, or 0 when none is
        ''' set.
        ''' </summary>
        Private m_CorrespondZone As Zone
#End Region

#Region "Constructor"
        Friend Sub New(ByVal Parent As Zone)
            m_Parent = Parent
        End Sub
#End Region


        Public ReadOnly Property hasCorrespondZone() As Boolean
            Get
                Return (m_CorrespondZone IsNot Nothing)
            End Get
        End Property
        Public Property CorrespondZone() As Zone
            Get
                Return m_CorrespondZone
            End Get
            Set(ByVal value As Zone)
                m_CorrespondZone = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the status to not-done and the step to 0. ResetStatus, by contrast, keeps the
        ''' step.
        ''' </summary>
        Public Sub ResetZoneState()
            m_DiagStatus = SellatorBase.eZoneDiagStatus.zdeDiagNotDone
            m_ActualStep = 0
        End Sub

#Region "Derived from ZoneDiagnosticBase"


        Public ReadOnly Property ActualStepStartTime() As Date
            Get
                Return m_ActualStepStartTime
            End Get
        End Property

        Public Property ActualStep() As Integer
            Get
                Return m_ActualStep
            End Get
            Set(ByVal value As Integer)
                ' Every assignment restarts the step clock that StatusText counts down from.
                m_ActualStep = value
                m_ActualStepStartTime = Now
            End Set
        End Property

        Public ReadOnly Property Information() As DiagInfomation
            Get
                ' Looks up the texts for RawStatus, which ignores IgnoreOverCurrent.
                Return clsMain.Base.Language.DiagInformations.GetDiagInfoByDiagErr(RawStatus)
            End Get
        End Property

        Public ReadOnly Property DiagStepsCount() As Integer
            Get
                Return m_DiagStepTimes.Length
            End Get
        End Property

        Public ReadOnly Property StepDuration() As Integer
            Get
                ' At step 0 the property returns the Integer default 0; StepRateLevel below
                ' behaves the same way.
                If m_ActualStep > 0 Then Return m_DiagStepTimes(m_ActualStep - 1)
            End Get
        End Property

        Public ReadOnly Property StepRateLevel() As Integer
            Get
                If m_ActualStep > 0 Then Return m_DiagRateLevels(m_ActualStep - 1)
            End Get
        End Property

        Public Sub ResetStatus()
            m_DiagStatus = SellatorBase.eZoneDiagStatus.zdeDiagNotDone
        End Sub

        ''' <summary>
        ''' Die Property status sucht solange nach der korrekten Auswertung solange keine manuelle auswertung eingetragen wurde
        ''' </summary>
        Public ReadOnly Property RawStatus() As SellatorBase.eZoneDiagStatus
            Get
                ' A stored status at or below zdePart1NoError in enum order is recomputed on every
                ' read. Anything above it is returned as stored.
                If m_DiagStatus <= SellatorBase.eZoneDiagStatus.zdePart1NoError Then
                    m_DiagStatus = CalculateZoneDiagState()
                Else
                    Return m_DiagStatus
                End If
                Return m_DiagStatus
            End Get
        End Property

        Public Property Status() As SellatorBase.eZoneDiagStatus
            Get
                ' Same recompute rule as RawStatus, but the over-current results zde11 and zde12
                ' become zdePart1NoError again when the zone ignores over-current. The setter only
                ' accepts values above zdePart1NoError, so it cannot reset the status; ResetStatus
                ' does that.
                If m_DiagStatus <= SellatorBase.eZoneDiagStatus.zdePart1NoError Then
                    m_DiagStatus = CalculateZoneDiagState()
                    If (m_DiagStatus = SellatorBase.eZoneDiagStatus.zde11 Or m_DiagStatus = SellatorBase.eZoneDiagStatus.zde12) And m_Parent.IgnoreOverCurrent Then
                        m_DiagStatus = SellatorBase.eZoneDiagStatus.zdePart1NoError
                    End If
                Else
                    Return m_DiagStatus
                End If
                Return m_DiagStatus
            End Get
            Set(ByVal Value As SellatorBase.eZoneDiagStatus)
                If Value > SellatorBase.eZoneDiagStatus.zdePart1NoError Then
                    m_DiagStatus = Value
                End If
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Evaluates the diagnosis status from the zone's current and sensor readings. It starts
        ''' from zdePart1NoError, which is also returned at once while the system diagnosis mode is
        ''' DiagnoseStarted. Active parallel zones skip the sensor-based checks.
        ''' </summary>
        Private Function CalculateZoneDiagState() As SellatorBase.eZoneDiagStatus
            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zdePart1NoError
            With m_Parent
                If clsMain.Base.SystemState.SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseStarted Then Return SellatorBase.eZoneDiagStatus.zdePart1NoError

                If .isActiv Then

                    ' Outside an ongoing diagnosis the diagnostic current decides. With no
                    ' current, a healthy regulation zone is zde1, a monitoring zone has no error,
                    ' reverse connect is zde2 and a sensor break is zde3.
                    If clsMain.Base.SystemState.SystemDiagMode <> SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                        ' Fehler 1-3 beim ADs betrieb kein Ampermeeter
                        If .DiagnosticCurrent = 0 Then
                            If .hasParallelZone = False Then

                                Select Case .SensorState
                                    Case SellatorBase.eSensorState.seNoError
                                        If .ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zdePart1NoError
                                        Else
                                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde1
                                        End If
                                    Case SellatorBase.eSensorState.seReverseConnect
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde2
                                    Case SellatorBase.eSensorState.seSensorBreak
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde3
                                End Select

                            End If
                        Else
                            ' Fehler 11 - 12 nicht schön aber Leider ist es im Software PC so das die Werte so oft umgelagert werden das die Diag Werte nur recht weit unten der methode in empfang genommen werden
                            ' Dies ist noch einmal zu berücksichtigen wenn an der methode was verändert wird.
                            If .DiagnosticCurrent > SellatorBase.FuseCurrent Then
                                ' Current above FuseCurrent is zde12 and above QuestionableCurrent
                                ' is zde11. Only smaller currents reach the sensor checks, where
                                ' reverse connect is zde5, a sensor break zde4 and a healthy
                                ' monitoring zone zde10.
                                CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde12
                            ElseIf .DiagnosticCurrent > SellatorBase.QuestionableCurrent Then
                                CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde11
                            Else
                                ' Fehler 4-5 beim Ads betrieb

                                If .hasParallelZone = False Then

                                    Select Case .SensorState
                                        Case SellatorBase.eSensorState.seReverseConnect
                                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde5
                                        Case SellatorBase.eSensorState.seSensorBreak
                                            'liegt ein fehlen durch sensor break oder false connect vor. 
                                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde4
                                        Case SellatorBase.eSensorState.seNoError
                                            If .ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde10
                                    End Select

                                End If
                            End If
                        End If
                    Else
                        ' Fehler 1 - 5 bei Active Zonen
                        If .CurrentActualValue = 0 Then
                            ' Fehler 1 - 3 beim Ads betrieb kein Ampermeeter
                            If .hasParallelZone = False Then
                                ' wenn der istmesswert current 0 ist wird geprüft ob fehler 1 2 3
                                Select Case .SensorState
                                    ' During an ongoing diagnosis the live current is used and no
                                    ' over-current check is made. A healthy regulation zone
                                    ' without current stays without error here.
                                    Case SellatorBase.eSensorState.seNoError
                                        If .ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then
                                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zdePart1NoError
                                        End If
                                    Case SellatorBase.eSensorState.seReverseConnect
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde2
                                    Case SellatorBase.eSensorState.seSensorBreak
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde3
                                End Select

                            End If
                        Else
                            ' Fehler 4-5 beim Ads betrieb bei aktiven Zonen
                            If Not .hasParallelZone Then
                                Select Case .SensorState
                                    Case SellatorBase.eSensorState.seReverseConnect
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde5
                                    Case SellatorBase.eSensorState.seSensorBreak
                                        'liegt ein fehlen durch sensor break oder false connect vor. 
                                        CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde4
                                    Case SellatorBase.eSensorState.seNoError
                                        If .ZoneTyp = SellatorBase.eZoneTyp.ztMonitoring Then CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde10
                                End Select

                            End If
                        End If

                    End If
                Else
                    ' Fehler 6-8 untersuchen, nicht aktive Zone
                    If .DiagnosticCurrent = 0 Then
                        ' For inactive zones, no current with a sensor that is not broken is zde7.
                        ' Current with a healthy sensor is zde9, and current with a faulty sensor
                        ' is zde8. No current with a broken sensor stays without error.
                        If Not .SensorState = SellatorBase.eSensorState.seSensorBreak Then
                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde7
                        End If
                    Else
                        If .SensorState = SellatorBase.eSensorState.seNoError Then
                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde9
                        Else
                            CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde8
                        End If
                    End If
                End If

                ' Diag mode aktiv und temp passt nicht
                'Zone Temp und current höher als setpoint > +-5%
                If CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zdePart1NoError Then
                    ' A zone still without error, with both currents non-zero and no ongoing
                    ' diagnosis, becomes zde6 when its installed current leaves the alarm band.
                    If Not .DiagnosticCurrent = 0 AndAlso Not .CurrentSetPoint = 0 Then
                        If clsMain.Base.SystemState.SystemDiagMode <> SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                            'Holt aus der Hardwareliste aktuell gewählten Toll obje3ct die gewählte Hardware und von dort dann den gewählten Current Warngswert
                            If isCurrentWarning() Then
                                CalculateZoneDiagState = SellatorBase.eZoneDiagStatus.zde6
                            End If
                        End If
                    End If
                End If

            End With
        End Function

        ''' <summary>
        ''' Band check on the installed current using the active tool's band, with no special case
        ''' for 100 %. Setpoint 10 A with band 20 accepts 8 to 12 A. Returns False when either
        ''' current is 0.
        ''' </summary>
        Public Function isCurrentWarning() As Boolean
            isCurrentWarning = False
            With m_Parent
                If Not .CurrentInstalledValue = 0 AndAlso Not .CurrentSetPoint = 0 Then
                    Dim Value As Double = .CurrentSetPoint / 100 * clsMain.Base.Tools.ActiveTool.HeatCurrentAlarmBand
                    If .CurrentInstalledValue < .CurrentSetPoint - Value Or .CurrentInstalledValue > .CurrentSetPoint + Value Then
                        Return True
                    End If
                End If
            End With
        End Function

#Region "Status Infos"

        Public ReadOnly Property StatusText() As String
            Get
                With clsMain.Base.SystemState
                    ' Es befindet sich die aktuelle Zone auf seinem Diagnoseplatz der im Array gespeichert ist
                    ' also läuft actuell eine Diagnose und der Zonezustand wird angezeigt 
                    If .SystemDiagMode = SellatorBase.eSystemDiagMode.DiagnoseInProccess Then
                        If .DiagZonesSortedByCurrent(.DiagZoneIdx).No = m_Parent.No Then
                            ' Seconds left in the running step. For example, when step 8 (20 s at
                            ' 50 %) started 7 s ago, the text reads 'Test (8,13s,50%) ...'.
                            Dim StepSecondsLeft As Integer = StepDuration - Math.Abs(DateDiff(DateInterval.Second, Now, ActualStepStartTime))
                            Dim FormatText As String = clsMain.Base.Language.GetText("StatusDiagRunning", "Test ({0}) ...")
                            Return String.Format(FormatText, String.Concat(m_ActualStep.ToString(), ",", StepSecondsLeft.ToString, "s,", StepRateLevel.ToString, "%"))
                        End If
                    End If

                    ' Outside a running test, only the two no-error statuses get their own text,
                    ' and every other status is shown as an error.
                    Select Case Status
                        Case SellatorBase.eZoneDiagStatus.zdePart1NoError
                            Return clsMain.Base.Language.GetText("StatusDiagStep1", "OK (Step 1)")
                        Case SellatorBase.eZoneDiagStatus.zdePart2NoError
                            Return clsMain.Base.Language.GetText("StatusDiagStep2", "OK (Step 2)")
                        Case Else
                            Return clsMain.Base.Language.GetText("StatusErrorDetails", "Fehler")
                    End Select
                End With
            End Get
        End Property

#End Region
    End Class

#Region "Dialogvariablen"
    ''' <summary>
    ''' Edit buffer for the zone dialog, holding values apart from the zone's own fields. The first
    ''' value assigned to Value and to ZoneName is also kept as the unchanged baseline, detected
    ''' through the sentinels Double.MaxValue and ':INIT:'.
    ''' </summary>
    Public Class ZoneDialogTemp

        Private m_Parent As Zone

        Private m_Value As Double
        Private m_UnChangedValue As Double = Double.MaxValue

        Private m_AdaptionRequestFlag As Boolean
        Private m_Activ As Boolean
        Private m_AdjusterMode As Boolean

        Private m_GroupKey As String
        Private m_ZoneName As String
        Private m_UnChangedZoneName As String = ":INIT:"

        Private m_isErrorRateLevelValue As Boolean

        Private m_ZoneType As SellatorBase.eZoneTyp = SellatorBase.eZoneTyp.ztRegulation
        Private m_TempMonitoringUpper As Double = 0
        Private m_TempMonitoringLower As Double = 0
        Private m_MonitoringZoneAlarmAction As SellatorBase.eMonitoringZoneAlarmAction

        Friend Sub New(ByVal Parent As Zone)
            m_Parent = Parent
        End Sub

        Public Property ZoneName() As String
            Get
                Return m_ZoneName
            End Get
            Set(ByVal value As String)
                m_ZoneName = value
                ' Only the first assignment sets the baseline; later ones leave it alone.
                If m_UnChangedZoneName = ":INIT:" Then m_UnChangedZoneName = value
            End Set
        End Property

        Public Property MonitoringZoneAlarmAction() As SellatorBase.eMonitoringZoneAlarmAction
            Get
                Return m_MonitoringZoneAlarmAction
            End Get
            Set(ByVal value As SellatorBase.eMonitoringZoneAlarmAction)
                m_MonitoringZoneAlarmAction = value
            End Set
        End Property
        Public Property Value() As Double
            Get
                Return m_Value
            End Get
            Set(ByVal Value As Double)
                m_Value = Value
                If m_UnChangedValue = Double.MaxValue Then m_UnChangedValue = Value
            End Set
        End Property
        Public Property TempMonitoringUpper() As Double
            Get
                Return m_TempMonitoringUpper
            End Get
            Set(ByVal value As Double)
                m_TempMonitoringUpper = value
            End Set
        End Property

        Public Property TempMonitoringLower() As Double
            Get
                Return m_TempMonitoringLower
            End Get
            Set(ByVal value As Double)
                m_TempMonitoringLower = value
            End Set
        End Property

        Public Property isErrorRateLevelValue() As Boolean
            Get
                Return m_isErrorRateLevelValue
            End Get
            Set(ByVal value As Boolean)
                m_isErrorRateLevelValue = value
            End Set
        End Property


        Public ReadOnly Property hasParallelZone() As Boolean
            Get
                ' Value is compared with the owning zone's number, so here it is read as a
                ' parallel-zone number, and equality means none.
                Return (m_Parent.No <> Value)
            End Get
        End Property

        Public ReadOnly Property UnChangedValue() As Double
            Get
                Return m_UnChangedValue
            End Get
        End Property
        Public ReadOnly Property UnChangedZoneName() As String
            Get
                Return m_UnChangedZoneName
            End Get
        End Property

        Public Property GroupKey() As String
            Get
                Return m_GroupKey
            End Get
            Set(ByVal Value As String)
                m_GroupKey = Value
            End Set
        End Property

        Public Property AdjusterMode() As Boolean
            Get
                Return m_AdjusterMode
            End Get
            Set(ByVal Value As Boolean)
                m_AdjusterMode = Value
            End Set
        End Property

        ' Diese Flagge wird durch eine fehlermeldung vom 16661 MC gesetzt
        ' diese flagge bedeuted das die zone eine Adaptions anfrage stellt
        ' wird dieser ADA wünsch akzpetiert dann wird diese flagge durch das starten der ADa ausgelöst
        Public Property AdaptionRequestFlag() As Boolean
            Get
                ' Monitoring zones never show an adaption request in the dialog.
                If m_ZoneType = SellatorBase.eZoneTyp.ztMonitoring Then Return False
                Return m_AdaptionRequestFlag
            End Get
            Set(ByVal Value As Boolean)
                m_AdaptionRequestFlag = Value
            End Set
        End Property


        Public Property Activ() As Boolean
            Get
                Return m_Activ
            End Get
            Set(ByVal Value As Boolean)
                m_Activ = Value
            End Set
        End Property

        Public Property ZoneType() As SellatorBase.eZoneTyp
            Get
                Return m_ZoneType
            End Get
            Set(ByVal Value As SellatorBase.eZoneTyp)
                m_ZoneType = Value
            End Set
        End Property

    End Class

#End Region


    ''' <summary>
    ''' Position of the zone marker on one of ten pictures, as width and height percentages, with
    ''' 0/0 meaning not placed. The constructor leaves the change flag cleared, while both setters
    ''' and SetisLocated raise it and Save clears it.
    ''' </summary>
    Public Class ZonePictureLocation
        Sub New(ByVal PicNo As Integer, ByVal WidthPercent As Integer, ByVal HeightPercent As Integer)
            m_PicNo = PicNo
            m_WidthPercent = WidthPercent
            m_HeightPercent = HeightPercent
            m_ChangesMade = False
        End Sub


        ReadOnly Property PicNo() As Integer
            Get
                Return m_PicNo
            End Get
        End Property

        Private m_PicNo As Integer
        Private m_WidthPercent As Integer
        Dim m_HeightPercent As Integer
        Private m_ChangesMade As Boolean

        Property WidthPercent() As Integer
            Get
                Return m_WidthPercent
            End Get
            Set(ByVal value As Integer)
                m_WidthPercent = value
                m_ChangesMade = True
            End Set
        End Property

        Property HeightPercent() As Integer
            Get
                Return m_HeightPercent
            End Get
            Set(ByVal value As Integer)
                m_HeightPercent = value
                m_ChangesMade = True
            End Set
        End Property

        ReadOnly Property islocated() As Boolean
            Get
                ' Counts as placed as soon as either percentage is non-zero.
                If m_HeightPercent = 0 And m_WidthPercent = 0 Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Sub SetisLocated(ByVal islocated As Boolean, Optional ByVal NewLocationPercent As Integer = 50)
            ' Placing puts the marker at NewLocationPercent on both axes, 50/50 by default, and
            ' removing sets it back to 0/0.
            If islocated Then
                m_HeightPercent = NewLocationPercent
                m_WidthPercent = NewLocationPercent
            Else
                m_HeightPercent = 0
                m_WidthPercent = 0
            End If
            m_ChangesMade = True
        End Sub
        Public ReadOnly Property ChangesMade() As Boolean
            Get
                Return m_ChangesMade
            End Get
        End Property

        Public Sub ResetChangeMadeFlag()
            m_ChangesMade = False
        End Sub

    End Class

End Class

' This class inherits IComparable
' so that we can sort the array
