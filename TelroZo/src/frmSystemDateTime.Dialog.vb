' A modal dialog lets the user step a date and time with buttons and, when confirmed, passes it to
' SetSystemDateTime(False). ShowSystemDateTimeDialog first calls GetSystemDateTime, fills the
' labels and blocks in ShowDialog. HandleMainAction records the result when Enter or Exit closes
' the form, and that result decides whether the value is applied. m_NewDateTime is the working
' value that every stepping button changes and ShowDateAndTime displays.
Imports System.Runtime.InteropServices

Public Class frmSystemDateTime
    '---------------------------------------------------------------------------------------------
    'Declarations
    '---------------------------------------------------------------------------------------------
    Private m_NewDateTime As Date
    Private m_SystemDateTimeDialogResult As System.Windows.Forms.DialogResult

    ''' <summary>
    ''' Sequential layout keeps the eight 16-bit fields in the Win32 SYSTEMTIME order, so the ByRef
    ''' declarations below can pass it to CoreDll.dll as a pointer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Private Structure SYSTEMTIME
        Public Year As UShort
        Public Month As UShort
        Public DayOfWeek As UShort
        Public Day As UShort
        Public Hour As UShort
        Public Minute As UShort
        Public Second As UShort
        Public Milliseconds As UShort
    End Structure

    Private Declare Function GetLocalTime Lib "CoreDll.dll" (ByRef lpSystemTime As SYSTEMTIME) As UInteger
    Private Declare Function SetLocalTime Lib "CoreDll.dll" (ByRef lpSystemTime As SYSTEMTIME) As UInteger
    Private Declare Function SetSystemTime Lib "CoreDll.dll" (ByRef lpSystemTime As SYSTEMTIME) As UInteger

    '---------------------------------------------------------------------------------------------
    'Methods
    '---------------------------------------------------------------------------------------------
    Public Function ShowSystemDateTimeDialog() As DialogResult
        GetSystemDateTime()
        ShowDateAndTime()
        Me.ShowDialog()
        ' If the form closes without either button, the field keeps its default None, so nothing
        ' is applied.
        If m_SystemDateTimeDialogResult = Windows.Forms.DialogResult.OK Then
            SetSystemDateTime(False)
        End If
        Return m_SystemDateTimeDialogResult
    End Function
    ''' <summary>
    ''' Stores the value first because the Boolean overload takes only the flag and works from
    ''' m_NewDateTime.
    ''' </summary>
    Friend Sub SetSystemDateTime(ByVal newTime As Date, ByVal isUTCTime As Boolean)
        m_NewDateTime = newTime
        SetSystemDateTime(isUTCTime)
    End Sub
    ''' <summary>
    ''' Forwards both arguments to the Friend overload, so the work finishes before this call
    ''' returns.
    ''' </summary>
    Public Sub DelayedSetSystemDateTime(ByVal newTime As Date, ByVal isUTCTime As Boolean)
        Me.SetSystemDateTime(newTime, isUTCTime)
    End Sub
    Private Sub ShowDateAndTime()
        ' Each part gets two digits, or four for the year, and the time uses a 24-hour clock with
        ' a dot, so 14:05 shows as "14.05".
        labDay.Text = m_NewDateTime.ToString("dd")
        labMonth.Text = m_NewDateTime.ToString("MM")
        labYear.Text = m_NewDateTime.ToString("yyyy")
        labTime.Text = m_NewDateTime.ToString("HH.mm")
    End Sub

    '---------------------------------------------------------------------------------------------
    'Events
    '---------------------------------------------------------------------------------------------
    Private Sub frmSystemDateTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me
            ' Centres the form on the primary screen: a 240-pixel-wide screen and a 200-pixel form
            ' give Left = 20.
            .Left = CInt(Screen.PrimaryScreen.Bounds.Width / 2 - .Width / 2)
            .Top = CInt(Screen.PrimaryScreen.Bounds.Height / 2 - .Height / 2)
        End With

        With HeaderDateTime
            ' Leaves a 5-pixel margin on each side of the header.
            .Left = 5 : .Top = 5
            .Width = Me.Width - 10
            .Text = clsMain.Base.Language.GetText("HeaderDateTime", "Datum/Zeit setzen")
        End With

    End Sub
    Private Sub HandleMainAction(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnEnter.Click, btnExit.Click, _
            btnDateDayAdd.Click, btnDateDayMinus.Click, _
            btnDateMonthAdd.Click, btnDateMonthMinus.Click, _
            btnDateYearAdd.Click, btnDateYearMinus.Click, _
            btnTimeAdd.Click, btnTimeMinus.Click

        ' Upper-casing the name makes the match case-insensitive. A sender that is not a
        ' SellatorButton makes CType throw.
        Select Case CType(sender, Sellator.SellatorButton).Name.ToUpperInvariant
            Case "BTNDATEYEARADD"
                m_NewDateTime = m_NewDateTime.AddYears(1)
                ShowDateAndTime()
            Case "BTNDATEYEARMINUS"
                m_NewDateTime = m_NewDateTime.AddYears(-1)
                ShowDateAndTime()
            Case "BTNDATEMONTHADD"
                ' AddMonths clamps to the month's last day, so 31 January plus one month gives 28
                ' or 29 February.
                m_NewDateTime = m_NewDateTime.AddMonths(1)
                ShowDateAndTime()
            Case "BTNDATEMONTHMINUS"
                m_NewDateTime = m_NewDateTime.AddMonths(-1)
                ShowDateAndTime()
            Case "BTNDATEDAYADD"
                m_NewDateTime = m_NewDateTime.AddDays(1)
                ShowDateAndTime()
            Case "BTNDATEDAYMINUS"
                m_NewDateTime = m_NewDateTime.AddDays(-1)
                ShowDateAndTime()
            Case "BTNTIMEADD"
                ' Steps of five minutes can cross midnight: 23:58 becomes 00:03 the next day, and
                ' the date labels change too.
                m_NewDateTime = m_NewDateTime.AddMinutes(5)
                ShowDateAndTime()
            Case "BTNTIMEMINUS"
                m_NewDateTime = m_NewDateTime.AddMinutes(-5)
                ShowDateAndTime()
            Case "BTNEXIT"
                ' Close ends the ShowDialog call in ShowSystemDateTimeDialog, which then reads
                ' this field, not the form's DialogResult.
                m_SystemDateTimeDialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            Case "BTNENTER"
                m_SystemDateTimeDialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
        End Select
    End Sub
End Class
