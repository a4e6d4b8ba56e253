' Builds, parses and checks one command frame of a hex-ASCII protocol that addresses a device and
' zone, in four directions: a request sent, a request received, and the two matching answers. One
' constructor takes device, zone, command code and group code or parameter number and prepares the
' parameter entries. The other reads received bytes into the same fields and entries and then
' compares the frame's checksum with GetCheckSum. GetCommandByteArray serializes only
' GUI_RequestToDevice and DEVICE_AnswerToGUI commands, writing each field as ASCII hex digits
' followed by the checksum and a carriage return. Frame layout and checksum both depend on
' m_CommandDirection, m_CommandCode and m_CommandResult, so a received request is answered by
' calling ChangeCommandTypToAnswerToGUI, adjusting entries or CommandResult, and then serializing.
Option Explicit On
Option Strict On

Public Class ELOTECHCommand
    ''' <summary>
    ''' Parsed from the first two received characters; a parse failure leaves it at 0. When
    ''' serialized only the first hex digit is written, so numbers 0 to 15 go out in full, while
    ''' GetCheckSum always subtracts the whole value.
    ''' </summary>
    Private m_DeviceNo As Integer
    Private m_ZoneNo As Integer
    Private m_CommandCode As eCommandCode
    ''' <summary>
    ''' Holds what sits after the header: a parameter number for single-parameter commands, a group
    ''' code for cmdSendParameters requests, a result code in write answers, and the first entry's
    ''' parameter number in a parsed multi-parameter answer.
    ''' </summary>
    Private m_GroupCodeOrParameter As Integer
    ''' <summary>
    ''' Entries in frame order, filled by both constructors according to command code, direction and
    ''' group code; GetCommandByteArray and GetCheckSum both take Parameters(0) for write commands.
    ''' </summary>
    Private m_Parameters As ELOTECHParameters
    ''' <summary>
    ''' Starts as NoError in the value constructor; the parsing constructor sets it from the frame,
    ''' or to NotSet or CheckSumError. In DEVICE_AnswerToGUI it decides whether a read command sends
    ''' parameter entries or only this code.
    ''' </summary>
    Private m_CommandResult As eCommandResult
    ''' <summary>
    ''' Selects the frame layout in GetCommandByteArray, the fields summed by GetCheckSum and how
    ''' the parsing constructor reads the bytes after the header.
    ''' </summary>
    Private m_CommandDirection As eCommandDirection

#Region "Enumerationen"

    ''' <summary>
    ''' Spezifiziert den Command Code (Befehl)
    ''' siehe auch: Kapitel 4, Tabelle 4.2
    ''' </summary>
    Enum eCommandCode
        ''' <summary>
        ''' Schreiben eines Parameters in den Speicher (RAM)
        ''' </summary>
        cmdWriteParameter = &H20

        ''' <summary>
        ''' Schreiben eines Parameters permanent (EEPROM)
        ''' </summary>
        cmdWriteParameterPermanent = &H21

        ''' <summary>
        ''' Lesen eines Parameters
        ''' </summary>
        cmdSendParameter = &H10

        ''' <summary>
        ''' Lesen mehrerer Parameter
        ''' Der Wert von Adr2 (Gruppencode) gibt an, welche Parameter vom 
        ''' Microcontroller zurückgeschickt werden
        ''' </summary>
        cmdSendParameters = &H15
    End Enum

    ''' <summary>
    ''' Spezifiziert den Gruppencode
    ''' siehe auch: Kapitel 4, Tabelle 4.2
    ''' </summary>
    Enum eGroupCode
        ''' <summary>
        ''' Software Version
        ''' ptElotechClampsTemp
        ''' ptElotechSoftwareVersion
        ''' ptElotechDeviceID
        ''' </summary>
        gc01H = &H1

        ''' <summary>
        ''' ptElotech_CurrentSensor
        ''' ptElotech_CurrentSensorOffset
        ''' ptElotechSensor
        ''' ptElotechTempOffset
        ''' ptElotechCurrentRest
        ''' ptElotechCurrentActual
        ''' ptElotechTempActual
        ''' </summary>
        gc02H = &H2

        ''' <summary>
        ''' ptElotechTempSetPointActual
        ''' ptElotechTempSetPoint_1
        ''' ptElotechTempSetPoint_2_Reduction
        ''' ptElotechTempSetPoint_3_Boost
        ''' ptElotechTempSetPointMax
        ''' ptElotechTempSetPointMin
        ''' </summary>
        gc03H = &H3

        ''' <summary>
        ''' ptElotechTempALARM_High
        ''' ptElotechTempALARM_Low
        ''' ptElotechCurrentBorder
        ''' </summary>
        gc04H = &H4

        ''' <summary>
        ''' ptElotechRateLevelActual
        ''' ptElotechRateLevelManual
        ''' ptElotechRateLevelStartUp
        ''' ptElotechRateLevelBorder
        ''' ptElotechRateLevelTempBorder
        ''' </summary>
        gc06H = &H6

        ''' <summary>
        ''' ptElotechStatusWord1
        ''' ptElotechStatusWord2
        ''' </summary>
        gc07H = &H7

        ''' <summary>
        ''' Master abhängige Betriebsparameter
        ''' Adr2 (Gruppencode) definiert die Gruppe der Parameter
        ''' {ptElotechTempActual, ptElotechCurrentActual, ptElotechTempSetPointActual,
        ''' ptElotechRateLevelActual, ptElotechStatusWord1, ptElotechStatusWord2}
        ''' </summary>
        gc0AH = &HAS
    End Enum

    ''' <summary>
    ''' Liefert das Resultat einer ausgeführten Uebertragung
    ''' siehe auch: Kapitel 4, Tabelle 4.4
    ''' </summary>
    Public Enum eCommandResult
        ''' <summary>
        ''' Lies outside the byte range of the other codes; the parsing constructor sets it for
        ''' received requests that pass the checksum and for directions it does not check. Written
        ''' into an answer, Hex of -1 is FFFFFFFF, so its last two digits give FF, the same text as
        ''' Undefined.
        ''' </summary>
        NotSet = -1
        ''' <summary>
        ''' In DEVICE_AnswerToGUI, read commands carry their parameter entries only with this value;
        ''' any other result makes the answer carry just the code.
        ''' </summary>
        NoError = 0
        ParityError = 1
        CheckSumError = 2
        ProcedureError = 3
        OutOfRange = 4
        InvalidZoneNo = 5
        ParameterIsReadOnly = 6

        ''' <summary>
        ''' Fehler beim Speichern der Parameter
        ''' </summary>
        ErrorSavingParameter = &HFE

        ''' <summary>
        ''' Fehler nicht definiert
        ''' </summary>
        Undefined = &HFF
    End Enum

    ''' <summary>
    ''' Gibt die Kommandorichtung an
    ''' </summary>
    Public Enum eCommandDirection
        ''' <summary>
        ''' Values 0 to 3 in this order. GetCommandByteArray sizes frames only for
        ''' GUI_RequestToDevice and DEVICE_AnswerToGUI, and the parsing constructor checks the
        ''' checksum only for GUI_AnswerFromDevice and DEVICE_RequestFromGUI, so each side builds
        ''' one kind of frame and checks the other.
        ''' </summary>
        GUI_RequestToDevice             ' Anfrage von der GUI
        GUI_AnswerFromDevice            ' Antwort zur GUI
        ''' <summary>
        ''' A command parsed with this direction must be switched to DEVICE_AnswerToGUI by
        ''' ChangeCommandTypToAnswerToGUI before it can be serialized.
        ''' </summary>
        DEVICE_RequestFromGUI           ' Anfrage von GUI
        DEVICE_AnswerToGUI              ' Antwort zur GUI
    End Enum

#End Region


#Region "Konstruktors"

#Region "Konstruktor: Eine Instanz durch Main erzeugen COMP"

    ''' <summary>
    ''' keine Parameter übergeben
    ''' </summary>
    ''' <param name="ZoneNo">Zone No</param>
    ''' <param name="CommandCode">
    ''' cmdSendParameter = &H10
    ''' cmdSendParameters = &H15
    ''' cmdWriteParameter = &H20
    ''' cmdWriteParameterPermanent = &H21
    ''' </param>
    ''' <param name="GroupCodeOrParameter">ParameterTyp (Wert eines Enums) oder Gruppencode</param>
    Friend Sub New(ByVal DeviceNo As Integer, ByVal ZoneNo As Integer, _
                ByVal CommandCode As eCommandCode, _
                ByVal GroupCodeOrParameter As Integer, _
                ByVal CommandTyp As eCommandDirection)

        ' Starting with NoError means an answer built from these values sends parameter entries
        ' for read commands unless CommandResult is changed first.
        Me.m_CommandDirection = CommandTyp
        Me.m_DeviceNo = DeviceNo
        Me.m_ZoneNo = ZoneNo
        Me.m_CommandCode = CommandCode
        Me.m_GroupCodeOrParameter = GroupCodeOrParameter
        Me.m_CommandResult = eCommandResult.NoError

        ' Entries added below get a parameter type but no value from this constructor, so a write
        ' command needs a value on Parameters(0) before GetCommandByteArray reads its ValueHex.
        Me.m_Parameters = New ELOTECHParameters

        'Parameter müssen erst erzeugt werden
        '----------------------------------------------------
        Select Case m_CommandCode

            ' The parameter number passed as GroupCodeOrParameter becomes the single entry; a
            ' write request serializes both its number and its value.
            Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                Me.m_Parameters.Add(New ELOTECHParameter(CType(Me.m_GroupCodeOrParameter, ZoneRequest.eParameterTyp)))

            ' A single read puts the parameter number on the wire as the group code; the entry
            ' matters when the command is answered, where its value is sent.
            Case eCommandCode.cmdSendParameter
                Me.m_Parameters.Add(New ELOTECHParameter(CType(Me.m_GroupCodeOrParameter, ZoneRequest.eParameterTyp)))

            ' These entries are only written to a frame for DEVICE_AnswerToGUI; a request
            ' sends just the group code. The order of Add is the order the entries appear in
            ' the answer. Group codes without a Case (0, 9, above 10) leave the collection
            ' empty.
            Case eCommandCode.cmdSendParameters
                'mit Value des Parameters zurückgeschickt
                'Wert von Adr2 (Gruppencode) bestimmt die Gruppe der Parameter
                Select Case Me.m_GroupCodeOrParameter

                    ' Cases 1 to 5 and 8 are plain numbers, while 6, 7 and 10 use eGroupCode
                    ' values. The same lists are repeated in the parsing constructor, so a
                    ' change to a group has to be made in both.
                    Case 1
                        '{ptElotechSoftwareVersion, ptElotechDeviceID, ptElotechClampsTemp}
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechSoftwareVersion))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechDeviceID))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechClampsTemp))

                    Case 2
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempOffset))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechSensor))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempActual))

                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechCurrentActual))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechCurrentRest))

                    Case 3
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointActual))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_1))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_2_Reduction))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_3_Boost))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointMin))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointMax))

                    Case 4
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechCurrentBorder))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempALARM_Low))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechTempALARM_High))

                    Case 5
                        'PID-Parameter
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotech_P_Parameter))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotech_I_Parameter))
                        Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotech_D_Parameter))

                    Case eGroupCode.gc06H
                        ' Parameter für Gruppencode = &H6 
                        'ptElotechRateLevelActual
                        'ptElotechRateLevelManual
                        'ptElotechRateLevelBorder
                        'ptElotechRateLevelStartUp
                        'ptElotechRateLevelTempBorder
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelActual))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelManual))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelStartUp))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelBorder))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelTempBorder))
                        ' Seven entries in all: beyond the five listed above, StartupTime and
                        ' StartupSync follow, so a group 6 answer holds seven 8-character entries.
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStartupTime))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStartupSync))

                    Case eGroupCode.gc07H
                        ' Parameter für Gruppencode = &H7 
                        ' gruppe = 7   '{ptElotechStatusWord1, ptElotechStatusWord2}

                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord1))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord2))

                    Case 8
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechADAOnOff))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechAdjusterModeOnOff))

                    Case eGroupCode.gc0AH
                        'group code default = &HA
                        'mit Value des Parameters zurückgeschickt
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempActual))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechCurrentActual))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointActual))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelActual))

                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord1))
                        Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord2))
                End Select
        End Select

    End Sub
#End Region

#Region "Konstruktor: Eine Instanz in die Message erzeugen GUI"

    ''' <summary>
    ''' erzeugt Kommando aus dem uebermittelten 
    ''' Byte-Array (ASCII-Text encodiert)
    ''' </summary>
    Friend Sub New(ByVal Data() As Byte, ByVal CommandTyp As eCommandDirection)

        ' Set first, because the parsing of the body and the checksum check both branch on it.
        Me.m_CommandDirection = CommandTyp

        Dim sParamValue As String
        Dim iParamIdx As Integer
        Dim iParamValueStartIdx As Integer
        Dim sParamHex As String
        Dim ParameterNo As Integer
        Dim CheckSum As String

        ' Data holds one ASCII hex digit per byte from index 0 on: device in 0 and 1, zone in 2
        ' and 3, command code in 4 and 5, group code or parameter in 6 and 7, each one index lower
        ' than in the array GetCommandByteArray builds. A failed device parse is swallowed and
        ' leaves m_DeviceNo at 0.
        Try
            'Device
            Me.m_DeviceNo = CInt("&h" & GetByteVal(Data(0)) & GetByteVal(Data(1)))

        Catch ex As Exception
        End Try

        'Adr 2 und 3 = Zone-Nummer wird Hex codiert übermittelt, Zone-No besitzt immer 2 Zeichen
        Me.m_ZoneNo = CInt("&h" & GetByteVal(Data(2)) & GetByteVal(Data(3)))
        ' These parses have no Try: a non-hex byte makes GetByteVal return text in parentheses,
        ' CInt cannot convert it, and the exception leaves this constructor. A command code
        ' outside eCommandCode matches no Case below and leaves Parameters empty.
        Me.m_CommandCode = CType(CInt("&h" & GetByteVal(Data(4)) & GetByteVal(Data(5))), eCommandCode)
        ' Each pair is read as two hex digits, e.g. '0' and 'A' at indexes 6 and 7 give &h0A,
        ' which is group 10.
        Me.m_GroupCodeOrParameter = CInt("&h" & GetByteVal(Data(6)) & GetByteVal(Data(7)))

        Me.m_Parameters = New ELOTECHParameters

        Select Case Me.m_CommandCode
            Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                Select Case Me.m_CommandDirection
                    ' A received write request: parameter number from indexes 6 and 7, its six
                    ' value characters from 8 to 13, and the checksum at 14 and 15.
                    Case eCommandDirection.DEVICE_RequestFromGUI
                        'Parameter
                        sParamValue = GetParameterHexValue(Data)
                        Me.m_Parameters.Add(New ELOTechParameter( _
                            CType(Me.m_GroupCodeOrParameter, ZoneRequest.eParameterTyp), sParamValue))
                    ' In a write answer, indexes 6 and 7 carry the device's result code instead of
                    ' a parameter; the checksum step below assigns it again or replaces it with
                    ' CheckSumError.
                    Case eCommandDirection.GUI_AnswerFromDevice
                        'Command-Result
                        Me.m_CommandResult = CType(Me.m_GroupCodeOrParameter, eCommandResult)
                End Select

            Case eCommandCode.cmdSendParameter
                Select Case Me.m_CommandDirection
                    ' A read request carries no value, so the entry is created from its parameter
                    ' number only.
                    Case eCommandDirection.DEVICE_RequestFromGUI
                        'Parameter
                        Me.m_Parameters.Add(New ELOTechParameter( _
                            CType(Me.m_GroupCodeOrParameter, ZoneRequest.eParameterTyp)))
                    ' A single-parameter answer has the same layout as a write request: parameter
                    ' at 6 and 7, value at 8 to 13.
                    Case eCommandDirection.GUI_AnswerFromDevice
                        'Parameter mit Wert
                        sParamValue = GetParameterHexValue(Data)
                        Me.m_Parameters.Add(New ELOTechParameter( _
                            CType(Me.m_GroupCodeOrParameter, ZoneRequest.eParameterTyp), sParamValue))
                End Select

            Case eCommandCode.cmdSendParameters
                'mit Value des Parameters zurückgeschickt
                'Wert von Adr2 (Gruppencode) bestimmt die Gruppe der Parameter
                Select Case Me.m_CommandDirection

                    ' Only a received request expands the group code into its entry list, which
                    ' GetCommandByteArray later sends as answer entries after
                    ' ChangeCommandTypToAnswerToGUI.
                    Case eCommandDirection.DEVICE_RequestFromGUI
                        Select Case Me.m_GroupCodeOrParameter

                            Case 1
                                '{ptElotechSoftwareVersion, ptElotechDeviceID, ptElotechClampsTemp}
                                Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechSoftwareVersion))
                                Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechDeviceID))
                                Me.m_Parameters.Add(New ELOTECHParameter(ZoneRequest.eParameterTyp.ptElotechClampsTemp))

                            Case 2
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempOffset))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechSensor))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempActual))

                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechCurrentActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechCurrentRest))

                            Case 3
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_1))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_2_Reduction))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPoint_3_Boost))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointMin))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointMax))

                            Case 4
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechCurrentBorder))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempALARM_Low))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempALARM_High))

                            Case 5
                                'PID-Parameter
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotech_P_Parameter))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotech_I_Parameter))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotech_D_Parameter))

                            Case eGroupCode.gc06H
                                ' Parameter für Gruppencode = &H6 
                                'ptElotechRateLevelActual
                                'ptElotechRateLevelManual
                                'ptElotechRateLevelBorder
                                'ptElotechRateLevelStartUp
                                'ptElotechRateLevelTempBorder
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelManual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelStartUp))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelBorder))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelTempBorder))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStartupTime))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStartupSync))

                            Case eGroupCode.gc07H
                                ' Parameter für Gruppencode = &H7 
                                ' gruppe = 7   '{ptElotechStatusWord1, ptElotechStatusWord2}

                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord1))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord2))

                            Case 8
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechADAOnOff))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechAdjusterModeOnOff))

                            Case eGroupCode.gc0AH
                                'group code default = &HA
                                'mit Value des Parameters zurückgeschickt
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechCurrentActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechTempSetPointActual))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechRateLevelActual))

                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord1))
                                Me.m_Parameters.Add(New ELOTechParameter(ZoneRequest.eParameterTyp.ptElotechStatusWord2))
                        End Select
                    ' Layout is 6 header characters, then n entries of 8 (2 for the parameter
                    ' number, 6 for the value), then 2 checksum characters, so the length is 8 +
                    ' 8n. For example, 24 bytes give (24 - 8) / 8 = 2 entries. CInt rounds the
                    ' Double quotient, so the count is exact only for lengths of that form.
                    Case eCommandDirection.GUI_AnswerFromDevice
                        'Anzahl Parameter
                        Dim ParameterCnt As Integer = CInt((Data.Length - 8) / 8)
                        'Parameter selbst + Value
                        For iParamIdx = 1 To ParameterCnt
                            ' Entry i starts at 6 + (i - 1) * 8: index 6 for the first entry, 14
                            ' for the second and 22 for the third.
                            iParamValueStartIdx = 6 + (iParamIdx - 1) * 8
                            ParameterNo = CInt("&h" & GetByteVal(Data(iParamValueStartIdx)) & GetByteVal(Data(iParamValueStartIdx + 1)))
                            ' The value characters follow the parameter number, e.g. indexes 8 to
                            ' 13 for the first entry and 16 to 21 for the second.
                            sParamHex = Me.GetParameterHexValue(Data, iParamValueStartIdx + 2)


                            Me.m_Parameters.Add(New ELOTechParameter( _
                                CType(ParameterNo, ZoneRequest.eParameterTyp), sParamHex))
                        Next
                End Select
        End Select

        'Checksum prüfen - nur wenn nicht Request
        Select Case Me.m_CommandDirection
            ' Only received frames are checked; frames of the directions this class builds itself
            ' go to NotSet below.
            Case eCommandDirection.GUI_AnswerFromDevice, eCommandDirection.DEVICE_RequestFromGUI
                Dim bCheckSumWrong As Boolean
                ' GetCheckSum works from the parsed fields and entries rather than from Data, so
                ' it must run after the body is parsed; a frame passes when the recomputed value
                ' equals the one that was sent.
                CheckSum = Me.GetCheckSum()
                bCheckSumWrong = False
                ' The two checksum characters must be the last two bytes of Data, so any
                ' terminating carriage return must already be removed. For example, a computed
                ' 'EA' is compared with bytes 69 and 65.
                If (Asc(CheckSum.Substring(0, 1)) <> Data(Data.Length - 2)) Or (Asc(CheckSum.Substring(1, 1)) <> Data(Data.Length - 1)) Then
                    bCheckSumWrong = True
                End If

                If bCheckSumWrong Then
                    ' A checksum mismatch overrides any result already read from indexes 6 and 7.
                    Me.m_CommandResult = eCommandResult.CheckSumError
                Else

                    If Me.m_CommandDirection = eCommandDirection.DEVICE_RequestFromGUI Then
                        ' wenn Request kein Resultat setzen
                        Me.m_CommandResult = eCommandResult.NotSet
                    ElseIf Me.m_CommandDirection = eCommandDirection.GUI_AnswerFromDevice Then
                        ' Command Result setzen
                        Select Case Me.m_CommandCode
                            ' For writes, the device's own code from indexes 6 and 7 becomes the
                            ' result, e.g. &h04 gives OutOfRange.
                            Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                                Me.m_CommandResult = CType(Me.m_GroupCodeOrParameter, eCommandResult)
                            ' Read answers carry parameter numbers at indexes 6 and 7, not a
                            ' result code, so a matching checksum alone yields NoError.
                            Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                                Me.m_CommandResult = eCommandResult.NoError
                        End Select
                    End If
                End If

            ' Frames of the directions this class serializes itself are parsed without a checksum
            ' check.
            Case eCommandDirection.GUI_RequestToDevice, eCommandDirection.DEVICE_AnswerToGUI
                Me.m_CommandResult = eCommandResult.NotSet
        End Select

    End Sub

#End Region
#End Region

#Region "Public Methoden"

    ''' <summary>
    ''' ChangeCommandTypToAnswerToGUI
    ''' </summary>
    Public Sub ChangeCommandTypToAnswerToGUI()
        ' Only the direction changes; entries, group code and result stay. This lets a parsed
        ' DEVICE_RequestFromGUI command be serialized as an answer, because GetCommandByteArray
        ' gives no frame size to DEVICE_RequestFromGUI.
        Me.m_CommandDirection = eCommandDirection.DEVICE_AnswerToGUI
    End Sub

    ''' <summary>
    ''' Gibt ein Byte-Array zurück, das das Kommando beschreibt
    ''' </summary>
    Friend Function GetCommandByteArray() As Byte()
        '---------------------------------------------------
        'Kommando als Byte-Array zurückgeben
        Dim aBytes() As Byte
        Dim iParamIdx As Integer
        Dim Parameter As ELOTechParameter

        '---------------------------------------------------
        ReDim aBytes(0)

        '---------------------------------------------------
        'Damit der Byte array für das Kommando munter 
        'dimensioniert werden kann...
        '---------------------------------------------------
        Select Case Me.m_CommandDirection
            ' The frame size is fixed before writing. Only these two directions get one; for the
            ' others, or for a command code outside eCommandCode, the array keeps a single element
            ' and the write to index 1 below throws IndexOutOfRangeException.
            Case eCommandDirection.GUI_RequestToDevice
                'Command Code ermitteln
                Select Case Me.m_CommandCode
                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        ' 12 bytes: start code, '0', device digit, two zone digits, two command
                        ' digits, two group or parameter digits at 7 and 8, checksum at 9 and 10,
                        ' carriage return at 11.
                        ReDim aBytes(11)
                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        ' 18 bytes: the same header and parameter digits, then six value
                        ' characters at 9 to 14, checksum at 15 and 16, carriage return at 17.
                        ReDim aBytes(17)
                End Select

            Case eCommandDirection.DEVICE_AnswerToGUI
                If Me.m_CommandResult = eCommandResult.NoError And _
                    (Me.m_CommandCode = eCommandCode.cmdSendParameter Or _
                    Me.m_CommandCode = eCommandCode.cmdSendParameters) Then
                    ' An upper bound of 9 + 8n gives 10 + 8n bytes: 7 header bytes, n entries of
                    ' 8, 2 checksum bytes and the carriage return. For example, group 7 has 2
                    ' entries, giving 26 bytes with the carriage return at index 25.
                    ReDim aBytes(9 + (Me.m_Parameters.Count * 8))
                Else
                    ' Write answers, and read answers with an error, carry the result code at 7
                    ' and 8, the checksum at 9 and 10 and the carriage return at 11.
                    ReDim aBytes(11)
                End If
        End Select
        '---------------------------------------------------

        '---------------------------------------------------
        'Adresse 0: Start output code&H0A
        aBytes(0) = CByte(&HA)

        'Adresse 1: Start group code&H30
        aBytes(1) = CByte(Asc(Hex$(&H0)))

        'Adresse 2: Device Number
        aBytes(2) = CByte(Asc(Hex$(Me.m_DeviceNo)))

        'Adresse 3 und 4: Zone Number
        Dim sZoneNoHex As String
        Dim sHexDigit As String
        ' Padded to two digits and cut to the last two, e.g. zone 5 gives '05' and zone 300 (hex
        ' 12C) gives '2C'.
        sZoneNoHex = Right$("00" & Hex(Me.m_ZoneNo), 2)
        sHexDigit = Left$(sZoneNoHex, 1)
        aBytes(3) = CByte(Asc(sHexDigit))
        sHexDigit = Right$(sZoneNoHex, 1)
        aBytes(4) = CByte(Asc(sHexDigit))

        'Adresse 5 und 6: Command Code
        Dim sCommandCodeHex As String
        ' cmdSendParameters (&H15) gives '1','5'; every command code in eCommandCode already has
        ' two hex digits.
        sCommandCodeHex = Right$("00" & Hex(Me.m_CommandCode), 2)
        sHexDigit = Left$(sCommandCodeHex, 1)
        aBytes(5) = CByte(Asc(sHexDigit))
        sHexDigit = Right$(sCommandCodeHex, 1)
        aBytes(6) = CByte(Asc(sHexDigit))
        '---------------------------------------------------

        'Start Parameter-Loop
        iParamIdx = 7

        '---------------------------------------------------
        Select Case Me.m_CommandDirection

            ' From here, iParamIdx is the index of the last byte written, so the checksum goes to
            ' iParamIdx + 1 and + 2.
            Case eCommandDirection.GUI_RequestToDevice
                'Adresse 7 und 8: Group Code / Parameter
                Select Case Me.m_CommandCode
                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        'Parameter und Value MUSS vorhanden sein
                        Parameter = Me.m_Parameters(0)

                        'Parameter
                        aBytes(iParamIdx) = CByte(Asc(Parameter.ParameterHex.Substring(0, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(Parameter.ParameterHex.Substring(1, 1)))
                        iParamIdx = iParamIdx + 1

                        'VALUE
                        Dim sValueHex As String
                        ' ValueHex needs at least six characters, in the same order
                        ' GetParameterHexValue reads them back.
                        sValueHex = Parameter.ValueHex
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(0, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(1, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(2, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(3, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(4, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(5, 1)))

                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        ' Group code or parameter number as two hex digits, e.g. 10 gives '0','A'.
                        aBytes(iParamIdx) = CByte(Asc(Right$("00" & Hex(Me.m_GroupCodeOrParameter), 2).Substring(0, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(Right$("00" & Hex(Me.m_GroupCodeOrParameter), 2).Substring(1, 1)))
                End Select

                'Checksum 
                Dim CheckSum As String
                ' With iParamIdx at 8 for reads and 14 for writes, the checksum lands at 9 and 10
                ' or at 15 and 16, and the carriage return at 11 or 17, which is the last index of
                ' the array sized above.
                CheckSum = Me.GetCheckSum
                aBytes(iParamIdx + 1) = CByte(Asc(CheckSum.Substring(0, 1)))
                aBytes(iParamIdx + 2) = CByte(Asc(CheckSum.Substring(1, 1)))

                'end of message code
                aBytes(iParamIdx + 3) = CByte(&HD)

            Case eCommandDirection.DEVICE_AnswerToGUI

                ' This condition must match the sizing condition above exactly, so the entries
                ' fill the array exactly up to the checksum and carriage return.
                If Me.m_CommandResult = eCommandResult.NoError And _
                    (Me.m_CommandCode = eCommandCode.cmdSendParameter Or _
                    Me.m_CommandCode = eCommandCode.cmdSendParameters) Then

                    ' Each entry takes eight bytes and leaves iParamIdx just past it, so after n
                    ' entries it points at 7 + 8n, the first checksum byte.
                    For Each Parameter In Me.m_Parameters
                        'Parameter
                        aBytes(iParamIdx) = CByte(Asc(Parameter.ParameterHex.Substring(0, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(Parameter.ParameterHex.Substring(1, 1)))
                        iParamIdx = iParamIdx + 1

                        'VALUE
                        Dim sValueHex As String
                        sValueHex = Parameter.ValueHex
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(0, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(1, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(2, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(3, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(4, 1)))
                        iParamIdx = iParamIdx + 1
                        aBytes(iParamIdx) = CByte(Asc(sValueHex.Substring(5, 1)))

                        'StartIdx umschalten
                        iParamIdx = iParamIdx + 1
                    Next

                    'Checksum 
                    Dim CheckSum As String
                    CheckSum = Me.GetCheckSum()
                    aBytes(iParamIdx) = CByte(Asc(CheckSum.Substring(0, 1)))
                    aBytes(iParamIdx + 1) = CByte(Asc(CheckSum.Substring(1, 1)))

                    'end of message code
                    aBytes(iParamIdx + 2) = CByte(13)
                Else
                    'Command-Result
                    'Adr 7, 8: Wert von "Command Result" 
                    aBytes(iParamIdx) = CByte(Asc(Right$("00" & Hex$(Me.m_CommandResult), 2).Substring(0, 1)))
                    ' The code is padded to two digits, e.g. ParameterIsReadOnly gives '0','6' and
                    ' ErrorSavingParameter gives 'F','E'.
                    aBytes(iParamIdx + 1) = CByte(Asc(Right$("00" & Hex$(Me.m_CommandResult), 2).Substring(1, 1)))

                    'Adr 9, 10: Checksum 
                    Dim CheckSum As String
                    ' Here GetCheckSum subtracts the result code instead of entries, because the
                    ' frame carries nothing else after the header.
                    CheckSum = Me.GetCheckSum()
                    aBytes(iParamIdx + 2) = CByte(Asc(CheckSum.Substring(0, 1)))
                    aBytes(iParamIdx + 3) = CByte(Asc(CheckSum.Substring(1, 1)))

                    'Adr 11: hex0D, was das Ende einer Nachricht kennzeichnet
                    aBytes(iParamIdx + 4) = CByte(13)

                End If

        End Select

        ' Callers get the whole frame, including the start code and the carriage return.
        Return aBytes

    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property DeviceNo() As Integer
        Get
            Return Me.m_DeviceNo
        End Get
    End Property

    Public ReadOnly Property ZoneNo() As Integer
        Get
            Return Me.m_ZoneNo
        End Get
    End Property

    Public ReadOnly Property CommandCode() As eCommandCode
        Get
            Return Me.m_CommandCode
        End Get
    End Property

    ''' <summary>
    ''' Setting this before serializing a DEVICE_AnswerToGUI read command chooses between the entry
    ''' layout (NoError) and the 12-byte result-only frame.
    ''' </summary>
    Public Property CommandResult() As eCommandResult
        Get
            Return Me.m_CommandResult
        End Get
        Set(ByVal Value As eCommandResult)
            Me.m_CommandResult = Value
        End Set
    End Property

    Public ReadOnly Property Parameters() As ELOTECHParameters
        Get
            Return Me.m_Parameters
        End Get
    End Property

    ''' <summary>
    ''' Returns m_GroupCodeOrParameter unchanged: for write answers this is the result code, and for
    ''' parsed multi-parameter answers it is the first entry's parameter number.
    ''' </summary>
    Public ReadOnly Property GroupCode() As Integer
        Get
            Return Me.m_GroupCodeOrParameter
        End Get
    End Property
#End Region

#Region "Private Methoden"

    ''' <summary>
    ''' Single-value frames put the value at index 8, right after the 8 header characters.
    ''' </summary>
    Private Function GetParameterHexValue(ByVal Data() As Byte) As String
        Return GetParameterHexValue(Data, 8)
    End Function

    ''' <summary>
    ''' Gibt den Parameter-Wert zurück hex encodiert (6 Zeichen)
    ''' </summary>
    Private Function GetParameterHexValue(ByVal Data() As Byte, ByVal ValueStartIdx As Integer) As String

        Dim sMantissaHex As String = ""
        Dim sExponentHex As String = ""
        ' Four characters at ValueStartIdx to ValueStartIdx + 3, then two at + 4 and + 5, joined
        ' in frame order; Data needs at least ValueStartIdx + 6 bytes.
        sMantissaHex = GetByteVal(Data(ValueStartIdx)) + GetByteVal(Data(ValueStartIdx + 1)) + GetByteVal(Data(ValueStartIdx + 2)) + GetByteVal(Data(ValueStartIdx + 3))
        sExponentHex = GetByteVal(Data(ValueStartIdx + 4)) + GetByteVal(Data(ValueStartIdx + 5))

        ' For example, bytes '0','1','F','4','0','2' give '01F402'. A non-hex byte adds text in
        ' parentheses, which makes the result longer than six characters.
        Return sMantissaHex + sExponentHex
    End Function

    ''' <summary>
    ''' Checksumme berechnen
    ''' </summary>
    ''' <returns>Checksumme 2 Zeichen</returns>
    Private Function GetCheckSum() As String
        ' The checksum is the low byte of the negated sum of the header fields plus, depending on
        ' direction, the group code or the bytes of each entry's parameter number and value. These
        ' fields and the checksum therefore add up to a multiple of 256. CShort raises
        ' OverflowException if the running value goes below -32768.
        Dim BufferCode As Short
        BufferCode = 0

        'Adresse 1 und 2 = device-Nummer
        'Adresse 3 und 4 = Zone-Nummer
        'Adresse 5 und 6 = Command Code
        BufferCode = CShort(BufferCode - Me.m_DeviceNo)
        BufferCode = CShort(BufferCode - Me.m_ZoneNo)
        BufferCode = CShort(BufferCode - Me.m_CommandCode)

        ' Each branch subtracts the same fields that the frame of that direction carries after the
        ' header.
        Select Case Me.m_CommandDirection
            Case eCommandDirection.DEVICE_RequestFromGUI
                Select Case Me.m_CommandCode
                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        'Für Command cmdWriteParameter
                        Dim Parameter As ELOTechParameter
                        Parameter = Me.Parameters(0)
                        BufferCode = CShort(BufferCode - CInt("&h" & Parameter.ParameterHex))

                        'VALUE
                        Dim sValueHex As String
                        ' Uses ParameterValueHexReceived rather than ValueHex, as the other
                        ' branches do; its first six characters are subtracted as three byte
                        ' values.
                        sValueHex = Parameter.ParameterValueHexReceived
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(0, 2)))
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(2, 2)))
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(4, 2)))

                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        ' Hex$ followed by CInt("&h" ...) gives the original number back, so this
                        ' subtracts the group code itself, e.g. 10.
                        BufferCode = CShort(BufferCode - CInt("&h" & Hex$(Me.m_GroupCodeOrParameter)))
                End Select

            Case eCommandDirection.DEVICE_AnswerToGUI
                Select Case Me.m_CommandCode
                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        ' A write answer carries only the result code after the header.
                        BufferCode = CShort(BufferCode - Me.m_CommandResult)

                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        If Me.m_CommandResult <> eCommandResult.NoError Then
                            ' Without NoError the frame carries only the result code.
                            BufferCode = CShort(BufferCode - Me.m_CommandResult)
                        Else
                            Dim Parameter As ELOTechParameter
                            ' Each entry contributes its parameter number and three value bytes,
                            ' e.g. parameter &h11 with value '01F402' subtracts 17, 1, 244 and 2.
                            For Each Parameter In Me.Parameters
                                'Parameter
                                BufferCode = CShort(BufferCode - CInt("&h" & Parameter.ParameterHex))

                                'VALUE
                                Dim sValueHex As String
                                sValueHex = Parameter.ValueHex
                                BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(0, 2)))
                                BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(2, 2)))
                                BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(4, 2)))
                            Next
                        End If
                End Select

            Case eCommandDirection.GUI_AnswerFromDevice
                Select Case Me.m_CommandCode

                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        ' Matches what the parsing constructor read, where the result came from
                        ' indexes 6 and 7.
                        BufferCode = CShort(BufferCode - Me.m_CommandResult)

                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        Dim Parameter As ELOTechParameter
                        ' For a parsed answer, the entries came from the frame, so the sum covers
                        ' every received parameter number and value.
                        For Each Parameter In Me.Parameters
                            'Parameter
                            BufferCode = CShort(BufferCode - CInt("&h" & Parameter.ParameterHex))

                            'VALUE
                            Dim sValueHex As String
                            sValueHex = Parameter.ValueHex
                            BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(0, 2)))
                            BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(2, 2)))
                            BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(4, 2)))
                        Next
                End Select

            Case eCommandDirection.GUI_RequestToDevice
                Select Case Me.m_CommandCode
                    Case eCommandCode.cmdWriteParameter, eCommandCode.cmdWriteParameterPermanent
                        'für Command cmdWriteParameter
                        Dim Parameter As ELOTechParameter
                        ' A write request must have its value set on Parameters(0) before this
                        ' runs, because ValueHex is read here.
                        Parameter = Me.Parameters(0)
                        'Adr7 und Adr8 = Parameter-Nummer
                        BufferCode = CShort(BufferCode - CInt("&h" & Parameter.ParameterHex))

                        'VALUE
                        Dim sValueHex As String
                        sValueHex = Parameter.ValueHex
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(0, 2)))
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(2, 2)))
                        BufferCode = CShort(BufferCode - CInt("&h" & sValueHex.Substring(4, 2)))

                    Case eCommandCode.cmdSendParameter, eCommandCode.cmdSendParameters
                        ' As for a received request, a read request sums only the group code after
                        ' the header.
                        BufferCode = CShort(BufferCode - CInt("&h" & Hex$(Me.m_GroupCodeOrParameter)))

                End Select
        End Select

        ' Example: device 1, zone 2, command &H10 and group 3 give -22. Hex$ of that Short is
        ' FFEA, and its last two digits EA are the checksum, since &H16 + &HEA = &H100. A sum of
        ' zero gives '00'.
        Return Right$("00" & Hex$(BufferCode), 2)
    End Function

    ''' <summary>
    ''' Turns one received ASCII byte into its hex digit text: '0' to '9' give the digit and 'A' to
    ''' 'F' the letter, while lowercase letters fall to the last branch.
    ''' </summary>
    Private Function GetByteVal(ByVal Val As Integer) As String
        Dim sChr As String

        If (Val >= Asc("0")) And (Val <= Asc("9")) Then
            sChr = (Val - Asc("0")).ToString
        ElseIf (Val >= Asc("A")) And (Val <= Asc("F")) Then
            sChr = CStr(Chr(Val))
        Else
            ' Any other byte becomes its decimal value in parentheses, which the callers'
            ' CInt("&h" ...) conversions then reject with an exception.
            sChr = "(" + Val.ToString + ")"
        End If
        Return sChr
    End Function

#End Region

End Class
