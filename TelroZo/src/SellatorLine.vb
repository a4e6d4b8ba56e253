''' <summary>
''' Separator line of the settings pages, filled with its ForeColor.
''' </summary>
Public Class SellatorLine
    Inherits Control

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Using LineBrush As New SolidBrush(Me.ForeColor)
            e.Graphics.FillRectangle(LineBrush, Me.ClientRectangle)
        End Using
    End Sub

End Class
