' Shared state and helpers for the program: the SellatorBase instance, folder locations, platform
' and controller types, number/text conversion that always uses a dot, lookup of a storage folder
' under the root directory, and a hardware model check read from the registry once and cached.
' Apart from ClassCreationTime and the constants, the shared fields get no value here, so they
' hold default values until assigned.
Imports System.IO
Public Class clsMain
    Friend Const CONSTMaxNVSChannels As Integer = 32
    Friend Const CONSTFixOverTempValue As Integer = 30

    Public Shared Base As SellatorBase
    Friend Shared ClassCreationTime As Date = Now

    Friend Shared AppPath As DirectoryInfo
    Friend Shared ToolsPath As DirectoryInfo
    Friend Shared SystemPath As DirectoryInfo
    Friend Shared SystemBackupPath As DirectoryInfo
    Friend Shared FlagPath As DirectoryInfo
    Friend Shared HelpPath As DirectoryInfo
    Friend Shared DiagnosticPath As DirectoryInfo
    
    Public Shared MaxSensortTemp As Integer
    Public Shared NANDoubleArray() As Double
    Friend Shared PlattformType As SellatorBase.ePlattformType
    Friend Shared ControllerType As Device.eControllerType
    Friend Shared OEMInfo As iOEM
    
    ''' <summary>
    ''' Formats with the current culture and then turns any comma into a dot, e.g. 1.5 under a
    ''' German culture gives "1,5" and then "1.5".
    ''' </summary>
    Friend Shared Function DoubleToString(ByVal Value As Double) As String
        Dim result As String = Value.ToString()
        result = result.Replace(",", ".")
        Return result
    End Function
    ''' <summary>
    ''' Reverse of DoubleToString: the dot becomes the current culture's currency decimal separator
    ''' before CDbl parses with that culture, so "1.5" becomes "1,5" and then 1.5 under German
    ''' settings. Text CDbl cannot parse throws.
    ''' </summary>
    Friend Shared Function StringToDouble(ByVal Value As String) As Double
        Dim result As String = Value.ToString()
        result = Value.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
        Return CDbl(result)
    End Function

    Public Shared Function GetLogPath() As String
        If isUSBStickAvailable() Then
            Return GetUSBDirName()
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the full name of the first root-level folder whose name starts with "\HARD DISK",
    ''' ignoring case (e.g. "\Hard Disk2"), or an empty string if there is none. The length test
    ''' keeps Substring from throwing on short names.
    ''' </summary>
    Public Shared Function GetUSBDirName() As String
        Dim path As String = ""
        Dim result As String = ""
        Dim di As New DirectoryInfo("\")
        Dim diD As DirectoryInfo
        For Each diD In di.GetDirectories()
            If diD.FullName.Length >= 10 AndAlso diD.FullName.Substring(0, 10).ToUpper().Replace("/", "\") = "\HARD DISK" Then
                result = diD.FullName
                Exit For
            End If
        Next
        Return result
    End Function
    Friend Shared Function isUSBStickAvailable() As Boolean
        Return GetUSBDirName() <> ""
    End Function
    Private Shared isPicoMOD_Modell_AlreadyDetected As Boolean

    Private Shared isPicoMOD_A9 As Boolean
    ''' <summary>
    ''' The registry is probed only on the first call and the result is cached. If the key opens, it
    ''' is closed at once and isPicoMOD_A9 is False; otherwise isPicoMOD_A9 is True.
    ''' </summary>
    Friend Shared Function isPicoMOD_A9_installed() As Boolean
        If Not isPicoMOD_Modell_AlreadyDetected Then
            Dim rkOpenSubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(
            "drivers\builtin\Serial1", True)
            If rkOpenSubKey IsNot Nothing Then
                rkOpenSubKey.Close()
                isPicoMOD_A9 = False
            Else
                isPicoMOD_A9 = True
            End If
            isPicoMOD_Modell_AlreadyDetected = True
        End If
        Return isPicoMOD_A9
    End Function
End Class
