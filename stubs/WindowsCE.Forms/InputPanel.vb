' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of Windows CE.
' There is no soft keyboard here: it only keeps whether it is shown, with the members SplashScreen uses.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Property Enabled As Boolean
    End Class

End Namespace
