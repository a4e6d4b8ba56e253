Imports FS.NetDCU
Imports Sellator
Imports Xunit

' The driver as TelroZo makes it (clsPlattformDependent.InitHardware): New DRV_TR4_CB1(slave IP), Init(zones, 0, 0, 0),
' then SystemBeat on every pass of CANProcess. Board 1 holds zones 1-4 (sub-index = zone on the board).
Public Class DRV_TR4_CB1Tests

    Private Shared Function NewDevice(ByVal ZoneCount As Integer) As Sellator.DRV_TR4_CB1
        Dim Drv As New Sellator.DRV_TR4_CB1("")
        Assert.True(Drv.Init(ZoneCount, 0, 0, 0))
        Return Drv
    End Function

    <Fact>
    Public Sub DeviceBecomesReadyAfterTheThreeVersionReads()
        Dim Drv = NewDevice(8)
        Dim Beats As Integer = 0
        While Not Drv.DeviceReady And Beats < 10
            Drv.SystemBeat(enableAllZonesOutput:=False)
            Beats += 1
        End While
        ' Boot loader, software, hardware: one beat each to ask, the fourth finds the last answered.
        Assert.Equal(4, Beats)
        Assert.False(Drv.Supports60Hz)
    End Sub

    <Fact>
    Public Sub AZoneCountThatIsNoMultipleOfFourGetsABoardForItsLastZones()
        Dim Drv = NewDevice(10)
        CanPort.SetValue(3, CANBusValue.eCANBusIdentifier.ID_ERROR_SWITCH_ON_LIMIT_EXCEEDED, 2, 214)
        Drv.SystemBeat(False)
        Drv.SystemBeat(False)
        Assert.Equal(214.0, Drv.Zones.GetZoneByNo(10).TempActual)
    End Sub

    <Fact>
    Public Sub ActualTemperatureAndRateLevelSetAtTheBoardArriveInTheZone()
        Dim Drv = NewDevice(8)
        CanPort.SetValue(2, CANBusValue.eCANBusIdentifier.ID_ERROR_SWITCH_ON_LIMIT_EXCEEDED, 3, 231)
        CanPort.SetValue(2, &H2010, 3, 53)
        Drv.SystemBeat(False)
        Drv.SystemBeat(False)
        Assert.Equal(231.0, Drv.Zones.GetZoneByNo(7).TempActual)
        Assert.Equal(53, Drv.Zones.GetZoneByNo(7).RatelevelActual)
        Assert.Equal(0.0, Drv.Zones.GetZoneByNo(3).TempActual)
        ' A rate level the program writes goes out in the same beat as the poll of the one the board runs at.
        Dim RateLevel = Drv.Zones.GetZoneByNo(7).Values.GetPublicValue(CANBusValue.eValueType.vtRateLevel)
        RateLevel.SendWriteRequest(40)
        Drv.SystemBeat(False)
        Assert.Equal(CANBusValue.eValueRequestState.rsConfirmed, RateLevel.ValueRequestState)
        Assert.Equal(40, CanPort.GetValue(2, &H2010, 3))
    End Sub

    <Fact>
    Public Sub SetpointWrittenByTheProgramReachesTheBoardAndIsConfirmed()
        Dim Drv = NewDevice(4)
        Dim Setpoint = Drv.Zones(1).Values.GetPublicValue(CANBusValue.eValueType.vtTempSetpoint)
        Setpoint.SendWriteRequest(245)
        Drv.SystemBeat(False)
        ' Factor 100 of the setpoint's identifier.
        Assert.Equal(24500, CanPort.GetValue(1, CANBusValue.eCANBusIdentifier.ID_ERROR_LOAD, 2))
        Assert.Equal(CANBusValue.eValueRequestState.rsConfirmed, Setpoint.ValueRequestState)
    End Sub

    <Fact>
    Public Sub ZonesStartTheirModeOnABeatThatEnablesTheOutputsKeepItTillSwitchedOffAndTheStatusWordSetsTheirErrors()
        Dim Drv = NewDevice(4)
        Dim Zone = Drv.Zones.GetZoneByNo(4)
        Zone.IsEnabled = True
        Zone.OperationMode = DeviceZone.eOperationMode.AutomaticPID
        ' Mode 2 in the low nibble, sensor break (bit 1 of the flags above it).
        CanPort.SetValue(1, CANBusValue.eCANBusIdentifier.ID_ERROR_REFERENCE_TEMP, 4, &H22)
        Drv.SystemBeat(enableAllZonesOutput:=False)
        Assert.Null(CanPort.GetValue(1, CANBusValue.eCANBusIdentifier.ID_SCAN_NODE, 4))
        Drv.SystemBeat(enableAllZonesOutput:=True)
        Assert.Equal(2, CanPort.GetValue(1, CANBusValue.eCANBusIdentifier.ID_SCAN_NODE, 4))
        ' A beat that does not enable the outputs keeps the mode (the mould doctor's zone under test), a zone put to Off goes off.
        Drv.SystemBeat(enableAllZonesOutput:=False)
        Assert.Equal(2, CanPort.GetValue(1, CANBusValue.eCANBusIdentifier.ID_SCAN_NODE, 4))
        Zone.OperationMode = DeviceZone.eOperationMode.Off
        Drv.SystemBeat(enableAllZonesOutput:=False)
        Assert.Equal(0, CanPort.GetValue(1, CANBusValue.eCANBusIdentifier.ID_SCAN_NODE, 4))

        Assert.Equal(&H22, Zone.RuntimeStatusWord2)
        Assert.True(Zone.CheckZoneError(DeviceZone.eZoneError.SensorBreak))
        Assert.False(Zone.CheckZoneError(DeviceZone.eZoneError.TRIACFailed))
        Assert.Equal(DeviceZone.eSensorState.SensorBreak, Zone.SensorState)
    End Sub

    <Fact>
    Public Sub StartInputIsSeenOnceAsAChange()
        ' The DIO port file of the coredll stand-in: byte N is port N; START is port 1, bit &H40.
        Dim DioFile As String = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("COREDLL_DIO1", DioFile)
        Dim Drv = NewDevice(4)
        Assert.False(Drv.CheckInputContact(Device.eInputContact.ExternalBoost, True))
        IO.File.WriteAllBytes(DioFile, {0, &H40, 0, 0})
        Assert.True(Drv.CheckInputContact(Device.eInputContact.ExternalBoost, True))
        Assert.False(Drv.CheckInputContact(Device.eInputContact.ExternalBoost, True))
        Assert.True(Drv.CheckInputContact(Device.eInputContact.ExternalBoost))
        Environment.SetEnvironmentVariable("COREDLL_DIO1", Nothing)
        IO.File.Delete(DioFile)
    End Sub

End Class
