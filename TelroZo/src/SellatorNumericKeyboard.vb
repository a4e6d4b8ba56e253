' Implements a numeric keypad user control. Digit, back, plus and minus buttons edit the text
' buffer m_ValueText. Each edit re-parses the buffer into m_Value and raises ValueChanged, along
' with the range check. The other buttons raise ExtendedKeyPressed, except the adaption button in
' decimal-delimiter mode, which is routed into the number handler to append the culture's
' separator. Setting ValueText seeds both the buffer and the initial value, so the next digit
' replaces the text instead of appending. Hiding both the plus/minus and adaption buttons moves
' Enter into the adaption slot and shrinks the control, and Resize keeps that size.
Imports System.Globalization

Public Class SellatorNumericKeyboard
    ''' <summary>
    ''' Selects what m_Value becomes when the user deletes all text; the shown text stays empty in
    ''' every case.
    ''' </summary>
    Public Enum eEmptyDefaultValue
        edvNULL = 0
        edvLowerRangeValue = 1
        edvInitValue = 2
    End Enum
    ''' <summary>
    ''' Reported through ExtendedKeyPressed; skAdaption is only raised while ShowDecimalDelimiter is
    ''' off.
    ''' </summary>
    Public Enum eExtendedKey
        skExit = 0
        skEnter = 1
        skAll = 3
        skGroup = 4
        skOnOff = 5
        skAdaption = 6
    End Enum
    Public Event ExtendedKeyPressed(ByVal Key As eExtendedKey)
    Public Event ValueChanged(ByVal ValueText As String, ByVal Value As Double, ByVal isValueOutOfRange As Boolean)
    ''' <summary>
    ''' Defaults to edvNULL (0) until the property is set.
    ''' </summary>
    Dim m_EmptyDefaultValue As eEmptyDefaultValue

    ''' <summary>
    ''' Last text assigned through ValueText, used by edvInitValue when the buffer is cleared.
    ''' </summary>
    Private m_InitValue As String
    Private m_Value As Double
    Private m_ValueText As String

    Private m_CtrlSizeNorm As Size
    Private m_CtrlSizeSmall As Size

    Private m_HasValueRange As Boolean
    Private m_isValueOutOfRange As Boolean
    Private m_MaxValue As Double
    Private m_MinValue As Double

    ''' <summary>
    ''' True right after ValueText is set, so the first digit or separator replaces the preset text
    ''' rather than appending to it.
    ''' </summary>
    Private m_isFirstNumericKey As Boolean
    ''' <summary>
    ''' Makes the Enter move and shrink in CheckEnterMovement one-way and one-time.
    ''' </summary>
    Private m_EnterIsAlreadyMoved As Boolean

    Private m_ShowDecimalDelimiter As Boolean
    Private m_PlusMinusButtonIsHide As Boolean
    Private m_AdaptionButtonIsHide As Boolean
    Private m_AlwaysAllowZero As Boolean

    Public Property AlwaysAllowZero() As Boolean
        Get
            Return m_AlwaysAllowZero
        End Get
        Set(ByVal value As Boolean)
            m_AlwaysAllowZero = value
        End Set
    End Property
    ''' <summary>
    ''' Turns range checking on for good; there is no call that turns it off again.
    ''' </summary>
    Public Sub SetRanges(ByVal MinValue As Double, ByVal MaxValue As Double)
        m_HasValueRange = True
        m_MaxValue = MaxValue
        m_MinValue = MinValue
    End Sub
    Public ReadOnly Property isValueOutOfRange() As Boolean
        Get
            ' Bounds are inclusive: with range 5..10, 10 is in range and 12 is out. With
            ' AlwaysAllowZero, a value of 0 counts as in range even though it lies below 5.
            If m_HasValueRange Then
                If m_AlwaysAllowZero And m_Value = 0 Then
                    Return False
                Else
                    If m_Value > m_MaxValue Then Return True
                    If m_Value < m_MinValue Then Return True
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property
    Public Property EmptyDefaultValue() As eEmptyDefaultValue
        Get
            Return m_EmptyDefaultValue
        End Get
        Set(ByVal value As eEmptyDefaultValue)
            m_EmptyDefaultValue = value
        End Set
    End Property
    Public ReadOnly Property Value() As Double
        Get
            Return m_Value
        End Get
    End Property
    Public Property ValueText() As String
        Get
            Return m_ValueText
        End Get
        Set(ByVal value As String)
            m_ValueText = value
            ' An empty string maps to 0; other text goes through CDbl, which parses with the
            ' current culture and throws on non-numeric text.
            If value = "" Then
                m_Value = 0
            Else
                m_Value = CDbl(value)
            End If
            m_InitValue = value
            m_isFirstNumericKey = True
        End Set
    End Property
    Public Property ButtonEnterEnabled() As Boolean
        Get
            Return btnEnter.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnEnter.Enabled = value
        End Set
    End Property
    Public Property ButtonExitVisible() As Boolean
        Get
            Return btnExit.Visible
        End Get
        Set(ByVal value As Boolean)
            btnExit.Visible = value
        End Set
    End Property
    Public Property ButtonEnterVisible() As Boolean
        Get
            Return btnEnter.Visible
        End Get
        Set(ByVal value As Boolean)
            btnEnter.Visible = value
        End Set
    End Property
    Public Property ButtonAllVisible() As Boolean
        Get
            Return btnAll.Visible
        End Get
        Set(ByVal value As Boolean)
            btnAll.Visible = value
        End Set
    End Property
    Public Property ButtonGroupVisible() As Boolean
        Get
            Return btnGroup.Visible
        End Get
        Set(ByVal value As Boolean)
            btnGroup.Visible = value
        End Set
    End Property
    Public Property ButtonAdaptionVisible() As Boolean
        Get
            Return btnAdaption.Visible
        End Get
        Set(ByVal value As Boolean)
            btnAdaption.Visible = value
            ' Tracked separately because CheckEnterMovement needs both this flag and the
            ' plus/minus flag to be set.
            m_AdaptionButtonIsHide = Not value
            CheckEnterMovement()
        End Set
    End Property
    Public Property ShowDecimalDelimiter() As Boolean
        Get
            Return m_ShowDecimalDelimiter
        End Get
        Set(ByVal value As Boolean)
            m_ShowDecimalDelimiter = value
            If m_ShowDecimalDelimiter Then
                btnAdaption.Text = CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
                ' Forces the adaption button visible so the separator can be typed. Switching the
                ' mode off only relabels the button and leaves it visible.
                ButtonAdaptionVisible = True
            Else
                btnAdaption.Text = "ADA"
            End If
        End Set
    End Property
    Public Property ButtonOnOffVisible() As Boolean
        Get
            Return btnOnOff.Visible
        End Get
        Set(ByVal value As Boolean)
            btnOnOff.Visible = value
        End Set
    End Property
    Public Property ButtonPlusMinusVisible() As Boolean
        Get
            Return btnPlus.Visible
        End Get
        Set(ByVal value As Boolean)
            btnPlus.Visible = value
            ' Plus and minus are always shown or hidden together.
            btnMinus.Visible = value
            m_PlusMinusButtonIsHide = Not value
            CheckEnterMovement()
        End Set
    End Property
    Private Sub HandleSpezialButtons(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGroup.Click, btnAll.Click, btnOnOff.Click, btnEnter.Click, btnAdaption.Click, btnExit.Click
        Dim PressedKey As eExtendedKey
        ' Buttons are identified by their control Name, so renaming one in the designer breaks
        ' this mapping.
        Select Case CType(sender, Control).Name.ToUpperInvariant
            Case "BTNALL" : PressedKey = eExtendedKey.skAll
            Case "BTNGROUP" : PressedKey = eExtendedKey.skGroup
            Case "BTNONOFF" : PressedKey = eExtendedKey.skOnOff
            Case "BTNEXIT" : PressedKey = eExtendedKey.skExit
            Case "BTNENTER" : PressedKey = eExtendedKey.skEnter
            Case "BTNADAPTION" : PressedKey = eExtendedKey.skAdaption
        End Select

        ' In decimal mode the adaption button raises no event and is handed to the number handler
        ' with the same sender, which matches its "BTNADAPTION" case.
        If PressedKey <> eExtendedKey.skAdaption Or (PressedKey = eExtendedKey.skAdaption And Not m_ShowDecimalDelimiter) Then
            RaiseEvent ExtendedKeyPressed(PressedKey)
        ElseIf m_ShowDecimalDelimiter And PressedKey = eExtendedKey.skAdaption Then
            HandleNumberButtons(sender, e)
        End If
    End Sub
    Private Sub HandleNumberButtons(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlus.Click, btnMinus.Click, btnNum9.Click, btnNum8.Click, btnNum7.Click, btnNum6.Click, btnNum5.Click, btnNum4.Click, btnNum3.Click, btnNum2.Click, btnNum1.Click, btnNum0.Click, btnBack.Click
        Dim UpdatedText As String = m_ValueText
        Dim ValueChar As String
        Select Case CType(sender, Control).Name.ToUpperInvariant
            Case "BTNADAPTION"
                If m_ShowDecimalDelimiter Then
                    If m_isFirstNumericKey Then
                        ' On a fresh value, or when the text is empty, the separator is written as
                        ' a leading "0,". Otherwise it is appended once, since a second press
                        ' finds it already there.
                        UpdatedText = "0" & CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
                        m_isFirstNumericKey = False
                    Else
                        If UpdatedText <> "" Then
                            If Not UpdatedText.Contains(CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator) Then
                                UpdatedText = UpdatedText & CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
                            End If
                        Else
                            UpdatedText = "0" & CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
                        End If
                    End If
                Else
                    ' kein Komma erlaubt
                End If

            Case "BTNBACK"
                If UpdatedText.Length > 0 Then
                    ' Example: "-5" becomes "-". A lone sign is not a number, so it is cleared to
                    ' "".
                    UpdatedText = UpdatedText.Substring(0, UpdatedText.Length - 1)
                    If UpdatedText = "-" Then UpdatedText = ""
                End If
                ' After a backspace, the next digit appends to the edited text instead of
                ' replacing it.
                m_isFirstNumericKey = False
            Case "BTNMINUS"
                Dim temp As Decimal
                ' Steps by whole units using Decimal, so "2,5" becomes "1,5" (in a comma culture).
                ' Text that IsNumeric rejects, including "", restarts at -1.
                If IsNumeric(UpdatedText) Then
                    temp = CDec(UpdatedText) - 1
                    UpdatedText = temp.ToString()
                Else
                    UpdatedText = "-1"
                End If
                m_isFirstNumericKey = False
            Case "BTNPLUS"
                Dim temp As Decimal
                If IsNumeric(UpdatedText) Then
                    temp = CDec(UpdatedText) + 1
                    UpdatedText = temp.ToString()
                Else
                    ' Non-numeric or empty text starts at 1.
                    UpdatedText = "1"
                End If
                m_isFirstNumericKey = False
            Case Else
                ' The digit comes from the button's caption text.
                ValueChar = CType(sender, Control).Text
                If m_isFirstNumericKey Then
                    UpdatedText = ValueChar
                    m_isFirstNumericKey = False
                Else
                    UpdatedText = UpdatedText & ValueChar
                End If
        End Select

        If UpdatedText = "" Then
            m_ValueText = UpdatedText
            Select Case m_EmptyDefaultValue
                ' With edvLowerRangeValue but no SetRanges call, m_MinValue is still 0.
                Case eEmptyDefaultValue.edvLowerRangeValue : m_Value = m_MinValue
                Case eEmptyDefaultValue.edvNULL : m_Value = 0
                Case eEmptyDefaultValue.edvInitValue
                    If m_InitValue = "" Then
                        m_Value = 0
                    Else
                        ' Falls back to the preset text, reparsed, so clearing the buffer restores
                        ' the value given through ValueText.
                        m_Value = CDbl(m_InitValue)
                    End If
            End Select
        Else
            m_ValueText = UpdatedText
            m_Value = CDbl(UpdatedText)
        End If
        ' The out-of-range flag is evaluated against the freshly updated m_Value.
        RaiseEvent ValueChanged(m_ValueText, m_Value, isValueOutOfRange)
    End Sub

    ''' <summary>
    ''' The target sizes are assigned before InitializeComponent, so a Resize raised while the
    ''' designer code sizes the control already finds them.
    ''' </summary>
    Public Sub New()
        ' The full size, and the size without the plus/minus column (Enter in the adaption place).
        m_CtrlSizeNorm = New Size(281, 225)
        m_CtrlSizeSmall = New Size(231, 225)
        InitializeComponent()
    End Sub

    Private Sub CheckEnterMovement()
        ' Only when both the plus/minus column and the adaption button are hidden is the column
        ' free. Showing either again later does not move Enter back or restore the full size.
        If m_PlusMinusButtonIsHide And m_AdaptionButtonIsHide Then
            If m_EnterIsAlreadyMoved = False Then
                ' move Enter Button to the place of the Adaption Button
                m_EnterIsAlreadyMoved = True
                With btnEnter
                    .Left = btnAdaption.Left
                    .Top = btnAdaption.Top
                End With
                With Me
                    ' Setting Size raises Resize, which now picks m_CtrlSizeSmall because the
                    ' moved flag was set first.
                    .Size = m_CtrlSizeSmall
                End With
            End If
        End If
    End Sub


    Private Sub SellatorNumericKeyboard_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Forces the control back to the normal or small size, multiplied by the GlobalScale
        ' factors, whenever it is resized.
        Dim SizeToUse As Size = m_CtrlSizeNorm
        If m_EnterIsAlreadyMoved Then SizeToUse = m_CtrlSizeSmall
        If Me.Height <> SizeToUse.Height Then Me.Height = CInt(SizeToUse.Height * GlobalScale.Height)
        If Me.Width <> SizeToUse.Width Then Me.Width = CInt(SizeToUse.Width * GlobalScale.Width)
    End Sub

End Class
