Imports SellatorBase

''' <summary>
''' Answers ARBURG zone requests for the active tool. Every request is answered with the zone's
''' actual temperature and status.
''' </summary>
Public Class Arburg
    Private m_FrmMain As frmMain
    Private m_FirstInterfaceStartDone As Boolean = False

    Public Sub New(ByVal MainForm As frmMain)
        m_FrmMain = MainForm
    End Sub

    Friend Sub HandleArburgProtocol(ByRef Req As DevReq.DeviceRequest)

        'Ab erstem Kommunikationskontakt automatisch auf Run-Modus
        If Not m_FirstInterfaceStartDone Then
            ' The first request starts the zones once, and only out of Standby; otherwise the
            ' check repeats on the next request.
            If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                m_FirstInterfaceStartDone = True
            End If
        End If

        For Each ZR As DevReq.ZoneRequest In Req.ZoneRequests
            With ZR
                ' ZoneNo counts from 1, so zone n is Zones(n - 1).
                If .ZoneNo >= 1 And .ZoneNo <= Base.Tools.ActiveTool.Zones.Count Then
                    Select Case .ParameterTyp
                        Case DevReq.ZoneRequest.eParameterTyp.ptArburgTempSetpoint
                            ' In range, both limits inclusive, the value becomes the interface
                            ' set point and the zone is switched on.
                            If .Value >= Base.Tools.ActiveTool.MinTemp And .Value <= Base.Tools.ActiveTool.MaxTemp Then
                                Base.Tools.ActiveTool.Zones(.ZoneNo - 1).InterfaceTempSetPoint(.Value)
                                Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isActiv = True
                                .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                            Else
                                .RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
                            End If
                        Case DevReq.ZoneRequest.eParameterTyp.ptArburgRateLevel
                            ' The rate level in percent is taken only in manual adjuster mode.
                            If .Value >= 0 And .Value <= 100 And Base.Tools.ActiveTool.Zones(.ZoneNo - 1).isAdjusterModeManual Then
                                Base.Tools.ActiveTool.Zones(.ZoneNo - 1).RateLevelManual = .Value
                                .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                            Else
                                .RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
                            End If
                        Case DevReq.ZoneRequest.eParameterTyp.ptArburgZoneIsActiv
                            ' Only asks for the zone's state, which is filled in below.
                            .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                    End Select

                    With Base.Tools.ActiveTool.Zones(.ZoneNo - 1)
                        ' The answer carries the actual temperature whatever the request.
                        ZR.Value = .TempActualValue
                        ZR.UpdateZoneStatus(.isActiv, .hasSensorError, .isCurrentWarning, .isTempWarning)
                    End With
                Else
                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrInvalidZoneNo
                End If
            End With
        Next

        ' The device alarm here is the alarm 1 contact state, as for FANUC.
        Req.UpdateDeviceStatus(Base.SystemState.isAlarm1ContactCondition, Base.SystemState.ReductionInProcess, Base.SystemState.BoostInProcess)

    End Sub

End Class
