' Modal dialog for editing an IPv4 address, and in most modes a subnet mask, with each octet in
' its own box. Every public Show method follows the same path: set which controls are visible,
' seed the octet boxes from its source (the local adapter, system settings, ByRef arguments or
' arrays), block in ShowDialog, then rebuild dotted strings from the boxes if the result is OK.
' The only result the Show methods return is m_DialogResult, which only the Enter and Exit buttons
' set. In the multi-entry DMS mode, m_IPArray and m_SubnetArray hold every entry, and the combo's
' change handler and SetIPParts swap values in and out of the boxes. Visibility and enabled
' changes made by one entry point are not undone by the others, so they carry over if the same
' instance is shown again.
Imports Protocols.BatchControlData
Public Class frmIPSettings

    ''' <summary>
    ''' This enum defines the different types of ip configuration dialogs
    ''' TelroZo: IP Address and Subnet mask are stored in the BRMSS configuration in the DMS
    ''' JetMasterTP: IP Address and Subnet mask are stored in the registry table
    ''' NVS: IP Address and Subnet mask are stored in the SystemSetting table in the db (NETZWERKSERVER table)
    ''' </summary>
    Enum IPSettingType
        'Note: The order is of vital importance here, adding an entry HAS to be done at the END of the list
        TelroZo
        ''' <summary>
        ''' Values are implicit, so TelroZo is 0, JetMasterTP is 1 and NVS is 2; inserting a member
        ''' before NVS would renumber it to 3.
        ''' </summary>
        JetMasterTP
        NVS
    End Enum

#Region "Vars"
    ''' <summary>
    ''' Set to OK by btnEnter and to Cancel by btnExit, then read after ShowDialog returns; if the
    ''' form closes any other way it keeps its previous value, which is None on a fresh instance.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_IP As String
    ''' <summary>
    ''' Refers to the caller's array passed to ShowIPSettingsDialogDMS, not a copy, so every write
    ''' to an element here is visible to the caller at once.
    ''' </summary>
    Private m_IPArray() As String
    Private m_SubnetArray() As String
#End Region

    ''' <summary>
    ''' Form load event to center the form on the screen
    ''' </summary>
    Private Sub frmIPSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centers the form on the primary screen; for example, a screen 800 wide and a form 400
        ' wide give Left = 400 - 200 = 200. The / operator yields a Double that is converted back
        ' to an Integer on assignment.
        With Me
            .Left = (Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2) - (.Width / 2)
            .Top = (Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2) - (.Height / 2)
        End With

        ' Stretches the header across the form, leaving a 5 pixel margin on each side.
        With HeaderIPSettings
            .Left = 5
            .Top = 5
            .Width = Me.Width - 10
        End With

    End Sub

    ''' <summary>
    ''' Shows defined IP settings head
    ''' </summary>
    ''' <param name="SelectedNetworkInterface"></param>
    ''' <remarks></remarks>
    Public Function ShowIPSettingsDialog(ByVal SelectedNetworkInterface As String) As DialogResult

        ' Local adapter mode: the DHCP checkbox is shown because the result is applied straight to
        ' the machine.
        cmbDMS.Visible = False

        chkDHCPEnabled.Visible = True
        ' Calling the handler directly syncs the boxes' enabled state with the checkbox before
        ' anything is loaded; it is called again after the real DHCP state is read.
        chkDHCPEnabled_CheckStateChanged()
        labDHCPEnabled.Visible = True

        Dim NewIPSettings As String()
        ' The all-zero strings are the values in place when GetLocalIPAddress is called; the
        ' checks below still guard against an empty or malformed result.
        Dim ip As String = "000.000.000.000"
        Dim DHCPEnabled As Boolean
        Dim NewSubNetMask As String()
        Dim subNetmask As String = "000.000.000.000"

        clsMain.Base.NetworkTools.GetLocalIPAddress(ip, subNetmask, DHCPEnabled)
        chkDHCPEnabled.Checked = DHCPEnabled
        chkDHCPEnabled_CheckStateChanged()


        ' Falls back to zeros when the address is not exactly four dot-separated parts; for
        ' example, "192.168.1" splits into 3 parts and is replaced. Any part that isn't numeric
        ' would still make CDbl throw.
        If ip = "" Or ip.Split(".").Count <> 4 Then
            ip = "000.000.000.000"
        End If
        NewIPSettings = ip.Split(".")
        With txtIPPart1
            ' Each box gets a pattern string with XXX at its own octet position, its octet value
            ' as a Double, and 0 and 255, the span of one IPv4 octet.
            .EnableAutoEdit("XXX.000.000.000", "", _
               CDbl(NewIPSettings(0)), _
               False, 0, 255, False)

        End With

        With txtIPPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
               CDbl(NewIPSettings(1)), _
               False, 0, 255, False)

        End With


        With txtIPPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
               CDbl(NewIPSettings(2)), _
               False, 0, 255, False)

        End With


        With txtIPPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
               CDbl(NewIPSettings(3)), _
               False, 0, 255, False)

        End With


        If subNetmask = "" Or subNetmask.Split(".").Count <> 4 Then
            subNetmask = "255.255.255.000"
        End If

        NewSubNetMask = subNetmask.Split(".")

        With txtSubNetPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
              CDbl(NewSubNetMask(0)), _
              False, 0, 255, False)

        End With

        With txtSubNetPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
              CDbl(NewSubNetMask(1)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
              CDbl(NewSubNetMask(2)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
              CDbl(NewSubNetMask(3)), _
              False, 0, 255, False)

        End With

        ' The label keeps showing the address that was read before editing, so the user can
        ' compare it with the new one.
        labCurrentIP.Text = ip

        ' Blocks until Enter or Exit closes the form; everything below runs only after that.
        Me.ShowDialog()


        ip = txtIPPart1.Text & "." & txtIPPart2.Text & "." & txtIPPart3.Text & "." & txtIPPart4.Text
        subNetmask = txtSubNetPart1.Text & "." & txtSubNetPart2.Text & "." & txtSubNetPart3.Text & "." & txtSubNetPart4.Text

        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            ' Applies the edited address, mask and DHCP flag to the local adapter.
            clsMain.Base.NetworkTools.SetLocalIPAddress(ip, subNetmask, chkDHCPEnabled.Checked)
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Shows the NVS specific IP settings dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ShowNVSIPSettingsDialog(ByRef IP As String, ByRef SubNetMask As String) As DialogResult

        ' Seeds from the stored NVS settings; the ByRef IP and SubNetMask arguments are only
        ' written, never read.
        cmbDMS.Visible = False

        ' Clearing Checked before calling the handler makes sure all octet boxes are enabled,
        ' since DHCP is not offered in this mode.
        chkDHCPEnabled.Checked = False
        chkDHCPEnabled_CheckStateChanged()
        chkDHCPEnabled.Visible = False
        labDHCPEnabled.Visible = False

        Dim NewIPSettings As String()
        Dim localIP As String = clsMain.Base.SystemSettings.NVSAddress
        Dim NewSubNetMask As String()
        Dim localSubNetMask As String

        If localIP = "" Or localIP.Split(".").Count <> 4 Then
            localIP = "000.000.000.000"
        End If
        NewIPSettings = localIP.Split(".")
        With txtIPPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
               CDbl(NewIPSettings(0)), _
               False, 0, 255, False)

        End With

        With txtIPPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
               CDbl(NewIPSettings(1)), _
               False, 0, 255, False)

        End With


        With txtIPPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
               CDbl(NewIPSettings(2)), _
               False, 0, 255, False)

        End With


        With txtIPPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
               CDbl(NewIPSettings(3)), _
               False, 0, 255, False)

        End With

        localSubNetMask = clsMain.Base.SystemSettings.NVSSubNetMask

        If localSubNetMask = "" Or localSubNetMask.Split(".").Count <> 4 Then
            localSubNetMask = "000.000.000.000"
        End If
        NewSubNetMask = localSubNetMask.Split(".")


        With txtSubNetPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
              CDbl(NewSubNetMask(0)), _
              False, 0, 255, False)

        End With

        With txtSubNetPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
              CDbl(NewSubNetMask(1)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
              CDbl(NewSubNetMask(2)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
              CDbl(NewSubNetMask(3)), _
              False, 0, 255, False)

        End With

        ' The label shows the stored NVS address as it is, even when a malformed value was
        ' replaced by zeros in the boxes.
        labCurrentIP.Text = clsMain.Base.SystemSettings.NVSAddress

        Me.ShowDialog()

        ' The caller's strings change only on OK; nothing is written back to SystemSettings here.
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            localIP = txtIPPart1.Text & "." & txtIPPart2.Text & "." & txtIPPart3.Text & "." & txtIPPart4.Text
            localSubNetMask = txtSubNetPart1.Text & "." & txtSubNetPart2.Text & "." & txtSubNetPart3.Text & "." & txtSubNetPart4.Text
            IP = localIP
            SubNetMask = localSubNetMask
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Shows the IP settings dialog for the given IP address and subnet mask
    ''' </summary>
    ''' <param name="IP"></param>
    ''' <param name="SubNetMask"></param>
    ''' <remarks></remarks>
    Public Function ShowIPSettingsDialog(ByRef IP As String, ByRef SubNetMask As String) As DialogResult

        ' Same flow as the NVS variant, but the boxes are seeded from the caller's IP and
        ' SubNetMask arguments.
        cmbDMS.Visible = False

        chkDHCPEnabled.Checked = False
        chkDHCPEnabled_CheckStateChanged()
        chkDHCPEnabled.Visible = False

        labDHCPEnabled.Visible = False

        Dim NewIPSettings As String()
        Dim localIP As String = IP
        Dim NewSubNetMask As String()
        Dim localSubNetMask As String

        If localIP = "" Or localIP.Split(".").Count <> 4 Then
            localIP = "000.000.000.000"
        End If
        NewIPSettings = localIP.Split(".")
        With txtIPPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
               CDbl(NewIPSettings(0)), _
               False, 0, 255, False)

        End With

        With txtIPPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
               CDbl(NewIPSettings(1)), _
               False, 0, 255, False)

        End With


        With txtIPPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
               CDbl(NewIPSettings(2)), _
               False, 0, 255, False)

        End With


        With txtIPPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
               CDbl(NewIPSettings(3)), _
               False, 0, 255, False)

        End With

        localSubNetMask = SubNetMask

        If localSubNetMask = "" Or localSubNetMask.Split(".").Count <> 4 Then
            localSubNetMask = "000.000.000.000"
        End If
        NewSubNetMask = localSubNetMask.Split(".")


        With txtSubNetPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
              CDbl(NewSubNetMask(0)), _
              False, 0, 255, False)

        End With

        With txtSubNetPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
              CDbl(NewSubNetMask(1)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
              CDbl(NewSubNetMask(2)), _
              False, 0, 255, False)

        End With


        With txtSubNetPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
              CDbl(NewSubNetMask(3)), _
              False, 0, 255, False)

        End With

        ' Shows the raw incoming value, even if the boxes had to fall back to zeros.
        labCurrentIP.Text = IP

        Me.ShowDialog()

        ' On Cancel the caller's IP and SubNetMask keep the values they came in with.
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            localIP = txtIPPart1.Text & "." & txtIPPart2.Text & "." & txtIPPart3.Text & "." & txtIPPart4.Text
            localSubNetMask = txtSubNetPart1.Text & "." & txtSubNetPart2.Text & "." & txtSubNetPart3.Text & "." & txtSubNetPart4.Text
            IP = localIP
            SubNetMask = localSubNetMask
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Shows Server or Gateway IPSettings for configuration
    ''' </summary>
    ''' <param name="ref_IPAddress"></param>
    ''' <param name="isServer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowGateWayOrServerIP(ByRef ref_IPAddress As String, ByVal isServer As Boolean, Optional ByVal isDHCPActive As Boolean = False) As DialogResult

        ' The same dialog serves both targets; only the header text tells them apart.
        If isServer Then
            HeaderIPSettings.Text = "Server IP"
        Else
            HeaderIPSettings.Text = "Gateway IP"
        End If

        ' With DHCP active the address is read-only: the boxes, Enter and Reset are disabled, so
        ' only Exit can close the form and the result is Cancel. The DHCP handler is not called
        ' directly in this method, so that call does not re-enable the boxes.
        If isDHCPActive Then
            txtIPPart1.Enabled = False
            txtIPPart2.Enabled = False
            txtIPPart3.Enabled = False
            txtIPPart4.Enabled = False
            btnEnter.Enabled = False
            ' Prefixes the existing label text; for example, "IP" becomes "DHCP IP".
            LabIPLabel.Text = "DHCP " & LabIPLabel.Text
            btnReset.Enabled = False
        End If

        ' Hides the whole subnet row, including its labels, because only one address is edited
        ' here.
        labSubNetMask.Visible = False
        Label4.Visible = False
        Label5.Visible = False
        Label6.Visible = False
        txtSubNetPart1.Visible = False
        txtSubNetPart2.Visible = False
        txtSubNetPart3.Visible = False
        txtSubNetPart4.Visible = False
        cmbDMS.Visible = False

        chkDHCPEnabled.Checked = False
        chkDHCPEnabled.Visible = False
        labDHCPEnabled.Visible = False

        ' This is the only entry point that makes the Reset button visible.
        btnReset.Visible = True

        ' Shows the incoming address before any fallback to zeros is applied.
        labCurrentIP.Text = ref_IPAddress.ToString

        Dim NewIPSettings As String()
        Dim localIPAddress As String = ref_IPAddress
        ' Same four-part check as the other modes; a malformed address is shown as all zeros.
        If localIPAddress = "" Or localIPAddress.Split(".").Count <> 4 Then
            localIPAddress = "000.000.000.000"
        End If
        NewIPSettings = localIPAddress.Split(".")
        With txtIPPart1
            .EnableAutoEdit("XXX.000.000.000", "", _
               CDbl(NewIPSettings(0)), _
               False, 0, 255, False)

        End With

        With txtIPPart2
            .EnableAutoEdit("000.XXX.000.000", "", _
               CDbl(NewIPSettings(1)), _
               False, 0, 255, False)

        End With


        With txtIPPart3
            .EnableAutoEdit("000.000.XXX.000", "", _
               CDbl(NewIPSettings(2)), _
               False, 0, 255, False)

        End With


        With txtIPPart4
            .EnableAutoEdit("000.000.000.XXX", "", _
               CDbl(NewIPSettings(3)), _
               False, 0, 255, False)

        End With

        Me.ShowDialog()

        ' Only OK writes the rebuilt address back to ref_IPAddress.
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            localIPAddress = txtIPPart1.Text & "." & txtIPPart2.Text & "." & txtIPPart3.Text & "." & txtIPPart4.Text
            ref_IPAddress = localIPAddress
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Exit button click event
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Records Cancel in the field instead of the form's DialogResult; the Show methods read
        ' the field after ShowDialog returns.
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter button click event
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The OK result is what makes each Show method rebuild and return the edited values.
        m_DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' ChanngedState of DHCP checkbox
    ''' </summary>
    Private Sub chkDHCPEnabled_CheckStateChanged() Handles chkDHCPEnabled.CheckStateChanged

        ' Checked disables all eight octet boxes so the values obtained by DHCP are shown but not
        ' edited. The checked branch leaves LabIPLabel and labIPNumber as they are, while the
        ' unchecked branch makes both visible.
        If chkDHCPEnabled.Checked Then

            txtIPPart1.Enabled = False
            txtIPPart2.Enabled = False
            txtIPPart3.Enabled = False
            txtIPPart4.Enabled = False

            txtSubNetPart1.Enabled = False
            txtSubNetPart2.Enabled = False
            txtSubNetPart3.Enabled = False
            txtSubNetPart4.Enabled = False
        Else
            txtIPPart1.Enabled = True
            txtIPPart2.Enabled = True
            txtIPPart3.Enabled = True
            txtIPPart4.Enabled = True

            txtSubNetPart1.Enabled = True
            txtSubNetPart2.Enabled = True
            txtSubNetPart3.Enabled = True
            txtSubNetPart4.Enabled = True

            LabIPLabel.Visible = True
            labIPNumber.Visible = True
        End If
        ' Forces a repaint so the changed enabled state shows at once.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Click event of DHCP checkbox
    ''' </summary>
    Private Sub chkDHCPEnabled_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDHCPEnabled.Click

    End Sub

    ''' <summary>
    ''' Shows the IPSettingsDialog for DMS compatible IP Settings
    ''' </summary>
    ''' <param name="newIp"></param>
    ''' <param name="newSubnet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowIPSettingsDialogDMS(ByRef newIp As String(), ByRef newSubnet As String(), Optional ByRef SelectedIndex As Integer = 0, Optional ByVal SelectionStrings() As String = Nothing) As DialogResult

        ' Both arrays are kept by reference, so switching entries in the combo updates the
        ' caller's arrays even if the dialog is later cancelled.
        m_IPArray = newIp
        m_SubnetArray = newSubnet

        Dim editedIp As String
        Dim editedSubnet As String

        ' A single entry is edited without the combo. With several entries the combo is filled
        ' from SelectionStrings, which then must not be Nothing, because For Each over Nothing
        ' throws.
        If newIp.Length = 1 Then
            cmbDMS.Visible = False
            labCurrentIP.Visible = True
            labDHCPEnabled.Visible = True
            LabIPLabel.Visible = True
        Else
            cmbDMS.Visible = True
            labCurrentIP.Visible = False
            labDHCPEnabled.Visible = False
            LabIPLabel.Visible = False
            For Each str As String In SelectionStrings
                cmbDMS.ItemAdd(str)
            Next
            cmbDMS.SelectedIndex = SelectedIndex
        End If

        ' DHCP is never offered in DMS mode, so its checkbox and label end up hidden whichever
        ' branch ran above.
        chkDHCPEnabled.Checked = False
        chkDHCPEnabled.Visible = False
        labDHCPEnabled.Visible = False


        ' Seeds the boxes from the entry at SelectedIndex, which must be within the bounds of both
        ' arrays.
        SetIPParts(m_IPArray(SelectedIndex), m_SubnetArray(SelectedIndex))
        ' The label shows the configured DMS address, not necessarily the entry being edited.
        labCurrentIP.Text = clsMain.Base.SystemSettings.DMSIpAdress

        Me.ShowDialog()

        ' For example, with three entries, a user who edits entry 0 and then switches to entry 2
        ' has entry 0 saved by the combo handler; OK then writes the boxes into entry 2 and
        ' returns 2 through SelectedIndex.
        If m_DialogResult = Windows.Forms.DialogResult.OK Then
            editedIp = txtIPPart1.Text & "." & txtIPPart2.Text & "." & txtIPPart3.Text & "." & txtIPPart4.Text
            editedSubnet = txtSubNetPart1.Text & "." & txtSubNetPart2.Text & "." & txtSubNetPart3.Text & "." & txtSubNetPart4.Text

            If newIp.Length = 1 Then
                m_IPArray(0) = editedIp
                m_SubnetArray(0) = editedSubnet
            Else
                SelectedIndex = cmbDMS.SelectedIndex
                m_IPArray(SelectedIndex) = editedIp
                m_SubnetArray(SelectedIndex) = editedSubnet
            End If

            ' These are the same array objects the caller passed in, so the caller already sees
            ' the element changes; the assignment only returns the same references.
            newIp = m_IPArray
            newSubnet = m_SubnetArray
        End If

        Return m_DialogResult
    End Function

    ''' <summary>
    ''' Sets the IP- and subnet parts
    ''' </summary>
    ''' <param name="IP"></param>
    ''' <param name="SubNetMask"></param>
    ''' <remarks></remarks>
    Private Sub SetIPParts(ByVal IP As String, ByVal SubNetMask As String)

        ' Shared seeding step for the DMS modes: each call re-runs EnableAutoEdit on all eight
        ' boxes from one address and mask pair.
        Dim NewIPSettings As String()
        Dim NewSubNetMask As String()
        Dim localIP As String
        Dim localSubnetMask As String


        localIP = IP

        ' The zero fallback keeps the indexes 0 to 3 below valid; CType to Double converts the
        ' same way CDbl does in the other methods.
        If localIP = "" Or localIP.Split(".").Count <> 4 Then
            localIP = "000.000.000.000"
        End If
        NewIPSettings = localIP.Split(".")

        txtIPPart1.EnableAutoEdit("XXX.000.000.000", "", CType(NewIPSettings(0), Double), False, 0, 255, False)

        txtIPPart2.EnableAutoEdit("000.XXX.000.000", "", CType(NewIPSettings(1), Double), False, 0, 255, False)

        txtIPPart3.EnableAutoEdit("000.000.XXX.000", "", CType(NewIPSettings(2), Double), False, 0, 255, False)

        txtIPPart4.EnableAutoEdit("000.000.000.XXX", "", CType(NewIPSettings(3), Double), False, 0, 255, False)


        localSubnetMask = SubNetMask

        If localSubnetMask = "" Or localSubnetMask.Split(".").Count <> 4 Then
            localSubnetMask = "000.000.000.000"
        End If
        NewSubNetMask = localSubnetMask.Split(".")

        txtSubNetPart1.EnableAutoEdit("XXX.000.000.000", "", CType(NewSubNetMask(0), Double), False, 0, 255, False)

        txtSubNetPart2.EnableAutoEdit("000.XXX.000.000", "", CType(NewSubNetMask(1), Double), False, 0, 255, False)

        txtSubNetPart3.EnableAutoEdit("000.000.XXX.000", "", CType(NewSubNetMask(2), Double), False, 0, 255, False)

        txtSubNetPart4.EnableAutoEdit("000.000.000.XXX", "", CType(NewSubNetMask(3), Double), False, 0, 255, False)


    End Sub

    ''' <summary>
    ''' ComboBox SelectedIndexChanged event
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="NewSelectedIndex"></param>
    ''' <remarks></remarks>
    Private Sub cmbDMS_SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer) Handles cmbDMS.SelectedIndexChanged

        ' An index of -1 means nothing is selected, so there is nothing to load.
        If NewSelectedIndex = -1 Then Exit Sub

        ' Saves the boxes' current text into the entry being left before the boxes are
        ' overwritten. On the first selection LastSelectedIndex is -1, so nothing is saved.
        If cmbDMS.LastSelectedIndex <> -1 Then
            'store old
            m_IPArray(cmbDMS.LastSelectedIndex) = txtIPPart1.Text & "." _
                                                   & txtIPPart2.Text & "." _
                                                   & txtIPPart3.Text & "." _
                                                   & txtIPPart4.Text

            m_SubnetArray(cmbDMS.LastSelectedIndex) = txtSubNetPart1.Text & "." _
                                                      & txtSubNetPart2.Text & "." _
                                                      & txtSubNetPart3.Text & "." _
                                                      & txtSubNetPart4.Text

        End If


        ' Loads the newly selected entry's address and mask into the boxes.
        SetIPParts(m_IPArray(NewSelectedIndex), m_SubnetArray(NewSelectedIndex))

    End Sub

    ''' <summary>
    ''' if DMS is only one computer
    ''' </summary>
    ''' <param name="IP"></param>
    ''' <param name="SubNet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowIPSettingsDialogDMS(ByRef IP As String, ByRef SubNet As String) As DialogResult
        ' Wraps a single address in one-element arrays so the array overload's single-entry branch
        ' is taken. That branch never iterates SelectionStrings, so passing Nothing is allowed.
        Dim Ips(0) As String
        Dim SubNets(0) As String

        Ips(0) = IP
        SubNets(0) = SubNet

        Dim res As DialogResult = ShowIPSettingsDialogDMS(Ips, SubNets, 0, Nothing)


        ' Copies the edited values back only on OK; Cancel leaves the caller's strings as they
        ' were.
        If res = Windows.Forms.DialogResult.OK Then
            IP = Ips(0)
            SubNet = SubNets(0)
            Return Windows.Forms.DialogResult.OK
        Else
            Return res
        End If

    End Function

    ''' <summary>
    ''' Click event of button Reset
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Clears only the four address boxes, which fits the gateway and server mode where the
        ' subnet row is hidden; each Integer 0 is converted to the text "0".
        txtIPPart1.Text = 0
        txtIPPart2.Text = 0
        txtIPPart3.Text = 0
        txtIPPart4.Text = 0
    End Sub
End Class
