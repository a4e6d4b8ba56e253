Option Strict Off
Option Explicit On

Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'UPGRADE_WARNING: Der Ereignishandler SellatorButton.StartCurrentMeasurement kann hinzugefügt werden als: Private Sub SellatorButton.StartCurrentMeasurement(sender As Object, e As EventArgs) Verarbeitet btnZoneStart.StartCurrentMeasurement
    'UPGRADE_WARNING: Der Ereignishandler SellatorButton.StoppCurrentMeasurement kann hinzugefügt werden als: Private Sub SellatorButton.StoppCurrentMeasurement(sender As Object, e As EventArgs) Verarbeitet btnZoneStart.StoppCurrentMeasurement

    ' Diese Variable verkörpert die auszuführenden Aktivitäten zur Sicherheitsanalyse

    'Wird jede Sekunde getriggert und stoßt dann z. B. alle Updates für das Userinterface an

    'Dieser Timer löst typischerweise beim Start des Devices einmalig aus. Solange er aktiv ist, wird das StartUpFlag
    'in der statusBar angezeigt. 

End Class
