' Finds, loads and creates tool definition files in the local tools folder, on a USB stick or on a
' tool server, keeps track of the active tool, and imports older XML tool files. GetToolFileItems
' builds a sorted list of names for one location. GetToolnameByRFID and UpdateActiveToolFromServer
' copy server items into the local folder and then load them through GetLocalToolByFilename.
' Loading, the active tool and tool creation all fall back on, or start from, a default file that
' DeviceDefaultTool builds from the system template. The active tool is cached in a field, stored
' as LastToolFileName in the system settings, and announced through ActivToolChanged when it is
' set.
Option Strict On
Option Explicit On


Imports System.IO
Imports System.Xml
Imports DeviceBase.clsCmdRequestToolData
Imports DeviceBase.clsCmdDataToolData
Imports System.Threading

Public Class Tools

#Region "public Variables"
    ''' <summary>
    ''' Raised only by the ActiveTool setter, after the file name has been stored and the system
    ''' state reset. The getter's lazy load and its default fallbacks never raise it.
    ''' </summary>
    Public Event ActivToolChanged(ByVal NewTool As Tool)

#End Region

#Region "private Variables"
    ''' <summary>
    ''' Cached active tool. It stays Nothing until ActiveTool is first read or written.
    ''' </summary>
    Private m_ActivTool As Tool
    ''' <summary>
    ''' Set when UpdateActiveToolFromServer could not refresh the active tool from the server. That
    ''' method clears it at its start, and ResetActiveToolMayBeNotUpTodateFlag clears it on request.
    ''' </summary>
    Private m_ActiveToolMayBeNotUpTodate As Boolean = False
#End Region

#Region "Instantiate objects"
    ''' <summary>
    ''' Friend constructor, so instances can only be created inside this assembly.
    ''' </summary>
    Friend Sub New()


    End Sub
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns the tool for an RFID, or "" when the RFID is empty or nothing matches. The server is
    ''' asked first, with the RFID as a filter, and a hit there is copied to the local location
    ''' before its Toolname is returned. The local search returns the matching tool's Filename
    ''' instead.
    ''' </summary>
    Public Function GetToolnameByRFID(ByVal RFID As String) As String
        GetToolnameByRFID = ""
        If RFID = "" Then Exit Function

        'First look in Server...
        If clsMain.Base.Tools.isToolServerAvailable Then
            ' The loop returns on its first item, so only the first server result is used. An
            ' empty list falls through to the local search.
            For Each TFI As ToolFileItem In GetToolFileItems(SellatorBase.eToolLocation.tlServer, RFID)
                TFI.CopyTo(SellatorBase.eToolLocation.tlLocal, False)
                Return TFI.Toolname
            Next
        End If
        ' In server-only mode local files are never consulted, so a miss on the server returns "".
        If clsMain.Base.SystemSettings.UseOnlyServerTools Then Exit Function

        'Then look in local tools
        If GetToolnameByRFID = "" Then
            ' Every local Sellator tool file is loaded just to compare its RFID, so the cost grows
            ' with the number of files. The first match in sorted name order wins.
            For Each TFI As ToolFileItem In GetToolFileItems(SellatorBase.eToolLocation.tlLocal)
                If (TFI.ToolFileTyp = ToolFileItem.eToolFileType.SellatorToolFile) Then
                    Dim LT As Sellator.Tool = clsMain.Base.Tools.GetLocalToolByFilename(TFI.Filename)
                    If LT.RFID = RFID Then
                        Return LT.Filename
                    End If
                End If
            Next
        End If

    End Function


    ''' <summary>
    ''' Template file in the system folder. DeviceDefaultTool and CreateNewTool copy it to make new
    ''' tool files.
    ''' </summary>
    Public ReadOnly Property SystemDefaultToolFileName() As String
        Get
            SystemDefaultToolFileName = "FactoryDefaultTool.FTF"
        End Get
    End Property

    Public ReadOnly Property DefaultToolName() As String
        Get
            DefaultToolName = clsMain.OEMInfo.DefaultToolName
        End Get
    End Property

    ''' <summary>
    ''' Name of the per-device default tool file in the tools folder. When slave zones exist, the
    ''' device zone count is appended: default name "Std" with DeviceZoneCount 24 gives
    ''' "Std_24.FTF". Otherwise the result is "Std.FTF".
    ''' </summary>
    Public ReadOnly Property DeviceDefaultToolFileName() As String
        Get
            If clsMain.Base.SystemSettings.SlaveZoneCount > 0 Then
                DeviceDefaultToolFileName = clsMain.OEMInfo.DefaultToolName & "_" & clsMain.Base.SystemSettings.DeviceZoneCount & ".FTF"
            Else
                DeviceDefaultToolFileName = clsMain.OEMInfo.DefaultToolName & ".FTF"
            End If
        End Get
    End Property


    ''' <summary>
    ''' Loads a tool from the tools folder after normalizing its name: ".FCF" or ".fcf" become
    ''' ".FTF", and ".FTF" is appended when it is absent in any case. For example, "M1" and "M1.fcf"
    ''' both become "M1.FTF". A missing or unrecoverable file yields the device default tool, never
    ''' Nothing.
    ''' </summary>
    Public Function GetLocalToolByFilename(ByVal Filename As String) As Tool
        Dim NormalizedName As String = Filename.Replace(".FCF", ".FTF")
        NormalizedName = NormalizedName.Replace(".fcf", ".FTF")
        If NormalizedName.ToUpper.IndexOf(".FTF") = -1 Then
            NormalizedName = NormalizedName & ".FTF"
        End If


        Dim FI As New FileInfo(System.IO.Path.Combine(clsMain.ToolsPath.FullName, NormalizedName))
        If FI.Exists Then
            Try
                ' The Tool constructor can throw on unreadable content, and the catch block then
                ' tries to recover.
                Return New Tool(FI, False)
            Catch ex As Exception
                ' A broken device default file is deleted, so the DeviceDefaultTool property
                ' regenerates it from the system template.
                If FI.Name.ToUpper = DeviceDefaultToolFileName.ToUpper Then
                    Try
                        FI.Delete()
                        Return DeviceDefaultTool
                    Catch ex1 As Exception
                        Throw New Exception("Error getting local tools. Actual tool is '" & FI.Name & "'.", ex1)
                    End Try
                Else
                    ' Any other broken file is renamed with an "-err" suffix, replacing an older
                    ' "-err" copy. A failed rename is ignored.
                    If File.Exists(FI.FullName & "-err") Then File.Delete(FI.FullName & "-err")
                    Try
                        File.Move(FI.FullName, FI.FullName & "-err")
                    Catch ex2 As Exception
                        'No probs... try next solution
                    End Try


                    ' The backup name is built by replacing "FTF" with "bak", so "M1.FTF" is
                    ' restored from "M1.bak" and the load is retried recursively. The move removes
                    ' the backup, so if the restored file also fails, the retry finds no backup
                    ' and returns the default tool; the recursion stops there.
                    If File.Exists(FI.FullName.Replace("FTF", "bak")) Then
                        File.Move(FI.FullName.Replace("FTF", "bak"), FI.FullName)
                        Return GetLocalToolByFilename(Filename)
                    Else
                        ' With no backup, the caller gets the device default tool instead of the
                        ' one it asked for.
                        Return DeviceDefaultTool
                    End If
                End If
            End Try
        Else
            Return DeviceDefaultTool
        End If
    End Function

    Public ReadOnly Property isUSBStickAvailable() As Boolean
        Get
            isUSBStickAvailable = clsMain.isUSBStickAvailable()
        End Get
    End Property

    ''' <summary>
    ''' Counts the server as available when UDP discovery knows its IP address; no connection is
    ''' attempted here.
    ''' </summary>
    Public ReadOnly Property isToolServerAvailable() As Boolean
        Get
            isToolServerAvailable = Not (clsMain.Base.UdpDiscovery.GetToolServerIP() = "")
        End Get
    End Property

    ''' <summary>
    ''' Returns the tool names at one location as ToolFileItems, sorted with the default string
    ''' comparer, so .FCF and .FTF names are interleaved alphabetically. For the local folder and
    ''' the USB stick the names are file names; for the server they come from the tool client. The
    ''' RFID is used only for the server query.
    ''' </summary>
    Public Overloads Function GetToolFileItems(ByVal Location As SellatorBase.eToolLocation, Optional ByVal RFID As String = "") As ToolFileItems
        GetToolFileItems = New ToolFileItems
        Dim AL As New ArrayList

        Select Case Location
            Case SellatorBase.eToolLocation.tlLocal

                For Each FI As FileInfo In clsMain.ToolsPath.GetFiles("*.FCF")
                    AL.Add(FI.Name)
                Next
                For Each FI As FileInfo In clsMain.ToolsPath.GetFiles("*.FTF")
                    AL.Add(FI.Name)
                Next

            Case SellatorBase.eToolLocation.tlServer
                ' A Nothing result is treated as an empty list, and empty names from the server
                ' are skipped.
                Dim ToolNames() As String = clsMain.Base.ToolClient.GetListFromServer(RFID)
                If Not ToolNames Is Nothing Then
                    For Each Toolname As String In ToolNames
                        If Toolname <> "" Then
                            AL.Add(Toolname)
                        End If
                    Next
                End If

            Case SellatorBase.eToolLocation.tlUSB
                ' Directory.GetFiles throws when the folder does not exist, so this branch depends
                ' on a reachable USB directory.
                For Each Filename As String In Directory.GetFiles(clsMain.GetUSBDirName(), "*.FCF")
                    Dim FI As New FileInfo(Filename)
                    AL.Add(FI.Name)
                Next

                For Each Filename As String In Directory.GetFiles(clsMain.GetUSBDirName(), "*.FTF")
                    Dim FI As New FileInfo(Filename)
                    AL.Add(FI.Name)
                Next
        End Select

        ' Both file patterns are collected first and then sorted together, so the item order does
        ' not depend on file type.
        AL.Sort()


        For Each Str As String In AL
            GetToolFileItems.Add(New ToolFileItem(Str, Location))
        Next

    End Function

    Public ReadOnly Property ActiveToolMayBeNotUpTodate() As Boolean
        Get
            ActiveToolMayBeNotUpTodate = m_ActiveToolMayBeNotUpTodate
        End Get
    End Property

    ''' <summary>
    ''' Lets callers clear the flag once they have dealt with a possibly stale active tool.
    ''' </summary>
    Public Sub ResetActiveToolMayBeNotUpTodateFlag()
        m_ActiveToolMayBeNotUpTodate = False
    End Sub

    ''' <summary>
    ''' Does work only in server-only mode. It waits two seconds, then looks for a server item whose
    ''' name matches the active tool's Name, ignoring case. On a match it copies the file locally
    ''' and reloads it through the ActiveTool setter, which persists the name and raises
    ''' ActivToolChanged. It returns True when the tool could not be refreshed, and False on success
    ''' or outside server-only mode.
    ''' </summary>
    Public Function UpdateActiveToolFromServer() As Boolean
        Dim Found As Boolean = False
        m_ActiveToolMayBeNotUpTodate = False

        If Not clsMain.Base.SystemSettings.UseOnlyServerTools Then
            Return False
        End If

        'lets wait for 2 Seconds
        Thread.Sleep(2000)
        If clsMain.Base.Tools.isToolServerAvailable Then
            For Each TFI As ToolFileItem In clsMain.Base.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlServer, "")
                If TFI.Toolname.ToUpper = ActiveTool.Name.ToUpper Then
                    TFI.CopyTo(SellatorBase.eToolLocation.tlLocal, False)
                    ' Assigning through the property rather than the field stores
                    ' LastToolFileName, resets the system state and raises the event.
                    ActiveTool = GetLocalToolByFilename(TFI.Toolname)
                    m_ActiveToolMayBeNotUpTodate = False
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                m_ActiveToolMayBeNotUpTodate = True
            End If
        Else
            m_ActiveToolMayBeNotUpTodate = True
        End If

        ' The return value is the flag itself, so True means the active tool may be out of date.
        Return m_ActiveToolMayBeNotUpTodate

    End Function

    ''' <summary>
    ''' The getter returns Nothing on a slave. On the first read it loads the tool named by
    ''' LastToolFileName and resets the system state. GetLocalToolByFilename already falls back to
    ''' the default, so the second Nothing check only matters when no file name is stored.
    ''' </summary>
    Public Property ActiveTool() As Tool
        Get
            If clsMain.Base.isSlave Then Return Nothing

            If m_ActivTool Is Nothing Then
                If clsMain.Base.SystemSettings.LastToolFileName <> "" Then
                    m_ActivTool = GetLocalToolByFilename(clsMain.Base.SystemSettings.LastToolFileName)
                End If

                If m_ActivTool Is Nothing Then
                    m_ActivTool = DeviceDefaultTool
                    clsMain.Base.SystemSettings.LastToolFileName = m_ActivTool.Filename
                End If
                clsMain.Base.SystemState.Reset()
            End If
            ' Checked on every read: a tool needing more zones than the device has is swapped for
            ' the device default. For example, OriginalZoneCount 32 on a 24-zone device triggers
            ' the swap. The swap does not update LastToolFileName and raises no event.
            If m_ActivTool.OriginalZoneCount > clsMain.Base.SystemSettings.DeviceZoneCount Then
                m_ActivTool = DeviceDefaultTool
            End If
            Return m_ActivTool
        End Get
        Set(ByVal value As Tool)
            ' The value must not be Nothing, because its Filename is read next. The event is
            ' raised last, so handlers see the updated settings and the reset state.
            m_ActivTool = value
            clsMain.Base.SystemSettings.LastToolFileName = m_ActivTool.Filename
            clsMain.Base.SystemState.Reset()
            RaiseEvent ActivToolChanged(m_ActivTool)
        End Set
    End Property

    ''' <summary>
    ''' Each read makes sure the default file exists, copying it from the system template if needed.
    ''' It then rewrites the file's name and zone count and saves it. The name is the file name up
    ''' to its first ".", for example "Std_24" from "Std_24.FTF". The zone count is DeviceZoneCount,
    ''' or one less on a BZT installation. Each call then returns a freshly loaded Tool instance.
    ''' </summary>
    Public ReadOnly Property DeviceDefaultTool() As Tool
        Get
            Dim DefaultPath As String = Path.Combine(clsMain.ToolsPath.FullName, Me.DeviceDefaultToolFileName)
            If Not File.Exists(DefaultPath) Then
                Dim FI As New FileInfo(Path.Combine(clsMain.SystemPath.FullName, Me.SystemDefaultToolFileName))
                ' FileInfo.CopyTo without overwrite only runs when the target is missing, so it
                ' cannot collide with an existing file.
                FI.CopyTo(DefaultPath)
            End If

            Try
                With New Tool(New FileInfo(DefaultPath), False)
                    .SetNewName(DeviceDefaultToolFileName.Substring(0, DeviceDefaultToolFileName.IndexOf(".")))
                    If clsMain.Base.isBZTInstallation Then
                        .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount - 1)
                    Else
                        .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount)
                    End If
                    .Save()
                End With
            Catch ex As Exception
                ' The same rewrite is attempted once more. An exception from this second attempt
                ' propagates to the caller.
                With New Tool(New FileInfo(DefaultPath), False)
                    .SetNewName(DeviceDefaultToolFileName.Substring(0, DeviceDefaultToolFileName.IndexOf(".")))
                    If clsMain.Base.isBZTInstallation Then
                        .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount - 1)
                    Else
                        .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount)
                    End If
                    .Save()
                End With
            End Try
            Return New Tool(New FileInfo(DefaultPath), False)

        End Get
    End Property

    ''' <summary>
    ''' Imports every *.XML file in the V1_Tools folder under the application path and returns how
    ''' many imports succeeded. Nothing happens when the folder is missing.
    ''' </summary>
    Public Function ImportV1Tools() As Integer
        Dim Result As Integer = 0
        Dim V1ToolDirInfo As New DirectoryInfo(System.IO.Path.Combine(clsMain.AppPath.FullName, "V1_Tools"))
        If V1ToolDirInfo.Exists Then
            For Each FI As FileInfo In V1ToolDirInfo.GetFiles("*.XML")
                If ImportJETmasterV1ToolFile(FI) Then
                    Result += 1
                    ' CopyTo does not overwrite, so an old .DONE file is deleted first, e.g.
                    ' M1.XML -> M1.DONE. Failed imports keep their .XML file and are tried
                    ' again on the next run.
                    If File.Exists(FI.FullName.Replace(".XML", ".DONE")) Then
                        File.Delete(FI.FullName.Replace(".XML", ".DONE"))
                    End If
                    FI.CopyTo(FI.FullName.Replace(".XML", ".DONE"))
                    FI.Delete()
                End If
            Next
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Streams the XML file. Each recognised element reads its following text node and converts it
    ''' into a property of the tool T or of the current zone CurrentZone. It returns False only when
    ''' a tool with the name given in "Werkzeug" already exists, and the file is then left
    ''' untouched. Malformed values make the conversions throw, and the Finally block still closes
    ''' the reader.
    ''' </summary>
    Public Function ImportJETmasterV1ToolFile(ByVal V1ToolFile As FileInfo) As Boolean
        Dim T As Tool = Nothing
        Dim CurrentZone As Zone = Nothing
        Dim Str As String, StrTemp As String


        Dim XmlReader As New XmlTextReader(V1ToolFile.FullName)
        ' With no resolver, external entities and DTDs referenced by the file are not fetched.
        XmlReader.XmlResolver = Nothing
        Try
        While XmlReader.Read
            Select Case XmlReader.NodeType
                Case XmlNodeType.Element
                    Select Case XmlReader.Name.ToUpper

                        Case "Werkzeug".ToUpper
                            XmlReader.Read()
                            ' The first call only checks that no such file exists, the second
                            ' creates it from the template, and the tool is then loaded. Every
                            ' tool or zone element must come after this one, because T is Nothing
                            ' until it is set here.
                            If CreateNewTool(XmlReader.Value, True) Then
                                CreateNewTool(XmlReader.Value, False)
                                T = GetLocalToolByFilename(XmlReader.Value)
                            Else
                                XmlReader.Close()
                                Return False
                            End If


                        ' Sets the zone count that later ZONE numbers are checked against.
                        Case "AktiveZonenAnzahl".ToUpper
                            XmlReader.Read()
                            T.SetNewZoneCount(CInt(XmlReader.Value))

                        Case "UeberwachungGruppeA".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("A").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeB".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("B").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeC".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("C").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeD".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("D").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeE".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("E").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeF".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("F").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeG".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("G").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeH".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("H").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeI".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("I").isLeakControlled = CBool(XmlReader.Value)
                        Case "UeberwachungGruppeJ".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("K").isLeakControlled = CBool(XmlReader.Value)

                        Case "PUeberwachungLimitA".ToUpper
                            XmlReader.Read()
                            ' The value is parsed as a Double using the current culture and then
                            ' rounded by CInt, so "12.6" becomes 13 and "12.5" becomes 12.
                            T.GetGroupByKey("A").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitB".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("B").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitC".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("C").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitD".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("D").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitE".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("E").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitF".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("F").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitG".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("G").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitH".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("H").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitI".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("I").RateLevel = CInt(CDbl(XmlReader.Value))
                        Case "PUeberwachungLimitJ".ToUpper
                            XmlReader.Read()
                            T.GetGroupByKey("K").RateLevel = CInt(CDbl(XmlReader.Value))

                        Case "grSPL".ToUpper
                            XmlReader.Read()
                            T.MinTemp = CDbl(XmlReader.Value)
                        Case "grSPH".ToUpper
                            XmlReader.Read()
                            T.MaxTemp = CDbl(XmlReader.Value)
                        Case "grTGrenzPlus".ToUpper
                            XmlReader.Read()
                            T.TempUpperLevel = CDbl(XmlReader.Value)
                        Case "grTGrenzMinus".ToUpper
                            XmlReader.Read()
                            T.TempLowerLevel = CDbl(XmlReader.Value)
                        Case "grAnfahrzeit".ToUpper
                            XmlReader.Read()
                            T.StartupTimeMinutes = CInt(CDbl(XmlReader.Value))
                        Case "grIAlarmband".ToUpper
                            XmlReader.Read()
                            T.HeatCurrentAlarmBand = CInt(CDbl(XmlReader.Value))
                        Case "grAutoAdaption".ToUpper
                            XmlReader.Read()
                            T.AutoAdaption = CBool(XmlReader.Value)
                        Case "grSynchronisation".ToUpper
                            XmlReader.Read()
                            ' A value of 0 selects Standard heat-up, and any other number selects
                            ' ZoneSynchronisation.
                            If CInt(XmlReader.Value) = 0 Then
                                T.HeatupType = Tool.eHeatupType.Standard
                            Else
                                T.HeatupType = Tool.eHeatupType.ZoneSynchronisation
                            End If

                        Case "grStellgradbegrenzung".ToUpper
                            XmlReader.Read()
                            T.RateLevelBorder = CInt(XmlReader.Value)
                        Case "grBoostTime".ToUpper
                            XmlReader.Read()
                            T.BoostTime = CInt(XmlReader.Value)
                        Case "grAbsenkTimer".ToUpper
                            XmlReader.Read()
                            T.ReductionTime = CInt(XmlReader.Value)

                        ' The zone number comes from the element's first attribute, and zones
                        ' start at 1. A zero number leaves CurrentZone unchanged, so the following
                        ' zone values go to the previous zone. A number above the zone count ends
                        ' parsing, and the zones read so far are saved.
                        Case "ZONE"
                            XmlReader.MoveToNextAttribute()
                            If CInt(XmlReader.Value) > 0 Then
                                If CInt(XmlReader.Value) > T.Zones.Count Then Exit While
                                CurrentZone = T.GetZoneByNo(CInt(XmlReader.Value))
                                ' Each imported zone is flagged for an adaption request.
                                CurrentZone.hasAdaptionRequestFlag(False) = True
                            End If
                        Case "GRUPPE"
                            XmlReader.Read()
                            ' The value is a character code: 65 gives group "A", while 32 (a
                            ' space) leaves the group key unchanged.
                            If CInt(XmlReader.Value) <> 32 Then
                                CurrentZone.GroupKey = Chr(CInt(XmlReader.Value))
                            End If

                        Case "ZName".ToUpper
                            XmlReader.Read()
                            Str = XmlReader.Value
                            ' Names longer than 11 characters are cut, for example "MainNozzle12"
                            ' becomes "MainNozzle1".
                            If Str.Length > 11 Then Str = Str.Substring(0, 11)
                            CurrentZone.Name = Str

                        Case "Activ".ToUpper
                            XmlReader.Read()
                            CurrentZone.isActiv = CBool(XmlReader.Value)

                        Case "SollTemperatur".ToUpper
                            XmlReader.Read()
                            CurrentZone.TempSetPoint(False) = CInt(XmlReader.Value)

                        Case "SollStellgrad".ToUpper
                            XmlReader.Read()
                            CurrentZone.RateLevelManual = CInt(XmlReader.Value)

                        Case "SollStrom".ToUpper
                            XmlReader.Read()
                            ' The stored value is ten times the set point, so 35 becomes 3.5.
                            CurrentZone.CurrentSetPoint = CDbl(XmlReader.Value) / 10

                        Case "Absenkung".ToUpper
                            XmlReader.Read()
                            CurrentZone.TempReduction = CInt(XmlReader.Value)
                        Case "Boost".ToUpper
                            XmlReader.Read()
                            CurrentZone.TempBoost = CInt(XmlReader.Value)
                        Case "Steller".ToUpper
                            XmlReader.Read()
                            CurrentZone.isAdjusterModeManual = CBool(XmlReader.Value)

                        Case "ZoneParallel".ToUpper
                            XmlReader.Read()
                            CurrentZone.ParallelZoneNo = CInt(XmlReader.Value)
                        Case "MesswertKorr".ToUpper
                            XmlReader.Read()
                            CurrentZone.TempOffset = CInt(XmlReader.Value)


                        Case "PSoll".ToUpper
                            XmlReader.Read()
                            StrTemp = XmlReader.Value
                            ' The file stores P scaled by ten, so 25 becomes 2.5.
                            CurrentZone.Parameter_P = CDbl(XmlReader.Value) / 10
                        Case "ISoll".ToUpper
                            XmlReader.Read()
                            CurrentZone.Parameter_I = CInt(XmlReader.Value)
                        Case "DSoll".ToUpper
                            XmlReader.Read()
                            CurrentZone.Parameter_D = CInt(XmlReader.Value)

                        Case Else

                    End Select
            End Select
        End While
        Finally
            XmlReader.Close()
        End Try
        ' The tool is saved only if a ZONE element selected a zone. Otherwise tool-level values
        ' are discarded, although the tool file was already created from the template.
        If Not CurrentZone Is Nothing Then
            T.Save()
        End If

        ' Returns True even when parsing stopped early or nothing was saved.
        Return True
    End Function

    ''' <summary>
    ''' With CheckOnly set, returns False when Name.FTF exists and True otherwise, and changes
    ''' nothing. Without it, the method copies the system template to Name.FTF and sets its name and
    ''' zone count, one less on a BZT installation. It then saves the file and returns True.
    ''' FileInfo.CopyTo does not overwrite, so an existing file makes the copy throw.
    ''' </summary>
    Public Function CreateNewTool(ByVal Name As String, ByVal CheckOnly As Boolean) As Boolean
        Dim DefaultFI As FileInfo
        Dim NewFilename As String = Path.Combine(clsMain.ToolsPath.FullName, Name & ".FTF")
        If File.Exists(NewFilename) And CheckOnly = True Then
            Return False
        ElseIf CheckOnly Then
            Return True
        End If

        DefaultFI = New FileInfo(Path.Combine(clsMain.SystemPath.FullName, Me.SystemDefaultToolFileName))
        DefaultFI.CopyTo(NewFilename)
        Dim T As New Tool(New FileInfo(NewFilename), False)
        With T
            .SetNewName(Name)
            If clsMain.Base.isBZTInstallation Then
                .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount - 1)
            Else
                .SetNewZoneCount(clsMain.Base.SystemSettings.DeviceZoneCount)
            End If
            .Save()
        End With
        Return True
    End Function

#End Region

End Class
