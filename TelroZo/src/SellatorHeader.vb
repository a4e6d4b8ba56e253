''' <summary>
''' Title bar of the dialogs: the caption on the left, the group on the right. Dragging it raises
''' MoveWindows with the offset from the point where it was pressed.
''' </summary>
Public Class SellatorHeader
    Inherits Control

    Public Event MoveWindows(ByVal xOffset As Integer, ByVal yOffset As Integer)

    Private m_GroupText As String = ""
    Private m_MouseDownPoint As Point
    Private m_isMouseDown As Boolean = False
    Private m_StdStringFormat As StringFormat
    Private m_GroupStringFormat As StringFormat

    ''' <summary>
    ''' Shared, so the first instance loads the bitmap and every later instance reuses it.
    ''' </summary>
    Private Shared HeaderImage As Bitmap

    Public Sub New()
        m_StdStringFormat = New StringFormat
        m_StdStringFormat.Alignment = StringAlignment.Near
        m_StdStringFormat.LineAlignment = StringAlignment.Center
        m_GroupStringFormat = New StringFormat
        m_GroupStringFormat.Alignment = StringAlignment.Far
        m_GroupStringFormat.LineAlignment = StringAlignment.Center

        If HeaderImage Is Nothing Then HeaderImage = My.Resources.DialogHeader
        Me.Font = New Font("Arial", 14, FontStyle.Bold)
    End Sub

    Public Property GroupText() As String
        Get
            Return m_GroupText
        End Get
        Set(ByVal value As String)
            m_GroupText = value
            Invalidate()
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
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

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_MouseDownPoint = New Point(e.X, e.Y)
        m_isMouseDown = True
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' The window moves with the control, so the offset is always taken from the press point.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_isMouseDown Then
            RaiseEvent MoveWindows(e.X - m_MouseDownPoint.X, e.Y - m_MouseDownPoint.Y)
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_isMouseDown = False
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Not erased: OnPaint stretches the header image over the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim TextBrush As New SolidBrush(Me.ForeColor)
        Dim TextRect As New RectangleF(5, 0, Me.ClientSize.Width - 10, Me.ClientSize.Height)

        e.Graphics.DrawImage(HeaderImage, New Rectangle(0, 0, Me.ClientSize.Width, Me.ClientSize.Height))
        e.Graphics.DrawString(Me.Text, Me.Font, TextBrush, TextRect, m_StdStringFormat)
        If m_GroupText <> "" Then
            e.Graphics.DrawString(m_GroupText, Me.Font, TextBrush, TextRect, m_GroupStringFormat)
        End If
        TextBrush.Dispose()
    End Sub

End Class
