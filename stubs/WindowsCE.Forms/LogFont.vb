' Stand-in for Microsoft.WindowsCE.Forms.LogFont, the Windows CE font description that TelroZo hands to
' Font.FromLogFont for rotated text: the fields in the Win32 LOGFONT order, with the enums TelroZo uses.
Imports System.Runtime.InteropServices

Namespace Microsoft.WindowsCE.Forms

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Class LogFont
        Public Height As Integer
        Public Width As Integer
        Public Escapement As Integer
        Public Orientation As Integer
        Public Weight As Integer
        Public Italic As Byte
        Public Underline As Byte
        Public StrikeOut As Byte
        Public CharSet As LogFontCharSet
        Public OutPrecision As LogFontPrecision
        Public ClipPrecision As LogFontClipPrecision
        Public Quality As LogFontQuality
        Public PitchAndFamily As LogFontPitchAndFamily
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
        Public FaceName As String
    End Class

    Public Enum LogFontCharSet As Byte
        [Default] = 1
    End Enum

    Public Enum LogFontPrecision As Byte
        [Default] = 0
    End Enum

    Public Enum LogFontClipPrecision As Byte
        [Default] = 0
    End Enum

    Public Enum LogFontQuality As Byte
        ClearType = 5
    End Enum

    Public Enum LogFontPitchAndFamily As Byte
        [Default] = 0
    End Enum

End Namespace
