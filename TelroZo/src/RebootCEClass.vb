''' <summary>
''' Builds a HAL control code with CTL_CODE and passes it to the native KernelIoControl in
''' CoreDll.dll with no input or output buffer, returning that call's result unchanged. CTL_CODE
''' puts the device type from bit 16, the access from bit 14, the function from bit 2 and the method
''' in the low bits: device &amp;H101, function 15 and zeros give &amp;H0101003C.
''' </summary>
Public Class RebootCEClass

    Private Const FILE_DEVICE_HAL As Integer = &H101
    Private Const METHOD_BUFFERED As Integer = 0
    Private Const FILE_ANY_ACCESS As Integer = 0

    Private Declare Function KernelIoControl Lib "CoreDll.dll" ( _
      ByVal dwIoControlCode As Int32, _
      ByVal lpInBuf As IntPtr, _
      ByVal nInBufSize As Int32, _
      ByVal lpOutBuf As IntPtr, _
      ByVal nOutBufSize As Int32, _
      ByRef lpBytesReturned As Int32) As Int32

    Private Function CTL_CODE(ByVal DeviceType As Integer, _
                       ByVal Func As Integer, _
                       ByVal Method As Integer, _
                       ByVal Access As Integer) As Integer

        Return (DeviceType << 16) Or (Access << 14) Or (Func << 2) Or Method

    End Function

    Public Function ResetPocketPC() As Integer
        Dim nOutBytes As Integer = 0

        Dim IOCTL_HAL_REBOOT As Integer = _
          CTL_CODE(FILE_DEVICE_HAL, 15, METHOD_BUFFERED, FILE_ANY_ACCESS)

        Return KernelIoControl(IOCTL_HAL_REBOOT, IntPtr.Zero, 0, _
          IntPtr.Zero, 0, nOutBytes)
    End Function

End Class
