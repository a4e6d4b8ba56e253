' Progress dialog of the OPC UA board update, shown by frmUpdate.btnUpdate_Click: shows the updater's
' Progress and closes once it is done or has failed.
Public Class frmOPCUpdater
    Private m_Updater As OPCUAUpdater

    Public Sub New(ByVal Updater As OPCUAUpdater)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_Updater = Updater
    End Sub

    Private Sub tmrProgress_Tick(sender As System.Object, e As System.EventArgs) Handles tmrProgress.Tick
        pbProgress.Value = m_Updater.Progress
        If m_Updater.isDone() Or m_Updater.isFailed() Then
            tmrProgress.Enabled = False
            Me.Close()
        End If
    End Sub
End Class
