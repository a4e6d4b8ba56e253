''' <summary>
''' One Modbus TCP request as ModbusServer and OPCOverSerial read it from the frame; the handlers of
''' ServeCommand fill Data or ExceptionCode, and the server writes the reply from it.
''' </summary>
Public Class ModbusCommand
    Public Enum FunctionCodes As Byte
        ReadHoldingRegister = 3
        ReadInputRegister = 4
        WriteSingleRegister = 6
        WriteMultipleRegisters = 16
    End Enum

    Public Const FUNC_READ_MULTIPLE_REGISTERS As Byte = FunctionCodes.ReadHoldingRegister
    Public Const FUNC_READ_SINGLE_REGISTER As Byte = FunctionCodes.ReadInputRegister
    Public Const FUNC_WRITE_SINGLE_REGISTER As Byte = FunctionCodes.WriteSingleRegister
    Public Const FUNC_WRITE_MULTIPLE_REGISTERS As Byte = FunctionCodes.WriteMultipleRegisters

    Public TransId As UShort
    Public Unit As Byte
    Public FunctionCode As Byte
    Public Offset As UShort
    Public Count As UShort
    Public Data() As UShort
    Public ExceptionCode As Byte

    Public Sub New(ByVal FunctionCode As Byte)
        Me.FunctionCode = FunctionCode
    End Sub
End Class
