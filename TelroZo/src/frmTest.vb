''' <summary>
''' Test form that frmMain keeps buffered in clsMain.frmTest. No member of it is used.
''' </summary>
Public Class frmTest
    Inherits SellatorForm

End Class
