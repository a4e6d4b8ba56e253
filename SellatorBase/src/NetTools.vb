' Reads and writes the TCP/IP settings of the ETHNETA1 adapter in the registry under
' HKEY_LOCAL_MACHINE, and looks up the host's first IPv4 address through DNS. Each registry method
' opens the key with CreateSubKey, which creates it if absent, and closes it before returning. A
' registry value may be a string array or a single string, so each read takes the first array
' element and falls back to the value's text. After writing, the setters start an external program
' (ndisconfig or ndcucfg.exe) and do not wait for it.
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Win32

Public Class NetTools
    Public Property BroadCastMessagesEnabled() As Boolean
        Get
            Return m_BroadCastMessagesEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_BroadCastMessagesEnabled = Value
        End Set
    End Property
    Private m_BroadCastMessagesEnabled As Boolean = True
    Private m_Sock As Socket
    Private m_IPEnd As New IPEndPoint(IPAddress.Broadcast, 9050)

    ''' <summary>
    ''' Returns the first IPv4 address DNS lists for this host, or "(None)" when only other families
    ''' such as IPv6 are listed.
    ''' </summary>
    Public ReadOnly Property IPNumber() As String
        Get
            Dim hostName As String
            Dim ipHostEntrys As IPHostEntry
            Dim ipAdress As IPAddress

            hostName = Dns.GetHostName
            ipHostEntrys = Dns.GetHostEntry(hostName)

            'Runde1 versuchen wir nach einer IP-Adresse zu fischen...
            Dim ipFound As String = "(None)"
            For Each ipAdress In ipHostEntrys.AddressList
                If ipAdress.AddressFamily = AddressFamily.InterNetwork Then
                    ipFound = ipAdress.ToString
                    Exit For
                End If
            Next

            Return ipFound
        End Get
    End Property
    Private m_AdapterName As String
    Private m_IPAdresse As String
    Private m_SubNetMask As String
    Private m_IsDHCP As Boolean
    Private m_DefaultGateway As String = "0.0.0.0"
    Public Sub GetLocalIPAddress(ByRef IP As String, ByRef SubNetMask As String, ByRef isDHCP As Boolean)

        Dim TCPIP As Microsoft.Win32.RegistryKey
        TCPIP = Registry.LocalMachine.CreateSubKey("Comm\\ETHNETA1\\Parms\\TcpIp")

        ' A missing EnableDHCP converts to 0 and reads as False; this flag is then replaced below
        ' by whichever address is found.
        isDHCP = (CInt(TCPIP.GetValue("EnableDHCP")) = 1)

        Dim adress As String = "0.0.0.0"

        Dim IPStrings = TCPIP.GetValue("IpAddress", "0.0.0.0")
        ' A multi-string value casts to String() and yields its first entry. Otherwise the cast
        ' throws and the value's text is used, and if that also fails the default stays.
        Try
            adress = CType(IPStrings, String())(0)
        Catch ex As Exception
            Try
                adress = IPStrings.ToString 'Kann grundsätzlich nur bei win7 pro vorkommen
            Catch ex2 As Exception

            End Try
        End Try

        Dim LocalDhcp = "0.0.0.0"
        Dim dhcpIPStrings = TCPIP.GetValue("DhcpIPAddress", "0.0.0.0")
        Try
            LocalDhcp = CType(dhcpIPStrings, String())(0)
        Catch ex As Exception
            Try
                LocalDhcp = dhcpIPStrings.ToString 'Kann grundsätzlich nur bei win7 pro vorkommen
            Catch ex2 As Exception

            End Try
        End Try
        If adress <> "0.0.0.0" Then
            isDHCP = False
            IP = adress
        Else
            If LocalDhcp <> "0.0.0.0" Then
                isDHCP = True
                IP = LocalDhcp
            Else
                isDHCP = False
                IP = "0.0.0.0"
            End If
        End If

        Dim smStrings = TCPIP.GetValue("Subnetmask", "255.255.255.0")
        Try
            SubNetMask = CType(smStrings, String())(0)
        Catch ex As Exception
            Try
                SubNetMask = smStrings.ToString 'Kann grundsätzlich nur bei win7 pro vorkommen
            Catch ex2 As Exception

            End Try
        End Try

        ' An empty mask, or one without four dotted parts such as "255.255.0", falls back to
        ' 255.255.255.0.
        If SubNetMask = "" Or SubNetMask.Split("."c).Count <> 4 Then
            SubNetMask = "255.255.255.0"
        End If

        TCPIP.Close()
    End Sub

    Public Sub SetLocalIPAddress(ByVal IP As String, ByVal Subnet As String, ByVal isDHCP As Boolean)
        Dim TCPIP As Microsoft.Win32.RegistryKey
        TCPIP = Registry.LocalMachine.CreateSubKey("Comm\\ETHNETA1\\Parms\\TcpIp")

        ' DHCP is stored as 1 or 0, while IP and subnet are stored as plain strings, which
        ' GetLocalIPAddress reads through its single-string fallback.
        TCPIP.SetValue("EnableDHCP", IIf(isDHCP, 1, 0))
        TCPIP.SetValue("IpAddress", IP)
        TCPIP.SetValue("Subnetmask", Subnet)

        TCPIP.Flush()
        TCPIP.Close()

        ' Starts ndisconfig with the adapter rebind arguments and releases the Process object at
        ' once without waiting for it to exit.
        Dim pr As New Process
        pr.StartInfo.Arguments = "adapter rebind ETHNETA1"
        pr.StartInfo.FileName = "ndisconfig"
        pr.Start()
        pr.Dispose()

    End Sub
    Public Function ReadDefaultGateway() As String
        Dim TCPIP As Microsoft.Win32.RegistryKey
        TCPIP = Registry.LocalMachine.CreateSubKey("Comm\\ETHNETA1\\Parms\\TcpIp")

        Dim str = "0.0.0.0"

        Dim gwStrings = TCPIP.GetValue("DefaultGateway", "0.0.0.0")
        Try
            str = CType(gwStrings, String())(0)
        Catch ex As Exception
            Try
                str = gwStrings.ToString 'Kann grundsätzlich nur bei win7 pro vorkommen
            Catch ex2 As Exception

            End Try
        End Try

        TCPIP.Close()
        Return str
    End Function
    Public Function ReadIsDHCP() As Boolean
        Dim TCPIP As Microsoft.Win32.RegistryKey
        TCPIP = Registry.LocalMachine.CreateSubKey("Comm\\ETHNETA1\\Parms\\TcpIp")

        ' True only when EnableDHCP is 1; a missing value converts to 0, so the result is False.
        Dim result As Boolean = (CInt(TCPIP.GetValue("EnableDHCP")) = 1)
        TCPIP.Close()
        Return result
    End Function

    Public Sub SetNewDefaultGateway(ByVal newDefaultGateway As String)
        Dim TCPIP As Microsoft.Win32.RegistryKey
        TCPIP = Registry.LocalMachine.CreateSubKey("Comm\\ETHNETA1\\Parms\\TcpIp")

        TCPIP.SetValue("DefaultGateway", newDefaultGateway)

        TCPIP.Flush()
        TCPIP.Close()

        ' Starts ndcucfg.exe with the argument -c "reg save"; Using only releases the handle and
        ' does not wait for the process.
        Using saveProcess As Process = System.Diagnostics.Process.Start("ndcucfg.exe", "-c ""reg save""")
        End Using
    End Sub
End Class
