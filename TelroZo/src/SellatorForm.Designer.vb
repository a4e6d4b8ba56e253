Partial Class SellatorForm

	Private Sub InitializeComponent()
		Me.SuspendLayout()
		'
		'SellatorForm
		'
		Me.ResumeLayout(False)

	End Sub

End Class
