<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageBox
    Inherits SellatorForm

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
        Me.HeaderMsgBox = New Sellator.SellatorHeader
        Me.labMessage = New Sellator.SellatorLabel
        Me.btnYes = New Sellator.SellatorButton
        Me.btnOK = New Sellator.SellatorButton
        Me.btnNo = New Sellator.SellatorButton
        Me.TimerAutoClose = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'HeaderMsgBox
        '
        Me.HeaderMsgBox.GroupText = ""
        Me.HeaderMsgBox.Location = New System.Drawing.Point(3, 3)
        Me.HeaderMsgBox.Name = "HeaderMsgBox"
        Me.HeaderMsgBox.Size = New System.Drawing.Size(495, 35)
        Me.HeaderMsgBox.TabIndex = 0
        Me.HeaderMsgBox.Text = "MessageBoxTitel"
        '
        'labMessage
        '
        Me.labMessage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMessage.ForeColor = System.Drawing.Color.White
        Me.labMessage.Location = New System.Drawing.Point(13, 47)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(477, 48)
        Me.labMessage.Text = "Message Line 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Message Line 2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.labMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnYes
        '
        Me.btnYes.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnYes.Checked = False
        Me.btnYes.ClickDelay = 0
        Me.btnYes.DesignTimeVisible = 0
        Me.btnYes.DesktopCompatible = 0
        Me.btnYes.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnYes.Location = New System.Drawing.Point(120, 107)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(60, 60)
        Me.btnYes.TabIndex = 2
        Me.btnYes.Text = "Ja"
        Me.btnYes.UserActiveImage = Nothing
        Me.btnYes.UserDisableImage = Nothing
        Me.btnYes.UserPassivImage = Nothing
        '
        'btnOK
        '
        Me.btnOK.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnOK.Checked = False
        Me.btnOK.ClickDelay = 0
        Me.btnOK.DesignTimeVisible = 0
        Me.btnOK.DesktopCompatible = 0
        Me.btnOK.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(223, 107)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 60)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Tag = ""
        Me.btnOK.Text = "OK"
        Me.btnOK.UserActiveImage = Nothing
        Me.btnOK.UserDisableImage = Nothing
        Me.btnOK.UserPassivImage = Nothing
        '
        'btnNo
        '
        Me.btnNo.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnNo.Checked = False
        Me.btnNo.ClickDelay = 0
        Me.btnNo.DesignTimeVisible = 0
        Me.btnNo.DesktopCompatible = 0
        Me.btnNo.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnNo.Location = New System.Drawing.Point(327, 107)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(60, 60)
        Me.btnNo.TabIndex = 4
        Me.btnNo.Text = "Nein"
        Me.btnNo.UserActiveImage = Nothing
        Me.btnNo.UserDisableImage = Nothing
        Me.btnNo.UserPassivImage = Nothing
        '
        'TimerAutoClose
        '
        Me.TimerAutoClose.Interval = 1200
        '
        'frmMessageBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(502, 177)
        Me.ControlBox = False
        Me.Controls.Add(Me.HeaderMsgBox)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.labMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMessageBox"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderMsgBox As SellatorHeader
    Friend WithEvents labMessage As SellatorLabel
    Friend WithEvents btnYes As SellatorButton
    Friend WithEvents btnOK As SellatorButton
    Friend WithEvents btnNo As SellatorButton
    Friend WithEvents TimerAutoClose As System.Windows.Forms.Timer
End Class
