Imports System.Runtime.InteropServices
Imports System

#Region "Dio"

''' <summary>
''' Wraps the Windows CE file API from coredll.dll so that a device opened by name can be read and
''' written one byte at a time at a chosen offset. IOport opens the device and stores the handle in
''' hPort. WriteByte, ReadByte, SetPort and Close all use that shared handle, so IOport must succeed
''' before any of them. SetPort moves the file position that the next read or write uses.
''' </summary>
Class DIOBase
    '' <summary>
    '' Handle to the Port
    '' </summary><remarks>
    '' Methods for opening, reading, and writing
    '' require a handle. This handle
    '' is returned when the file opens successfully.
    '' </remarks>
    ''
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    ''' <summary>
    ''' OPEN_EXISTING makes CreateFileW fail instead of creating anything when the name does not
    ''' exist.
    ''' </summary>
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_BEGIN As Integer = 0

    ''' <summary>
    ''' Holds -1 until IOport runs, and the other methods pass it to the OS unchecked.
    ''' </summary>
    Protected hPort As IntPtr = INVALID_HANDLE_VALUE

#Region "Aufrufe aus der Unmanaged DLL"
    <DllImportAttribute("coredll.dll", EntryPoint:="CreateFileW", SetLastError:=True)> _
    Friend Shared Function CECreateFileW(ByVal lpFileName As String, ByVal dwDesiredAccess As UInt32, ByVal dwShareMode As UInt32, ByVal pSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInt32, ByVal dwFlagsAndAttributes As UInt32, ByVal hTemplatefile As IntPtr) As IntPtr
    End Function
    <DllImportAttribute("coredll.dll", EntryPoint:="CloseHandle", SetLastError:=True)> _
    Friend Shared Function CECloseHandle(ByVal hObject As IntPtr) As Int32
    End Function
    <DllImportAttribute("coredll.dll", EntryPoint:="WriteFile", SetLastError:=True)> _
    Friend Shared Function CEWriteFile(ByVal hObject As IntPtr, ByVal lpBuffer() As Byte, ByVal NumberOfBytesToWrite As UInt32, ByRef lpNumberOfBytesWritten As UInt32, ByVal lpOverLapped As IntPtr) As Int32
    End Function
    <DllImportAttribute("coredll.dll", EntryPoint:="ReadFile", SetLastError:=True)> _
    Friend Shared Function CEReadFile(ByVal hObject As IntPtr, ByVal lpBuffer() As Byte, ByVal NumberOfBytesToRead As UInt32, ByRef lpNumberOfBytesRead As UInt32, ByVal lpOverLapped As IntPtr) As Int32
    End Function
    <DllImportAttribute("coredll.dll", EntryPoint:="SetFilePointer", SetLastError:=True)> _
    Friend Shared Function CESetFilePointer(ByVal hObject As IntPtr, ByVal lDistanceToMove As Integer, ByVal ipDistanceToMoveHigh As IntPtr, ByVal dMovedMethod As UInt32) As UInt32
    End Function

#End Region

    Friend Sub New()
    End Sub

    '-------------------------------------------------------------
    ' These are the managed wrappers for opening and closing ports
    Public Function IOport(ByVal Filename As String) As Boolean

        Dim dwDesiredAccess As UInt32 = &HC0000000UI ' READ|WRITE
        ' with 0 creates exclusive access

        ' Returns a handle for the port
        hPort = CECreateFileW(Filename, dwDesiredAccess, 0, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' On failure hPort is left at -1, which overwrites any handle opened earlier.
        If hPort = New IntPtr(INVALID_HANDLE_VALUE) Then
            Return False
        Else
            Return True
        End If

    End Function

    ' Write to the Port
    Public Function WriteByte(ByVal Data As Byte)
        Dim NumberOfBytesToWrite As UInt32 = 1
        Dim NumberOfBytesWritten As UInt32 = 0


        ' The array has two elements (indices 0 and 1), but only Data in element 0 is sent,
        ' because the count is 1.
        Dim writeBuffer(1) As Byte
        writeBuffer(0) = Data

        Dim ret As Int32
        ret = CEWriteFile(hPort, writeBuffer, NumberOfBytesToWrite, NumberOfBytesWritten, IntPtr.Zero)
        ' Or evaluates both sides, so this fails when the call fails or when zero bytes were
        ' written.
        If ret = 0 Or NumberOfBytesWritten = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ' Read from the Port
    Public Function ReadByte(ByVal Data() As Byte)

        Dim NumberOfBytesToRead As UInt32 = 1
        Dim NumberOfBytesRead As UInt32 = 0

        Dim ret As Int32
        ' Data must have at least one element, and the byte read lands in Data(0).
        ret = CEReadFile(hPort, Data, NumberOfBytesToRead, NumberOfBytesRead, IntPtr.Zero)
        If ret = 0 Or NumberOfBytesRead = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Function SetPort(ByVal port As Integer) As Boolean
        ' The port number becomes an absolute offset from the start of the device. The high part
        ' is IntPtr.Zero, so only 32-bit offsets are used.
        Dim ret As UInt32 = CESetFilePointer(hPort, port, IntPtr.Zero, CUInt(FILE_BEGIN))
        ' &HFFFFFFFF is the failure value that SetFilePointer returns.
        If ret = &HFFFFFFFFUI Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Sub Close()
        ' The result is ignored and hPort is not reset, so it still holds the closed handle.
        CECloseHandle(hPort)
    End Sub
End Class
#End Region
