' Runs this Windows CE device as a network-pairing slave: on load it builds the shared Sellator
' base from the executable's folder, advertises slave-searching flags over UDP discovery and
' starts the pairing wrapper. Status changes raised by the wrapper may arrive off the UI thread,
' so every control update is marshalled through Invoke. m_Status is stored before the info label
' is rebuilt from it. Disconnection and unhandled exceptions both call SetOutputContact, stop
' discovery and show Panel1, while exiting stops discovery and the wrapper and then resets the
' device.
Option Strict On
Option Explicit On
Public Class frmSlaveMain


#Region "Members"
    Private WithEvents m_NetworkWrapper As Sellator.NetworkPairing
    ''' <summary>
    ''' Last status received from StatusChange; GuiUpdate reads it to choose the status text.
    ''' </summary>
    Private m_Status As Sellator.NetworkPairing.NetworkPairingStatus

    ''' <summary>
    ''' Used with Invoke so the label and button updates run on the UI thread.
    ''' </summary>
    Private Delegate Sub UpdateLabelDelegate()
    Private Delegate Sub ActivateButtonDelegate(ByVal isActive As Boolean)


#End Region

#Region "Form"

    ''' <summary>
    ''' Each shutdown call has its own Try, so a failure in stopping the wrapper still lets
    ''' discovery be stopped.
    ''' </summary>
    Private Sub frmSlaveMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            m_NetworkWrapper.StopAll()
        Catch ex As Exception
        End Try
        Try
            Sellator.clsMain.Base.UdpDiscovery.stopRunning()
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Load"
    Private Sub frmSlaveMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitKernel()
        ' InitKernel must run first, because the wrapper's zone count is read from the base that
        ' InitKernel assigns.
        m_NetworkWrapper = New Sellator.NetworkPairing(Sellator.clsMain.Base.SystemSettings.DeviceZoneCount)
        InitUDP()
        ' InitUDP runs before StartSlave, so the advertised flags are set before pairing starts.
        m_NetworkWrapper.StartSlave()

    End Sub

    Private Sub InitKernel()
        Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        If assemblyPath.Substring(0, 5).ToUpper() = "FILE:" Then
            assemblyPath = assemblyPath.Substring(8)
        End If
        Dim clsDir As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(assemblyPath))
        Sellator.clsMain.Base = New Sellator.SellatorBase(clsDir, Sellator.SellatorBase.ePlattformType.WindowsCE, True)
    End Sub

    Private Sub InitUDP()
        ' These combined flags stay in place until a Connected status swaps SlaveSearching for
        ' Slave.
        Sellator.clsMain.Base.UdpDiscovery.MyFeatures = Sellator.DiscoveryData.Features.SlaveSearching Or Sellator.DiscoveryData.Features.SellatorGerät
    End Sub
#End Region

#Region "Exit"
    ''' <summary>
    ''' Discovery and the wrapper are stopped before the reset, and Application.Exit runs only if
    ''' ResetPocketPC returns.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Sellator.clsMain.Base.UdpDiscovery.stopRunning()
        m_NetworkWrapper.StopAll()
        RebootCEClass.ResetPocketPC()
        Application.Exit()
    End Sub

#End Region


#Region "Master-Machine Info"
    ''' <summary>
    ''' Both StatusChange and direct callers go through this, so GuiUpdate always touches the label
    ''' on the UI thread.
    ''' </summary>
    Private Sub InvokeUpdate()
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateLabelDelegate(AddressOf GuiUpdate))
        Else
            GuiUpdate()
        End If
    End Sub

    Private Sub GuiUpdate()

        Dim Info As String = ""
        Dim Status As String = ""

        Select Case m_Status
            Case Sellator.NetworkPairing.NetworkPairingStatus.Connected
                Status = "Connected"
            Case Sellator.NetworkPairing.NetworkPairingStatus.Disconnected
                Status = "Error: Disconnected"
            Case Sellator.NetworkPairing.NetworkPairingStatus.NotSet
                Status = "Waiting for connection"
            Case Sellator.NetworkPairing.NetworkPairingStatus.SoloMode
                ' Any status value not listed here leaves Status empty.
                Status = "???"
        End Select

        If m_NetworkWrapper.isConnected Then
            ' Matched by the remote address. If no discovered entry matches, Info stays
            ' empty and the label is cleared, status line included.
            Dim Remote As Sellator.DiscoveryData = Sellator.clsMain.Base.UdpDiscovery.Discoverd.FirstOrDefault(Function(x) m_NetworkWrapper.RemoteIp = x.IpAddress)
            If Remote IsNot Nothing Then
                Info &= "Status:" & vbTab & vbTab & Status & vbNewLine
                Info &= "Device:" & vbTab & vbTab & Remote.Name & vbNewLine
                Info &= "Ip address:" & vbTab & Remote.IpAddress & vbNewLine
                Info &= "Zones:" & vbTab & vbTab & Remote.ZoneCount & vbNewLine
                Info &= "Serialnumber:" & vbTab & Remote.SerialNumber & vbNewLine
            End If
        Else
            ' While not connected, only the status line is shown.
            Info &= "Status:" & vbTab & vbTab & Status & vbNewLine
        End If

        labRemoteInfo.Text = Info

    End Sub
#End Region

#Region "Button"
    Private Sub ActivateButton(ByVal isActive As Boolean)
        Button2.Visible = isActive
    End Sub
#End Region


#Region "StatusChange"
    Private Sub m_NetworkWrapper_StatusChange(ByVal status As Sellator.NetworkPairing.NetworkPairingStatus, ByVal RemoteZoneCount As Integer) Handles m_NetworkWrapper.StatusChange


        ' Checked only in debug builds and does not stop the handler.
        Debug.Assert(RemoteZoneCount > 0, "RemoteZoneCount == 0")

        If status = Sellator.NetworkPairing.NetworkPairingStatus.Disconnected Then
            ' GeneralErrorHandler makes the same call with the same arguments, so both failure
            ' paths leave the output contact in the same state.
            m_NetworkWrapper.SetOutputContact(3, 4, &HFFFB, False)

            Sellator.clsMain.Base.UdpDiscovery.stopRunning()
            ' Guards against status events that arrive after the form has been disposed.
            If Not Me.IsDisposed Then
                If Not Panel1.InvokeRequired Then
                    Panel1.Visible = True
                Else
                    Me.Invoke(Sub() Panel1.Visible = True)
                End If
            End If
        End If

        If Not Me.IsDisposed Then
            If status = Sellator.NetworkPairing.NetworkPairingStatus.Connected Then
                ' Swaps SlaveSearching for Slave in the advertised flags and keeps every other flag,
                ' such as SellatorGerät.
                Sellator.clsMain.Base.UdpDiscovery.MyFeatures = (Sellator.clsMain.Base.UdpDiscovery.MyFeatures And Not Sellator.DiscoveryData.Features.SlaveSearching) Or Sellator.DiscoveryData.Features.Slave
                If Button2.InvokeRequired Then
                    Me.Invoke(New ActivateButtonDelegate(AddressOf ActivateButton), False)
                Else
                    ActivateButton(False)
                End If
            Else
                ' Every status other than Connected, including Disconnected and NotSet, shows the
                ' exit button again.
                If Button2.InvokeRequired Then
                    Me.Invoke(New ActivateButtonDelegate(AddressOf ActivateButton), True)
                Else
                    ActivateButton(True)
                End If
            End If
            ' Stored before InvokeUpdate so GuiUpdate renders the new status. A Disconnected
            ' status does not restore the SlaveSearching flag.
            m_Status = status
            InvokeUpdate()
        End If
    End Sub
#End Region


#Region "Init"
    Public Sub New()
        InitializeComponent()

        Me.Invalidate()

        ' Registered before Load runs, so m_NetworkWrapper can still be Nothing when the handler
        ' fires. Its Try then swallows the resulting error.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GeneralErrorHandler

    End Sub

#End Region

#Region "Unexpected Error"
    Private Sub GeneralErrorHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            m_NetworkWrapper.SetOutputContact(3, 4, &HFFFB, False)

            Sellator.clsMain.Base.UdpDiscovery.stopRunning()
            If Not Panel1.InvokeRequired Then
                Panel1.Visible = True
            Else
                Me.Invoke(Sub() Panel1.Visible = True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        ' Disabled first so further taps cannot start a second reset. A failed reset is ignored
        ' and the button stays disabled.
        btnRestart.Enabled = False
        Try
            RebootCEClass.ResetPocketPC()

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
