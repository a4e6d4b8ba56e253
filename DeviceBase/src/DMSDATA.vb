' Holds a fixed pool of 32 DMSChannel objects with shared display settings, and keeps a rolling
' per-cycle log of which channels produced a bad curve. Channels and DialogChannels hand out
' copies of the first ChannelCount or DialogChannelCount entries, while AllChannels returns the
' pool array itself. MoveToHistory closes a cycle: every channel archives its current curve, and a
' new empty BitArray is appended to the log. NewBadCurve then marks that newest entry by channel
' number. AlarmConditionGoodBad counts the marks across the whole log against a percentage
' threshold, and switching ZonesOn wipes the log.
Imports System.Xml

Public Class DMSData
 Const m_MaxChannels As Integer = 32
 Const InitialVisibleChannels As Integer = 4
 Public Event ChannelCountChanged()
 Public Event ChangedValues(Reset As Boolean)
 Public Event GoodBadChanged()
 Public Event ResetCurrentCurve()

 Public Const MaximumHistoryData As Integer = 2

 Public Const ValuesPerSecond As Integer = 50
 Private m_MyLock As New Object
 ''' <summary>
 ''' The constructor re-dimensions this to m_MaxChannels slots, indexed 0 to 31; channel numbers are
 ''' the index plus one.
 ''' </summary>
 Private m_Channels(m_MaxChannels) As DMSChannel
 Private m_ChannelCount As Integer
 Private m_DialogChannelCount As Integer
 Private m_CycleTime As Integer = 10
 Private m_MaxPressure As Integer = 400
 Private m_GoodBadMaxTimingDifference As Integer = 5
 Private m_ChangesMade As Boolean = False
 Private m_ChannelAddCounter As Integer = 0
 Private m_DIs(1) As Boolean
 Private m_DOs(1) As Boolean
 Private m_AI() As Decimal
 Private m_ShowGrid As Boolean = True
 Private m_ShowCrosshair As Boolean = True
 Private m_DMSApplyBandToAll As Boolean = True
 Private m_InvertDMSAlarm As Boolean
 ''' <summary>
 ''' Each BitArray is one cycle, oldest first; bit index is channel number minus one.
 ''' </summary>
 Private m_GoodBadLog As New Queue(Of BitArray)
 Private m_MaximumBadCountPercentage As Integer = 5
 Private m_MaximumBadCountReferenceCount As Integer = 100
 Public Sub New()
  ReDim m_Channels(m_MaxChannels - 1)
  m_ChannelAddCounter = 0
  m_ChannelCount = 0
  m_DialogChannelCount = 0
  m_CycleTime = 10
  m_ChangesMade = False
  m_MaxPressure = 400
  For i As Integer = LBound(m_Channels) To UBound(m_Channels)
   m_Channels(i) = New DMSChannel(i + 1, Me)
   ' Only the first four channels start visible, in the main, primary and secondary settings
   ' alike.
   If i < InitialVisibleChannels Then
    m_Channels(i).Settings.GlobalVisible = True
    m_Channels(i).PrimaryDialogSettings.GlobalVisible = True
    m_Channels(i).SecondaryDialogSettings.GlobalVisible = True
   End If

  Next
  ' Seeds the log with one empty cycle so NewBadCurve's Last() has an entry before the first
  ' MoveToHistory.
  m_GoodBadLog.Enqueue(New BitArray(m_MaxChannels))
 End Sub
 Public Property MaximumBadCountReferenceCount() As Integer
  Get
   Return m_MaximumBadCountReferenceCount
  End Get
  Set(ByVal value As Integer)
   m_MaximumBadCountReferenceCount = value
  End Set
 End Property
 Public Property MaximumBadCountPercentage() As Integer
  Get
   Return m_MaximumBadCountPercentage
  End Get
  Set(ByVal value As Integer)
   m_MaximumBadCountPercentage = value
  End Set
 End Property
 Private m_BadCurve As Boolean
 Public ReadOnly Property BadCurve() As Boolean
  Get
   Return m_BadCurve
  End Get
 End Property
 Public Property GoodBadMaxTimingDifference() As Integer
  Get
   Return m_GoodBadMaxTimingDifference
  End Get
  Set(ByVal value As Integer)

   m_GoodBadMaxTimingDifference = value
   ' Bounds depend on this timing difference, so they are recomputed for all 32 channels, not just
   ' the active ones.
   For Each channel In AllChannels
    channel.CalculateBounds()
   Next
  End Set
 End Property

 Public Property DIs() As Boolean()
  Get
   Return m_DIs
  End Get
  Set(ByVal value As Boolean())
   m_DIs = value
  End Set
 End Property

 Public Property DOs() As Boolean()
  Get
   Return m_DOs
  End Get
  Set(ByVal value As Boolean())
   m_DOs = value
  End Set
 End Property

 Public Property ChannelCount() As Integer
  Get
   Return m_ChannelCount
  End Get
  Set(ByVal value As Integer)
   m_ChannelCount = value
   ' Every slot from the new count up to 31 gets a fresh DMSChannel, discarding its settings;
   ' lower slots are kept. Setting 3 recreates indexes 3 to 31 (channels 4 to 32).
   For n = m_ChannelCount To m_MaxChannels - 1
    m_Channels(n) = New DMSChannel(n + 1, Me)
   Next
   RaiseEvent ChannelCountChanged()
  End Set
 End Property

 Public Property DialogChannelCount() As Integer
  Get
   Return m_DialogChannelCount
  End Get
  Set(ByVal value As Integer)
   m_DialogChannelCount = value
  End Set
 End Property
 Public Sub ApplySecondaryToPrimaryDialogDisplaySettings()
  SyncLock m_MyLock
   For Each channel In m_Channels
    channel.ApplySecondaryToPrimaryDialogDisplaySettings()
   Next
  End SyncLock
 End Sub
 ''' <summary>
 ''' Bounds are derived from the settings, so they are recalculated right after the primary settings
 ''' are copied into the main ones.
 ''' </summary>
 Public Sub ApplyPrimaryToMainDialogDisplaySettings()
  SyncLock m_MyLock
   For Each channel In m_Channels
    channel.ApplyPrimaryToMainDialogDisplaySettings()
    channel.CalculateBounds()

   Next
  End SyncLock

 End Sub

 Public Sub ResetPrimaryDialogSettings()
  SyncLock m_MyLock
   For Each channel In m_Channels
    channel.ResetPrimaryDialogSettings()
   Next
  End SyncLock
 End Sub
 Public Sub ResetSecondaryDialogSettings()
  SyncLock m_MyLock
   For Each channel In m_Channels
    channel.ResetSecondaryDialogSettings()
   Next
  End SyncLock
 End Sub
 Public Property MaxPressure() As Integer
  Get
   Return m_MaxPressure
  End Get
  Set(ByVal value As Integer)
   m_MaxPressure = value
  End Set
 End Property
 Public Property CycleTime() As Integer
  Get
   Return m_CycleTime
  End Get
  Set(ByVal value As Integer)
   m_CycleTime = value
  End Set
 End Property

 Public Sub HandleToolChange()
  For Each channel In m_Channels
   channel.CalculateBounds()
  Next
 End Sub

 Public ReadOnly Property DialogChannels() As DMSChannel()
  Get
   SyncLock m_MyLock
    ' Take(...).ToArray builds a new array, so callers can't resize or reorder the pool, though
    ' the channel objects are shared.
    Return m_Channels.Take(m_DialogChannelCount).ToArray
   End SyncLock
  End Get
 End Property
 Public ReadOnly Property Channels() As DMSChannel()
  Get
   SyncLock m_MyLock
    Return m_Channels.Take(m_ChannelCount).ToArray
   End SyncLock
  End Get
 End Property

 Public ReadOnly Property AllChannels() As DMSChannel()
  Get
   SyncLock m_MyLock
    ' Returns the internal array itself; the lock only covers reading the reference, not later use
    ' of it.
    Return m_Channels
   End SyncLock
  End Get
 End Property
 Public Property ChangesMade() As Boolean
  Get
   ' Reports changes if any active channel has changes or the local flag is set; channels beyond
   ' ChannelCount are ignored, and setting False doesn't clear the channels' own flags.
   For Each channel In Channels
    If channel.ChangesMade Then
     Return True
    End If
   Next
   Return m_ChangesMade
  End Get
  Set(ByVal value As Boolean)
   m_ChangesMade = value

  End Set
 End Property
 Public ReadOnly Property MaxEntries() As Integer
  Get

   ' With the default CycleTime of 10 this gives 10 × 50 = 500 entries.
   Return CycleTime * ValuesPerSecond
  End Get
 End Property

 Public Property ShowGrid() As Boolean
  Get
   Return m_ShowGrid
  End Get
  Set(ByVal value As Boolean)
   m_ShowGrid = value
  End Set
 End Property


 Public Property ShowCrosshair() As Boolean
  Get
   Return m_ShowCrosshair
  End Get
  Set(ByVal value As Boolean)
   m_ShowCrosshair = value
  End Set
 End Property
 Public Property InvertAlarm() As Boolean
  Get
   Return m_InvertDMSAlarm
  End Get
  Set(ByVal Value As Boolean)
   m_InvertDMSAlarm = Value
  End Set
 End Property

 Public Sub AddChannel(ByVal Reader As XmlReader)
  With Reader
   ' A cloned current-culture format is used to parse the reference values; the other attributes
   ' go through CInt/CDec, which also use the current culture.
   Dim nfi As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo.Clone
   ' Channels are filled in call order by m_ChannelAddCounter, not by the NO attribute, and the
   ' counter is only reset in the constructor.
   Dim channel As DMSChannel = m_Channels(m_ChannelAddCounter)
   Dim values As New List(Of Decimal)
   m_ChannelAddCounter += 1
   For n = 0 To .AttributeCount - 1
    .MoveToNextAttribute()
    Select Case .Name.ToUpper
     Case "NO"
      If CInt(.Value) <> channel.No Then
      End If
     Case "SENSITIVITY"
      channel.Settings.Sensitivity = CDec(.Value)
     Case "REFZONE"
      channel.Settings.RefZoneNo = CInt(.Value)
     Case "REFERENCEVALUES"
      ' An empty attribute splits into one empty string, which the check below skips, leaving the
      ' channel's reference values untouched.
      Dim sValues() As String = .Value.Split(" "c)
      If sValues.Length > 0 Then
       If sValues(0) <> "" Then
        Dim nValues As IEnumerable(Of Decimal) = sValues.Select(Function(value As String) Convert.ToDecimal(value, nfi))
        values.AddRange(nValues)
        channel.SetReferenceValues(values, False)
       End If
      End If
     Case "LOWERBOUND"
      channel.Settings.GoodBadLowerMaxPressureDifference = CInt(.Value)
     Case "UPPERBOUND"
      channel.Settings.GoodBadUpperMaxPressureDifference = CInt(.Value)
    End Select
   Next

  End With
 End Sub


 Public Sub MoveToHistory()
  ' All 32 channels archive and restart their good/bad curve, active or not.
  For Each Channel In m_Channels
   Channel.MoveCurrentToHistoric()
   Channel.NewGoodBadCurve(False)
  Next
  SyncLock m_MyLock
   ' A new cycle is appended, then the oldest cycles are dropped until the count is at most
   ' MaximumBadCountReferenceCount; with 100, the 101st cycle pushes out the first.
   m_GoodBadLog.Enqueue(New BitArray(m_MaxChannels))
   Do While m_GoodBadLog.Count > MaximumBadCountReferenceCount
    m_GoodBadLog.Dequeue()

   Loop
  End SyncLock
  m_BadCurve = False
  ' Listeners are told to reset the current curve before the value and good/bad updates are
  ' raised.
  RaiseEvent ResetCurrentCurve()
  RaiseEvent ChangedValues(True)
  RaiseEvent GoodBadChanged()

 End Sub

 Public Function BadCurveDefined() As Boolean
  Return Channels.Any(Function(dmsChannel As DMSChannel) dmsChannel.GoodBadIsActive)
 End Function

 Public Sub NewBadCurve(ByVal no As Integer)
  m_BadCurve = True

  ' no is the 1-based channel number; only the current (newest) cycle is marked.
  m_GoodBadLog.Last()(no - 1) = True
  RaiseEvent GoodBadChanged()
 End Sub

 Public ReadOnly Property AlarmConditionGoodBad() As Boolean
  Get
   ' With zones off the alarm is never raised, whatever the log holds.
   If Not m_ZonesOn Then Return False
   Dim n As Integer
   SyncLock m_MyLock
    For Each element As BitArray In m_GoodBadLog
     For Each flagBad As Boolean In element
      If flagBad Then
       n += 1
      End If
     Next
    Next
    ' Marks are summed over all channels and cycles. With the defaults, 5 × 100 \ 100 = 5, so six
    ' bad marks raise the alarm; with 37% and 10, 370 \ 100 = 3.
    Return n > (m_MaximumBadCountPercentage * m_MaximumBadCountReferenceCount) \ 100
   End SyncLock

  End Get
 End Property
 Private m_ZonesOn As Boolean
 Public Sub ZonesOn(ByVal b As Boolean)
  ' The log is reset to a single empty cycle only when the state actually changes, so earlier
  ' marks don't carry across a toggle.
  If m_ZonesOn <> b Then
   SyncLock (m_MyLock)
    m_GoodBadLog.Clear()
    m_GoodBadLog.Enqueue(New BitArray(m_MaxChannels))
   End SyncLock
  End If
  m_ZonesOn = b
 End Sub
 Public Function RecentBadCurve(ByVal no As Integer) As Boolean
  SyncLock m_MyLock
   ' Looks at the last six cycles, including the current one; with only three cycles logged, n
   ' runs from -3 to 2 and the n >= 0 test skips the negative ones.
   For n As Integer = m_GoodBadLog.Count - 6 To m_GoodBadLog.Count - 1
    If (n >= 0) AndAlso (m_GoodBadLog(n)(no - 1)) Then
     Return True
    End If
   Next
   Return False
  End SyncLock
 End Function

End Class
