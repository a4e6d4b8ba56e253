' Answers a FANUC machine's per-zone reads and writes against the active tool's zones, using
' 1-based zone numbers. The first request that finds the system in the zones-off mode starts
' regulation through the main form. Read requests fill each request's value from zone and system
' state, including two status words built by adding bit values. Write requests change setpoints,
' limits or the adaption request, and reject parameters that can't be written. Finally the device
' status is set from the alarm-1 contact and the reduction and boost state.
Imports System.IO.Ports

Imports SellatorBase

Public Class FANUC
    Private m_FrmMain As frmMain
    ''' <summary>
    ''' Set only once the automatic start has run, so the zones-off check repeats on each request
    ''' until the start is triggered.
    ''' </summary>
    Private m_FirstInterfaceStartDone As Boolean = False

    Public Sub New(ByVal MainForm As frmMain)
        m_FrmMain = MainForm
    End Sub

    ''' <summary>
    ''' Each ZoneRequest in Req is updated in place with its value and result, and Req gets the
    ''' device status.
    ''' </summary>
    Friend Sub HandleFANUCProtocol(ByRef Req As DevReq.DeviceRequest)

        Dim ZR As DevReq.ZoneRequest

        'Ab erstem Kommunikationskontakt automatisch auf Run-Modus
        If Not m_FirstInterfaceStartDone Then
            If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                m_FirstInterfaceStartDone = True
            End If
        End If

        For Each ZR In Req.ZoneRequests
            With ZR
                ' Zone numbers start at 1 and map to index ZoneNo - 1; any number above the zone
                ' count gets rrInvalidZoneNo.
                If .ZoneNo <= Base.Tools.ActiveTool.Zones.Count Then
                    Select Case .RequestTyp
                        Case DevReq.ZoneRequest.eRequestTyp.rtSendParameter 'Werte lesen
                            Select Case .ParameterTyp
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucTempActual
                                    ' The sensor state overrides the measured value: a sensor
                                    ' break reports 800, a reverse connection reports 0, and any
                                    ' other state reports the actual temperature.
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).SensorState = eSensorState.seSensorBreak Then
                                        .Value = 800
                                    ElseIf Base.Tools.ActiveTool.Zones(.ZoneNo - 1).SensorState = eSensorState.seReverseConnect Then
                                        .Value = 0
                                    Else
                                        .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).TempActualValue
                                    End If
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucCurrentActual
                                    .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).CurrentActualValue
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucRateLevel 'Senso Rate in Prozent
                                    .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).RateLevelActual
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucTempSetpoint
                                    ' An inactive zone reports -2 rather than its setpoint, the
                                    ' same value that switches a zone off when it is written.
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv Then
                                        .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).TempSetPoint(False)
                                    Else
                                        .Value = -2
                                    End If
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucLimitValueLow
                                    .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempLowerLevel
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucLimitValueHigh
                                    .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempUpperLevel
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucTempUnit
                                    ' The unit is always reported as 0.1; writes to it only check
                                    ' the value and store nothing.
                                    .Value = 0.1
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucAdaption
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdaptionInProcess(False) = True Then
                                        .Value = 1
                                    Else
                                        .Value = 0
                                    End If
                                ' The word is a sum of bits: 1 under-temperature, 2
                                ' over-temperature, 4 current warning, 128 sensor break and 16384
                                ' alarm-1 contact. For example, a zone that is too cold and has a
                                ' current warning reports 1 + 4 = 5.
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucStateWord1
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isTempWarning Then
                                        If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isUnderTemperature Then
                                            .Value = 1
                                        ElseIf Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isOverTemperature Then
                                            .Value = 2
                                        End If
                                    Else
                                        .Value = 0
                                    End If
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isCurrentWarning Then .Value += 4
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).SensorState = eSensorState.seSensorBreak Then .Value += 128
                                    If Base.SystemState.isAlarm1ContactCondition = True Then .Value += 16384
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucStateWord2
                                    ' Adds 16 while startup is in progress and 256 while adaption
                                    ' runs, so both together add 272.
                                    If Base.SystemState.isStartupInProcess = True Then .Value += 16
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdaptionInProcess(False) = True Then .Value += 256

                            End Select
                            ' Every read request in this branch gets rrNoError, including
                            ' parameter types that matched no case above.
                            .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError

                        ' Plain and permanent writes are handled the same way here.
                        Case DevReq.ZoneRequest.eRequestTyp.rtWriteParameter, DevReq.ZoneRequest.eRequestTyp.rtWriteParameterPermanent 'Werte schreiben
                            Select Case .ParameterTyp
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucAdaption
                                    ' A value of 1 or 0.1 requests adaption, unless it is already
                                    ' running. Any other value clears the request flag, but only
                                    ' while adaption is running.
                                    If .Value = 1 Or .Value = 0.1 Then
                                        If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdaptionInProcess(False) = False Then
                                            Base.Tools.ActiveTool.Zones(.ZoneNo - 1).hasAdaptionRequestFlag(False) = True
                                        End If
                                    Else
                                        If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdaptionInProcess(False) = True Then
                                            Base.Tools.ActiveTool.Zones(.ZoneNo - 1).hasAdaptionRequestFlag(False) = False
                                        End If
                                    End If
                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucTempSetpoint
                                    ' -2 switches the zone off without changing its stored
                                    ' setpoint. Any other value must lie inside the tool's
                                    ' inclusive MinTemp..MaxTemp range.
                                    If .Value = -2 Then 'Ausschalten der Zone
                                        Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = False
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                    ElseIf .Value >= Base.Tools.ActiveTool.MinTemp And .Value <= Base.Tools.ActiveTool.MaxTemp Then
                                        ' The setpoint is passed through InterfaceTempSetPoint,
                                        ' and the zone is then switched on.
                                        Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempSetPoint(.Value)
                                        Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = True
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
                                    End If
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucLimitValueHigh
                                    ' The upper and lower limits are stored as given, with no
                                    ' range or ordering check.
                                    Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempUpperLevel = .Value
                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucLimitValueLow
                                    Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempLowerLevel = .Value
                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                Case DevReq.ZoneRequest.eParameterTyp.ptFanucTempUnit
                                    If .Value = 0 Or .Value = 0.1 Then

                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
                                    End If
                                ' Every parameter type not listed above, such as the actual
                                ' temperature or the status words, rejects writes.
                                Case Else
                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrParameterIsReadOnly
                            End Select
                    End Select
                Else
                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrInvalidZoneNo
                End If

            End With
        Next

        ' Unlike the Engel handler, the device error bit here comes from the alarm-1 contact
        ' condition.
        Req.UpdateDeviceStatus(Base.SystemState.isAlarm1ContactCondition, Base.SystemState.ReductionInProcess, Base.SystemState.BoostInProcess)

    End Sub


End Class
