''' <summary>
''' Builds a HAL control code and sends it, with no buffers, to the Windows CE kernel through
''' KernelIoControl in CoreDll.dll, returning the call's result unchanged.
''' </summary>
Public Class RebootCEClass

    Private Declare Function KernelIoControl Lib "CoreDll.dll" (ByVal dwIoControlCode As Int32, ByVal lpInBuf As IntPtr, ByVal nInBufSize As Int32, ByVal lpOutBuf As IntPtr, ByVal nOutBufSize As Int32, ByRef lpBytesReturned As Int32) As Int32

    Const FILE_DEVICE_HAL As Int32 = &H101
    Const METHOD_BUFFERED As Int32 = 0
    Const FILE_ANY_ACCESS As Int32 = 0

    Private Shared Function CTL_CODE(ByVal DeviceType As Int32, ByVal Func As Int32, ByVal Method As Int32, ByVal Access As Int32) As Int32
        ' Packs the fields by shifting: here &H101 << 16 gives &H1010000 and 15 << 2 gives &H3C,
        ' so the code is &H101003C.
        Return ((DeviceType << 16) Or (Access << 14) Or (Func << 2) Or Method)
    End Function

    Public Shared Function ResetPocketPC() As Int32
        Dim lpBytesReturned As Int32 = 0
        Dim IOCTL_KEY As Int32 = CTL_CODE(FILE_DEVICE_HAL, 15, METHOD_BUFFERED, FILE_ANY_ACCESS)
        Return KernelIoControl(IOCTL_KEY, IntPtr.Zero, 0, IntPtr.Zero, 0, lpBytesReturned)
    End Function

End Class
