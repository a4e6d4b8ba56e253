<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyMessageBox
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
        Me.btnNo = New SellatorButton()
        Me.btnCancel = New SellatorButton()
        Me.btnYes = New SellatorButton()
        Me.labMessage = New SellatorLabel()
        Me.HeaderMsgBox = New SellatorHeader()
        Me.chkOverrideAllFiles = New SellatorCheckBox()
        Me.labOverrideAllFiles = New SellatorLabel()
        Me.SuspendLayout()
        '
        'btnNo
        '
        Me.btnNo.ButtonType = SellatorButton.eButtonType.btSmallEmpty
        Me.btnNo.Checked = False
        Me.btnNo.ClickDelay = 0
        Me.btnNo.DesignTimeVisible = 0
        Me.btnNo.DesktopCompatible = 0
        Me.btnNo.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnNo.Location = New System.Drawing.Point(234, 113)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(60, 60)
        Me.btnNo.Text = "Nein"
        Me.btnNo.UserActiveImage = Nothing
        Me.btnNo.UserDisableImage = Nothing
        Me.btnNo.UserPassivImage = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.ButtonType = SellatorButton.eButtonType.btSmallEmpty
        Me.btnCancel.Checked = False
        Me.btnCancel.ClickDelay = 0
        Me.btnCancel.DesignTimeVisible = 0
        Me.btnCancel.DesktopCompatible = 0
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(332, 114)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 60)
        Me.btnCancel.Tag = ""
        Me.btnCancel.Text = "Abr."
        Me.btnCancel.UserActiveImage = Nothing
        Me.btnCancel.UserDisableImage = Nothing
        Me.btnCancel.UserPassivImage = Nothing
        '
        'btnYes
        '
        Me.btnYes.ButtonType = SellatorButton.eButtonType.btSmallEmpty
        Me.btnYes.Checked = False
        Me.btnYes.ClickDelay = 0
        Me.btnYes.DesignTimeVisible = 0
        Me.btnYes.DesktopCompatible = 0
        Me.btnYes.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.btnYes.Location = New System.Drawing.Point(138, 113)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(60, 60)
        Me.btnYes.Text = "Ja"
        Me.btnYes.UserActiveImage = Nothing
        Me.btnYes.UserDisableImage = Nothing
        Me.btnYes.UserPassivImage = Nothing
        '
        'labMessage
        '
        Me.labMessage.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.labMessage.ForeColor = System.Drawing.Color.White
        Me.labMessage.Location = New System.Drawing.Point(29, 47)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(477, 63)
        Me.labMessage.Text = "Message Line 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Message Line 2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.labMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'HeaderMsgBox
        '
        Me.HeaderMsgBox.GroupText = ""
        Me.HeaderMsgBox.Location = New System.Drawing.Point(3, 3)
        Me.HeaderMsgBox.Name = "HeaderMsgBox"
        Me.HeaderMsgBox.Size = New System.Drawing.Size(524, 35)
        Me.HeaderMsgBox.Text = "MessageBox"
        '
        'chkOverrideAllFiles
        '
        Me.chkOverrideAllFiles.Checked = False
        Me.chkOverrideAllFiles.Location = New System.Drawing.Point(160, 189)
        Me.chkOverrideAllFiles.Name = "chkOverrideAllFiles"
        Me.chkOverrideAllFiles.Size = New System.Drawing.Size(32, 32)
        Me.chkOverrideAllFiles.Text = "SellatorCheckBox1"
        '
        'labOverrideAllFiles
        '
        Me.labOverrideAllFiles.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labOverrideAllFiles.ForeColor = System.Drawing.Color.White
        Me.labOverrideAllFiles.Location = New System.Drawing.Point(205, 192)
        Me.labOverrideAllFiles.Name = "labOverrideAllFiles"
        Me.labOverrideAllFiles.Size = New System.Drawing.Size(184, 24)
        Me.labOverrideAllFiles.Tag = "labOverrideAllFiles"
        Me.labOverrideAllFiles.Text = "Alle ersetzen"
        Me.labOverrideAllFiles.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmCopyMessageBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(531, 236)
        Me.ControlBox = False
        Me.Controls.Add(Me.labOverrideAllFiles)
        Me.Controls.Add(Me.chkOverrideAllFiles)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.HeaderMsgBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCopyMessageBox"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNo As Sellator.SellatorButton
    Friend WithEvents btnCancel As Sellator.SellatorButton
    Friend WithEvents btnYes As Sellator.SellatorButton
    Friend WithEvents labMessage As Sellator.SellatorLabel
    Friend WithEvents HeaderMsgBox As Sellator.SellatorHeader
    Friend WithEvents chkOverrideAllFiles As Sellator.SellatorCheckBox
    Friend WithEvents labOverrideAllFiles As Sellator.SellatorLabel
End Class
