' Modal dialog that lets the user pick a tool file for one storage location by typing a search
' text on an on-screen keyboard. ShowToolSearchDialog sets the location, fills the list and then
' blocks in ShowDialog. Every keyboard change truncates the text and refills the list through
' ShowTools. Selecting an entry records its tool name and enables Enter; Enter or Exit store OK or
' Cancel and close the form, and that stored value is what the dialog returns. The caller reads
' SelectedToolName afterwards.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports SellatorBase
Public Class frmToolSearch
  Inherits Sellator.SellatorForm

    ''' <summary>
    ''' Maximum search text length; longer input is cut to this length.
    ''' </summary>
    Dim m_MaxCharCount As Integer = 20
  Private m_DialogResult As DialogResult
  Private m_Location As SellatorBase.eToolLocation
  Private m_SelectedToolName As String

  Private Sub Keyboard_ValueChanged(ByVal NewValue As String) Handles KeyBoard.ValueChanged
    Dim tmpVal As String = NewValue

    If tmpVal.Length > m_MaxCharCount Then
      tmpVal = tmpVal.Substring(0, m_MaxCharCount)
      ' Writing the cut value back keeps the keyboard showing the text that is actually searched.
      Keyboard.Value = tmpVal
    End If

    txtTextValue.Text = tmpVal
    ShowTools(tmpVal)
  End Sub


  Public ReadOnly Property SelectedToolName() As String
    Get
      Return m_SelectedToolName
    End Get
  End Property


    Public Function ShowToolSearchDialog(ByVal Loc As eToolLocation, ByVal LocationDescription As String) As System.Windows.Forms.DialogResult
        m_Location = Loc
        LabLocationName.Text = LocationDescription

        HeaderToolSearch.Text = clsMain.Base.Language.GetText("HeaderToolLoad", "Werkzeug laden")
        Me.txtTextValue.Text = ""
        ShowTools("")
        clsMain.Base.Language.TranslateForm(Me)
        ' Centres the form on the primary screen; a 240-wide form on a 640-wide screen gets X =
        ' 320 - 120 = 200.
        Me.Location = New Point(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2)
        Me.ShowDialog()
        ' Only Enter or Exit set this field, so closing the form any other way returns
        ' DialogResult.None.
        Return Me.m_DialogResult
    End Function

  Private Sub ShowTools(ByVal Pattern As String)
    ' Enter is disabled on each refresh; lstTools_SelectedIndexChanged enables it again once an
    ' item is selected.
    btnEnter.Enabled = False
    With lstTools
      .Items.Clear()
      ' Always fetches every file for the location, so the counter can show matches against the
      ' total.
      Dim AllTools As ToolFileItems = clsMain.Base.Tools.GetToolFileItems(m_Location, "")
      Dim Cnt As Integer = 0

      For Each itm As ToolFileItem In AllTools
        ' Non-default TelroZo Files NOT show as new tool
        Dim addit As Boolean = True

        ' On local or USB storage, the file whose base name equals the device default tool file is
        ' hidden, and other TELROZO-prefixed files are hidden everywhere.
        If (itm.Location = eToolLocation.tlLocal) Or (itm.Location = eToolLocation.tlUSB) Then
          If (HasSameName(itm.Filename, clsMain.Base.Tools.DeviceDefaultToolFileName)) Then
            addit = False
          End If
        End If

        ' Other files starting with TELROZO, in any case, are hidden.
        If (itm.Filename.ToUpper().StartsWith("TELROZO") And Not HasSameName(itm.Filename, clsMain.Base.Tools.DeviceDefaultToolFileName)) Then
          addit = False
        End If

                'else check pattern
                If (addit) And (Pattern <> "") Then
                    ' Case-insensitive substring match on the tool name, not the file name;
                    ' "DRILL" matches "Drill 6mm".
                    addit = itm.Toolname.ToUpper.Contains(Pattern.ToUpper)
                End If
                If (addit) Then
                    .Items.Add(itm)
                    Cnt = Cnt + 1
                End If
            Next
            ' A single match is preselected and its name is stored. Otherwise the selection and
            ' the stored name are cleared.
            If .Items.Count = 1 Then
                .SelectedIndex = 0
                Me.m_SelectedToolName = (DirectCast(.Items.Item(0), ToolFileItem)).Toolname
            Else
                .SelectedIndex = -1
                Me.m_SelectedToolName = ""
            End If

            ' Shows matches over all files, for example "3 / 12"; hidden files still count in the
            ' total.
            Me.labToolCounter.Text = Cnt.ToString & " / " & AllTools.Count
        End With
    End Sub

    Private Sub lstTools_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTools.SelectedIndexChanged
    ' Clearing the list or setting SelectedIndex to -1 can leave no selected item; in that case
    ' the stored name and Enter stay as they are.
    If lstTools.SelectedItem Is Nothing Then Return

    m_SelectedToolName = DirectCast(lstTools.SelectedItem, ToolFileItem).Toolname
    btnEnter.Enabled = True
  End Sub

    ''' <summary>
    ''' Compares names case-insensitively and strips the last extension only when both names contain
    ''' a dot. "Telrozo.tol" and "TELROZO.TXT" both become TELROZO and match, while "telrozo" and
    ''' "telrozo.tol" do not.
    ''' </summary>
    Private Function HasSameName(ByVal a As String, ByVal b As String)

        Dim x, y As String
        x = a.ToUpper
        y = b.ToUpper

        If (a.Contains(".")) And (b.Contains(".")) Then
            x = x.Remove(x.LastIndexOf("."c), x.Length - x.LastIndexOf("."c))
            y = y.Remove(y.LastIndexOf("."c), y.Length - y.LastIndexOf("."c))
        End If
        Return (x = y)
    End Function

    Private Sub frmToolSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
    ' This stored result is what ShowToolSearchDialog returns once ShowDialog ends.
    m_DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
    m_DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

End Class
