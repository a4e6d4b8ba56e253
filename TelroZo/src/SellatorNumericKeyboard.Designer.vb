<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SellatorNumericKeyboard
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnGroup = New Sellator.SellatorButton
        Me.btnAll = New Sellator.SellatorButton
        Me.btnPlus = New Sellator.SellatorButton
        Me.btnMinus = New Sellator.SellatorButton
        Me.btnNum9 = New Sellator.SellatorButton
        Me.btnNum8 = New Sellator.SellatorButton
        Me.btnNum7 = New Sellator.SellatorButton
        Me.btnNum6 = New Sellator.SellatorButton
        Me.btnNum5 = New Sellator.SellatorButton
        Me.btnNum4 = New Sellator.SellatorButton
        Me.btnNum3 = New Sellator.SellatorButton
        Me.btnNum2 = New Sellator.SellatorButton
        Me.btnNum1 = New Sellator.SellatorButton
        Me.btnOnOff = New Sellator.SellatorButton
        Me.btnEnter = New Sellator.SellatorButton
        Me.btnAdaption = New Sellator.SellatorButton
        Me.btnNum0 = New Sellator.SellatorButton
        Me.btnBack = New Sellator.SellatorButton
        Me.btnExit = New Sellator.SellatorButton
        Me.SuspendLayout()
        '
        'btnGroup
        '
        Me.btnGroup.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnGroup.ClickDelay = 0
        Me.btnGroup.DesignTimeVisible = 0
        Me.btnGroup.DesktopCompatible = 0
        Me.btnGroup.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGroup.Location = New System.Drawing.Point(3, 3)
        Me.btnGroup.Name = "btnGroup"
        Me.btnGroup.Size = New System.Drawing.Size(50, 50)
        Me.btnGroup.TabIndex = 39
        Me.btnGroup.Tag = "btnGroup"
        Me.btnGroup.Text = "Gruppe"
        Me.btnGroup.UserActiveImage = Nothing
        Me.btnGroup.UserDisableImage = Nothing
        Me.btnGroup.UserPassivImage = Nothing
        '
        'btnAll
        '
        Me.btnAll.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnAll.ClickDelay = 0
        Me.btnAll.DesignTimeVisible = 0
        Me.btnAll.DesktopCompatible = 0
        Me.btnAll.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnAll.Location = New System.Drawing.Point(3, 59)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(50, 50)
        Me.btnAll.TabIndex = 38
        Me.btnAll.Tag = "btnAll"
        Me.btnAll.Text = "alle"
        Me.btnAll.UserActiveImage = Nothing
        Me.btnAll.UserDisableImage = Nothing
        Me.btnAll.UserPassivImage = Nothing
        '
        'btnPlus
        '
        Me.btnPlus.ButtonType = Sellator.SellatorButton.eButtonType.btPlus
        Me.btnPlus.ClickDelay = 0
        Me.btnPlus.DesignTimeVisible = 0
        Me.btnPlus.DesktopCompatible = 0
        Me.btnPlus.Location = New System.Drawing.Point(227, 3)
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.Size = New System.Drawing.Size(50, 75)
        Me.btnPlus.TabIndex = 37
        Me.btnPlus.UserActiveImage = Nothing
        Me.btnPlus.UserDisableImage = Nothing
        Me.btnPlus.UserPassivImage = Nothing
        '
        'btnMinus
        '
        Me.btnMinus.ButtonType = Sellator.SellatorButton.eButtonType.btMinus
        Me.btnMinus.ClickDelay = 0
        Me.btnMinus.DesignTimeVisible = 0
        Me.btnMinus.DesktopCompatible = 0
        Me.btnMinus.Location = New System.Drawing.Point(227, 90)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.Size = New System.Drawing.Size(50, 75)
        Me.btnMinus.TabIndex = 36
        Me.btnMinus.UserActiveImage = Nothing
        Me.btnMinus.UserDisableImage = Nothing
        Me.btnMinus.UserPassivImage = Nothing
        '
        'btnNum9
        '
        Me.btnNum9.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum9.ClickDelay = 0
        Me.btnNum9.DesignTimeVisible = 0
        Me.btnNum9.DesktopCompatible = 0
        Me.btnNum9.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum9.Location = New System.Drawing.Point(171, 3)
        Me.btnNum9.Name = "btnNum9"
        Me.btnNum9.Size = New System.Drawing.Size(50, 50)
        Me.btnNum9.TabIndex = 35
        Me.btnNum9.Text = "9"
        Me.btnNum9.UserActiveImage = Nothing
        Me.btnNum9.UserDisableImage = Nothing
        Me.btnNum9.UserPassivImage = Nothing
        '
        'btnNum8
        '
        Me.btnNum8.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum8.ClickDelay = 0
        Me.btnNum8.DesignTimeVisible = 0
        Me.btnNum8.DesktopCompatible = 0
        Me.btnNum8.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum8.Location = New System.Drawing.Point(115, 3)
        Me.btnNum8.Name = "btnNum8"
        Me.btnNum8.Size = New System.Drawing.Size(50, 50)
        Me.btnNum8.TabIndex = 34
        Me.btnNum8.Text = "8"
        Me.btnNum8.UserActiveImage = Nothing
        Me.btnNum8.UserDisableImage = Nothing
        Me.btnNum8.UserPassivImage = Nothing
        '
        'btnNum7
        '
        Me.btnNum7.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum7.ClickDelay = 0
        Me.btnNum7.DesignTimeVisible = 0
        Me.btnNum7.DesktopCompatible = 0
        Me.btnNum7.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum7.Location = New System.Drawing.Point(59, 3)
        Me.btnNum7.Name = "btnNum7"
        Me.btnNum7.Size = New System.Drawing.Size(50, 50)
        Me.btnNum7.TabIndex = 33
        Me.btnNum7.Text = "7"
        Me.btnNum7.UserActiveImage = Nothing
        Me.btnNum7.UserDisableImage = Nothing
        Me.btnNum7.UserPassivImage = Nothing
        '
        'btnNum6
        '
        Me.btnNum6.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum6.ClickDelay = 0
        Me.btnNum6.DesignTimeVisible = 0
        Me.btnNum6.DesktopCompatible = 0
        Me.btnNum6.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum6.Location = New System.Drawing.Point(171, 59)
        Me.btnNum6.Name = "btnNum6"
        Me.btnNum6.Size = New System.Drawing.Size(50, 50)
        Me.btnNum6.TabIndex = 32
        Me.btnNum6.Text = "6"
        Me.btnNum6.UserActiveImage = Nothing
        Me.btnNum6.UserDisableImage = Nothing
        Me.btnNum6.UserPassivImage = Nothing
        '
        'btnNum5
        '
        Me.btnNum5.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum5.ClickDelay = 0
        Me.btnNum5.DesignTimeVisible = 0
        Me.btnNum5.DesktopCompatible = 0
        Me.btnNum5.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum5.Location = New System.Drawing.Point(115, 59)
        Me.btnNum5.Name = "btnNum5"
        Me.btnNum5.Size = New System.Drawing.Size(50, 50)
        Me.btnNum5.TabIndex = 31
        Me.btnNum5.Text = "5"
        Me.btnNum5.UserActiveImage = Nothing
        Me.btnNum5.UserDisableImage = Nothing
        Me.btnNum5.UserPassivImage = Nothing
        '
        'btnNum4
        '
        Me.btnNum4.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum4.ClickDelay = 0
        Me.btnNum4.DesignTimeVisible = 0
        Me.btnNum4.DesktopCompatible = 0
        Me.btnNum4.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum4.Location = New System.Drawing.Point(59, 59)
        Me.btnNum4.Name = "btnNum4"
        Me.btnNum4.Size = New System.Drawing.Size(50, 50)
        Me.btnNum4.TabIndex = 30
        Me.btnNum4.Text = "4"
        Me.btnNum4.UserActiveImage = Nothing
        Me.btnNum4.UserDisableImage = Nothing
        Me.btnNum4.UserPassivImage = Nothing
        '
        'btnNum3
        '
        Me.btnNum3.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum3.ClickDelay = 0
        Me.btnNum3.DesignTimeVisible = 0
        Me.btnNum3.DesktopCompatible = 0
        Me.btnNum3.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum3.Location = New System.Drawing.Point(171, 115)
        Me.btnNum3.Name = "btnNum3"
        Me.btnNum3.Size = New System.Drawing.Size(50, 50)
        Me.btnNum3.TabIndex = 29
        Me.btnNum3.Text = "3"
        Me.btnNum3.UserActiveImage = Nothing
        Me.btnNum3.UserDisableImage = Nothing
        Me.btnNum3.UserPassivImage = Nothing
        '
        'btnNum2
        '
        Me.btnNum2.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum2.ClickDelay = 0
        Me.btnNum2.DesignTimeVisible = 0
        Me.btnNum2.DesktopCompatible = 0
        Me.btnNum2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum2.Location = New System.Drawing.Point(115, 115)
        Me.btnNum2.Name = "btnNum2"
        Me.btnNum2.Size = New System.Drawing.Size(50, 50)
        Me.btnNum2.TabIndex = 28
        Me.btnNum2.Text = "2"
        Me.btnNum2.UserActiveImage = Nothing
        Me.btnNum2.UserDisableImage = Nothing
        Me.btnNum2.UserPassivImage = Nothing
        '
        'btnNum1
        '
        Me.btnNum1.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum1.ClickDelay = 0
        Me.btnNum1.DesignTimeVisible = 0
        Me.btnNum1.DesktopCompatible = 0
        Me.btnNum1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum1.Location = New System.Drawing.Point(59, 115)
        Me.btnNum1.Name = "btnNum1"
        Me.btnNum1.Size = New System.Drawing.Size(50, 50)
        Me.btnNum1.TabIndex = 27
        Me.btnNum1.Text = "1"
        Me.btnNum1.UserActiveImage = Nothing
        Me.btnNum1.UserDisableImage = Nothing
        Me.btnNum1.UserPassivImage = Nothing
        '
        'btnOnOff
        '
        Me.btnOnOff.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnOnOff.ClickDelay = 0
        Me.btnOnOff.DesignTimeVisible = 0
        Me.btnOnOff.DesktopCompatible = 0
        Me.btnOnOff.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOnOff.Location = New System.Drawing.Point(3, 115)
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.Size = New System.Drawing.Size(50, 50)
        Me.btnOnOff.TabIndex = 26
        Me.btnOnOff.Tag = ""
        Me.btnOnOff.Text = "on/off"
        Me.btnOnOff.UserActiveImage = Nothing
        Me.btnOnOff.UserDisableImage = Nothing
        Me.btnOnOff.UserPassivImage = Nothing
        '
        'btnEnter
        '
        Me.btnEnter.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnEnter.ClickDelay = 0
        Me.btnEnter.DesignTimeVisible = 0
        Me.btnEnter.DesktopCompatible = 0
        Me.btnEnter.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Location = New System.Drawing.Point(227, 171)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(50, 50)
        Me.btnEnter.TabIndex = 25
        Me.btnEnter.Tag = "btnEnter"
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UserActiveImage = Nothing
        Me.btnEnter.UserDisableImage = Nothing
        Me.btnEnter.UserPassivImage = Nothing
        '
        'btnAdaption
        '
        Me.btnAdaption.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnAdaption.ClickDelay = 0
        Me.btnAdaption.DesignTimeVisible = 0
        Me.btnAdaption.DesktopCompatible = 0
        Me.btnAdaption.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnAdaption.Location = New System.Drawing.Point(171, 171)
        Me.btnAdaption.Name = "btnAdaption"
        Me.btnAdaption.Size = New System.Drawing.Size(50, 50)
        Me.btnAdaption.TabIndex = 24
        Me.btnAdaption.Tag = ""
        Me.btnAdaption.Text = "Ada"
        Me.btnAdaption.UserActiveImage = Nothing
        Me.btnAdaption.UserDisableImage = Nothing
        Me.btnAdaption.UserPassivImage = Nothing
        '
        'btnNum0
        '
        Me.btnNum0.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnNum0.ClickDelay = 0
        Me.btnNum0.DesignTimeVisible = 0
        Me.btnNum0.DesktopCompatible = 0
        Me.btnNum0.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnNum0.Location = New System.Drawing.Point(115, 171)
        Me.btnNum0.Name = "btnNum0"
        Me.btnNum0.Size = New System.Drawing.Size(50, 50)
        Me.btnNum0.TabIndex = 23
        Me.btnNum0.Text = "0"
        Me.btnNum0.UserActiveImage = Nothing
        Me.btnNum0.UserDisableImage = Nothing
        Me.btnNum0.UserPassivImage = Nothing
        '
        'btnBack
        '
        Me.btnBack.ButtonType = Sellator.SellatorButton.eButtonType.btMiniLeft
        Me.btnBack.ClickDelay = 0
        Me.btnBack.DesignTimeVisible = 0
        Me.btnBack.DesktopCompatible = 0
        Me.btnBack.Location = New System.Drawing.Point(59, 171)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(50, 50)
        Me.btnBack.TabIndex = 22
        Me.btnBack.UserActiveImage = Nothing
        Me.btnBack.UserDisableImage = Nothing
        Me.btnBack.UserPassivImage = Nothing
        '
        'btnExit
        '
        Me.btnExit.ButtonType = Sellator.SellatorButton.eButtonType.btMiniEmpty
        Me.btnExit.ClickDelay = 0
        Me.btnExit.DesignTimeVisible = 0
        Me.btnExit.DesktopCompatible = 0
        Me.btnExit.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(3, 171)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(50, 50)
        Me.btnExit.TabIndex = 21
        Me.btnExit.Tag = "btnExit"
        Me.btnExit.Text = "Exit"
        Me.btnExit.UserActiveImage = Nothing
        Me.btnExit.UserDisableImage = Nothing
        Me.btnExit.UserPassivImage = Nothing
        '
        'SellatorNumericKeyboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Controls.Add(Me.btnGroup)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnPlus)
        Me.Controls.Add(Me.btnMinus)
        Me.Controls.Add(Me.btnNum9)
        Me.Controls.Add(Me.btnNum8)
        Me.Controls.Add(Me.btnNum7)
        Me.Controls.Add(Me.btnNum6)
        Me.Controls.Add(Me.btnNum5)
        Me.Controls.Add(Me.btnNum4)
        Me.Controls.Add(Me.btnNum3)
        Me.Controls.Add(Me.btnNum2)
        Me.Controls.Add(Me.btnNum1)
        Me.Controls.Add(Me.btnOnOff)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnAdaption)
        Me.Controls.Add(Me.btnNum0)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnExit)
        Me.Name = "SellatorNumericKeyboard"
        Me.Size = New System.Drawing.Size(281, 225)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnGroup As Sellator.SellatorButton
    Friend WithEvents btnAll As Sellator.SellatorButton
    Friend WithEvents btnPlus As Sellator.SellatorButton
    Friend WithEvents btnMinus As Sellator.SellatorButton
    Friend WithEvents btnNum9 As Sellator.SellatorButton
    Friend WithEvents btnNum8 As Sellator.SellatorButton
    Friend WithEvents btnNum7 As Sellator.SellatorButton
    Friend WithEvents btnNum6 As Sellator.SellatorButton
    Friend WithEvents btnNum5 As Sellator.SellatorButton
    Friend WithEvents btnNum4 As Sellator.SellatorButton
    Friend WithEvents btnNum3 As Sellator.SellatorButton
    Friend WithEvents btnNum2 As Sellator.SellatorButton
    Friend WithEvents btnNum1 As Sellator.SellatorButton
    Friend WithEvents btnOnOff As Sellator.SellatorButton
    Friend WithEvents btnEnter As Sellator.SellatorButton
    Friend WithEvents btnAdaption As Sellator.SellatorButton
    Friend WithEvents btnNum0 As Sellator.SellatorButton
    Friend WithEvents btnBack As Sellator.SellatorButton
    Friend WithEvents btnExit As Sellator.SellatorButton
End Class
