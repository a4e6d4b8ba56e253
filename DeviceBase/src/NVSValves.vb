#Region " NVS Control "

Public Class NVSValves
    Inherits List(Of NVSValve)

    Friend Sub New(ByVal ChannelCount As Integer)

        For n As Integer = 1 To ChannelCount
            Me.Add(New NVSValve(n))
        Next
    End Sub

    Public Function GetChannelByNo(ByVal No As Integer) As NVSValve
        For Each i As NVSValve In Me
            If i.No = No Then Return i
        Next
        ' Valve numbers start at 1. Returns Nothing when no valve matches.
        Return Nothing
    End Function


    ''' <summary>
    ''' set Vavle Configuration of Wago based on one byte array
    ''' </summary>
    Friend Function GetWagoArray(ByRef ConfigData() As Byte, _
                                   ByVal ControlType As NVSController.eControlType) As Boolean
        'Assigns the defined Operation in ein Byte Array
        'Offset bis 49 für Kopfdaten später
        Dim ArrayIndex As Integer = 50
        ' Each valve takes 2 bytes plus 3 bytes for each of its 20 steps, 62 in all.
        ' ConfigData needs 50 + 62 per valve bytes, or an IndexOutOfRangeException is thrown.
        For Each i As NVSValve In Me
            If i.IsActive Then
                ConfigData(ArrayIndex) = 1
            Else
                ConfigData(ArrayIndex) = 0
            End If
            ' CByte(True) gives 255, so this byte is 255 with end contacts and 0 without.
            ConfigData(ArrayIndex + 1) = CByte((ControlType = NVSController.eControlType.Time_WithEndContacts) Or (ControlType = NVSController.eControlType.Way_WithEndContacts))
            ArrayIndex += 2
            ' For any other control type the step bytes are left as they are but still
            ' skipped.
            For Each iOp As ValveOnOffDefinition In i.OnOffOperations
                If (ControlType = NVSController.eControlType.Time_WithEndContacts) Or (ControlType = NVSController.eControlType.Time_WithoutEndContacts) Then
                    ' Time is sent in hundredths as 16 bits, e.g. 1.5 becomes 150. Values above
                    ' 655.35 throw OverflowException.
                    ' Convert.ToInt32 rounds halves to even and throws OverflowException
                    ' outside the Int32 range.
                    Dim TimeData() As Byte = BitConverter.GetBytes(Convert.ToInt32(iOp.WayTime * 100D))
                    ' For -1 and 0 only the code byte is written, and the data bytes keep
                    ' whatever the array held.
                    If iOp.WayTime = -1D Then
                        ConfigData(ArrayIndex + 2) = 17
                    ElseIf iOp.WayTime = 0D Then
                        ConfigData(ArrayIndex + 2) = 1
                    Else
                        ' The copy writes the two low bytes from ArrayIndex, and the code
                        ' byte follows at ArrayIndex+2.
                        If BitConverter.ToInt32(TimeData, 0) > UInt16.MaxValue Then Throw New OverflowException()
                        Array.Copy(TimeData, 0, ConfigData, ArrayIndex, 2)
                        ConfigData(ArrayIndex + 2) = &H11
                    End If

                ElseIf (ControlType = NVSController.eControlType.Way_WithEndContacts) Or (ControlType = NVSController.eControlType.Way_WithoutEndContacts) Then
                    ' Way is sent in tenths as 16 bits, e.g. 2.5 becomes 25. Values above
                    ' 3276.7 throw OverflowException.
                    Dim WayData() As Byte = BitConverter.GetBytes(Convert.ToInt16(iOp.WayTime * 10D))
                    If iOp.WayTime = -1D Then
                        ConfigData(ArrayIndex + 2) = 17
                    ElseIf iOp.WayTime = 0D Then
                        ConfigData(ArrayIndex + 2) = 1
                    Else
                        WayData.CopyTo(ConfigData, ArrayIndex)
                        ConfigData(ArrayIndex + 2) = &H21
                    End If
                End If
                'nach eigenen vorstellungen setzen sonst taumelt die !!!!!!!!!!!!!!!
                ArrayIndex += 3
            Next
        Next
        Return True
    End Function

    Public Sub ResetEntries()
        For Each i As NVSValve In Me
            For Each iOp As ValveOnOffDefinition In i.OnOffOperations
                ' A WayTime of 0 is later sent as code 1 with no data.
                iOp.WayTime = 0
            Next
            i.IsActive = False
        Next
    End Sub
End Class

''' <summary>
''' Each instance of this class defines the set of operations
''' on the valve which are really sent
''' </summary>
''' 
Public Class NVSValve
    Private m_No As Integer
    Private m_OnOffOperations As New ValveOnOffDefinitions
    Private m_isOpen As Boolean
    Private m_isActive As Boolean

    Friend Sub New(ByVal No As Integer)
        m_No = No

        ' Odd step numbers open and even ones close, so the sequence always starts with open.
        For Op As Integer = 1 To 20
            m_OnOffOperations.Add(New ValveOnOffDefinition(No, Op))
        Next
    End Sub

    Public Property IsActive() As Boolean
        Get
            Return m_isActive
        End Get
        Set(ByVal value As Boolean)
            m_isActive = value
        End Set
    End Property

    Friend Sub SetOpenState(ByVal isOpen As Boolean)
        m_isOpen = isOpen
    End Sub

    Public ReadOnly Property isOpen() As Boolean
        Get
            Return m_isOpen
        End Get
    End Property


    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property


    Public ReadOnly Property OnOffOperations() As ValveOnOffDefinitions
        Get
            Return m_OnOffOperations
        End Get
    End Property
End Class

Public Class ValveOnOffDefinitions
    Inherits List(Of ValveOnOffDefinition)

    Friend Sub New()
        MyBase.New()
    End Sub
End Class

Public Class ValveOnOffDefinition

    Private m_No As Integer
    Private m_ValveNo As Decimal
    Private m_WayTime As Decimal
    Private m_Operation As eOperation = eOperation.Close

    Friend Sub New(ByVal Valve As Integer, ByVal OperationNo As Integer)
        m_ValveNo = Valve
        m_No = OperationNo

        If m_No Mod 2 = 0 Then
            m_Operation = eOperation.Close
        Else
            m_Operation = eOperation.Open
        End If
    End Sub

    Public ReadOnly Property No() As Integer
        Get
            Return m_No
        End Get
    End Property

    Public Property WayTime() As Decimal
        Get
            Return m_WayTime
        End Get
        Set(ByVal value As Decimal)
            m_WayTime = value
        End Set
    End Property

    Public ReadOnly Property Operation() As eOperation
        Get
            Return m_Operation
        End Get
    End Property

    Public Enum eOperation
        Open = 1
        Close = 0
    End Enum

End Class


#End Region
