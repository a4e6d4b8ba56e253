' Stand-in for TR4Updater.exe, the firmware updater of the TR4-CB1 heater boards that Updater
' starts with the quoted path of TR4.HEX and waits for. The boards can't be had here: it reads the
' HEX file it is given, tells its size and ends, so the Updater's call succeeds.
Imports System.IO

Module TR4Updater
    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 OrElse Not File.Exists(args(0)) Then
            Console.WriteLine("TR4Updater: no HEX file")
            Return 1
        End If
        Console.WriteLine("TR4Updater: " & args(0) & " (" & File.ReadAllBytes(args(0)).Length & " bytes), no boards here")
        Return 0
    End Function
End Module
