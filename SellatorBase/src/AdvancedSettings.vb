' Loads optional settings from a text file of key=value lines when constructed, and keeps each one
' in a private field next to a flag or sentinel recording whether the file or a setter supplied
' it. Read accessors expose the values. WriteConfig rewrites the same file with only the entries
' marked as supplied, and getSetValuesAsString returns those same entries as name/value pairs, so
' a key absent from the file stays absent after a save. The constructor stores the file name that
' WriteConfig reuses. The three SensorMaxValueType integers use -1 as their not-set marker instead
' of a flag, and DetectOnlyUnderCurrent has neither.
Imports System.IO
Public Class AdvancedSettings
    Private m_filename As String = ""
    ''' <summary>
    ''' -1 doubles as "not set": isDefinedSensorMaxValueTypeJ/K/L compare against it, so a file line
    ''' setting one of these to -1 leaves it undefined, and it is dropped on the next save.
    ''' </summary>
    Private m_SensorMaxValueTypeJ As Integer = -1
    Private m_SensorMaxValueTypeK As Integer = -1
    Private m_SensorMaxValueTypeL As Integer = -1
    Private m_isDefinedShowCursor As Boolean = False
    Private m_ShowCursor As Boolean
    Private m_isDefinedOffsetForSetPoint As Boolean = False
    Private m_OffsetForSetPoint As Boolean
    Private m_isDefiniedLeakCurrent_mA As Boolean = False
    ''' <summary>
    ''' Defaults to -1 but, unlike the sensor maximums, its defined state comes from
    ''' m_isDefiniedLeakCurrent_mA, so a value of -1 read from the file is still written back.
    ''' </summary>
    Private m_LeakCurrent_mA As Integer = -1
    Private m_isDefinedSimulation As Boolean = False
    Private m_Simulation As Boolean
    Private m_isDefinedAlarmOnInterfaceErrror As Boolean = False
    Private m_AlarmOnInterfaceErrror As Boolean
    Private m_isDefiniedMaxHeatCurrentAlarmBand As Boolean = False
    Private m_MaxHeatCurrentAlarmBand As Integer
    Private m_isDefiniedExtraDebugButtons As Boolean
    Private m_ExtraDebugButtons As Boolean
    ''' <summary>
    ''' Has no defined flag: it is saved and listed only while True, so an explicit False in the
    ''' file disappears on the next save, which then reads back as the same False.
    ''' </summary>
    Private m_DetectOnlyUnderCurrent As Boolean = False
    Private m_isDefiniedIgnoreAtError As Boolean
    Private m_IgnoreAtError As Boolean
    Private m_isDefiniedHideTempWriter As Boolean
    Private m_HideTempWriter As Boolean

    Public ReadOnly Property isDefiniedHideTempWriter As Boolean
        Get
            Return m_isDefiniedHideTempWriter
        End Get
    End Property

    Public ReadOnly Property HideTempWriter As Boolean
        Get
            Return m_HideTempWriter
        End Get
    End Property

    Public ReadOnly Property IgnoreAtError As Boolean
        Get
            Return m_IgnoreAtError
        End Get
    End Property

    Public ReadOnly Property IsDefiniedIgnoreAtError As Boolean
        Get
            Return m_isDefiniedIgnoreAtError
        End Get
    End Property

    Public ReadOnly Property IsDefiniedExtraDebugButtons As Boolean
        Get
            Return m_isDefiniedExtraDebugButtons
        End Get
    End Property

    Public Function DetectOnlyUnderCurrent() As Boolean
        Return m_DetectOnlyUnderCurrent
    End Function
    Public Function isDefinedSensorMaxValueTypeJ() As Boolean
        Return m_SensorMaxValueTypeJ <> -1
    End Function
    Public Function isDefinedSensorMaxValueTypeK() As Boolean
        Return m_SensorMaxValueTypeK <> -1
    End Function
    Public Function isDefinedSensorMaxValueTypeL() As Boolean
        Return m_SensorMaxValueTypeL <> -1
    End Function
    Public Function isDefinedShowCursor() As Boolean
        Return m_isDefinedShowCursor
    End Function
    Public ReadOnly Property isDefinedAlarmOnInterfaceErrror As Boolean
        Get
            Return m_isDefinedAlarmOnInterfaceErrror
        End Get
    End Property
    Public ReadOnly Property AlarmOnInterfaceErrror As Boolean
        Get
            Return m_AlarmOnInterfaceErrror
        End Get
    End Property
    Public ReadOnly Property IsDefinedOffsetForSetPoint As Boolean
        Get
            Return Me.m_isDefinedOffsetForSetPoint
        End Get
    End Property
    Public ReadOnly Property ShowCursor As Boolean
        Get
            Return m_ShowCursor
        End Get
    End Property
    Public ReadOnly Property SensorMaxValueTypeJ() As Integer
        Get
            Return m_SensorMaxValueTypeJ
        End Get
    End Property
    Public ReadOnly Property SensorMaxValueTypeK() As Integer
        Get
            Return m_SensorMaxValueTypeK
        End Get
    End Property
    Public ReadOnly Property SensorMaxValueTypeL() As Integer
        Get
            Return m_SensorMaxValueTypeL
        End Get
    End Property
    Public ReadOnly Property OffsetForSetPoint As Boolean
        Get
            Return Me.m_OffsetForSetPoint
        End Get
    End Property
    Public ReadOnly Property LeakCurrent_mA As Integer
        Get
            Return Me.m_LeakCurrent_mA
        End Get
    End Property
    Public ReadOnly Property IsDefiniedLeakCurrent_MA As Boolean
        Get
            Return Me.m_isDefiniedLeakCurrent_mA
        End Get
    End Property
    ''' <summary>
    ''' Assigning the current value does nothing, so setting False on a fresh instance leaves
    ''' IsDefinedSimulation False and nothing is saved. Only an actual change marks the setting
    ''' defined so that WriteConfig persists it.
    ''' </summary>
    Public Property isSimulation As Boolean
        Get
            Return Me.m_Simulation
        End Get
        Set(value As Boolean)
            If Me.m_Simulation <> value Then
                m_isDefinedSimulation = True
                Me.m_Simulation = value
            End If
        End Set
    End Property

    Public ReadOnly Property IsDefiniedMaxHeatCurrentAlarmBand As Boolean
        Get
            Return Me.m_isDefiniedMaxHeatCurrentAlarmBand
        End Get
    End Property
    Public ReadOnly Property MaxHeatCurrentAlarmBand As Integer
        Get
            Return Me.m_MaxHeatCurrentAlarmBand
        End Get
    End Property
    ''' <summary>
    ''' Same rule as isSimulation: only a change of value marks the setting defined for saving.
    ''' </summary>
    Public Property ExtraDebugButtons As Boolean
        Get
            Return Me.m_ExtraDebugButtons
        End Get
        Set(value As Boolean)
            If Me.m_ExtraDebugButtons <> value Then
                m_isDefiniedExtraDebugButtons = True
                Me.m_ExtraDebugButtons = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the whole file into memory first, then parses it line by line. A missing file leaves
    ''' every setting at its default and undefined, and a read error keeps the lines read before it.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        m_filename = filename
        If System.IO.File.Exists(filename) Then
            Dim allLines As New List(Of String)
            Try
                Using sr As StreamReader = File.OpenText(filename)
                    Do While Not sr.EndOfStream
                        allLines.Add(sr.ReadLine())
                    Loop
                End Using
            Catch ex As Exception
            End Try
            ' Each line is split at '=' and only the first two pieces are used, so "Key=5=6"
            ' yields 5. A line without '=' throws on resultset(1) and, like an unconvertible
            ' value, is skipped by the Catch. Keys are trimmed but matched case-sensitively,
            ' unknown keys are ignored, and a repeated key keeps its last value.
            For Each line As String In allLines
                Try
                    Dim resultset() As String = line.Split("="c)
                    Select Case resultset(0).Trim()
                        Case "SensorMaxValueTypeJ"
                            m_SensorMaxValueTypeJ = CInt(resultset(1).Trim())
                        Case "SensorMaxValueTypeK"
                            m_SensorMaxValueTypeK = CInt(resultset(1).Trim())
                        Case "SensorMaxValueTypeL"
                            m_SensorMaxValueTypeL = CInt(resultset(1).Trim())
                        Case "ShowCursor"
                            ' The conversion runs before the defined flag is set, so a value CBool
                            ' rejects leaves ShowCursor undefined. CStr(Boolean) writes
                            ' "True"/"False", which CBool reads back.
                            Me.m_ShowCursor = CBool(resultset(1).Trim())
                            Me.m_isDefinedShowCursor = True
                        Case "OffsetForSetPoint"
                            Me.m_OffsetForSetPoint = CBool(resultset(1).Trim())
                            m_isDefinedOffsetForSetPoint = True
                        Case "LeakCurrent_mA"
                            Me.m_LeakCurrent_mA = CInt(resultset(1).Trim())
                            Me.m_isDefiniedLeakCurrent_mA = True
                        Case "Simulation"
                            ' Here the flag is set before the conversion, so an unconvertible
                            ' value still marks Simulation defined while the field keeps its
                            ' previous value. The cases below for AlarmOnInterfaceErrror,
                            ' MaxHeatCurrentAlarmBand, ExtraDebugButtons, IgnoreAtError and
                            ' HideTempWriter follow the same order.
                            m_isDefinedSimulation = True
                            Me.m_Simulation = CBool(resultset(1).Trim())
                        Case "AlarmOnInterfaceErrror"
                            m_isDefinedAlarmOnInterfaceErrror = True
                            Me.m_AlarmOnInterfaceErrror = CBool(resultset(1).Trim())
                        Case "MaxHeatCurrentAlarmBand"
                            Me.m_isDefiniedMaxHeatCurrentAlarmBand = True
                            Me.m_MaxHeatCurrentAlarmBand = CInt(resultset(1).Trim())
                        Case "ExtraDebugButtons"
                            Me.m_isDefiniedExtraDebugButtons = True
                            Me.m_ExtraDebugButtons = CBool(resultset(1).Trim())
                        Case "DetectOnlyUnderCurrent"
                            Me.m_DetectOnlyUnderCurrent = CBool(resultset(1).Trim())
                        Case "IgnoreAtError"
                            Me.m_isDefiniedIgnoreAtError = True
                            Me.m_IgnoreAtError = CBool(resultset(1).Trim())
                        Case "HideTempWriter"
                            Me.m_isDefiniedHideTempWriter = True
                            ' Stored as True whenever isPicoMOD_A9_installed returns False,
                            ' whatever the file says. For example, "HideTempWriter=False" on such
                            ' a unit gives True, and WriteConfig later saves that True.
                            Me.m_HideTempWriter = CBool(resultset(1).Trim()) Or Not clsMain.isPicoMOD_A9_installed()
                    End Select
                Catch e As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Deletes the file and recreates it from the in-memory state, so lines the constructor did not
    ''' recognise or could not parse are lost. Keys are written in a fixed order, whatever order
    ''' they were read in.
    ''' </summary>
    Public Sub WriteConfig()
        If File.Exists(m_filename) Then
            File.Delete(m_filename)
        End If
        Using sw As New StreamWriter(m_filename)
            If isDefinedSensorMaxValueTypeJ() Then
                sw.WriteLine("SensorMaxValueTypeJ=" & CStr(m_SensorMaxValueTypeJ))
            End If
            If isDefinedSensorMaxValueTypeK() Then
                sw.WriteLine("SensorMaxValueTypeK=" & CStr(m_SensorMaxValueTypeK))
            End If
            If isDefinedSensorMaxValueTypeL() Then
                sw.WriteLine("SensorMaxValueTypeL=" & CStr(m_SensorMaxValueTypeL))
            End If
            If isDefinedShowCursor() Then
                sw.WriteLine("ShowCursor=" & CStr(m_ShowCursor))
            End If
            If Me.IsDefinedOffsetForSetPoint Then
                sw.WriteLine("OffsetForSetPoint=" & CStr(m_OffsetForSetPoint))
            End If
            If Me.IsDefiniedLeakCurrent_MA Then
                sw.WriteLine("LeakCurrent_mA=" & CStr(m_LeakCurrent_mA))
            End If
            If Me.IsDefinedSimulation Then
                sw.WriteLine("Simulation=" & CStr(m_Simulation))
            End If
            If Me.isDefinedAlarmOnInterfaceErrror Then
                sw.WriteLine("AlarmOnInterfaceErrror=" & CStr(m_AlarmOnInterfaceErrror))
            End If
            If Me.IsDefiniedMaxHeatCurrentAlarmBand Then
                sw.WriteLine("MaxHeatCurrentAlarmBand=" & CStr(m_MaxHeatCurrentAlarmBand))
            End If
            If Me.IsDefiniedExtraDebugButtons Then
                sw.WriteLine("ExtraDebugButtons=" & CStr(m_ExtraDebugButtons))
            End If
            If Me.IsDefiniedIgnoreAtError Then
                sw.WriteLine("IgnoreAtError=" & CStr(m_IgnoreAtError))
            End If
            If m_DetectOnlyUnderCurrent Then
                sw.WriteLine("DetectOnlyUnderCurrent=" & CStr(m_DetectOnlyUnderCurrent))
            End If

            If Me.isDefiniedHideTempWriter Then
                sw.WriteLine("HideTempWriter=" & CStr(m_HideTempWriter))
            End If

        End Using
    End Sub

    Public ReadOnly Property IsDefinedSimulation As Boolean
        Get
            Return Me.m_isDefinedSimulation
        End Get
    End Property

    ''' <summary>
    ''' Builds the same entries WriteConfig would save, as {name, value} pairs with CStr-formatted
    ''' values, e.g. {"LeakCurrent_mA", "12"}. An instance with nothing defined returns an empty
    ''' array.
    ''' </summary>
    Public Function getSetValuesAsString() As String()()
        Dim ListOfValues As New List(Of String())
        If isDefinedSensorMaxValueTypeJ() Then
            ListOfValues.Add(New String() {"SensorMaxValueTypeJ", CStr(m_SensorMaxValueTypeJ)})
        End If
        If isDefinedSensorMaxValueTypeK() Then
            ListOfValues.Add(New String() {"SensorMaxValueTypeK", CStr(m_SensorMaxValueTypeK)})
        End If
        If isDefinedSensorMaxValueTypeL() Then
            ListOfValues.Add(New String() {"SensorMaxValueTypeL", CStr(m_SensorMaxValueTypeL)})
        End If
        If isDefinedShowCursor() Then
            ListOfValues.Add(New String() {"ShowCursor", CStr(m_ShowCursor)})
        End If
        If Me.IsDefinedOffsetForSetPoint Then
            ListOfValues.Add(New String() {"OffsetForSetPoint", CStr(m_OffsetForSetPoint)})
        End If
        If Me.IsDefiniedLeakCurrent_MA Then
            ListOfValues.Add(New String() {"LeakCurrent_mA", CStr(m_LeakCurrent_mA)})
        End If

        If Me.IsDefinedSimulation Then
            ListOfValues.Add(New String() {"Simulation", CStr(m_Simulation)})
        End If
        
        If Me.isDefinedAlarmOnInterfaceErrror Then
            ListOfValues.Add(New String() {"AlarmOnInterfaceErrror", CStr(m_AlarmOnInterfaceErrror)})
        End If

        If Me.IsDefiniedMaxHeatCurrentAlarmBand Then
            ListOfValues.Add(New String() {"MaxHeatCurrentAlarmBand", CStr(m_MaxHeatCurrentAlarmBand)})
        End If

        If Me.IsDefiniedExtraDebugButtons Then
            ListOfValues.Add(New String() {"ExtraDebugButtons", CStr(m_ExtraDebugButtons)})
        End If

        If m_DetectOnlyUnderCurrent Then
            ListOfValues.Add(New String() {"DetectOnlyUnderCurrent", CStr(m_DetectOnlyUnderCurrent)})
        End If

        If Me.IsDefiniedIgnoreAtError Then
            ListOfValues.Add(New String() {"IgnoreAtError", CStr(m_IgnoreAtError)})
        End If

        If Me.isDefiniedHideTempWriter Then
            ListOfValues.Add(New String() {"HideTempWriter", CStr(m_HideTempWriter)})
        End If
        Return ListOfValues.ToArray
    End Function
End Class
