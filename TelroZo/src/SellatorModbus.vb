
''' <summary>
''' Answers fieldbus parameter requests against the active tool, its zones and groups, and the
''' device settings. HandleSellatorModbusProtocol walks every ZoneRequest in a DeviceRequest. For
''' each one it checks the zone or group number against the parameter type's numeric range, then
''' either fills the request's value fields for a send or applies a write and sets RequestResult.
''' Values are read and written through the shared clsMain.Base state. Actions that need the user
''' interface, such as tool switches, zone start and stop, boost, reduction and identification, go
''' through the main form passed to the constructor. An invalid zone or group number marks only that
''' entry with rrInvalidZoneNo and does not affect the others.
''' </summary>
Public Class SellatorModbus


#Region "Variable Declarations"

    '****VARIABLE DECLARATIONS FOR OBJECTS CREATED IN THIS CLASS****
    Dim m_FrmMain As frmMain

#End Region


#Region "Constructors"


    '****CONSTRUCTOR OF CLASS****
    Public Sub New(ByVal MainForm As frmMain)
        ' The main form is kept for the write requests that must act through it: HandleToolSwitch
        ' after a tool change, HandleActions with the zone start button, the SystemState boost and
        ' reduction calls, and StartIdentify.
        m_FrmMain = MainForm
    End Sub


#End Region

#Region "Public - MethodsProperties"

    ''' <summary>
    ''' Requests are processed in list order and answered in place. A send request gets its answer
    ''' in Value, StringValue or UInt32Value, and a write request gets it in RequestResult.
    ''' Req.IsOpcua is only read here, to be passed along when the adaption request flag is written.
    ''' </summary>
    Friend Sub HandleSellatorModbusProtocol(ByRef Req As DeviceRequest)
        Dim ZoneRequest As ZoneRequest
        Dim isCommandValid As Boolean
        ' GroupKey stays empty unless the parameter type is a group type (101 to 199) with a group
        ' number from 1 to 10. Only then does it name a group of the active tool.
        Dim GroupKey As String

        For Each ZoneRequest In Req.ZoneRequests
            ' Both flags are reset for every request, so a previous entry's group key or failed
            ' check never carries over to the next one.
            GroupKey = ""
            isCommandValid = True

            ' The parameter type's numeric range decides what ZoneNo must hold: a 1-based zone
            ' number for 1 to 99, a group ID from 1 to 10 for 101 to 199, and 0 for the device and
            ' tool types in 201 to 399. Types that match no case keep isCommandValid True without
            ' any number check.
            Select Case ZoneRequest.ParameterTyp
                'Zone Commands
                Case 1 To 99
                    'Number of Zone valid
                    If ZoneRequest.ZoneNo < 1 Or ZoneRequest.ZoneNo > clsMain.Base.Tools.ActiveTool.Zones.Count Then isCommandValid = False
                ' Group types carry the group ID in ZoneNo. For example, a request with ZoneNo 3
                ' is turned into the key of group ID 3 by ModbusTCPGroupIDToKey, and the group
                ' reads and writes below look that key up with GetGroupByKey.
                Case 101 To 199
                    'Number of Group valid
                    If ZoneRequest.ZoneNo < 1 Or ZoneRequest.ZoneNo > 10 Then
                        isCommandValid = False
                    Else
                        'Parameters for Groups (ZoneNo contains groupID)
                        GroupKey = clsMain.Base.Tools.ActiveTool.Groups.ModbusTCPGroupIDToKey(ZoneRequest.ZoneNo)
                    End If
                ' Device-wide types are not tied to a zone, so any ZoneNo other than 0 rejects the
                ' request with rrInvalidZoneNo.
                Case 201 To 299
                    'Diverse Commands/Parameter
                    If ZoneRequest.ZoneNo <> 0 Then isCommandValid = False
                ' Tool settings likewise need ZoneNo 0. The write path below also requires the
                ' zones to be off before any of them is changed.
                Case 301 To 399
                    'Tool Settings
                    If ZoneRequest.ZoneNo <> 0 Then isCommandValid = False

                ' Select Case takes the first matching branch, so this check applies to the two
                ' heat-up types only where their values lie outside the ranges above. When it
                ' applies, ZoneNo must be a zone of the active tool, just as for a zone command.
                Case ZoneRequest.eParameterTyp.ptModbusEvenHeatUp, ZoneRequest.eParameterTyp.ptModbusHeatUpGroup
                    'OPCUA Heatup

                    If ZoneRequest.ZoneNo < 1 Or ZoneRequest.ZoneNo > clsMain.Base.Tools.ActiveTool.Zones.Count Then isCommandValid = False
            End Select


            ' Only a request that passed the number check reaches the read or write handling.
            ' Every other one is answered with rrInvalidZoneNo and changes no state.
            If isCommandValid Then
                ' Send requests read state into the request and write requests change state. A
                ' request type not listed here falls through, and the request is left as it
                ' arrived.
                Select Case ZoneRequest.RequestTyp
                    ' The read path runs four Select blocks in turn, for zone, group, tool and
                    ' device values. Each block matches only the types it lists and passes the
                    ' others through. It fills only the value fields and leaves RequestResult as
                    ' it arrived.
                    Case ZoneRequest.eRequestTyp.rtSendParameter
                        Select Case ZoneRequest.ParameterTyp
                            ' A broken or reversed sensor gives no usable reading, so the actual
                            ' temperature is reported as 0 in that case instead of
                            ' TempActualValue.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneTempActual
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).SensorState = eSensorState.seSensorBreak Or clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).SensorState = eSensorState.seReverseConnect Then
                                    ZoneRequest.Value = 0
                                Else
                                    ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempActualValue
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneTempSetPoint
                                ' TempSetPoint takes a Boolean argument. Every access in this
                                ' method passes False, both for the reads here and for the writes
                                ' further down.
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False)
                            ' The actual rate level type answers with RateLevelActual and its set
                            ' point type with RateLevelManual. The write branch treats both types
                            ' the same way and stores the manual level for either.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneRatelevel
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelActual
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneRatelevelSetPoint
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelManual
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneRateLevelAverage
                                ZoneRequest.Value = (clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).LeckargeControlRateLevelAvg)
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneCurrentActual
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentActualValue
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneCurrentSetPoint
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentSetPoint
                            ' Builds the zone status word as a bit field: 1 temperature warning, 2
                            ' current warning, 4 sensor break, 8 reversed sensor, 16 leak. For
                            ' example, a zone with a temperature warning and a detected leak
                            ' reports 1 + 16 = 17. Bits 4 and 8 come from the same SensorState, so
                            ' at most one of them is set.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneSW1
                                Dim tmp As Integer = 0
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isTempWarning Then tmp += 1 'Byt0
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isCurrentWarning Then tmp += 2 'Byt1
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).SensorState = eSensorState.seSensorBreak Then tmp += 4 'Byt2
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).SensorState = eSensorState.seReverseConnect Then tmp += 8 'Byt3
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isLeakDetected Then tmp += 16 'Byt4
                                ZoneRequest.Value = tmp
                            ' Mode code 0 means the zone is inactive, whatever its manual flag
                            ' says. An active zone reports 2 in manual mode and 1 in automatic
                            ' mode. The write branch accepts the same three codes.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneOperationMode
                                If Not clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv Then
                                    ZoneRequest.Value = 0
                                ElseIf clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual Then
                                    ZoneRequest.Value = 2
                                Else
                                    ZoneRequest.Value = 1
                                End If
                            ' Adaption is reported as 1 while it runs. The property is read with
                            ' False as its argument, whereas the write branch sets the request
                            ' flag with Req.IsOpcua as argument.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaption
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdaptionInProcess(False) Then
                                    ZoneRequest.Value = 1
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_P
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_I_Value
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_I
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_D_Value
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_D
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneGroup
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ModbusTCPGroupID
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneReduction
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempReduction
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneBoost
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempBoost

                            ' The buffer is reported rather than ParallelZoneNo. In this method a
                            ' write stores any number in the buffer first, and it reaches
                            ' ParallelZoneNo only when the zone already has a parallel zone or on
                            ' activation.
                            Case ZoneRequest.eParameterTyp.ptModbusReferenceZone
                                'Zone Parallel Zone Number
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNoOPCUABuffer
                            ' The TRIAC flag belongs to the system state, so every valid zone
                            ' number gets the same answer.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckTriac
                                'Triac Error
                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.SystemState.isTRIACError, 1, 0))
                            ' IIf returns an Object, so its 1 or 0 is turned into a Double with
                            ' CDbl before it is stored. The same pattern reports each Boolean
                            ' check below as 1 for True and 0 for False.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckSensorBreak
                                'SensorState

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasSensorError, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusCheckOverTemp
                                'Over Temperature

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isOverTemperature, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusCheckUnderTemp
                                'Under Temperature

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isUnderTemperature, 1, 0))


                            Case ZoneRequest.eParameterTyp.ptModbusCheckDiagMode
                                'Diagnosemode

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.SystemState.isDiagnosticMode, 1, 0))

                            ' Over-current is 1 only when the zone carries a current warning and
                            ' its actual current is above the set point. For example, a warning at
                            ' 5.2 against a set point of 4 gives 1 here and 0 for the
                            ' under-current check below. Value is cleared first, so every other
                            ' case reports 0.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckOverCurrent
                                'Bei Warnung Strom über SP Warnung (0/1)
                                ZoneRequest.Value = 0
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isCurrentWarning Then
                                    If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentActualValue > clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentSetPoint Then
                                        ZoneRequest.Value = 1
                                    End If
                                End If
                            ' Mirror of the over-current check: 1 only with a current warning and
                            ' an actual current below the set point. An actual value equal to the
                            ' set point therefore gives 0 in both checks.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckUnderCurrent
                                'Bei Warnung Strom unter SP Warnung (0/1)
                                ZoneRequest.Value = 0
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isCurrentWarning Then
                                    If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentActualValue < clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentSetPoint Then
                                        ZoneRequest.Value = 1
                                    End If
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusCheckLeakage
                                'Leakdetection

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isLeakDetected, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusCheckForErrorsCombined
                                'Temperaturbrings oberer und unterer Wert und Sollwert
                            Case ZoneRequest.eParameterTyp.ptModbusLowerTolerance
                                'Lower Leval

                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempLowerLevel
                            ' The tolerances are reported as distances from the set point. The
                            ' MinValue and MaxValue types below report the absolute limits derived
                            ' from them.
                            Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance
                                'Upper Leval

                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempUpperLevel

                            ' The absolute lower limit is the set point minus the lower tolerance.
                            ' With a set point of 200 and a lower level of 10 the request reads
                            ' 190. Writing MinValue reverses this step.
                            Case ZoneRequest.eParameterTyp.ptModbusMinValue
                                'Lower Leval from SP
                                ZoneRequest.Value = (clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False) - clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempLowerLevel)
                            ' The absolute upper limit is the set point plus the upper tolerance,
                            ' so a set point of 200 and an upper level of 15 give 215.
                            Case ZoneRequest.eParameterTyp.ptModbusMaxValue
                                'Uppper Leval from SP
                                ZoneRequest.Value = (clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False) + clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempUpperLevel)

                            ' Only the reversed-connection state counts here. A sensor break is
                            ' covered by the sensor break check above and by bit 4 of the status
                            ' word.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckPolError
                                'Sensor Error

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).SensorState = eSensorState.seReverseConnect, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusReferenceZoneActivate
                                'Has Parallel Zone

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasParallelZone, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusUpperOutput
                                'RateLevelBorder
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelBorder
                            ' The adaption request flag is read with False as its argument, while
                            ' the write branch sets it with Req.IsOpcua.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaptionFlag
                                'has adaptionRequestFlag
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasAdaptionRequestFlag(False) Then
                                    ZoneRequest.Value = 1
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            ' Boolean zone flags for the OPC UA side are answered as 1 for True
                            ' and 0 for False. The write branch maps any non-zero value back to
                            ' True.
                            Case ZoneRequest.eParameterTyp.ptModbusZoneManual
                                '10125 = manual = true; auto = false(OPC-UA)
                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusZoneOn
                                '10126 = on =true; off =false(OPC-UA)
                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusSetClosedLoopMode
                                '10127 = closed loop(OPC-UA)

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ClosedLoopMode, 1, 0))
                            ' The current time is formatted with the invariant culture, the same
                            ' culture the SetMachineTime write parses with, so a string read here
                            ' can be written back unchanged.
                            Case ZoneRequest.eParameterTyp.ptModbusGetCurrentTime
                                'Versiontimestring
                                ZoneRequest.StringValue = DateTime.Now.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            ' Text answers go in StringValue, and Value is left as it arrived.
                            Case ZoneRequest.eParameterTyp.ptModbusOPCUA_Variant
                                'Stings für Protokoll und IP


                                ZoneRequest.StringValue = clsMain.Base.SystemSettings.ProtocolSettingsEthernet
                            ' These two heat-up types index the zones, which is why the last
                            ' validation branch above checks their ZoneNo against the zone count.
                            Case ZoneRequest.eParameterTyp.ptModbusEvenHeatUp
                                'Zonen-Heatup Modus

                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).OPCUAEvenHeatUp, 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusHeatUpGroup
                                'Zonen-Heatup OPC-UA Gruppe
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).OpcuaEvenHeatUpGroup
                        End Select

                        ' thisGroup is looked up for every send request, but only the group cases
                        ' below read it. For a group type with a valid ID, it is the group whose
                        ' key ModbusTCPGroupIDToKey returned.
                        Dim thisGroup As Group = clsMain.Base.Tools.ActiveTool.GetGroupByKey(GroupKey)
                        Select Case ZoneRequest.ParameterTyp
                            ' Leak control values only apply to a leak-controlled group. A group
                            ' without leak control reports 0 for both the average and the border
                            ' rate level.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupLeckageRateLevelAverage
                                If thisGroup.isLeakControlled Then
                                    ZoneRequest.Value = (thisGroup.LeckargeControlRateLevelAvg)
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupLeckageRateLevelBorder
                                If thisGroup.isLeakControlled Then
                                    ZoneRequest.Value = thisGroup.RateLevel
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupisLeckControlled
                                'Controll State
                                If thisGroup.isLeakControlled Then
                                    ZoneRequest.Value = 1
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupHeatupForwardLevel
                                'Heatup Forwardlevel
                                ZoneRequest.Value = thisGroup.HeatupForwardLevel
                        End Select


                        ' Tool block: plain values of the active tool, none of which depends on
                        ' ZoneNo.
                        Select Case ZoneRequest.ParameterTyp
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolZoneCount
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Zones.Count
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolStartupTime
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.StartupTimeMinutes
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolMinTemp
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.MinTemp
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolMaxTemp
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.MaxTemp
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolTempLOwerLevel
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.TempLowerLevel
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolTempUpperLevel
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.TempUpperLevel
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolCurrentAlarmBand
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.HeatCurrentAlarmBand
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolMaxBoostTime
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.BoostTime
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolReductionDelay
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.ReductionTime
                            Case ZoneRequest.eParameterTyp.ptModbusTCPToolStartupType
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.HeatupType
                            ' Soaking and baking times are given in seconds, while
                            ' ptModbusTCPToolStartupTime reports the startup time in minutes.
                            Case ZoneRequest.eParameterTyp.ptModbusSoakingTime
                                'HeatThroughingTimeSeconds
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds
                            Case ZoneRequest.eParameterTyp.ptModbusBakingTime
                                'StartupimeSeconds
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.StartupTimeSeconds
                        End Select



                        ' Device block: values from the system state, the system settings and the
                        ' running program.
                        Select Case ZoneRequest.ParameterTyp
                            ' Builds the device status word: 1 alarm contact, 2 boost enabled
                            ' internally or externally, 4 reduction enabled internally or
                            ' externally, 8 leak in the active tool, 16 TRIAC error. For example,
                            ' an enabled boost plus a leak gives 2 + 8 = 10.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSW1
                                Dim state As Integer = 0
                                If clsMain.Base.SystemState.isAlarm1ContactCondition Then state += 1
                                If clsMain.Base.SystemState.BoostState = eBoostState.asEnabledIntern Or clsMain.Base.SystemState.BoostState = eBoostState.asEnabledExtern Then state += 2
                                If clsMain.Base.SystemState.ReductionState = eReductionState.asEnabledExternal Or clsMain.Base.SystemState.ReductionState = eReductionState.asEnabledIntern Then state += 4
                                If clsMain.Base.Tools.ActiveTool.isLeakDetected Then state += 8
                                If clsMain.Base.Tools.ActiveTool.isTRIACError Then state += 16
                                ZoneRequest.Value = state
                            ' A TRIAC error overrides the regulation mode with code 5. Otherwise
                            ' the mode maps to 0 to 4. The combined cases match only when
                            ' SystemRegulationMode equals exactly those OR-ed flags, and a mode
                            ' that no case lists leaves Value as it arrived.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceOperationMode
                                If clsMain.Base.Tools.ActiveTool.isTRIACError Then
                                    'temporary solution because no possibility to send Warning
                                    ZoneRequest.Value = 5
                                Else
                                    Select Case clsMain.Base.SystemState.SystemRegulationMode
                                        Case eSystemRegulationMode.ZonesOff
                                            ZoneRequest.Value = 0
                                        Case eSystemRegulationMode.Heat_Currentsetpoint
                                            ZoneRequest.Value = 1
                                        Case eSystemRegulationMode.Heat_ParallelLeakController
                                            ZoneRequest.Value = 2
                                        Case eSystemRegulationMode.Heat_ParallelLeakController Or eSystemRegulationMode.Heat_Currentsetpoint
                                            ZoneRequest.Value = 3
                                        Case eSystemRegulationMode.Heat_LeakControlSingleGroups Or eSystemRegulationMode.Heat_Currentsetpoint
                                            ZoneRequest.Value = 4
                                    End Select
                                End If

                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool
                                ZoneRequest.Value = clsMain.Base.Tools.ActiveTool.Number
                            ' The tool number is split into a high and a low part by division with
                            ' 65535. For tool number 70000, 70000 Mod 65535 = 4465, so the high
                            ' part is (70000 - 4465) / 65535 = 1. A tool number of 0 tests as
                            ' False in the If and reports 0.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoHigh
                                Dim nDiv As Integer
                                nDiv = clsMain.Base.Tools.ActiveTool.Number
                                If nDiv Then
                                    ZoneRequest.Value = (nDiv - (nDiv Mod 65535)) / 65535
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            ' The low part is the remainder of the same division, so 70000 reads
                            ' 4465 and any number below 65535 reads as itself.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolNoLow
                                Dim nDivReminder As Integer
                                nDivReminder = clsMain.Base.Tools.ActiveTool.Number
                                If nDivReminder Then
                                    ZoneRequest.Value = (nDivReminder Mod 65535)
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            ' Any regulation mode other than ZonesOff counts as on.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceOnOff
                                If clsMain.Base.SystemState.SystemRegulationMode = eSystemRegulationMode.ZonesOff Then
                                    ZoneRequest.Value = 0
                                Else
                                    ZoneRequest.Value = 1
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceToolZoneCount
                                ZoneRequest.Value = clsMain.Base.SystemSettings.DeviceZoneCount



                                'Firmware Version for modbus Chip
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSoftwareVersion
                                ' Reports Major plus Minor / 100 of the running assembly's
                                ' version. The / operator gives a Double, so version 3.7 is
                                ' reported as 3.07.
                                ZoneRequest.Value = Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major + (Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor) / 100
                            ' A trimmed length of 8 takes the four characters from index 4, a
                            ' length of 9 takes five from index 4, and any other length converts
                            ' the whole string. For an eight-character serial ending in "0042" the
                            ' request reads 42. Any conversion failure, such as letters in the
                            ' part taken, reports 9999.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceSerialNumber
                                Try
                                    If clsMain.Base.SystemSettings.SerialNumber.Trim().Length = 8 Then
                                        ZoneRequest.Value = CLng(clsMain.Base.SystemSettings.SerialNumber.Substring(4, 4))
                                    ElseIf clsMain.Base.SystemSettings.SerialNumber.Trim().Length = 9 Then
                                        ZoneRequest.Value = CLng(clsMain.Base.SystemSettings.SerialNumber.Substring(4, 5))
                                    Else
                                        ZoneRequest.Value = CLng(clsMain.Base.SystemSettings.SerialNumber)
                                    End If
                                Catch ex As Exception
                                    ZoneRequest.Value = 9999
                                End Try

                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceBoostOnOff
                                If clsMain.Base.SystemState.BoostInProcess Then
                                    ZoneRequest.Value = 1
                                Else
                                    ZoneRequest.Value = 0
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceReductionOnOff
                                If clsMain.Base.SystemState.ReductionInProcess Then
                                    ZoneRequest.Value = 1
                                Else
                                    ZoneRequest.Value = 0
                                End If

                            ' Reading the create-tool type always gives 0. The type does its work
                            ' only as a write.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceCreateTool
                                ZoneRequest.Value = 0
                            ' Zone and device names are returned as text in StringValue.
                            Case ZoneRequest.eParameterTyp.ptModbusName
                                'Zone Name
                                ZoneRequest.StringValue = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Name
                            Case ZoneRequest.eParameterTyp.ptModbusVersionString
                                'Version of start
                                ZoneRequest.StringValue = clsMain.Base.VersionString
                            ' The mapping number travels in UInt32Value rather than in the Double
                            ' Value, both when it is read and when it is written.
                            Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber
                                'Device Number
                                ZoneRequest.UInt32Value = clsMain.Base.SystemSettings.DeviceMappingNumber
                            Case ZoneRequest.eParameterTyp.ptModbusSerialNumber
                                'Serial Number
                                ZoneRequest.StringValue = clsMain.Base.SystemSettings.SerialNumber
                            Case ZoneRequest.eParameterTyp.ptModbusUserMachineName
                                'Device Number 2
                                ZoneRequest.StringValue = clsMain.Base.SystemSettings.UserMachineName
                            Case ZoneRequest.eParameterTyp.ptModbusLocationName
                                'Location
                                ZoneRequest.StringValue = clsMain.Base.SystemSettings.LocationName
                            ' IP and subnet are returned together, separated by ";". The write
                            ' side sets them with two separate types, SerialIP and SerialSubnet.
                            Case ZoneRequest.eParameterTyp.ptModbusSerialIP
                                'IP und Subnet
                                ZoneRequest.StringValue = clsMain.Base.SystemSettings.SerialOPCUA_IP & ";" & clsMain.Base.SystemSettings.SerialOPCUA_Subnet
                            ' The DMS and NVS alarm conditions come from clsMain methods and are
                            ' reported as 1 or 0.
                            Case ZoneRequest.eParameterTyp.ptModbusCheckDMSError
                                'DMS Alarm
                                ZoneRequest.Value = CDbl(IIf(clsMain.isDMSAlarmCondition(), 1, 0))
                            Case ZoneRequest.eParameterTyp.ptModbusCheckNVSError
                                'NVS
                                ZoneRequest.Value = CDbl(IIf(clsMain.isNVSAlarmCondition(), 1, 0))
                            ' Reports 1 only while OperationMode is RegulationZonesOn, whereas the
                            ' OnOff device type above looks at SystemRegulationMode instead.
                            Case ZoneRequest.eParameterTyp.ptModbusZonesOn
                                'Workingmode
                                ZoneRequest.Value = CDbl(IIf(clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn, 1, 0))
                        End Select

                    ' Both write types run the same code here, and nothing in this method tells a
                    ' permanent write from a plain one. RequestResult starts as
                    ' rrParameterIsReadOnly, so any type that no case below handles, including
                    ' read-only values, is answered as read-only.
                    Case ZoneRequest.eRequestTyp.rtWriteParameter, ZoneRequest.eRequestTyp.rtWriteParameterPermanent
                        'Set retuerncode in  case of invalid request
                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly

                        Select Case ZoneRequest.ParameterTyp
                            ' A negative set point switches the zone off instead of being stored;
                            ' for example, -1 deactivates the zone and answers rrNoError, and the
                            ' old set point stays as it was. Any other value must lie within the
                            ' tool's MinTemp to MaxTemp, inclusive.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneTempSetPoint
                                'Temperature setpoint
                                If ZoneRequest.Value < 0 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv = False
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                ElseIf (ZoneRequest.Value >= clsMain.Base.Tools.ActiveTool.MinTemp) And (ZoneRequest.Value <= clsMain.Base.Tools.ActiveTool.MaxTemp) Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False) = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' The manual rate level accepts 0 to 100 and is stored only while the
                            ' zone is in manual mode. In automatic mode the request fails with
                            ' rrErrorSavingParameter and the level stays unchanged.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneRatelevelSetPoint
                                'Rate Level
                                If (ZoneRequest.Value >= 0) And (ZoneRequest.Value <= 100) Then
                                    If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual Then
                                        clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelManual = ZoneRequest.Value
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrErrorSavingParameter
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Writes to the actual rate level type are treated as writes to the
                            ' manual level, with the same range and mode checks.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneRatelevel
                                'Rate Level
                                If (ZoneRequest.Value >= 0) And (ZoneRequest.Value <= 100) Then
                                    If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual Then
                                        clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelManual = ZoneRequest.Value
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrErrorSavingParameter
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' The current set point accepts values from 0 to 16, inclusive.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneCurrentSetPoint
                                'Current Channel Setpoint
                                If (ZoneRequest.Value >= 0) And (ZoneRequest.Value <= 16) Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).CurrentSetPoint = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Code 0 deactivates the zone and leaves its manual flag as it was.
                            ' Codes 1 and 2 activate the zone and set automatic or manual mode.
                            ' Any other code, such as 3 or 1.5, gives rrOutOfRange.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneOperationMode
                                'Zone On/Off
                                If ZoneRequest.Value = 0 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv = False
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                ElseIf ZoneRequest.Value = 1 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv = True
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual = False
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                ElseIf ZoneRequest.Value = 2 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv = True
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual = True
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Only 0 and 1 are accepted; they clear or set the adaption request
                            ' flag, with Req.IsOpcua as the property's argument. Both adaption
                            ' types share this write.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaption, ZoneRequest.eParameterTyp.ptModbusTCPZoneAdaptionFlag
                                'Zone Auto Tune
                                If ZoneRequest.Value = 0 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasAdaptionRequestFlag(Req.IsOpcua) = False
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                ElseIf ZoneRequest.Value = 1 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasAdaptionRequestFlag(Req.IsOpcua) = True
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_I_Value, ZoneRequest.eParameterTyp.ptModbusTCPZonePID_D_Value
                                'Zone Parameter PID
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= IIf(ZoneRequest.ParameterTyp = ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value, 100, 10000) Then
                                    If ZoneRequest.Value < 1 Then ZoneRequest.Value = 1
                                    Select Case ZoneRequest.ParameterTyp
                                        Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_P_Value
                                            clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_P = ZoneRequest.Value
                                        Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_I_Value
                                            clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_I = ZoneRequest.Value
                                        Case ZoneRequest.eParameterTyp.ptModbusTCPZonePID_D_Value
                                            clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Parameter_D = ZoneRequest.Value
                                    End Select
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Group IDs from 0 to 10 are accepted here, whereas the group requests
                            ' above need 1 to 10. The ID is stored as the key returned by
                            ' ModbusTCPGroupIDToKey.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneGroup
                                'Zone Group
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 10 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).GroupKey = clsMain.Base.Tools.ActiveTool.Groups.ModbusTCPGroupIDToKey(ZoneRequest.Value)
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' The reduction is bounded by the tool's MaxTemp and the boost by a
                            ' fixed 9999, with 0 allowed for both.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneReduction
                                'Zone Temp reduction
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= clsMain.Base.Tools.ActiveTool.MaxTemp Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempReduction = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            Case ZoneRequest.eParameterTyp.ptModbusTCPZoneBoost
                                'Zone TempBoost
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 9999 Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempBoost = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' String writes take StringValue and have no range check.
                            Case ZoneRequest.eParameterTyp.ptModbusName
                                'Zone Name
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).Name = ZoneRequest.StringValue
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' The number is always kept in the buffer, but it becomes the active
                            ' parallel zone only when the zone already has one; otherwise it waits
                            ' for ptModbusReferenceZoneActivate. Convert.ToInt32 rounds to the
                            ' nearest integer and halves to the even one, so 2.5 gives 2 and 3.5
                            ' gives 4.
                            Case ZoneRequest.eParameterTyp.ptModbusReferenceZone
                                'Zone Parallel Zone Number
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNoOPCUABuffer = ZoneRequest.Value
                                If clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).hasParallelZone Then
                                    clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNo = Convert.ToInt32(ZoneRequest.Value)
                                End If
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusDeviceMappingNumber
                                'Identification
                                clsMain.Base.SystemSettings.DeviceMappingNumber = ZoneRequest.UInt32Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' Startup and soak times in seconds are stored without range checks,
                            ' unlike the minute-based startup time in the tool block.
                            Case ZoneRequest.eParameterTyp.ptModbusBakingTime
                                'Setup Startup time
                                clsMain.Base.Tools.ActiveTool.StartupTimeSeconds = ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusSoakingTime
                                'Setup Heat troughing time
                                clsMain.Base.Tools.ActiveTool.HeatThroughingTimeSeconds = ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusUserMachineName
                                'User Machine Name
                                clsMain.Base.SystemSettings.UserMachineName = ZoneRequest.StringValue
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusLocationName
                                'Location Name
                                clsMain.Base.SystemSettings.LocationName = ZoneRequest.StringValue
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError

                            Case ZoneRequest.eParameterTyp.ptModbusSerialIP
                                'IP
                                clsMain.Base.SystemSettings.SerialOPCUA_IP = ZoneRequest.StringValue
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusSerialSubnet
                                'Subnet

                                clsMain.Base.SystemSettings.SerialOPCUA_Subnet = ZoneRequest.StringValue
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' The string is parsed with the invariant culture. The system clock's
                            ' date is set first and then its time, through the Visual Basic Today
                            ' and TimeOfDay properties. A parse error, or a failure while setting
                            ' the clock, is caught and answered with rrOutOfRange.
                            Case ZoneRequest.eParameterTyp.ptModbusSetMachineTime
                                'Set Time and Date
                                Try
                                    Dim dt As DateTime = DateTime.Parse(ZoneRequest.StringValue, System.Globalization.CultureInfo.InvariantCulture)
                                    Today = dt
                                    TimeOfDay = dt
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Catch ex As Exception
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End Try

                            Case ZoneRequest.eParameterTyp.ptModbusTimeZoneOffset
                                'Set Timeserver
                                'IPAdress für zeitsynchronisierung

                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' Starts the identification on the main form; the request's value is
                            ' not used.
                            Case ZoneRequest.eParameterTyp.ptModbusIdentifyDevice
                                'Flash-Button
                                m_FrmMain.StartIdentify()
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError


                            ' Activation with 1 copies the buffered parallel zone number into
                            ' ParallelZoneNo. It does so only when the number names a zone of the
                            ' active tool and that zone has no parallel zone of its own; for
                            ' example, with buffer 4 in an eight-zone tool, zone 4 must not have
                            ' one. Every value, and every skipped copy, still answers rrNoError.
                            Case ZoneRequest.eParameterTyp.ptModbusReferenceZoneActivate
                                'Has Parallel Zone
                                If ZoneRequest.Value = 1 Then
                                    Dim tmpPrtNo As Integer = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNoOPCUABuffer
                                    If tmpPrtNo >= 1 And tmpPrtNo <= clsMain.Base.Tools.ActiveTool.Zones.Count Then
                                        If clsMain.Base.Tools.ActiveTool.Zones(tmpPrtNo - 1).hasParallelZone = False Then
                                            clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNo = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ParallelZoneNoOPCUABuffer
                                        End If
                                    End If
                                End If

                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' The rate level border and the zone tolerances are stored without
                            ' range checks.
                            Case ZoneRequest.eParameterTyp.ptModbusUpperOutput
                                'RateLevelBorder
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).RateLevelBorder = ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusUpperTolerance
                                'Setup Upper Leval
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempUpperLevel = ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusLowerTolerance
                                'Setup Lower Leval
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempLowerLevel = ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' Inverse of the MinValue read: the written absolute lower limit is
                            ' turned back into a tolerance, so a set point of 200 and a value of
                            ' 190 store a lower level of 10. The tolerance is based on the set
                            ' point at the time of the write.
                            Case ZoneRequest.eParameterTyp.ptModbusMinValue
                                'Setup Lower Leval
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempLowerLevel = clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False) - ZoneRequest.Value
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' Inverse of the MaxValue read: a value of 215 with a set point of 200
                            ' stores an upper level of 15.
                            Case ZoneRequest.eParameterTyp.ptModbusMaxValue
                                'Setup Upper Leval
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempUpperLevel = (ZoneRequest.Value - clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).TempSetPoint(False))
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' Any non-zero value sets manual mode. Unlike
                            ' ptModbusTCPZoneOperationMode, this leaves the zone's active flag
                            ' alone.
                            Case ZoneRequest.eParameterTyp.ptModbusZoneManual
                                'Manutell oder Automatik (wichtig für zoneanstellen
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isAdjusterModeManual = (ZoneRequest.Value <> 0)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusZoneOn
                                'on =true; off =false
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).isActiv = (ZoneRequest.Value <> 0)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusSetClosedLoopMode
                                'closed loop=true
                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).ClosedLoopMode = (ZoneRequest.Value <> 0)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            ' The client count is stored as given, rounded to an integer by
                            ' Convert.ToInt32, without a range check.
                            Case ZoneRequest.eParameterTyp.ptModbusSetConnectedClientCount
                                'OPCUA Client swich (-1(emergency mode) to 100
                                clsMain.Base.SystemState.OPCUAClientCount = Convert.ToInt32(ZoneRequest.Value)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusEvenHeatUp
                                'Zonen-Heatup Modus

                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).OPCUAEvenHeatUp = (ZoneRequest.Value <> 0)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                            Case ZoneRequest.eParameterTyp.ptModbusHeatUpGroup
                                'Zonen-Heatup OPC-UA Gruppe

                                clsMain.Base.Tools.ActiveTool.Zones(ZoneRequest.ZoneNo - 1).OpcuaEvenHeatUpGroup = Convert.ToInt32(ZoneRequest.Value)
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                        End Select

                        ' The group is looked up again for the write path, and only the group
                        ' cases below use it.
                        Dim thisGroup As Group = clsMain.Base.Tools.ActiveTool.GetGroupByKey(GroupKey)
                        Select Case ZoneRequest.ParameterTyp
                            ' The group's rate level border accepts values from 0 to 100.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupLeckageRateLevelBorder
                                'Rate Level
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 100 Then
                                    thisGroup.RateLevel = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Only 0 and 1 switch leak control; any other value, such as 2, gives
                            ' rrOutOfRange.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupisLeckControlled
                                'Controll State
                                Select Case ZoneRequest.Value
                                    Case 0
                                        thisGroup.isLeakControlled = False
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Case 1
                                        thisGroup.isLeakControlled = True
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Case Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End Select
                            ' The heat-up forward level accepts values from 0 to 10.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPGroupHeatupForwardLevel
                                'Heatup Forwardlevel
                                If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 10 Then
                                    thisGroup.HeatupForwardLevel = ZoneRequest.Value
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                        End Select

                        Select Case ZoneRequest.ParameterTyp
                            ' A tool may only be switched while the zones are off; otherwise the
                            ' request gives rrOutOfRange. Value 0 loads the device default tool
                            ' file, and any other value loads the local file named by the number
                            ' plus ".FTF", so 17 loads "17.FTF". HandleToolSwitch runs after
                            ' ActiveTool is replaced, so the main form follows the new tool.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceActualTool
                                'Tool Selection
                                If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                                    If ZoneRequest.Value = 0 Then
                                        clsMain.Base.Tools.ActiveTool = clsMain.Base.Tools.GetLocalToolByFilename(clsMain.Base.Tools.DeviceDefaultToolFileName)
                                        m_FrmMain.HandleToolSwitch()
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        Dim newTool As Tool = clsMain.Base.Tools.GetLocalToolByFilename(ZoneRequest.Value.ToString() & ".FTF")
                                        If newTool IsNot Nothing Then
                                            clsMain.Base.Tools.ActiveTool = newTool
                                            m_FrmMain.HandleToolSwitch()
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                            ' Both branches press the same start button, which acts as a toggle
                            ' here, so each one checks the current OperationMode first. Value 0
                            ' presses it only while the zones are on, and 1 only while they are
                            ' off. A request for the state already in force changes nothing and
                            ' still answers rrNoError.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceOnOff
                                'Operationmode 0=Auto 1=Manual
                                Select Case ZoneRequest.Value
                                    Case 0 'Automatik
                                        If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Case 1 'Manuell
                                        If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Case Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End Select
                            ' Boost can be switched only while the zones are on and no reduction
                            ' runs, so this path never enables it alongside a reduction. Value 1
                            ' enables boost and any other value disables it. A refused request
                            ' answers rrParameterIsReadOnly.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceBoostOnOff
                                'Boost Request
                                If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
                                    If Not clsMain.Base.SystemState.ReductionInProcess Then
                                        If ZoneRequest.Value = 1 Then
                                            m_FrmMain.m_SystemState.EnableBoost(False)
                                        Else
                                            m_FrmMain.m_SystemState.DisableBoost()
                                        End If
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                                End If
                            ' Reduction mirrors boost: the zones must be on and no boost may be in
                            ' process. Value 1 enables reduction and any other value disables it.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceReductionOnOff
                                'Reduction Request
                                If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then
                                    If Not clsMain.Base.SystemState.BoostInProcess Then
                                        If ZoneRequest.Value = 1 Then
                                            m_FrmMain.m_SystemState.EnableReduction(False)
                                        Else
                                            m_FrmMain.m_SystemState.DisableReduction()
                                        End If
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                                End If
                            ' Creating a tool needs a positive number, the zones off, and a name
                            ' other than the active tool's. The first local tool with that name is
                            ' deleted first, so the new tool replaces it. A False result from
                            ' CreateNewTool answers rrErrorSavingParameter.
                            Case ZoneRequest.eParameterTyp.ptModbusTCPDeviceCreateTool
                                If ZoneRequest.Value > 0 Then
                                    If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                                        If ZoneRequest.Value.ToString() <> clsMain.Base.Tools.ActiveTool.Name Then
                                            For Each item As ToolFileItem In clsMain.Base.Tools.GetToolFileItems(eToolLocation.tlLocal, "")
                                                If item.Toolname = ZoneRequest.Value.ToString() Then
                                                    item.Delete()
                                                    Exit For
                                                End If
                                            Next
                                            If clsMain.Base.Tools.CreateNewTool(ZoneRequest.Value.ToString(), False) Then
                                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                            Else
                                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrErrorSavingParameter
                                            End If
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    Else
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                    End If
                                Else
                                    ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                End If
                        End Select

                        ' Tool settings are writable only while the zones are off. With the zones
                        ' on, every type from 301 to 400 answers rrParameterIsReadOnly, and types
                        ' in this range that no case lists keep the read-only default.
                        If ZoneRequest.ParameterTyp >= 301 And ZoneRequest.ParameterTyp <= 400 Then
                            If clsMain.Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                                Select Case ZoneRequest.ParameterTyp
                                    ' The zone count follows the tool's zones and cannot be set
                                    ' through this request.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolZoneCount
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                                    ' The startup time is given in minutes and accepts 0 to 60.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolStartupTime
                                        'Heatup Time in Minutes
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 60 Then
                                            clsMain.Base.Tools.ActiveTool.StartupTimeMinutes = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    ' MinTemp and MaxTemp are bounded by the highest temperature
                                    ' of the configured sensor type. After storing, a minimum
                                    ' above the maximum makes the two swap. For example, a MaxTemp
                                    ' of 250 and a written MinTemp of 300 end as MinTemp 250 and
                                    ' MaxTemp 300.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolMinTemp
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType) Then
                                            clsMain.Base.Tools.ActiveTool.MinTemp = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError

                                            If clsMain.Base.Tools.ActiveTool.MinTemp > clsMain.Base.Tools.ActiveTool.MaxTemp Then
                                                Dim temp As Integer
                                                temp = clsMain.Base.Tools.ActiveTool.MinTemp
                                                clsMain.Base.Tools.ActiveTool.MinTemp = clsMain.Base.Tools.ActiveTool.MaxTemp
                                                clsMain.Base.Tools.ActiveTool.MaxTemp = temp
                                            End If
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    ' MaxTemp has the same bound and swap as MinTemp: writing
                                    ' MaxTemp 100 while MinTemp is 150 leaves MinTemp at 100 and
                                    ' MaxTemp at 150.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolMaxTemp
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= clsPlattformDependent.Hardware.MaxSensorTemp(clsMain.Base.SystemSettings.SensorType) Then
                                            clsMain.Base.Tools.ActiveTool.MaxTemp = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError

                                            If clsMain.Base.Tools.ActiveTool.MinTemp > clsMain.Base.Tools.ActiveTool.MaxTemp Then
                                                Dim temp As Integer
                                                temp = clsMain.Base.Tools.ActiveTool.MinTemp
                                                clsMain.Base.Tools.ActiveTool.MinTemp = clsMain.Base.Tools.ActiveTool.MaxTemp
                                                clsMain.Base.Tools.ActiveTool.MaxTemp = temp
                                            End If

                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    ' Tool-wide tolerances accept 0 to 25, unlike the zone
                                    ' tolerances, which are written without a range check.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolTempLOwerLevel
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 25 Then
                                            clsMain.Base.Tools.ActiveTool.TempLowerLevel = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolTempUpperLevel
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 25 Then
                                            clsMain.Base.Tools.ActiveTool.TempUpperLevel = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    ' The current alarm band accepts 0 to 50, the boost time 0 to
                                    ' 15 and the reduction delay 0 to 60, each inclusive.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolCurrentAlarmBand
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 50 Then
                                            clsMain.Base.Tools.ActiveTool.HeatCurrentAlarmBand = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolMaxBoostTime
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 15 Then
                                            clsMain.Base.Tools.ActiveTool.BoostTime = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolReductionDelay
                                        If ZoneRequest.Value >= 0 And ZoneRequest.Value <= 60 Then
                                            clsMain.Base.Tools.ActiveTool.ReductionTime = ZoneRequest.Value
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Else
                                            ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End If
                                    ' The result is set to rrNoError first and replaced only for
                                    ' codes other than 0, 1 and 2. Those three codes select
                                    ' standard heat-up, zone synchronisation and group heat-up
                                    ' forward.
                                    Case ZoneRequest.eParameterTyp.ptModbusTCPToolStartupType
                                        ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrNoError
                                        Select Case ZoneRequest.Value
                                            Case 0
                                                clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.Standard
                                            Case 1
                                                clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.ZoneSynchronisation
                                            Case 2
                                                clsMain.Base.Tools.ActiveTool.HeatupType = Tool.eHeatupType.GroupHeatupForward
                                            Case Else
                                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrOutOfRange
                                        End Select
                                End Select
                            Else
                                ' With the zones running, a tool setting is refused as read-only
                                ' and no value in the tool changes.
                                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrParameterIsReadOnly
                            End If
                        End If
                End Select
            Else
                'Zone no or parametertype not valid
                ZoneRequest.RequestResult = ZoneRequest.eRequestResult.rrInvalidZoneNo
            End If
        Next
    End Sub


#End Region


End Class
