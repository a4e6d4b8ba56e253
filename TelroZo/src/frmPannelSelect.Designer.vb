<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPannelSelect
    Inherits SellatorForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panTiles = New System.Windows.Forms.Panel()
        Me.HeaderPannelSelect = New SellatorHeader()
        Me.SuspendLayout()
        '
        'panTiles
        '
        Me.panTiles.Location = New System.Drawing.Point(12, 44)
        Me.panTiles.Name = "panTiles"
        Me.panTiles.Size = New System.Drawing.Size(662, 348)
        Me.panTiles.Visible = False
        '
        'HeaderPannelSelect
        '
        Me.HeaderPannelSelect.GroupText = ""
        Me.HeaderPannelSelect.Location = New System.Drawing.Point(3, 3)
        Me.HeaderPannelSelect.Name = "HeaderPannelSelect"
        Me.HeaderPannelSelect.Size = New System.Drawing.Size(674, 35)
        Me.HeaderPannelSelect.TabIndex = 0
        Me.HeaderPannelSelect.Text = "Schnellauswahl"
        '
        'frmPannelSelect
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(681, 406)
        Me.ControlBox = False
        Me.Controls.Add(Me.HeaderPannelSelect)
        Me.Controls.Add(Me.panTiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmPannelSelect"
        Me.Text = "frmPannelSelect"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panTiles As System.Windows.Forms.Panel
    Friend WithEvents HeaderPannelSelect As SellatorHeader
End Class
