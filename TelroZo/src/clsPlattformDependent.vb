''' <summary>
''' Bundles the Windows CE specific pieces the program relies on: a platform-type constant, a shared
''' hardware driver, an OS-version flag, and helpers for fonts, rotated text placement and reboot.
''' InitHardware must run before Hardware is used, because it is what creates the shared driver from
''' the slave IP in the system settings.
''' </summary>
Public Class clsPlattformDependent


    Public Const CONSTPlattFormTyp As SellatorBase.ePlattformType = SellatorBase.ePlattformType.WindowsCE
    Public Shared Hardware As DRV_TR4_CB1

    ''' <summary>
    ''' True only on Windows CE with an OS major version below 7; it is evaluated once, when the
    ''' class is first used.
    ''' </summary>
    Public Shared IsPicomod7A As Boolean = (System.Environment.OSVersion.Version.Major < 7 And System.Environment.OSVersion.Platform = PlatformID.WinCE)

    Public Shared Function CreateRotatedFont(ByVal fontname As String, ByVal height As Integer, ByVal g As System.Drawing.Graphics) As System.Drawing.Font
        Dim lf As New Microsoft.WindowsCE.Forms.LogFont()
        With lf
            ' A negative LogFont height asks for character height rather than cell height, so 20
            ' becomes -20.
            .Height = -1 * height
            .FaceName = fontname
            ' Escapement is in tenths of a degree, so 900 means 90 degrees; Orientation copies it
            ' so the glyphs turn with the baseline.
            .Escapement = 900
            .Orientation = lf.Escapement
            .CharSet = Microsoft.WindowsCE.Forms.LogFontCharSet.Default
            .OutPrecision = Microsoft.WindowsCE.Forms.LogFontPrecision.Default
            .ClipPrecision = Microsoft.WindowsCE.Forms.LogFontClipPrecision.Default
            .Quality = Microsoft.WindowsCE.Forms.LogFontQuality.ClearType
            .PitchAndFamily = Microsoft.WindowsCE.Forms.LogFontPitchAndFamily.Default
        End With
        Return New System.Drawing.Font(fontname, height, GraphicsUnit.Pixel)
    End Function
    Public Shared Sub PrintRotate(ByVal s As String, ByVal Angle As Single, ByVal Gr As System.Drawing.Graphics, ByVal Ft As System.Drawing.Font, ByVal Br As System.Drawing.Brush, ByVal X As Single, ByVal Y As Single)
        Dim NewX, NewY As Single
        NewX = X : NewY = Y

        ' Shifts the start point by the measured text size for each quarter turn; at 180 both
        ' width and height are added. Any other angle leaves X and Y unchanged.
        Select Case Angle
            Case 90
                NewX += Gr.MeasureString(s, Ft).Height
            Case 180
                NewX += Gr.MeasureString(s, Ft).Width
                NewY += Gr.MeasureString(s, Ft).Height
            Case 270
                NewY += Gr.MeasureString(s, Ft).Width

        End Select

    End Sub

    Public Shared Function InitHardware(ByVal ZoneCount As Integer) As Boolean
        Hardware = New DRV_TR4_CB1(clsMain.Base.SystemSettings.SlaveIp)

        ' Hardware keeps referring to the new driver even when Init returns False.
        If Hardware.Init(ZoneCount, 0, 0, 0) = False Then Return False
        Return True
    End Function
    Public Shared Sub ShutdownWindows()
        Call New RebootCEClass().ResetPocketPC()
    End Sub

End Class
