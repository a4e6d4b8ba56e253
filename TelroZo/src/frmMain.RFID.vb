' Reads RFID tags from a serial reader and turns each read into a tool switch or an offer to store
' the ID. The serial handler hands each chunk of bytes to RFIDDataReciveAllPlatforms, which works
' out the reader version once from the incoming text and then passes the bytes to the V1 or V2
' decoder. The decoders buffer text in m_RFID_Buffer, pull out complete frames and skip repeats of
' the same ID within 5 seconds. They map the ID to a tool file, and leave their result in m_RFID,
' m_RFID_ToolFilename and clsMain.LastReadRFID. Me.Invoke then runs HandleRFIDReceive on the UI
' thread to act on that shared state. The same partial class also pre-creates dialog forms,
' restarts the beat timer, shuts down the controllers when the form closes, and opens a writable
' registry key under HKLM.
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits Form

#Region "Hardware und Protokolle"

#End Region

#Region "Controls auf dem Hauptscreen"
    ' Diese Objekte ersetzen die bestehende Klassen via google Code 

    'Diagnostic

    ' Temperatur Writer (Temperatur aktualisieren)

    ' Mould Doctor

    ' Bildansicht

    ' DMS

    ' Pannel Ansteuerung

    'NVC Steuerung

#End Region

#Region "Werkzeugansteuerung"

#End Region

#Region "RFID"

#End Region

#Region "Puffer Objekte zur Vermeidung der Speicherknappheit"
    ''' <summary>
    ''' Replaces the shared dialog instances in clsMain with new ones, so they exist before they are
    ''' first needed.
    ''' </summary>
    Private Sub BufferFormsEx()
        clsMain.frmLogin = New frmLogin
        clsMain.frmZoneDialog = New frmZoneDialog
        clsMain.frmTextValueInput = New frmTextValueInput
        clsMain.frmTest = New frmTest
    End Sub

    ''' <summary>
    ''' Windows Forms controls belong to the thread that creates them, so Me.Invoke runs
    ''' BufferFormsEx on this form's UI thread and blocks until it returns.
    ''' </summary>
    Private Sub ThreadBufferForms()
        
        Me.Invoke(New DelBufferForms(AddressOf BufferFormsEx))
    End Sub
#End Region


#Region "RFID Leser"
    Private Sub RFIDDataReceivedHandler(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)

        'Finden welcher Port... dieser ist erst bei paar ms mit 'sender' zugänglich--> Puffern
        Dim port As System.IO.Ports.SerialPort = CType(sender, System.IO.Ports.SerialPort)
        ' The array bound is the upper index, so B holds the bytes read + 1 and its last byte is
        ' never filled; the decoders use B.Length - 1 to leave it out.
        Dim B(port.BytesToRead) As Byte
        ' Read returns the count n actually read. ReDim to upper bound n keeps n+1 elements, so 3
        ' bytes read gives B a length of 4, and the decoders read indices 0 to 2.
        ReDim Preserve B(port.Read(B, 0, B.Length - 1))

        ' Fuer alle Platformen
        RFIDDataReciveAllPlatforms(port, B)

    End Sub

    Private Sub RFIDDataReciveAllPlatforms(ByVal sp As System.IO.Ports.SerialPort, ByVal B() As Byte)
        Dim HWReady As Boolean = False

        If Not (m_Hardware Is Nothing) Then
            HWReady = m_Hardware.DeviceReady
        End If

        If HWReady Then
            ' Detection runs only while the version is still 0, and the text piles up across calls
            ' so a header split over two chunks is still found. The V1 header is checked before
            ' the V2 marker.
            If (m_RFIDReaderVersion = 0) Then
                'Suchen ob RFID Reader V1 ist
                m_RFID_DetectionBuffer &= System.Text.Encoding.UTF8.GetString(B, 0, B.Length - 1)

                If (m_RFID_DetectionBuffer.IndexOf("Sellator RFID:") <> -1) Then
                    m_RFIDReaderVersion = 1
                Else
                    If (m_RFID_DetectionBuffer.IndexOf("FE>") <> -1) Then
                        m_RFIDReaderVersion = 2
                    End If
                End If
            End If

            ' Once detection has succeeded, the same chunk goes straight on to its decoder, so the
            ' bytes that revealed the version are parsed too.
            If (m_RFIDReaderVersion = 1) Then
                RFIDDataReceivedHandlerInternV1(B)
            Else
                If (m_RFIDReaderVersion = 2) Then
                    RFIDDataReceivedHandlerInternV2(sp, B)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Expects frames of the form "Sellator RFID:&lt;id&gt;" followed by a CR.
    ''' </summary>
    Private Sub RFIDDataReceivedHandlerInternV1(ByVal B() As Byte)
        If m_Hardware.DeviceReady Then
            m_RFIDReaderVersion = 1

            m_RFID_Buffer &= System.Text.Encoding.UTF8.GetString(B, 0, B.Length - 1)
            ' The header is searched in an upper-cased copy, so it matches in any letter case, but
            ' the ID is cut from the original buffer and keeps its own case.
            Dim Buf As String = m_RFID_Buffer.ToUpper

            Dim FoundHeaderPos As Integer = Buf.IndexOf("SELLATOR RFID:")

            ' Parsing waits for at least 14 characters, the header length. For example, "Sellator
            ' RFID:ABC" plus CR has the header at 0 and the CR at 17, so Substring(14, 3) gives
            ' "ABC".
            If m_RFID_Buffer.Length > 13 And m_RFID_Buffer.Length < 500 Then
                Dim FoundEndPos As Integer = Buf.IndexOf(vbCr, FoundHeaderPos + 14)
                If Not FoundHeaderPos = -1 And Not FoundEndPos = -1 Then
                    'Headerlücke 14=len(SELLATOR RFID:)
                    Buf = m_RFID_Buffer.Substring(FoundHeaderPos + 14, FoundEndPos - (FoundHeaderPos + 14))
                    'Cr weg?
                    m_RFID = Buf
                    ' A repeat of the last ID within 5 seconds returns here, before the UI handler
                    ' is invoked.
                    If (m_RFID <> "") Then

                        ' Doppeltes erkennen?
                        If (m_DoubleReading_RFID <> "") Then
                            If (m_DoubleReading_RFID = m_RFID) Then
                                If (Math.Abs(DateDiff(DateInterval.Second, Now(), m_DoubleReading_LastReadTime)) < 5) Then
                                    Return
                                End If
                            End If
                        End If

                        ' Neuer Tool auslesen
                        m_DoubleReading_LastReadTime = Now()
                        m_DoubleReading_RFID = m_RFID

                        m_RFID_ToolFilename = clsMain.Base.Tools.GetToolnameByRFID(m_RFID)
                        ' No tool is known for the ID: it is kept in LastReadRFID and m_RFID is
                        ' emptied, so HandleRFIDReceive takes the branch that offers to assign it
                        ' to the active tool.
                        If (m_RFID_ToolFilename = "") Then
                            clsMain.LastReadRFID = m_RFID
                            m_RFID = ""
                        Else
                            clsMain.LastReadRFID = ""
                        End If
                    End If
                    ' Clearing the whole buffer also drops any characters that arrived after the
                    ' CR.
                    m_RFID_Buffer = ""
                End If
            ElseIf m_RFID_Buffer.Length >= 500 Then
                m_RFID_Buffer = ""
                m_RFID = ""
                m_RFID_ToolFilename = ""
                clsMain.LastReadRFID = ""
            End If
            
            ' Runs for every chunk that gets this far, including chunks that do not yet complete a
            ' frame.
            Me.Invoke(New DelegateHandleRFIDReceive(AddressOf HandleRFIDReceive))
        End If

    End Sub

    ''' <summary>
    ''' Parses frames "FE&gt;KEY:VALUE#" from the reader and answers with "FE&lt;...#" lines written
    ''' to the same port.
    ''' </summary>
    Private Sub RFIDDataReceivedHandlerInternV2(ByRef sp As System.IO.Ports.SerialPort, ByVal B() As Byte)
        m_RFIDReaderVersion = 2

        ' The delegate for zone requests is created once and reused for every later call.
        If m_DelHandleRequestFromRFIDReader Is Nothing Then
            m_DelHandleRequestFromRFIDReader = New DelHandleRequestFromRFIDReader(AddressOf HandleRequestFromRFIDReader)
        End If

        If m_Hardware.DeviceReady Then
            ' m_RFID is emptied on each call, so only an ID frame parsed in this call reaches
            ' HandleRFIDReceive.
            m_RFID = ""
            'Diese Auswertung (~ FE>...#) wie oben ->  zu Verschliffen --- Pufferposition 5-7: '[cr]FE>'

            m_RFID_Buffer &= System.Text.Encoding.UTF8.GetString(B, 0, B.Length - 1)

            Dim FoundHeaderPos As Integer = m_RFID_Buffer.IndexOf("FE>")
            ' Parsing waits for at least 9 characters.
            If m_RFID_Buffer.Length > 8 And m_RFID_Buffer.Length < 499 Then

                Dim FoundEndPos As Integer = m_RFID_Buffer.IndexOf("#", FoundHeaderPos + 3)

                ' Works through every complete frame in the buffer. For "\rFE>ID:ABC#FE>ST:?#",
                ' the header is at 1 and the "#" at 10, giving Buf "ID:ABC". The rest, "FE>ST:?#",
                ' is handled in the next pass.
                Do While Not FoundHeaderPos = -1 And Not FoundEndPos = -1

                    Dim Buf As String = m_RFID_Buffer.Substring(FoundHeaderPos + 3, FoundEndPos - (FoundHeaderPos + 3))

                    'FE<ID:amk-10-1-1-12345#

                    Dim Fe() As String = Buf.Split(":"c)
                    ' Frames without a colon are skipped but still removed. Only Fe(1) is used, so
                    ' anything after a second colon is ignored.
                    If Fe.Length > 1 Then
                    Select Case Fe(0).ToUpper
                        Case "ID"
                            m_RFID = Fe(1)
                            If m_RFID <> "" Then
                                ' Doppeltes erkennen?
                                Dim DoubleTrim As Boolean = False
                                If (m_DoubleReading_RFID <> "") Then
                                    If (m_DoubleReading_RFID = m_RFID) Then
                                        ' Same 5-second repeat rule as V1, but here a repeat only
                                        ' skips this frame, and the loop goes on with the next
                                        ' one.
                                        If (Math.Abs(DateDiff(DateInterval.Second, Now(), m_DoubleReading_LastReadTime)) < 5) Then
                                            DoubleTrim = True
                                        End If
                                    End If
                                End If

                                If DoubleTrim = False Then
                                    ' Neuer Tool auslesen
                                    m_DoubleReading_LastReadTime = Now()
                                    m_DoubleReading_RFID = m_RFID

                                    m_RFID_ToolFilename = clsMain.Base.Tools.GetToolnameByRFID(m_RFID)
                                    If (m_RFID_ToolFilename = "") Then
                                        clsMain.LastReadRFID = m_RFID
                                        m_RFID = ""
                                    Else
                                        clsMain.LastReadRFID = ""
                                        ' A known ID is echoed back to the reader as its
                                        ' acknowledgement.
                                        sp.WriteLine("FE<ID:" & m_RFID & "#")
                                    End If

                                    If ((m_RFID <> "") Or (clsMain.LastReadRFID <> "")) Then
                                        
                                        ' Invoke is synchronous, so HandleRFIDReceive finishes
                                        ' before the next frame in the buffer is parsed.
                                        Me.Invoke(New DelegateHandleRFIDReceive(AddressOf HandleRFIDReceive))
                                    End If
                                End If
                            End If
                        Case "ST"
                            Select Case Fe(1).ToUpper
                                Case "ON"
                                    ' ON and OFF both reach HandleRequestFromRFIDReader, which
                                    ' presses the zone start button whatever the flag says. This
                                    ' mode check is what stops a request that would toggle the
                                    ' zones the wrong way.
                                    If (clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOff) Then
                                        Me.Invoke(m_DelHandleRequestFromRFIDReader, True)
                                    End If
                                Case "OFF"
                                    If (clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn) Then
                                        Me.Invoke(m_DelHandleRequestFromRFIDReader, False)
                                    End If
                                Case "?"
                                    ' "?" asks for the active tool's ID, which is sent back in an
                                    ' ID frame.
                                    sp.WriteLine("FE<ID:" & clsMain.Base.Tools.ActiveTool.RFID & "#")
                            End Select
                            ' After any ST frame, the current zone state is reported back to the
                            ' reader.
                            If clsMain.Base.SystemState.OperationMode = SellatorBase.eOperationMode.RegulationZonesOn Then
                                sp.WriteLine("FE<ST:ON#")
                            Else
                                sp.WriteLine("FE<ST:OFF#")
                            End If

                        Case "WR"
                            ' A WR frame stores the ID only for a user level of at least ulUser
                            ' and only on a tool without an ID, then confirms it with an ID frame.
                            If clsMain.Base.UserLevel >= SellatorBase.eUserLevel.ulUser Then
                                ' Auftauchende ID schreiben, nur wenn das aktuelle Werkzeug noch keine hat
                                If (clsMain.Base.Tools.ActiveTool.RFID = "") Then
                                    clsMain.Base.Tools.ActiveTool.RFID = Fe(1)
                                    sp.WriteLine("FE<ID:" & clsMain.Base.Tools.ActiveTool.RFID & "#")
                                End If
                            End If

                        Case "RD"
                            ' Nichts machen
                    End Select
                    End If

                    ' This drops the frame and anything before it, up to and including its "#".
                    m_RFID_Buffer = m_RFID_Buffer.Substring(FoundEndPos + 1)
                    ' If no further header is found, FoundHeaderPos is -1 and the loop ends,
                    ' leaving any partial text in the buffer for the next chunk.
                    FoundHeaderPos = m_RFID_Buffer.IndexOf("FE>")
                    If FoundHeaderPos <> -1 Then
                        FoundEndPos = m_RFID_Buffer.IndexOf("#", FoundHeaderPos + 3)
                    End If

                Loop
            ElseIf m_RFID_Buffer.Length >= 500 Then
                ' A buffer of 500 characters or more is thrown away.
                m_RFID_Buffer = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' ZoneOnOff is not read; the call behaves like a press of btnZoneStart.
    ''' </summary>
    Private Sub HandleRequestFromRFIDReader(ByVal ZoneOnOff As Boolean)
        HandleActions(btnZoneStart, Nothing)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and consumes the state the decoders left behind: m_RFID and
    ''' m_RFID_ToolFilename for a known tool, and clsMain.LastReadRFID for an unknown ID.
    ''' </summary>
    Private Sub HandleRFIDReceive()
        picRSxxxReceive.Visible = True

        If Not (m_RFID = "") Then

            Dim HandleNewTool As Boolean = False

            ' Tools are only switched while the zones are off or diagnosis is stopped. In other
            ' modes, m_RFID is left as it is.
            Select Case clsMain.Base.SystemState.OperationMode
                Case SellatorBase.eOperationMode.RegulationZonesOff, SellatorBase.eOperationMode.DiagnoseStopped
                    ' With the diagnostic dialog open, the tool file is handed to that dialog
                    ' instead of being loaded here.
                    If m_DiagnosticDialog.Visible Then
                        m_DiagnosticDialog.EnableRFIDLoad(m_RFID_ToolFilename)
                    Else
                        HandleNewTool = True
                    End If
            End Select

            If (HandleNewTool) Then

                ' Set before the active tool is replaced with the tool loaded from the matching
                ' file.
                m_IgnoreNewToolDetection = True
                clsMain.Base.Tools.ActiveTool = clsMain.Base.Tools.GetLocalToolByFilename(m_RFID_ToolFilename)
                HandleToolSwitch()

                ' A V1 reader has no way to request the zones, so the user is asked here. A V2
                ' reader sends ST frames instead.
                If Not m_RFIDReaderVersion = 2 Then 'Bei Reader V2 wird die Abfrage von der Buchse gemacht
                    If Not m_DisplayMode = eDisplayMode.dmMouldDoctor Then ' 19.01.2012 Nur auffragen wenn nicht im Mould doctor
                        Dim msp As New frmMessageBox
                        If (msp.ShowMessageBox("RFID: " & clsMain.Base.Tools.ActiveTool.Name, clsMain.Base.Language.GetText("msgRFID2", "Zonen einschalten?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                            HandleActions(btnZoneStart, Nothing)
                        End If
                    End If
                End If
                m_RFID = ""
                m_RFID_ToolFilename = ""
            End If
        Else

            ' Tool im Moment: Wenn Rfid leer ist, LastReadRFID vom Benutzer abfragen
            Select Case clsMain.Base.SystemState.OperationMode
                Case SellatorBase.eOperationMode.RegulationZonesOff, SellatorBase.eOperationMode.DiagnoseStopped
                    ' The offer to store the ID appears only when the active tool has no ID yet,
                    ' the reader is not V2 and the user level is at least ulUser.
                    If clsMain.Base.Tools.ActiveTool.RFID = "" And clsMain.LastReadRFID <> "" Then
                        If Not m_RFIDReaderVersion = 2 Then 'Bei Reader V2 wird die Abfrage von der Buchse gemacht
                            If clsMain.Base.UserLevel >= SellatorBase.eUserLevel.ulUser Then
                                Dim msp As New frmMessageBox
                                If (msp.ShowMessageBox("RFID", clsMain.Base.Language.GetText("msgRFID1", "Gelesene ID für das aktuelle Werkzeug übernehmen?"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                                    clsMain.Base.Tools.ActiveTool.RFID = clsMain.LastReadRFID
                                End If
                            End If
                        End If
                    End If
                    ' In these two modes the pending ID is dropped whatever the answer. In other
                    ' modes it is kept.
                    clsMain.LastReadRFID = "" 'Last read rfid immer löschen sofern in frmMain gelesen wurde
            End Select

            If m_DiagnosticDialog.Visible = True Then
                m_DiagnosticDialog.EnableRFIDLoad("")
            End If
            m_RFID = ""
            m_RFID_ToolFilename = ""
        End If
    End Sub
#End Region

#Region "Close Befehle"
    ''' <summary>
    ''' Turning Enabled off and back on starts the beat timer's interval again from now.
    ''' </summary>
    Public Sub ResetTimer()
        m_TimerSystemBeat.Enabled = False ' A Timer must be disabled before it can be re-Enabled.
        m_TimerSystemBeat.Enabled = True
    End Sub


    ''' <summary>
    ''' Shuts down the NVS controller and closes the Ethernet and serial client protocols, each only
    ''' if it was created.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        If Not (m_Hardware.NVSController Is Nothing) Then
            m_Hardware.NVSController.ShutDown()
        End If
        If Not (m_ClientProtocolEthernet Is Nothing) Then
            m_ClientProtocolEthernet.Close()
        End If
        If Not (m_ClientProtocolSerial Is Nothing) Then
            m_ClientProtocolSerial.Close()
        End If
    End Sub
#End Region

#Region "Registry"
    ''' <summary>
    ''' Creates the key under HKLM when it is missing, closing that handle at once, then opens it
    ''' with write access. The returned key belongs to the caller, who has to close it.
    ''' </summary>
    Private Function CreateAndGetRegKeyWritable(ByVal Keyname) As RegistryKey
        Dim ExistingKey As RegistryKey = Registry.LocalMachine.OpenSubKey(Keyname)
        If (ExistingKey Is Nothing) Then
            Registry.LocalMachine.CreateSubKey(Keyname).Close()
        Else
            ExistingKey.Close()
        End If

        Return Registry.LocalMachine.OpenSubKey(Keyname, True)
    End Function

#End Region
End Class
