''' <summary>
''' Modal keypad dialog that asks the user for one number and returns how the dialog was left. Both
''' ShowNumberInputDialog overloads store the caption, start value, unit, decimal mode and optional
''' range in fields, then share ShowNumberInputDialogEx. That method configures the NumericKeyboard,
''' centres and translates the form and shows it modally. While the dialog is open, keyboard events
''' refresh the display and close the form on Exit or on an in-range Enter. After it closes, the
''' keyboard's number is copied into Value and the stored result is returned.
''' </summary>
Public Class frmNumberValueInput

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Set only by the Exit and Enter key handling, so closing the form any other way returns what
    ''' it already held, which is None on a fresh instance.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_Unit As String
    Private m_Caption As String
    Private m_Value As Double
    Private m_RangeMin As Double
    Private m_RangeMax As Double
    Private m_IsDouble As Boolean = False
    Private m_hasValueRange As Boolean = False
    Private m_AlwaysAllowZero As Boolean = False

    Public ReadOnly Property Value() As Double
        Get
            Return m_Value
        End Get
    End Property

    Public Function ShowNumberInputDialog(ByVal Caption As String, ByVal Value As Double, ByVal Unit As String, ByVal isDouble As Boolean) As DialogResult
        m_Unit = Unit
        m_Caption = Caption
        m_Value = Value
        m_IsDouble = isDouble

        ' Clears any range left from an earlier bounded call on the same instance, so ShowValue
        ' and the keyboard setup treat the input as unbounded.
        m_RangeMin = 0
        m_RangeMax = 0
        m_hasValueRange = False

        Return ShowNumberInputDialogEx()
    End Function

    Public Function ShowNumberInputDialog(ByVal Caption As String, ByVal Value As Double, ByVal Unit As String, ByVal isDouble As Boolean, ByVal MinValue As Double, ByVal MaxValue As Double, Optional ByVal AlwaysAllowZero As Boolean = False) As DialogResult
        m_Unit = Unit
        m_Caption = Caption
        m_Value = Value
        m_IsDouble = isDouble

        m_RangeMin = MinValue
        m_RangeMax = MaxValue
        m_hasValueRange = True
        m_AlwaysAllowZero = AlwaysAllowZero

        Return ShowNumberInputDialogEx()
    End Function

    Private Function ShowNumberInputDialogEx() As DialogResult
        Header.Text = m_Caption
        With NumericKeyboard
            .ButtonAdaptionVisible = False
            .ButtonGroupVisible = False
            .ButtonOnOffVisible = False
            .ButtonAllVisible = False
            .EmptyDefaultValue = SellatorNumericKeyboard.eEmptyDefaultValue.edvInitValue
            .ShowDecimalDelimiter = m_IsDouble
            ' The keypad starts from the caller's value, formatted with the current culture.
            .ValueText = m_Value.ToString()
            If m_hasValueRange Then
                .SetRanges(m_RangeMin, m_RangeMax)
                .AlwaysAllowZero = m_AlwaysAllowZero
            End If
        End With
        ShowValue()

        Me.Left = CInt(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2)
        Me.Top = CInt(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2)
        Me.Size = New Size(297, 359)

        clsMain.Base.Language.TranslateForm(Me)

        ' Blocks until a key handler calls Close; the form's own return value is ignored in favour
        ' of m_DialogResult.
        Me.ShowDialog()

        ' Read after closing, so even on Cancel, Value holds whatever was last typed.
        m_Value = NumericKeyboard.Value

        Return m_DialogResult
    End Function

    Private Sub NumericKeyboard_ExtendedKeyPressed(ByVal Key As Sellator.SellatorNumericKeyboard.eExtendedKey) Handles NumericKeyboard.ExtendedKeyPressed
        Select Case Key
            Case SellatorNumericKeyboard.eExtendedKey.skExit
                m_DialogResult = DialogResult.Cancel
                Close()
            Case SellatorNumericKeyboard.eExtendedKey.skEnter
                ' Enter on an out-of-range value only shows a message, so the dialog stays open
                ' until the input is corrected or Exit is pressed.
                If NumericKeyboard.isValueOutOfRange Then
                    clsMain.ShowMessagebox(clsMain.Base.Language.GetText("msgOutOfRange", "Wert außerhalb des Bereiches!"), _
                                           clsMain.Base.Language.GetText("msgHeaderOutOfRange", "Bitte Eingabe überprüfen"), MessageBoxButtons.OK)
                Else
                    m_DialogResult = DialogResult.OK
                    Me.Close()
                End If
        End Select
    End Sub

    Private Sub NumericKeyboard_ValueChanged(ByVal ValueText As String, ByVal Value As Double, ByVal isValueOutOfRange As Boolean) Handles NumericKeyboard.ValueChanged
        ShowValue()
        m_Value = Value
    End Sub

    Private Sub ShowValue()
        txtValue.Text = NumericKeyboard.ValueText
        labUnit.Text = m_Unit
        If m_hasValueRange Then
            ' Here the range label shows only the upper bound.
            If m_AlwaysAllowZero Then
                labRange.Text = "Max " & m_RangeMax.ToString()
            ElseIf m_IsDouble AndAlso CInt(m_RangeMax) = m_RangeMax Then
                labRange.Text = m_RangeMin.ToString() & " .. " & m_RangeMax.ToString() & ".0"
            Else
                labRange.Text = m_RangeMin.ToString() & " .. " & m_RangeMax.ToString()
            End If
        End If
        ' The value turns red while it is outside the range and black again once it is back
        ' inside.
        If NumericKeyboard.isValueOutOfRange Then
            txtValue.ForeColor = Color.Red
        Else
            txtValue.ForeColor = Color.Black
        End If
    End Sub
End Class
