''' <summary>
''' Separator line of the settings pages, filled with its ForeColor.
''' </summary>
Public Class SellatorLine
    Inherits Control

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.FillRectangle(New SolidBrush(Me.ForeColor), Me.ClientRectangle)
    End Sub

End Class
