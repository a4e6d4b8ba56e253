Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Sellator
Imports Xunit

''' <summary>
''' Jobs 8 to 13: login and extra information, zone and group dialogs, system settings, tool management and
''' the logbook, each through the dialogs the main window opens. A modal dialog is answered by a timer
''' (Answer) that presses its buttons as a user would; the USB stick is a folder /HARD DISK....
''' </summary>
<Collection("TelroZo")>
Public Class DialogTests
    ''' <summary>
    ''' Shared fixture for the "TelroZo" collection; its Folder holds the System and Tools folders
    ''' that the asserts below read and clean up.
    ''' </summary>
    Private ReadOnly Fx As TelroZoFixture
    ''' <summary>
    ''' Main window held by the fixture. Tests drive it through HandleActions with one of its
    ''' buttons as sender, as a click on that button would.
    ''' </summary>
    Private ReadOnly Main As frmMain

    ''' <summary>
    ''' xUnit injects one fixture instance shared by every class in the "TelroZo" collection, so
    ''' settings, tools and logons persist between tests. Each test therefore puts back in its
    ''' Finally block what it changed.
    ''' </summary>
    Public Sub New(ByVal fx As TelroZoFixture)
        Me.Fx = fx
        Main = fx.Main
    End Sub

#Region "Helpers"
    ' A tap on a control that acts on its click (check box, input label).
    Private Shared Sub Tap(ByVal c As Control)
        ' Reflection reaches the protected OnClick, so the control's own click handling runs
        ' without a visible form or a window message.
        c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {EventArgs.Empty})
    End Sub

    ' A tap at a point of a control that reads the point (keyboards drawn as one picture, DMS boxes).
    Private Shared Sub TapAt(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        ' Same approach as Tap, but through OnMouseUp with a left-button, single-click event. x
        ' and y are in the control's own client coordinates, which is what the drawn keyboards and
        ' boxes read.
        c.GetType().GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' Each character maps to the keyboard's direct child named "btnNum" plus that character; "230"
    ''' presses btnNum2, btnNum3, btnNum0. Find searches direct children only, and indexing the
    ''' empty result throws for a character with no such button.
    ''' </summary>
    Private Shared Sub Digits(ByVal kb As SellatorNumericKeyboard, ByVal text As String)
        For Each ch As Char In text
            TelroZoFixture.Press(kb.Controls.Find("btnNum" & ch, False)(0))
        Next
    End Sub

    ' A value typed into an input label's number dialog (frmNumberValueInput).
    Private Shared Sub Number(ByVal label As SellatorInputLabel, ByVal text As String)
        ' The answer is registered before Tap, because Tap opens the number dialog modally and the
        ' answering callback must already be waiting. Leaving the Using ends the answer once the
        ' dialog has closed.
        Using TelroZoFixture.Answer(Of frmNumberValueInput)(Sub(f)
                                                 Digits(f.NumericKeyboard, text)
                                                 TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                             End Sub)
            Tap(label)
        End Using
    End Sub

    ' A name typed on the text keyboard and entered: a capital, then digits (60 px keys, rows offset 40/10).
    Private Shared Sub TypeName(ByVal kb As SellatorTextKeyboard, ByVal capitalColumn As Integer, ByVal digits As String)
        ' Capital row: key centre is row offset 10, plus column × 60, plus half a key (30). Column
        ' 4 gives x = 10 + 240 + 30 = 280. Together with "91", this produces the name T91 asserted
        ' later.
        TapAt(kb, 10 + capitalColumn * 60 + 30, 93)
        For Each ch As Char In digits
            ' The digit row starts at 40. (d + 9) Mod 10 puts '1' in column 0 through '9' in
            ' column 8, and '0' in column 9. So '1' taps x = 70 and '9' taps x = 40 + 480 + 30 =
            ' 550.
            TapAt(kb, 40 + ((AscW(ch) - AscW("0"c) + 9) Mod 10) * 60 + 30, 33)
        Next
        ' Column 11 of a row offset by 10, at y 273 (x = 700): the tap that enters the typed name
        ' and closes the text dialog.
        TapAt(kb, 10 + 11 * 60 + 30, 273)
    End Sub

    ' The USB stick: the one there is, or a folder made for the test (deleted by EndStick).
    Private Shared Function UseStick(ByRef made As Boolean) As String
        ' made is True only when no stick is present. It goes back to the caller through ByRef so
        ' that EndStick removes only what this helper created.
        made = Not Base.isUSBStickAvailable
        If made Then Directory.CreateDirectory("/HARD DISK DialogTests")
        ' The directory name comes from Base in both cases, so files are written and read where
        ' the program itself looks for the stick.
        Return Base.USBStickDirName
    End Function

    Private Shared Sub EndStick(ByVal made As Boolean)
        ' Recursive delete, and only of the made folder; a real stick and its other files are left
        ' alone.
        If made Then Directory.Delete("/HARD DISK DialogTests", True)
    End Sub
#End Region

    <Fact>
    Public Sub LoginLevelsAWrongPasswordAPasswordChangeAndTheExtraInformation()
        Dim made As Boolean
        ' made is filled here and handed to EndStick in Finally, even if an assert fails first.
        Dim stick As String = UseStick(made)
        Try
            ' the administrator with a wrong password: Enter stays off, Exit leaves the level as it is
            Using TelroZoFixture.Answer(Of frmLogin)(Sub(f)
                                          ' Index 2 is the administrator level. A wrong password
                                          ' leaves Enter without effect, so Exit is what ends the
                                          ' modal login.
                                          f.cmdUserLevel.SelectedIndex = 2
                                          Digits(f.NumericKeyboard, "1111")
                                          TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                          TelroZoFixture.Press(f.NumericKeyboard.btnExit)
                                      End Sub)
                ' Opens frmLogin modally; the Answer callback above fills and closes it while this
                ' call blocks.
                Main.HandleActions(Main.btnLogin, Nothing)
            End Using
            Assert.False(Base.IsUserLoggedOn)

            ' the setup man: tool management opens to him, the system dialog does not
            Using TelroZoFixture.Answer(Of frmLogin)(Sub(f)
                                          ' Index 1 is the setup man. The two asserts after the
                                          ' logon show his rights through which main-window
                                          ' buttons are enabled.
                                          f.cmdUserLevel.SelectedIndex = 1
                                          Digits(f.NumericKeyboard, "2222")
                                          TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                      End Sub)
                Main.HandleActions(Main.btnLogin, Nothing)
            End Using
            Assert.Equal(SellatorBase.eUserLevel.ulSetupMan, Base.UserLevel)
            Assert.True(Main.btnTool.Enabled)
            Assert.False(Main.btnSystem.Enabled)
            ' With someone logged on, the same button logs off. No answer is registered because no
            ' dialog is expected, and the next assert confirms the logoff.
            Main.HandleActions(Main.btnLogin, Nothing)
            Assert.False(Base.IsUserLoggedOn)

            ' the user's password changed: the old one first, then the new one twice
            Using TelroZoFixture.Answer(Of frmLogin)(Sub(f)
                                          ' Password change order: old password typed first, the
                                          ' check box switches to change mode, the new one goes
                                          ' into the first new field, then a tap moves to the
                                          ' second field for the repeat. Enter accepts only after
                                          ' all of that.
                                          f.cmdUserLevel.SelectedIndex = 0
                                          Digits(f.NumericKeyboard, "1111")
                                          Tap(f.chkPassword)
                                          Digits(f.NumericKeyboard, "4321")
                                          Tap(f.txtPasswortNew2)
                                          Digits(f.NumericKeyboard, "4321")
                                          TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                      End Sub)
                Main.HandleActions(Main.btnLogin, Nothing)
            End Using
            ' The change is stored in the system settings. The next assert shows that changing the
            ' password does not leave the user logged on.
            Assert.Equal("4321", Base.SystemSettings.GetPassword(SellatorBase.eUserLevel.ulUser))
            Assert.False(Base.IsUserLoggedOn)

            ' 1231231 shows the extra information with the central log, exported to the stick
            Dim shown As Integer
            ' The extra-information answer is registered inside the login callback before the
            ' seven digits are typed. That dialog opens from the code itself, without Enter, and
            ' runs modally while the typing call is still on the stack.
            Using TelroZoFixture.Answer(Of frmLogin)(Sub(f)
                                          Using TelroZoFixture.Answer(Of frmExtraInformation)(Sub(x)
                                                                                   ' Waits until the log list has entries, with a bound
                                                                                   ' of 3 passed to Pump; shown records the count for
                                                                                   ' the assert after both dialogs close.
                                                                                   TelroZoFixture.Pump(Function() x.lstLog.Items.Count > 0, 3)
                                                                                   shown = x.lstLog.Items.Count
                                                                                   ' Export All writes the central log to the stick as
                                                                                   ' SellatorLogFile.txt. Its first line is checked for
                                                                                   ' the "Severity: " prefix.
                                                                                   TelroZoFixture.Press(x.btnExportAll)
                                                                                   TelroZoFixture.Press(x.btnEnter)
                                                                               End Sub)
                                              Digits(f.NumericKeyboard, "1231231")
                                          End Using
                                      End Sub)
                Main.HandleActions(Main.btnLogin, Nothing)
            End Using
            Assert.True(shown > 0)
            Assert.StartsWith("Severity: ", File.ReadAllLines(Path.Combine(stick, "SellatorLogFile.txt")).First())
        Finally
            ' Puts back "1111", the value typed as the user's old password above, so later tests
            ' and runs can log on again.
            Base.ChangePasswort(SellatorBase.eUserLevel.ulUser, "1111")
            If Base.IsUserLoggedOn Then Base.Logoff()
            ' File.Delete raises no error when the file is missing, so this cleanup also works if
            ' the export never ran.
            File.Delete(Path.Combine(stick, "SellatorLogFile.txt"))
            EndStick(made)
        End Try
    End Sub

    <Fact>
    Public Sub ZoneDialogSetsAZoneItsGroupAndAllZonesAndTheGroupsLimits()
        ' Tool, zones, group and the group's MaxTemp are taken before the Try so Finally can undo
        ' the changes made through the dialogs.
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim zones As Zones = tool.Zones
        Dim groupA As Group = tool.GetGroupByKey("A")
        Dim maxTemp As Double = groupA.MaxTemp
        Try
            ' zones 1 and 2 into group A, stepping forward in the dialog
            Using TelroZoFixture.Answer(Of frmZoneDialog)(Sub(f)
                                               ' Group A is set for the dialog's starting zone.
                                               ' Forward moves to the next zone, which also joins
                                               ' A, and Enter2 confirms with OK.
                                               TelroZoFixture.Press(f.btnGroupA)
                                               TelroZoFixture.Press(f.btnForward)
                                               TelroZoFixture.Press(f.btnGroupA)
                                               TelroZoFixture.Press(f.btnEnter2)
                                           End Sub)
                ' dtGroup opens the group page, starting at the first zone. The result must be OK
                ' from Enter2.
                Assert.Equal(DialogResult.OK, New frmZoneDialog().ShowZoneDialog(frmZoneDialog.eDialogType.dtGroup, zones(0)))
            End Using
            ' Only the first two zones moved; the third keeps the empty group key.
            Assert.Equal({"A", "A", ""}, zones.Take(3).Select(Function(z) z.GroupKey))

            ' a setpoint for the group, then for all zones
            For Each scope As String In {"btnGroup", "btnAll"}
                ' Two passes: 230 with the group scope, then 240 with all zones. The second pass
                ' overwrites the first for every zone.
                Dim value As String = If(scope = "btnGroup", "230", "240")
                Using TelroZoFixture.Answer(Of frmZoneDialog)(Sub(f)
                                                   Digits(f.NumericKeyboard, value)
                                                   ' The scope button is found by name among the
                                                   ' keyboard's direct children, so "btnGroup" and
                                                   ' "btnAll" must exist there.
                                                   TelroZoFixture.Press(f.NumericKeyboard.Controls.Find(scope, False)(0))
                                                   TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                               End Sub)
                    ' Call is needed because a Visual Basic statement cannot begin with New; the
                    ' dialog's result is not checked here.
                    Call New frmZoneDialog().ShowZoneDialog(frmZoneDialog.eDialogType.dtTempSetPoint, zones(0))
                End Using
                ' Checked only after the group pass: zones 1 and 2 in group A get 230, and the
                ' third stays 0. After the all pass, every zone must show 240.
                If scope = "btnGroup" Then Assert.Equal({230.0, 230.0, 0.0}, zones.Take(3).Select(Function(z) z.TempSetPoint))
            Next
            Assert.All(zones, Sub(z) Assert.Equal(240.0, z.TempSetPoint))

            ' group A's upper limit through frmMinMaxTempGroup and the number dialog; its zones' range follows
            Using TelroZoFixture.Answer(Of frmZoneDialog)(Sub(f)
                                               Using TelroZoFixture.Answer(Of frmMinMaxTempGroup)(Sub(g)
                                                                                       Number(g.txtMinMaxTempUpper, "300")
                                                                                       TelroZoFixture.Press(g.btnEnter)
                                                                                   End Sub)
                                                   TelroZoFixture.Press(f.btnGroupMinMaxTemps)
                                               End Using
                                               TelroZoFixture.Press(f.btnExit2)
                                           End Sub)
                Call New frmZoneDialog().ShowZoneDialog(frmZoneDialog.eDialogType.dtGroup, zones(0))
            End Using
            ' The new limit of 300 reaches the group and the display range of its zone. The zone
            ' outside the group keeps the tool's own maximum.
            Assert.Equal(300.0, groupA.MaxTemp)
            Assert.Equal(300.0, zones(1).MaxTempDisplay)
            Assert.Equal(tool.MaxTempDisplay, zones(2).MaxTempDisplay)
        Finally
            ' Every zone is set back to no group and setpoint 0, whatever it held before.
            groupA.MaxTemp = maxTemp
            For Each z As Zone In zones
                z.GroupKey = ""
                z.TempSetPoint = 0
            Next
        End Try
    End Sub

    <Fact>
    Public Sub GroupDialogSetsTheLeakLevelAndTheToleranceIsRaisedForAWhile()
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim zone As Zone = tool.Zones(0)
        Dim groupA As Group = tool.GetGroupByKey("A")
        ' RateLevel is saved so Finally can restore it; group A must have a zone and leak control
        ' on before the dialog opens.
        Dim rateLevel As Integer = groupA.RateLevel
        Try
            ' Puts a zone into group A; the leak check below reads that zone's values through the
            ' group.
            zone.GroupKey = "A"
            groupA.isLeakControlled = True
            Using TelroZoFixture.Answer(Of frmGroupDialog)(Sub(f)
                                                ' The group dialog's keyboard takes the leak level
                                                ' directly; typing 40 and Enter must give RateLevel
                                                ' 40 and result OK.
                                                Digits(f.NumericKeyboard, "40")
                                                TelroZoFixture.Press(f.NumericKeyboard.btnEnter)
                                            End Sub)
                Assert.Equal(DialogResult.OK, New frmGroupDialog().ShowGroupDialog(groupA))
            End Using
            Assert.Equal(40, groupA.RateLevel)
            Assert.True(groupA.isLeakControlled)
            ' the logbook writes a group's letter as Chr(64 + No): groups A-H, J and K (no I)
            Assert.Equal("K", ChrW(64 + tool.GetGroupByKey("K").No))

            ' a minute's average of 43 % at the setpoint is a leak; raised by 5 %, it is tolerated
            zone.TempSetPoint = 200
            ' Actual temperature equal to the 200 setpoint, so the readings that follow count as
            ' taken at the setpoint.
            zone.CANUpdateTempActualValue(200, 500)
            ' 0 To 60 runs 61 updates of 43, a steady average of 43 against the level of 40 set
            ' above, which is reported as a leak.
            For i As Integer = 0 To 60
                zone.CANUpdateRateLevel(43)
            Next
            Assert.True(groupA.LeakDetected)
            ' With the raised limit the same average of 43 is no longer a leak for the group. The
            ' zone instead reports it as within the extended tolerance.
            groupA.IncreasedLeakLimit = True
            Assert.False(groupA.LeakDetected)
            Assert.True(zone.isLeakDetectedInExtendenTolerance)
        Finally
            ' The raised limit and leak control are switched off before the level and zone are
            ' restored. Save then stores the restored values for the tool.
            groupA.IncreasedLeakLimit = False
            groupA.isLeakControlled = False
            groupA.RateLevel = rateLevel
            zone.GroupKey = ""
            zone.TempSetPoint = 0
            tool.Save()
        End Try
    End Sub

    <Fact>
    Public Sub SystemPagesAreSavedToTelroZoIniAndReadBackAtTheNextStartWithTheAddresses()
        Dim s As SystemSettings = Base.SystemSettings
        Dim voltage As Integer = s.MainsVoltage
        Dim alarm2 As SellatorBase.eAlarmContactTwoUse = s.AlarmContactTwoUse
        Dim startType As SellatorBase.eStartType = s.StartType
        Dim server As String = s.ToolServerIP
        Dim ip As String = "", mask As String = "", dhcp As Boolean
        ' The local address, mask and DHCP flag come back through ByRef arguments and are put back
        ' in Finally.
        Base.NetTools.GetLocalIPAddress(ip, mask, dhcp)
        Try
            Using TelroZoFixture.Answer(Of frmSystem)(Sub(f)
                                           ' SelectedItem must match the combo's item text
                                           ' exactly, "240 V". Index 2 of the alarm-contact list
                                           ' is the leak use asserted at the end.
                                           f.cmbMainsVoltage.SelectedItem = "240 V"
                                           f.cmbAlarm2Use.SelectedIndex = 2
                                           ' Each page-right press moves one page on. Start type
                                           ' index 1 sits on the second page and reads back as
                                           ' DirectStartNormal.
                                           TelroZoFixture.Press(f.btnPageRight)
                                           f.cmbStartType.SelectedIndex = 1
                                           TelroZoFixture.Press(f.btnPageRight)
                                           ' the panel's own address: written to the registry only
                                           Using TelroZoFixture.Answer(Of frmIPSettings)(Sub(d)
                                                                              ' Only the fourth part of the panel's address
                                                                              ' changes; the assert after the dialog checks that
                                                                              ' the address ends in ".77".
                                                                              Number(d.txtIPPart4, "77")
                                                                              TelroZoFixture.Press(d.btnEnter)
                                                                          End Sub)
                                               TelroZoFixture.Press(f.btnIpSettings)
                                           End Using
                                           TelroZoFixture.Press(f.btnPageRight)
                                           Using TelroZoFixture.Answer(Of frmIPSettings)(Sub(d)
                                                                              Number(d.txtIPPart1, "127")
                                                                              Number(d.txtIPPart4, "1")
                                                                              TelroZoFixture.Press(d.btnEnter)
                                                                          End Sub)
                                               TelroZoFixture.Press(f.btnSetServer)
                                           End Using
                                           ' Enter closes the system dialog with its pages stored
                                           ' in System\TelroZo.ini, as the read-back below
                                           ' expects.
                                           TelroZoFixture.Press(f.btnEnter)
                                       End Sub)
                Main.HandleActions(Main.btnSystem, Nothing)
            End Using
            Dim newIp As String = "", newMask As String = "", newDhcp As Boolean
            ' The address is read back from the system rather than the settings, since the panel's
            ' own address is not kept in the ini.
            Base.NetTools.GetLocalIPAddress(newIp, newMask, newDhcp)
            Assert.EndsWith(".77", newIp)

            ' the next start reads System\TelroZo.ini
            Base.CreateMasterClearSystemSettings(Path.Combine(Fx.Folder.FullName, "System", "TelroZo.ini"))
            ' A separate settings object loaded from the file, so the asserts see what a new start
            ' would read, not the live Base.SystemSettings.
            Dim read As SystemSettings = Base.MasterClearSystemSettings
            Assert.Equal(240, read.MainsVoltage)
            Assert.Equal(SellatorBase.eAlarmContactTwoUse.Leckage, read.AlarmContactTwoUse)
            Assert.Equal(SellatorBase.eStartType.DirectStartNormal, read.StartType)
            Assert.Equal("127.0.0.1", read.ToolServerIP)
        Finally
            ' The four values are restored and saved, so the ini on disk is reset as well. The
            ' panel address goes back with its mask and DHCP flag.
            s.MainsVoltage = voltage
            s.AlarmContactTwoUse = alarm2
            s.StartType = startType
            s.ToolServerIP = server
            s.Save()
            Base.NetTools.SetLocalIPAddress(ip, mask, dhcp)
        End Try
    End Sub

    <Fact>
    Public Sub SystemDialogSetsTheClockImportsPhasesAndMoxaAndAsksForAMasterClear()
        Dim made As Boolean
        Dim stick As String = UseStick(made)
        Dim clock As String = Path.Combine(Fx.Folder.FullName, "clock.txt")
        Dim flag As String = Path.Combine(Fx.Folder.FullName, "DoMasterClear.txt")
        ' The environment variable points the clock at a file in the fixture folder; it is cleared
        ' again in Finally.
        Environment.SetEnvironmentVariable("COREDLL_CLOCK", clock)
        ' Definition files placed on the stick for the import buttons. Moxa.def carries the
        ' address asserted as MoxaIp.
        File.WriteAllText(Path.Combine(stick, "Phases.def"), "1;;x" & vbCrLf)
        File.WriteAllText(Path.Combine(stick, "Moxa.def"), "IPADDRESS=127.0.0.1" & vbCrLf & "PORT=4001" & vbCrLf)
        Dim year As String = Nothing
        Dim result As DialogResult
        Try
            ' The system dialog needs the administrator; the logon is asserted so a wrong password
            ' fails here rather than inside the dialog.
            Assert.True(Base.Logon(SellatorBase.eUserLevel.ulAdmin, Base.SystemSettings.GetPassword(SellatorBase.eUserLevel.ulAdmin)))
            Using TelroZoFixture.Answer(Of frmSystem)(Sub(f)
                                           ' a year on; the clock (the stand-in's offset) reads it back
                                           Using TelroZoFixture.Answer(Of frmSystemDateTime)(Sub(d)
                                                                                  ' One year added and accepted. The dialog is then
                                                                                  ' opened a second time and left with Exit, so the
                                                                                  ' year read there is the clock's new value.
                                                                                  TelroZoFixture.Press(d.btnDateYearAdd)
                                                                                  TelroZoFixture.Press(d.btnEnter)
                                                                              End Sub)
                                               TelroZoFixture.Press(f.btnDateTime)
                                           End Using
                                           Using TelroZoFixture.Answer(Of frmSystemDateTime)(Sub(d)
                                                                                  year = d.labYear.Text
                                                                                  TelroZoFixture.Press(d.btnExit)
                                                                              End Sub)
                                               TelroZoFixture.Press(f.btnDateTime)
                                           End Using
                                           ' The phase import ends with a message box. OK closes
                                           ' it, and Phases.def must then exist in the System
                                           ' folder.
                                           Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(m) TelroZoFixture.Press(m.btnOK))
                                               TelroZoFixture.Press(f.btnImportPhaseDefinition)
                                           End Using
                                           ' First throws if no protocol's text contains "Moxa".
                                           ' Choosing it makes the next button work with the Moxa
                                           ' definition, which ends in a message box.
                                           f.cmbProtocolsEthernet.TrySelectItem(f.cmbProtocolsEthernet.Items.First(Function(p) p.ToString().Contains("Moxa")))
                                           Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(m) TelroZoFixture.Press(m.btnOK))
                                               TelroZoFixture.Press(f.btnFTPSettings)
                                           End Using
                                           ' Answering Yes to the master-clear question ends the
                                           ' system dialog with Abort and leaves DoMasterClear.txt
                                           ' in the fixture folder.
                                           Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(m) TelroZoFixture.Press(m.btnYes))
                                               TelroZoFixture.Press(f.btnMasterClear)
                                           End Using
                                       End Sub)
                ' Runs in place of the main window's button so the returned DialogResult can be
                ' checked.
                result = New frmSystem().ShowSystemDialog(True, True, 0)
            End Using
            Assert.Equal((Date.Now.Year + 1).ToString(), year)
            Assert.True(File.Exists(Path.Combine(Fx.Folder.FullName, "System", "Phases.def")))
            Assert.Equal("127.0.0.1", Base.SystemSettings.MoxaIp)
            Assert.Equal(DialogResult.Abort, result)
            Assert.True(File.Exists(flag))
        Finally
            Base.Logoff()
            Environment.SetEnvironmentVariable("COREDLL_CLOCK", Nothing)
            ' Removes the clock and flag files and both definition files in System and on the
            ' stick; a file that was never written raises no error.
            For Each f As String In {clock, flag, Path.Combine(Fx.Folder.FullName, "System", "Phases.def"), Path.Combine(Fx.Folder.FullName, "System", "Moxa.def"), Path.Combine(stick, "Phases.def"), Path.Combine(stick, "Moxa.def")}
                File.Delete(f)
            Next
            EndStick(made)
        End Try
    End Sub

    <Fact>
    Public Sub ToolManagementMakesEditsExportsSavesDeletesAndLoadsTools()
        Dim made As Boolean
        Dim stick As String = UseStick(made)
        ' The active tool's file name, the controller addresses and the logon are all restored in
        ' Finally.
        Dim before As String = Base.Tools.ActiveTool.Filename
        Dim nvsAddress As String = Base.SystemSettings.NVSAddress
        Dim dmsAddress As String = Base.SystemSettings.DMSIpAdress
        Try
            ' the new tool's needle-valve and pressure controllers are looked for here
            Base.SystemSettings.NVSAddress = "127.0.0.1"
            Base.SystemSettings.DMSIpAdress = "127.0.0.1"
            ' Tool management is open to the setup man, as the first login test shows.
            Assert.True(Base.Logon(SellatorBase.eUserLevel.ulSetupMan, Base.SystemSettings.GetPassword(SellatorBase.eUserLevel.ulSetupMan)))
            ' new tool T91: 4 zones, 2 needle valves, 3 pressure channels, channel 2 on zone 2
            Using TelroZoFixture.Answer(Of frmToolManagement)(
                Sub(m)
                    ' Both answers are registered together because New first asks for the name and
                    ' then opens the settings. The name comes from column 4 of the capital row
                    ' plus "91".
                    Using typed = TelroZoFixture.Answer(Of frmTextValueInput)(Sub(t) TypeName(t.KeyBoard, 4, "91")),
                          edited = TelroZoFixture.Answer(Of frmToolSettings)(
                            Sub(s)
                                Number(s.txtZoneCount, "4")
                                Using TelroZoFixture.Answer(Of frmNVSSettings)(Sub(n)
                                                                    Number(n.txtChannelCount, "2")
                                                                    TelroZoFixture.Press(n.btnEnter)
                                                                End Sub)
                                    TelroZoFixture.Press(s.btnNVS)
                                End Using
                                Using TelroZoFixture.Answer(Of frmDMSSettings)(
                                    Sub(d)
                                        Number(d.txtDMSChannelCount, "3")
                                        Using TelroZoFixture.Answer(Of frmChannelSettings)(Sub(c)
                                                                                ' The reference zone is set as plain text here, not
                                                                                ' through the number dialog the other fields use.
                                                                                c.txtRefZone.Text = "2"
                                                                                TelroZoFixture.Press(c.btnEnter)
                                                                            End Sub)
                                            ' The tap lands 3/8 of the way across the box panel
                                            ' and 10 px below its top, in dialog coordinates. The
                                            ' assert on Channels(1) shows it opens the second
                                            ' channel's settings.
                                            TapAt(d, d.panBoxes.Left + d.panBoxes.Width * 3 \ 8, d.panBoxes.Top + 10)
                                        End Using
                                        TelroZoFixture.Press(d.btnEnter)
                                    End Sub)
                                    TelroZoFixture.Press(s.btnDMS)
                                End Using
                                TelroZoFixture.Press(s.btnEnter)
                            End Sub)
                        TelroZoFixture.Press(m.btnToolNew)
                    End Using
                End Sub)
                Main.HandleActions(Main.btnTool, Nothing)
            End Using
            Dim t91 As Tool = Base.Tools.ActiveTool
            Assert.Equal("T91", t91.Name)
            ' The zone count is read from the local tool file reached by its bare name, as well as
            ' the other values from the active tool.
            Assert.Equal(4, Base.Tools.GetLocalToolByFilename("T91").Zones.Count)
            Assert.Equal(2, t91.NVSChannels.Count)
            Assert.Equal(3, t91.DmsData.ChannelCount)
            ' Channels is zero-based, so index 1 is channel 2, the one given reference zone 2.
            Assert.Equal(2, t91.DmsData.Channels(1).Settings.RefZoneNo)

            ' exported twice (the second time after the overwrite question), all tools exported and cancelled at
            ' that question, saved as T92, T91 deleted, then loaded back from the stick through the search
            Dim summary As String = Nothing
            Using TelroZoFixture.Answer(Of frmToolManagement)(
                Sub(m)
                    ' The first export has no file on the stick to overwrite. The second export
                    ' asks, and Yes replaces the file.
                    TelroZoFixture.Press(m.btnToolExport)
                    TelroZoFixture.Press(m.btnEnter)
                    TelroZoFixture.Press(m.btnToolExport)
                    Using TelroZoFixture.Answer(Of frmCopyMessageBox)(Sub(c) TelroZoFixture.Press(c.btnYes))
                        TelroZoFixture.Press(m.btnEnter)
                    End Using
                    TelroZoFixture.Press(m.btnToolExport)
                    ' Index 1 exports all tools. Cancel at the overwrite question leads to a
                    ' message box whose text is captured as the summary.
                    m.cmbExportRange.SelectedIndex = 1
                    Using TelroZoFixture.Answer(Of frmCopyMessageBox)(Sub(c)
                                                                          TelroZoFixture.Answer(Of frmMessageBox)(Sub(b) summary = b.labMessage.Text)
                                                                          TelroZoFixture.Press(c.btnCancel)
                                                                      End Sub)
                        TelroZoFixture.Press(m.btnEnter)
                    End Using
                    Using TelroZoFixture.Answer(Of frmTextValueInput)(Sub(t) TypeName(t.KeyBoard, 4, "92"))
                        TelroZoFixture.Press(m.btnToolSaveAs)
                    End Using
                    ' Delete mode first, then T91 chosen in the list, and Enter confirmed with
                    ' Yes.
                    TelroZoFixture.Press(m.btnToolDelete)
                    m.lstTools.SelectedItem = m.lstTools.Items.Cast(Of ToolFileItem)().First(Function(i) i.Toolname = "T91")
                    Using TelroZoFixture.Answer(Of frmMessageBox)(Sub(b) TelroZoFixture.Press(b.btnYes))
                        TelroZoFixture.Press(m.btnEnter)
                    End Using
                    TelroZoFixture.Press(m.btnToolLoad)
                    ' First throws if no location's text contains "USB". The search dialog then
                    ' picks T91 from the stick and loads it as the active tool.
                    m.cmbToolLocations.TrySelectItem(m.cmbToolLocations.Items.First(Function(l) l.ToString().Contains("USB")))
                    Using TelroZoFixture.Answer(Of frmToolSearch)(Sub(s)
                                                       s.lstTools.SelectedItem = s.lstTools.Items.Cast(Of ToolFileItem)().First(Function(i) i.Toolname = "T91")
                                                       TelroZoFixture.Press(s.btnEnter)
                                                   End Sub)
                        TelroZoFixture.Press(m.btnSearch)
                    End Using
                End Sub)
                Main.HandleActions(Main.btnTool, Nothing)
            End Using
            ' T91.FTF stays on the stick, T92 was saved locally, and the active tool is T91 again
            ' with its four zones, loaded back after the delete.
            Assert.True(File.Exists(Path.Combine(stick, "T91.FTF")))
            Assert.Equal(Base.Language.GetText("msgExportFailed", "Export Fehlgeschlagen"), summary)
            Assert.True(File.Exists(Path.Combine(Fx.Folder.FullName, "Tools", "T92.FTF")))
            Assert.Equal("T91", Base.Tools.ActiveTool.Name)
            Assert.Equal(4, Base.Tools.ActiveTool.Zones.Count)
        Finally
            ' The tool active before the test is made active again from its local file.
            Base.Tools.ActiveTool = Base.Tools.GetLocalToolByFilename(before)
            Hardware.NVSController.StopServer()
            Hardware.DMSCtrl.StopServer()
            Base.SystemSettings.NVSAddress = nvsAddress
            Base.SystemSettings.DMSIpAdress = dmsAddress
            Base.Logoff()
            ' The "T9*" pattern catches T91 and T92 in the Tools folder; the stick's T91.FTF is
            ' added to the same list.
            For Each f As String In Directory.GetFiles(Path.Combine(Fx.Folder.FullName, "Tools"), "T9*").Concat({Path.Combine(stick, "T91.FTF")})
                File.Delete(f)
            Next
            EndStick(made)
        End Try
    End Sub

    <Fact>
    Public Sub ToolServerListsLoadsAndTakesToolsAgainAndAgainBehindTheMainWindowsWaitForm()
        Dim serverFolder As String = Path.Combine(Fx.Folder.FullName, "Server")
        ' The server serves the folder on the loopback address; a copy of the factory default tool
        ' is placed there as "Mould 7.FTF".
        Dim server As New ToolServer.Server(serverFolder, "127.0.0.1")
        Dim address As String = Base.SystemSettings.ToolServerIP
        File.Copy(Path.Combine(Fx.Folder.FullName, "System", "FactoryDefaultTool.FTF"), Path.Combine(serverFolder, "Mould 7.FTF"))
        server.Start()
        Try
            ' Points the client at the local server; the old address is restored after the server
            ' stops.
            Base.SystemSettings.ToolServerIP = "127.0.0.1"
            ' each request waits behind frmWaitFor until the client's thread ends it, however soon that is
            For round As Integer = 1 To 3
                Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                ' Find returns Nothing when the listing lacks the file, and the next line would
                ' then throw.
                Dim mould As ToolFileItem = Base.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlServer).Find(Function(t) t.Filename = "Mould 7.FTF")
                Assert.True(mould.CopyTo(SellatorBase.eToolLocation.tlLocal, False))
                ' The active tool goes back to the server in each round, so repeated takes and
                ' loads are exercised three times.
                Assert.True(Base.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlLocal).Find(Function(t) t.Filename = Base.Tools.ActiveTool.Filename).CopyTo(SellatorBase.eToolLocation.tlServer, False))
                ' Both transfers of a round must finish within 6 seconds, including the wait form
                ' shown around each request.
                Assert.InRange(watch.Elapsed.TotalSeconds, 0, 6)
            Next
            Assert.True(File.Exists(Path.Combine(Fx.Folder.FullName, "Tools", "Mould 7.FTF")))
            Assert.True(File.Exists(Path.Combine(serverFolder, Base.Tools.ActiveTool.Filename)))
        Finally
            server.Stop()
            Base.SystemSettings.ToolServerIP = address
            File.Delete(Path.Combine(Fx.Folder.FullName, "Tools", "Mould 7.FTF"))
            Directory.Delete(serverFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub LogbookRecordsWhileHeatingAndShowsAndExportsIt()
        Dim made As Boolean
        Dim stick As String = UseStick(made)
        Dim tool As Tool = Base.Tools.ActiveTool
        Dim shown As List(Of String) = Nothing
        ' Files already on the stick are listed so the export can be found, and cleaned up, with
        ' Except.
        Dim before As String() = Directory.GetFiles(stick)
        Try
            ' The zone-start button toggles heating. It is pressed again at the end of the block,
            ' and in Finally only if heating is still on.
            Main.HandleActions(Main.btnZoneStart, Nothing)
            Assert.Equal(SellatorBase.eOperationMode.RegulationZonesOn, Base.SystemState.OperationMode)
            ' the reduction switched on and off while heating, as each second's beat sees it
            Main.HandleActions(Main.btnReduction, Nothing)
            ' Pump returns whether its condition came true. The pumps with a False condition only
            ' let time pass so each second's beat records the change.
            Assert.True(TelroZoFixture.Pump(Function() Base.SystemState.ReductionInProcess, 3))
            TelroZoFixture.Pump(Function() False, 1.5)
            Main.HandleActions(Main.btnReduction, Nothing)
            TelroZoFixture.Pump(Function() False, 1.5)
            Main.HandleActions(Main.btnZoneStart, Nothing)

            ' the logbook of tool management: the newest entry first, exported as text to the stick
            Using TelroZoFixture.Answer(Of frmToolManagement)(Sub(m)
                                                   Using TelroZoFixture.Answer(Of frmLogBook)(Sub(l)
                                                                                   shown = l.lstLogBook.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToList()
                                                                                   TelroZoFixture.Press(l.btnExport) ' twice: the second export replaces the first
                                                                                   TelroZoFixture.Press(l.btnExport)
                                                                                   TelroZoFixture.Press(l.btnExit)
                                                                               End Sub)
                                                       TelroZoFixture.Press(m.btnToolLogBook)
                                                   End Using
                                                   TelroZoFixture.Press(m.btnExit)
                                               End Sub)
                Main.HandleActions(Main.btnTool, Nothing)
            End Using
            ' The list shows the newest entry first, so Process End heads it and Process Start
            ' ends it. Kommt and Geht mark the reduction coming and going.
            Assert.EndsWith("Process End", shown.First())
            Assert.EndsWith("Process Start", shown.Last())
            Assert.Contains(shown, Function(l) l.EndsWith("Kommt: Reduction activated"))
            Assert.Contains(shown, Function(l) l.EndsWith("Geht: Reduction activated"))
            ' Single requires exactly one new export file named after the tool, which shows that
            ' the second export replaced the first.
            Dim export As String = Directory.GetFiles(stick, tool.Name & "#*.LOG").Except(before).Single()
            ' After a four-line header the file holds the entries oldest first, the reverse of the
            ' list shown.
            Assert.Equal(shown.AsEnumerable().Reverse(), File.ReadAllLines(export).Skip(4))
        Finally
            ' Stops heating if an assert failed while it was on; new files on the stick are
            ' removed, older ones kept.
            If Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then Main.HandleActions(Main.btnZoneStart, Nothing)
            For Each f As String In Directory.GetFiles(stick).Except(before)
                File.Delete(f)
            Next
            EndStick(made)
        End Try
    End Sub

    <Fact>
    Public Sub UserLevelsAreCheckedOnLogonAndPasswordChange()
        Dim s As SystemSettings = Base.SystemSettings
        ' A wrong password and level zero are both refused. A valid user logon succeeds, and a
        ' second logon on top of it is refused.
        Assert.False(Base.Logon(SellatorBase.eUserLevel.ulAdmin, "0000"))
        Assert.False(Base.Logon(SellatorBase.eUserLevel.ulLevelZero, s.GetPassword(SellatorBase.eUserLevel.ulLevelZero)))
        Assert.True(Base.Logon(SellatorBase.eUserLevel.ulUser, s.GetPassword(SellatorBase.eUserLevel.ulUser)))
        ' no second logon over the first
        Assert.False(Base.Logon(SellatorBase.eUserLevel.ulAdmin, s.GetPassword(SellatorBase.eUserLevel.ulAdmin)))
        Base.Logoff()
        ' After logoff the level falls back to the configured start level, not to level zero.
        Assert.Equal(s.StartUserLevel, Base.UserLevel)
        ' Neither the master key's nor level zero's password can be changed; both calls return
        ' False.
        Assert.False(Base.ChangePasswort(SellatorBase.eUserLevel.ulMasterKey, "1"))
        Assert.False(Base.ChangePasswort(SellatorBase.eUserLevel.ulLevelZero, "1"))
    End Sub

    <Fact>
    Public Sub NumericKeyboardKeepsItsRange()
        Dim kb As New SellatorNumericKeyboard
        ' Range 5 to 10. "12" is above it, and another "0" stays out of range.
        kb.SetRanges(5, 10)
        kb.ValueText = "7"
        Digits(kb, "12")
        Assert.True(kb.isValueOutOfRange)
        Digits(kb, "0")
        Assert.True(kb.isValueOutOfRange)
        ' Setting ValueText again and typing 0 gives a value below 5. Only AlwaysAllowZero brings
        ' it into range, so the typed 0 replaced the 7 rather than making 70.
        kb.ValueText = "7"
        Digits(kb, "0")
        Assert.True(kb.isValueOutOfRange)
        kb.AlwaysAllowZero = True
        Assert.False(kb.isValueOutOfRange)
        ' an emptied entry counts as the lower bound
        kb.EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvLowerRangeValue
        ' Back empties the single "0". With edvLowerRangeValue the empty entry reads as 5, inside
        ' the range.
        TelroZoFixture.Press(kb.btnBack)
        Assert.Equal(5.0, kb.Value)
        Assert.False(kb.isValueOutOfRange)
    End Sub

    <Fact>
    Public Sub ToolFileNamesAreCheckedBeforeAToolIsMadeOrSaved()
        Dim tool As Tool = Base.Tools.ActiveTool
        ' An existing name is refused for both a new tool and Save As. A new name is accepted, yet
        ' no file is written for it.
        Assert.False(Base.Tools.CreateNewTool(tool.Name, True))
        Assert.False(tool.SaveAs(tool.Name, True))
        Assert.True(Base.Tools.CreateNewTool(tool.Name & "X", True))
        Assert.False(File.Exists(Path.Combine(Fx.Folder.FullName, "Tools", tool.Name & "X.FTF")))
        ' a name with no extension or a container's extension stands for the tool file
        Assert.Equal(tool.Filename, Base.Tools.GetLocalToolByFilename(tool.Name).Filename)
        ' ".fcf" resolves to the same local tool file as the bare name.
        Assert.Equal(tool.Filename, Base.Tools.GetLocalToolByFilename(tool.Name & ".fcf").Filename)
        ' The local listing reports the tool's name and the Sellator tool file type for its file.
        Dim item As ToolFileItem = Base.Tools.GetToolFileItems(SellatorBase.eToolLocation.tlLocal).First(Function(i) i.Filename = tool.Filename)
        Assert.Equal(tool.Name, item.Toolname)
        Assert.Equal(ToolFileItem.eToolFileType.SellatorToolFile, item.ToolFileTyp)
    End Sub
End Class
