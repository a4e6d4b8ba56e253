''' <summary>
''' Touch input field. Text and Value stay in step: a numeric Text sets Value and a Value sets
''' Text. A tap gives the field the focus frame and raises GotFocus and Click; after EnableAutoEdit
''' it also opens the number input dialog and raises ValueChanged when that dialog ends with OK.
''' Values set in code raise no ValueChanged.
''' </summary>
Public Class SellatorInputLabel
    Inherits Control

    Public Event ValueChanged(ByVal NewValue As Double)
    Public Shadows Event GotFocus(ByVal Sender As Control)

    Private m_Value As Double
    Private m_RangeMin As Double
    Private m_RangeMax As Double
    Private m_ZeroAlias As String = ""
    Private m_hasFocus As Boolean = False
    Private m_isPasswortLabel As Boolean = False
    Private m_StdStringFormat As StringFormat

    Private m_AutoEdit As Boolean = False
    Private m_AutoEditCaption As String = ""
    Private m_AutoEditUnit As String = ""
    Private m_AutoEditIsDouble As Boolean = False
    Private m_AutoEditAlwaysAllowZero As Boolean = False

    Public Sub New()
        m_StdStringFormat = New StringFormat
        m_StdStringFormat.Alignment = StringAlignment.Center
        m_StdStringFormat.LineAlignment = StringAlignment.Center
    End Sub

#Region "Properties"

    Public Property Value() As Double
        Get
            Return m_Value
        End Get
        Set(ByVal value As Double)
            m_Value = value
            MyBase.Text = value.ToString()
            Invalidate()
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            If IsNumeric(value) Then m_Value = CDbl(value)
            Invalidate()
        End Set
    End Property

    Public Property RangeMin() As Double
        Get
            Return m_RangeMin
        End Get
        Set(ByVal value As Double)
            m_RangeMin = value
        End Set
    End Property

    Public Property RangeMax() As Double
        Get
            Return m_RangeMax
        End Get
        Set(ByVal value As Double)
            m_RangeMax = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in place of the text while Value is 0. Text keeps the number.
    ''' </summary>
    Public Property ZeroAlias() As String
        Get
            Return m_ZeroAlias
        End Get
        Set(ByVal value As String)
            m_ZeroAlias = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Marks the field that takes the keyboard's input with a frame.
    ''' </summary>
    Public Property hasFocus() As Boolean
        Get
            Return m_hasFocus
        End Get
        Set(ByVal value As Boolean)
            m_hasFocus = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Shows one star for each character instead of the text.
    ''' </summary>
    Public Property isPasswortLabel() As Boolean
        Get
            Return m_isPasswortLabel
        End Get
        Set(ByVal value As Boolean)
            m_isPasswortLabel = value
            Invalidate()
        End Set
    End Property

    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            If clsMain.IsDesignTime OrElse clsMain.GlobalScale = Nothing Then
                MyBase.Font = value
            Else
                MyBase.Font = New Font(value.Name, value.Size * clsMain.GlobalScale.Width, value.Style)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sets the value and its range, and lets a tap edit it in frmNumberValueInput with this
    ''' caption and unit.
    ''' </summary>
    Public Sub EnableAutoEdit(ByVal Caption As String, ByVal Unit As String, ByVal Value As Double, ByVal isDouble As Boolean, ByVal MinValue As Double, ByVal MaxValue As Double, Optional ByVal AlwaysAllowZero As Boolean = False)
        m_AutoEditCaption = Caption
        m_AutoEditUnit = Unit
        m_AutoEditIsDouble = isDouble
        m_AutoEditAlwaysAllowZero = AlwaysAllowZero
        m_RangeMin = MinValue
        m_RangeMax = MaxValue
        m_AutoEdit = True
        Me.Value = Value
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If Not Me.Enabled Then Return

        ' The tapped field takes the focus frame from the other input fields beside it.
        If Not Me.Parent Is Nothing Then
            For Each Ctrl As Control In Me.Parent.Controls
                If TypeOf Ctrl Is SellatorInputLabel Then CType(Ctrl, SellatorInputLabel).hasFocus = Ctrl Is Me
            Next
        End If
        RaiseEvent GotFocus(Me)
        MyBase.OnClick(e)

        If m_AutoEdit Then
            Dim Dial As New frmNumberValueInput
            If Dial.ShowNumberInputDialog(m_AutoEditCaption, m_Value, m_AutoEditUnit, m_AutoEditIsDouble, m_RangeMin, m_RangeMax, m_AutoEditAlwaysAllowZero) = DialogResult.OK Then
                Me.Value = Dial.Value
                RaiseEvent ValueChanged(m_Value)
            End If
        End If
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim ShowText As String = Me.Text
        Dim TextColor As Color = Me.ForeColor

        If m_isPasswortLabel Then
            ShowText = New String("*"c, ShowText.Length)
        ElseIf m_ZeroAlias <> "" AndAlso m_Value = 0 AndAlso IsNumeric(ShowText) Then
            ShowText = m_ZeroAlias
        End If
        If Not Me.Enabled Then TextColor = Color.Gray

        With e.Graphics
            .FillRectangle(Brushes.White, Me.ClientRectangle)
            If m_hasFocus Then
                Using FocusPen As New Pen(Color.Orange, 3)
                    .DrawRectangle(FocusPen, 1, 1, Me.ClientSize.Width - 3, Me.ClientSize.Height - 3)
                End Using
            Else
                .DrawRectangle(Pens.Black, 0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
            End If
            Using TextBrush As New SolidBrush(TextColor)
                .DrawString(ShowText, Me.Font, TextBrush, New RectangleF(0, 0, Me.ClientSize.Width, Me.ClientSize.Height), m_StdStringFormat)
            End Using
        End With
    End Sub

End Class
