' Holds the protocol entries built in the constructor and splits them into two groups: serial (any
' interface other than TCP) and Ethernet (TCP). The count and lookup methods give 1-based
' positions within each group, in list order, so the order of the Add calls fixes every index. The
' licence check looks for a per-protocol file in the folder of the running assembly.
Imports System.IO
Imports System.Reflection

Public Class Protocols
    Inherits List(Of IProtocol)

    Public Enum eInterfaceTyp
        itTTY
        itRS232
        itRS485
        itTCP
    End Enum
    ''' <summary>Indexes of the serial protocols in frmSystem's list that ask for more settings.</summary>
    Public Enum eProtocols
        Koax = 2
        ModbusRTU = 3
    End Enum

    Public Enum eProtocolTyp
        ptNone
        ptEltotech
        ptARBURG
        ptFANUC
        ptSellatorModbus
        ptEngel
        ptOPCUA
        ptRFIDDumy
    End Enum


    Public Sub New(Optional VarioKernel As Object = Nothing)
        Dim Prot As IProtocol = Nothing

        ' Add order matters. Serial positions are EloTech RS232 = 1, EloTech RS485 = 2, ARBURG =
        ' 3, FANUC RS485 = 4 and RFID = 5. Ethernet positions are FANUC = 1, Modbus = 2, EloTech =
        ' 3, Engel = 4 and OPC UA = 5.
        Prot = New ProtocolEloTech(eProtocolTyp.ptEltotech, eInterfaceTyp.itRS232, "9600,7,E,1;9600,8,N,1;19200,7,E,1;19200,8,N,1;4800,7,E,1;4800,8,N,1;38400,7,E,1;38400,8,N,1;9600,8,E,1;19200,8,E,1;4800,8,E,1;38400,8,E,1", "9600,7,E,1")
        Add(Prot)
        Prot = New ProtocolEloTech(eProtocolTyp.ptEltotech, eInterfaceTyp.itRS485, "9600,7,E,1;9600,8,N,1;19200,7,E,1;19200,8,N,1;4800,7,E,1;4800,8,N,1;38400,7,E,1;38400,8,N,1;9600,8,E,1;19200,8,E,1;4800,8,E,1;38400,8,E,1", "9600,7,E,1")
        Add(Prot)
        Prot = New ProtocolARBURG(eProtocolTyp.ptARBURG, eInterfaceTyp.itTTY, "4800,8,E,1,A1;4800,8,E,1,A2", "4800,8,E,1,A1")
        Add(Prot)
        Prot = New ProtocolFanuc(eProtocolTyp.ptFANUC, eInterfaceTyp.itRS485, "9600,7,E,1;9600,8,N,1;19200,7,E,1;19200,8,N,1;38400,7,E,1;38400,8,N,1", "9600,8,N,1")
        Add(Prot)

        ' RS485 puts this entry in the serial group, even though both option strings are empty.
        Prot = New ProtocolRFID_Dumy(eProtocolTyp.ptRFIDDumy, eInterfaceTyp.itRS485, "", "")
        Add(Prot)

        Prot = New ProtocolFanuc(eProtocolTyp.ptFANUC, eInterfaceTyp.itTCP, "4001;4002;4003;5001;5002;5003", "4001")
        Add(Prot)


        Prot = New ProtocolModbus(eProtocolTyp.ptSellatorModbus, eInterfaceTyp.itTCP, "FTP-Settings", "FTP-Settings")
        Add(Prot)
        Prot = New ProtocolEloTech(eProtocolTyp.ptEltotech, eInterfaceTyp.itTCP, "Moxa-Settings", "Moxa-Settings")
        Add(Prot)

        Prot = New ProtocolEngelTCP(eProtocolTyp.ptEngel, eInterfaceTyp.itTCP, "Moxa-Settings", "Moxa-Settings")
        Add(Prot)

        Prot = New ProtocolSerielOPCUAModbus(eProtocolTyp.ptOPCUA, eInterfaceTyp.itTCP, "ARBURG;EUROMAP 82.2;ENGEL;FANUC;KISTLER;DEMAG;HAITIAN;BATTENFELD", "EUROMAP 82.2")
        Add(Prot)
    End Sub

    Public Function CountSerial() As Integer
        ' TTY, RS232 and RS485 all count as serial, so the list as built gives 5.
        Return (From x As IProtocol In Me Where x.InterfaceTyp <> eInterfaceTyp.itTCP).Count()
    End Function

    Public Function CountEthernet() As Integer
        Return (From x As IProtocol In Me Where x.InterfaceTyp = eInterfaceTyp.itTCP).Count()
    End Function

    Public Function isProtocolLicenced(Typ As eProtocolTyp) As Boolean
        Dim FileName As String
        Dim Path As String
        Try
            ' Uses the enum's numeric value, so ptFANUC (3) looks for "Protocol3.LIC".
            FileName = "Protocol" + CInt(Typ).ToString() + ".LIC"
            Path = Assembly.GetExecutingAssembly().GetName().CodeBase

            If Path.StartsWith("file:///") Then
                Path = Path.Substring("file:///".Length)
            End If

            Return System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Path), FileName))
        Catch ex As Exception
            ' Any failure while building or checking the path counts as unlicensed.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Idx is 1-based, so 3 returns the ARBURG entry. An Idx of 0, a negative value or one past the
    ''' serial count returns Nothing. The loop always walks the whole list.
    ''' </summary>
    Public Function GetSerialProtocolByIndex(Idx As Integer) As IProtocol
        Dim Count As Integer
        GetSerialProtocolByIndex = Nothing

        Count = 0
        For Each Prot As IProtocol In Me
            If Prot.InterfaceTyp <> eInterfaceTyp.itTCP Then
                Count += 1
                If Count = Idx Then
                    GetSerialProtocolByIndex = Prot
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Same rules as the serial lookup, applied to TCP entries only; Idx 1 returns the FANUC TCP
    ''' entry.
    ''' </summary>
    Public Function GetEthernetProtocolByIndex(Idx As Integer) As IProtocol
        Dim Count As Integer
        GetEthernetProtocolByIndex = Nothing

        Count = 0
        For Each Prot As IProtocol In Me
            If Prot.InterfaceTyp = eInterfaceTyp.itTCP Then
                Count += 1
                If Count = Idx Then
                    GetEthernetProtocolByIndex = Prot
                End If
            End If
        Next
    End Function
End Class
