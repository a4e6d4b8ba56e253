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
        Return GetType(Sellator.CANBusValue.eValueType).GetFields(System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public).Length
    End Function

End Class
