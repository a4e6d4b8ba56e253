Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports Kernel.Base

Public Class UDPDiscovery
    Private Const RequestString As String = "Sellator Discovery Request"

    Private m_UDPPort As Integer = 16753
    Private m_UDPSender As UdpClient
    ''' <summary>
    ''' Reciever for all other clients
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UDPReciever As UdpClient
    ''' <summary>
    ''' Some versions of unix have problems when one client sends to broadcast, and listens with same client
    ''' Sending with UdpClient of listening port caused some problems on fedora 12, 32 bit
    ''' so just send to a second client
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UDPLinuxReciever As UdpClient
    Private m_Thread As Thread
    Private m_Lock As New Object
    Private m_running As Boolean

    Private m_MyDiscoveryData As DiscoveryData

    Private m_Discoverd As List(Of DiscoveryData)

    Private m_BroadcastEndpoint As EndPoint

    ''' <summary>
    ''' Listens on the port, announces this panel with its zone count and serial number to the
    ''' broadcast address of that port, and ages the list on a one-second timer.
    ''' </summary>
    Public Sub New(ByVal Port As Integer)
        m_UDPPort = Port
        m_Discoverd = New List(Of DiscoveryData)
        m_MyDiscoveryData = New DiscoveryData() With {.Identifier = RequestString, .ZoneCount = clsMain.Base.SystemSettings.DeviceZoneCount, .SerialNumber = clsMain.Base.SystemSettings.SerialNumber}
        m_BroadcastEndpoint = New IPEndPoint(IPAddress.Broadcast, Port)
        m_Timer = New System.Windows.Forms.Timer With {.Interval = 1000, .Enabled = True}
    End Sub

#Region "Properties"

    Public ReadOnly Property Discoverd() As List(Of DiscoveryData)
        Get
            SyncLock m_Lock
                Return New List(Of DiscoveryData)(m_Discoverd)
            End SyncLock
        End Get
    End Property

#End Region

    Dim m_IsServer As Boolean

    Public Property MyFeatures() As DiscoveryData.Features
        Get
            Return m_MyDiscoveryData.SelectedFeatures
        End Get
        Set(ByVal value As DiscoveryData.Features)
            m_MyDiscoveryData.SelectedFeatures = value
        End Set
    End Property

    Public Sub StartServer()
        Restart()
    End Sub

    Public Sub Restart()
        Try
            ' Stop the old loop and close its sockets before binding again, or the new receiver on
            ' the same port would fail while the old one is still open. Join waits at most one
            ' second.
            m_running = False
            If m_Thread IsNot Nothing Then
                m_Thread.Join(1000)
            End If
        Catch ex As Exception

        End Try
        Try
            If m_UDPSender IsNot Nothing Then
                m_UDPSender.Close()
            End If
            If m_UDPReciever IsNot Nothing Then
                m_UDPReciever.Close()
            End If
        Catch ex As Exception

        End Try
        Try
            m_running = True
            m_UDPSender = New UdpClient()
            m_UDPReciever = New UdpClient(m_UDPPort)
            m_Thread = New Thread(AddressOf HandleServer)
            m_Thread.Name = "UDPDiscovery Thread"
            m_Thread.Start()
        Catch ex As Exception
            ' If binding or starting fails, the error is only logged and no receive thread runs.
            CentralLog.Log(CentralLog.eSeverity.High, CentralLog.eCategory.ExternalInterface, "DiscoveryStartCrash " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Receive a BroadCast, or do a BroadCast
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub HandleServer()
        Try
            While m_running
                ' Available is polled instead of blocking in Receive, so the loop sees m_running
                ' go false within about 100 ms when idle.
                If m_UDPReciever.Client.Available Then
                    ' Receive overwrites this endpoint with the sender's address and port.
                    Dim RemoteEndpoint As New IPEndPoint(IPAddress.Any, m_UDPPort)
                    Dim recievedBytes As Byte() = m_UDPReciever.Receive(RemoteEndpoint)

                    Try
                        HandleData(recievedBytes, RemoteEndpoint)
                    Catch ex As Exception
                        CentralLog.Log(CentralLog.eSeverity.High, CentralLog.eCategory.ExternalInterface, "Discovery data error: " + ex.Message)
                    End Try
                Else
                    Thread.Sleep(100)
                End If
            End While
        Catch ex As Exception
            CentralLog.Log(CentralLog.eSeverity.High, CentralLog.eCategory.ExternalInterface, "Discovery crashed: " + ex.Message)
        End Try
        ' Whichever way the loop ends, the sockets are closed here.
        Try
            m_UDPSender.Close()
            m_UDPReciever.Close()
        Catch ex As Exception
            Thread.Sleep(2000)
        End Try
    End Sub

    Dim m_LastSend As DateTime

    Private Sub Discover()
        If m_LastSend.AddSeconds(2) < DateTime.Now Then
            Try
                m_UDPSender.Send(m_MyDiscoveryData.ToSendBytes, m_MyDiscoveryData.ToSendBytes.Length, m_BroadcastEndpoint)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Add to list if there is a new server
    ''' Send response if someone is looking for a server
    ''' </summary>
    ''' <param name="recievedBytes"></param>
    ''' <remarks></remarks>
    Private Sub HandleData(ByRef recievedBytes As Byte(), ByVal RemoteEndpoint As IPEndPoint)


        Dim recievedString As String = Encoding.ASCII.GetString(recievedBytes, 0, recievedBytes.Length)

        Dim recievedDiscoveryData As New DiscoveryData(recievedString, RemoteEndpoint.Address.ToString)
        CentralLog.Log(CentralLog.eSeverity.Low, CentralLog.eCategory.ExternalInterface, recievedDiscoveryData.IpAddress & " " & recievedDiscoveryData.ToString)

        If m_IsServer Then

        Else
            ' A broadcast also reaches the sender itself, so a non-server ignores packets from its
            ' own address.
            If Equals(RemoteEndpoint.Address, Net.IPAddress.Parse(clsMain.Base.NetworkTools.IPNumber)) Then
                Return
            End If
        End If

        SyncLock m_Lock
            ' Keep one entry per address: the older entry is removed and the latest answer is
            ' appended at the end.
            For i As Integer = 0 To m_Discoverd.Count - 1
                Dim DiscoveryData As DiscoveryData = m_Discoverd(i)
                If DiscoveryData.IpAddress = RemoteEndpoint.Address.ToString() Then
                    m_Discoverd.Remove(DiscoveryData)
                    Exit For
                End If
            Next i
            m_Discoverd.Add(recievedDiscoveryData)
        End SyncLock

        ' Reply only when this side is searching and the sender asked for a response. A non-zero
        ' And of the flags counts as True.
        If m_MyDiscoveryData.SelectedFeatures And (DiscoveryData.Features.MasterSearching Or DiscoveryData.Features.SlaveSearching) Then
            If recievedDiscoveryData.SelectedFeatures And DiscoveryData.Features.DiscoverResponse Then
                m_UDPSender.Send(m_MyDiscoveryData.ToSendBytes, m_MyDiscoveryData.ToSendBytes.Length, m_BroadcastEndpoint)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the serial number of the discovered device at the given address
    ''' </summary>
    ''' <param name="Endpoint">Then address of a server</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSNFromIP(ByVal Endpoint As EndPoint) As String
        ' CType throws InvalidCastException if the endpoint is not an IPEndPoint.
        Dim IPEndpoint As IPEndPoint = CType(Endpoint, IPEndPoint)

        SyncLock m_Lock
            For Each DiscoveryData As DiscoveryData In m_Discoverd
                If DiscoveryData.IpAddress = IPEndpoint.Address.ToString Then
                    Return DiscoveryData.SerialNumber
                End If
            Next
        End SyncLock

        'Not Yet Found. a Discovery response should have been recieved
        Return ""
    End Function

    ''' <summary>
    ''' Used when closing the application. Stop the local Kernel from being discovered on the network
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub stopRunning()
        ' The receive loop exits on its next check and then closes both sockets.
        m_running = False
    End Sub

    ''' <summary>
    ''' returns the IP of the ToolboxServer. This may be local IP
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetToolServerIP() As String
        If clsMain.Base.SystemSettings.ToolServerIP <> "" AndAlso clsMain.Base.SystemSettings.ToolServerIP <> "0.0.0.0" Then
            Return clsMain.Base.SystemSettings.ToolServerIP
        End If
        SyncLock m_Lock
            For Each DiscoveryData As DiscoveryData In m_Discoverd
                ' This returns the first match in list order. Refreshed entries move to the end,
                ' so this favours units that have not answered again since.
                If DiscoveryData.SelectedFeatures And DiscoveryData.Features.ToolServer Then
                    Return DiscoveryData.IpAddress
                End If
            Next
        End SyncLock

        'Not Yet Found. a Discovery response should have been recieved
        Return ""
    End Function

    Private WithEvents m_Timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' This runs on the UI thread, and the lock is shared with the receive thread.
    ''' </summary>
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        SyncLock m_Lock
            Try
                ' Walk backwards so that removing an entry does not skip the next one.
                For i As Integer = m_Discoverd.Count - 1 To 0 Step -1
                    Dim DiscoveryData As DiscoveryData = m_Discoverd(i)

                    ' An entry with EntryTime T is dropped on the first tick after T plus 60
                    ' seconds.
                    If DiscoveryData.EntryTime.AddMinutes(1) < DateTime.Now Then
                        m_Discoverd.Remove(DiscoveryData)
                    End If
                Next i

            Catch ex As Exception

            End Try
        End SyncLock

        'Send a 'Discovery request', so that the server can respond with a 'Discovery request'
        Discover()
    End Sub

    Public Sub ClearList()
        SyncLock m_Lock
            m_Discoverd.Clear()
        End SyncLock
    End Sub


End Class
