''' <summary>
''' Shows the active tool's DMS channels as a paged grid of painted boxes, at most 16 per page, and
''' opens a per-channel settings dialog when a box is clicked. ShowDMSBoxDialog sets up the state,
''' runs the form modally, and calls ResetPrimaryDialogSettings when the form closes without OK
''' after any change. AdaptLayout derives the grid size and cell sizes from the channel count, and
''' CheckButtons keeps the page index in range and enables paging. OnPaint draws each box into an
''' off-screen bitmap before copying it to the screen. OnMouseUp maps a click back to a channel
''' number using the same grid fields, so painting and hit-testing must share one layout.
''' </summary>
Public Class frmDMSSettings
    Inherits Sellator.SellatorForm

    Private m_Rows As Integer = 0
    Private m_Columns As Integer = 0
    Private m_ColWidth As Integer = 0
    Private m_RowHeight As Integer = 0
    Private m_TopPartHeight As Integer
    ''' <summary>
    ''' Inset in pixels between a box's outer cell and its coloured top and lower strips.
    ''' </summary>
    Private Const CONSTBorderWidth As Integer = 4

    ''' <summary>
    ''' Matches the largest grid that AdaptLayout picks (2 rows × 8 columns). Page p shows channels
    ''' p*16 through p*16+15.
    ''' </summary>
    Private Const m_BoxesPerPage As Integer = 16
    Private m_FontTemplate As Object = New Font("Arial", 16, FontStyle.Bold)
    Private m_Buffer As Bitmap
    Private m_CurrentPage As Integer = 0
    Private m_BoxCount As Integer
    Private m_StdStringFormat As New StringFormat
    ''' <summary>
    ''' Set by a channel edit or a count change. If the dialog then closes without OK, this flag
    ''' makes ShowDMSBoxDialog call ResetPrimaryDialogSettings.
    ''' </summary>
    Private m_ChangesMade As Boolean
    Private m_ShowReadonly As Boolean

    Public Function ShowDMSBoxDialog(ByVal ShowReadonly As Boolean) As System.Windows.Forms.DialogResult


        m_BoxCount = clsMain.Base.Tools.ActiveTool.DmsData.DialogChannelCount
        m_ShowReadonly = ShowReadonly

        ' The form is shrunk to end just below the exit button and is then centred on the primary
        ' screen.
        Me.Height = btnExit.Bottom + 5
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2), _
                                    (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2))

        clsMain.Base.Language.TranslateForm(Me)
        CheckButtons()
        AdaptLayout()
        m_ChangesMade = False

        ' In read-only mode the inputs and the OK button are turned off. m_ShowReadonly is also
        ' passed on to each channel dialog.
        If ShowReadonly Then
            txtDMSChannelCount.Enabled = False
            txtMaxPressure.Enabled = False
            txtCycleTime.Enabled = False
            btnEnter.Visible = False
            chkInvertAlarm.Enabled = False
        End If

        Me.ShowDialog()

        ' Not binds more loosely than =, so this reads as "(result is not OK) And changes were
        ' made".
        If Not Me.DialogResult = Windows.Forms.DialogResult.OK And m_ChangesMade Then
            clsMain.Base.Tools.ActiveTool.DmsData.ResetPrimaryDialogSettings()
        End If

        Return Me.DialogResult
    End Function

    ''' <summary>
    ''' Picks the grid for the channel count. For example, 10 channels gives 2×6. With a 600×300
    ''' panel, 600/6−0.5=99.5 is stored as 100 because VB rounds half to even; the height becomes
    ''' 150 and the top part 50.
    ''' </summary>
    Private Sub AdaptLayout()
        m_BoxCount = clsMain.Base.Tools.ActiveTool.DmsData.DialogChannelCount
        Select Case m_BoxCount
            Case Is <= 4
                m_Rows = 1
                m_Columns = 4
            Case Is <= 8
                m_Rows = 1
                m_Columns = 8
            Case Is <= 12
                m_Rows = 2
                m_Columns = 6
            Case Else
                m_Rows = 2
                m_Columns = 8
        End Select

        m_ColWidth = (panBoxes.Width / m_Columns) - 0.5
        m_RowHeight = (panBoxes.Height / m_Rows) - 0.5
        m_TopPartHeight = m_RowHeight / 3

    End Sub

    Private Sub CheckButtons()
        ' show navigation buttons only if matching
        btnLeft.Enabled = False
        btnRight.Enabled = False
        ' this is just in case we have deleted a channel...

        If (m_CurrentPage * m_BoxesPerPage) >= m_BoxCount Then m_CurrentPage = 0
        If m_CurrentPage > 0 Then
            btnLeft.Enabled = True
        End If
        ' Enables Right only when channels remain past this page. With 20 channels, page 0 gives
        ' 20−16=4 (enabled) and page 1 gives 20−32 (disabled).
        If (clsMain.Base.Tools.ActiveTool.DmsData.DialogChannelCount - ((m_CurrentPage + 1) * m_BoxesPerPage)) > 0 Then
            btnRight.Enabled = True
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Left empty so that the background is not erased separately. OnPaint clears its buffer to
    ''' BackColor and copies it over the whole form.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Gx As Graphics

        ' Create a buffer and a graphicscontext
        If m_Buffer Is Nothing Then m_Buffer = New Bitmap(Me.Width, Me.Height)
        Gx = Graphics.FromImage(m_Buffer)

        ' Clear the background
        Gx.Clear(Me.BackColor)
        PaintBoxes(Gx)

        ' Draw buffer to screen
        e.Graphics.DrawImage(m_Buffer, 0, 0)
        Gx.Dispose()

        MyBase.OnPaint(e)

    End Sub

    Private Sub PaintBoxes(ByVal graphics As Graphics)
        Dim i As Integer
        Dim BoxLast As Integer
        Dim BoxFirst As Integer
        Dim RefZoneName As String
        Dim SensitivityText As String

        ' Collect relevand data
        With clsMain.Base.Tools.ActiveTool.DmsData
            ' Clamps the page's last index to the last channel, so a partly filled final page
            ' draws only the channels that exist.
            BoxLast = Math.Min(((m_CurrentPage + 1) * m_BoxesPerPage) - 1, .DialogChannelCount - 1)

            ' i is the slot on the page (0–15) used for grid placement, while BoxIndex is the
            ' absolute channel index.
            i = 0
            For BoxIndex As Integer = (m_CurrentPage * m_BoxesPerPage) To BoxLast
                RefZoneName = "-"
                SensitivityText = .DialogChannels(BoxIndex).PrimaryDialogSettings.Sensitivity.ToString & " pC/bar"
                ' A reference zone number is treated as 1-based and is shown only when it lies in
                ' 1..Zones.Count; otherwise "-" is kept.
                If .DialogChannels(BoxIndex).PrimaryDialogSettings.RefZoneNo > 0 And _
                    .DialogChannels(BoxIndex).PrimaryDialogSettings.RefZoneNo <= clsMain.Base.Tools.ActiveTool.Zones.Count Then
                    ' -1 → index to the array starts with 0!
                    If .DialogChannels(BoxIndex).PrimaryDialogSettings.RefZoneNo > 0 Then
                        RefZoneName = clsMain.Base.Tools.ActiveTool.Zones(.DialogChannels(BoxIndex).PrimaryDialogSettings.RefZoneNo - 1).Caption
                    Else
                        RefZoneName = ""
                    End If
                End If
                PaintBox(graphics, i, clsMain.Base.Tools.ActiveTool.DmsData.DialogChannels(BoxIndex).No.ToString, _
                    RefZoneName, _
                    SensitivityText, _
                    IIf((BoxIndex Mod 2 = 0) Or True, BrushPartBottonOK, BrushPartBottonWarning), _
                    BrushBackground)
                i += 1
            Next ' BoxIndex
        End With

    End Sub

    Private Sub PaintBox(ByVal Graphics As System.Drawing.Graphics, _
                        ByVal BoxIndex As Integer, _
                        ByVal Header As String, _
                        ByVal Message0 As String, _
                        ByVal Message1 As String, _
                        ByVal BrushMain As Brush, _
                        ByVal BrushBack As Brush)
        Dim Rect As Rectangle
        Dim PaintFont As Font
        Dim Col As Integer
        Dim Row As Integer

        ' get x/y out of BoxIndex
        Col = BoxIndex Mod m_Columns
        Row = BoxIndex \ m_Columns

        Rect = New Rectangle(panBoxes.Left + (Col * m_ColWidth), _
                             panBoxes.Top + (Row * m_RowHeight), _
                             m_ColWidth, _
                             m_RowHeight)
        Graphics.FillRectangle(BrushBack, Rect)

        ' Draw the TopSide 
        PaintFont = frmDMSSettings.MinimizeFontSize(Graphics, m_FontTemplate, Rect.Size, Header)
        Rect = New Rectangle(panBoxes.Left + (Col * m_ColWidth) + CONSTBorderWidth, _
                             panBoxes.Top + (Row * m_RowHeight) + CONSTBorderWidth, _
                             m_ColWidth - (CONSTBorderWidth * 2), _
                             m_TopPartHeight - CONSTBorderWidth)
        ' The top strip is m_TopPartHeight−4 tall. With a row height of 150 that is 46 px,
        ' starting 4 px below the cell top.
        Graphics.FillRectangle(BrushPartTop, Rect)
        Graphics.DrawString(Header, PaintFont, BrushText, Rect, m_StdStringFormat)
        ' MinimizeFontSize can return the template itself, which is shared and must stay alive, so
        ' only a newly made font is disposed.
        If PaintFont IsNot m_FontTemplate Then PaintFont.Dispose()

        ' Draw the lower part
        PaintFont = frmDMSSettings.MinimizeFontSize(Graphics, m_FontTemplate, Rect.Size, Message0)
        Rect = New Rectangle(panBoxes.Left + (Col * m_ColWidth) + CONSTBorderWidth, _
                             panBoxes.Top + (Row * m_RowHeight) + m_TopPartHeight + CONSTBorderWidth, _
                             m_ColWidth - (CONSTBorderWidth * 2), _
                             (m_TopPartHeight * 2) - (CONSTBorderWidth * 2))
        Graphics.FillRectangle(BrushMain, Rect)
        Rect.Height = Rect.Height / 2
        Graphics.DrawString(Message0, PaintFont, BrushText, Rect, m_StdStringFormat)
        If PaintFont IsNot m_FontTemplate Then PaintFont.Dispose()
        PaintFont = frmDMSSettings.MinimizeFontSize(Graphics, m_FontTemplate, Rect.Size, Message1)
        Rect.Y = Rect.Y + Rect.Height
        Graphics.DrawString(Message1, PaintFont, BrushText, Rect, m_StdStringFormat)
        If PaintFont IsNot m_FontTemplate Then PaintFont.Dispose()

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Col As Integer = -1
        Dim Row As Integer = -1
        Dim MouseRelXY As Point
        Dim ChannelSettingsDialog As frmChannelSettings
        Dim ChannelNo As Integer

        ' get Col/Row out of MousePosition
        MouseRelXY = New Point(e.X - panBoxes.Left, e.Y - panBoxes.Top)

        ' => X
        For i As Integer = 0 To m_Columns - 1
            ' Columns are tested in order, so an x value exactly on a shared border counts as the
            ' left column.
            If (MouseRelXY.X >= (i * m_ColWidth)) And _
                (MouseRelXY.X <= ((i * m_ColWidth) + m_ColWidth)) Then
                ' we got it → store it
                Col = i + 1 ' one based!
                Exit For
            End If
        Next  ' i
        ' => Y
        For i As Integer = 0 To m_Rows - 1
            If (MouseRelXY.Y >= (i * m_RowHeight)) And _
                    (MouseRelXY.Y <= ((i * m_RowHeight) + m_RowHeight)) Then
                ' we got it → store it
                Row = i + 1 ' one based!
                Exit For
            End If
        Next  ' i

        If Col <> -1 And Row <> -1 Then
            ' Get x/y into channel-No:
            ChannelNo = ((Row - 1) * m_Columns) + Col
            ChannelNo = ChannelNo + (m_CurrentPage * m_BoxesPerPage)
            ' Clicks on empty cells of a partly filled last page give numbers above the count and
            ' are ignored.
            If ChannelNo <= clsMain.Base.Tools.ActiveTool.DmsData.DialogChannelCount Then
                ' Now we can show the settings-dialog
                ChannelSettingsDialog = New frmChannelSettings
                If ChannelSettingsDialog.ShowChannelSettingDialog(ChannelNo, m_ShowReadonly) = Windows.Forms.DialogResult.OK Then
                    m_ChangesMade = True
                    Me.Invalidate()
                End If
            End If
        End If

        MyBase.OnMouseUp(e)
    End Sub


    Public Overrides Sub Refresh()
        ' Invalidates the whole form first, so that the base Refresh repaints every box at once.
        Me.Invalidate()
        MyBase.Refresh()
    End Sub



    ''' <summary>
    ''' Tries sizes 14 down to 4 in the source font's face and style, and returns the first size
    ''' whose measured text fits MaxSize. Rejected fonts are disposed. If none fits, SourceFont
    ''' itself is returned, which callers must not dispose.
    ''' </summary>
    Private Shared Function MinimizeFontSize(ByVal Gx As Graphics, ByVal SourceFont As Font, ByVal MaxSize As Size, ByVal TextToMinimize As String) As Font
        Dim CurrentFont As Font
        Dim TestSize As SizeF
        For i As Integer = 14 To 4 Step -1
            CurrentFont = New Font(SourceFont.Name, i, SourceFont.Style)
            TestSize = Gx.MeasureString(TextToMinimize, CurrentFont)
            If (TestSize.Width <= MaxSize.Width) And (TestSize.Height <= MaxSize.Height) Then
                Return CurrentFont
            End If
            CurrentFont.Dispose()
        Next ' i – size by size
        Return SourceFont
    End Function

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich
        InitializeComponent()
        ' One centred format is shared by every DrawString call, so each text is centred both ways
        ' in its strip.
        m_StdStringFormat.LineAlignment = StringAlignment.Center
        m_StdStringFormat.Alignment = StringAlignment.Center

        cmbPerCount.ItemAdd("10")
        cmbPerCount.ItemAdd("100")
        cmbPerCount.ItemAdd("1000")

    End Sub
    Private BrushBackground As New SolidBrush(Color.DarkGray)
    Private BrushPartTop As New SolidBrush(Color.FromArgb(31, 70, 125))
    Private BrushPartBottonOK As New SolidBrush(Color.Yellow)
    Private BrushPartBottonWarning As New SolidBrush(Color.Red)
    Private BrushText As New SolidBrush(Color.Black)

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        m_CurrentPage -= 1
        CheckButtons()
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        m_CurrentPage += 1
        CheckButtons()
    End Sub

    Private Sub frmDMSSettings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Re-reads the channel count each time the form becomes active, so the grid and paging
        ' follow the current data.
        AdaptLayout()
        CheckButtons()
    End Sub

    Private Sub txtDMSChannelCount_ValueChanged(ByVal NewValue As Double) Handles txtDMSChannelCount.ValueChanged

        ' The new count is read from the control's text rather than from NewValue, and it is
        ' written straight into the tool's DMS data. ShowDMSBoxDialog's reset undoes this if the
        ' dialog is not confirmed.
        clsMain.Base.Tools.ActiveTool.DmsData.DialogChannelCount = CType(txtDMSChannelCount.Text, Integer)
        m_ChangesMade = True
        AdaptLayout()
        CheckButtons()

    End Sub


End Class
