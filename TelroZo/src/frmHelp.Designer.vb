<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelp
    Inherits Sellator.SellatorForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnExit = New Sellator.SellatorButton()
        Me.picHelp = New System.Windows.Forms.PictureBox
        Me.panMain = New System.Windows.Forms.Panel
        Me.HeaderHelp = New Sellator.SellatorHeader()
        Me.btnUp = New Sellator.SellatorButton()
        Me.btnDown = New Sellator.SellatorButton()
        Me.labHelpNotFound = New Sellator.SellatorLabel()
        Me.panMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Location = New System.Drawing.Point(459, 368)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'picHelp
        '
        Me.picHelp.Location = New System.Drawing.Point(3, 3)
        Me.picHelp.Name = "picHelp"
        Me.picHelp.Size = New System.Drawing.Size(354, 298)
        '
        'panMain
        '
        Me.panMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panMain.Controls.Add(Me.picHelp)
        Me.panMain.Controls.Add(Me.labHelpNotFound)
        Me.panMain.Location = New System.Drawing.Point(7, 47)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(441, 381)
        '
        'HeaderHelp
        '
        Me.HeaderHelp.GroupText = ""
        Me.HeaderHelp.Location = New System.Drawing.Point(7, 10)
        Me.HeaderHelp.Name = "HeaderHelp"
        Me.HeaderHelp.Size = New System.Drawing.Size(512, 31)
        Me.HeaderHelp.TabIndex = 3
        Me.HeaderHelp.Tag = "HeaderHelp"
        Me.HeaderHelp.Text = "Help"
        '
        'btnUp
        '
        Me.btnUp.ButtonType = Sellator.SellatorButton.eButtonType.btHelpUp
        Me.btnUp.DesignTimeVisible = 0
        Me.btnUp.DesktopCompatible = 0
        Me.btnUp.Enabled = False
        Me.btnUp.Location = New System.Drawing.Point(461, 50)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(50, 75)
        Me.btnUp.TabIndex = 4
        Me.btnUp.UserActiveImage = Nothing
        Me.btnUp.UserDisableImage = Nothing
        Me.btnUp.UserPassivImage = Nothing
        '
        'btnDown
        '
        Me.btnDown.ButtonType = Sellator.SellatorButton.eButtonType.btHelpDown
        Me.btnDown.DesignTimeVisible = 0
        Me.btnDown.DesktopCompatible = 0
        Me.btnDown.Location = New System.Drawing.Point(462, 132)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(50, 75)
        Me.btnDown.TabIndex = 5
        Me.btnDown.UserActiveImage = Nothing
        Me.btnDown.UserDisableImage = Nothing
        Me.btnDown.UserPassivImage = Nothing
        '
        'labHelpNotFound
        '
        Me.labHelpNotFound.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labHelpNotFound.ForeColor = System.Drawing.Color.White
        Me.labHelpNotFound.Location = New System.Drawing.Point(9, 10)
        Me.labHelpNotFound.Name = "labHelpNotFound"
        Me.labHelpNotFound.Size = New System.Drawing.Size(421, 55)
        Me.labHelpNotFound.Tag = "labHelpNotFound"
        Me.labHelpNotFound.Text = "Hilfedatei nicht gefunden"
        '
        'frmHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(524, 437)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.HeaderHelp)
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.btnExit)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmHelp"
        Me.panMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As SellatorButton
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents HeaderHelp As SellatorHeader
    Friend WithEvents btnUp As SellatorButton
    Friend WithEvents btnDown As SellatorButton
    Friend WithEvents labHelpNotFound As SellatorLabel
End Class
