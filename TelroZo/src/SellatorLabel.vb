''' <summary>
''' Text label of the dialogs. Language.TranslateForm replaces its Text with the text named by its
''' Tag.
''' </summary>
Public Class SellatorLabel
    Inherits Label

    ''' <summary>
    ''' At runtime the size is scaled by GlobalScale.Width, like the other Sellator controls.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            If clsMain.IsDesignTime OrElse clsMain.GlobalScale = Nothing Then
                MyBase.Font = value
            Else
                MyBase.Font = New Font(value.Name, value.Size * clsMain.GlobalScale.Width, value.Style)
            End If
        End Set
    End Property

End Class
