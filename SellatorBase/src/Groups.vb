''' <summary>
''' Holds the settings of one group of zones in a Tool, reads them from a Group XML element and
''' writes them back as one; Groups is the list of these and maps a Modbus TCP group number to a
''' key. A group owns no zones: Zones filters the parent's zones by GroupKey on every access, so the
''' rate-level border, the leak check and the average reading follow the parent's current list. The
''' RateLevelBorder, isLeakControlled, HeatupForwardLevel and RateLevel setters raise ChangesMade,
''' which reading from XML and Save clear. A dialog edits copies of three settings:
''' InitDialogTempValues fills them, the temp properties change them, and ConfirmDialogTempValues
''' writes them back.
''' </summary>
Public Class Group
  Private m_ChangesMade As Boolean = False
  Private m_Parent As Tool
  Private m_Key As String
  Private m_Name As String
  Private m_isLeakControlled As Boolean
  Private m_HeatupForwardLevel As Integer
  Private m_RateLevel As Integer
  Private m_isLeakControlledTemp As Boolean
  Private m_HeatupForwardLevelTemp As Integer
  Private m_RateLevelTemp As Integer
  Private m_MaxTemp As Double = -1
  Private m_MinTemp As Double = -1
  Private m_RateLevelBorder As Integer
  Private m_increasedLeakLimit As Boolean = False

  ''' <summary>
  ''' Used for a new group: the name starts equal to the key, the rate level is 50 and the border
  ''' comes from the parent, while MaxTemp and MinTemp keep their -1 default instead of the parent's
  ''' limits.
  ''' </summary>
  Friend Sub New(ByVal Parent As Tool, ByVal Key As String)
    m_Parent = Parent
    m_Key = Key
    m_Name = Key
    m_isLeakControlled = False
    m_RateLevel = 50
    m_RateLevelBorder = m_Parent.RateLevelBorder
  End Sub

  Friend Sub New(ByVal Parent As Tool, ByVal Reader As System.Xml.XmlReader)
    Dim i As Integer

    m_Parent = Parent
    m_Key = "@"
    m_Name = "@err"
    m_isLeakControlled = False
    m_HeatupForwardLevel = 0
    m_RateLevel = 50
    m_MaxTemp = Parent.MaxTemp
    m_MinTemp = Parent.MinTemp
    m_RateLevelBorder = m_Parent.RateLevelBorder

    With Reader
      For i = 0 To .AttributeCount
        .MoveToNextAttribute()
        Select Case .Name.ToUpper
          Case "KEY"
            m_Key = .Value
            ' Key "I" is stored as "J", matching ModbusTCPGroupIDToKey, which never yields "I".
            If m_Key = "I" Then m_Key = "J"
            m_Name = m_Key
          Case "NAME"
            m_Name = .Value
            If m_Name = "I" Then m_Name = "J"
          Case "LEAKCONTROLLED"
            m_isLeakControlled = (.Value.ToUpper = Boolean.TrueString.ToUpper)
          Case "HEATUPFORWARD"
            If .Value.ToUpper = Boolean.TrueString.ToUpper Then
              m_HeatupForwardLevel = 10
            End If
          Case "HEATUPFORWARDLEVEL"
            ' The parsed value is rounded by CInt with ties to even, so 12.5 gives 12 and 13.5
            ' gives 14.
            m_HeatupForwardLevel = CInt(clsMain.StringToDouble(.Value))
          Case "RATELEVEL"
            m_RateLevel = CInt(clsMain.StringToDouble(.Value))
          Case "MINTEMP"
            m_MinTemp = clsMain.StringToDouble(.Value)
          Case "MAXTEMP"
            m_MaxTemp = clsMain.StringToDouble(.Value)
          Case "RATELEVELBORDER"
            m_RateLevelBorder = CInt(.Value())
        End Select
      Next
    End With
    ' A group just read from XML counts as unchanged.
    m_ChangesMade = False
  End Sub

  ''' <summary>
  ''' Heat-up is always written as the numeric HeatupForwardLevel, never in the boolean
  ''' HEATUPFORWARD form the reader also accepts.
  ''' </summary>
  Friend Sub Save(ByVal XMLWriter As System.Xml.XmlTextWriter)
    With XMLWriter
      .WriteStartElement("Group")
      .WriteAttributeString("Key", m_Key)
      .WriteAttributeString("Name", m_Name)
      .WriteAttributeString("LeakControlled", m_isLeakControlled.ToString)
      .WriteAttributeString("HeatupForwardLevel", m_HeatupForwardLevel.ToString)
      .WriteAttributeString("RateLevel", clsMain.DoubleToString(m_RateLevel))
      .WriteAttributeString("MaxTemp", m_MaxTemp)
      .WriteAttributeString("MinTemp", m_MinTemp)
      .WriteAttributeString("RateLevelBorder", m_RateLevelBorder.ToString())
      .WriteEndElement()
    End With
    m_ChangesMade = False
  End Sub

  Public Property RateLevelBorder() As Integer
    Get
      Return m_RateLevelBorder
    End Get
    Set(ByVal value As Integer)
      m_RateLevelBorder = value

      ' Lowering the border clamps each zone of this group whose manual rate level is above it,
      ' e.g. border 80 turns a zone at 90 into 80 while one at 70 stays.
      For Each Z As Zone In Zones
        If Z.RateLevelManual > m_RateLevelBorder Then
          Z.RateLevelManual = m_RateLevelBorder
        End If
      Next
      m_ChangesMade = True
    End Set
  End Property

  Public ReadOnly Property Zones() As Zones
    Get
      Dim Z As Zones

      ' A fresh Zones is built on each call, so adding to or removing from the result leaves the
      ' parent's list as it is.
      Z = New Zones
      For Each ZO As Zone In m_Parent.Zones
        If ZO.GroupKey = m_Key Then
          Z.Add(ZO)
        End If
      Next
      Return Z
    End Get
  End Property

  Public ReadOnly Property LeckargeControlRateLevelAvg() As Double
    Get
      Dim d As Double
      d = 0
      For Each Z As Zone In Zones
        d += Z.LeckargeControlRateLevelAvg
      Next
      ' Averages the zones' own averages, e.g. 40 and 60 give 50; a zero sum, including a group
      ' without zones, returns 0 without dividing.
      If d <> 0 Then d = d / Zones.Count
      Return d
    End Get
  End Property

  Public ReadOnly Property LeakDetected() As Boolean
    Get
      Dim Q As Zone
      ' True as soon as any zone of the group reports a leak; a group without zones gives False.
      For Each Q In Zones()
        If Q.isLeakDetected = True Then
          Return True
        End If
      Next
      Return False
    End Get
  End Property

  Public ReadOnly Property Parent() As Tool
    Get
      Return m_Parent
    End Get
  End Property

  Public ReadOnly Property No() As Integer
    Get
      Dim s As String
      s = "ABCDEFGHIJK"
      ' "A" gives 1, "J" 10 and "K" 11, so Chr(64 + No) is the key again. A key not found gives 0.
      Return (s.IndexOf(m_Key) + 1)
    End Get
  End Property

  Public ReadOnly Property Key() As String
    Get
      Return m_Key
    End Get
  End Property

  Public ReadOnly Property Name() As String
    Get
      Return m_Name
    End Get
  End Property

  Public ReadOnly Property ChangesMade() As Boolean
    Get
      Return m_ChangesMade
    End Get
  End Property

  Public Property isLeakControlled() As Boolean
    Get
      Return m_isLeakControlled
    End Get
    Set(ByVal value As Boolean)
      m_isLeakControlled = value
      m_ChangesMade = True
    End Set
  End Property

  Public Property HeatupForwardLevel() As Integer
    Get
      Return m_HeatupForwardLevel
    End Get
    Set(ByVal value As Integer)
      m_HeatupForwardLevel = value
      m_ChangesMade = True
    End Set
  End Property

  Public ReadOnly Property isHeatupForwardLevelDefined() As Boolean
    Get
      ' Level 0 means heat-up forward is not set; the boolean XML form maps to level 10.
      Return (m_HeatupForwardLevel <> 0)
    End Get
  End Property

  Public Property RateLevel() As Integer
    Get
      Return m_RateLevel
    End Get
    Set(ByVal value As Integer)
      m_RateLevel = value
      m_ChangesMade = True
    End Set
  End Property

  ''' <summary>
  ''' Call before a dialog edits the temp properties; ChangesMade is raised here, and
  ''' ConfirmDialogTempValues later copies the edited values back directly into the fields, not
  ''' through the setters.
  ''' </summary>
  Public Sub InitDialogTempValues()
    m_isLeakControlledTemp = m_isLeakControlled
    m_RateLevelTemp = m_RateLevel
    m_HeatupForwardLevelTemp = m_HeatupForwardLevel
    m_ChangesMade = True
  End Sub

  Public Sub ConfirmDialogTempValues()
    m_isLeakControlled = m_isLeakControlledTemp
    m_RateLevel = m_RateLevelTemp
    m_HeatupForwardLevel = m_HeatupForwardLevelTemp
  End Sub

  Public Property isLeakControlledDialogTemp() As Boolean
    Get
      Return m_isLeakControlledTemp
    End Get
    Set(ByVal value As Boolean)
      m_isLeakControlledTemp = value
    End Set
  End Property

  Public Property HeatupForwardLevelTemp() As Integer
    Get
      Return m_HeatupForwardLevelTemp
    End Get
    Set(ByVal value As Integer)
      m_HeatupForwardLevelTemp = value
    End Set
  End Property

  Public Property RateLevelDialogTemp() As Integer
    Get
      Return m_RateLevelTemp
    End Get
    Set(ByVal value As Integer)
      m_RateLevelTemp = value
    End Set
  End Property

  Public ReadOnly Property MaxTempDisplay() As Double
    Get
      Return clsMain.Base.GetDisplayTemp(MaxTemp)
    End Get
  End Property

  Public ReadOnly Property MinTempDisplay() As Double
    Get
      Return clsMain.Base.GetDisplayTemp(MinTemp)
    End Get
  End Property

  Public Property MaxTemp() As Double
    Get
      Return m_MaxTemp
    End Get
    Set(ByVal value As Double)
      m_MaxTemp = value
    End Set
  End Property

  Public Property MinTemp() As Double
    Get
      Return m_MinTemp
    End Get
    Set(ByVal value As Double)
      m_MinTemp = value
    End Set
  End Property

  Public Property IncreasedLeakLimit() As Boolean
    Get
      Return m_increasedLeakLimit
    End Get
    Set(ByVal value As Boolean)
      m_increasedLeakLimit = value
    End Set
  End Property

End Class

Public Class Groups
  Inherits List(Of Group)

  Friend Sub New()
  End Sub

  Friend Sub AddGroup(ByVal G As Group)
    Add(G)
  End Sub

  ''' <summary>
  ''' Maps Modbus group numbers to keys, skipping the letter I: 1 to 8 give "A" to "H", 9 gives
  ''' Chr(74) "J" and 10 gives "K"; 0 and any other number give an empty key.
  ''' </summary>
  Public Function ModbusTCPGroupIDToKey(ByVal ModbusTCPGroupID As Integer) As String
    Select Case ModbusTCPGroupID
      Case 0 : Return ""
      Case 1, 2, 3, 4, 5, 6, 7, 8 : Return Chr(64 + ModbusTCPGroupID)
      Case 9, 10 : Return Chr(64 + ModbusTCPGroupID + 1)
      Case Else : Return ""
    End Select
  End Function
End Class
