Imports System.Drawing
Imports System.Windows.Forms


''' <summary>
''' On-screen touch keyboard drawn from one bitmap; taps are mapped to a row and column of a
''' comma-separated key layout, and the result is edited into an internal text value that is
''' reported through events.
''' </summary>
Public Class SellatorTextKeyboard
    Inherits Control

    ''' <summary>
    ''' Raised only after a tap has actually changed the text, and only once m_Value already holds
    ''' the new text, so handlers reading Value see the updated string.
    ''' </summary>
    Public Event ValueChanged(ByVal NewValue As String)
    ''' <summary>
    ''' Raised for the ENTER and EXIT keys, which leave the text unchanged.
    ''' </summary>
    Public Event ExtendedKeyPressed(ByVal Key As eExtendedKey)

    ''' <summary>
    ''' Part1 is drawn while shift is active and Part2 otherwise; DefinePossibleCharacters replaces
    ''' both to match the language and character mode.
    ''' </summary>
    Private m_PicPart1 As Image = My.Resources.KeyBoard_Part1
    Private m_PicPart2 As Image = My.Resources.KeyBoard_Part2
    Private m_YPosOffset As Integer = 3
    ''' <summary>
    ''' Left margin per keyboard row, indexed by row number, so the staggered rows line up with the
    ''' drawn keys; only five rows exist.
    ''' </summary>
    Private m_XPosOffset() As Integer = {40, 10, 40, 10, 10}
    ''' <summary>
    ''' Five layout rows each, one comma-separated string per row; an entry's position in the row is
    ''' its column index.
    ''' </summary>
    Private m_KeysShift() As String
    Private m_KeysNoShift() As String
    Private m_Value As String
    Private m_IsShiftActiv As Boolean = False
    Private m_IsOnlyFileSystemCharacters As Boolean = False
    ''' <summary>
    ''' Changing the mode rebuilds both the images and the key rows and then repaints, so the
    ''' visible keys and the hit map stay in step.
    ''' </summary>
    Public Property IsOnlyFileSystemCharacters() As Boolean
        Get
            Return m_IsOnlyFileSystemCharacters
        End Get
        Set(ByVal value As Boolean)
            m_IsOnlyFileSystemCharacters = value
            DefinePossibleCharacters()
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Setting an empty string switches shift on so the next letter is upper case; setting any
    ''' other text leaves the shift state as it was.
    ''' </summary>
    Public Overloads Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            Me.m_Value = value
            If Me.m_Value = "" Then
                Me.m_IsShiftActiv = True
                Me.Invalidate()
            End If
        End Set
    End Property
    Enum eExtendedKey
        skExit
        skEnter
    End Enum


    ''' <summary>
    ''' Left empty so no background is painted; OnPaint resizes the control to the image, which then
    ''' covers it completely.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Maps a pixel coordinate to a 60-pixel cell index from 0 to 15, after removing the row or
    ''' column margin; anything outside every cell falls back to 0.
    ''' </summary>
    Private Function GetKeyIndex(ByVal XorY As Integer, ByVal TOPorLEFTOffset As Integer) As Integer
        ' The tap is converted back to unscaled pixels, e.g. Y 150 at scale 1.5 gives 100.
        XorY = CInt(XorY / clsMain.GlobalScale.Width)
        Dim Index As Integer = 0
        For i As Integer = 0 To 15
            ' Both ends are inclusive, so a coordinate exactly on a border such as 60 matches the
            ' lower cell (0) first; e.g. Y 130 with margin 3 gives 127, which is row 2.
            If XorY - TOPorLEFTOffset >= i * 60 And XorY - TOPorLEFTOffset <= i * 60 + 60 Then
                Index = i
                Exit For
            End If
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Works on a copy of the text and commits it only if it differs, so a tap that adds nothing
    ''' raises no event.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Dim tmpValue As String = Me.m_Value

        ' Any exception is swallowed, e.g. a tap low enough to give row 6 indexes past
        ' m_XPosOffset, or an event handler throws; the text then stays unchanged.
        Try
            Dim RowIDX As Integer = 0
            Dim ColOffset As Integer = 0
            Dim ColIDX As Integer = 0
            Dim Keys() As String

            ' The row is found first because each row has its own left margin for the column
            ' lookup.
            RowIDX = GetKeyIndex(e.Y, Me.m_YPosOffset)
            ColOffset = e.X - Me.m_XPosOffset(RowIDX)
            ColIDX = GetKeyIndex(e.X, Me.m_XPosOffset(RowIDX))


            ' Columns 10 and 11 of the top row act as backspace, so the BACK entry never reaches
            ' the Select below; on empty text nothing is removed.
            If RowIDX = 0 And (ColIDX = 10 Or ColIDX = 11) Then
                If Not tmpValue = "" Then
                    tmpValue = tmpValue.Substring(0, tmpValue.Length - 1)
                End If
            Else
                If Me.m_IsShiftActiv = True Then
                    Keys = Me.m_KeysShift(RowIDX).Split(","c)
                Else
                    Keys = Me.m_KeysNoShift(RowIDX).Split(","c)
                End If
                Dim Max As Integer = Keys.Length - 1
                ' Columns past the end of the row's list are ignored.
                If ColIDX <= Max Then
                    Dim SingleChar As String
                    SingleChar = Keys(ColIDX)
                    If Me.m_IsShiftActiv = True Then
                        SingleChar = Keys(ColIDX)
                    Else
                        SingleChar = Keys(ColIDX)
                    End If

                    Select Case SingleChar
                        Case "SHIFT"
                            Me.m_IsShiftActiv = Not Me.m_IsShiftActiv
                            Me.Invalidate()
                        Case "ENTER"
                            RaiseEvent ExtendedKeyPressed(eExtendedKey.skEnter)
                        Case "EXIT"
                            RaiseEvent ExtendedKeyPressed(eExtendedKey.skExit)
                        ' Comma is the list separator in the layout strings, so the comma key is
                        ' stored as the word COMMA.
                        Case "COMMA"
                            tmpValue &= ","
                        Case Else
                            ' Empty entries are dead keys; single-space entries in the bottom row
                            ' append a space.
                            If SingleChar <> "" Then tmpValue &= SingleChar
                    End Select
                End If

            End If

            ' VB string comparison treats Nothing as an empty string, so an unset value and ""
            ' count as equal here.
            If Me.m_Value <> tmpValue Then
                Me.m_Value = tmpValue
                RaiseEvent ValueChanged(Me.m_Value)
                ' Auto capitalisation: shift goes on when the text becomes empty and off once it
                ' holds exactly one character.
                If Me.m_Value = "" Then
                    Me.m_IsShiftActiv = True
                    Me.Invalidate()
                ElseIf Me.m_Value.Length = 1 Then
                    Me.m_IsShiftActiv = False
                    Me.Invalidate()
                End If
            End If

        Catch ex As Exception
            ' do nothing 
        End Try

    End Sub

    ''' <summary>
    ''' Forces the control size to the image size, and chooses the image by shift state.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.Size.Height <> Me.m_PicPart1.Height Or Me.Size.Width <> Me.m_PicPart1.Width Then Me.Size = Me.m_PicPart1.Size

        If Me.m_IsShiftActiv = True Then
            e.Graphics.DrawImage(Me.m_PicPart1, 0, 0)
        Else
            e.Graphics.DrawImage(Me.m_PicPart2, 0, 0)
        End If

        MyBase.OnPaint(e)
    End Sub
    ''' <summary>
    ''' Builds both images and all ten layout rows for the current language and mode; the French
    ''' branch uses a different letter order.
    ''' </summary>
    Private Sub DefinePossibleCharacters()
        ReDim Me.m_KeysShift(4)
        ReDim Me.m_KeysNoShift(4)
        If Me.m_IsOnlyFileSystemCharacters = True Then
            If clsMain.Base.Language.ShortCut = "FR" Then
                Me.m_PicPart1 = My.Resources.KeyBoard_Part3_FR
                Me.m_PicPart2 = My.Resources.KeyBoard_Part4_FR
            Else
                Me.m_PicPart1 = My.Resources.KeyBoard_Part3
                Me.m_PicPart2 = My.Resources.KeyBoard_Part4
            End If
        Else
            If clsMain.Base.Language.ShortCut = "FR" Then
                Me.m_PicPart1 = My.Resources.KeyBoard_Part1_FR
                Me.m_PicPart2 = My.Resources.KeyBoard_Part2_FR
            Else
                Me.m_PicPart1 = My.Resources.KeyBoard_Part1
                Me.m_PicPart2 = My.Resources.KeyBoard_Part2
            End If
        End If

        If clsMain.Base.Language.ShortCut = "FR" Then
            Me.m_KeysShift(0) = "1,2,3,4,5,6,7,8,9,0,BACK"
            If Me.m_IsOnlyFileSystemCharacters = True Then
                ' The trailing comma keeps an empty eleventh entry, so column positions match the
                ' full layout even though '/' and '!' are left out.
                Me.m_KeysShift(1) = "A,Z,E,R,T,Y,U,I,O,P,"
                Me.m_KeysShift(2) = "Q,S,D,F,G,H,J,K,L,M,"
            Else
                Me.m_KeysShift(1) = "A,Z,E,R,T,Y,U,I,O,P,/"
                Me.m_KeysShift(2) = "Q,S,D,F,G,H,J,K,L,M,!"
            End If
            ' SHIFT appears at both ends of the row, so either end toggles the shift state.
            Me.m_KeysShift(3) = "SHIFT,W,X,C,V,B,N,%,(,),#,SHIFT"
            ' The bottom row is EXIT, then dead and space keys, then ENTER, and is shared by both
            ' shift states.
            Me.m_KeysShift(4) = "EXIT,, , , , , , , , ,,ENTER"


            ' The digit row is the same with and without shift.
            Me.m_KeysNoShift(0) = Me.m_KeysShift(0)
            If Me.m_IsOnlyFileSystemCharacters = True Then
                Me.m_KeysNoShift(1) = "a,z,e,r,t,y,u,i,o,p,"
                Me.m_KeysNoShift(2) = "q,s,d,f,g,h,j,k,l,m,"
            Else
                Me.m_KeysNoShift(1) = "a,z,e,r,t,y,u,i,o,p,:"
                Me.m_KeysNoShift(2) = "q,s,d,f,g,h,j,k,l,m,?"
            End If
            Me.m_KeysNoShift(3) = "SHIFT,w,x,c,v,b,n,%,COMMA,.,-,SHIFT"
            Me.m_KeysNoShift(4) = Me.m_KeysShift(4)
        Else
            Me.m_KeysShift(0) = "1,2,3,4,5,6,7,8,9,0,BACK"
            If Me.m_IsOnlyFileSystemCharacters = True Then
                Me.m_KeysShift(1) = "Q,W,E,R,T,Z,U,I,O,P,"
                Me.m_KeysShift(2) = "A,S,D,F,G,H,J,K,L,%,"
            Else
                Me.m_KeysShift(1) = "Q,W,E,R,T,Z,U,I,O,P,/"
                Me.m_KeysShift(2) = "A,S,D,F,G,H,J,K,L,%,!"
            End If
            Me.m_KeysShift(3) = "SHIFT,Y,X,C,V,B,N,M,(,),#,SHIFT"
            Me.m_KeysShift(4) = "EXIT,, , , , , , , , ,,ENTER"

            Me.m_KeysNoShift(0) = Me.m_KeysShift(0)
            If Me.m_IsOnlyFileSystemCharacters = True Then
                Me.m_KeysNoShift(1) = "q,w,e,r,t,z,u,i,o,p,"
                Me.m_KeysNoShift(2) = "a,s,d,f,g,h,j,k,l,+,"
            Else
                Me.m_KeysNoShift(1) = "q,w,e,r,t,z,u,i,o,p,:"
                Me.m_KeysNoShift(2) = "a,s,d,f,g,h,j,k,l,+,?"
            End If
            Me.m_KeysNoShift(3) = "SHIFT,y,x,c,v,b,n,m,COMMA,.,-,SHIFT"
            Me.m_KeysNoShift(4) = Me.m_KeysShift(4)
        End If
    End Sub
    ''' <summary>
    ''' Layouts must exist before the first tap, because OnMouseUp indexes the key arrays directly.
    ''' </summary>
    Public Sub New()
        DefinePossibleCharacters()

    End Sub
End Class

''' <summary>
''' Smaller variant with one image, no shift state and no extended keys; the bottom row types
''' spaces.
''' </summary>
Public Class SellatorTextKeyboardSmall
    Inherits Control

    Public Event ValueChanged(ByVal NewValue As String)
    Public Event ExtendedKeyPressed(ByVal Key As eExtendedKey)

    Private m_PicPart1 As Image = My.Resources.KeyBoardToolSearch
    Private m_YPosOffset As Integer = 3
    ''' <summary>
    ''' Scaled once in the constructor, unlike the larger keyboard, which unscales each tap instead.
    ''' </summary>
    Private m_XPosOffset() As Integer = {35, 13, 35, 55, 13}
    Private m_Keys() As String
    Private m_Value As String
    Enum eExtendedKey
        skExit
        skEnter
    End Enum


    ''' <summary>
    ''' Repaints only when cleared; there is no shift state to reset.
    ''' </summary>
    Public Overloads Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            m_Value = value
            If m_Value = "" Then Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Same cell lookup as the larger keyboard but with 43-pixel cells, and the coordinate is used
    ''' unscaled.
    ''' </summary>
    Private Function GetKeyIndex(ByVal XorY As Integer, ByVal TOPorLEFTOffset As Integer) As Integer
        Dim Index As Integer = 0
        For i As Integer = 0 To 15
            If XorY - TOPorLEFTOffset >= i * 43 And XorY - TOPorLEFTOffset <= i * 43 + 43 Then
                Index = i
                Exit For
            End If
        Next
        Return Index
    End Function

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Dim tmpValue As String = Me.m_Value

        Try
            Dim RowIDX As Integer = 0
            Dim ColOffset As Integer = 0
            Dim ColIDX As Integer = 0
            Dim Keys() As String

            RowIDX = GetKeyIndex(e.Y, Me.m_YPosOffset)
            ColOffset = e.X - Me.m_XPosOffset(RowIDX)
            ColIDX = GetKeyIndex(e.X, Me.m_XPosOffset(RowIDX))


            ' Top-row columns 10 and 11 delete the last character, as in the larger keyboard.
            If RowIDX = 0 And (ColIDX = 10 Or ColIDX = 11) Then
                If Not tmpValue = "" Then
                    tmpValue = tmpValue.Substring(0, tmpValue.Length - 1)
                End If
            Else
                Keys = Me.m_Keys(RowIDX).Split(","c)
                Dim Max As Integer = Keys.Length - 1
                If ColIDX <= Max Then
                    Dim SingleChar As String
                    SingleChar = Keys(ColIDX)
                    SingleChar = Keys(ColIDX)

                    Select Case SingleChar
                        ' Each of the 13 bottom-row entries appends one space.
                        Case "BLANK"
                            tmpValue &= " "
                        Case Else
                            If SingleChar <> "" Then tmpValue &= SingleChar
                    End Select
                End If

            End If

            ' Repaints on every change, then raises ValueChanged with the committed text.
            If Me.m_Value <> tmpValue Then
                Me.m_Value = tmpValue
                RaiseEvent ValueChanged(Me.m_Value)
                Invalidate()
            End If

        Catch ex As Exception
            ' do nothing 
        End Try

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
                If Me.Size.Height <> Me.m_PicPart1.Height Or Me.Size.Width <> Me.m_PicPart1.Width Then Me.Size = Me.m_PicPart1.Size

        e.Graphics.DrawImage(Me.m_PicPart1, 0, 0)

        MyBase.OnPaint(e)
    End Sub
    Private Sub DefinePossibleCharacters()
        ReDim Me.m_Keys(4)

        If clsMain.Base.Language.ShortCut = "FR" Then
            Me.m_PicPart1 = My.Resources.KeyBoardToolSearch_FR
        Else
            Me.m_PicPart1 = My.Resources.KeyBoardToolSearch
        End If

        If clsMain.Base.Language.ShortCut = "FR" Then
            Me.m_Keys(0) = "1,2,3,4,5,6,7,8,9,0,BACK"
            Me.m_Keys(1) = "A,Z,E,R,T,Y,U,I,O,P,/"
            Me.m_Keys(2) = "Q,S,D,F,G,H,J,K,L,M,!"
            Me.m_Keys(3) = "W,X,C,V,B,N,%,(,),#"
            ' Row 3 holds ten keys and has the widest margin, 55, in m_XPosOffset.
            Me.m_Keys(4) = "BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK"
        Else
            Me.m_Keys(0) = "1,2,3,4,5,6,7,8,9,0,BACK"
            Me.m_Keys(1) = "Q,W,E,R,T,Z,U,I,O,P,/"
            Me.m_Keys(2) = "A,S,D,F,G,H,J,K,L,%,!"
            Me.m_Keys(3) = "Y,X,C,V,B,N,M,(,),#"
            Me.m_Keys(4) = "BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK,BLANK"
        End If
    End Sub
    Public Sub New()

        DefinePossibleCharacters()
        ' Multiplies each row margin by the global width scale, rounding with CInt, e.g. 35 at
        ' scale 1.5 becomes 52.
        For i As Integer = LBound(Me.m_XPosOffset) To UBound(Me.m_XPosOffset)
            Me.m_XPosOffset(i) = CInt(Me.m_XPosOffset(i) * clsMain.GlobalScale.Width)
        Next
    End Sub
End Class
