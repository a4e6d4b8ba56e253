''' <summary>
''' Text input dialog with the on-screen keyboard. The result is read from KeyBoardValue after OK.
''' </summary>
Public Class frmTextValueInput

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private m_DialogResult As DialogResult
    Private m_MaxLength As Integer
    Private m_Value As String = ""

    Public ReadOnly Property KeyBoardValue() As String
        Get
            Return m_Value
        End Get
    End Property

    ''' <summary>
    ''' Input longer than MaxLength is cut. With onlyFileChars the keyboard offers only characters
    ''' allowed in file names.
    ''' </summary>
    Public Function ShowTextInputDialog(ByVal HeaderText As String, ByVal Value As String, ByVal MaxLength As Integer, Optional ByVal onlyFileChars As Boolean = False) As DialogResult
        m_DialogResult = DialogResult.Cancel
        m_MaxLength = MaxLength
        m_Value = Value

        Header.Text = HeaderText
        KeyBoard.IsOnlyFileSystemCharacters = onlyFileChars
        KeyBoard.Value = Value
        txtValue.Text = Value

        clsMain.Base.Language.TranslateForm(Me)

        Me.Location = New Point(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2)
        Me.ShowDialog()

        Return m_DialogResult
    End Function

    Private Sub KeyBoard_ValueChanged(ByVal NewValue As String) Handles KeyBoard.ValueChanged
        Dim tmpVal As String = NewValue

        If tmpVal.Length > m_MaxLength Then
            tmpVal = tmpVal.Substring(0, m_MaxLength)
            ' The cut value is written back so the keyboard and the label show the same text.
            KeyBoard.Value = tmpVal
        End If

        txtValue.Text = tmpVal
    End Sub

    Private Sub KeyBoard_ExtendedKeyPressed(ByVal Key As SellatorTextKeyboard.eExtendedKey) Handles KeyBoard.ExtendedKeyPressed
        Select Case Key
            Case SellatorTextKeyboard.eExtendedKey.skExit
                m_DialogResult = DialogResult.Cancel
                Me.Close()
            Case SellatorTextKeyboard.eExtendedKey.skEnter
                m_Value = txtValue.Text
                m_DialogResult = DialogResult.OK
                Me.Close()
        End Select
    End Sub

End Class
