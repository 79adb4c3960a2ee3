' Models a Win32 resource script (.rc) together with its per-language sibling files, and writes
' localized resources into it. The constructor finds the language-neutral base name and collects
' the base file plus each sibling named base_<culture>.rc. Symbol values come from included
' headers: ScanIncludeFile locates a header through the project's compiler include paths, and
' ReadResourceH parses its #define lines. When languages are written, AddSomethingForLanguage
' decides whether a locale still needs output. InsertStuffForLanguage then emits the string table,
' resource templates and TEXTINCLUDE 3 text, and records each locale in shared lists so nothing is
' written twice for it.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.IO
Imports MultiLangCommon
Imports MultiLangProject

Partial Public Class clsRcFile

    Private ReadOnly mDelimiterSemiColon() As Char = New Char() {";"c}
    ''' <summary>
    ''' Matches a guard such as #if !defined(AFX_RESOURCE_DLL) || defined(AFX_TARG_DEU), ignoring
    ''' case and tolerating spaces around the operators and parentheses. It captures the text after
    ''' AFX_TARG_ in the "tag" group.
    ''' </summary>
    Private RegExResDll As New Regex("#if\s+!\s*defined\s*\(\s*AFX_RESOURCE_DLL\s*\)\s*\|\|\s*defined\s*\(\s*AFX_TARG_(?<tag>[^\s\)]+)\s*\)", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Initial value of both the minimum and maximum string ID. &amp;H10000 is one above the 16-bit
    ''' range, so it compares greater than any value that fits in 16 bits.
    ''' </summary>
    Public Const UNDEFINED_STRING_ID As Integer = &H10000

    Public Sub New(MLProject As ProjectInfoEx, RcFilePath As String, cf As clsFile)
        mMLProject = MLProject
        mFullPath = RcFilePath
        mFile = cf

        ' Example: a RcFilePath of C:\p\App_de-DE.rc gives NeutralName "App", and the flag is set
        ' only if "de-DE" is a known culture. For App.rc, Splitup has one element and the name
        ' stays "App".
        Dim specificLanguage As Boolean = False
        Dim MyPath As String = Path.GetDirectoryName(mFullPath)
        Dim NeutralName As String = Path.GetFileNameWithoutExtension(mFullPath)
        Dim Splitup() As String = NeutralName.Split("_"c)

        AllFiles = New List(Of String)

        If Splitup.Length > 1 Then
            Dim PossibleLanguageTag As String = Splitup(Splitup.Length - 1)
            If MyCultureInfo.DoesCultureExist(PossibleLanguageTag) Then
                NeutralName = NeutralName.Substring(0, NeutralName.Length - PossibleLanguageTag.Length - 1)
                specificLanguage = True

                ' Finding a culture-suffixed .rc file in an MFC project switches the whole project
                ' to one .rc file per language.
                If mMLProject.CppMfcProject Then
                    mMLProject.MfcPerLanguageRcFile = True
                End If
            End If
            ' mBaseName is assigned only when the file name contains an underscore, whether or not
            ' the suffix was a culture.
            mBaseName = Path.Combine(MyPath, NeutralName)
        End If
        ' A language-specific file is not added here because the directory scan below matches it
        ' through the NeutralName_*.rc pattern.
        If Not specificLanguage Then
            AllFiles.Add(mFullPath)
        End If

        Dim dirinfo As New IO.DirectoryInfo(MyPath)
        For Each rcbf As IO.FileInfo In dirinfo.GetFiles(String.Format("{0}_*.rc", NeutralName))
            ' The text after "NeutralName_" must itself name a culture. This excludes files such
            ' as App_old.rc, which match the wildcard but have no language suffix.
            If MyCultureInfo.DoesCultureExist(Path.GetFileNameWithoutExtension(rcbf.Name).Substring(NeutralName.Length + 1)) Then
                AllFiles.Add(rcbf.FullName)
            End If
        Next


    End Sub

    Public ReadOnly Property FullPath() As String
        Get
            Return mFullPath
        End Get
    End Property

    Public ReadOnly Property InternalName() As String
        Get
            Return mFile.InternalName
        End Get
    End Property

    Public ReadOnly Property HFile() As String
        Get
            Return mFileContainingNext
        End Get
    End Property

    Public Property MinStringID() As Integer
        Get
            Return mMinStringID
        End Get
        Set(ByVal value As Integer)
            mMinStringID = value
        End Set
    End Property

    Public Property MaxStringID() As Integer
        Get
            Return mMaxStringID
        End Get
        Set(ByVal value As Integer)
            mMaxStringID = value
        End Set
    End Property

    ''' <summary>
    ''' Compares paths exactly as stored, so the caller must pass the same full-path form that the
    ''' constructor collected.
    ''' </summary>
    Public Function ContainsFile(ByVal FullPath As String) As Boolean
        Return AllFiles.Any(Function(t) t = FullPath)
    End Function
    ''' <summary>
    ''' Returns True as soon as a LANGUAGE statement maps to a culture whose Name equals IetfTag.
    ''' The scan stops at the first such line, or at the end of the file. If the file cannot be
    ''' opened, the failure is logged and the result is False.
    ''' </summary>
    Private Function LanguageInFile(ByVal FullPathToRcFile As String, ByVal IetfTag As String) As Boolean
        Dim retval As Boolean = False

        Dim sr As StreamReader
        Try
            sr = New StreamReader(FullPathToRcFile, System.Text.Encoding.Default, True)
        Catch ex As Exception
            Log("Failed to open input file {0}", FullPathToRcFile)
            sr = Nothing
        End Try
        If sr IsNot Nothing Then
            Dim ln As String
            Dim mc As MatchCollection
            Dim ci As System.Globalization.CultureInfo = Nothing
            Dim lcid As Integer
            Do
                ln = sr.ReadLine
                If ln IsNot Nothing Then
                    mc = Me.RegExTokens.Matches(ln)
                    If mc.Count >= 1 Then
                        Select Case mc(0).Value
                            Case "LANGUAGE"
                                ' A LANGUAGE line needs its primary and sub-language tokens, for
                                ' example LANGUAGE LANG_GERMAN, SUBLANG_GERMAN, which tokenizes to
                                ' three values.
                                If mc.Count >= 3 Then
                                    LcidAndCultureForLangSubLang(mc(1).Value, mc(2).Value, lcid, ci)

                                    ' Typically the IetfTag will look like 
                                    ' en-US
                                    ' or en-GB
                                    If ci.Name = IetfTag Then
                                        retval = True
                                    End If
                                End If
                        End Select
                    End If
                End If
            Loop Until retval OrElse ln Is Nothing


        End If
        If sr IsNot Nothing Then
            sr.Close()
            sr.Dispose()
            sr = Nothing
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Comparison delegate that sorts files ascending by minimum string ID. A file still at
    ''' UNDEFINED_STRING_ID sorts after every file whose minimum is below &amp;H10000.
    ''' </summary>
    Public Shared Function CompareMinStringID(ByVal r1 As clsRcFile, ByVal r2 As clsRcFile) As Integer
        Return r1.mMinStringID - r2.mMinStringID
    End Function

    ''' <summary>
    ''' Symbol name to numeric value, filled by ReadResourceH. The first definition of a name wins.
    ''' The dictionary must be created before ReadResourceH runs, because that method only adds to
    ''' it.
    ''' </summary>
    Private mResourceHSymbols As SortedDictionary(Of String, Integer)


    Private mStringTable As Dictionary(Of Integer, MultiLangCommon.RcStringResource)

    Private mMLProject As ProjectInfoEx
    Private mFullPath As String
    Private mFile As clsFile
    Private mBaseName As String

    Private AllFiles As List(Of String) = Nothing

    Private mBlockList As List(Of BlockInfo)

    ''' <summary>
    ''' Together with mBlockList, mTemplateMap and mFromTextInclude3, this holds the parsed state of
    ''' the script. mTemplateMap.PrimaryTemplates supplies the per-resource templates. A non-empty
    ''' mFromTextInclude3 makes TEXTINCLUDE 3 output be written once per locale.
    ''' </summary>
    Private mInsertionPoint As Dictionary(Of String, Integer)

    Private mTemplateMap As TwoLevelTemplateMap

    Private mFromTextInclude3 As String

    ''' <summary>
    ''' Highest IDD_ and IDC_ symbols seen across all headers read, kept as name and value pairs. A
    ''' value of -1 means none was found yet.
    ''' </summary>
    Private mHighestResourceIDName As String = ""
    Private mHighestResourceIDValue As Integer = -1
    Private mHighestControlIDName As String = ""
    Private mHighestControlIDValue As Integer = -1
    ''' <summary>
    ''' Path of the header that defines _APS_NEXT_RESOURCE_VALUE, exposed through HFile. It stays
    ''' empty if no header read defines it.
    ''' </summary>
    Private mFileContainingNext As String = ""

    Private mStringTableRcFile As String = ""
    Private mMinStringID As Integer = UNDEFINED_STRING_ID
    Private mMaxStringID As Integer = UNDEFINED_STRING_ID

    ''' <summary>
    ''' A token is either a double-quoted string, with an optional L prefix and "" as an escaped
    ''' quote, or a run of characters that are not whitespace, quotes or commas. Example: LTEXT
    ''' "Name:",IDC_NAME,7,7,30,8 yields LTEXT, "Name:", IDC_NAME, 7, 7, 30, 8. This lets callers
    ''' take mc(1) as the caption and mc(2) as the ID.
    ''' </summary>
    Private RegExTokens As New Regex("(?:L?""(?:[^""]|"""")*"")|[^\s"",]+")
    Private RegExWhiteSpace As New Regex("\s+")
    ''' <summary>
    ''' Splits on commas only, keeping quoted strings (including commas inside them) and surrounding
    ''' spaces as part of each field.
    ''' </summary>
    Private RegExCommaTokens As New Regex("(?:(?:L?""(?:[^""]|"""")*"")|[^"",])+")


    Private Sub ReadResourceH(ByVal ResourceHFile As String)
        Log("Reading symbols from {0}", ResourceHFile)
        ' Any unsaved editor copy of the header is handled first, so the disk contents read below
        ' match what the user sees.
        SaveFileIfOpen(ResourceHFile)

        Dim sr As StreamReader
        Try
            sr = New StreamReader(ResourceHFile, System.Text.Encoding.Default, True)
        Catch ex As Exception
            Log("Failed to open file {0}", ResourceHFile)
            sr = Nothing
        End Try
        If sr IsNot Nothing Then
            ' The value must be hexadecimal with 0x, or a decimal with no leading zero, and must
            ' be followed by whitespace. A value of 0, or a definition at the very end of the file
            ' with no trailing newline or space, is therefore not captured.
            Dim defineRegEx As New Regex("#define\s+(?<name>[^\s\(]+)\s+(?<value>(0x[0-9a-fA-F]+)|([1-9][0-9]*))\s", RegexOptions.IgnoreCase)
            Dim alltext As String = sr.ReadToEnd
            Dim mc As MatchCollection = defineRegEx.Matches(alltext)
            For Each m As Match In mc
                Dim symgroup As Group = m.Groups("name")
                Dim valgroup As Group = m.Groups("value")
                Dim sym As String = symgroup.Value
                Dim valstr As String = valgroup.Value
                Dim val As Integer
                ' The 0x prefix is stripped because Integer.Parse with HexNumber does not accept
                ' it. For example, 0x00C8 parses to 200.
                If valstr.ToLower.StartsWith("0x") Then
                    val = Integer.Parse(valstr.Substring(2), Globalization.NumberStyles.HexNumber)
                Else
                    val = Integer.Parse(valstr)
                End If
                ' This next check should no longer be necessary
                If mResourceHSymbols.ContainsKey(sym) Then
                    Log("Duplicate symbol {0}", sym)
                Else
                    mResourceHSymbols.Add(sym, val)
                    If sym = "_APS_NEXT_RESOURCE_VALUE" Then
                        mFileContainingNext = ResourceHFile
                    End If
                    If sym.StartsWith("IDD_") Then
                        If val > mHighestResourceIDValue Then
                            mHighestResourceIDName = sym
                            mHighestResourceIDValue = val
                        End If
                    End If
                    If sym.StartsWith("IDC_") Then
                        If val > mHighestControlIDValue Then
                            mHighestControlIDName = sym
                            mHighestControlIDValue = val
                        End If
                    End If
                End If
            Next
        End If
        If sr IsNot Nothing Then
            sr.Close()
            sr.Dispose()
            sr = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets ExistingFile and returns True only when both parts are free of invalid path characters
    ''' and the combined path exists. Any exception is swallowed and reported as False. A rooted
    ''' Path2 makes Path.Combine ignore Path1.
    ''' </summary>
    Private Function PathCombineAndFileExists(ByVal Path1 As String, ByVal Path2 As String, ByRef ExistingFile As String) As Boolean
        Try
            If Path1.IndexOfAny(Path.GetInvalidPathChars) = -1 AndAlso Path2.IndexOfAny(Path.GetInvalidPathChars) = -1 Then
                Dim f As String = Path.Combine(Path1, Path2)
                If File.Exists(f) Then
                    ExistingFile = f
                    Return True
                End If
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Searches in order: CurrentDirectory, then each entry of FullIncludePath, then each entry of
    ''' AdditionalIncludeDirectories. The first header found is read into the symbol table. If none
    ''' is found, nothing is read and no error is logged.
    ''' </summary>
    Private Sub ScanIncludeFile(ByVal IncludeFileName As String, ByVal CurrentDirectory As String)
        ' Look for the include file.  We look in a few different places, specific to c++/mfc projects

        Dim p As Object = mMLProject.Project.Object
        If p IsNot Nothing Then
            Dim cfg As Object = p.Configurations.Item(1)
            If cfg IsNot Nothing Then
                Dim ct As Object = cfg.Tools.Item("VCCLCompilerTool")
                If ct IsNot Nothing Then
                    Dim s As String = Nothing
                    Dim ie As String = Nothing
                    Dim found As Boolean = PathCombineAndFileExists(CurrentDirectory, IncludeFileName, ie)
                    If Not found Then
                        s = ct.FullIncludePath
                        If Not String.IsNullOrEmpty(s) Then
                            ' An empty entry, for example from a trailing semicolon, combines to
                            ' the bare file name. File.Exists then resolves that name against the
                            ' process working directory.
                            For Each d As String In s.Split(mDelimiterSemiColon)
                                found = PathCombineAndFileExists(d, IncludeFileName, ie)
                                If found Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If Not found Then
                        ' This will catch cases where the path is specified up front (which may or maynot be relative to the project dir
                        s = ct.AdditionalIncludeDirectories
                        If Not String.IsNullOrEmpty(s) Then
                            For Each d As String In s.Split(mDelimiterSemiColon)
                                found = PathCombineAndFileExists(d, IncludeFileName, ie)
                                If found Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If found Then
                        ReadResourceH(ie)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks ahead of time whether InsertStuffForLanguage would write anything for LocaleID. The
    ''' same three sources count: the string table, TEXTINCLUDE 3 (only when such text exists), and
    ''' any resource not yet recorded for this locale.
    ''' </summary>
    Private Function AddSomethingForLanguage(ByVal LocaleID As Integer, ByVal OriginalLCID As Integer, _
                                             ByVal StringTableLanguages As List(Of Integer), ByVal TextInclude3Languages As List(Of Integer), _
                                             ByVal ResourceLanguages As SortedDictionary(Of String, List(Of Integer))) As Boolean
        Dim retval As Boolean = False
        If Not StringTableLanguages.Contains(LocaleID) Then
            retval = True
        End If
        If Not TextInclude3Languages.Contains(LocaleID) AndAlso Not String.IsNullOrEmpty(mFromTextInclude3) Then
            retval = True
        End If
        If Not retval Then
            For Each s As String In ResourceLanguages.Keys
                Dim rt As ResourceTemplate = mTemplateMap.PrimaryTemplates(s)
                Dim include As Boolean = True
                ' A non-localizable resource counts only for the original language, or when
                ' LocalizedCopyOf allows copies of its resource type. This matches the rule
                ' InsertStuffForLanguage applies.
                If rt.Localizable Then
                    include = True
                Else
                    If LocaleID = OriginalLCID Then
                        include = True
                    Else
                        include = LocalizedCopyOf(rt.ResourceType)
                    End If
                End If
                If include Then
                    If Not ResourceLanguages(s).Contains(LocaleID) Then
                        retval = True
                        Exit For
                    End If
                End If
            Next
        End If

        Return retval
    End Function
    Private Sub InsertStuffForLanguage(ByVal ci As System.Globalization.CultureInfo, ByVal OriginalIetfTag As String, _
                                       ByVal IDList As IEnumerable(Of Integer), ByVal DisabledIDs As ICollection(Of Integer), ByVal sw As IO.StreamWriter, _
                                       ByVal StringTableLanguages As List(Of Integer), ByVal TextInclude3Languages As List(Of Integer), _
                                       ByVal ResourceLanguages As SortedDictionary(Of String, List(Of Integer)))

        Dim ts As MultiLangProjectDatabase.ITranslationStore = mMLProject.TranslationStore
        Dim LocaleID As Integer = ci.LCID
        Dim IetfTag As String = ci.Name
        ' NeutralIetfTag is the parent culture used as an extra lookup language. Example: de-AT
        ' gives "de" if the translation store knows "de". A neutral culture, a culture whose
        ' parent is invariant, or an unknown parent gives "".
        Dim NeutralIetfTag As String = Nothing
        Dim c As New Globalization.CultureInfo(LocaleID)
        If c.IsNeutralCulture OrElse c.Parent Is System.Globalization.CultureInfo.InvariantCulture Then
            NeutralIetfTag = ""
        Else
            NeutralIetfTag = c.Parent.Name
            If ts.GetLanguage(NeutralIetfTag) Is Nothing Then
                NeutralIetfTag = ""
            End If
        End If

        ' Each locale's string table is written once. Adding LocaleID afterwards makes later calls
        ' for the same locale skip it.
        If Not StringTableLanguages.Contains(LocaleID) Then
            ExportStringTable(IDList, DisabledIDs, sw, IetfTag, NeutralIetfTag, OriginalIetfTag)
            StringTableLanguages.Add(LocaleID)
        End If
        For Each s As String In ResourceLanguages.Keys
            If Not ResourceLanguages(s).Contains(LocaleID) Then
                Dim rt As ResourceTemplate = mTemplateMap.PrimaryTemplates(s)
                If rt.Localizable Then
                    Log("Resource {0,40} Language {1,8} : Adding localized copy", s, IetfTag)
                    ' If it is localizable, include it
                    ExportFromTemplate(rt.ResourceID, rt.Template, sw, IetfTag, NeutralIetfTag, OriginalIetfTag)
                Else
                    ' Add it if it is the original language, or if a localized copy of this resource type is wanted
                    Dim include As Boolean = True
                    If IetfTag = OriginalIetfTag Then
                        include = True
                    Else
                        include = LocalizedCopyOf(rt.ResourceType)
                    End If
                    If include Then
                        Log("Resource {0,40} Language {1,8} : Adding simple copy", s, IetfTag)
                        sw.Write(rt.Template)
                        sw.WriteLine()
                    End If

                End If
                ' The locale is recorded even when a non-localizable resource was skipped. This
                ' stops both this method and AddSomethingForLanguage from treating the resource as
                ' pending for that locale again.
                ResourceLanguages(s).Add(LocaleID)
            End If
        Next
        If Not TextInclude3Languages.Contains(LocaleID) Then
            If Not String.IsNullOrEmpty(mFromTextInclude3) Then
                Me.ExportTextInclude3(sw, ci, NeutralIetfTag, OriginalIetfTag)
            End If
            ' Recorded regardless of whether any TEXTINCLUDE 3 text existed.
            TextInclude3Languages.Add(LocaleID)
        End If

    End Sub

    ''' <summary>
    ''' Writes one STRINGTABLE block per group of 16 IDs, in IDList order. A new block starts
    ''' whenever an ID falls in a different group than the previous one, so IDList should be
    ''' ascending for each group to appear once. An empty IDList writes nothing.
    ''' </summary>
    Private Sub ExportStringTable(ByVal IDList As IEnumerable(Of Integer), ByVal DisabledIDs As ICollection(Of Integer), ByVal sw As IO.StreamWriter, ByVal IetfTag As String, ByVal NeutralIetfTag As String, ByVal OriginalIetfTag As String)
        Dim i As Integer
        Dim s As String
        Dim res As String = Nothing
        Dim line As String = Nothing
        Dim AddSTRINGTABLEPerBlock As Boolean = CppMfcSettings.MfcAllStringsInStringTable
        Dim CurrentBlock As Integer = -1

        For Each i In IDList
            ' Disabled IDs are looked up with the original language as the target, so they keep
            ' the original text in every locale.
            If DisabledIDs.Contains(i) Then
                GetTextForStringID(i, OriginalIetfTag, NeutralIetfTag, OriginalIetfTag, res)
            Else
                GetTextForStringID(i, IetfTag, NeutralIetfTag, OriginalIetfTag, res)
            End If

            ' At this point, escape any quotes/backslashes, add surrounding quotes, and line-breaks
            ' as necessary
            line = """" & EscapeUtil.EscapeRc(res) & """"
            ' Clearing the low four bits groups IDs by 16. Example: 100 And -16 = 96, so IDs 96 to
            ' 111 share a block and 112 starts a new one.
            If (i And -16) <> CurrentBlock Then
                If CurrentBlock <> -1 Then
                    sw.WriteLine("END")
                    sw.WriteLine()
                End If
                sw.WriteLine("STRINGTABLE PRELOAD DISCARDABLE") ' Is it always preload? is it always discardable???
                sw.WriteLine("BEGIN")
                CurrentBlock = i And -16
            End If

            ' If there is no symbol name for the string (just a number), then use the integer value
            ' instead.
            Dim sname As String
            Dim sid As MultiLangProjectDatabase.IStringID = mMLProject.TranslationStore.GetStringID(i)
            If String.IsNullOrEmpty(sid.ResourceName) Then
                sname = CStr(i)
            Else
                sname = sid.ResourceName
            End If
            ' The name column is 34 characters wide after a 4-space indent, so names up to 33
            ' characters keep at least one space before the string. Longer names go on their own
            ' line, with the string on the next line indented by 28 spaces.
            If sname.Length > 33 Then
                ' Stuff the line
                s = "    " & sname
                sw.WriteLine(s)
                s = "                            " & line
                sw.WriteLine(s)

            Else
                s = String.Format("    {0,-34}{1}", sname, line)
                sw.WriteLine(s)
            End If


        Next
        If CurrentBlock <> -1 Then
            sw.WriteLine("END")
            sw.WriteLine()
        End If
    End Sub

    ' This handles DIALOG and MENU resource types.  STRINGTABLE is separate
    Private Sub ExportFromTemplate(ByVal ParentID As String, ByVal Template As String, ByVal sw As IO.StreamWriter, ByVal IetfTag As String, ByVal NeutralIetfTag As String, ByVal OriginalIetfTag As String)
        ' Template lines must be separated by CRLF. A template that uses only LF is treated as one
        ' line.
        Dim s As String
        Dim Lines() As String = Regex.Split(Template, vbCrLf)
        Dim mc As MatchCollection
        Dim BlockLevel As Integer = 0
        Dim PopupLevel As Integer

        ' Each entry is the 1-based position of an open POPUP among its siblings. PopupLevel
        ' counts the popups already seen at the current level, and END restores the enclosing
        ' level's count by popping.
        Dim PopupLevelStack As New Stack(Of Integer)

        Dim line As String = Nothing
        Dim fullString As String = Nothing

        For Each l As String In Lines
            ' A statement continued from the previous line is rejoined with CRLF so it is
            ' tokenized as one. Such a line is held back until HandleDialogControl no longer sets
            ' fullString.
            If fullString IsNot Nothing Then
                l = fullString & vbCrLf & l
                fullString = Nothing
            End If
            mc = Me.RegExTokens.Matches(l)
            If mc.Count > 0 Then
                Select Case mc(0).Value
                    Case "BEGIN", "{"
                        BlockLevel += 1

                    Case "END", "}"
                        If BlockLevel > 0 Then
                            BlockLevel -= 1
                            If PopupLevelStack.Count > 0 Then
                                PopupLevel = PopupLevelStack.Pop
                            End If
                        End If
                    Case "CAPTION"
                        If GetQuotedText(ParentID, "CAPTION", IetfTag, NeutralIetfTag, OriginalIetfTag, line) Then
                            ' Replace swaps every occurrence of the quoted original in the line
                            ' for the translated quoted text, not just the token's position.
                            l = l.Replace(mc(1).Value, line)
                        End If

                    Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", "CONTROL", "CTEXT", _
                        "DEFPUSHBUTTON", "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", _
                        "RTEXT", "STATE3"
                        If HandleDialogControl(mc, l, fullString) Then
                            ' Dialog control captions are looked up by the control ID token
                            ' (mc(2)) under the dialog's ParentID.
                            If GetQuotedText(ParentID, mc(2).Value, IetfTag, NeutralIetfTag, OriginalIetfTag, line) Then
                                l = l.Replace(mc(1).Value, line)
                            End If
                        End If

                    Case "COMBOBOX", "EDITTEXT", "ICON", "LISTBOX", "SCROLLBAR"
                        ' These controls have no caption to translate

                    Case "MENUITEM"
                        If mc.Count >= 3 Then
                            s = mc(2).Value
                            ' The stack enumerates from innermost to outermost, and each level is
                            ' prepended, so the key reads from outermost to innermost. Example:
                            ' ID_X in the first popup nested in the second top-level popup gives
                            ' "2.1.ID_X".
                            For Each j As Integer In PopupLevelStack
                                s = j.ToString & "." & s
                            Next
                            If GetQuotedText(ParentID, s, IetfTag, NeutralIetfTag, OriginalIetfTag, line) Then
                                l = l.Replace(mc(1).Value, line)
                            End If
                        End If


                    Case "POPUP"
                        If mc.Count >= 2 Then
                            ' do not increase the blocklevel here, popup and matching END essentially decrease the block level anyhow
                            PopupLevel += 1
                            PopupLevelStack.Push(PopupLevel)
                            PopupLevel = 0

                            s = ""
                            ' Builds "Popup" followed by the path from outermost to innermost. For
                            ' the first popup inside the second top-level popup, the stack holds 1
                            ' over 2, giving "Popup.2.1".
                            For Each j As Integer In PopupLevelStack
                                s = "." & j.ToString & s
                            Next


                            s = "Popup" & s
                            If GetQuotedText(ParentID, s, IetfTag, NeutralIetfTag, OriginalIetfTag, line) Then
                                l = l.Replace(mc(1).Value, line)
                            End If
                        End If

                End Select
            End If
            ' Every line is written as it stands or translated, except one still waiting for its
            ' continuation.
            If fullString Is Nothing Then
                sw.WriteLine(l)
            End If
        Next
    End Sub


End Class
