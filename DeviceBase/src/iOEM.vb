''' <summary>
''' What a brand (OEM) build tells the programs: its names and its splash image. SellatorBase and the
''' launcher load the class Sellator.OEM from OEM.DLL in the program folder and use it through this.
''' </summary>
Public Interface iOEM
    ReadOnly Property DefaultToolName As String
    ReadOnly Property ApplicationName As String
    ReadOnly Property UpdateDirectoryName As String
    ReadOnly Property UpdateFileName As String
    ReadOnly Property SplashScreenLOGO As Image
End Interface
