''' <summary>
''' Gives the device layer access to a NetworkPairing started in master mode. Init must run first,
''' because every other member uses the pairing object it creates. Inputs are read from the local
''' DIO, while outputs go through SendOutputContact so a connected slave mirrors them. A
''' Disconnected status sets clsMain.PairingDisconnect.
''' </summary>
Friend Class TR4CB1Driver
    ''' <summary>
    ''' Declared WithEvents so the StatusChange handler below runs, on whichever thread raises the
    ''' event.
    ''' </summary>
    Dim WithEvents m_NetworkPairing As NetworkPairing
    Private m_LastDIState(4) As Boolean

    ' Must be declared Public
    Public ReadOnly Property CanBus() As NetworkPairing
        Get
            Return m_NetworkPairing
        End Get
    End Property

    Public Function Init(ByVal ZoneCount As Integer) As Boolean
        m_NetworkPairing = New NetworkPairing(ZoneCount)
        m_NetworkPairing.StartMaster()
        Return True
    End Function


    ''' <summary>
    ''' Tracks rising edges per contact, with m_LastDIState indexed by the enum value, so contacts
    ''' must map to 0 through 4. With CheckOnlyChanges, a contact going high returns True once, then
    ''' False until it has gone low and high again. An unlisted contact reads as False.
    ''' </summary>
    Public Function CheckInputContact(ByVal Contact As Device.eInputContact, Optional ByVal CheckOnlyChanges As Boolean = False) As Boolean
        Dim CurState As Boolean
        Dim ret As Boolean
        Dim LastState As Boolean

        Select Case Contact

            Case Device.eInputContact.ExternalBoost
                CurState = GetInputState(1, &H40)
            Case Device.eInputContact.ExternalReduction
                CurState = GetInputState(2, &H8)
            Case Device.eInputContact.ExternalPowerOff
                CurState = GetInputState(2, &H4)
            Case Device.eInputContact.ExternalReserve
                CurState = GetInputState(2, &H10)
            Case Device.eInputContact.ExternalTR4
                CurState = GetInputState(2, &H20)
        End Select

        'Lastzustand ermitteln
        LastState = m_LastDIState(Contact)

        If LastState = False Then
            'Neu geklickt
            If CurState Then
                m_LastDIState(Contact) = True
                ret = True
            Else
                ret = False
            End If
        Else
            'Neuer Zustand LOW
            If CurState = False Then
                m_LastDIState(Contact) = False
                ret = False
            Else
                ret = False
            End If
        End If

        If CheckOnlyChanges = True Then
            Return ret
        Else
            'Return Current state
            Return CurState
        End If
    End Function

    ''' <summary>
    ''' Selects the port, reads its first byte and tests the given bit mask.
    ''' </summary>
    Private Function GetInputState(ByVal Port As Integer, ByVal BitVal As Integer) As Boolean
        Dim Data(1) As Byte
        With m_NetworkPairing.Dio
            .SetPort(Port)
            .ReadByte(Data)

            If CBool(Data(0) And BitVal) Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ' sets the output of the digital output contact
    Public Sub SetOutputContact(ByVal Port As Integer, ByVal BitVal As Integer, ByVal ResetBitVal As Integer, ByVal State As Boolean)
        m_NetworkPairing.SendOutputContact(Port, BitVal, ResetBitVal, State)
    End Sub

    ''' <summary>
    ''' Only Disconnected sets the flag, and this class never clears it; other statuses are ignored.
    ''' </summary>
    Private Sub m_NetworkPairing_StatusChange(ByVal status As NetworkPairing.NetworkPairingStatus, ByVal RemoteZoneCount As Integer) Handles m_NetworkPairing.StatusChange
        If status = NetworkPairing.NetworkPairingStatus.Disconnected Then
            clsMain.PairingDisconnect = True
        End If
    End Sub
End Class
