''' <summary>
''' Holds the runtime state of one numbered zone of a DeviceController: measured temperature,
''' current, rate level, status word, sensor state, an error bitmask, and the operation,
''' sub-operation, calibration and adaption states. Code in the same assembly pushes readings in
''' through the Friend Update methods, and the read-only properties expose them. Setting
''' OperationMode resets the sub-operation mode to the first step of the chosen mode, and callers
''' move it on through SetSubOperationMode. DeviceZones stores zones both in list order and in an
''' array indexed by zone number, for direct lookup.
''' </summary>
Public Class DeviceZone
    Enum eSensorState
        SensorOK
        SensorReverse
        SensorBreak
    End Enum
    Enum eZoneError
        NoError
        TRIACFailed
        WatchDogFailed
        SensorBreak
        POL
        CableBreak
        PhaseError
        KTYError
    End Enum
    Enum eAdaptionResult
        NotDefined
        InProcess
        Success
        Failed
        Aborted
    End Enum
    Enum eOperationMode
        Off
        Manual
        AutomaticPID
        Adaption
    End Enum
    Enum eSubOperationMode
        NotDefined = -1
        PrepareAdaption
        PrepareAdaptionStep2
        Adaption
        PrepareAutomatic
        Automatic
        PrepareManual
        Manual
    End Enum
    Enum eCalibrationMode
        Undefined = -1
        Requested
        Started
        OffsetRequested
        OffsetRead
        Finished
    End Enum
    Private m_No As Integer
    Private m_Parent As DeviceController
    Private m_LastAdaptionResult As eAdaptionResult = eAdaptionResult.NotDefined
    Private m_OperationMode As eOperationMode = eOperationMode.Off
    Private m_SubOperationMode As eSubOperationMode = eSubOperationMode.NotDefined
    Private m_CalibrationMode As eCalibrationMode = eCalibrationMode.Undefined

    Private m_RuntimeTemp As Double
    Private m_RuntimeRatelevel As Integer
    Private m_RuntimeCurrent As Double
    Private m_RuntimeStatusWord2 As Integer
    Private m_SensorState As eSensorState
    ''' <summary>
    ''' Holds a bitmask rather than a single member: each eZoneError ordinal is a bit index, so
    ''' several errors can be set at once.
    ''' </summary>
    Private m_ZoneError As eZoneError
    ''' <summary>
    ''' The constructor replaces this instance and fills it with one value per value type;
    ''' CreateDriverValue appends further keyed values.
    ''' </summary>
    Private m_Values As New CANBusValues
    Public Property IsEnabled() As Boolean
        Get
            Return m_isEnabled
        End Get
        Set(ByVal value As Boolean)
            m_isEnabled = value
        End Set
    End Property

    Private m_isEnabled As Boolean = False
    ''' <summary>
    ''' Clears bit number Bit; for Bit = 3 the mask is Not 8, so 13 (1101b) becomes 5 (0101b).
    ''' </summary>
    Private Function ClearBit(ByVal Value As Integer, ByVal Bit As Integer) As Integer
        Return Value And Not CInt(2 ^ Bit)
    End Function
    ''' <summary>
    ''' For Value 5 and Bit 2 the test is 5 And 4 = 4, so True.
    ''' </summary>
    Private Function CheckBit(ByVal Value As Integer, ByVal Bit As Integer) As Boolean
        Return (Value And CInt(2 ^ Bit)) > 0
    End Function
    ''' <summary>
    ''' For Value 1 and Bit 3 the result is 1 Or 8 = 9.
    ''' </summary>
    Public Function SetBit(ByVal Value As Integer, ByVal Bit As Integer) As Integer
        Return (Value Or CInt(2 ^ Bit))
    End Function

    Friend Sub New(ByVal No As Integer, ByVal Parent As DeviceController)
        m_No = No
        m_Parent = Parent
        m_Values = New CANBusValues

        ' Adds one value per index from zero up to the count from
        ' clsMain.GetItemCountForValueTypeEnum, casting each index to CANBusValue.eValueType.
        For i = 0 To clsMain.GetItemCountForValueTypeEnum - 1
            m_Values.AddValue(New CANBusValue(CType(i, CANBusValue.eValueType), No))
        Next
    End Sub
    ''' <summary>
    ''' Keys are upper-cased, so keys differing only in case give the same name; the new value is
    ''' returned so the caller can keep using it.
    ''' </summary>
    Friend Function CreateDriverValue(ByVal ValueKey As String) As CANBusValue
        Dim Value As New CANBusValue(ValueKey.ToUpper, m_No)
        m_Values.AddValue(Value)
        Return Value
    End Function

    Friend Sub SetSubOperationMode(ByVal NewSubOperationMode As eSubOperationMode)
        m_SubOperationMode = NewSubOperationMode
    End Sub
    Friend Sub UpdateZoneRuntimeValueStatusWort2(ByVal Status As Integer)
        m_RuntimeStatusWord2 = Status
    End Sub
    ''' <summary>
    ''' The first temperature update after construction is ignored, so TempActual stays 0 until a
    ''' second reading arrives.
    ''' </summary>
    Private m_DiscardOnce As Boolean = True
    Friend Sub UpdateRuntimeValueTemeratur(ByVal Temp As Double)
        If (m_DiscardOnce) Then
            m_DiscardOnce = False
            Return
        End If
        m_RuntimeTemp = Temp
    End Sub
    Friend Sub UpdateRuntimeValueCurrent(ByVal Current As Double)
        m_RuntimeCurrent = Current
    End Sub

    Friend Sub UpdateRuntimeValueRateLevel(ByVal Ratelevel As Integer)
        m_RuntimeRatelevel = Ratelevel
    End Sub
    Friend Sub UpdateRuntimeValueSensorState(ByVal SensorState As eSensorState)
        m_SensorState = SensorState
    End Sub
    ''' <summary>
    ''' For SensorBreak (ordinal 3) the bit value is 8; other error bits are left unchanged.
    ''' </summary>
    Friend Sub UpdateSetZoneError(ByVal ZoneError As eZoneError, ByVal isError As Boolean)
        If (isError) Then
            m_ZoneError = SetBit(m_ZoneError, ZoneError)
        Else
            m_ZoneError = ClearBit(m_ZoneError, ZoneError)
        End If
    End Sub
    Friend Sub UpdateRuntimeValueLastAdaptionResult(ByVal Result As eAdaptionResult)
        m_LastAdaptionResult = Result
    End Sub

    Public ReadOnly Property Values() As CANBusValues
        Get
            Return m_Values
        End Get
    End Property

    Public ReadOnly Property RuntimeStatusWord2() As Integer
        Get
            Return m_RuntimeStatusWord2
        End Get
    End Property

    Public ReadOnly Property TempActual() As Double
        Get
            Return m_RuntimeTemp
        End Get
    End Property
    Public ReadOnly Property RatelevelActual() As Integer
        Get
            Return m_RuntimeRatelevel
        End Get
    End Property
    Public ReadOnly Property CurrentActual() As Double
        Get
            Return m_RuntimeCurrent
        End Get
    End Property
    Public ReadOnly Property SensorState() As eSensorState
        Get
            Return m_SensorState
        End Get
    End Property
    Public Function CheckZoneError(ByVal ZoneError As eZoneError) As Boolean
        Return CheckBit(m_ZoneError, ZoneError)
    End Function
    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property
    Public ReadOnly Property Parent() As DeviceController
        Get
            Return m_Parent
        End Get
    End Property
    Public ReadOnly Property LastAdaptionResult() As eAdaptionResult
        Get
            Return m_LastAdaptionResult
        End Get
    End Property
    Public ReadOnly Property SubOperationMode() As eSubOperationMode
        Get
            Return m_SubOperationMode
        End Get
    End Property
    Public ReadOnly Property CalibrationMode() As eCalibrationMode
        Get
            Return m_CalibrationMode
        End Get
    End Property
    Public Sub SetNewCalibrationMode(ByVal Mode As eCalibrationMode)
        m_CalibrationMode = Mode
    End Sub
    Public Sub StartCalibration()
        m_CalibrationMode = eCalibrationMode.Requested
    End Sub
    ''' <summary>
    ''' Writing the mode restarts its step sequence, even when the same mode is written again:
    ''' Adaption also marks the last adaption result InProcess, and Off sets the sub-operation mode
    ''' to NotDefined.
    ''' </summary>
    Public Property OperationMode() As eOperationMode
        Get
            Return m_OperationMode
        End Get
        Set(ByVal value As eOperationMode)
            m_OperationMode = value
            If m_OperationMode = eOperationMode.Adaption Then
                m_LastAdaptionResult = eAdaptionResult.InProcess
            End If
            Select Case m_OperationMode
                Case eOperationMode.Off
                    m_SubOperationMode = eSubOperationMode.NotDefined
                Case eOperationMode.Adaption
                    m_SubOperationMode = eSubOperationMode.PrepareAdaption
                Case eOperationMode.Manual
                    m_SubOperationMode = eSubOperationMode.PrepareManual
                Case eOperationMode.AutomaticPID
                    m_SubOperationMode = eSubOperationMode.PrepareAutomatic
                Case Else
                    'Must not appear
            End Select
        End Set
    End Property
End Class
Public Class DeviceZones
    Inherits Generic.List(Of DeviceZone)

    Private m_Zones() As DeviceZone
    Sub New()
        'nothing to do - The Framework calls the mother class
    End Sub
    ''' <summary>
    ''' Zone numbers must be at least 1, since the zone goes to index No - 1; a later zone with the
    ''' same number replaces the earlier one in the array, while the list keeps both.
    ''' </summary>
    Friend Overloads Sub Add(ByVal Item As DeviceZone)
        MyBase.Add(Item)
        ' Adding zone 3 first gives length 3 with slots 0 and 1 empty; adding zone 5 then resizes
        ' to length 5 and keeps existing entries.
        If m_Zones Is Nothing Then
            ReDim m_Zones(Item.No - 1)
        ElseIf (m_Zones.Length < Item.No) Then
            ReDim Preserve m_Zones(Item.No - 1)
        End If
        m_Zones(Item.No - 1) = Item
    End Sub
    Public Function GetZoneByNo(ByVal No As Integer) As DeviceZone
        ' Returns Nothing before any zone is added, for numbers outside 1 to the highest added
        ' number, and for gaps never filled.
        If m_Zones Is Nothing OrElse No < 1 OrElse No > m_Zones.Length Then
            Return Nothing
        Else
            Return m_Zones(No - 1)
        End If
    End Function
End Class
