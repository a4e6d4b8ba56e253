' Answers an Engel machine's requests for each zone against the active tool's zones, using 1-based
' zone numbers mapped to 0-based indexes. The first request that finds the system in the zones-off
' mode starts regulation through the main form. Each zone request is handled by its parameter
' type, and its status is then refreshed. Finally the device-level status is set from the TRIAC
' and watchdog errors and the reduction and boost state.
Imports System.IO.Ports

Imports SellatorBase

Public Class Engel
    Private m_FrmMain As frmMain
    ''' <summary>
    ''' Set only once the automatic start has actually been triggered, so the zones-off check
    ''' repeats on every request until that happens.
    ''' </summary>
    Private m_FirstInterfaceStartDone As Boolean = False

    Public Sub New(ByVal MainForm As frmMain)
        m_FrmMain = MainForm
    End Sub

    ''' <summary>
    ''' Req is changed in place: each ZoneRequest gets its result, value and status, and Req gets
    ''' the device status.
    ''' </summary>
    Friend Sub HandleEngelProtocol(ByVal Req As DevReq.DeviceRequest)

        'Ab erstem Kommunikationskontakt automatisch auf Run-Modus
        If Not m_FirstInterfaceStartDone Then
            ' The start is triggered by passing the zone-start button to HandleActions, as if it
            ' had been clicked, with no event args.
            If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                m_FirstInterfaceStartDone = True
            End If
        End If

        For Each ZR As DevReq.ZoneRequest In Req.ZoneRequests
            With ZR
                ' Zone numbers start at 1, so zone 3 is Zones(2); any number above the zone count
                ' gets rrInvalidZoneNo and no status update.
                If .ZoneNo <= Base.Tools.ActiveTool.Zones.Count Then

                    Select Case .RequestTyp
                        Case DevReq.ZoneRequest.eRequestTyp.rtWriteParameter
                            Select Case .ParameterTyp
                                Case DevReq.ZoneRequest.eParameterTyp.ptEngelSetPoint
                                    ' Both limits are inclusive: with MinTemp 0 and MaxTemp 400, a
                                    ' value of 400 is accepted and 401 gets rrOutOfRange with
                                    ' nothing changed.
                                    If .Value >= Base.Tools.ActiveTool.MinTemp And .Value <= Base.Tools.ActiveTool.MaxTemp Then
                                        Base.Tools.ActiveTool.Zones(.ZoneNo - 1).TempSetPoint(False) = .Value

                                        'Wenn der Adjuster noch nicht einmal aufgewärmt ist darfkein manueller Modus durchgeführt werden!
                                        If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdjusterModeManual = True Then Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdjusterModeManual = False

                                        ' A positive setpoint switches the zone on. A setpoint of
                                        ' 0 switches it off, except for zones that have a parallel
                                        ' zone, which keep their state.
                                        If .Value > 0 Then
                                            Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = True
                                        Else
                                            If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).hasParallelZone = False Then
                                                Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = False
                                            End If
                                        End If
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                    Else
                                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
                                    End If
                                    ' Whatever the outcome, the reply carries the zone's actual
                                    ' temperature in place of the value that was sent.
                                    .Value = Base.Tools.ActiveTool.Zones(.ZoneNo - 1).TempActualValue
                                Case DevReq.ZoneRequest.eParameterTyp.ptEngelOptimize
                                    Base.Tools.ActiveTool.Zones(.ZoneNo - 1).hasAdaptionRequestFlag(False) = True
                                Case DevReq.ZoneRequest.eParameterTyp.ptEngelClosedLoopControl
                                    Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = True
                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                                Case DevReq.ZoneRequest.eParameterTyp.ptEngelStandBy
                                    If Base.Tools.ActiveTool.Zones(.ZoneNo - 1).hasParallelZone = False Then
                                        Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = False
                                    End If

                                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                            End Select

                    End Select

                    With Base.Tools.ActiveTool.Zones(.ZoneNo - 1)
                        ' A current warning is reported only if the zone has a nonzero current
                        ' setpoint, has been in run mode for more than 10 and has no adaption
                        ' running.
                        Dim CurrentWarningStatus As Boolean = (.CurrentSetPoint <> 0 And .isCurrentWarning = True And .RunModeDuration > 10 And .isAdaptionInProcess(False) = False)
                        ZR.UpdateZoneStatus(.isActiv, .hasSensorError, CurrentWarningStatus, .isTempWarning)
                    End With

                Else
                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrInvalidZoneNo
                End If
            End With

        Next

        Dim BitWDG, BitTRIAC As Boolean
        BitTRIAC = m_FrmMain.m_SystemState.isTRIACError
        ' A watchdog error counts only when the settings don't ignore it; either it or a TRIAC
        ' error sets the error bit.
        BitWDG = (m_FrmMain.m_SystemState.isWatchDogError And Base.SystemSettings.IgnoreWatchDogError = False)
        Req.UpdateDeviceStatus(BitTRIAC Or BitWDG, Base.SystemState.ReductionInProcess, Base.SystemState.BoostInProcess)

    End Sub

End Class
