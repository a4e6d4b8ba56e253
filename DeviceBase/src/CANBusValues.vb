''' <summary>
''' A list of values that also indexes each one by its key, so public values are found by type and
''' driver values by a case-insensitive name.
''' </summary>
Public Class CANBusValues
    Inherits List(Of CANBusValue)

    Dim m_KeyList As New Dictionary(Of String, CANBusValue)

    Sub AddValue(ByVal Value As CANBusValue)
        Me.Add(Value)
        ' A duplicate key throws here after the value has already been added to the list.
        m_KeyList.Add(Value.ValueKey, Value)

    End Sub

    Public Function GetPublicValue(ByVal Typ As CANBusValue.eValueType) As CANBusValue
        Return m_KeyList("PUBLIC" + CType(Typ, Integer).ToString)
    End Function

    Public Function GetDriverValue(ByVal Key As String) As CANBusValue
        Return m_KeyList(Key.ToUpper)

    End Function

End Class
