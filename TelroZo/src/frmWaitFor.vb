Public Class frmWaitFor
    'This is the platypus of Forms. The only supposed application will be
    'a form that should be shown, when UI element are not accessable.
    'this should be a simple Wait-Symbol

    Private WithEvents m_ShowTimer As New Windows.Forms.Timer
    Private WithEvents m_BackupCloseTimer As New Windows.Forms.Timer
    Private m_CountDown As Int32 = 150

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - Me.Width / 2, (Screen.PrimaryScreen.Bounds.Height / 2) - Me.Height / 2)
        m_ShowTimer.Interval = 1000
        m_BackupCloseTimer.Interval = 100

        AddHandler clsMain.Base.ToolClient.ToolClientEvent, AddressOf ToolClientEventHandler

    End Sub

    Private m_done As Boolean = False

    Private Sub ToolClientEventHandler(ByVal WaitTime As Integer)
        If WaitTime <= 0 Then
            ' Completion is only flagged here. The timers poll it and close the form.
            m_done = True
        End If
    End Sub

    Public Sub ShowDelayed(ByVal WaitTimeIn100MS As Integer)

        m_CountDown = WaitTimeIn100MS
        m_ShowTimer.Enabled = True
        ' Starts far off-screen so the modal dialog stays invisible until the first show tick, one
        ' second later, centres it. ShowDialog blocks until Close.
        Me.Left = -16500
        Me.ShowDialog()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

    End Sub

    Private Sub TimerShow() Handles m_ShowTimer.Tick

        If m_done Then
            Close()
            m_ShowTimer.Enabled = False
            m_BackupCloseTimer.Enabled = False
            Return
        End If
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - Me.Width / 2, (Screen.PrimaryScreen.Bounds.Height / 2) - Me.Height / 2)
        m_ShowTimer.Enabled = False
        m_BackupCloseTimer.Enabled = True

    End Sub

    Private Sub BackupCloseTimer() Handles m_BackupCloseTimer.Tick
        ' Counts 100 ms ticks after that first second. WaitTimeIn100MS = 150 gives 15 s before the
        ' action is cancelled.
        m_CountDown -= 1
        If m_CountDown <= 0 Then
            Try
                ' Cancel failures are swallowed so the form still closes.
                clsMain.Base.ToolClient.CancelAction()
            Catch ex As Exception
            End Try
        End If
        If m_done Or m_CountDown <= 0 Then
            Me.Close()
        End If

    End Sub

    Private Sub frmWaitFor_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed, Me.Disposed
        m_BackupCloseTimer.Enabled = False
        m_ShowTimer.Enabled = False
        m_CountDown = -1
        RemoveHandler clsMain.Base.ToolClient.ToolClientEvent, AddressOf ToolClientEventHandler
    End Sub

End Class
