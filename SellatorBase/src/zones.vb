' ZoneConnectors holds one ZoneConnector per device zone, numbered from 1. Each zone starts on a
' phase chosen by rotating L1, L2, L3, and then the Phases.def file in the system path can
' override it. ImportPhaseDefinitionFile copies a file into that path, but the private loader
' reads it only while a new ZoneConnectors is being constructed. ZoneConnector gives its phase as
' a value, as a label, or through a default indexer that tests one phase. Zones is a plain list of
' Zone that only this assembly can create or append to.
Option Strict On
Option Explicit On 
Option Infer Off

Imports SellatorBase

Public Class ZoneConnectors
    Inherits List(Of ZoneConnector)

    ''' <summary>
    ''' Upper bound for zone numbers accepted from the definition file.
    ''' </summary>
    Private m_DeviceZoneCount As Integer

    Friend Sub New(ByVal DeviceZoneCount As Integer)
        MyBase.New()

        m_DeviceZoneCount = DeviceZoneCount

        ' Zone n ends up at index n-1, which the loader relies on; a count of zero or less adds no
        ' zones.
        For i As Integer = 0 To DeviceZoneCount - 1
            Add(New ZoneConnector(i + 1))
        Next

        ' Must run after the list is filled because it indexes existing entries; the result is
        ' ignored, so if the file is missing or fails, the rotation defaults stay.
        LoadPhaseDefinitionFile()
    End Sub

    Public ReadOnly Property PhaseDefinitionFilename() As String
        Get
            Return "Phases.def"
        End Get
    End Property

    Public Function ImportPhaseDefinitionFile(ByVal SourceFile As System.IO.FileInfo) As Boolean
        Dim ret As Boolean
        If SourceFile.Exists Then
            ' Overwrites any existing definition file; copy errors are not caught here.
            SourceFile.CopyTo(System.IO.Path.Combine(clsMain.SystemPath.FullName, PhaseDefinitionFilename), True)
            ret = True
        End If
        Return ret
    End Function

    Public Function isPhaseDefinitionAvailable() As Boolean
        Return True
    End Function

    Private Function LoadPhaseDefinitionFile() As Boolean
        Try
            Dim LineText As String
            Dim strValues As String()
            Dim tmpPhaseConnector As ePhaseConnector

            Dim filename As String
            filename = System.IO.Path.Combine(clsMain.SystemPath.FullName, PhaseDefinitionFilename)
            If System.IO.File.Exists(filename) Then
                Dim f As System.IO.StreamReader
                Dim fi As New System.IO.FileInfo(filename)
                f = fi.OpenText

                Try
                Do Until f.EndOfStream
                    LineText = f.ReadLine
                    If LineText <> "" Then
                        ' Expected line form is zone;L1 mark;L2 mark. For example "4;x" gives L1,
                        ' "4;;x" gives L2, and "4" gives L3.
                        strValues = LineText.Split(CChar(";"))

                        If strValues.Length > 0 AndAlso IsNumeric(strValues(0)) Then
                            tmpPhaseConnector = ePhaseConnector.L3
                            Dim ZoneNo As Integer = CInt(strValues(0))

                            ' Out-of-range zones are skipped; a later line for the same zone
                            ' overrides an earlier one.
                            If (ZoneNo > 0) And (ZoneNo <= m_DeviceZoneCount) Then
                                If strValues.Length > 1 AndAlso strValues(1) <> "" Then
                                    tmpPhaseConnector = ePhaseConnector.L1
                                ElseIf strValues.Length > 2 AndAlso strValues(2) <> "" Then
                                    tmpPhaseConnector = ePhaseConnector.L2
                                Else
                                    tmpPhaseConnector = ePhaseConnector.L3
                                End If

                                Me(ZoneNo - 1).InitConnectorByDefinitionFile(tmpPhaseConnector)
                            End If
                        End If
                    End If
                Loop

                Finally
                    ' Closes the reader even when parsing throws; zones set before the error keep
                    ' their new phase.
                    f.Close()
                End Try
                f = Nothing

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

Public Class ZoneConnector

    Private m_Connector As SellatorBase.ePhaseConnector
    Private m_ZoneNo As Integer

    'NUR INTERN ZU ERZEUGEN DURCH ZONES-KLASSE!!!!!
    Friend Sub New(ByVal ZoneNo As Integer)
        m_ZoneNo = ZoneNo

        ' For zone numbers of zero or more this equals ZoneNo Mod 3, so zone 1 gets L1, 2 gets L2,
        ' 3 gets L3 and 4 gets L1 again.
        Select Case (ZoneNo + 3) Mod 3
            Case 0 : m_Connector = ePhaseConnector.L3
            Case 1 : m_Connector = ePhaseConnector.L1
            Case Else : m_Connector = ePhaseConnector.L2
        End Select
    End Sub

    'Am Ende der Initialisierung aufzurufen....
    Public Sub InitConnectorByDefinitionFile(ByVal Connector As SellatorBase.ePhaseConnector)
        m_Connector = Connector
    End Sub

    Public ReadOnly Property ZoneNo() As Integer
        Get
            Return m_ZoneNo
        End Get
    End Property

    Public ReadOnly Property Connector() As SellatorBase.ePhaseConnector
        Get
            Return m_Connector
        End Get
    End Property

    ''' <summary>
    ''' Default indexer: zone(ePhaseConnector.L2) is True only when the zone sits on L2.
    ''' </summary>
    Default Public ReadOnly Property isConnectedTo(ByVal Connector As SellatorBase.ePhaseConnector) As Boolean
        Get
            Return m_Connector = Connector
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            ' On Windows CE with slave zones configured, the label is blanked.
            If clsMain.PlattformType = ePlattformType.WindowsCE AndAlso clsMain.Base.SystemSettings.SlaveZoneCount > 0 Then
                Return ""
            Else
                Select Case m_Connector
                    Case ePhaseConnector.L1 : Return "L1"
                    Case ePhaseConnector.L2 : Return "L2"
                    Case ePhaseConnector.L3 : Return "L3"
                    ' Any phase value other than L1 to L3 shows as "Lx".
                    Case Else : Return "Lx"
                End Select
            End If
        End Get
    End Property
End Class

Public Class Zones
    Inherits List(Of Zone)

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub AddZone(ByVal Z As Zone)
        Add(Z)
    End Sub
End Class

Public Class clsPlattformDependent
    Public Const CONSTPlattFormTyp As ePlattformType = ePlattformType.WindowsCE

    Public Sub New()

    End Sub
End Class
