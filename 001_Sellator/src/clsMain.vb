Friend Class clsMain
    ''' <summary>
    ''' Must be set before any CANBusValue is constructed. ControllerTyp selects how VersionsNo
    ''' parses version text.
    ''' </summary>
    Public Shared CtrlZoneCount As Integer
    Public Shared ControllerTyp As Device.eControllerType

    Public Const isDebugMode As Boolean = False

    Public Shared SlaveIP As String


    ''' <summary>
    ''' Every enum member is a public static field, so this counts the members: 40 at present.
    ''' </summary>
    Public Shared Function GetItemCountForValueTypeEnum() As Integer
        Dim t As Type
        Dim tarray() As System.Reflection.FieldInfo

        t = GetType(Sellator.CANBusValue.eValueType)
        tarray = t.GetFields(System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public)

        Return tarray.Length
    End Function

End Class
