''' <summary>
''' A touch control that steps through a list of items: a tap on the left half moves back and a tap
''' on the right half moves forward, wrapping at both ends. It draws the current item's text centred
''' between two arrow images. The selection is an index into a list that ItemAdd creates on first
''' use and ItemsClear replaces, with -1 meaning nothing is selected. Tapping, deleting, clearing
''' and the selection setters raise SelectedIndexChanged and invalidate, so OnPaint redraws the new
''' state. Outside the designer, fonts are scaled by the horizontal factor of clsMain.GlobalScale,
''' and the arrow bitmaps are shared by all instances.
''' </summary>
Public Class SellatorComboBox
    Inherits Control

    Public Event SelectedIndexChanged(ByVal Sender As Object, ByVal NewSelectedIndex As Integer)
    Private m_StdStringFormat As StringFormat
    Private m_ItemList As IList(Of Object)
    ''' <summary>
    ''' A value of -1 means no selection, and OnPaint then shows "No Values".
    ''' </summary>
    Private m_SelectedIndex As Integer = -1
    ''' <summary>
    ''' Only OnMouseUp sets this, to the index held before the tap, so setting the selection in code
    ''' leaves it unchanged.
    ''' </summary>
    Private m_LastSelectedIndex As Integer = -1
    ''' <summary>
    ''' Shared across instances and loaded once, by the first constructor that finds them empty.
    ''' </summary>
    Private Shared ArrowLeft As Bitmap
    Private Shared ArrowRight As Bitmap

#Region "Properties"

    Public ReadOnly Property LastSelectedIndex() As Integer
        Get
            Return m_LastSelectedIndex
        End Get
    End Property

    Public Property SelectedIndex() As Integer
        Get
            Return m_SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Any value is stored as given and the event fires even if the value is unchanged, so
            ' callers keep it within -1 to ItemsCount-1, because OnPaint indexes the list with it.
            m_SelectedIndex = value
            RaiseEvent SelectedIndexChanged(Me, m_SelectedIndex)
            Me.Invalidate()
        End Set
    End Property

    Public Sub ItemsClear()
        ' A new list replaces the old one, so a list already obtained through Items keeps its
        ' former contents.
        m_ItemList = New List(Of Object)
        m_SelectedIndex = -1
        RaiseEvent SelectedIndexChanged(Me, m_SelectedIndex)
        Me.Invalidate()
    End Sub

    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            ' In the designer, or when GlobalScale equals its default value, the font is used as
            ' given; otherwise 10 pt at a width scale of 1.5 becomes 15 pt.
            If clsMain.IsDesignTime OrElse clsMain.GlobalScale = Nothing Then
                MyBase.Font = value
            Else
                MyBase.Font = New Font(value.Name, value.Size * clsMain.GlobalScale.Width, value.Style)
            End If
        End Set
    End Property

    Public Function TrySelectItem(ByVal toSelect As Object) As Boolean
        ' The Try returns False on any exception, for example when no item has been added yet and
        ' the list is Nothing.
        Try
            Dim indexFound = m_ItemList.IndexOf(toSelect)
            If indexFound = -1 Then
                Return False
            Else
                SelectedIndex = indexFound
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With IgnoreFirstEntry the first item is not counted: for 4 items, index 2 gives "2/3" and
    ''' index 0 gives "-/3". Without it, index 2 gives "3/4" and no selection gives "0/4".
    ''' </summary>
    Public Function GetItemCountText(ByVal EmptyText As String, ByVal IgnoreFirstEntry As Boolean) As String
        ' With one entry or none, nothing remains once the first entry is skipped, so EmptyText is
        ' returned.
        If ItemsCount = 1 And IgnoreFirstEntry = True Then Return EmptyText
        If ItemsCount = 0 And IgnoreFirstEntry = True Then Return EmptyText

        If IgnoreFirstEntry = True Then
            If m_SelectedIndex = 0 Then
                Return "-/" & (ItemsCount - (1)).ToString
            Else
                Return m_SelectedIndex.ToString & "/" & (ItemsCount - (1)).ToString
            End If
        Else
            Return (m_SelectedIndex + 1).ToString & "/" & ItemsCount.ToString
        End If
    End Function

    Public Function ItemText(ByVal Index As Integer) As String
        Return m_ItemList(Index).ToString
    End Function

    Public ReadOnly Property ItemsCount() As Integer
        Get
            If m_ItemList Is Nothing Then
                Return 0
            Else
                Return m_ItemList.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is the live list, or Nothing before the first add; changes made through it raise no
    ''' event and cause no repaint.
    ''' </summary>
    Public ReadOnly Property Items() As IList(Of Object)
        Get
            Return m_ItemList
        End Get
    End Property

    Public Sub ItemDelete(ByVal Item As Object)
        If m_ItemList Is Nothing = False Then

            For I As Integer = 0 To m_ItemList.Count - 1
                ' Is compares references, so only the same instance matches, not an item with an
                ' equal value.
                If m_ItemList(I) Is Item = True Then
                    m_ItemList.Remove(Item)
                    If m_ItemList.Count = 0 Then
                        m_SelectedIndex = -1
                    Else
                        ' After removing the selected item or one before it, the selection moves
                        ' back one place, or to -1 if that falls below zero or the list is now empty.
                        If I <= m_SelectedIndex Then m_SelectedIndex = m_SelectedIndex - 1
                        If m_SelectedIndex < 0 Then m_SelectedIndex = -1
                    End If

                    RaiseEvent SelectedIndexChanged(Me, m_SelectedIndex)

                    Me.Invalidate()

                    Exit For
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Adding leaves the selection at its current value and raises nothing, so a newly filled
    ''' control still shows "No Values" until a tap or a selection.
    ''' </summary>
    Public Sub ItemAdd(ByVal Item As Object)
        If m_ItemList Is Nothing = True Then
            m_ItemList = New List(Of Object)
        End If
        m_ItemList.Add(Item)
    End Sub


    Public Property SelectedItem() As Object
        Get
            ' Returns Nothing both for -1 and for an index past the end of the list.
            If m_SelectedIndex >= 0 Then
                If m_SelectedIndex <= m_ItemList.Count - 1 Then
                    Return m_ItemList(m_SelectedIndex)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            If m_ItemList Is Nothing = False Then
                For I As Integer = 0 To m_ItemList.Count - 1
                    ' Matches by string form, so the first item whose CStr equals CStr(value) is
                    ' chosen; with no match the selection stays as it was and no event fires.
                    If CStr(m_ItemList(I)) = CStr(value) Then
                        m_SelectedIndex = I
                        RaiseEvent SelectedIndexChanged(Me, m_SelectedIndex)
                        Me.Invalidate()
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property

#End Region

#Region "Actions"
    ''' <summary>
    ''' Click is suppressed because selection is handled on mouse-up.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Do nothing.
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.Enabled = True Then
            m_LastSelectedIndex = m_SelectedIndex
            ' On the left half, no selection (-1) jumps to the first item instead of stepping
            ' back.
            If e.X < Me.ClientSize.Width / 2 Then
                If m_SelectedIndex = -1 Then
                    m_SelectedIndex = 0
                Else
                    m_SelectedIndex = m_SelectedIndex - 1
                End If
            Else
                m_SelectedIndex = m_SelectedIndex + 1
            End If

            ' Wrap-around with 3 items: forward from 2 gives 3 and becomes 0, and back from 0
            ' gives -1 and becomes 2. With no items the index stays -1.
            If ItemsCount = 0 Then
                m_SelectedIndex = -1
            ElseIf m_SelectedIndex > m_ItemList.Count - 1 Then
                m_SelectedIndex = 0
            ElseIf m_SelectedIndex < 0 Then
                m_SelectedIndex = m_ItemList.Count - 1
            End If

            RaiseEvent SelectedIndexChanged(Me, m_SelectedIndex)

            Me.Invalidate()
        End If
    End Sub

#End Region

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Two 35-unit arrow slots are reserved, scaled, and the middle fills the rest: at width
        ' 300 and scale 1 the middle spans 35 to 265. The arrows are drawn at their own pixel
        ' size.
        Dim TouchAreaWidth As Integer = Me.ClientSize.Width - (70 * clsMain.GlobalScale.Width)

        ' This image is disposed after drawing, so it is fetched again on every paint.
        Dim TouchArea As Image = My.Resources.Resources.ComboBox
        Dim btnHeight As Integer = 35 * clsMain.GlobalScale.Height
        Dim btnWidth As Integer = 35 * clsMain.GlobalScale.Width

        With e.Graphics
            e.Graphics.DrawImage(ArrowLeft, 0, 0)
            e.Graphics.DrawImage(TouchArea, New Rectangle(btnWidth, 0, TouchAreaWidth, btnHeight), New Rectangle(0, 0, TouchArea.Width, TouchArea.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawImage(ArrowRight, btnWidth + TouchAreaWidth, 0)

            Dim Text As String = "No Values"
            If m_SelectedIndex <> -1 Then
                Text = m_ItemList(m_SelectedIndex).ToString
            End If

            ' m_StdStringFormat centres the text on half the width, and its top sits 12 scaled
            ' units above the vertical centre.
            e.Graphics.DrawString(Text, Me.Font, Brushes.Black, Me.ClientSize.Width / 2, (Me.ClientSize.Height / 2) - (12 * clsMain.GlobalScale.Height), m_StdStringFormat)
        End With
        TouchArea.Dispose()
    End Sub


    Public Sub New()
        m_StdStringFormat = New StringFormat
        m_StdStringFormat.Alignment = StringAlignment.Center

        If clsMain.IsDesignTime = False Then
            ' Der Custom Font muss angepasst werden
            MyBase.Font = New Font(Me.Font.Name, Me.Font.Size * clsMain.GlobalScale.Width, Me.Font.Style)
        End If

        If ArrowLeft Is Nothing Then ArrowLeft = My.Resources.Resources.ComboBoxLeft
        If ArrowRight Is Nothing Then ArrowRight = My.Resources.Resources.ComboBoxRight

    End Sub
End Class
