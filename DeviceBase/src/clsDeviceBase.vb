''' <summary>
''' The device's watchdog over the GUI: the GUI's one-second beat tells it the GUI is alive.
''' </summary>
Public Class clsDeviceBase
    Public Shared LastWatchDogSystemBeat As Date

    Public Shared Sub WatchDogSystemBeat()
        LastWatchDogSystemBeat = Now
    End Sub
End Class
