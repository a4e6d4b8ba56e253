''' <summary>The plain brand: the names the programs use and a blank splash image.</summary>
Public Class OEM
    Implements iOEM

    ''' <summary>
    ''' Each property returns the same fixed text on every read, so this brand's names cannot change
    ''' while the program runs.
    ''' </summary>
    Public ReadOnly Property DefaultToolName As String Implements iOEM.DefaultToolName
        Get
            Return "Default"
        End Get
    End Property

    Public ReadOnly Property ApplicationName As String Implements iOEM.ApplicationName
        Get
            Return "TelroZo"
        End Get
    End Property

    Public ReadOnly Property UpdateDirectoryName As String Implements iOEM.UpdateDirectoryName
        Get
            Return "Update"
        End Get
    End Property

    Public ReadOnly Property UpdateFileName As String Implements iOEM.UpdateFileName
        Get
            Return "Update.zip"
        End Get
    End Property

    Public ReadOnly Property SplashScreenLOGO As Image Implements iOEM.SplashScreenLOGO
        Get
            ' A new blank 320 x 240 bitmap is created on every read, so each caller gets its own
            ' image to dispose.
            Return New Bitmap(320, 240)
        End Get
    End Property
End Class
