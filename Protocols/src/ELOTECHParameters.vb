''' <summary>
''' Keeps a parameter code together with its numeric value and converts between that value and a
''' six-hex-digit text field. The field is four mantissa digits followed by two digits holding a
''' signed decimal exponent. A received field is decoded into a Double, and ValueHex encodes the
''' current value back into the same layout. The list class only collects parameters.
''' </summary>
Public Class ELOTECHParameters
    Inherits List(Of ELOTECHParameter)

End Class

Public Class ELOTECHParameter
    Private m_ParaCode As ZoneRequest.eParameterTyp
    Private m_ParameterValueHexReceived As String
    Private m_Value As Double

    Friend Sub New(ByVal Code As ZoneRequest.eParameterTyp)
        m_ParaCode = Code
        m_Value = 0
    End Sub

    ''' <summary>
    ''' Decodes the received field, e.g. "04D2FE": 0x04D2 = 1234, and exponent 0xFE = 254 becomes
    ''' (256 - 254) * -1 = -2, giving 12.34. The two reserved strings yield -1 and -2 instead of a
    ''' decoded value.
    ''' </summary>
    Friend Sub New(ByVal Code As ZoneRequest.eParameterTyp, ByVal ReceivedParameterValueHex As String)
        m_ParaCode = Code
        m_ParameterValueHexReceived = ReceivedParameterValueHex

        Dim Value As Long
        Dim Power As Integer
        Value = CLng("&h" & m_ParameterValueHexReceived.Substring(0, 4))
        Power = CInt("&h" & m_ParameterValueHexReceived.Substring(4, 2))
        If ReceivedParameterValueHex = "FFFF00" Then
            Me.Value = -1
        ElseIf ReceivedParameterValueHex = "FFFE00" Then
            Me.Value = -2
        Else
            If Power >= 128 Then
                Power = (256 - Power) * -1
            End If
            m_Value = Value * Math.Pow(10, Power)
        End If
    End Sub

    Public ReadOnly Property ParameterCode() As ZoneRequest.eParameterTyp
        Get
            Return m_ParaCode
        End Get
    End Property

    Public ReadOnly Property ParameterHex() As String
        Get
            Return Right("00" & Hex(m_ParaCode), 2)
        End Get
    End Property

    Public ReadOnly Property ParameterValueHexReceived() As String
        Get
            Return m_ParameterValueHexReceived
        End Get
    End Property

    ''' <summary>
    ''' Encodes at most one decimal place. 12.5 gives CLng(125) = "007D" plus "FF" (exponent -1). A
    ''' whole 20 gives "0014" plus "00".
    ''' </summary>
    Public ReadOnly Property ValueHex() As String
        Get
            If Int(m_Value) <> m_Value Then
                Dim i64 As Long = CLng(m_Value * 10)
                Return Right("0000" & Hex(i64), 4) & "FF"
            Else
                Return Right("0000" & Hex(Value), 4) & "00"
            End If

        End Get
    End Property
    Public Property Value() As Double
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Double)
            m_Value = Value
        End Set
    End Property

End Class
