''' <summary>
''' Loads the UI texts for all languages from the tab-separated file System/LanguageTexts.txt into
''' one LanguageItem per column and looks texts up for the language number in the system settings.
''' GetText falls back to a reference language when a text is empty and records unknown keys with
''' their default, which TranslateForm relies on when it walks a form's controls and uses each Tag
''' as a key. The class also keeps a per-language word list in a Dictionary_&lt;shortcut&gt;.txt
''' file, loaded lazily and rewritten on every change, and lazily builds DiagInformations, which
''' reads title, reason and solution texts for each zone diagnostic status. Language numbers are
''' 1-based, so language n is item n - 1.
''' </summary>
Public Class Language
  Private m_LanguageFilename As String
  Private m_Languages As List(Of LanguageItem)
  Private m_LanguageCount As Integer = 0
  Private m_LanguageNames() As String
  Private m_LanguageShortCuts() As String
  Private m_DictionaryLastLanguageNo As Integer = -1
  Private m_Dictionary As Microsoft.VisualBasic.Collection
  Private m_DiagInformations As DiagInformations

  Private Const CONSTReferenzLanguageNo As Integer = 2
  Private Const CONSTReferenzLanguageESNo As Integer = 7
  Private Const CONSTLanguageMxNo As Integer = 8
  Private m_ConstPOL As String
  Private m_ConstFB As String
  Private m_ConstSTL As String

  Public Sub New()
    ' Texts are only loaded when the file exists; otherwise m_Languages stays Nothing and
    ' LanguageCount stays 0.
    m_LanguageFilename = System.IO.Path.Combine(System.IO.Path.Combine(clsMain.Base.ApplicationPath, "System"), "LanguageTexts.txt")
    If System.IO.File.Exists(m_LanguageFilename) = True Then
      Init()
    End If
  End Sub

  Private Sub Init()
    Dim Line As String = ""
    Dim Daten() As String = Nothing
    Dim i As Integer
    Dim LO As Integer
    Dim LU As Integer

    Dim Reader As System.IO.StreamReader = (New System.IO.FileInfo(m_LanguageFilename)).OpenText()
    Line = Reader.ReadLine()
    ' Row 1 holds the language names from column 2 on; empty cells are skipped, so each non-empty
    ' name adds one language and counts toward LanguageCount.
    Daten = Line.Split(CChar(vbTab))
    For i = 2 To Daten.Count - 1
      If Daten(i) <> "" Then
        If m_LanguageNames Is Nothing Then
          ReDim m_LanguageNames(0)
        Else
          ReDim Preserve m_LanguageNames(m_LanguageNames.Count)
        End If
        m_LanguageNames(m_LanguageNames.Count - 1) = Daten(i)
      End If
    Next
    m_LanguageCount = m_LanguageNames.Count

    ' Row 2 holds the short codes in the same columns; names and codes are paired by position, so
    ' row 2 needs at least as many non-empty cells as row 1.
    Line = Reader.ReadLine()
    Daten = Line.Split(CChar(vbTab))
    For i = 2 To Daten.Count - 1
      If Daten(i) <> "" Then
        If m_LanguageShortCuts Is Nothing Then
          ReDim m_LanguageShortCuts(0)
        Else
          ReDim Preserve m_LanguageShortCuts(m_LanguageShortCuts.Count)
        End If
        m_LanguageShortCuts(m_LanguageShortCuts.Count - 1) = Daten(i)
      End If
    Next

    m_Languages = New List(Of LanguageItem)
    For LO = 0 To m_LanguageCount - 1
      ' Item numbers start at 1, matching LanguageNo and the flag file number.
      m_Languages.Add(New LanguageItem(LO + 1, m_LanguageNames(LO), m_LanguageShortCuts(LO)))
    Next

    ' Each further row is read until the first empty line or the end of the file; column 0 is not
    ' used.
    While Line <> ""
      Line = Reader.ReadLine()
      If Line Is Nothing Then Exit While
      Daten = Line.Split(CChar(vbTab))
      For LU = 2 To Daten.Count - 1
        ' Column 1 is the key and column LU holds the text of language LU - 1; a key may appear
        ' only once in the file, since SortedList.Add rejects a key already present.
        m_Languages(LU - 2).Texts.Add(Daten(1), Daten(LU))
      Next
    End While

    Reader.Close()
    Reader = Nothing
  End Sub

  Public ReadOnly Property DiagInformations() As DiagInformations
    Get
      ' Diagnostic texts are read from disk on first access only.
      If m_DiagInformations Is Nothing Then
        m_DiagInformations = New DiagInformations
      End If
      Return m_DiagInformations
    End Get
  End Property

  Public ReadOnly Property LanguageCount() As Integer
    Get
      Return m_LanguageCount
    End Get
  End Property

  Public Function GetLanguages() As List(Of LanguageItem)
    Return m_Languages
  End Function

  Public Sub SaveLanguageTexts()
    Dim Filename As String
    Dim LO As Integer
    Dim LU As Integer
    Dim Line As String
    Dim Text As String
    Dim Key As String
    Dim IO As System.IO.FileInfo
    Dim FileWriter As System.IO.StreamWriter

    ' Exports a semicolon table to System/Texts_New.csv, replacing an existing one; the two header
    ' rows are fixed text and do not follow the loaded language names.
    Filename = System.IO.Path.Combine(System.IO.Path.Combine(clsMain.Base.ApplicationPath, "System"), "Texts_New.csv")
    IO = New System.IO.FileInfo(Filename)
    If IO.Exists = True Then
      IO.Delete()
    End If
    FileWriter = System.IO.File.AppendText(Filename)
    FileWriter.WriteLine("Lfd.Nr.;Key;" & "Deutsch;English-UK;English-US;Cesky;Dansk;Nederlands;Español-ES;Mexicano;Polski;Russisch;Türkisch;Französisch")
    FileWriter.WriteLine("XX;XX;DE;EN-UK;EN-US;CZ;DK;NL;ES-ES;ES-MEX;PL;RUS;TR;FR")
    Line = ""
    Key = ""
    ' Rows follow the keys of the first language in sorted order, so keys known only to other
    ' languages are not exported. Each row is the running number, the key, then one cell per
    ' language ending in ";", e.g. "1;Ok;<text1>;<text2>;" for two languages, with an empty cell
    ' where a language lacks the key.
    For LO = 0 To m_Languages(0).Texts.Count - 1
      Key = m_Languages(0).Texts.Keys(LO)
      Line = (LO + 1).ToString() & ";" & Key & ";"
      For LU = 0 To m_LanguageCount - 1
        Text = ""
        If (m_Languages(LU).Texts.ContainsKey(Key) = True) Then
          Text = CStr(m_Languages(LU).Texts(Key)) & ";"
        Else
          Text = ";"
        End If
        Line = Line & Text
      Next
      FileWriter.WriteLine(Line)
    Next
    FileWriter.Close()
    FileWriter = Nothing
    IO = Nothing
  End Sub

  Public ReadOnly Property ShortCut() As String
    Get
      ' LanguageNo is 1-based, hence the - 1.
      Return m_Languages(clsMain.Base.SystemSettings.LanguageNo - 1).ShortCut
    End Get
  End Property

  Public ReadOnly Property GetSensor_POL() As String
    Get
      ' Cached after the first non-empty result; while the lookup yields an empty string it is
      ' repeated on every access.
      If m_ConstPOL = "" Then m_ConstPOL = GetText("SensorERR_POL", "POL")
      Return m_ConstPOL
    End Get
  End Property

  Public ReadOnly Property GetSensor_FB() As String
    Get
      If m_ConstFB = "" Then m_ConstFB = GetText("SensorERR_FB", "FB")
      Return m_ConstFB
    End Get
  End Property

  Public ReadOnly Property GetSensor_STL() As String
    Get
      If m_ConstSTL = "" Then m_ConstSTL = GetText("SensorERR_STL", "STL")
      Return m_ConstSTL
    End Get
  End Property

  Public ReadOnly Property GetSensor_FB_STL() As String
    Get
      Return GetSensor_FB & "/" & GetSensor_STL
    End Get
  End Property

  ''' <summary>
  ''' Returns the current language's text for Key. An empty text falls back: language 2 to language
  ''' 1, language 8 to language 7 and then to language 2, every other language to language 2, e.g.
  ''' with LanguageNo 8 and empty texts in 8 and 7 the language 2 text is returned. A key not yet
  ''' present is added to the current language with DefaultText, so later calls return that text.
  ''' </summary>
  Public Function GetText(ByVal Key As String, ByVal DefaultText As String) As String
    Dim Text As String

    If m_Languages(clsMain.Base.SystemSettings.LanguageNo - 1).Texts.ContainsKey(Key) = True Then
      Text = CStr(m_Languages(clsMain.Base.SystemSettings.LanguageNo - 1).Texts(Key))
      If Text = "" Then
        If clsMain.Base.SystemSettings.LanguageNo = CONSTReferenzLanguageNo Then
          'Deutsch
          Text = CStr(m_Languages(0).Texts(Key))
        Else
          If clsMain.Base.SystemSettings.LanguageNo = CONSTLanguageMxNo Then
            'Espanol Mexicano
            Text = CStr(m_Languages(CONSTReferenzLanguageESNo - 1).Texts(Key))
            If Text = "" Then
              Text = CStr(m_Languages(CONSTReferenzLanguageNo - 1).Texts(Key))
            End If
          Else
            Text = CStr(m_Languages(CONSTReferenzLanguageNo - 1).Texts(Key))
          End If
        End If
      End If
      Return Text
    Else
      m_Languages(clsMain.Base.SystemSettings.LanguageNo - 1).Texts.Add(Key, DefaultText)
      Return DefaultText
    End If
  End Function

  ''' <summary>
  ''' Only top-level controls are passed here; TranslateCtrl reaches their children.
  ''' </summary>
  Public Sub TranslateForm(ByVal Frm As System.Windows.Forms.Form)
    For Each BaseCtrl As System.Windows.Forms.Control In Frm.Controls
      TranslateCtrl(BaseCtrl)
    Next
  End Sub

  Private Sub TranslateCtrl(ByVal Ctrl As System.Windows.Forms.Control)
    Dim T As String
    Dim SubCtrl As System.Windows.Forms.Control

    T = ""
    If CStr(Ctrl.Tag) <> "" Then
      T = CStr(Ctrl.Tag)
      ' A non-empty Tag is the text key. The framework types must match exactly, so a subclass is
      ' translated only if its type name is one of the three names checked.
      If Ctrl.GetType() Is GetType(System.Windows.Forms.Button) Or _
         Ctrl.GetType() Is GetType(System.Windows.Forms.Label) Or _
         Ctrl.GetType() Is GetType(System.Windows.Forms.CheckBox) Or _
         Ctrl.GetType().Name.ToUpper() = "SELLATORBUTTON" Or _
         Ctrl.GetType().Name.ToUpper() = "SELLATORHEADER" Or _
         Ctrl.GetType() Is GetType(System.Windows.Forms.RadioButton) Or _
         Ctrl.GetType().Name.ToUpper() = "SELLATORLABEL" Then

        ' The current caption serves as the default, so a key missing from the language file is
        ' registered with that caption.
        Ctrl.Text = GetText(T, Ctrl.Text)
        If Ctrl.Text Is Nothing Then Ctrl.Text = ""
      End If
    End If
    ' Children are visited whether or not this control was translated, so labels inside panels and
    ' group boxes are reached.
    For Each SubCtrl In Ctrl.Controls
      TranslateCtrl(SubCtrl)
    Next
  End Sub

#Region "Dictionary"

  Private Function GetDictionaryFileName() As String
    ' One file per language, named by its short code, so switching language switches files.
    Return System.IO.Path.Combine(System.IO.Path.Combine(clsMain.Base.ApplicationPath, "System"), "Dictionary_" & ShortCut & ".txt")
  End Function

  Private Sub DictionarySave()
    Dim Line As String
    Dim FileInfo As System.IO.FileInfo
    Dim FileWriter As System.IO.StreamWriter

    ' The file is deleted and rewritten from the whole collection, one entry per line in
    ' collection order.
    If System.IO.File.Exists(GetDictionaryFileName) Then System.IO.File.Delete(GetDictionaryFileName)
    FileInfo = New System.IO.FileInfo(GetDictionaryFileName)
    FileWriter = FileInfo.AppendText

    For Each Line In m_Dictionary
      FileWriter.WriteLine(Line)
    Next

    FileWriter.Close()
    FileWriter = Nothing
    FileInfo = Nothing
  End Sub

  Private Sub DictionaryLoad()
    Dim Line As String
    Dim FileInfo As System.IO.FileInfo
    Dim FileWriter As System.IO.StreamWriter
    Dim FileReader As System.IO.StreamReader

    ' Reloads only when nothing is loaded yet or the language has changed since the last load.
    If m_Dictionary Is Nothing Or m_DictionaryLastLanguageNo <> clsMain.Base.SystemSettings.LanguageNo Then
      If Not System.IO.File.Exists(GetDictionaryFileName) Then
        ' A missing file is created with six default words, each passed through GetText into the
        ' current language.
        FileInfo = New System.IO.FileInfo(GetDictionaryFileName)
        FileWriter = FileInfo.AppendText

        FileWriter.WriteLine(GetText("Dict_ Sprue", "Anguss"))
        FileWriter.WriteLine(GetText("Dict_ Sprue_bush", "Angussbuchse"))
        FileWriter.WriteLine(GetText("Dict_Zone", "Zone"))
        FileWriter.WriteLine(GetText("Dict_Nozzle", "Düse"))
        FileWriter.WriteLine(GetText("Dict_Cavity", "Nest"))
        FileWriter.WriteLine(GetText("Dict_Manyfold", "Verteiler"))

        FileWriter.Close()
        FileWriter = Nothing
      End If

      m_Dictionary = New Microsoft.VisualBasic.Collection
      If System.IO.File.Exists(GetDictionaryFileName) Then
        FileReader = New System.IO.StreamReader(GetDictionaryFileName)
        While Not FileReader.EndOfStream
          Line = FileReader.ReadLine()
          ' Each line is both item and key; a repeated line is kept only once.
          If m_Dictionary.Contains(Line) = False Then
            m_Dictionary.Add(Line, Line)
          End If
        End While
        FileReader.Close()
        FileReader = Nothing
      End If

      m_DictionaryLastLanguageNo = clsMain.Base.SystemSettings.LanguageNo
    End If
  End Sub

  ''' <summary>
  ''' Both edits need m_Dictionary to exist, so DictionaryEntries must have been read first; each
  ''' edit saves the file at once.
  ''' </summary>
  Public Sub DictionaryDeleteEntry(ByVal Entry As String)
    m_Dictionary.Remove(Entry)
    DictionarySave()
  End Sub

  Public Sub DictionaryAddEntry(ByVal Entry As String)
    ' Entry doubles as the key and must not be present already, since Collection.Add rejects an
    ' existing key.
    m_Dictionary.Add(Entry, Entry)
    DictionarySave()
  End Sub

  Public ReadOnly Property DictionaryEntries() As Microsoft.VisualBasic.Collection
    Get
      DictionaryLoad()
      Return m_Dictionary
    End Get
  End Property
#End Region
End Class

Public Class LanguageItem
  Private m_No As Integer
  Private m_Name As String
  Private m_ShortCut As String
  Private m_languageTexts As Collections.SortedList

  Friend Sub New(ByVal No As Integer, ByVal Name As String, ByVal ShortCut As String)
    m_No = No
    m_Name = Name
    m_ShortCut = ShortCut
    m_languageTexts = New Collections.SortedList
  End Sub

  Public ReadOnly Property Texts() As Collections.SortedList
    Get
      Return m_languageTexts
    End Get
  End Property

  Public ReadOnly Property No() As Integer
    Get
      Return m_No
    End Get
  End Property

  Public ReadOnly Property Name() As String
    Get
      Return m_Name
    End Get
  End Property

  Public ReadOnly Property ShortCut() As String
    Get
      Return m_ShortCut
    End Get
  End Property

  Public ReadOnly Property FlagFileName() As String
    Get
      ' No 1 gives Flag01.gif in the flag folder.
      Return System.IO.Path.Combine(clsMain.FlagPath.FullName, "Flag" & m_No.ToString("00") & ".gif")
    End Get
  End Property

  Public ReadOnly Property hasImage() As Boolean
    Get
      Return System.IO.File.Exists(FlagFileName)
    End Get
  End Property

  Public ReadOnly Property isDefinedInLanguageFile() As Boolean
    Get
      ' A language counts as defined when its AccessLevelAdmin text is non-empty.
      Return (m_languageTexts.ContainsKey("AccessLevelAdmin") AndAlso CStr(m_languageTexts.Item("AccessLevelAdmin")) <> "")
    End Get
  End Property

  Public ReadOnly Property Image() As System.Drawing.Bitmap
    Get
      If hasImage = True Then
        ' Each call loads a new Bitmap from the file, which the caller then owns.
        Return (New System.Drawing.Bitmap(FlagFileName))
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return m_Name
  End Function
End Class

Public Class DiagInformations
  Inherits List(Of DiagInfomation)
  Friend Sub New()
    Dim ZoneDiagStatus As SellatorBase.eZoneDiagStatus
    Dim lIdx As Integer = 1
    Dim MyEnum As SellatorBase.eZoneDiagStatus
    Dim Titel As String
    Dim Zeile As String
    Dim Typ As Integer
    Dim Reason As String
    Dim Solution As String
    Dim Filename As String

    ' Statuses 1 to 30 are added in order, so the list index is the status minus 1.
    Do While (lIdx <= 30)
      ZoneDiagStatus = lIdx
      Filename = clsMain.Base.DiagInfoFilename(ZoneDiagStatus)
      ' If the first file name does not exist, the alternative name from DiagInfoFilename with
      ' True is tried.
      If System.IO.File.Exists(Filename) = False Then
        Filename = clsMain.Base.DiagInfoFilename(ZoneDiagStatus, True)
      End If

      If System.IO.File.Exists(Filename) Then
        Typ = 0 : Titel = "" : Reason = "" : Solution = ""
        Dim Reader As System.IO.StreamReader = (New System.IO.FileInfo(Filename)).OpenText()
        Do While (Reader.EndOfStream = False)
          Zeile = Reader.ReadLine
          If Zeile <> "" Then
            ' A line starting with "[" opens the next section: the first gives the title (its last
            ' line wins), the second the reason, the third the solution; lines before the first
            ' bracket or after a fourth are ignored. Reason and solution lines are joined with
            ' "|", so "a" and "b" give "a|b|".
            Select Case Zeile.ToUpper.Substring(0, 1)
              Case "["
                Typ += 1
              Case Else
                Select Case Typ
                  Case 1 : Titel = Zeile
                  Case 2 : Reason &= Zeile & "|"
                  Case 3 : Solution &= Zeile & "|"
                End Select
            End Select
          End If
        Loop
        Add(New DiagInfomation(CType(lIdx, SellatorBase.eZoneDiagStatus), Titel, Reason, Solution))
        Reader.Close()
        Reader = Nothing
      Else
        MyEnum = lIdx
        ' Without a file a placeholder entry titled with the status name is still added, so each
        ' status from 1 to 30 has an entry.
        Add(New DiagInfomation(CType(lIdx, SellatorBase.eZoneDiagStatus), "Err: " & MyEnum.ToString, "Information file not found!", "Information file not found!"))
      End If
      lIdx += 1
    Loop
  End Sub

  ''' <summary>
  ''' Linear search returning the first entry for the status, or Nothing if none matches, e.g. for a
  ''' status outside 1 to 30.
  ''' </summary>
  Public Function GetDiagInfoByDiagErr(ByVal DiagErr As SellatorBase.eZoneDiagStatus)
    Dim DI As DiagInfomation

    For Each DI In Me
      If DI.DiagError = DiagErr Then
        Return DI
      End If
    Next
    Return Nothing
  End Function
End Class 'DiagInformations

Public Class DiagInfomation
  Private m_Titel As String
  Private m_Reason As String
  Private m_Solution As String
  Private m_DiagError As SellatorBase.eZoneDiagStatus

  ''' <summary>
  ''' Each "|" becomes a line break, so reason "a|b|" becomes two lines, each ending in CrLf.
  ''' </summary>
  Friend Sub New(ByVal Typ As SellatorBase.eZoneDiagStatus, ByVal Titel As String, ByVal Reason As String, ByVal Solution As String)
    m_DiagError = Typ
    m_Titel = Titel.Replace("|", vbCrLf)
    m_Reason = Reason.Replace("|", vbCrLf)
    m_Solution = Solution.Replace("|", vbCrLf)
  End Sub

  Public ReadOnly Property Titel() As String
    Get
      Return m_Titel
    End Get
  End Property

  Public ReadOnly Property Reason() As String
    Get
      Return m_Reason
    End Get
  End Property

  Public ReadOnly Property Solution() As String
    Get
      Return m_Solution
    End Get
  End Property

  Public ReadOnly Property DiagError() As SellatorBase.eZoneDiagStatus
    Get
      Return m_DiagError
    End Get
  End Property
End Class
