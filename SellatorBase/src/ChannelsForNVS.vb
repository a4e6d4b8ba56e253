' Holds the open and close settings of numbered NVS channels, loaded from XML attributes and saved
' back to them. Each NVSChannel keeps ten decimals as five open/close pairs, addressed by a step
' number from 1 to 5. Setting a value marks the channel and its parent Tool as changed. Values are
' stored in XML multiplied by 10 and divided by 10 on load. Dialogs work on a ChannelDialogTemp, a
' lazily made copy of the values and the active flag, which leaves the channel untouched until
' ResetDialogTempValues discards it.
Imports System.Globalization
Imports System.Linq
Imports System.Xml

''' <summary>
''' Plain list of channels; the Friend constructor lets only code in this assembly create one.
''' </summary>
Public Class NVSChannels
    Inherits List(Of NVSChannel)

    ''' <summary> Constructor for Creating a NEW Instance
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
    End Sub
End Class
Public Class NVSChannel
    Private m_Parent As Tool

    Private m_No As Integer
    ''' <summary>
    ''' Ten values as five pairs: index (step-1)*2 holds the open value and the next index holds the
    ''' close value, so step 3 uses indices 4 and 5.
    ''' </summary>
    Private m_OpenCloseValues(9) As Decimal

#Region "CHANGES DETECT"
    Private m_ChangesMade As Boolean = False
#End Region

    ''' <summary>
    ''' Editable copy used by dialogs, created on first access to DialogTemp and dropped by
    ''' ResetDialogTempValues.
    ''' </summary>
    Private m_ChannelDialogTemp As ChannelDialogTemp

    Private m_IsActive As Boolean = True
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal Value As Boolean)
            m_IsActive = Value
        End Set
    End Property


    ''' <summary> Constructor for Creating a NEW instance
    ''' </summary>
    ''' <param name="Parent">must always be the Tool-Instance</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Parent As Tool, ByVal No As Integer)
        m_No = No
        m_Parent = Parent
        ' Step 1 starts with open value -1 (stored text -10 divided by 10) and every other value
        ' is 0, so step 1 counts as defined from the start.
        m_OpenCloseValues = GetOpenCloseValues("-10,0,0,0,0,0,0,0,0,0") 'fast initialiesieren (zukünftige Fehler sollten gleich auffallen)
        ' A new channel has not been saved yet, so it counts as changed.
        m_ChangesMade = True
    End Sub

    ''' <summary> Constructor for Loading from File
    ''' </summary>
    ''' <param name="Parent">must always be the Tool-Instance</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Parent As Tool, ByVal Reader As XmlReader)
        m_Parent = Parent
        With Reader
            ' Attributes are matched by upper-cased name, so case does not matter. Unknown names
            ' are ignored, and missing ones keep the field defaults: No 0, all ten values 0,
            ' active.
            For i As Integer = 0 To .AttributeCount
                .MoveToNextAttribute()
                Select Case .Name.ToUpper
                    Case "NO" : m_No = CInt(.Value)
                    Case "OPENCLOSEVALUES" : m_OpenCloseValues = GetOpenCloseValues(.Value)
                    Case "ISACTIVE" : m_IsActive = CBool(.Value)
                End Select
            Next
        End With
        ' A channel just loaded matches the file, so it starts unchanged.
        m_ChangesMade = False
    End Sub
    Friend Sub Save(ByVal XMLWriter As XmlTextWriter)
        With XMLWriter
            .WriteStartElement("NVSChannel")
            .WriteAttributeString("No", m_No.ToString)
            ' Values are written times 10 with invariant culture, the inverse of the divide by 10
            ' on load, so 2.5 in memory is saved as 25.
            .WriteAttributeString("OpenCloseValues", GetOpenCloseValues(m_OpenCloseValues))
            .WriteAttributeString("IsActive", m_IsActive.ToString)
            .WriteEndElement()
        End With
        m_ChangesMade = False
    End Sub

    ''' <summary>
    ''' Parses a comma list into exactly ten values. Each entry is read with a point as decimal
    ''' separator and divided by 10, missing entries become 0 and entries past the tenth are
    ''' ignored, so "-10,35" gives -1, 3.5 and eight zeros.
    ''' </summary>
    Private Function GetOpenCloseValues(ByVal Values As String) As Decimal()
        Dim CloseValues() As String = Values.Split(","c)

        Dim Result(9) As Decimal
        For CloseValueStep = 0 To 9
            If CloseValueStep > CloseValues.Count - 1 Then
                Result(CloseValueStep) = 0
            Else
                Result(CloseValueStep) = Decimal.Parse(CloseValues(CloseValueStep), CultureInfo.InvariantCulture) / 10 ' Wert muss immer mit Punkt gespeichert sein (durch trennzeichen , gesplittet)
            End If
        Next

        Return Result
    End Function

    Private Function GetOpenCloseValues(ByVal Values As Decimal()) As String
        Dim Result As String = ""
        For CloseValueStep = 0 To 9
            Result &= (Values(CloseValueStep) * 10).ToString(CultureInfo.InvariantCulture)
            ' Reads as (CloseValueStep = 9) = False, so a comma follows every value except the
            ' tenth, giving ten comma separated numbers.
            If CloseValueStep = 9 = False Then
                Result &= ","
            End If
        Next
        Return Result
    End Function

    ''' <summary> Resets the Channel to Process-Control
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetDialogTempValues()
        m_ChannelDialogTemp = Nothing
    End Sub
    ''' <summary>
    ''' Created lazily from the current values and active flag; later changes to the channel do not
    ''' reach an existing copy until ResetDialogTempValues discards it.
    ''' </summary>
    Public ReadOnly Property DialogTemp() As ChannelDialogTemp
        Get
            If m_ChannelDialogTemp Is Nothing Then
                m_ChannelDialogTemp = New ChannelDialogTemp(m_OpenCloseValues)
                m_ChannelDialogTemp.IsActive = Me.IsActive
            End If

            Return m_ChannelDialogTemp
        End Get
    End Property

    Public ReadOnly Property ChangesMade() As Boolean
        Get
            Return m_ChangesMade
        End Get
    End Property
    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property

    ''' <summary>
    ''' A step is defined when its open value is nonzero; its close value is not checked.
    ''' </summary>
    Public Function isOpenCloseStepDefined(ByVal OpenCloseStep As Integer) As Boolean
        Return (GetOpenValue(OpenCloseStep) <> 0)
    End Function

    ''' <summary>
    ''' Valid steps are 1 to 5: step 1 reads index 0 and step 5 reads index 8, while any other step
    ''' indexes outside the ten values.
    ''' </summary>
    Public Function GetOpenValue(ByVal OpenCloseStep As Integer) As Decimal
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 0
        Return m_OpenCloseValues(ArrayIndex)
    End Function
    Public Sub SetOpenValue(ByVal OpenCloseStep As Integer, ByVal Value As Decimal)
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 0
        ' Flags both this channel and, through the parent Tool, the NVS data as changed.
        m_ChangesMade = True
        m_OpenCloseValues(ArrayIndex) = Value
        m_Parent.SetNVSChangesMade()
    End Sub

    Public Function GetCloseValue(ByVal OpenCloseStep As Integer) As Decimal
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 1
        Return m_OpenCloseValues(ArrayIndex)
    End Function
    ''' <summary>
    ''' Same bookkeeping as SetOpenValue, but on the odd index of the pair.
    ''' </summary>
    Public Sub SetCloseValue(ByVal OpenCloseStep As Integer, ByVal Value As Decimal)
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 1
        m_ChangesMade = True
        m_OpenCloseValues(ArrayIndex) = Value
        m_Parent.SetNVSChangesMade()
    End Sub

End Class

''' <summary>
''' Dialog-side copy of a channel's ten open/close values and active flag, indexed the same way as
''' NVSChannel; its setters mark nothing as changed.
''' </summary>
Public Class ChannelDialogTemp
    Private m_OpenCloseValues(9) As Decimal

    Private m_IsActive As Boolean = True
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal Value As Boolean)
            m_IsActive = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies element by element, so edits here never change the channel's array; the source needs
    ''' at least ten entries.
    ''' </summary>
    Friend Sub New(ByVal OpenCloseValues As Decimal())
        For CloseValueStep = 0 To 9
            m_OpenCloseValues(CloseValueStep) = OpenCloseValues(CloseValueStep)
        Next
    End Sub

    ''' <summary>
    ''' Sets all ten values to 0, so no step keeps a nonzero open value.
    ''' </summary>
    Public Sub ResetToProcessControl()
        For i = 0 To m_OpenCloseValues.Count - 1
            m_OpenCloseValues(i) = 0
        Next
    End Sub

    Public Function GetOpenValue(ByVal OpenCloseStep As Integer) As Decimal
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 0
        Return m_OpenCloseValues(ArrayIndex)
    End Function
    Public Sub SetOpenValue(ByVal OpenCloseStep As Integer, ByVal Value As Decimal)
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 0
        m_OpenCloseValues(ArrayIndex) = Value
    End Sub

    Public Function GetCloseValue(ByVal OpenCloseStep As Integer) As Decimal
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 1
        Return m_OpenCloseValues(ArrayIndex)
    End Function
    Public Sub SetCloseValue(ByVal OpenCloseStep As Integer, ByVal Value As Decimal)
        Dim ArrayIndex As Integer = (OpenCloseStep - 1) * 2 + 1
        m_OpenCloseValues(ArrayIndex) = Value
    End Sub
End Class
