Imports SellatorBase

''' <summary>
''' Answers EloTech parameter requests for the active tool. A send request reads the parameter
''' into the request's value; a write request (RAM or permanent) sets it. Parameters not listed
''' are read as 0 and refused as read-only on write.
''' </summary>
Public Class Elotech
    ''' <summary>
    ''' Main form whose zone start button is triggered on the first request that finds the system in
    ''' RegulationZonesOff.
    ''' </summary>
    Private m_FrmMain As frmMain
    ''' <summary>
    ''' Kept per instance and never reset, so the automatic start happens at most once in this
    ''' object's lifetime.
    ''' </summary>
    Private m_FirstInterfaceStartDone As Boolean = False

    Public Sub New(ByVal MainForm As frmMain)
        m_FrmMain = MainForm
    End Sub

    ''' <summary>
    ''' Each zone request in Req gets its own result. The device ID is checked first, then the zone
    ''' number, then read or write. A device ID request therefore succeeds whatever ZoneNo it
    ''' carries.
    ''' </summary>
    Friend Sub HandleElotechProtocol(ByRef Req As DevReq.DeviceRequest)

        'Ab erstem Kommunikationskontakt automatisch auf Run-Modus
        If Not m_FirstInterfaceStartDone Then
            ' The first request starts the zones once, and only out of Standby; otherwise the
            ' check repeats on the next request.
            If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff Then
                ' Calls the form's action handler with the start button as sender and no event
                ' arguments.
                m_FrmMain.HandleActions(m_FrmMain.btnZoneStart, Nothing)
                m_FirstInterfaceStartDone = True
            End If
        End If

        ' Requests are answered independently. A rejected one does not stop the rest, and each
        ' carries its own RequestResult back to the caller.
        For Each ZR As DevReq.ZoneRequest In Req.ZoneRequests
            With ZR
                ' The device ID is the only parameter that belongs to no zone.
                If .ParameterTyp = DevReq.ZoneRequest.eParameterTyp.ptElotechDeviceID Then
                    If .RequestTyp = DevReq.ZoneRequest.eRequestTyp.rtSendParameter Then
                        ' Comes from the system settings, so no zone or tool is looked up.
                        .Value = Base.SystemSettings.DeviceID
                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
                    Else
                        .RequestResult = DevReq.ZoneRequest.eRequestResult.rrParameterIsReadOnly
                    End If

                ' For example, with 8 zones in the active tool, ZoneNo 1 to 8 are accepted, and 0
                ' or 9 give rrInvalidZoneNo before any zone index is formed.
                ElseIf .ZoneNo < 1 Or .ZoneNo > Base.Tools.ActiveTool.Zones.Count Then
                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrInvalidZoneNo

                ElseIf .RequestTyp = DevReq.ZoneRequest.eRequestTyp.rtSendParameter Then
                    ' A read is always rrNoError, even for a parameter that ReadParameter does not
                    ' list and answers with 0.
                    ReadParameter(ZR, Base.Tools.ActiveTool.Zones(.ZoneNo - 1))
                    .RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError

                Else
                    ' A write to RAM is temporary, a permanent write is kept with the tool.
                    WriteParameter(ZR, Base.Tools.ActiveTool.Zones(.ZoneNo - 1), .RequestTyp = DevReq.ZoneRequest.eRequestTyp.rtWriteParameter)
                End If
            End With
        Next

        ' Sent once after all zone requests. The device alarm is the alarm 1 contact state, with
        ' the reduction and boost flags from the system state.
        Req.UpdateDeviceStatus(Base.SystemState.isAlarm1ContactCondition, Base.SystemState.ReductionInProcess, Base.SystemState.BoostInProcess)

    End Sub

    ''' <summary>
    ''' Tool-wide values (MinTemp, MaxTemp, current alarm band, startup power reduction, startup
    ''' time) read the same for every zone. Boolean switches are answered as 1 or 0. The set point
    ''' is read with False, the same argument WriteParameter passes for a permanent write.
    ''' </summary>
    Private Sub ReadParameter(ByVal ZR As DevReq.ZoneRequest, ByVal Z As Zone)
        With Z
            Select Case ZR.ParameterTyp
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempActual
                    ZR.Value = .TempActualValue
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechCurrentActual
                    ZR.Value = .CurrentActualValue
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPointActual
                    ZR.Value = .TempSetPointEffectiv
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_1
                    ZR.Value = .TempSetPoint(False)
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_2_Reduction
                    ZR.Value = .TempReduction
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_3_Boost
                    ZR.Value = .TempBoost
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPointMin
                    ZR.Value = Base.Tools.ActiveTool.MinTemp
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPointMax
                    ZR.Value = Base.Tools.ActiveTool.MaxTemp
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempOffset
                    ZR.Value = .TempOffset
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempALARM_Low
                    ZR.Value = .TempLowerLevel
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempALARM_High
                    ZR.Value = .TempUpperLevel
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechCurrentBorder
                    ZR.Value = Base.Tools.ActiveTool.HeatCurrentAlarmBand
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_P_Parameter
                    ZR.Value = .Parameter_P
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_I_Parameter
                    ZR.Value = .Parameter_I
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_D_Parameter
                    ZR.Value = .Parameter_D
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechRateLevelActual
                    ZR.Value = .RateLevelActual
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechRateLevelManual
                    ZR.Value = .RateLevelManual
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechRateLevelBorder
                    ZR.Value = .RateLevelBorder
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechRateLevelStartUp
                    ZR.Value = Base.Tools.ActiveTool.StartupPowerReduction
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechStartupTime
                    ZR.Value = Base.Tools.ActiveTool.StartupTimeMinutes
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechADAOnOff
                    ' The Boolean goes out as 1 or 0, matching the 0 or 1 that WriteParameter
                    ' accepts for this parameter.
                    ZR.Value = IIf(.isAdaptionInProcess(False), 1, 0)
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechAdjusterModeOnOff
                    ZR.Value = IIf(.isAdjusterModeManual, 1, 0)
                Case Else
                    ZR.Value = 0
            End Select
            ' Zone status flags go back only with reads. WriteParameter does not refresh them.
            ZR.UpdateZoneStatus(.isActiv, .hasSensorError, .isCurrentWarning, .isTempWarning)
        End With
    End Sub

    ''' <summary>
    ''' Ranges are those of the Modbus interface: set points within the tool's MinTemp to MaxTemp,
    ''' rate levels 0 to 100 %, switches 0 or 1.
    ''' </summary>
    Private Sub WriteParameter(ByVal ZR As DevReq.ZoneRequest, ByVal Z As Zone, ByVal isTemporary As Boolean)
        ' Starts True so that a parameter without a check, such as the offset, ends with
        ' rrNoError.
        Dim isInRange As Boolean = True
        With Z
            Select Case ZR.ParameterTyp
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_1
                    ' With MinTemp 50 and MaxTemp 400, 400 is stored and 401 gives rrOutOfRange
                    ' with the zone unchanged.
                    isInRange = ZR.Value >= Base.Tools.ActiveTool.MinTemp And ZR.Value <= Base.Tools.ActiveTool.MaxTemp
                    ' The set point is the only write where RAM and permanent differ. Every other
                    ' parameter is stored the same way for both request types.
                    If isInRange Then .TempSetPoint(isTemporary) = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_2_Reduction
                    ' The lower bound is 0 here, not MinTemp, so a reduction value below the
                    ' tool's minimum is accepted.
                    isInRange = ZR.Value >= 0 And ZR.Value <= Base.Tools.ActiveTool.MaxTemp
                    If isInRange Then .TempReduction = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempSetPoint_3_Boost
                    ' The upper bound is fixed at 9999 and does not depend on the tool.
                    isInRange = ZR.Value >= 0 And ZR.Value <= 9999
                    If isInRange Then .TempBoost = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempOffset
                    ' Stored as sent. Any value, negative included, is accepted.
                    .TempOffset = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempALARM_Low
                    isInRange = ZR.Value >= 0
                    If isInRange Then .TempLowerLevel = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechTempALARM_High
                    isInRange = ZR.Value >= 0
                    If isInRange Then .TempUpperLevel = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_P_Parameter
                    isInRange = ZR.Value >= 0 And ZR.Value <= 100
                    If isInRange Then .Parameter_P = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_I_Parameter
                    isInRange = ZR.Value >= 0 And ZR.Value <= 10000
                    If isInRange Then .Parameter_I = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotech_D_Parameter
                    isInRange = ZR.Value >= 0 And ZR.Value <= 10000
                    If isInRange Then .Parameter_D = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechRateLevelManual
                    isInRange = ZR.Value >= 0 And ZR.Value <= 100
                    If isInRange Then .RateLevelManual = ZR.Value
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechADAOnOff
                    isInRange = ZR.Value = 0 Or ZR.Value = 1
                    ' A write sets the adaption request flag, while a read of this parameter
                    ' reports isAdaptionInProcess. The value read back comes from a different
                    ' property than the one written.
                    If isInRange Then .hasAdaptionRequestFlag(False) = (ZR.Value = 1)
                Case DevReq.ZoneRequest.eParameterTyp.ptElotechAdjusterModeOnOff
                    isInRange = ZR.Value = 0 Or ZR.Value = 1
                    If isInRange Then .isAdjusterModeManual = (ZR.Value = 1)
                Case Else
                    ' Covers every parameter without a write case, such as the actual temperature,
                    ' current, MinTemp, MaxTemp and the rate level actual.
                    ZR.RequestResult = DevReq.ZoneRequest.eRequestResult.rrParameterIsReadOnly
                    ' Returns early so the result block below cannot overwrite
                    ' rrParameterIsReadOnly.
                    Return
            End Select
        End With
        If isInRange Then
            ZR.RequestResult = DevReq.ZoneRequest.eRequestResult.rrNoError
        Else
            ' A value out of range is never stored, so the zone keeps its previous setting.
            ZR.RequestResult = DevReq.ZoneRequest.eRequestResult.rrOutOfRange
        End If
    End Sub

End Class
