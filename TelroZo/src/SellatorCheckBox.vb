''' <summary>
''' Draws a checkbox from four shared bitmaps chosen by the enabled and checked state, and sizes
''' itself to the drawn bitmap. A click on an enabled box toggles Checked, which repaints, and then
''' raises CheckStateChanged.
''' </summary>
Public Class SellatorCheckBox
    Inherits Control

    Public Event CheckStateChanged()

    Private m_Checked As Boolean = False
    Private m_StdStringFormat As StringFormat
    Private m_PenBlack As Pen = New Pen(Color.Black, 1)


    ''' <summary>
    ''' Shared by all instances and loaded by the first constructor call only, which the Nothing
    ''' check on this field detects.
    ''' </summary>
    Private Shared BitmapCheckedActive As Bitmap
    Private Shared BitmapUnCheckedActive As Bitmap
    Private Shared BitmapCheckedPassive As Bitmap
    Private Shared BitmapUnCheckedPassive As Bitmap

    Public Sub New()
        If BitmapCheckedActive Is Nothing Then
            BitmapCheckedActive = My.Resources.CheckboxCheckedActiv
            BitmapUnCheckedActive = My.Resources.CheckboxUncheckedActiv
            BitmapCheckedPassive = My.Resources.CheckboxCheckedDisabled
            BitmapUnCheckedPassive = My.Resources.CheckboxUncheckedDisabled
        End If
    End Sub

    Public Property Checked() As Boolean
        Set(ByVal Value As Boolean)
            m_Checked = Value
            Invalidate()
        End Set
        Get
            Return m_Checked
        End Get
    End Property
    ''' <summary>
    ''' Disabled boxes ignore clicks; the event fires after Checked has already changed.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If Me.Enabled Then
            Me.Checked = Not Me.Checked
            RaiseEvent CheckStateChanged()
            Me.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Left empty, so the MouseUp event is not raised for this control.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim l_Bitmap As Bitmap = Nothing

        If Me.Enabled Then
            If m_Checked Then
                l_Bitmap = BitmapCheckedActive
            Else
                l_Bitmap = BitmapUnCheckedActive
            End If
        Else
            If m_Checked Then
                l_Bitmap = BitmapCheckedPassive
            Else
                l_Bitmap = BitmapUnCheckedPassive
            End If
        End If

        e.Graphics.DrawImage(l_Bitmap, 0, 0)
        ' The control is resized to the bitmap after each paint, so outside sizing does not stick.
        Me.Size = l_Bitmap.Size()

    End Sub

End Class
