''' <summary>
''' Names three watchdog process numbers, counting up from 1.
''' </summary>
Public Enum enumWatchDogProcessNo
    WD1 = 1
    WD2
    WD3
End Enum
