' Holds the main form's control fields, its disposal, its constructor and the state it keeps for
' protocol clients, RFID reading, timers, display views and tool and system state. The constructor
' builds the designer controls first. It then creates five interface helper objects and a
' diagnostic dialog, each given this form. Last, it subscribes to two events reached through
' clsMain.Base. Fields declared WithEvents let handlers in this class bind to their events with
' Handles clauses.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.VisualBasic.DateAndTime

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only components held in the designer container are released, and only on an explicit
        ' Dispose (disposing True) rather than from a finalizer. The base form is disposed in
        ' either case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, assigning a new instance to a field moves
    ''' any Handles handlers onto that instance, and setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents btnZoneStart As SellatorButton
    Friend WithEvents btnDeviceStop As SellatorButton
    Friend WithEvents btnTool As SellatorButton
    Friend WithEvents btnSystem As SellatorButton
    Friend WithEvents labBoostTimer As SellatorLabel
    Friend WithEvents btnBoost As SellatorButton
    Friend WithEvents btnReduction As SellatorButton
    Friend WithEvents labReductionTimer As SellatorLabel
    Friend WithEvents labZones As SellatorLabel
    Friend WithEvents labDevice As SellatorLabel
    Friend WithEvents Label1 As SellatorLabel
    Friend WithEvents Label2 As SellatorLabel
    Friend WithEvents btnDisplayLeft As SellatorButton
    Friend WithEvents btnDisplayRight As SellatorButton
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents SellatorStatusbar As Sellator.SellatorStatusbar
    Friend WithEvents labLevel As SellatorLabel
    Friend WithEvents btnLogin As SellatorButton
    Friend WithEvents labPower As SellatorLabel
    Friend WithEvents labPowerValue As SellatorLabel
    Friend WithEvents labSWVersion As SellatorLabel
    Friend WithEvents btnHelp As SellatorButton
    Friend WithEvents labLevelInfo As SellatorLabel
    Friend WithEvents panLeftDefault As System.Windows.Forms.Panel
    Friend WithEvents panLeftDiag As System.Windows.Forms.Panel
    Friend WithEvents btnProtocol As SellatorButton
    Friend WithEvents labPowerValueDiag As SellatorLabel
    Friend WithEvents labPower2 As SellatorLabel
    Friend WithEvents labCurrentValueL1 As SellatorLabel
    Friend WithEvents Label3 As SellatorLabel
    Friend WithEvents labCurrentValueL3 As SellatorLabel
    Friend WithEvents Label7 As SellatorLabel
    Friend WithEvents labCurrentValueL2 As SellatorLabel
    Friend WithEvents Label5 As SellatorLabel
    Friend WithEvents panRightDiag As System.Windows.Forms.Panel
    Friend WithEvents btnDiagStop As SellatorButton
    Friend WithEvents Label4 As SellatorLabel
    Friend WithEvents labDiagStop As SellatorLabel
    Friend WithEvents btnDiagStart As SellatorButton
    Friend WithEvents panRightDefault As System.Windows.Forms.Panel
    Friend WithEvents panLeftTempWriter As System.Windows.Forms.Panel
    Friend WithEvents picRSxxxReceive As System.Windows.Forms.PictureBox
    Friend WithEvents picRSxxxSend As System.Windows.Forms.PictureBox
    Friend WithEvents btnCurveExport As SellatorButton
    Friend WithEvents panBackgroundDiag As System.Windows.Forms.Panel
    Friend WithEvents panBoostReduction As System.Windows.Forms.Panel
    Friend WithEvents panCommonInfo As System.Windows.Forms.Panel
    Friend WithEvents panLeftNVS As System.Windows.Forms.Panel
    Friend WithEvents btnNVSManual As SellatorButton
    Friend WithEvents picOPCUA As System.Windows.Forms.PictureBox
    Friend WithEvents picRSxxxDebug0 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTempWriterZoomInX As SellatorButton
    Friend WithEvents btnTempWriterZoomOutY As SellatorButton
    Friend WithEvents btnTempWriterZoomInY As SellatorButton
    Friend WithEvents btnTempWriterDetails As SellatorButton
    Friend WithEvents btnTempWriterZoomOutX As SellatorButton
    Friend WithEvents labTempYRange As SellatorLabel
    Friend WithEvents labNVSStatus As SellatorLabel
    Friend WithEvents labNVSStatusText As SellatorLabel
    Friend WithEvents btnNVSAcknowledge As SellatorButton
    Friend WithEvents PanelLeftDMS As System.Windows.Forms.Panel
    Friend WithEvents btnSelect As SellatorButton
    Friend WithEvents btnDMSSelect As SellatorButton
    Friend WithEvents btnDMSback As SellatorButton
    Friend WithEvents btnDMSExport As SellatorButton
    Friend WithEvents labDMSVersion As SellatorLabel
    Friend WithEvents btnToolDiag As SellatorButton
    Friend WithEvents Label3SecOffDiag As SellatorLabel
    Friend WithEvents labNVSPostPressure As SellatorLabel
    Friend WithEvents labNVSCycleStart As SellatorLabel
    Friend WithEvents btnExtraDebug As SellatorButton
    Friend WithEvents labKilowattHours As SellatorLabel

#Region "Class Declaration"

#Region "Member Declarations"

    ' This write lock is for forms, COM stuff that belongs together and should not 
    ' be interrupted by other forms
    ' if needed in multiple procedure declare a private constant open within high level callers, 
    ' protect m_ClientProtocolSerial and m_ClientProtocolEthernet comunication as Form wide protection
    Private WithEvents m_ClientProtocolSerial As IProtocol
    ''' <summary>
    ''' Both clients are typed only by the IProtocol interface, so either field can hold any
    ''' implementation. Their events reach this class through Handles clauses.
    ''' </summary>
    Private WithEvents m_ClientProtocolEthernet As IProtocol
#End Region

#Region "Delegate Declarations"

    'Define Delegate to subroutine
    Private m_DelHandleRequestFromDevice As DelHandleRequestFromDevice
#End Region

    ''' <summary>
    ''' Typed as plain Object and Nothing until assigned. If it is used as a SyncLock target, it
    ''' must be set first, since SyncLock on Nothing throws.
    ''' </summary>
    Private m_InterfaceLockObject As Object

#Region "Event Handlers Embedded Applications"

    ' No elements yet
#End Region

#End Region

#Region "Class Implementation"


#Region "wince 4.x screen shot"

    Private m_ScreenShotCounter As Integer

    ''' <summary>
    ''' Platform invoke declaration of BitBlt from coredll.dll, the Windows CE system library. It
    ''' copies an nWidth by nHeight block from the source device context at (nXSrc, nYSrc) to the
    ''' destination at (nXDest, nYDest), combines pixels by the raster operation in dwRop, and
    ''' returns False on failure.
    ''' </summary>
    Public Declare Function BitBlt Lib "coredll.dll" (ByVal hdc As IntPtr, _
       ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, _
       ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
       ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

#End Region


#Region "Member Declarations"

    Private m_LastZoneCount As Integer ' Used to detect whether zone count was zero or != zero in order to change visibility state of lamp for ZONESTART button.

    Private m_EthDebugStatus As Integer
    ''' <summary>
    ''' Typed as Object, so under Option Strict On any use of its contents needs an explicit cast.
    ''' </summary>
    Private m_ForceConfig As Object


#End Region


    Private m_FormularBufferThread As Thread

#Region "Declarations and Instantiations"


    '  Format for storing auto save data:
    '    2 byte		wYear; 
    '    1 byte		wMonth; 
    '    1 byte		wDay; 
    '    1 byte		wHour; 
    '    1 byte		wMinute; 
    '    1 byte		wSecond; 
    '    2 byte		wMilliseconds; 
    '    char		filename[cSzFilename]; 
    Private m_Buffer As Bitmap
    Private m_ShutdownCounterFlag As Integer ' used to distict from power coming from outside or from DEV1 -> DEV0
    ''' <summary>
    ''' A DateTime field starts at DateTime.MinValue, so until it is assigned, any elapsed-time
    ''' check against it yields a very large interval.
    ''' </summary>
    Private m_LastSystemSave As DateTime
    Private m_SystemBeatToggle As Boolean
    Private m_IdentifyDeviceCounter As Integer
    Private m_IgnoreDiagHighCurrent As Boolean
    Private m_IgnoreNewToolDetection As Boolean

#End Region

#Region "RFID-Reader"

#Region "Deklaration M7 protocol RFID"

    'Definition of m7 for Dual RFID Reader protocol:
    'This protocol specifies the Transfer-Layer with the following Transfer-States: 

    '           0:none   
    '           1:Address&Length, 
    '           2:Data, 
    '           3:Checksum or ACK/NACK

    'This protocol specifies the Application-Layer

#End Region

    ''' <summary>
    ''' ReadOnly fields can be assigned only in the constructor, so these five interface objects
    ''' stay fixed for the form's lifetime.
    ''' </summary>
    Private ReadOnly m_SellatorModbus As SellatorModbus
    Private ReadOnly m_Fanuc As FANUC
    Private ReadOnly m_Arburg As Arburg
    Private ReadOnly m_Elotech As Elotech
    Private ReadOnly m_Engel As Engel

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist before any helper that receives Me is
    ''' built. Subscribing to the events last means a raised event already finds all helpers and the
    ''' dialog created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_SellatorModbus = New SellatorModbus(Me)
        m_Fanuc = New FANUC(Me)
        m_Arburg = New Arburg(Me)
        m_Elotech = New Elotech(Me)
        m_Engel = New Engel(Me)
        ' The dialog is created once here and kept in m_DiagnosticDialog for the life of the form.
        m_DiagnosticDialog = New frmDiagnosticDialog(Me)
        ' AddHandler on objects reached through clsMain.Base makes those sources hold a reference
        ' to this form's handlers. This keeps the form reachable while they live unless the
        ' handlers are removed.
        AddHandler clsMain.Base.OPCUAAction, AddressOf HandleOPCUAActionInvoker
        AddHandler clsMain.Base.ToolClient.ToolClientEvent, AddressOf ToolClientEventHandler
    End Sub

    ' RFID Reader
    Private m_RFIDPorts() As System.IO.Ports.SerialPort
    Private m_RFID As String
    Private m_RFID_ToolFilename As String 'Tool filename that matches RFID
    ''' <summary>
    ''' These String fields start as Nothing rather than empty. VB's = operator treats Nothing as
    ''' equal to an empty string, but member calls such as Length on them throw.
    ''' </summary>
    Private m_RFID_Buffer As String
    Private m_RFID_DetectionBuffer As String
    Private m_RFIDReaderVersion As Integer

    Private m_DelHandleRequestFromRFIDReader As DelHandleRequestFromRFIDReader
    Private m_DoubleReading_RFID As String                  'RFID from the last reading
    ''' <summary>
    ''' A Date field starts at Date.MinValue, so the first comparison against this time always looks
    ''' like a long gap since the last reading.
    ''' </summary>
    Private m_DoubleReading_LastReadTime As Date            'time of last reading in 'new tool mode'
    Private m_frmWaitFor As frmWaitFor
    ''' <summary>The tool client's requests that ended, less those whose wait began.</summary>
    Private m_ToolClientEnded As Integer

    Private m_RFIDThread As Thread
    Private m_WaitForm As frmWaitFor

#End Region

#Region "Properties"

    ''' <summary>
    ''' Assigning a new device or CAN process object rewires the Handles handlers to it. Setting the
    ''' field to Nothing stops its events from reaching this form.
    ''' </summary>
    Private WithEvents m_Hardware As Device

    Private WithEvents m_CanProcess As CANProcess
    ''' <summary>
    ''' Dim at class level declares a Private field, the same access as its neighbours.
    ''' </summary>
    Dim WithEvents m_TimerSystemBeat As System.Windows.Forms.Timer
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
    ''' directly without Invoke.
    ''' </summary>
    Private WithEvents m_StartUpTimer As System.Windows.Forms.Timer
    Private WithEvents m_PowerCutOffTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' The view objects are WithEvents, so replacing one, for example on a change of display,
    ''' carries its Handles handlers along.
    ''' </summary>
    Private WithEvents m_SellatorGridMain As SellatorGrid
    Private WithEvents m_SellatorBoxMain As SellatorBox
    Private WithEvents m_SellatorDiagnose As SellatorDiagnose
    Private WithEvents m_SellatorTempWriter As SellatorTempWriter
    Private WithEvents m_SellatorMouldDoctor As SellatorMouldDoctor
    Private WithEvents m_SellatorPictureView As SellatorPictureView
    Private WithEvents m_SellatorDMS As SellatorDMS
    Private WithEvents m_PannelSelect As frmPannelSelect

#End Region

    Private m_DiagnosticDialog As frmDiagnosticDialog


    Private WithEvents m_SellatorNVSCtrl As SellatorNVCCtrl
    ''' <summary>
    ''' Dim makes this Private. It holds the zero value of eDisplayMode until assigned.
    ''' </summary>
    Dim m_DisplayMode As eDisplayMode




#Region "Local database for FEM-Systems and FEM-System setups."


#Region "NVS" 'Objects unterbringen

    Private WithEvents m_Tools As Tools
    ''' <summary>
    ''' Friend rather than Private, so code elsewhere in the assembly can read or replace the system
    ''' state. Being WithEvents, a replacement keeps this form's Handles handlers attached.
    ''' </summary>
    Friend WithEvents m_SystemState As SystemState
#End Region

#End Region

#Region "Inventor"


#End Region

#End Region

End Class
