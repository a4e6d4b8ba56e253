Public Class SellatorForm
	Inherits System.Windows.Forms.Form

	Private Once As Boolean = True

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		' Base painting runs first, so Paint handlers draw beneath the white frame.
		MyBase.OnPaint(e)
		Dim P As New System.Drawing.Pen(System.Drawing.Color.White, 5)
		With e.Graphics
			.DrawRectangle(P, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
		End With
		' A new pen is created on every paint, so release it each time.
		P.Dispose()
	End Sub

	Public Sub New()
		' Windows CE shows a form where Location says; the desktop picks its own place unless told so.
		StartPosition = FormStartPosition.Manual
	End Sub

	Protected Sub SellatorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
	End Sub

End Class
