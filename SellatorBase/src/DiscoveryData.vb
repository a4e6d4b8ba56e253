''' <summary>
''' Holds one discovery record about a panel and converts it to and from a semicolon-separated ASCII
''' line: Identifier;Name;Version;ZoneCount;SelectedFeatures;SerialNumber;ToolName. ToSendBytes
''' builds that line for sending, first refreshing Version and reading the active tool name from the
''' shared clsMain.Base. The two-argument constructor parses a received line and stamps it with the
''' sender's address and the local arrival time. SelectedFeatures carries a combination of Features
''' bits as a decimal number.
''' </summary>
Public Class DiscoveryData
    Private m_Identifier As String
    Private m_Name As String = ("Velrafen 1")
    Private m_Version As String = ("1.2.3.4")
    Private m_ZoneCount As Integer = 0
    ''' <summary>
    ''' Starts as 1 + 2 + 4 = 7, meaning SellatorGerät, Master and Slave are set. Test a flag with
    ''' (SelectedFeatures And Features.Master) &lt;&gt; 0.
    ''' </summary>
    Private m_SelectedFeatures As ULong = Features.SellatorGerät + Features.Master + Features.Slave
    <FlagsAttribute()>
    Public Enum Features As Integer
        SellatorGerät = 1
        Master = 2
        Slave = 4
        ToolServer = 8
        MasterSearching = 16
        SlaveSearching = 32
        OPCUA_Capable = 64
        OPCUA_Active = 128
        VarioMasterSearching = 256
        VarioSlaveSearching = 512
        ' The sender asks every searching panel to answer at once.
        DiscoverResponse = 1024
    End Enum
    ''' <summary>
    ''' As a side effect, Version is overwritten with clsMain.Base.VersionString, and the tool field
    ''' is left empty when no tool is active or the lookup throws. ASCII encoding turns non-ASCII
    ''' characters such as "ä" into "?", and a ';' inside any field shifts every later field for the
    ''' receiver.
    ''' </summary>
    Public Function ToSendBytes() As Byte()
        Dim ToolNAme As String = ""
        If clsMain.Base.Tools IsNot Nothing Then
            Try
                Dim currentTool As Tool = clsMain.Base.Tools.ActiveTool
                If currentTool IsNot Nothing Then
                    ToolNAme = clsMain.Base.Tools.ActiveTool.Name
                End If
                Version = clsMain.Base.VersionString
            Catch ex As Exception

            End Try
        End If
        Return System.Text.Encoding.ASCII.GetBytes(m_Identifier & ";" & m_Name & ";" & m_Version & ";" & CStr(m_ZoneCount) & ";" & CStr(m_SelectedFeatures) & ";" & SerialNumber & ";" & ToolNAme)
    End Function
    ''' <summary>
    ''' Fields are assigned in order until one fails. A line with fewer than seven parts or a
    ''' non-numeric count keeps the parts parsed so far and defaults for the rest, with ZoneCount
    ''' forced to 0. For example, a six-part line keeps its serial number but reads as zero zones.
    ''' </summary>
    Public Sub New(ByVal inputString As String, ByVal IPAddress As String)
        Try
            m_IPAddress = IPAddress
            m_EntryTime = Date.Now
            Dim parts As String() = inputString.Split(";"c)
            m_Identifier = parts(0)
            m_Name = parts(1)
            m_Version = parts(2)
            m_ZoneCount = Convert.ToInt32(parts(3))
            m_SelectedFeatures = CULng(parts(4))
            m_SerialNumber = parts(5)
            m_ToolName = parts(6)
        Catch ex As Exception
            m_ZoneCount = 0
        End Try
    End Sub
    Public Sub New()
    End Sub

    Private m_IPAddress As String
    Private m_EntryTime As Date
    Private m_SerialNumber As String = ""
    Private m_ToolName As String = ""

    Public Overrides Function ToString() As String
        ' Includes IpAddress and EntryTime, which ToSendBytes does not transmit, and omits
        ' SerialNumber and ToolName.
        Return String.Format("Identifier: {0}, Name: {1}, Version: {2}, ZoneCount: {3}, SelectedFeatures: {4}, IpAddress: {5}, EntryTime: {6}", m_Identifier, m_Name, m_Version, m_ZoneCount, m_SelectedFeatures, m_IPAddress, m_EntryTime)
    End Function

    Public Property Identifier As String
        Get
            Return m_Identifier
        End Get
        Set(value As String)
            m_Identifier = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return m_Version
        End Get
        Set(value As String)
            m_Version = value
        End Set
    End Property

    Public Property ZoneCount As Integer
        Get
            Return m_ZoneCount
        End Get
        Set(value As Integer)
            m_ZoneCount = value
        End Set
    End Property
    Public Property SelectedFeatures As ULong
        Get
            Return m_SelectedFeatures
        End Get
        Set(value As ULong)
            m_SelectedFeatures = value
        End Set
    End Property
    Public Property IpAddress As String
        Get
            Return m_IPAddress
        End Get
        Set(value As String)
            m_IPAddress = value
        End Set
    End Property
    Public Property EntryTime As Date
        Get
            Return m_EntryTime
        End Get
        Set(value As Date)
            m_EntryTime = value
        End Set
    End Property

    Public Property SerialNumber As String
        Get
            Return m_SerialNumber
        End Get
        Set(value As String)
            m_SerialNumber = value
        End Set
    End Property
    Public Property ToolName As String
        Get
            Return m_ToolName
        End Get
        Set(value As String)
            m_ToolName = value
        End Set
    End Property
End Class
