<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolSearch
  Inherits Sellator.SellatorForm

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
        Me.lstTools = New System.Windows.Forms.ListBox
        Me.labToolCounter = New System.Windows.Forms.Label
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.KeyBoard = New Sellator.SellatorTextKeyboardSmall
        Me.txtTextValue = New Sellator.SellatorInputLabel
        Me.HeaderToolSearch = New Sellator.SellatorHeader
        Me.LabLocationName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lstTools
        '
        Me.lstTools.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.lstTools.Location = New System.Drawing.Point(6, 42)
        Me.lstTools.Name = "lstTools"
        Me.lstTools.Size = New System.Drawing.Size(207, 356)
        '
        'labToolCounter
        '
        Me.labToolCounter.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular)
        Me.labToolCounter.ForeColor = System.Drawing.Color.White
        Me.labToolCounter.Location = New System.Drawing.Point(219, 42)
        Me.labToolCounter.Name = "labToolCounter"
        Me.labToolCounter.Size = New System.Drawing.Size(87, 24)
        Me.labToolCounter.Tag = ""
        Me.labToolCounter.Text = "x/y"
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnEnter.Checked = False
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = CType(0, Short)
        Me.btnEnter.Enabled = False
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(691, 344)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.SendStartCurrentMeasurementEvent = False
        Me.btnEnter.Size = New System.Drawing.Size(60, 60)
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btSmallEmpty
        Me.btnExit.Checked = False
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = CType(0, Short)
        Me.btnExit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(216, 344)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.SendStartCurrentMeasurementEvent = False
        Me.btnExit.Size = New System.Drawing.Size(60, 60)
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'KeyBoard
        '
        Me.KeyBoard.Location = New System.Drawing.Point(216, 111)
        Me.KeyBoard.Name = "KeyBoard"
        Me.KeyBoard.Size = New System.Drawing.Size(535, 230)
        Me.KeyBoard.Text = "SellatorTextKeyboardSmall1"
        Me.KeyBoard.Value = Nothing
        '
        'txtTextValue
        '
        Me.txtTextValue.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.txtTextValue.hasFocus = True
        Me.txtTextValue.isPasswortLabel = False
        Me.txtTextValue.Location = New System.Drawing.Point(316, 68)
        Me.txtTextValue.Name = "txtTextValue"
        Me.txtTextValue.RangeMax = 0
        Me.txtTextValue.RangeMin = 0
        Me.txtTextValue.Size = New System.Drawing.Size(335, 37)
        Me.txtTextValue.Text = "0"
        Me.txtTextValue.Value = 0
        Me.txtTextValue.ZeroAlias = ""
        '
        'HeaderToolSearch
        '
        Me.HeaderToolSearch.GroupText = ""
        Me.HeaderToolSearch.Location = New System.Drawing.Point(3, 3)
        Me.HeaderToolSearch.Name = "HeaderToolSearch"
        Me.HeaderToolSearch.Size = New System.Drawing.Size(748, 35)
        Me.HeaderToolSearch.Tag = "HeaderToolSearch"
        Me.HeaderToolSearch.Text = "Werkzeug  laden"
        '
        'LabLocationName
        '
        Me.LabLocationName.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.LabLocationName.ForeColor = System.Drawing.Color.White
        Me.LabLocationName.Location = New System.Drawing.Point(312, 41)
        Me.LabLocationName.Name = "LabLocationName"
        Me.LabLocationName.Size = New System.Drawing.Size(339, 24)
        Me.LabLocationName.Tag = ""
        Me.LabLocationName.Text = "Location Name"
        '
        'frmToolSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(755, 409)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabLocationName)
        Me.Controls.Add(Me.labToolCounter)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lstTools)
        Me.Controls.Add(Me.KeyBoard)
        Me.Controls.Add(Me.txtTextValue)
        Me.Controls.Add(Me.HeaderToolSearch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmToolSearch"
        Me.ResumeLayout(False)

    End Sub
  Friend WithEvents HeaderToolSearch As Sellator.SellatorHeader
  Friend WithEvents txtTextValue As Sellator.SellatorInputLabel
    Friend WithEvents KeyBoard As Sellator.SellatorTextKeyboardSmall
    Friend WithEvents lstTools As System.Windows.Forms.ListBox
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
    Friend WithEvents labToolCounter As System.Windows.Forms.Label
    Friend WithEvents LabLocationName As System.Windows.Forms.Label
End Class
