Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Sellator
Imports Xunit

''' <summary>
''' The NVS needle-valve controller and the DMS controller as TelroZo runs them, against the
''' stand-in peers on 127.0.0.1 (stubs/NVSPeer, stubs/DMSPeer), reached through the program's own settings.
''' </summary>
<Collection("TelroZo")>
Public Class NVSDMSTests
    Private ReadOnly Fx As TelroZoFixture

    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
    End Sub

    ''' <summary>A touch on a SellatorButton: its release raises Click.</summary>
    Private Shared Sub Touch(ByVal button As SellatorButton)
        GetType(SellatorButton).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>The active tool with this many NVS channels (time based, with end contacts), switched to as a tool load does.</summary>
    Private Shared Function UseNVSChannels(ByVal count As Integer) As Tool
        Dim tool As Tool = Base.Tools.ActiveTool
        tool.NVSType = Tool.eNVSType.Time_WithEndContacts
        tool.SetNewNVSChannelCount(count)
        For i As Integer = 0 To count - 1
            tool.NVSChannels(i).SetOpenValue(1, 0.1D * (i + 1))
            tool.NVSChannels(i).SetCloseValue(1, 0.1D * (i + 3))
        Next
        Base.Tools.ActiveTool = tool
        Return tool
    End Function

    Private Shared Sub EndNVS(ByVal address As String, ByVal type As Tool.eNVSType)
        Dim tool As Tool = Base.Tools.ActiveTool
        tool.SetNewNVSChannelCount(0)
        tool.NVSType = type
        Base.Tools.ActiveTool = tool
        Base.SystemSettings.NVSAddress = address
    End Sub

    ''' <summary>
    ''' The zones switched on at 200 degrees with their boards reading 200 (the CAN port stand-in), until the
    ''' device is ready (no alarm 1 condition): only then does the panel release the controller (ready 255).
    ''' Returns the setpoints they had.
    ''' </summary>
    Private Function ZonesOnInTheirBand() As Double()
        Dim zones As List(Of Zone) = Base.Tools.ActiveTool.Zones.Cast(Of Zone)().ToList()
        Dim setPoints As Double() = zones.Select(Function(z) CDbl(z.TempSetPoint)).ToArray()
        For Each z As Zone In zones
            z.TempSetPoint = 200
            FS.NetDCU.CanPort.SetValue((z.No - 1) \ 4 + 1, &H2005, (z.No - 1) Mod 4 + 1, 200)
        Next
        Fx.Main.HandleActions(Fx.Main.btnZoneStart, Nothing)
        Assert.True(TelroZoFixture.Pump(Function() Not Base.SystemState.isAlarm1ContactCondition, 15), "the zones did not regulate in their band")
        Return setPoints
    End Function

    Private Sub ZonesOff(ByVal setPoints As Double())
        If Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then Fx.Main.HandleActions(Fx.Main.btnZoneStart, Nothing)
        If setPoints Is Nothing Then Return
        For i As Integer = 0 To setPoints.Length - 1
            Base.Tools.ActiveTool.Zones(i).TempSetPoint = setPoints(i)
        Next
    End Sub

    <Fact>
    Public Sub NVSControllerIsConfiguredRunsAndIsSetByHandAndAcknowledged()
        Dim peer As New NVSPeer.Peer("127.0.0.1", 7350, 8, 30, 0, Nothing)
        peer.Start()
        Dim nvs As NVSController = Hardware.NVSController
        Dim address As String = Base.SystemSettings.NVSAddress
        Dim type As Tool.eNVSType = Base.Tools.ActiveTool.NVSType
        Dim setPoints As Double() = Nothing
        Try
            ' unconnected, a way control asked for without its sensor way is not sent: it stays pending while the
            ' panel runs on
            nvs.SendConfig(NVSController.eControlType.Way_WithEndContacts)
            Assert.False(TelroZoFixture.Pump(Function() Not nvs.ConfigPending, 6))
            Base.SystemSettings.NVSAddress = "127.0.0.1"
            UseNVSChannels(2)
            setPoints = ZonesOnInTheirBand()
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Contains("ready 255") AndAlso nvs.NVSCurrentStatus.currentState = NVSController.eNVSState.Ready, 15))
            Assert.Contains("config sensor 4000 active 2", peer.Received)
            Assert.Equal(8, nvs.ChannelCount)

            ' a cycle: the controller stays Ready while its cycle start input is on
            ' the configuration's own ready may be withdrawn by the next beat until the panel clears the controller
            Assert.True(TelroZoFixture.Pump(Function() peer.StartCycle(), 5))
            Assert.True(TelroZoFixture.Pump(Function() nvs.isCycleStarted, 3))
            Assert.Equal(NVSController.eNVSState.Ready, nvs.NVSCurrentStatus.currentState)
            Assert.True(TelroZoFixture.Pump(Function() Not nvs.isCycleStarted, 5))

            ' the manual dialog (frmChannelDialog) opens valve 1
            Assert.True(Base.Logon(SellatorBase.eUserLevel.ulSetupMan, Base.SystemSettings.GetPassword(SellatorBase.eUserLevel.ulSetupMan)))
            Dim opened As Boolean = False
            Fx.Main.BeginInvoke(New Action(Sub()
                                               Dim dlg As frmChannelDialog = Application.OpenForms.OfType(Of frmChannelDialog)().First()
                                               Try
                                                   Touch(dlg.btnValveOpen)
                                                   opened = TelroZoFixture.Pump(Function() peer.IsOpen(1) AndAlso nvs.NVSCurrentStatus.Channel(0).isOpen, 3)
                                               Finally
                                                   Touch(dlg.btnExit2)
                                               End Try
                                           End Sub))
            Fx.Main.HandleActions(Fx.Main.btnNVSManual, EventArgs.Empty)
            Assert.True(opened)
            Assert.Contains("channel 1 open", peer.Received)

            ' an error of the controller takes the ready signal away until it is acknowledged on the main window
            Dim sentBeforeError As Integer = peer.Received.Length
            peer.SetError(NVSController.eErrorCode.MissingOpenValve, 2, 0)
            Assert.True(TelroZoFixture.Pump(Function() nvs.ErrorType = NVSController.eErrorCode.MissingOpenValve AndAlso nvs.ErrorChannel = 2, 3))
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Skip(sentBeforeError).Contains("ready 0"), 3))
            Fx.Main.HandleActions(Fx.Main.btnNVSAcknowledge, EventArgs.Empty)
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Contains("reset error"), 3))
            TelroZoFixture.Pump(Function() False, 1)
            Assert.Equal(NVSController.eErrorCode.NoError, nvs.ErrorType)

            ' a close valve missing at channel 1's second step (flank 3) is marked red at that step's close on the NVS
            ' view, whose axis runs from 30 px to 30 px before its right edge
            Dim tool As Tool = Base.Tools.ActiveTool
            tool.NVSChannels(0).SetOpenValue(2, 0.5D)
            tool.NVSChannels(0).SetCloseValue(2, 0.7D)
            peer.SetError(NVSController.eErrorCode.MissingCloseValve, 1, 3)
            Assert.True(TelroZoFixture.Pump(Function() nvs.ErrorType = NVSController.eErrorCode.MissingCloseValve, 3))
            Dim view As Control = Fx.Main.Controls.Find("SellatorNVSCtrl", True)(0)
            Dim row As Integer = CInt(view.GetType().GetField("m_MainChannelSeperatorHeight", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view))
            Dim x As Integer = 30 + CInt(0.7 * tool.NVSGetPixelPerWayOrTimeUnit(view.Width - 60))
            Using bmp As New Bitmap(view.Width, view.Height)
                view.DrawToBitmap(bmp, New Rectangle(0, 0, view.Width, view.Height))
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(x, row * 3 \ 4).ToArgb())
            End Using
            Fx.Main.HandleActions(Fx.Main.btnNVSAcknowledge, EventArgs.Empty)
        Finally
            Base.Logoff()
            ZonesOff(setPoints)
            EndNVS(address, type)
            peer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NVSControllerOfAnotherVersionGetsThePlcProgramByFtpAndRestarts()
        ' the panel's PLC programs (System\NVS); the panel found no Version.txt at its start, so its version is 0
        Dim programs As String = Path.Combine(Fx.Folder.FullName, "System", "NVS")
        Directory.CreateDirectory(programs)
        File.WriteAllText(Path.Combine(programs, "DEFAULT.PRG"), "0" & vbLf & "program 750-880" & vbLf)
        File.WriteAllText(Path.Combine(programs, "DEFAULT.CHK"), "check 750-880" & vbLf)
        File.WriteAllText(Path.Combine(programs, "750_890_DEFAULT.PRG"), "0" & vbLf & "program 750-890" & vbLf)
        File.WriteAllText(Path.Combine(programs, "750_890_DEFAULT.CHK"), "check 750-890" & vbLf)
        Dim plc As String = Path.Combine(Fx.Folder.FullName, "NVSPeer")
        Dim peer As New NVSPeer.Peer("127.0.0.1", 7350, 8, 30, 3, plc)
        peer.Start()
        Dim nvs As NVSController = Hardware.NVSController
        Dim address As String = Base.SystemSettings.NVSAddress
        Dim type As Tool.eNVSType = Base.Tools.ActiveTool.NVSType
        Try
            Base.SystemSettings.NVSAddress = "127.0.0.1"
            UseNVSChannels(1)
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Contains("restart"), 15))
            Assert.Equal("0" & vbLf & "program 750-890" & vbLf, File.ReadAllText(Path.Combine(plc, "PLC", "DEFAULT.PRG")))
            Assert.Equal("check 750-890" & vbLf, File.ReadAllText(Path.Combine(plc, "PLC", "DEFAULT.CHK")))
            ' the restarted controller runs the new program: the panel connects and configures it again, with no second update
            Assert.Equal(0, peer.Version)
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Reverse().TakeWhile(Function(l) l <> "restart").Contains("ready 255") AndAlso nvs.isConnected, 20))
            Assert.Single(peer.Received.Where(Function(l) l = "restart"))
        Finally
            EndNVS(address, type)
            peer.Stop()
            Directory.Delete(programs, True)
        End Try
    End Sub

    ''' <summary>A port of its own for the DMS stand-in (the program's DMSPort setting): 7360 may be taken by another run on this machine.</summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    <Fact>
    Public Sub DMSControllerRunsAndItsCurvesAreShownAndExported()
        Dim port As Integer = Base.SystemSettings.DMSPort
        Dim peerPort As Integer = FreePort()
        Dim peer As New DMSPeer.Peer("127.0.0.1", peerPort)
        peer.Start()
        Dim address As String = Base.SystemSettings.DMSIpAdress
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim data As DMSData = tool.DmsData
        Dim cycleTime As Integer = data.CycleTime
        Dim stick As String = Nothing
        Dim csv As String = Nothing
        Try
            Base.SystemSettings.DMSIpAdress = "127.0.0.1"
            Base.SystemSettings.DMSPort = peerPort
            data.CycleTime = 2
            data.ChannelCount = 2
            Base.Tools.ActiveTool = tool
            ' zones off: the device runs; after CycleTime * 50 values the panel ends the cycle (Off) and starts the next
            Assert.True(TelroZoFixture.Pump(Function() Hardware.DMSCtrl.isConnected AndAlso data.Channels(1).HistoryValuesCopy(0).Count > 100, 10))
            Assert.Contains("$IHMRUN,0,", peer.Received)
            Assert.Contains("$IHMRUN,1,", peer.Received)
            Assert.Equal(CDec(peer.Pressure(2, 60)), data.Channels(1).HistoryValuesCopy(0)(60))

            ' CSV export to the USB stick
            If Not Base.isUSBStickAvailable Then
                stick = "/HARD DISK NVSDMSTests"
                Directory.CreateDirectory(stick)
            End If
            Dim view As SellatorDMS = CType(Fx.Main.Controls.Find("SellatorDMS", True)(0), SellatorDMS)
            Assert.True(view.Export(False))
            csv = Path.Combine(Base.GetUSBDirName, tool.Name & "_PRESURE_DATA.CSV")
            Dim lines() As String = File.ReadAllLines(csv)
            Assert.Equal(";Channel 1;;;Channel 2;;;", lines(0))
            ' the row of value 60 (1200 ms): current, history 0, history 1 of channel 1, then of channel 2
            Dim row() As String = lines(3 + 60).Split(";"c)
            Assert.Equal("1200", row(0))
            Assert.Equal(peer.Pressure(2, 60).ToString(), row(5))

            ' A user opens channel 1's settings from its details, read only: stepping to channel 2 keeps the
            ' reference button off.
            Assert.True(Base.Logon(SellatorBase.eUserLevel.ulUser, Base.SystemSettings.GetPassword(SellatorBase.eUserLevel.ulUser)))
            Dim channel1 As SellatorButton = view.Controls.OfType(Of SellatorButton)().First(Function(b) Equals(b.Tag, 0))
            Touch(channel1)
            Dim referenceOn As Boolean = True
            Using TelroZoFixture.Answer(Of frmDMSQuickSelect)(Sub(q)
                                                             TelroZoFixture.Press(q.btnForward)
                                                             referenceOn = q.btnSetRef.Enabled
                                                             TelroZoFixture.Press(q.btnExit)
                                                         End Sub)
                TelroZoFixture.Press(Fx.Main.btnDMSSelect)
            End Using
            Touch(channel1)
            Assert.False(referenceOn)
        Finally
            data.ChannelCount = 0
            data.CycleTime = cycleTime
            Base.Tools.ActiveTool = tool
            Base.SystemSettings.DMSIpAdress = address
            Base.SystemSettings.DMSPort = port
            peer.Stop()
            If csv IsNot Nothing Then File.Delete(csv)
            If stick IsNot Nothing Then Directory.Delete(stick, True)
        End Try
    End Sub

    <Fact>
    Public Sub DMSCurveOutsideTheReferenceBandSetsTheDevicesAlarmOutput()
        Dim port As Integer = Base.SystemSettings.DMSPort
        Dim peerPort As Integer = FreePort()
        Dim peer As New DMSPeer.Peer("127.0.0.1", peerPort)
        peer.Start()
        Dim address As String = Base.SystemSettings.DMSIpAdress
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim data As DMSData = tool.DmsData
        Dim cycleTime As Integer = data.CycleTime
        Try
            Base.SystemSettings.DMSIpAdress = "127.0.0.1"
            Base.SystemSettings.DMSPort = peerPort
            data.CycleTime = 2
            data.ChannelCount = 1
            Base.Tools.ActiveTool = tool
            Assert.True(TelroZoFixture.Pump(Function() data.Channels(0).HistoryValuesCopy(0).Count > 100, 10))
            ' the reference as frmDMSQuickSelect sets it (the last full cycle), band +-50 bar
            data.Channels(0).SetCurrentAsReference()
            Assert.True(TelroZoFixture.Pump(Function() peer.Received.Contains("$IHMSET,1,0,"), 3))
            Assert.False(peer.Output(1))
            peer.SetPeak(1, 60)
            Assert.True(TelroZoFixture.Pump(Function() peer.Output(1), 6))
            Assert.True(data.RecentBadCurve(1))
        Finally
            data.Channels(0).DelCurrentReference()
            data.ChannelCount = 0
            data.CycleTime = cycleTime
            Base.Tools.ActiveTool = tool
            Base.SystemSettings.DMSIpAdress = address
            Base.SystemSettings.DMSPort = port
            peer.Stop()
        End Try
    End Sub
End Class
