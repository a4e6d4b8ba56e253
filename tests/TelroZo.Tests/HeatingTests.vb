Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports FS.NetDCU
Imports Sellator
Imports Sellator.SellatorBase
Imports Xunit

''' <summary>
''' Heating on and off, device stop, boost and reduction, the regulation each second and the mould
''' doctor, run from the main window (frmMain.HandleActions as its buttons call it) with the CAN port
''' stand-in (the boards' values) and the DIO port file (inputs and output contacts).
''' </summary>
<Collection("TelroZo")>
Public Class HeatingTests
    Implements IDisposable

    Private ReadOnly Fx As TelroZoFixture
    Private ReadOnly Main As frmMain
    Private ReadOnly Tool As Tool

    ' The boards' objects (DRV_TR4_CB1): setpoint (x100), actual temperature, status word, zone mode,
    ' rate level, current and installed current (x100).
    Private Const SETPOINT As Integer = &H2004
    Private Const ACTUAL As Integer = &H2005
    Private Const STATUS As Integer = &H2002
    Private Const MODE As Integer = &H200C
    Private Const RATELEVEL As Integer = &H2010
    Private Const CURRENT As Integer = &H2015
    Private Const INSTALLED As Integer = &H2012

    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
        Main = fx.Main
        Tool = Base.Tools.ActiveTool
        Assert.True(TelroZoFixture.Pump(Function() Base.Hardware.DeviceReady AndAlso Main.btnZoneStart.Enabled, 15))
        For Each z As Zone In Tool.Zones
            z.TempSetPoint = 200
            Board(z.No, ACTUAL, 200)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Base.SystemState.OperationMode = eOperationMode.RegulationZonesOn Then Main.HandleActions(Main.btnZoneStart, Nothing)
        For Each z As Zone In Tool.Zones
            z.TempSetPoint = 0
            z.CurrentSetPoint = 0
            Board(z.No, STATUS, 0)
            Board(z.No, RATELEVEL, 0)
            Board(z.No, CURRENT, 0)
            Board(z.No, INSTALLED, 0)
        Next
        File.WriteAllBytes(Path.Combine(Fx.Folder.FullName, "DIO1.bin"), New Byte(3) {})
        Base.SystemState.ContractorOverwrite = False
        If Base.IsUserLoggedOn Then Base.Logoff()
        TelroZoFixture.Pump(Function() False, 1.5)
    End Sub

    <Fact>
    Public Sub ZoneStartSwitchesTheBoardsIntoRegulationAndOff()
        Main.HandleActions(Main.btnZoneStart, Nothing)
        Assert.Equal(eOperationMode.RegulationZonesOn, Base.SystemState.OperationMode)
        ' The zones' setpoints go to the boards, their PID values are confirmed and the boards regulate.
        Assert.True(TelroZoFixture.Pump(Function() Board(1, SETPOINT) = 20000 AndAlso Board(8, MODE) = DeviceZone.eOperationMode.AutomaticPID AndAlso Tool.Zones.All(Function(z) z.RunMode = eZoneRunMode.zrmRunningAutoStarted), 10))
        Assert.True(Contact(3, &H4))
        Main.HandleActions(Main.btnZoneStart, Nothing)
        Assert.Equal(eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)
        Assert.True(TelroZoFixture.Pump(Function() Board(1, SETPOINT) = 0 AndAlso Board(8, MODE) = DeviceZone.eOperationMode.Off, 5))
    End Sub

    <Fact>
    Public Sub StartTypesDecideWhetherAndHowTheZonesStart()
        Dim startType As eStartType = Base.SystemSettings.StartType
        Try
            Base.SystemSettings.StartType = eStartType.DirectStartWithReduction
            Main.HandleActions(Main.btnZoneStart, Nothing)
            Assert.Equal(eOperationMode.RegulationZonesOn, Base.SystemState.OperationMode)
            Assert.Equal(eReductionState.asEnabledIntern, Base.SystemState.ReductionState)
            Main.HandleActions(Main.btnZoneStart, Nothing)

            ' The start timer dialog: Exit cancels the start.
            Base.SystemSettings.StartType = eStartType.StartWithTimer
            Using TelroZoFixture.Answer(Of frmStartTimer)(Sub(f) TelroZoFixture.Press(f.btnExit))
                Main.HandleActions(Main.btnZoneStart, Nothing)
            End Using
            Assert.Equal(eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)

            ' Armed for a start time two seconds ahead, with reduction: the zones start when it comes.
            Base.SystemSettings.StartTimerDateTime = Date.Now.AddSeconds(2)
            Using TelroZoFixture.Answer(Of frmStartTimer)(Sub(f)
                                               f.chkStartWithReduction.Checked = True
                                               TelroZoFixture.Press(f.btnStart)
                                           End Sub)
                Main.HandleActions(Main.btnZoneStart, Nothing)
            End Using
            Assert.True(Date.Now >= Base.SystemSettings.StartTimerDateTime)
            Assert.Equal(eOperationMode.RegulationZonesOn, Base.SystemState.OperationMode)
            Assert.Equal(eReductionState.asEnabledIntern, Base.SystemState.ReductionState)
        Finally
            Base.SystemSettings.StartType = startType
        End Try
    End Sub

    <Fact>
    Public Sub DeviceStopSavesTheToolOpensTheContactorAndShutsDown()
        Dim toolFile As String = Path.Combine(Fx.Folder.FullName, "Tools", "Default.FTF")
        Assert.True(Base.Logon(eUserLevel.ulSetupMan, Base.SystemSettings.GetPassword(eUserLevel.ulSetupMan)))
        Tool.Zones(0).TempSetPoint = 123
        Dim shutdown As FieldInfo = GetType(frmMain).GetField("m_ShutdownCounterFlag", BindingFlags.NonPublic Or BindingFlags.Instance)
        Try
            Main.HandleActions(Main.btnDeviceStop, Nothing)
            ' The next beat shuts down (a reboot, which ends the program): it is not let run here.
            Assert.Equal(1, CInt(shutdown.GetValue(Main)))
        Finally
            shutdown.SetValue(Main, 0)
            Main.btnZoneStart.Enabled = True
            Main.btnDeviceStop.Enabled = True
        End Try
        Assert.Contains("TempSetPoint=""123""", File.ReadAllText(toolFile))
        Assert.False(Contact(3, &H4))
        Assert.True(Base.SystemState.ContractorOverwrite)
    End Sub

    <Fact>
    Public Sub BoostAndReductionButtonsToggleAndTheBoardsGetTheirSetpoints()
        For Each z As Zone In Tool.Zones
            z.TempBoost = 20
        Next
        Main.HandleActions(Main.btnZoneStart, Nothing)
        Assert.True(TelroZoFixture.Pump(Function() Board(1, SETPOINT) = 20000, 10))

        Main.HandleActions(Main.btnBoost, Nothing)
        Assert.Equal(eBoostState.asWaitForBoostSetPoint, Base.SystemState.BoostState)
        Assert.True(TelroZoFixture.Pump(Function() Board(1, SETPOINT) = 22000, 5))
        For Each z As Zone In Tool.Zones
            Board(z.No, ACTUAL, 219)
        Next
        Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.BoostState = eBoostState.asEnabledIntern, 5))
        Main.HandleActions(Main.btnBoost, Nothing)
        Assert.Equal(eBoostState.asDisabled, Base.SystemState.BoostState)

        Main.HandleActions(Main.btnReduction, Nothing)
        Assert.Equal(eReductionState.asEnabledIntern, Base.SystemState.ReductionState)
        Assert.True(TelroZoFixture.Pump(Function() Board(1, SETPOINT) = Tool.Zones(0).TempReduction * 100, 5))
        Main.HandleActions(Main.btnReduction, Nothing)
        Assert.Equal(eReductionState.asDisabled, Base.SystemState.ReductionState)
        For Each z As Zone In Tool.Zones
            z.TempBoost = 0
        Next
    End Sub

    <Fact>
    Public Sub ExternalInputsStartAndEndBoostAndReduction()
        Dim lockIn As Boolean = Base.SystemSettings.ExternalReductionLockIn
        Base.SystemSettings.ExternalReductionLockIn = True
        Try
            Main.HandleActions(Main.btnZoneStart, Nothing)
            ' Boost input (port 1, &H40): an externally started boost ends with the input.
            Input(1, &H40)
            Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.BoostState = eBoostState.asWaitForBoostSetPoint, 3))
            Assert.True(Base.SystemState.isBootsOrReductionExternalActivated)
            Input(1, 0)
            Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.BoostState = eBoostState.asDisabled, 3))

            ' Reduction input (port 2, &H08): the reduction timer starts; the button ends its wait;
            ' with lock-in, the input's end leaves the reduction on, the button ends it.
            Input(2, &H8)
            Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.ReductionState = eReductionState.asTimerStarted, 3))
            Assert.False(Base.SystemState.ReductionInProcess)
            Main.HandleActions(Main.btnReduction, Nothing)
            Assert.Equal(eReductionState.asEnabledExternal, Base.SystemState.ReductionState)
            Input(2, 0)
            Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.ReductionState = eReductionState.asEnabledIntern, 3))
            Main.HandleActions(Main.btnReduction, Nothing)
            Assert.Equal(eReductionState.asDisabled, Base.SystemState.ReductionState)
        Finally
            Base.SystemSettings.ExternalReductionLockIn = lockIn
        End Try
    End Sub

    <Fact>
    Public Sub ActualValuesComeBackAndATemperatureOutOfItsBandSetsTheAlarmContact()
        ' Zone 1 draws the current it has installed (read while the zones are off), 2.5 A.
        Board(1, INSTALLED, 250)
        Board(1, CURRENT, 250)
        Assert.True(TelroZoFixture.Pump(Function() Tool.Zones(0).CurrentInstalledValue = 2.5, 3))
        Main.HandleActions(Main.btnZoneStart, Nothing)
        ' Alarm 1 (port 2, &H40) is set while the zones are off and clears once they regulate in their band.
        Assert.True(TelroZoFixture.Pump(Function() Not Contact(2, &H40), 10))
        Board(1, ACTUAL, 150)
        Board(1, RATELEVEL, 53)
        Assert.True(TelroZoFixture.Pump(Function() Tool.Zones(0).TempActualValue = 150 AndAlso Tool.Zones(0).RateLevelActual = 53 AndAlso Contact(2, &H40), 5))
        Assert.True(Tool.Zones(0).isUnderTemperature)
        Assert.Equal(2.5, Tool.Zones(0).CurrentActualValue)
        Board(1, ACTUAL, 200)
        Assert.True(TelroZoFixture.Pump(Function() Not Contact(2, &H40), 5))
    End Sub

    <Fact>
    Public Sub AdaptionRunsOnTheBoardAndTakesThePIDValuesItFound()
        Dim zone As Zone = Tool.Zones(0)
        Main.HandleActions(Main.btnZoneStart, Nothing)
        Assert.True(TelroZoFixture.Pump(Function() zone.RunMode = eZoneRunMode.zrmRunningAutoStarted, 10))
        ' An adaption asked for while the zone regulates.
        zone.hasAdaptionRequestFlag = True
        Assert.True(TelroZoFixture.Pump(Function() Board(1, MODE) = DeviceZone.eOperationMode.Adaption AndAlso zone.RunMode = eZoneRunMode.zrmAdaptionStarted, 10))
        ' The board reports the adaption in its status word, finds the PID values, and is back in Off.
        Board(1, STATUS, DeviceZone.eOperationMode.Adaption)
        Assert.True(TelroZoFixture.Pump(Function() Base.Hardware.Zones(0).SubOperationMode = DeviceZone.eSubOperationMode.Adaption, 3))
        Board(1, &H200D, 7)
        Board(1, STATUS, DeviceZone.eOperationMode.Off)
        Assert.True(TelroZoFixture.Pump(Function() zone.RunMode = eZoneRunMode.zrmRunningAutoStarted, 8))
        Assert.True(zone.isAdaptionDone)
        Assert.Equal(7.0, zone.Parameter_P)
        Assert.Equal(DeviceZone.eOperationMode.AutomaticPID, CType(Board(1, MODE), DeviceZone.eOperationMode))
    End Sub

    <Fact>
    Public Sub ATriacErrorSwitchesTheZonesOffAndOpensTheContactor()
        Main.HandleActions(Main.btnZoneStart, Nothing)
        Assert.True(TelroZoFixture.Pump(Function() Contact(3, &H4), 3))
        ' The TRIAC flag is bit 4 of the status word.
        Board(3, STATUS, &H10)
        Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.OperationMode = eOperationMode.RegulationZonesOff, 5))
        Assert.True(Tool.Zones(2).isTRIACError)
        Assert.False(Contact(3, &H4))
        Assert.False(Main.btnZoneStart.Enabled)
        Board(3, STATUS, 0)
        Assert.True(TelroZoFixture.Pump(Function() Not Tool.isTRIACError, 3))
        Main.btnZoneStart.Enabled = True
        For Each b As SellatorButton In {Main.btnLogin, Main.btnTool, Main.btnSystem}
            b.Enabled = True
        Next
    End Sub

    <Fact>
    Public Sub MouldDoctorDiagnosisStartsStopsExportsItsReportAndShowsItsDialogs()
        For Each z As Zone In Tool.Zones
            Board(z.No, ACTUAL, 30)
            Board(z.No, CURRENT, 250)
        Next
        ' From the grid to the mould doctor: the hardware diagnostic runs, the heating contactor is open.
        Main.HandleActions(Main.btnDisplayLeft, Nothing)
        Assert.Equal(eOperationMode.DiagnoseStopped, Base.SystemState.OperationMode)
        Assert.True(TelroZoFixture.Pump(Function() Base.Hardware.DiagnosticStateMachine = Device.eDiagnosticStateMachine.DiagnosticRunning AndAlso Base.SystemState.isDiagStartPossible, 5))
        Assert.False(Contact(3, &H4))

        ' The diagnosis heats zone after zone: back in normal mode, the contactor closed.
        Main.HandleActions(Main.btnDiagStart, Nothing)
        Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.SystemDiagMode = eSystemDiagMode.DiagnoseInProccess, 10))
        Assert.Equal(Device.eDiagnosticStateMachine.NormalModeRunning, Base.Hardware.DiagnosticStateMachine)
        Assert.True(Contact(3, &H4))
        ' The zone under test runs in adjuster mode on its board, and stays in it between the passes.
        Dim underTest As Integer = Base.SystemState.DiagZonesSortedByCurrent.Item(Base.SystemState.DiagZoneIdx).No
        Assert.True(TelroZoFixture.Pump(Function() Board(underTest, MODE) = DeviceZone.eOperationMode.Manual, 5))
        Assert.False(TelroZoFixture.Pump(Function() Board(underTest, MODE) <> DeviceZone.eOperationMode.Manual, 2.5))
        Main.HandleActions(Main.btnDiagStop, Nothing)
        Assert.Equal(eOperationMode.DiagnoseStopped, Base.SystemState.OperationMode)
        Assert.True(TelroZoFixture.Pump(Function() Not Contact(3, &H4) AndAlso Main.btnToolDiag.Enabled, 3))

        ' The report goes to the USB stick (the first folder \HARD DISK...).
        Dim stick As String = Nothing
        If Not Base.isUSBStickAvailable Then stick = Directory.CreateDirectory("/HARD DISK TelroZo.Tests").FullName
        Dim report As String = Path.Combine(Base.USBStickDirName, Tool.Name & ".FDF")
        Try
            Assert.True(Tool.ExportDiagnosticReport(False))
            Assert.Contains("DiagnosticStatus=", File.ReadAllText(report))
        Finally
            File.Delete(report)
            If stick IsNot Nothing Then Directory.Delete(stick, True)
        End Try

        Dim toolName As String = Nothing
        Using TelroZoFixture.Answer(Of frmDiagnosticDialog)(Sub(f)
                                                 toolName = f.labToolName.Text
                                                 TelroZoFixture.Press(f.btnKeepTool)
                                             End Sub)
            TelroZoFixture.Press(Main.btnToolDiag)
        End Using
        Assert.Contains("'Default'", toolName)
        Dim title As String = Nothing
        Using TelroZoFixture.Answer(Of frmDiagDetails)(Sub(f)
                                            title = f.HeaderDiagDetails.Text
                                            TelroZoFixture.Press(f.btnExit)
                                        End Sub)
            Assert.Equal(DialogResult.Cancel, New frmDiagDetails().ShowDiagDetailDialog(Tool.Zones(1)))
        End Using
        Assert.EndsWith(Tool.Zones(1).Caption, title)
        ' A zone's installed current off its setpoint: Enter with the correction left unticked keeps the setpoint.
        Board(2, INSTALLED, 500)
        Tool.Zones(1).CurrentSetPoint = 2
        Assert.True(TelroZoFixture.Pump(Function() Tool.Zones(1).Diagnostic.RawStatus = eZoneDiagStatus.zde6, 5))
        Using TelroZoFixture.Answer(Of frmDiagDetails)(Sub(f) TelroZoFixture.Press(f.btnEnter))
            Assert.Equal(DialogResult.OK, New frmDiagDetails().ShowDiagDetailDialog(Tool.Zones(1)))
        End Using
        Assert.Equal(2.0, Tool.Zones(1).CurrentSetPoint)

        ' Back to the grid; leaving an unfinished diagnosis asks first.
        Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(f) TelroZoFixture.Press(f.btnYes))
            Main.HandleActions(Main.btnDisplayRight, Nothing)
        End Using
        Assert.Equal(eOperationMode.RegulationZonesOff, Base.SystemState.OperationMode)
    End Sub

    ' A board's value (node = zone's board, sub-index = its place on the board) at the CAN port stand-in.
    Private Shared Sub Board(ByVal zoneNo As Integer, ByVal index As Integer, ByVal value As Integer)
        CanPort.SetValue((zoneNo - 1) \ 4 + 1, index, (zoneNo - 1) Mod 4 + 1, value)
    End Sub

    Private Shared Function Board(ByVal zoneNo As Integer, ByVal index As Integer) As Integer
        Return CanPort.GetValue((zoneNo - 1) \ 4 + 1, index, (zoneNo - 1) Mod 4 + 1).GetValueOrDefault()
    End Function

    ' The DIO port file: byte N is port N.
    Private Function Contact(ByVal port As Integer, ByVal bit As Integer) As Boolean
        Return (File.ReadAllBytes(Path.Combine(Fx.Folder.FullName, "DIO1.bin"))(port) And bit) <> 0
    End Function

    Private Sub Input(ByVal port As Integer, ByVal value As Byte)
        Using f As New FileStream(Path.Combine(Fx.Folder.FullName, "DIO1.bin"), FileMode.Open)
            f.Position = port
            f.WriteByte(value)
        End Using
    End Sub
End Class
