' Holds one tool definition: its settings, heating zones, groups, NVS channels and DMS data, which
' are loaded from and saved to an XML .FTF file in the tools folder. One constructor builds a
' fresh tool with the device's zone count and ten groups. The other parses a file and hands the
' shared reader to the child constructors for each ZONE, GROUP, NVSCHANNEL and DMSCHANNEL element.
' Most setters raise m_ChangesMade, ChangesMade also asks the children, and Save writes through a
' temp file and clears the flag. InitHeatUp must run before repeated RunHeatUp calls drive the
' staged heat-up, while the other aggregate properties walk Zones for power, diagnosis, leak and
' adaption state.
Option Explicit On
Imports System.Math
Imports System.Xml
Imports System.IO
Imports SellatorBase
Public Class Tool
#Region "Members und initial"
    ''' <summary>
    ''' Set by the persisted setters and cleared only by Save or a completed file load; ChangesMade
    ''' combines it with the children's own flags.
    ''' </summary>
    Private m_ChangesMade As Boolean = False
    ''' <summary>
    ''' Starts True so the first read of isNVSChangesMade after construction reports a change; that
    ''' read clears it again.
    ''' </summary>
    Private m_NVSChangesMade As Boolean = True
    Private m_File As FileInfo
    Private _
        m_Name, _
        m_Material, _
        m_Username, _
        m_Comment As String

    ''' <summary>
    ''' Tool-wide settings persisted as attributes of the Tool element; temperatures are kept raw
    ''' and converted only by the Display properties.
    ''' </summary>
    Private _
        m_PowerInstalled As Double, _
        m_HeatCurrentAlarmBand As Integer, _
        m_MaxTemp As Double, _
        m_MinTemp As Double, _
        m_IndoorTemp As Double, _
        m_ReductionTemp As Double, _
        m_ReductionTime As Integer, _
        m_SwitchOffDelay As Integer, _
        m_BoostTime As Integer, _
        m_TempUpperLevel As Double, _
        m_TempLowerLevel As Double, _
        m_AutoAdaption As Boolean, _
        m_HeatupType As eHeatupType

    ''' <summary>
    ''' The numeric values are what Save writes as HeatupType and what the loader casts back, so
    ''' renumbering members would change how existing files are read.
    ''' </summary>
    Public Enum eHeatupType
        Standard = 0
        ZoneSynchronisation = 1
        GroupHeatupForward = 2
    End Enum

    ''' <summary>
    ''' Current stage of the GroupHeatupForward sequence; InitHeatUp sets it to 1 and RunHeatUp
    ''' raises it. It is not persisted.
    ''' </summary>
    Private m_ActualHeatupForwarLevel As Integer
    Private m_HeatThroughStartTime As DateTime
    Private m_RateLevelBorder As Integer
    Private m_StartupTime As Integer
    ''' <summary>
    ''' -1 means not yet derived; StartupTimeSeconds then computes it from the minutes value on
    ''' first read.
    ''' </summary>
    Private m_StartupTimeSeconds_OPCUA As Integer = -1
    Private m_StartupPowerReduction As Integer
    Private m_Parameter_P, m_Parameter_I, m_Parameter_D As Double

    ''' <summary>
    ''' Ten file names for Picture1 to Picture10, with slot 0 holding Picture1; an empty or Nothing
    ''' entry means no picture.
    ''' </summary>
    Private m_PictureNames(9) As String
    Private m_Zones As Zones
    Private m_Groups As Groups

    ''' <summary>
    ''' Counts every ZONE element in the loaded file, including zones not added because the device
    ''' has fewer zones than the file.
    ''' </summary>
    Private m_OriginalZoneCount As Integer

    Private m_HeatThroughingTime As Integer
    ''' <summary>
    ''' Same -1 sentinel as the startup seconds field, derived lazily from the minutes value.
    ''' </summary>
    Private m_HeatThroughingTimeSeconds_OPCUA As Integer = -1

    ''' <summary>
    ''' Latch for hasReachedAlarmBandOneTime; it stays True until
    ''' ResetFlaghasReachedAlarmBandOneTime is called.
    ''' </summary>
    Private m_hasReachedAlarmBandOneTime As Boolean = False
    ''' <summary>
    ''' MinValue means no diagnostic export has stamped this tool, so Save leaves out the diagnostic
    ''' attributes.
    ''' </summary>
    Private m_DiagnosticDateTime As Date = Date.MinValue

    Private m_LogBook As LogBook
#End Region
    ''' <summary>
    ''' Latches True the first time no active zone reports a temperature warning. It keeps returning
    ''' True after zones drift out of the band again, until the reset sub is called.
    ''' </summary>
    Public Function hasReachedAlarmBandOneTime() As Boolean
        If m_hasReachedAlarmBandOneTime = False Then
            If hasAllZonesReachedTempAlarmBand() = True Then m_hasReachedAlarmBandOneTime = True
        End If
        Return m_hasReachedAlarmBandOneTime
    End Function
    Public Sub ResetFlaghasReachedAlarmBandOneTime()
        m_hasReachedAlarmBandOneTime = False
    End Sub


    ''' <summary>
    ''' An empty string means no RFID; a numeric zero in the file is turned into an empty string on
    ''' load.
    ''' </summary>
    Private m_RFID As String = ""
    Public Property RFID() As String
        Get
            Return m_RFID
        End Get
        Set(ByVal value As String)
            m_RFID = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Minutes value persisted as HeatThroughTime; setting it also refreshes the seconds mirror, so
    ''' 5 minutes makes the seconds view 300.
    ''' </summary>
    Public Property HeatThroughingTimeMinutes() As Integer
        Get
            Return m_HeatThroughingTime
        End Get
        Set(ByVal value As Integer)
            m_HeatThroughingTime = value
            m_HeatThroughingTimeSeconds_OPCUA = value * 60
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Seconds view of the heat-through time. Setting it rounds up into minutes while keeping the
    ''' exact seconds, so 90 seconds stores 2 minutes but still reads back 90 until the minutes
    ''' setter is used again.
    ''' </summary>
    Public Property HeatThroughingTimeSeconds() As Integer
        Get
            If m_HeatThroughingTimeSeconds_OPCUA = -1 Then
                m_HeatThroughingTimeSeconds_OPCUA = m_HeatThroughingTime * 60
            End If
            Return m_HeatThroughingTimeSeconds_OPCUA
        End Get
        Set(ByVal value As Integer)
            m_HeatThroughingTimeSeconds_OPCUA = value
            m_HeatThroughingTime = CInt(Math.Ceiling(value / 60))
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as HeatThroughingTimeSeconds: 125 seconds stores StartupTime as 3 minutes, while
    ''' this getter keeps returning 125.
    ''' </summary>
    Public Property StartupTimeSeconds() As Integer
        Get
            If m_StartupTimeSeconds_OPCUA = -1 Then
                m_StartupTimeSeconds_OPCUA = m_StartupTime * 60
            End If
            Return m_StartupTimeSeconds_OPCUA
        End Get
        Set(ByVal value As Integer)
            m_StartupTimeSeconds_OPCUA = value
            m_StartupTime = CInt(Math.Ceiling(value / 60))
        End Set
    End Property

    Public Property StartupTimeMinutes() As Integer
        Get
            Return m_StartupTime
        End Get
        Set(ByVal value As Integer)
            m_StartupTime = value
            m_StartupTimeSeconds_OPCUA = m_StartupTime * 60
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Returns False as soon as one active zone has a temperature warning. Inactive zones are
    ''' ignored, and a tool with no zones yields True.
    ''' </summary>
    Public Function hasAllZonesReachedTempAlarmBand() As Boolean
        Dim Result As Boolean = True

        For Each z As Zone In Me.Zones
            If z.isActiv = True AndAlso z.isTempWarning = True Then
                Result = False
                Exit For
            End If
        Next
        Return Result
    End Function

    Public ReadOnly Property OriginalZoneCount() As Integer
        Get
            Return m_OriginalZoneCount
        End Get
    End Property

    Private m_DMSData As DMSData
    Public ReadOnly Property DmsData() As DMSData
        Get
            Return m_DMSData
        End Get
    End Property

    ''' <summary>
    ''' This and the other Docu diagnostic fields are only filled when the tool was loaded with
    ''' isDocuTool set; otherwise they keep their defaults.
    ''' </summary>
    Private m_DocuDiagnosticDateTime As String
    Public ReadOnly Property DocuDiagnosticDateTime() As String
        Get
            Return m_DocuDiagnosticDateTime
        End Get
    End Property

    Private m_DocuDiagnosticStatus As Integer
    Public ReadOnly Property DocuDiagnosticStatus() As Integer
        Get
            Return m_DocuDiagnosticStatus
        End Get
    End Property

    Private m_DocuDiagnosticDeviceSerialNumber As String
    Public ReadOnly Property DocuDiagnosticDeviceSerialNumber() As String
        Get
            Return m_DocuDiagnosticDeviceSerialNumber
        End Get
    End Property

    Private m_DocuDiagnosticDeviceType As String
    Public ReadOnly Property DocuDiagnosticDeviceType() As String
        Get
            Return m_DocuDiagnosticDeviceType
        End Get
    End Property

    ''' <summary>
    ''' Filled from the file's Voltage attribute; Save writes the system's current mains voltage
    ''' instead of this value.
    ''' </summary>
    Private m_Voltage As Integer = 0
    Public ReadOnly Property Voltage() As Integer
        Get
            Return m_Voltage
        End Get
    End Property

    ''' <summary>
    ''' Minutes to wait after the last SGM ready signal; 0 disables the wait.
    ''' </summary>
    Private m_SGMReadyTime As Integer
    Private m_SoftwareVersion As String = ""
    Public ReadOnly Property SoftwareVersion() As String
        Get
            Return m_SoftwareVersion
        End Get
    End Property
#Region "NVS"
    ''' <summary>
    ''' Scale factor for drawing NVS values over PixelMaxLenght pixels. Time-based types divide by
    ''' NVSCycleTime (default 30), so 600 pixels give 20 per second; way-based types divide by the
    ''' displayed maximum way. The four enum members are all covered by the two cases.
    ''' </summary>
    Public Function NVSGetPixelPerWayOrTimeUnit(ByVal PixelMaxLenght As Integer) As Double
        Select Case m_NVSType
            Case eNVSType.Time_WithoutEndContacts, eNVSType.Time_WithEndContacts
                Return PixelMaxLenght / NVSCycleTime
            Case eNVSType.Way_WithoutEndContacts, eNVSType.Way_WithEndContacts
                Return CDbl(PixelMaxLenght / NVSMaximumWayTimeEntryToDisplay)
        End Select
    End Function

    ''' <summary>
    ''' Takes the largest open or close value over all channels and the five steps, plus a margin.
    ''' Above 100 the result is rounded to tens, so 120 gives 132 and then 130, while 50 gives 55
    ''' unrounded. With no channels, or only zeros, the sensor length (400 when unset) is used.
    ''' </summary>
    Public Function NVSMaximumWayTimeEntryToDisplay() As Decimal

        ' Each channel has five steps, numbered 1 to 5, each with a close and an open value. The
        ' running maximum starts at 0, so negative values never raise it.
        Dim max As Decimal = 0D
        For Each channel As NVSChannel In m_NVSChannels
            For i As Integer = 1 To 5
                max = Math.Max(max, Math.Max(channel.GetCloseValue(i), channel.GetOpenValue(i)))
            Next
        Next
        ' The margin is computed in Double and converted back to Decimal before rounding.
        max = CDec(max * 1.1) ' Plus 10% for Border Space
        If max > 100 Then
            max = Math.Round(max / 10) * 10
        End If
        If max = 0 Then max = NVSWaySensorLenght

        Return max
    End Function

    ''' <summary>
    ''' True once at least one NVS channel exists, whether from the file or from
    ''' SetNewNVSChannelCount.
    ''' </summary>
    Public ReadOnly Property isNVSChannelCountRecieved() As Boolean
        Get
            Return Not (m_NVSChannels.Count = 0)
        End Get
    End Property

    Private m_NVSCycleTime As Integer
    ''' <summary>
    ''' A stored 0 (never set or missing from the file) is replaced by 30 on first read and kept.
    ''' The setter raises both change flags so NVS displays refresh.
    ''' </summary>
    Public Property NVSCycleTime() As Integer
        Get
            If m_NVSCycleTime = 0 Then
                m_NVSCycleTime = 30
            End If
            Return m_NVSCycleTime
        End Get
        Set(ByVal value As Integer)
            m_NVSCycleTime = value
            m_ChangesMade = True
            m_NVSChangesMade = True
        End Set
    End Property

    Private m_NVSWaySensorLenght As Integer
    ''' <summary>
    ''' Values of 0 or below are replaced by 400 on read; NVSMaximumWayTimeEntryToDisplay relies on
    ''' this for its fallback.
    ''' </summary>
    Public Property NVSWaySensorLenght() As Integer
        Get
            If m_NVSWaySensorLenght <= 0 Then
                m_NVSWaySensorLenght = 400
            End If
            Return m_NVSWaySensorLenght
        End Get
        Set(ByVal value As Integer)
            m_NVSWaySensorLenght = value
            m_ChangesMade = True
            m_NVSChangesMade = True
        End Set
    End Property

    Public ReadOnly Property isNVSTypeTimeBased() As Boolean
        Get
            Return m_NVSType = eNVSType.Time_WithEndContacts Or m_NVSType = eNVSType.Time_WithoutEndContacts
        End Get
    End Property

    ''' <summary>
    ''' Read-and-clear: returns the pending NVS change flag and resets it, so only the first caller
    ''' after a change sees True. SetNVSChangesMade and the NVS setters raise it again.
    ''' </summary>
    Public ReadOnly Property isNVSChangesMade() As Boolean
        Get
            isNVSChangesMade = m_NVSChangesMade
            m_NVSChangesMade = False
        End Get
    End Property

    Public ReadOnly Property isNVSTypeWayBased() As Boolean
        Get
            Return m_NVSType = eNVSType.Way_WithEndContacts Or m_NVSType = eNVSType.Way_WithoutEndContacts
        End Get
    End Property

    ''' <summary>
    ''' The numeric values are persisted as NVSType and cast back on load.
    ''' </summary>
    Public Enum eNVSType
        Time_WithoutEndContacts = 0
        Way_WithoutEndContacts = 1
        Time_WithEndContacts = 2
        Way_WithEndContacts = 3
    End Enum

    Private m_NVSType As eNVSType = eNVSType.Time_WithoutEndContacts
    Public Property NVSType() As eNVSType
        Get
            Return m_NVSType
        End Get
        Set(ByVal value As eNVSType)
            m_NVSType = value
            m_ChangesMade = True
            m_NVSChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Unit label for NVS inputs: seconds for the time-based types, millimetres for the way-based
    ''' ones.
    ''' </summary>
    Public ReadOnly Property NVSUnitText() As String
        Get
            Select Case m_NVSType
                Case eNVSType.Time_WithEndContacts, eNVSType.Time_WithoutEndContacts
                    Return "Sec."
                Case Else
                    Return "mm"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Reads the backing fields directly rather than the defaulting properties. An unset field
    ''' therefore returns 0 here until NVSCycleTime or NVSWaySensorLenght has been read or set.
    ''' </summary>
    Public ReadOnly Property NVSMaxInputValue() As Double
        Get
            Select Case m_NVSType
                Case eNVSType.Time_WithEndContacts, eNVSType.Time_WithoutEndContacts
                    Return m_NVSCycleTime
                Case Else
                    Return m_NVSWaySensorLenght
            End Select
        End Get
    End Property


    Private m_NVSIsActive As Boolean = False

    Private m_NVSChannels As NVSChannels

    Public ReadOnly Property NVSChannels() As NVSChannels
        Get
            Return m_NVSChannels
        End Get
    End Property



    ''' <summary>
    ''' Resizes the channel list within 0 to CONSTMaxNVSChannels; an equal or out-of-range count
    ''' leaves everything untouched. Shrinking copies the first N channels into a new list. Growing
    ''' appends channels numbered after the current count, so going from 2 to 4 adds channels 3 and
    ''' 4. Both paths raise the change flags.
    ''' </summary>
    Public Function SetNewNVSChannelCount(ByVal NewChannelCount As Integer) As Boolean

        If NewChannelCount = Me.NVSChannels.Count Then Return Nothing
        If NewChannelCount > clsMain.CONSTMaxNVSChannels Or NewChannelCount < 0 Then Return Nothing

        If NewChannelCount < m_NVSChannels.Count Then
            Dim chns As NVSChannels = New NVSChannels
            For i As Integer = 0 To NewChannelCount - 1
                chns.Add(m_NVSChannels(i))
            Next
            m_NVSChannels = chns
        Else
            Dim c As Integer = m_NVSChannels.Count
            For i As Integer = 1 To NewChannelCount - c
                Dim newChan As NVSChannel = New NVSChannel(Me, c + i)
                m_NVSChannels.Add(newChan)
            Next
        End If
        m_ChangesMade = True
        m_NVSChangesMade = True
    End Function

#End Region
    ''' <summary>
    ''' Derives one tool status from the zones' diagnostic states, checking in a fixed order. The
    ''' order is: all not done, any Part1 failure, all Part1 OK, any Part2 failure, all Part2 OK
    ''' with inactive zones counted as passed, then all at least Part1 OK, else Undefined. The
    ''' failure checks must come before the partial-success checks so a failure wins. With no zones
    ''' the first check matches and gives DiagNotDone. Example: three active zones at Part1NoError,
    ''' Part2NoError and Part2NoError pass none of the first five checks and end as Part1OK through
    ''' the last one.
    ''' </summary>
    Public ReadOnly Property DiagnosticStatus() As eToolDiagStatus
        Get
            Dim cntZonesDiagNotDone As Integer = 0
            cntZonesDiagNotDone = 0
            For Each Z As Zone In Me.Zones
                If Z.Diagnostic.Status = eZoneDiagStatus.zdeDiagNotDone Then
                    cntZonesDiagNotDone += 1
                End If
            Next
            If cntZonesDiagNotDone = Me.Zones.Count Then
                DiagnosticStatus = eToolDiagStatus.DiagNotDone
                Exit Property
            End If

            cntZonesDiagNotDone = 0
            For Each Z As Zone In Me.Zones
                ' Statuses strictly between not-done and Part1NoError count as Part1 failures;
                ' this relies on the numeric order of the zone status enum.
                If Z.Diagnostic.Status > eZoneDiagStatus.zdeDiagNotDone And Z.Diagnostic.Status < eZoneDiagStatus.zdePart1NoError Then
                    cntZonesDiagNotDone += 1
                    Exit For
                End If
            Next
            If cntZonesDiagNotDone > 0 Then
                DiagnosticStatus = eToolDiagStatus.Part1Failed
                Exit Property
            End If

            cntZonesDiagNotDone = 0
            For Each Z As Zone In Me.Zones
                If Z.Diagnostic.Status = eZoneDiagStatus.zdePart1NoError Then
                    cntZonesDiagNotDone += 1
                End If
            Next
            If cntZonesDiagNotDone = Me.Zones.Count Then
                DiagnosticStatus = eToolDiagStatus.Part1OK
                Exit Property
            End If

            cntZonesDiagNotDone = 0
            For Each Z As Zone In Me.Zones
                If Z.Diagnostic.Status > eZoneDiagStatus.zdePart1NoError And Z.Diagnostic.Status < eZoneDiagStatus.zdePart2NoError Then
                    cntZonesDiagNotDone += 1
                    Exit For
                End If
            Next
            If cntZonesDiagNotDone > 0 Then
                DiagnosticStatus = eToolDiagStatus.Part2Failed
                Exit Property
            End If

            cntZonesDiagNotDone = 0
            For Each Z As Zone In Me.Zones
                ' Inactive zones count as passed here, so an unused zone cannot hold the tool
                ' below Part2OK.
                If Z.Diagnostic.Status = eZoneDiagStatus.zdePart2NoError Or Z.isActiv = False Then
                    cntZonesDiagNotDone += 1
                End If
            Next
            If cntZonesDiagNotDone = Me.Zones.Count Then
                DiagnosticStatus = eToolDiagStatus.Part2OK
                Exit Property
            End If

            'This case may happen and have to be accept
            cntZonesDiagNotDone = 0
            ' Covers a mix of Part1 and Part2 successes, which is reported as the lower level,
            ' Part1OK.
            For Each Z As Zone In Me.Zones
                If Z.Diagnostic.Status >= eZoneDiagStatus.zdePart1NoError Then
                    cntZonesDiagNotDone += 1
                End If
            Next
            If cntZonesDiagNotDone = Me.Zones.Count Then
                DiagnosticStatus = eToolDiagStatus.Part1OK
                Exit Property
            End If

            Return eToolDiagStatus.Undefined
        End Get
    End Property

    ''' <summary>
    ''' With CheckOnly, which is the default, it only reports whether the export can be written
    ''' without replacing a file: True when no .FDF of that name exists yet. Otherwise it stamps the
    ''' diagnostic time and saves, so the file carries the diagnostic attributes. It then copies the
    ''' file to the stick or, without a stick, sends its text to the tool server. Returns False when
    ''' neither target is available.
    ''' </summary>
    Public Function ExportDiagnosticReport(Optional ByVal CheckOnly As Boolean = True) As Boolean
        Try
            If clsMain.isUSBStickAvailable = True Or clsMain.Base.Tools.isToolServerAvailable = True Then
                Dim fiDiagFile As New FileInfo(Path.Combine(clsMain.GetUSBDirName, Name & ".FDF"))

                If CheckOnly = True Then
                    Return Not fiDiagFile.Exists
                Else
                    If fiDiagFile.Exists Then
                        fiDiagFile.Delete()
                    End If

                    ' Must come before Save, because Save only writes the diagnostic attributes
                    ' once this stamp is set.
                    m_DiagnosticDateTime = Now
                    Save()

                    If clsMain.isUSBStickAvailable = True Then
                        m_File.CopyTo(fiDiagFile.FullName, True)
                    Else
                        Dim str As String = System.IO.File.ReadAllText(m_File.FullName)
                        clsMain.Base.ToolClient.SendGraphToServer(Name & ".FDF", str)
                    End If
                End If
                Return True
            End If
            Return False
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' As in ExportDiagnosticReport, CheckOnly only tests for an existing target file. A stick
    ''' takes priority over the server: with a stick the CSV is written there, otherwise the same
    ''' text goes to the server and that call's result is returned. Any exception gives False.
    ''' </summary>
    Public Function ExportCurveData(Optional ByVal CheckOnly As Boolean = True) As Boolean
        Try
            If clsMain.isUSBStickAvailable = True Then

                Dim fiCurveFile As New FileInfo(Path.Combine(clsMain.GetUSBDirName, Name & "_CURVE_DATA.CSV"))

                If CheckOnly = True Then
                    Return Not fiCurveFile.Exists
                Else
                    If fiCurveFile.Exists Then
                        fiCurveFile.Delete()
                    End If


                    Dim Line As String = "Zones;"

                    ' AppendText creates the file, since any older one was deleted just above. The
                    ' Finally closes the writer even when building or writing fails.
                    Dim sw As StreamWriter = fiCurveFile.AppendText()
                    Try
                        sw.Write(BuildLines())
                        sw.Flush()
                    Finally
                        sw.Close()
                    End Try
                End If
                Return True
            ElseIf clsMain.Base.Tools.isToolServerAvailable = True Then
                Return clsMain.Base.ToolClient.SendGraphToServer(Name & "_CURVE_DATA.CSV", BuildLines)
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the semicolon-separated curve export. It writes a caption line, a blank line and a
    ''' header line, then 3600 rows for seconds 0 to 3599 with the set point, actual temperature and
    ''' rate level of each active zone. Every loop uses the same isActiv test so headers and values
    ''' stay aligned.
    ''' </summary>
    Private Function BuildLines() As String
        ' The capacity is a rough guess of 12 characters per zone for each of 3600 rows plus
        ' slack; it only spares the buffer from regrowing.
        Dim bs As New Text.StringBuilder(Me.Zones.Count * 3600 * 12 + 1000)
        Dim ZoneLine As String = "Zones;"
        With bs
            For Each z As Zone In Me.Zones
                If z.isActiv Then
                    ' Each caption is followed by three separators so it sits over its
                    ' three-column block: active zones A and B give "Zones;A;;;B;;;".
                    ZoneLine &= z.Caption & ";" & ";" & ";"
                End If
            Next
            .AppendLine(ZoneLine)
            .AppendLine("")
            ZoneLine = "Second;"
            For Each z As Zone In Me.Zones
                If z.isActiv Then
                    ZoneLine &= "T-SET " & z.No.ToString & ";"
                    ZoneLine &= "T-CUR " & z.No.ToString & ";"
                    ZoneLine &= "Y-RAT " & z.No.ToString & ";"
                End If
            Next
            .AppendLine(ZoneLine)

            ' Works on a clone of the current culture's format, so the decimal comma applies to
            ' this export only; 12.5 is written as 12,5, which is why fields are separated by
            ' semicolons.
            Dim NFI  As Globalization.NumberFormatInfo = CType(System.Globalization.NumberFormatInfo.CurrentInfo.Clone, Globalization.NumberFormatInfo)
            NFI.NaNSymbol = "NaN"
            NFI.NumberDecimalSeparator = ","


            For i As Integer = 0 To 3599
                ' Pumps the Windows Forms message loop every 100 rows so the UI stays responsive
                ' during the long build.
                If i Mod 100 = 0 Then System.Windows.Forms.Application.DoEvents()
                .Append(i.ToString)
                .Append(";")
                For Each z As Zone In Me.Zones
                    If z.isActiv Then
                        .Append(z.GetLongTermStorageValue(eLongTermEntryTyp.TempSetPoint, i).ToString(NFI))
                        .Append(";")
                        .Append(z.GetLongTermStorageValue(eLongTermEntryTyp.TempActual, i).ToString(NFI))
                        .Append(";")
                        .Append(z.GetLongTermStorageValue(eLongTermEntryTyp.RateLevelActual, i).ToString(NFI))
                        .Append(";")
                    End If
                Next
                .AppendLine("")
            Next
        End With
        Return bs.ToString
    End Function

    ''' <summary>
    ''' Creates a new, unsaved tool with the device's full zone count, numbered from 1, and ten
    ''' groups. The file path is ToolsPath\Name.FTF, but nothing is written until Save.
    ''' </summary>
    Public Sub New(ByVal Name As String, Optional ByVal isDocuTool As Boolean = False)
        m_File = New FileInfo(Path.Combine(clsMain.ToolsPath.FullName, Name & ".FTF"))
        m_Name = Name

        m_Zones = New Zones
        m_Groups = New Groups

        m_Username = ""
        m_Comment = ""
        m_PowerInstalled = 0
        m_HeatThroughingTime = 0
        m_StartupPowerReduction = 100
        m_RFID = ""

        m_LogBook = New LogBook(Me)
        m_NVSChannels = New NVSChannels

        m_DMSData = New DMSData
        For i As Integer = 1 To clsMain.Base.SystemSettings.DeviceZoneCount
            Me.m_Zones.Add(New Zone(Me, i))
        Next

        ' Ten group keys; the list skips I, so the tenth group is K.
        Dim GroupNames() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "J", "K"}

        For Each GrpName As String In GroupNames
            m_Groups.Add(New Group(Me, GrpName))
        Next

        ' An upper bound of 9 yields ten empty slots, indices 0 to 9, for Picture1 to Picture10.
        ReDim m_PictureNames(9)

        m_KilowattHours = 0

        ' A fresh tool counts as changed so it gets saved.
        m_ChangesMade = True
    End Sub

    ''' <summary>
    ''' Raises only the flag read by isNVSChangesMade and leaves m_ChangesMade alone.
    ''' </summary>
    Friend Sub SetNVSChangesMade()
        m_NVSChangesMade = True
    End Sub

    ''' <summary>
    ''' Loads a tool from its XML file. Defaults are set first, so attributes missing from the file
    ''' keep them. The reader walks the whole document: attributes of the TOOL element fill the
    ''' settings, and each ZONE, GROUP, NVSCHANNEL and DMSCHANNEL element passes the shared reader
    ''' to the child constructor or the DMS data. Any failure closes the reader, deletes the tool
    ''' file and throws a wrapping exception, so callers must expect the file to be gone afterwards.
    ''' </summary>
    Public Sub New(ByVal ToolFile As FileInfo, Optional ByVal isDocuTool As Boolean = False)
        m_File = ToolFile

        m_Zones = New Zones
        m_Groups = New Groups

        m_Name = Name
        m_Username = ""
        m_Comment = ""
        m_PowerInstalled = 0
        m_HeatCurrentAlarmBand = 25
        m_BoostTime = 0
        m_TempUpperLevel = 10
        m_TempLowerLevel = 10
        m_MaxTemp = 500
        m_ReductionTemp = 100
        m_ReductionTime = 2
        m_OriginalZoneCount = 0
        m_HeatThroughingTime = 0
        m_StartupPowerReduction = 100
        m_RFID = ""

        m_LogBook = New LogBook(Me)
        m_NVSChannels = New NVSChannels

        m_DMSData = New DMSData

        Dim xtr As XmlReader = Nothing
        Try
            Dim textReader As New XmlTextReader(m_File.FullName)
            ' With no resolver the reader does not fetch external entities or DTDs.
            textReader.XmlResolver = Nothing
            xtr = textReader
            With xtr
                Do While (.Read())
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            ' Element names are compared upper-cased, so Save's mixed-case names
                            ' such as Tool and Zones still match.
                            Select Case .Name.ToUpper
                                Case "TOOL"
                                    ' Each pass moves to the next attribute and matches its
                                    ' upper-cased name; the cases written as a string with
                                    ' .ToUpper follow the same rule.
                                    For i As Integer = 0 To .AttributeCount
                                        .MoveToNextAttribute()
                                        Select Case .Name.ToUpper
                                            Case "NAME"
                                                m_Name = .Value
                                            Case "MATERIAL"
                                                m_Material = .Value
                                            Case "USERNAME"
                                                m_Username = .Value
                                            Case "COMMENT"
                                                m_Comment = .Value
                                            Case "INSTALLEDPOWER"
                                                m_PowerInstalled = clsMain.StringToDouble(.Value)
                                            Case "MAXTEMP"
                                                m_MaxTemp = clsMain.StringToDouble(.Value)
                                            Case "MINTEMP"
                                                m_MinTemp = clsMain.StringToDouble(.Value)
                                            Case "INDOORTEMP"
                                                m_IndoorTemp = clsMain.StringToDouble(.Value)
                                            Case "REDUCTION"
                                                m_ReductionTemp = clsMain.StringToDouble(.Value)
                                            Case "REDUCTIONTIME"
                                                m_ReductionTime = CInt(.Value)
                                            Case "SWITCHOFFTIME"
                                                m_SwitchOffDelay = CInt(.Value)
                                            Case "BOOSTTIME"
                                                m_BoostTime = CInt(clsMain.StringToDouble(.Value))
                                            Case "TEMPUPPERLEVEL"
                                                m_TempUpperLevel = clsMain.StringToDouble(.Value)
                                            Case "TEMPLOWERLEVEL"
                                                m_TempLowerLevel = clsMain.StringToDouble(.Value)
                                            Case "AUTOADAPTION"
                                                m_AutoAdaption = (.Value.ToUpper = Boolean.TrueString.ToUpper)
                                            Case "HEATTHROUGHTIME"
                                                m_HeatThroughingTime = CInt(.Value)
                                            Case "HEATUPSYNCHRONIZATION"  'Alt bis Version 1.05 
                                                ' Legacy boolean attribute: True, in any letter
                                                ' case, maps to ZoneSynchronisation and anything
                                                ' else to Standard. If a file also has HEATUPTYPE,
                                                ' whichever attribute comes later wins.
                                                If .Value.ToUpper = Boolean.TrueString.ToUpper Then m_HeatupType = eHeatupType.ZoneSynchronisation Else m_HeatupType = eHeatupType.Standard
                                            Case "HEATUPTYPE"
                                                ' CType from a String goes through numeric
                                                ' conversion, so "2" becomes GroupHeatupForward.
                                                m_HeatupType = CType(.Value, eHeatupType)
                                            Case "RFID"
                                                ' A numeric RFID equal to zero, such as "0000", is
                                                ' stored as empty and so counts as no RFID. Any
                                                ' other value is kept verbatim, including leading
                                                ' zeros.
                                                If IsNumeric(.Value) Then
                                                    If CLng(.Value) = 0 Then
                                                        m_RFID = ""
                                                    Else
                                                        m_RFID = .Value
                                                    End If
                                                Else
                                                    m_RFID = .Value
                                                End If

                                            Case "HEATCURRENTALARMBAND"
                                                m_HeatCurrentAlarmBand = CInt(.Value)
                                            Case "RATELEVELBORDER"
                                                m_RateLevelBorder = CInt(.Value)
                                            Case "STARTUPTIME"
                                                m_StartupTime = CInt(.Value)
                                            Case "StartupPowerReduction".ToUpper
                                                m_StartupPowerReduction = CInt(.Value)
                                            Case "PARAMETERP"
                                                m_Parameter_P = CDbl(.Value)
                                            Case "PARAMETERI"
                                                m_Parameter_I = CDbl(.Value)
                                            Case "PARAMETERD"
                                                m_Parameter_D = CDbl(.Value)

                                            Case "NVSTYPE"
                                                m_NVSType = CType(.Value, eNVSType)
                                            Case "NVSWAYSENSORLENGHT"
                                                m_NVSWaySensorLenght = CInt(.Value)
                                            Case "NVSCYCLETIME"
                                                m_NVSCycleTime = CInt(.Value)
                                            Case "NVSACTIVE"
                                                m_NVSIsActive = CBool(.Value)
                                            Case "DiagnosticDeviceType".ToUpper
                                                If isDocuTool = True Then m_DocuDiagnosticDeviceType = .Value
                                            Case "DiagnosticDeviceSerialNumber".ToUpper
                                                If isDocuTool = True Then m_DocuDiagnosticDeviceSerialNumber = .Value
                                            Case "DiagnosticStatus".ToUpper
                                                If isDocuTool = True Then m_DocuDiagnosticStatus = CInt(.Value)
                                            Case "DiagnosticDateTime".ToUpper
                                                If isDocuTool = True Then m_DocuDiagnosticDateTime = .Value
                                            Case "SoftwareVersion".ToUpper
                                                m_SoftwareVersion = .Value
                                            Case "DMSChannelCount".ToUpper
                                                m_DMSData.ChannelCount = CInt(.Value)
                                            Case "DMSCycleTime".ToUpper
                                                m_DMSData.CycleTime = CInt(.Value)
                                            Case "DMSMaxPressure".ToUpper
                                                m_DMSData.MaxPressure = CInt(.Value)
                                            Case "InvertDMSAlarm".ToUpper
                                                m_DMSData.InvertAlarm = CBool(.Value)
                                            Case "MaximumBadCount".ToUpper
                                                m_DMSData.MaximumBadCountPercentage = CInt(.Value)
                                            Case "MaximumBadCountReferenceCount".ToUpper
                                                m_DMSData.MaximumBadCountReferenceCount = CInt(.Value)
                                            Case "Voltage".ToUpper
                                                m_Voltage = CInt(.Value)
                                            Case "SGMReadyTime".ToUpper
                                                m_SGMReadyTime = CInt(.Value)

                                        End Select
                                        ' Runs for every attribute after the Select. "Picture3"
                                        ' fills slot 2, and numbers outside 1 to 10 are ignored. A
                                        ' non-numeric suffix makes CInt throw, which fails the
                                        ' whole load.
                                        If .Name.Length > 7 AndAlso .Name.ToUpper.Substring(0, 7) = "PICTURE" Then
                                            Dim PictureNo As Integer = CInt(.Name.Substring(7))
                                            If PictureNo >= 1 And PictureNo <= 10 Then
                                                m_PictureNames(PictureNo - 1) = .Value
                                            End If
                                        End If

                                    Next
                                Case "ZONE"
                                    ' Counted before the cap, so a file with 24 zones loaded on a
                                    ' 16-zone device keeps 16 zones but reports OriginalZoneCount
                                    ' 24.
                                    m_OriginalZoneCount += 1
                                    If m_Zones.Count < clsMain.Base.SystemSettings.DeviceZoneCount Then m_Zones.Add(New Zone(Me, xtr, isDocuTool))
                                Case "GROUP"
                                    m_Groups.Add(New Group(Me, xtr))
                                Case "NVSCHANNEL"
                                    m_NVSChannels.Add(New NVSChannel(Me, xtr))
                                Case "DMSCHANNEL"
                                    m_DMSData.AddChannel(xtr)
                            End Select
                    End Select
                Loop
                .Close()
            End With
            ' A missing or zero InstalledPower is replaced by the sum from
            ' CalculateToolPowerInstalled. That call raises m_ChangesMade, which is cleared again
            ' below.
            If m_PowerInstalled = 0 Then CalculateToolPowerInstalled()

            m_KilowattHours = 0


            ' Cleared last because the power calculation above may have raised it; a freshly
            ' loaded tool counts as unchanged.
            m_ChangesMade = False
        Catch ex As Exception
            If Not xtr Is Nothing Then xtr.Close()
            ' The tool file is deleted before the exception is thrown, so a second load of the
            ' same name finds no file.
            If m_File.Exists Then m_File.Delete()
            Throw New Exception("Error loading tool '" & ToolFile.Name & "'.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the tool to Name.tmp first and then replaces the real file. The old file is copied to
    ''' Name.bak and deleted, and the temp file is copied into place and removed, so until the final
    ''' copy completes either the old file or its .bak copy exists. The Tool element carries all
    ''' settings as attributes and is followed by Zones, Groups, NVSChannels and DMSChannels
    ''' containers, each filled by the children's own Save.
    ''' </summary>
    Public Sub Save()
        Dim f As FileInfo = New FileInfo(Path.Combine(clsMain.ToolsPath.FullName, m_Name & ".tmp"))
        If f.Exists Then f.Delete()

        Dim xtw As XmlTextWriter = New XmlTextWriter(f.FullName, System.Text.Encoding.UTF8)

        With xtw
            .Indentation = 8
            .IndentChar = " "c
            .WriteStartDocument()
            .WriteStartElement("telroZo")
            .WriteAttributeString("Version", "1")
            .WriteStartElement("Tool")
            .WriteAttributeString("Name", m_Name)
            .WriteAttributeString("Material", m_Material)
            .WriteAttributeString("UserName", m_Username)
            .WriteAttributeString("Comment", m_Comment)
            ' An installed power below 0.1 is treated as unset, and the value computed from the
            ' zones' installed currents is written instead; the field itself is not changed.
            If m_PowerInstalled < 0.1 Then
                .WriteAttributeString("InstalledPower", clsMain.DoubleToString(PowerActualInstalled))
            Else
                .WriteAttributeString("InstalledPower", clsMain.DoubleToString(m_PowerInstalled))
            End If
            ' The voltage written is the system's current mains voltage, not the value read into
            ' m_Voltage.
            .WriteAttributeString("Voltage", clsMain.Base.SystemSettings.MainsVoltage)
            .WriteAttributeString("MaxTemp", m_MaxTemp.ToString)
            .WriteAttributeString("MinTemp", m_MinTemp.ToString)
            .WriteAttributeString("IndoorTemp", m_IndoorTemp.ToString)
            .WriteAttributeString("Reduction", clsMain.DoubleToString(m_ReductionTemp))
            .WriteAttributeString("ReductionTime", m_ReductionTime.ToString)
            .WriteAttributeString("SwitchOffTime", m_SwitchOffDelay.ToString)
            .WriteAttributeString("BoostTemp", clsMain.DoubleToString(m_BoostTime))
            .WriteAttributeString("BoostTime", m_BoostTime.ToString)
            .WriteAttributeString("TempUpperLevel", clsMain.DoubleToString(m_TempUpperLevel))
            .WriteAttributeString("TempLowerLevel", clsMain.DoubleToString(m_TempLowerLevel))
            .WriteAttributeString("AutoAdaption", m_AutoAdaption.ToString)
            .WriteAttributeString("RFID", m_RFID)
            .WriteAttributeString("HeatupType", CInt(m_HeatupType).ToString)
            .WriteAttributeString("HeatCurrentAlarmband", m_HeatCurrentAlarmBand.ToString)
            .WriteAttributeString("HeatThroughTime", m_HeatThroughingTime.ToString)
            .WriteAttributeString("RateLevelBorder", m_RateLevelBorder.ToString)
            .WriteAttributeString("StartupTime", m_StartupTime.ToString)
            .WriteAttributeString("StartupPowerReduction", m_StartupPowerReduction.ToString)
            .WriteAttributeString("ParameterP", clsMain.DoubleToString(m_Parameter_P))
            .WriteAttributeString("ParameterI", m_Parameter_I.ToString)
            .WriteAttributeString("ParameterD", m_Parameter_D.ToString)

            ' Only after ExportDiagnosticReport has stamped the time. The time is stored as a
            ' Windows file-time number, and the status is DiagnosticStatus as derived at save
            ' time.
            If m_DiagnosticDateTime <> Date.MinValue Then
                .WriteAttributeString("DiagnosticDeviceType", "TelroZo")
                .WriteAttributeString("DiagnosticDeviceSerialNumber", clsMain.Base.SystemSettings.SerialNumber)
                .WriteAttributeString("DiagnosticStatus", CInt(DiagnosticStatus).ToString)
                .WriteAttributeString("DiagnosticDateTime", m_DiagnosticDateTime.ToFileTime.ToString)
            End If

            For i As Integer = 1 To 10
                .WriteAttributeString("Picture" & i.ToString, m_PictureNames(i - 1))
            Next

            .WriteAttributeString("NVSActive", m_NVSIsActive.ToString)
            .WriteAttributeString("NVSType", CInt(m_NVSType).ToString)
            .WriteAttributeString("NVSWaySensorLenght", m_NVSWaySensorLenght.ToString)
            .WriteAttributeString("NVSCycleTime", m_NVSCycleTime.ToString)

            ' Records the running software version, not the value loaded into m_SoftwareVersion.
            .WriteAttributeString("SoftwareVersion", SellatorBase.SoftwareVersion)

            .WriteAttributeString("DMSChannelCount", m_DMSData.ChannelCount.ToString)
            .WriteAttributeString("DMSCycleTime", m_DMSData.CycleTime.ToString)
            .WriteAttributeString("DMSMaxPressure", m_DMSData.MaxPressure.ToString)
            .WriteAttributeString("InvertDMSAlarm", m_DMSData.InvertAlarm)
            .WriteAttributeString("MaximumBadCount", m_DMSData.MaximumBadCountPercentage)
            .WriteAttributeString("MaximumBadCountReferenceCount", m_DMSData.MaximumBadCountReferenceCount)
            .WriteAttributeString("SGMReadyTime", m_SGMReadyTime)

            .WriteEndElement()

            .WriteStartElement("Zones")
            ' Children are written in list order, so on reload zones, groups and channels come
            ' back in the same order.
            For i As Integer = 1 To m_Zones.Count
                m_Zones(i - 1).Save(xtw)
            Next
            .WriteEndElement()

            .WriteStartElement("Groups")
            For i As Integer = 1 To m_Groups.Count
                m_Groups(i - 1).Save(xtw)
            Next
            .WriteEndElement()

            .WriteStartElement("NVSChannels")
            For i As Integer = 1 To m_NVSChannels.Count
                m_NVSChannels(i - 1).Save(xtw)
            Next
            .WriteEndElement()

            .WriteStartElement("DMSChannels")
            For i As Integer = 1 To m_DMSData.Channels.Count
                m_DMSData.Channels(i - 1).Save(xtw)
            Next
            .WriteEndElement()

            .WriteEndElement()
            .WriteEndDocument()
            .Close()
        End With

        Dim fiBackup As New FileInfo(Path.Combine(clsMain.ToolsPath.FullName, m_Name & ".bak"))
        If fiBackup.Exists Then fiBackup.Delete()

        If m_File.Exists Then
            m_File.CopyTo(fiBackup.FullName)
            m_File.Delete()
        End If
        f.CopyTo(m_File.FullName)
        f.Delete()
        m_ChangesMade = False
    End Sub

    ''' <summary>
    ''' With CheckOnly it writes nothing and returns False if NewName.FTF already exists, True
    ''' otherwise. Otherwise it saves this tool and copies its file under the new name, then loads,
    ''' renames and saves that copy so its Name attribute matches. This tool keeps its own name and
    ''' file. The copy does not overwrite, so callers check first with CheckOnly.
    ''' </summary>
    Public Function SaveAs(ByVal NewName As String, ByVal CheckOnly As Boolean) As Boolean
        Dim NewFileName As String = Path.Combine(clsMain.ToolsPath.FullName, NewName & ".FTF")
        If System.IO.File.Exists(NewFileName) And CheckOnly = True Then Return False
        If CheckOnly = True Then Return True
        Me.Save()
        m_File.CopyTo(NewFileName)
        Dim TempTool As New Tool(New FileInfo(NewFileName))
        TempTool.SetNewName(NewName)
        TempTool.Save()
        Return True
    End Function

    ''' <summary>
    ''' Sums current set point times mains voltage over the active zones, so set points 5 and 3 at
    ''' 230 give 1840. It overwrites the stored installed power and marks the tool changed.
    ''' </summary>
    Friend Sub CalculateToolPowerInstalled()
        Dim PowerSum As Double = 0

        For Each z As Zone In m_Zones
            If z.isActiv = True Then
                PowerSum += (z.CurrentSetPoint * clsMain.Base.SystemSettings.MainsVoltage)
            End If
        Next
        m_PowerInstalled = PowerSum
        m_ChangesMade = True
    End Sub

    Public ReadOnly Property Logbook() As LogBook
        Get
            Return m_LogBook
        End Get
    End Property

    ''' <summary>
    ''' Default property, so tool(3) gives the full path of Picture3 inside PicturePath. It returns
    ''' "" when the number is outside 1 to 10 or no picture is set. Reading a defined picture
    ''' creates the picture folder if it is missing.
    ''' </summary>
    Default ReadOnly Property GetPictureFileName(ByVal PicNo As Integer) As String
        Get
            If PicNo >= 1 And PicNo <= 10 Then
                If m_PictureNames(PicNo - 1) <> "" Then
                    Return Path.Combine(PicturePath.FullName, m_PictureNames(PicNo - 1))
                End If
                Return ""
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' A folder named after the tool inside ToolsPath. It is created on access when missing, so
    ''' even read-only callers can create it.
    ''' </summary>
    Public ReadOnly Property PicturePath() As DirectoryInfo
        Get
            Dim Dir As New DirectoryInfo(Path.Combine(clsMain.ToolsPath.FullName, Name))

            If Dir.Exists = False Then
                Dir.Create()
            End If

            PicturePath = Dir
        End Get
    End Property

    ''' <summary>
    ''' An empty source name clears slot PicNo. Otherwise the file is copied into PicturePath under
    ''' its own name, unless a file of that name is already there, which is then kept, and that name
    ''' is recorded. Returns True only when a picture is stored; clearing and an out-of-range number
    ''' return False through Return Nothing.
    ''' </summary>
    Public Function DefinePicture(ByVal SourceImageFileName As String, ByVal PicNo As Integer) As Boolean
        If PicNo >= 1 And PicNo <= 10 Then

            If SourceImageFileName = "" Then
                m_PictureNames(PicNo - 1) = ""
                m_ChangesMade = True
                Return Nothing
            End If

            Dim fi As New FileInfo(SourceImageFileName)

            If File.Exists(Path.Combine(PicturePath.FullName, fi.Name)) = False Then
                fi.CopyTo(Path.Combine(PicturePath.FullName, fi.Name), True)
            End If
            m_PictureNames(PicNo - 1) = fi.Name
            m_ChangesMade = True
            fi = Nothing
            Return True
        End If
        Return Nothing
    End Function

    Public Function isPictureDefined(ByVal PicNo As Integer) As Boolean
        If PicNo >= 1 And PicNo <= 10 Then
            If m_PictureNames(PicNo - 1) <> "" Then Return True
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when any of the ten slots holds a name; the scan stops at the first one.
    ''' </summary>
    Public ReadOnly Property isLeastOnePictureViewDefined() As Boolean
        Get
            isLeastOnePictureViewDefined = False
            For i As Integer = 1 To 10
                If isPictureDefined(i) Then
                    isLeastOnePictureViewDefined = True
                    Exit For
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Only the default tool is reset. Every zone takes the tool's Parameter_P, Parameter_I and
    ''' Parameter_D and has its set points, boost, name and rate level error cleared and its
    ''' reduction set to 100. Each zone also becomes its own parallel zone. Other tools are left
    ''' untouched.
    ''' </summary>
    Public Sub ResetZoneValues()
        If isDefaultTool = True Then
            For Each z As Zone In Me.Zones
                With z
                    .Parameter_P = Parameter_P
                    .Parameter_I = Parameter_I
                    .Parameter_D = Parameter_D
                    .CurrentSetPoint = 0
                    .TempReduction = 100
                    .TempBoost = 0
                    .TempSetPoint = 0
                    .ParallelZoneNo = .No
                    .Name = ""
                    .RateLevelError = 0
                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Delegates to each zone's diagnostic object; the tool-level status is always derived from the
    ''' zones, so nothing is stored here to clear.
    ''' </summary>
    Public Sub ResetDiagStatus()
        For Each z As Zone In Me.Zones
            z.Diagnostic.ResetStatus()
        Next
    End Sub


    ''' <summary>
    ''' Ends a temporary edit session, but the zones are only touched when at least one zone reports
    ''' a temporary change. All zone flags are then cleared. Without SaveUserUserValues, every
    ''' zone's set point is restored from TemporaryTempSetPoint. With it, the edited values stay and
    ''' the tool is marked changed so they get saved.
    ''' </summary>
    Public Sub ResetTemporaryChangesMadeFlag(Optional ByVal SaveUserUserValues = False)
        If TemporaryChangesMade = True Then
            For Each z As Zone In Me.Zones
                z.TemporaryChangesMade = False

                If Not SaveUserUserValues Then
                    z.TempSetPoint = z.TemporaryTempSetPoint
                End If
            Next
        End If
        If SaveUserUserValues = True Then m_ChangesMade = True

    End Sub

    ''' <summary>
    ''' True as soon as any zone, active or not, reports a temporary change.
    ''' </summary>
    ReadOnly Property TemporaryChangesMade() As Boolean
        Get
            Dim cnt As Integer = 0
            For Each z As Zone In Me.Zones
                If z.TemporaryChangesMade = True Then
                    TemporaryChangesMade = True
                    Exit Property
                End If
            Next
            TemporaryChangesMade = False
        End Get
    End Property

    ''' <summary>
    ''' True when the tool's own flag is set or any zone, group or NVS channel reports changes, or
    ''' the DMS data does. The scans stop at the first hit, and the DMS check runs in every case.
    ''' </summary>
    ReadOnly Property ChangesMade() As Boolean
        Get
            If m_ChangesMade = True Then Return True
            Dim cnt As Integer = 0
            For Each z As Zone In m_Zones
                If z.ChangesMade = True Then
                    cnt += 1
                    Exit For
                End If
            Next

            If cnt = 0 Then
                For Each g As Group In m_Groups
                    If g.ChangesMade = True Then
                        cnt += 1
                        Exit For
                    End If
                Next
            End If

            If cnt = 0 Then
                For Each c As NVSChannel In m_NVSChannels
                    If c.ChangesMade Then
                        cnt += 1
                        Exit For
                    End If
                Next
            End If

            If m_DMSData.ChangesMade = True Then cnt += 1

            ChangesMade = (cnt > 0)
        End Get
    End Property

    ''' <summary>
    ''' A tool loaded from a file starts at 25 when the attribute is missing, while a fresh tool
    ''' starts at 0.
    ''' </summary>
    Public Property HeatCurrentAlarmBand() As Integer
        Get
            Return m_HeatCurrentAlarmBand
        End Get
        Set(ByVal Value As Integer)
            m_HeatCurrentAlarmBand = Value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Sums current over the active zones wired to the given phase connector. With hardware
    ''' diagnostic support and no diagnosis running, measured diagnostic currents are used and
    ''' readings of 100 or more are skipped; otherwise installed current values are used. An
    ''' exception stops the loop and returns the sum so far.
    ''' </summary>
    Public Function GetConnectorCurrent(ByVal Connector As ePhaseConnector) As Double
        Dim Current As Double = 0

        Try
            For Each Z As Zone In Me.Zones
                If Z.isActiv = True And Z.Connector(Connector) = True Then
                    If clsMain.Base.Hardware.SupportsHardwareDiagnostic = Device.eHardwareDiagnosticAvailible.Available And clsMain.Base.SystemState.SystemDiagMode <> eSystemDiagMode.DiagnoseInProccess Then
                        If Z.DiagnosticCurrent < 100.0 Then Current += Z.DiagnosticCurrent
                    Else
                        Current += Z.CurrentInstalledValue
                    End If

                End If
            Next
        Catch ex As Exception

        End Try

        Return Current
    End Function

    ''' <summary>
    ''' Built on the clamped MaxTemp, not the raw field.
    ''' </summary>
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

    Public ReadOnly Property IndoorTempDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(IndoorTemp)
        End Get
    End Property

    ''' <summary>
    ''' Reading clamps to clsMain.MaxSensortTemp without changing the stored value. Setting a value
    ''' that differs from the stored one pushes it to every group and marks the tool changed; an
    ''' equal value does nothing.
    ''' </summary>
    Public Property MaxTemp() As Double
        Get
            If m_MaxTemp > clsMain.MaxSensortTemp Then Return clsMain.MaxSensortTemp
            Return m_MaxTemp
        End Get
        Set(ByVal Value As Double)
            If Value <> m_MaxTemp Then
                m_MaxTemp = Value
                For Each g As Group In m_Groups
                    g.MaxTemp = Value
                Next
                m_ChangesMade = True
            End If

        End Set
    End Property


    Public Property IndoorTemp() As Double
        Get
            Return m_IndoorTemp
        End Get
        Set(ByVal Value As Double)
            m_IndoorTemp = Value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' Same propagation to groups as MaxTemp, but without a clamp on read.
    ''' </summary>
    Public Property MinTemp() As Double
        Get
            Return m_MinTemp
        End Get
        Set(ByVal Value As Double)
            If Value <> m_MinTemp Then
                m_MinTemp = Value
                For Each g As Group In m_Groups
                    g.MinTemp = Value
                Next
                m_ChangesMade = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A reduction time of 0 disables the reduction timer; isSwitchOffDelayEnabled reads this on
    ''' the active tool.
    ''' </summary>
    Public ReadOnly Property ReductionTimerEnabled() As Boolean
        Get
            Return Not (m_ReductionTime = 0)
        End Get
    End Property

    Public ReadOnly Property ReductionTempDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTemp(m_ReductionTemp)
        End Get
    End Property

    Public Property ReductionTemp() As Double
        Get
            Return m_ReductionTemp
        End Get
        Set(ByVal Value As Double)
            m_ReductionTemp = Value
            m_ChangesMade = True
        End Set
    End Property
    Public Property ReductionTime() As Integer
        Get
            Return m_ReductionTime
        End Get
        Set(ByVal Value As Integer)
            m_ReductionTime = Value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' A nonzero boost time enables the boost timer.
    ''' </summary>
    Public ReadOnly Property BoostTimerEnabled() As Boolean
        Get
            Return Not (m_BoostTime = 0)
        End Get
    End Property

    Public Property BoostTime() As Integer
        Get
            Return m_BoostTime
        End Get
        Set(ByVal Value As Integer)
            m_BoostTime = Value
            m_ChangesMade = True
        End Set
    End Property
    ''' <summary>
    ''' Converted with GetDisplayTempDiffOnly because the level is a temperature difference, not an
    ''' absolute temperature.
    ''' </summary>
    Public ReadOnly Property TempUpperLevelDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempUpperLevel)
        End Get
    End Property

    ''' <summary>
    ''' A changed value makes each zone reset its upper level so it picks up the new tolerance. An
    ''' equal value does nothing, not even mark the tool changed.
    ''' </summary>
    Public Property TempUpperLevel() As Double
        Get
            Return m_TempUpperLevel
        End Get
        Set(ByVal Value As Double)
            If Value <> m_TempUpperLevel Then
                m_TempUpperLevel = Value
                For Each z As Zone In Me.Zones
                    z.ResetUpperTempLevel()
                Next
                m_ChangesMade = True
            End If
        End Set
    End Property

    Public ReadOnly Property TempLowerLevelDisplay() As Double
        Get
            Return clsMain.Base.GetDisplayTempDiffOnly(m_TempLowerLevel)
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as TempUpperLevel, using each zone's lower-level reset.
    ''' </summary>
    Public Property TempLowerLevel() As Double
        Get
            Return m_TempLowerLevel
        End Get
        Set(ByVal Value As Double)
            If Value <> m_TempLowerLevel Then
                m_TempLowerLevel = Value
                For Each z As Zone In Me.Zones
                    z.ResetLowerTempLevel()
                Next
                m_ChangesMade = True
            End If
        End Set
    End Property

    Public Property AutoAdaption() As Boolean
        Get
            Return m_AutoAdaption
        End Get
        Set(ByVal Value As Boolean)
            m_AutoAdaption = Value
            m_ChangesMade = True
        End Set
    End Property

    Public Property HeatupType() As eHeatupType
        Get
            Return m_HeatupType
        End Get
        Set(ByVal Value As eHeatupType)
            m_HeatupType = Value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Runtime-only stage counter: it is not saved and does not flag changes.
    ''' </summary>
    Public Property ActualHeatupForwardLevel() As Integer
        Get
            Return m_ActualHeatupForwarLevel
        End Get
        Set(ByVal Value As Integer)
            m_ActualHeatupForwarLevel = Value
        End Set
    End Property

    Public Property HeatThroughStartTime() As Date
        Get
            Return m_HeatThroughStartTime
        End Get
        Set(ByVal Value As Date)
            m_HeatThroughStartTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Remaining heat-through time as mm:ss: HeatThroughingTimeSeconds minus the seconds since
    ''' HeatThroughStartTime. With 330 seconds left it shows "05:30"; the format has no hours, so
    ''' 3700 seconds shows "01:40". Once the time has run out, adding negative seconds to
    ''' DateTime.MinValue throws and the catch returns "".
    ''' </summary>
    Public ReadOnly Property HeatThroughRemainingPeriodString() As String
        Get
            If m_HeatThroughingTime = 0 Then Return ""
            Try
                Dim Remain As Integer = Me.HeatThroughingTimeSeconds - Abs(DateDiff(DateInterval.Second, m_HeatThroughStartTime, Now))
                Dim d As DateTime = DateTime.MinValue
                d = d.AddSeconds(Remain)
                Return d.ToString("mm:ss")
            Catch ex As Exception
                Return ""
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Every zone's manual rate level above the new border is lowered to it, for example 80 to 60.
    ''' Only a changed value is pushed to the groups, while the tool is marked changed either way.
    ''' </summary>
    Public Property RateLevelBorder() As Integer
        Get
            Return m_RateLevelBorder
        End Get
        Set(ByVal Value As Integer)
            Dim Changes As Boolean = (Not Value = m_RateLevelBorder)
            m_RateLevelBorder = Value
            For Each z As Zone In Me.Zones
                If z.RateLevelManual > m_RateLevelBorder Then
                    z.RateLevelManual = m_RateLevelBorder
                End If
            Next
            If Changes = True Then
                For Each G As Group In Me.Groups
                    G.RateLevelBorder = m_RateLevelBorder
                Next
            End If
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Second name for StartupTimeMinutes, with the same effect on both startup fields.
    ''' </summary>
    Public Property StartupDuration() As Integer
        Get
            Return m_StartupTime
        End Get
        Set(ByVal Value As Integer)
            m_StartupTime = Value
            m_StartupTimeSeconds_OPCUA = m_StartupTime * 60
            m_ChangesMade = True
        End Set
    End Property

    Public Property StartupPowerReduction() As Integer
        Get
            Return m_StartupPowerReduction
        End Get
        Set(ByVal Value As Integer)
            m_StartupPowerReduction = Value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' A startup time of 0 means no special startup. Otherwise a power reduction other than 100
    ''' percent means reduced-power startup, so 10 minutes at 60 gives smStartupReduction, and
    ''' exactly 100 means drying time.
    ''' </summary>
    Public ReadOnly Property StartupMode() As eStartupMode
        Get
            If m_StartupTime = 0 Then Return eStartupMode.smNoSpezialStartup

            If m_StartupPowerReduction <> 100 Then Return eStartupMode.smStartupReduction

            Return eStartupMode.smDryingTime
        End Get
    End Property

    Public Property Parameter_P() As Double
        Get
            Return m_Parameter_P
        End Get
        Set(ByVal Value As Double)
            m_Parameter_P = Value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Parameter_I() As Double
        Get
            Return m_Parameter_I
        End Get
        Set(ByVal Value As Double)
            m_Parameter_I = Value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Parameter_D() As Double
        Get
            Return m_Parameter_D
        End Get
        Set(ByVal Value As Double)
            m_Parameter_D = Value
            m_ChangesMade = True
        End Set
    End Property


    ''' <summary>
    ''' Set from the file or by CalculateToolPowerInstalled; Save writes PowerActualInstalled
    ''' instead while this is below 0.1.
    ''' </summary>
    Public ReadOnly Property PowerInstalled() As Double
        Get
            Return m_PowerInstalled
        End Get
    End Property


    ''' <summary>
    ''' Sums installed current times mains voltage over the active regulating zones; monitoring
    ''' zones are left out.
    ''' </summary>
    Public ReadOnly Property PowerActualInstalled() As Double
        Get
            PowerActualInstalled = 0
            For Each z As Zone In Me.Zones
                If z.isActiv AndAlso z.ZoneTyp = eZoneTyp.ztRegulation Then
                    PowerActualInstalled += (z.CurrentInstalledValue * clsMain.Base.SystemSettings.MainsVoltage)
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Each active regulating zone adds actual current times its soft rate level percentage times
    ''' voltage, so 10 at 50 percent and 230 gives 1150.
    ''' </summary>
    Public ReadOnly Property PowerActual() As Double
        Get
            PowerActual = 0
            For Each z As Zone In Me.Zones
                If z.isActiv AndAlso z.ZoneTyp = eZoneTyp.ztRegulation Then
                    PowerActual += (z.CurrentActualValue * (z.RateLevelActualSoft / 100) * clsMain.Base.SystemSettings.MainsVoltage)
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Starts at 0 on construction and on load. KilowattHours recomputes it only while regulation
    ''' zones are on, so otherwise it returns the last total.
    ''' </summary>
    Private m_KilowattHours As Double
    Public ReadOnly Property KilowattHours() As Double
        Get
            If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
                m_KilowattHours = 0
                For Each z As Zone In Me.Zones
                    If z.isActiv AndAlso z.ZoneTyp = eZoneTyp.ztRegulation Then
                        m_KilowattHours += z.KilowattHours
                    End If
                Next
            End If
            Return m_KilowattHours
        End Get
    End Property

    Public ReadOnly Property isStartupEnabled() As Boolean
        Get
            Return Not m_StartupTime = 0
        End Get
    End Property

    ''' <summary>
    ''' Needs a nonzero delay here and an enabled reduction timer on the active tool, which may be a
    ''' different Tool instance.
    ''' </summary>
    Public ReadOnly Property isSwitchOffDelayEnabled() As Boolean
        Get
            Return Not m_SwitchOffDelay = 0 And clsMain.Base.Tools.ActiveTool.ReductionTimerEnabled
        End Get
    End Property

    Public Property SwitchOffDelay() As Integer
        Get
            Return m_SwitchOffDelay
        End Get
        Set(ByVal Value As Integer)
            m_SwitchOffDelay = Value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Same resize scheme as SetNewNVSChannelCount but within 1 to DeviceZoneCount. Shrinking keeps
    ''' the first zones, and growing from 4 to 6 adds zones numbered 5 and 6.
    ''' </summary>
    Public Function SetNewZoneCount(ByVal NewZoneCount As Integer) As Boolean

        If NewZoneCount = Me.Zones.Count Then Return Nothing
        If NewZoneCount > clsMain.Base.SystemSettings.DeviceZoneCount Or NewZoneCount < 1 Then Return Nothing

        If NewZoneCount < m_Zones.Count Then
            Dim zns As Zones = New Zones
            For i As Integer = 0 To NewZoneCount - 1
                zns.Add(m_Zones(i))
            Next
            m_Zones = zns
        Else
            Dim c As Integer = m_Zones.Count
            For i As Integer = 1 To NewZoneCount - c
                Dim newZone As Zone = New Zone(Me, c + i)
                m_Zones.Add(newZone)
            Next
        End If
        m_ChangesMade = True
    End Function

    ''' <summary>
    ''' Linear search: the first group with that number wins, and Nothing means none matched.
    ''' </summary>
    Public Function GetGroupByNo(ByVal No As Integer) As Group
        For Each g As Group In Me.Groups
            If g.No = No Then Return g
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The key match ignores letter case; the first match wins and Nothing means no such group.
    ''' </summary>
    Public Function GetGroupByKey(ByVal Key As String) As Group
        For Each g As Group In Me.Groups
            If g.Key.ToUpper = Key.ToUpper Then Return g
        Next
        Return Nothing
    End Function

    Public Function GetZoneByNo(ByVal No As Integer) As Zone
        For Each z As Zone In Me.Zones
            If z.No = No Then Return z
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Zones() As Zones
        Get
            Return m_Zones
        End Get
    End Property

    ''' <summary>
    ''' Only active zones in a leak-controlled group count; zones without a group are skipped.
    ''' </summary>
    Public ReadOnly Property isLeakDetected() As Boolean
        Get
            isLeakDetected = False
            For Each z As Zone In Me.Zones
                If z.isActiv AndAlso (z.hasGroup AndAlso z.Group.isLeakControlled) AndAlso z.isLeakDetected = True Then
                    isLeakDetected = True
                    Exit For
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Uses the same zone filter as isLeakDetected, but applies the zone's extended-tolerance leak
    ''' check.
    ''' </summary>
    Public ReadOnly Property isLeakDetectedAndAcknowledged() As Boolean
        Get
            isLeakDetectedAndAcknowledged = False

            For Each z As Zone In Me.Zones


                If z.isActiv AndAlso (z.hasGroup AndAlso z.Group.isLeakControlled) AndAlso z.isLeakDetectedInExtendenTolerance = True Then

                    isLeakDetectedAndAcknowledged = True
                    Exit For

                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' When the advanced settings define and enable ignoring errors, it returns False through
    ''' Return Nothing without checking the zones.
    ''' </summary>
    Public ReadOnly Property isWatchDogError() As Boolean
        Get
            If clsMain.Base.AdvancedSettings.IsDefiniedIgnoreAtError AndAlso clsMain.Base.AdvancedSettings.IgnoreAtError Then Return Nothing
            isWatchDogError = False
            For Each z As Zone In Me.Zones
                If z.isActiv And z.isWatchDogError Then
                    isWatchDogError = True
                    Exit For
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other error checks, inactive zones count here too.
    ''' </summary>
    Public ReadOnly Property isTRIACError() As Boolean
        Get
            isTRIACError = False
            For Each z As Zone In Me.Zones
                If z.isTRIACError Then
                    isTRIACError = True
                    Exit For
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Highest heatup forward level defined on the groups of active zones, or 0 when there is none.
    ''' RunHeatUp finishes the forward sequence once the stage passes this value.
    ''' </summary>
    Public ReadOnly Property MaxHeatupForwardLevel() As Integer
        Get
            Dim r As Integer = 0

            For Each z As Zone In Zones
                If z.isActiv AndAlso (z.hasGroup AndAlso z.Group.isHeatupForwardLevelDefined) AndAlso _
                z.Group.HeatupForwardLevel > r Then _
                    r = z.Group.HeatupForwardLevel
            Next

            Return r
        End Get
    End Property

    ''' <summary>
    ''' False as soon as an active zone in a leak-controlled group is not ready; zones outside such
    ''' groups do not matter.
    ''' </summary>
    Public ReadOnly Property isLeckargeControlReady() As Boolean
        Get
            isLeckargeControlReady = False
            For Each z As Zone In Me.Zones
                If z.isActiv AndAlso (z.hasGroup AndAlso z.Group.isLeakControlled) AndAlso z.LeckargeControlReady = False Then
                    isLeckargeControlReady = False
                    Exit Property
                End If
            Next
            Return True
        End Get
    End Property

    Public ReadOnly Property Groups() As Groups
        Get
            Return m_Groups
        End Get
    End Property

    Public ReadOnly Property Filename() As String
        Get
            Return m_File.Name
        End Get
    End Property

    ''' <summary>
    ''' Changes only the name, which feeds Save's .tmp and .bak file names and the Name attribute;
    ''' the target FileInfo stays the same.
    ''' </summary>
    Friend Sub SetNewName(ByVal newName As String)
        m_Name = newName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' A numeric name converts to its value, so "0042" gives 42; any other name gives 0.
    ''' </summary>
    Public ReadOnly Property Number() As Integer
        Get
            If IsNumeric(m_Name) Then
                Return CInt(m_Name)
            Else
                Return 0
            End If
        End Get
    End Property

    Public Property Material() As String
        Get
            Return m_Material
        End Get
        Set(ByVal Value As String)
            m_Material = Value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Username() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
            m_ChangesMade = True
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return m_Comment
        End Get
        Set(ByVal Value As String)
            m_Comment = Value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Matches the OEM default tool name regardless of letter case, or the device's default tool
    ''' file name exactly.
    ''' </summary>
    Public ReadOnly Property isDefaultTool() As Boolean
        Get
            Return _
            m_Name.ToUpper = clsMain.OEMInfo.DefaultToolName.ToUpper Or _
            Me.Filename = clsMain.Base.Tools.DeviceDefaultToolFileName
        End Get
    End Property

    ''' <summary>
    ''' True as soon as one active zone is adapting.
    ''' </summary>
    Public ReadOnly Property isAdaptionInProcess() As Boolean
        Get
            For Each z As Zone In Me.Zones
                If z.isActiv = True AndAlso z.isAdaptionInProcess = True Then
                    isAdaptionInProcess = True
                    Exit Property
                End If
            Next
            Return False
        End Get

    End Property

    ''' <summary>
    ''' Sets or clears each active zone's adaption request flag, skipping zones whose flag was
    ''' defined remotely. With AutoAdaption, the default tool always requests adaption and other
    ''' tools request it only for zones not yet adapted. The default tool without AutoAdaption
    ''' clears the flag, while other tools leave it as it is. Returns whether any active zone now
    ''' carries the flag.
    ''' </summary>
    Public Function isAutomaticAdaptionNesassary() As Boolean
        For Each z As Zone In Me.Zones
            If z.isActiv = True Then
                If z.isAdaFlagRemoteDefinied Then Continue For
                If isDefaultTool = False And z.isAdaptionDone = False And AutoAdaption = True Or _
                    isDefaultTool = True And AutoAdaption = True Then
                    z.hasAdaptionRequestFlag = True
                ElseIf isDefaultTool = True And AutoAdaption = False Then
                    z.hasAdaptionRequestFlag = False
                End If
            End If
        Next

        Return Me.isAdaptionRequestFlagSet
    End Function

    ''' <summary>
    ''' Needs an active, non-monitoring zone with a request flag, no sensor error and a set point of
    ''' at least 100.
    ''' </summary>
    Public ReadOnly Property isAdaptionNesassary() As Boolean
        Get
            For Each z As Zone In Me.Zones
                If z.isActiv = True AndAlso z.hasAdaptionRequestFlag = True AndAlso z.hasSensorError = False AndAlso Not z.ZoneTyp = eZoneTyp.ztMonitoring AndAlso z.TempSetPoint >= 100 Then
                    isAdaptionNesassary = True
                    Exit Property
                End If
            Next
            Return False
        End Get

    End Property

    Public ReadOnly Property isAdaptionRequestFlagSet() As Boolean
        Get
            For Each z As Zone In Me.Zones
                If z.isActiv = True AndAlso z.hasAdaptionRequestFlag = True Then
                    isAdaptionRequestFlagSet = True
                    Exit Property
                End If
            Next
            Return False
        End Get

    End Property

    ''' <summary>
    ''' Display name for the status line. Default tools get a fixed spelling, and an "(OFFLINE!)"
    ''' suffix is added when only server tools are used and the active tool may be out of date.
    ''' </summary>
    Public ReadOnly Property StatusName() As String
        Get
            Dim NewName As String = Me.Name

            ' Default tool names starting with TelroZo get their eight-character prefix replaced,
            ' so "TelroZo2" becomes "velrafen TP2".
            If Me.isDefaultTool Then
                If Me.Name.ToUpper.StartsWith("TelroZo".ToUpper) Then
                    NewName = "telroZo" & Me.Name.Remove(0, 8)
                ElseIf Me.Name.ToUpper = "JETmasterTP".ToUpper Then
                    NewName = "JETmaster TP"
                End If
            End If


            If clsMain.Base.SystemSettings.UseOnlyServerTools AndAlso clsMain.Base.Tools.ActiveToolMayBeNotUpTodate Then
                NewName &= " (OFFLINE!)"
            End If

            Return NewName
        End Get
    End Property

    ''' <summary>
    ''' Works like PowerActualInstalled but from measured diagnostic currents: readings of 100 or
    ''' more are skipped, and monitoring zones are included.
    ''' </summary>
    Public ReadOnly Property PowerActualInstalledDiagnostic() As Double
        Get
            Dim dblTempPower As Double = 0

            For Each z As Zone In Me.Zones
                If z.isActiv = True AndAlso z.DiagnosticCurrent < 100.0 Then
                    dblTempPower += (z.DiagnosticCurrent * clsMain.Base.SystemSettings.MainsVoltage)
                End If
            Next
            Return dblTempPower
        End Get
    End Property

    Public ReadOnly Property SGMReadyWaitTimeDefined() As Boolean
        Get
            Return (SGMReadyTime > 0)
        End Get
    End Property

    Public Property SGMReadyTime() As Integer
        Get
            Return m_SGMReadyTime
        End Get
        Set(ByVal value As Integer)
            m_SGMReadyTime = value
            m_ChangesMade = True
        End Set
    End Property

    ''' <summary>
    ''' Time left until LastSGMReadyTime plus SGMReadyTime minutes, shown as mm:ss. Once that moment
    ''' has passed, adding the negative span to DateTime.MinValue throws and "" is returned.
    ''' </summary>
    Public ReadOnly Property SGMReadyTimeRemainingPeriodString() As String
        Get
            If m_SGMReadyTime = 0 Then Return ""
            Try
                Dim t As TimeSpan = clsMain.Base.SystemState.LastSGMReadyTime.AddMinutes(m_SGMReadyTime) - DateTime.Now
                Dim d As DateTime = DateTime.MinValue
                d = d.Add(t)
                Return d.ToString("mm:ss")
            Catch ex As Exception
                Return ""
            End Try


        End Get
    End Property


    ''' <summary>
    ''' Set by InitHeatUp; RunHeatUp compares steps against the set point, reduction or startup
    ''' temperature according to this mode.
    ''' </summary>
    Private m_HeatUpMode As eHeatUpMode = eHeatUpMode.hmNormalSetPoint
    Private m_HeatUpFinished As Boolean = False

    ''' <summary>
    ''' Must be called before RunHeatUp and branches on the active tool's heatup type. Standard only
    ''' reports whether a startup time exists. ZoneSynchronisation starts the shared step at the
    ''' coldest active regulating zone without a sensor error, capped at MaxTemp, rounded down to a
    ''' multiple of 5 and raised by 10. GroupHeatupForward starts at level 1, with each active
    ''' zone's step at its actual temperature rounded down to 5.
    ''' </summary>
    Public Function InitHeatUp(ByVal HeatUpMode As eHeatUpMode) As Boolean

        m_HeatUpMode = HeatUpMode
        m_HeatUpFinished = False

        Select Case clsMain.Base.Tools.ActiveTool.HeatupType
            Case Tool.eHeatupType.Standard
                If StartupTimeSeconds = 0 Then Return False
                Return True

            Case Tool.eHeatupType.ZoneSynchronisation

                clsMain.Base.SystemState.ActualSynchronisationStepTemp = 0
                With clsMain.Base.Tools.ActiveTool
                    clsMain.Base.SystemState.ActualSynchronisationStepTemp = clsMain.Base.Tools.ActiveTool.MaxTemp
                    For Each z As Zone In .Zones
                        If z.ZoneTyp <> eZoneTyp.ztMonitoring And z.isActiv = True AndAlso z.hasSensorError = False Then
                            If z.TempActualValue < clsMain.Base.SystemState.ActualSynchronisationStepTemp Then _
                                               clsMain.Base.SystemState.ActualSynchronisationStepTemp = z.TempActualValue
                        End If
                    Next
                    ' Rounds down to a multiple of 5 and adds 10, so a coldest zone at 47.3 gives
                    ' 45 and then 55.
                    clsMain.Base.SystemState.ActualSynchronisationStepTemp -= clsMain.Base.SystemState.ActualSynchronisationStepTemp Mod 5
                    clsMain.Base.SystemState.ActualSynchronisationStepTemp += 10

                    For Each z As Zone In .Zones
                        If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                            ' Active zones whose reference temperature is at or below the shared
                            ' step are capped at that reference; inactive zones get the shared
                            ' step.
                            If z.isActiv = True AndAlso (clsMain.Base.SystemState.ActualSynchronisationStepTemp >= z.HeatupReferenceTemp) Then
                                z.TempSynchronisationStep = z.HeatupReferenceTemp
                            Else
                                z.TempSynchronisationStep = clsMain.Base.SystemState.ActualSynchronisationStepTemp
                            End If

                        End If
                    Next
                End With
                Return True

            Case Tool.eHeatupType.GroupHeatupForward
                Me.ActualHeatupForwardLevel = 1
                For Each z As Zone In Me.Zones
                    If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                        If z.isActiv = True Then
                            z.TempSynchronisationStep = z.TempActualValue - (z.TempActualValue Mod 5)
                        Else
                            z.TempSynchronisationStep = 0
                        End If
                    End If
                Next
                Return True
        End Select
    End Function

    Public ReadOnly Property HeatUpMode() As eHeatUpMode
        Get
            Return m_HeatUpMode
        End Get
    End Property

    Public ReadOnly Property HeatUpFinished() As Boolean
        Get
            Return m_HeatUpFinished
        End Get
    End Property

    ''' <summary>
    ''' Call repeatedly after InitHeatUp; it returns True while the staged heat-up still has to hold
    ''' zones back. In reduced-power startup it only reports whether the startup wait is still
    ''' running. Otherwise it advances the active tool's sequence and, while not finished, returns
    ''' True when any active, non-adjuster, sensor-ok zone has not reached its heatup reference.
    ''' Once finished it sets HeatUpFinished and returns False.
    ''' </summary>
    Public Function RunHeatUp() As Boolean
        '3. Temperaturstep für die synchrone Aufheizung suchen 
        '   1.Die kleinste Sollwerttemperatur der Zonen am Tool sein
        '   2.Jede Zone deren Temperatur >= der Synchronisationstemperatur ist, wird als Synchronisationstemperatur die Sollwerttemperatur gesetzt
        '   3.Jede Zone deren Synchronisationstemperatur noch niedriger ist wie ihre Sollwerttemperatur ändert setzt die Temperatur auf den neuen Synchronisationstemperaturschritt
        Dim HeatUp As Boolean = True

        If Me.StartupMode = eStartupMode.smStartupReduction Then
            Return clsMain.Base.SystemState.isStartupWaitingTimeElapse = False
        Else

            Select Case clsMain.Base.Tools.ActiveTool.HeatupType
                Case Tool.eHeatupType.Standard
                    HeatUp = False


                Case Tool.eHeatupType.ZoneSynchronisation
                    With clsMain.Base.Tools.ActiveTool
                        ' The heat-up is finished only when every relevant zone's step is at or
                        ' above its target for the current mode; parallel zones and adjuster-mode
                        ' zones are ignored.
                        Dim SyncReached As Boolean = True
                        For Each z As Zone In .Zones
                            If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                                Select Case m_HeatUpMode
                                    Case eHeatUpMode.hmNormalSetPoint
                                        If z.isActiv = True AndAlso z.isAdjusterModeSummary = False AndAlso z.hasSensorError = False AndAlso z.hasParallelZone = False AndAlso z.TempSynchronisationStep < z.TempSetPoint Then
                                            SyncReached = False
                                            Exit For
                                        End If
                                    Case eHeatUpMode.hmReduction
                                        If z.isActiv = True AndAlso z.isAdjusterModeSummary = False AndAlso z.hasSensorError = False AndAlso z.hasParallelZone = False AndAlso z.TempSynchronisationStep < z.TempReduction Then
                                            SyncReached = False
                                            Exit For
                                        End If
                                    Case eHeatUpMode.hmStartup
                                        If z.isActiv = True AndAlso z.isAdjusterModeSummary = False AndAlso z.hasSensorError = False AndAlso z.hasParallelZone = False AndAlso z.TempSynchronisationStep < z.TempStartup Then
                                            SyncReached = False
                                            Exit For
                                        End If
                                End Select
                            End If
                        Next

                        If SyncReached = True Then
                            'Alle Zonen haben den Maximale Step
                            HeatUp = False
                        Else

                            ' When every relevant zone has reached its current step, the shared
                            ' step rises by 10 and is handed to every non-monitoring zone, so
                            ' zones at step 55 all move to 65.
                            SyncReached = True
                            For Each z As Zone In .Zones
                                If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                                    If z.isActiv = True AndAlso z.isAdjusterModeSummary = False AndAlso z.hasSensorError = False AndAlso z.isSynchronisationStepReached = False Then
                                        'Hier wäre logischerweise eine Unterscheidung für die verschiedene Step-Möglichkeiten 
                                        'nunerforderlich: Sollwert, Reduktion und Startup. Der Einfachheit wegen wird aber hier gemäß Versionen 
                                        'die nur über Sollwerte gelaufen sind vorgegangen.
                                        SyncReached = False
                                        Exit For
                                    End If
                                End If
                            Next
                            If SyncReached = True Then
                                clsMain.Base.SystemState.ActualSynchronisationStepTemp += 10
                                For Each z As Zone In .Zones
                                    If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                                        z.TempSynchronisationStep = clsMain.Base.SystemState.ActualSynchronisationStepTemp
                                    End If
                                Next
                            End If
                        End If
                    End With

                Case Tool.eHeatupType.GroupHeatupForward
                    Dim ForwardReached As Boolean = True
                    For Each z As Zone In clsMain.Base.Tools.ActiveTool.Zones
                        If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                            If z.isActiv = True Then
                                If z.hasGroup AndAlso z.Group.isHeatupForwardLevelDefined Then
                                    ' Zones in groups with a later stage are skipped, so only the
                                    ' current and earlier stages must reach their reference before
                                    ' the stage advances. Zones without a defined group stage are
                                    ' never waited for.
                                    If z.Group.HeatupForwardLevel > clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel Then Continue For
                                    If z.hasHeatupReferenceTempReached = False Then
                                        ForwardReached = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If ForwardReached Then
                        ' Once the stage passes the last defined level, for example rising from 3
                        ' when the maximum is 3, the forward heat-up is finished.
                        clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel += 1
                        If clsMain.Base.Tools.ActiveTool.ActualHeatupForwardLevel > clsMain.Base.Tools.ActiveTool.MaxHeatupForwardLevel Then
                            'Alle Zonen haben den Maximale Step
                            HeatUp = False
                        End If
                    End If
            End Select

            ' Records completion for HeatUpFinished; only InitHeatUp clears it again.
            If HeatUp = False Then m_HeatUpFinished = True

            If HeatUp Then
                Dim ReferenceReached As Boolean = True
                For Each z As Zone In Me.Zones
                    If z.ZoneTyp <> eZoneTyp.ztMonitoring Then
                        If z.isActiv = True AndAlso z.isAdjusterModeSummary = False AndAlso z.hasSensorError = False Then
                            If z.hasHeatupReferenceTempReached = False Then
                                ReferenceReached = False
                            End If
                        End If
                    End If
                Next

                Return ReferenceReached = False
            End If
        End If
    End Function


End Class
