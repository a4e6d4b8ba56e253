''' <summary>
''' Holds one controller value and converts it to and from 8-byte CAN frames. A constructor fixes
''' the zone and the lookup key. DefineCANBusIdentifier must then supply the object index, command
''' bytes, width and scale factor before GetReadCmd or GetWriteCmd builds a frame. A request is
''' marked by SendReadRequest or SendWriteRequest, moved to rsTransmitted through the
''' ValueRequestState setter, and closed by ConfirmRead or ConfirmWrite; reading Value or a version
''' afterwards returns the state to rsReady by default. The ValueRequestState getter requeues a
''' request left in rsTransmitted for more than ten seconds.
''' </summary>
Public Class CANBusValue

    Dim m_ValueTyp As eValueType
    Dim m_ZoneIdx As Integer
    Dim m_ZoneNo As Integer
    ''' <summary>
    ''' One-based zone number within its own controller, sent as the sub-index in byte 3 of most
    ''' frames.
    ''' </summary>
    Dim m_ZoneNoOnCtrl As Integer

    Dim m_WriteCommandSpecifier As Byte
    Dim m_ReadCommandSpecifier As Byte



    Dim m_CobID As Integer
    Dim m_IdentHigh As Byte
    Dim m_IdentLow As Byte


    Dim m_Is16BitValue As Boolean = False
    ''' <summary>
    ''' Scale between the stored value and the bus integer: writes multiply by it and reads divide
    ''' by it, so with 10 a value of 25.5 goes out as 255. It defaults to 1 in both constructors.
    ''' </summary>
    Dim m_Factor As Integer

    Dim m_ValueRequestState As eValueRequestState
    Dim m_IgnoreWriteTOCANBus As Boolean = False

    Private m_Value As Double
    Dim m_ValueKey As String

    Dim m_VersionString As String = "N/A"


    Dim m_LastCanBusTransmit As Date
    ''' <summary>
    ''' Remembers whether the last request was a read or a write, so that a timed-out request can be
    ''' requeued as the same kind.
    ''' </summary>
    Dim m_LastCANBusCommand As eLastCANBUSCommand = eLastCANBUSCommand.lcNone


    Friend Sub New(ByVal Typ As eValueType, ByVal ZoneNo As Integer)
        m_ValueTyp = Typ
        m_Factor = 1
        m_ZoneIdx = ZoneNo - 1
        m_ZoneNo = ZoneNo
        ' Folds the global zone number onto the controller's zone range: with CtrlZoneCount 4,
        ' zone 6 gives index 5, and 5 Mod 4 = 1, so it is zone 2 on its controller. CtrlZoneCount
        ' must be set and nonzero first, because Integer Mod by zero throws.
        m_ZoneNoOnCtrl = (m_ZoneIdx Mod clsMain.CtrlZoneCount) + 1
        ' Public values are keyed by the enum's number, so vtCurrent gets "PUBLIC4";
        ' CANBusValues.GetPublicValue builds the same text for its lookup.
        m_ValueKey = "PUBLIC" & CType(Typ, Integer).ToString

    End Sub

    Friend Sub New(ByVal ValueKey As String, ByVal ZoneNo As Integer)
        m_ValueTyp = -1
        m_Factor = 1
        m_ZoneIdx = ZoneNo - 1
        m_ZoneNo = ZoneNo
        m_ZoneNoOnCtrl = (m_ZoneIdx Mod clsMain.CtrlZoneCount) + 1
        m_ValueKey = ValueKey.ToUpper
    End Sub

    Friend Sub DefineCANBusIdentifier(ByVal CobID As Integer, ByVal WriteCommand As Byte, ByVal ReadCommand As Byte, ByVal is16BitValue As Boolean, ByVal Factor As Integer)
        m_WriteCommandSpecifier = WriteCommand
        m_ReadCommandSpecifier = ReadCommand
        m_CobID = CobID
        ' The index is split low byte first, and anything above bit 15 is dropped: &H2006 gives
        ' low &H06 and high &H20. The division is exact because the low byte is masked off before
        ' dividing.
        m_IdentLow = CobID And &HFF
        m_IdentHigh = ((CobID And &HFF00) / 256)
        m_Is16BitValue = is16BitValue
        m_Factor = Factor
    End Sub


    Public Property IgnoreWriteTOCANBus As Boolean
        Get
            Return m_IgnoreWriteTOCANBus
        End Get

        Set(ByVal value As Boolean)
            m_IgnoreWriteTOCANBus = value
        End Set
    End Property

    Public ReadOnly Property isPublicValue As Boolean
        Get
            Return Not m_ValueTyp = -1
        End Get
    End Property

    Public ReadOnly Property ValueKey As String
        Get
            Return m_ValueKey
        End Get

    End Property

    Public ReadOnly Property CobID As Integer
        Get
            Return m_CobID
        End Get

    End Property

    Public ReadOnly Property ValueTyp As eValueType
        Get
            Return m_ValueTyp
        End Get
    End Property

    ''' <summary>
    ''' Reading the value by default ends the request cycle by setting the state to rsReady; pass
    ''' False to read it without changing the state.
    ''' </summary>
    Public Function Value(Optional ByVal ResetRequestState As Boolean = True) As Double
        If ResetRequestState Then
            m_ValueRequestState = eValueRequestState.rsReady
        End If
        Return m_Value

    End Function
    Public Function VersionsString(Optional ByVal ResetRequestState As Boolean = True) As String
        If ResetRequestState Then
            m_ValueRequestState = eValueRequestState.rsReady
        End If
        Return m_VersionString.Trim
    End Function

    ''' <summary>
    ''' Turns the stored version text into a number, with a layout chosen by clsMain.ControllerTyp
    ''' and the value type, and returns it as text; R2200 and unknown controllers give "0". Mid is
    ''' one-based, so Mid(s, 5) keeps the fifth character onward. Only the TRM and TR16 hardware
    ''' branches catch a failed conversion; in the other parsing branches, text that doesn't parse,
    ''' such as the initial "N/A", throws.
    ''' </summary>
    Public Function VersionsNo(Optional ByVal ResetRequestState As Boolean = True) As String
        If ResetRequestState Then
            m_ValueRequestState = eValueRequestState.rsReady
        End If

        Dim Ret As String

        Select Case clsMain.ControllerTyp
            Case Device.eControllerType.Typ_TR4
                Select Case m_ValueTyp
                    Case eValueType.vtBootLoaderVersion
                        Return CType(Mid(VersionsString(False), 5), Integer)

                    Case eValueType.vtSoftwareVersion
                        If VersionsString(False).Substring(0, 1) = "ß" Then
                            Return Convert.ToInt16(Mid(VersionsString(False), 3), 16)
                        End If
                        Return Convert.ToInt16(Mid(VersionsString(False), 2), 16)

                    Case eValueType.vtHardwareVersion
                        Return CType(Mid(VersionsString(False), 2), Integer)

                    Case Else
                        Return 0
                End Select

            Case Device.eControllerType.Typ_TRM
                Dim VersionsString = Me.VersionsString(False)
                If Left(VersionsString, 1) = "ß" Or Left(VersionsString, 1) = "R" Or Left(VersionsString, 1) = "B" Then
                    VersionsString = Me.VersionsString(False).Substring(1)
                End If
                Select Case m_ValueTyp
                    Case eValueType.vtBootLoaderVersion
                        Return CType(Mid(VersionsString, 5), Integer)

                    Case eValueType.vtSoftwareVersion
                        ' Text containing "MM1" is parsed as hexadecimal from the fourth
                        ' character; other text is parsed as decimal.
                        If VersionsString.Contains("MM1") Then
                            Return Convert.ToInt32(Mid(VersionsString, 4), 16)
                        Else
                            Return CType(Mid(VersionsString, 4), Integer)
                        End If

                    Case eValueType.vtHardwareVersion
                        Try
                            Ret = CType(Mid(VersionsString, 2), Integer)

                        Catch ex As Exception
                            Ret = "0"
                        End Try

                    Case Else
                        Return 0
                End Select
            Case Device.eControllerType.Typ_TR16
                Dim VersionsString = Me.VersionsString(False)
                If Left(VersionsString, 1) = "ß" Or Left(VersionsString, 1) = "R" Or Left(VersionsString, 1) = "B" Then
                    VersionsString = Me.VersionsString(False).Substring(1)
                End If
                Select Case m_ValueTyp
                    Case eValueType.vtBootLoaderVersion
                        Return CType(Mid(VersionsString, 6), Integer)

                    Case eValueType.vtSoftwareVersion
                        Return CType(Mid(VersionsString, 5), Integer)

                    Case eValueType.vtHardwareVersion
                        Try
                            Ret = CType(Mid(VersionsString, 2), Integer)

                        Catch ex As Exception
                            Ret = "0"
                        End Try

                    Case Else
                        Return 0
                End Select

            Case Device.eControllerType.Typ_R2200
                Return 0
            Case Else
                Return 0
        End Select
        ' Reached only from the TRM and TR16 hardware branches, which set Ret instead of
        ' returning.
        Return Ret

    End Function

    Public Function GetReadCmd() As Byte()
        Dim RequestArr(7) As Byte

        RequestArr(0) = m_ReadCommandSpecifier
        RequestArr(1) = m_IdentLow
        RequestArr(2) = m_IdentHigh

        ' The three versions share one object and differ only by sub-index. Every other value is
        ' addressed by its zone on the controller, so zone 6 with four zones per controller sends
        ' 2.
        Select Case m_ValueTyp
            Case eValueType.vtHardwareVersion
                RequestArr(3) = 1
            Case eValueType.vtSoftwareVersion
                RequestArr(3) = 0
            Case eValueType.vtBootLoaderVersion
                RequestArr(3) = 3
            Case Else
                RequestArr(3) = CType(m_ZoneNoOnCtrl, Byte)
        End Select


        RequestArr(4) = 0
        RequestArr(5) = 0
        RequestArr(6) = 0
        RequestArr(7) = 0
        m_LastCanBusTransmit = Now()
        Return RequestArr
    End Function

    Public Function GetWriteCmd() As Byte()
        Dim RequestArr(7) As Byte

        RequestArr(0) = m_WriteCommandSpecifier
        RequestArr(1) = m_IdentLow
        RequestArr(2) = m_IdentHigh

        Select Case m_ValueTyp
            Case eValueType.vtSaveParameter, eValueType.vtFrequency, eValueType.vtPhase1Zones, eValueType.vtPhase2Zones, eValueType.vtPhase3Zones, eValueType.vtLeakageCurrent
                RequestArr(3) = 1
            Case Else
                RequestArr(3) = CType(m_ZoneNoOnCtrl, Byte)
        End Select

        If m_ValueTyp = eValueType.vtSaveParameter Then
            RequestArr(4) = CByte(AscW("s"))
            RequestArr(5) = CByte(AscW("a"))
            RequestArr(6) = CByte(AscW("v"))
            RequestArr(7) = CByte(AscW("e"))
        Else
            RequestArr(7) = 0
            ' Converting Double to Int64 rounds half to even, so 2.5 with factor 1 sends 2 and 3.5
            ' sends 4; a product outside the Int64 range throws OverflowException.
            Dim Daten As Int64 = m_Value * m_Factor
            ' Only the four low bytes of the 64-bit value are sent, in BitConverter's byte order
            ' (low byte first on little-endian machines). So -1 becomes FF FF FF FF, and bits
            ' above 32 are lost.
            Dim ByteData = BitConverter.GetBytes(Daten)
            RequestArr(4) = ByteData(0)
            RequestArr(5) = ByteData(1)
            RequestArr(6) = ByteData(2)
            RequestArr(7) = ByteData(3)

        End If
        m_LastCanBusTransmit = Now()
        Return RequestArr

    End Function

    ''' <summary>
    ''' Only stores the value and marks the request; GetWriteCmd later builds the frame from
    ''' m_Value, so a second call before sending replaces the first value.
    ''' </summary>
    Public Sub SendWriteRequest(ByVal Value As Double)
        m_Value = Value
        m_LastCANBusCommand = eLastCANBUSCommand.lcWrite
        m_ValueRequestState = eValueRequestState.rsToBeWritten
    End Sub



    Public Sub SendReadRequest()
        m_LastCANBusCommand = eLastCANBUSCommand.lcRead
        m_ValueRequestState = eValueRequestState.rsToBeRead
    End Sub

    Public Sub ConfirmWrite()
        m_ValueRequestState = eValueRequestState.rsConfirmed

    End Sub

    ''' <summary>
    ''' Decodes a received frame of at least 8 bytes according to the value type; numeric payloads
    ''' start at byte 4. The state becomes rsConfirmed in every case.
    ''' </summary>
    Public Sub ConfirmRead(ByVal ByteData() As Byte)

        Select Case m_ValueTyp
            Case eValueType.vtHardwareVersion, eValueType.vtSoftwareVersion, eValueType.vtBootLoaderVersion
                m_VersionString = ReadVersionString(ByteData)
            Case eValueType.vtPhase1Zones, eValueType.vtPhase2Zones, eValueType.vtPhase3Zones
                Me.m_Value = ReadCanInt32(ByteData) / m_Factor
            Case eValueType.vtDips
                Me.m_Value = ByteData(5)

            Case eValueType.vtDiagnosticStateMachine
                Me.m_Value = ByteData(4)

            Case Else
                If m_Is16BitValue Then
                    Me.m_Value = ReadCanInt16(ByteData) / m_Factor
                Else
                    Me.m_Value = ReadCanInt8(ByteData) / m_Factor
                End If
        End Select

        m_ValueRequestState = eValueRequestState.rsConfirmed

    End Sub

    ''' <summary>
    ''' Seconds since the last frame was built, but only while the request is rsTransmitted; in any
    ''' other state it reports 0.
    ''' </summary>
    Public ReadOnly Property LastCANBusTransmitBefore As Integer
        Get
            If m_ValueRequestState = eValueRequestState.rsTransmitted Then
                Return Math.Abs(DateDiff(DateInterval.Second, m_LastCanBusTransmit, Now()))
            Else
                Return 0
            End If

        End Get

    End Property


    Public Property ValueRequestState As eValueRequestState
        Get
            ' Reading the state is also the retry check. DateDiff counts whole seconds, so a frame
            ' built 11 seconds ago is requeued with its kind and the stored value, while a request
            ' with no recorded command drops back to rsReady.
            If m_ValueRequestState = eValueRequestState.rsTransmitted Then
                ' Calibration start and parameter save are never retried, so they stay
                ' rsTransmitted until confirmed or set otherwise.
                If m_ValueTyp <> eValueType.vtStartCalibration And m_ValueTyp <> eValueType.vtSaveParameter Then
                    Dim diff As Integer = Math.Abs(DateDiff(DateInterval.Second, m_LastCanBusTransmit, Now()))
                    If diff > 10 Then
                        Select Case m_LastCANBusCommand
                            Case eLastCANBUSCommand.lcRead
                                SendReadRequest()
                            Case eLastCANBUSCommand.lcWrite
                                SendWriteRequest(m_Value)
                            Case Else
                                m_ValueRequestState = eValueRequestState.rsReady
                        End Select

                    End If
                End If

            End If

            Return m_ValueRequestState
        End Get
        Set(ByVal value As eValueRequestState)
            m_ValueRequestState = value
        End Set

    End Property

    Private Function GetWriteValue(ByVal Value As Double, ByVal is16BitValue As Boolean) As Int16

        If Value < 0 Then
            Dim Ret As Int16
            Dim nHigh As Int16
            If is16BitValue Then
                nHigh = &HC000S
            Else
                nHigh = -&H80
            End If

            Ret = Value - nHigh
            If is16BitValue Then
                Ret = Ret Or &H4000
            Else
                Ret = Ret Or &H80
            End If

            Return Ret
        Else
            Return CType(Value, Int16)
        End If
    End Function


    Private Function ReadVersionString(ByVal ByteData() As Byte) As String
        Dim Ret As String = ""
        For i As Integer = 0 To 6
            ' One character is taken per byte from bytes 1 to 7, each byte becoming the character
            ' with that code.
            Ret = Ret & ChrW(ByteData(1 + i))
        Next
        Return Ret
    End Function

    Private Function ReadCanInt32(ByVal ByteData() As Byte) As Integer
        Return BitConverter.ToInt32(ByteData, 4)
    End Function

    Private Function ReadCanInt16(ByVal ByteData() As Byte) As Int16


        Dim Ret As Int16

        ' Byte 5 is the high byte and byte 4 the low byte, giving a signed result: &HFC and &H18
        ' form &HFC18, which is -1000, or -100 with factor 10.
        Ret = CShort(ByteData(5)) << 8
        Ret = Ret + ByteData(4)
        Return Ret

    End Function

    Private Function ReadCanInt8(ByVal ByteData() As Byte) As Int16
        Return CType(ByteData(4), Int16)
    End Function

End Class
