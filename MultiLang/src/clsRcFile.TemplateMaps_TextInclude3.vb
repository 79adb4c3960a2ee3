' Collects resource templates from .rc files, keyed by type and ID with one entry per language,
' and picks one primary template per key, with every other language's copy kept as secondary. It
' also captures the original-language part of a TEXTINCLUDE 3 block and writes it back per target
' culture. In the captured text, language subdirectories in #include paths become a "$"
' placeholder, which ExportTextInclude3 resolves again. PreProcessTextInclude3 must run before
' ExportTextInclude3, since it fills mFromTextInclude3. All AddTemplate calls must come before
' CreatePhaseTwoLists, because PrimaryTemplates and SecondaryTemplates are Nothing until it runs.
' The rest of the file decides whether a resource type or dialog CONTROL line counts as a
' localized copy.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports MultiLangCommon
Imports MultiLangUtil
Imports MultiLangProject

Partial Public Class clsRcFile

    ' Names of delimiters.

    ' The MultiLangProject.ProjectInfoEx object for the project containing the
    ' input .rc file.
    ' RegEx object used to find tokens, used to parse lines in the input .rc file.
    ' RegEx object which matches white space, used to parse lines in the input .rc file.
    ' RegEx object which matches comma separated words, used to parse lines in the input .rc file.
    ' Text from #include "afxres.rc"

    Private Class TwoLevelTemplateMap
        Inherits SortedDictionary(Of String, LCIDTemplateMap)

        ''' <summary>
        ''' Supplies OriginalLanguageID, which decides which language's template becomes primary
        ''' when there is no neutral (LCID 0) one.
        ''' </summary>
        Private mMLProject As MultiLangProject.ProjectInfoEx
        ''' <summary>
        ''' Set to True by CreatePhaseTwoLists.
        ''' </summary>
        Private PhaseTwo As Boolean = False
        Private mPrimary As KeyTemplateMap = Nothing
        Private mSecondary As List(Of ResourceTemplate) = Nothing

        Public Sub New(ByVal MLProject As MultiLangProject.ProjectInfoEx)
            mMLProject = MLProject
        End Sub

        Public ReadOnly Property PrimaryTemplates As KeyTemplateMap
            Get
                PrimaryTemplates = mPrimary
            End Get
        End Property

        Public ReadOnly Property SecondaryTemplates() As List(Of ResourceTemplate)
            Get
                SecondaryTemplates = mSecondary
            End Get
        End Property

        ''' <summary>
        ''' A duplicate is logged and the first template stored wins, so a later copy of the same
        ''' Key and LCID is dropped. A newly created inner map always gets its first entry here, so
        ''' no key ends up with an empty map.
        ''' </summary>
        Public Sub AddTemplate(ByVal Key As String, ByVal LCID As Integer, ByVal rt As ResourceTemplate)
            If Not ContainsKey(Key) Then
                Me(Key) = New LCIDTemplateMap
            End If
            If Me(Key).ContainsKey(LCID) Then
                Log("Template already exists for Key {0} and LCID {1}", Key, LCID)
            Else
                Me(Key)(LCID) = rt
            End If
        End Sub

        Public Sub AddTemplate(ByVal ResourceCulture As CultureInfo, ByVal ResourceID As String,
            ByVal ResourceType As String, ByVal Localizable As Boolean, ByVal CurrentTemplate As String)
            ' For example, type "DIALOG" and ID "IDD_ABOUT" give the key "DIALOG:IDD_ABOUT", so
            ' the same ID under different types stays separate.
            Dim Key = String.Format("{0}:{1}", ResourceType, ResourceID)
            ' A resource with no culture is stored under LCID 0, which CreatePhaseTwoLists prefers
            ' as the primary.
            Dim LCID = If(ResourceCulture Is Nothing, 0, ResourceCulture.LCID)
            Dim rt = New ResourceTemplate(ResourceID, ResourceType, Localizable, CurrentTemplate, ResourceCulture)
            AddTemplate(Key, LCID, rt)
        End Sub

        ''' <summary>
        ''' Builds new lists on each call, so calling it again rebuilds from the current contents
        ''' rather than appending.
        ''' </summary>
        Public Sub CreatePhaseTwoLists()
            mPrimary = New KeyTemplateMap
            mSecondary = New List(Of ResourceTemplate)
            For Each Key In Me.Keys
                Dim rt As ResourceTemplate
                Dim ltm As LCIDTemplateMap = Me(Key)
                rt = Nothing
                ' The primary is chosen in this order: the neutral LCID 0 entry, then the
                ' project's original language, then whichever entry Values.First returns. If a key
                ' has only 1031 and 1036 and the original language is 1033, the primary is just
                ' the first value of the map.
                If ltm.ContainsKey(0) Then
                    rt = ltm(0)
                Else
                    If ltm.ContainsKey(mMLProject.OriginalLanguageID) Then
                        rt = ltm(mMLProject.OriginalLanguageID)
                    Else
                        rt = ltm.Values.First
                    End If
                End If
                Me.mPrimary.Add(Key, rt)
                ' Compares by reference, so every template of the key except the chosen primary
                ' goes to the secondary list.
                mSecondary.AddRange(ltm.Values.Where(Function(x) x IsNot rt))
            Next
            PhaseTwo = True
        End Sub
    End Class

    Private Class KeyTemplateMap
        Inherits SortedDictionary(Of String, ResourceTemplate)
    End Class

    Private Class LCIDTemplateMap
        Inherits Dictionary(Of Integer, ResourceTemplate)
    End Class

    ''' <summary>
    ''' ci is Nothing for a template added without a culture, which matches its LCID 0 key.
    ''' </summary>
    Private Class ResourceTemplate
        Public ResourceID As String
        Public ResourceType As String
        Public Localizable As Boolean
        Public Template As String
        Public ci As CultureInfo

        Public Sub New(ByVal NewResourceID As String, ByVal NewResourceType As String, ByVal NewLocalizable As Boolean,
            ByVal NewTemplate As String, ByVal NewCi As CultureInfo)
            ResourceID = NewResourceID
            ResourceType = NewResourceType
            Localizable = NewLocalizable
            Template = NewTemplate
            ci = NewCi
        End Sub
    End Class

    Private Class BlockInfo
        Public Type As BlockType
        Public Line As Integer
        Public ci As CultureInfo
        Public Level As Integer
        Public LineText As String

        Public Sub New(ByVal NewType As BlockType, ByVal NewLine As Integer, ByVal NewCi As CultureInfo, ByVal NewLevel As Integer,
            ByVal NewLineText As String)
            Type = NewType
            Line = NewLine
            ci = NewCi
            Level = NewLevel
            LineText = NewLineText
        End Sub
    End Class

    ''' <summary>
    ''' Imports the strings from a specific .rc file, using Code Page support.
    ''' </summary>
    Public Overloads Async Function ImportRcFileStringsAsync(ByVal LanguageAdded As Ref(Of Boolean), IDsInStringTable As SortedSet(Of Integer)) As Task
        ' Initialize data.
        mResourceHSymbols = ProjectInfoExtensions.NewResourceHSymbols(mMLProject)
        mStringTable = ProjectInfoExtensions.NewStringTable(mMLProject)
        ' Cleared before any file is read, so the import does not start from a value left by an
        ' earlier run.
        mFileContainingNext = ""
        ' Read the .rc file from the current working file system.
        For Each fi In AllFiles
            ' Each file is awaited before the next starts, so the shared symbol and string tables
            ' fill in file order.
            Await ImportRcFileStringsFromFileAsync(fi, LanguageAdded, IDsInStringTable)
        Next
    End Function

    ''' <summary>
    ''' Reads the languages used in each .rc file.
    ''' </summary>
    Public Async Function GetLanguagesFromRcFileAsync(ByVal LanguageAdded As Ref(Of Boolean)) As Task
        For Each fi In AllFiles
            Await GetLanguagesFromRcCoreAsync(fi, LanguageAdded)
        Next
    End Function

    Private Sub PreProcessTextInclude3(ByVal Template As String)
        ' Parse the resource statement.
        Dim InputLine As String
        ' Splits only on CR+LF, so lines separated by a bare LF stay joined as one entry.
        Dim Lines() As String = Regex.Split(Template, vbCrLf)
        Dim InMacroBlock As Boolean = False
        Dim DoneWithTextInclude3 As Boolean = False
        Dim NestingCount As Integer = 0

        ' Cleared first, so a template with no matching LANGUAGE line leaves nothing to export.
        mFromTextInclude3 = String.Empty
        ' For each line in the block, strip the extra details from the beginning
        ' of the line.
        For Each thisLine In Lines
            InputLine = thisLine.Trim
            ' Only quoted string literals with content are kept; an empty "" literal and unquoted
            ' lines are skipped.
            If InputLine.Length <= 2 OrElse InputLine(0) <> ChrW(&H22) OrElse InputLine(
                    InputLine.Length - 1) <> ChrW(&H22) Then
                Continue For
            End If
            InputLine = InputLine.Substring(1, InputLine.Length - 2)
            ' Undoes the literal's escaping: doubled quotes and doubled backslashes become single,
            ' and the \n and \r escapes are dropped, leaving plain directive text.
            InputLine = InputLine.Replace(ChrW(&H22) & ChrW(&H22), ChrW(&H22))
            InputLine = InputLine.Replace(ChrW(&H5C) & ChrW(&H5C), ChrW(&H5C))
            InputLine = InputLine.Replace(ChrW(&H5C) & "n", "")
            InputLine = InputLine.Replace(ChrW(&H5C) & "r", "")
            Dim mats As MatchCollection = RegExTokens.Matches(InputLine)
            ' Reset for every line; only a matching LANGUAGE line sets it, which keeps that
            ' LANGUAGE line out of the captured text.
            DoneWithTextInclude3 = False
            If mats.Count < 1 Then
                GoTo MoveOn
            End If

            Select Case mats(0).Value.ToUpper
                Case "LANGUAGE"
                    If mats.Count < 3 Then
                        GoTo MoveOn
                    End If
                    Dim theLCID As Integer = -1
                    Dim ci As CultureInfo = Nothing
                    ' Capture starts only when the LANGUAGE line resolves to the original
                    ' language; LANGUAGE lines for other languages leave the state unchanged.
                    modWinLang.LcidAndCultureForLangSubLang(mats(1).Value, mats(2).Value, theLCID, ci)
                    If theLCID <> mMLProject.OriginalLanguageID Then
                        GoTo MoveOn
                    End If
                    InMacroBlock = True
                    DoneWithTextInclude3 = True

                ' Inside the captured block, each nested conditional raises the depth, so its
                ' matching #endif is kept rather than ending the capture.
                Case "#IF", "#IFDEF", "#IFNDEF"
                    If Not InMacroBlock Then
                        GoTo MoveOn
                    End If
                    NestingCount += 1

                Case "#ENDIF"
                    If Not InMacroBlock Then
                        GoTo MoveOn
                    End If
                    NestingCount -= 1
                    ' The count drops below zero only at the #endif that closes the conditional
                    ' around the LANGUAGE line. After LANGUAGE, #ifdef X, #endif, #endif, the
                    ' count goes 1, 0, -1, and the method returns at -1 without keeping that last
                    ' #endif.
                    If NestingCount >= 0 Then
                        GoTo MoveOn
                    End If
                    Exit Sub
                Case "#INCLUDE"
                    If InMacroBlock Then
                        Dim FileName As String = mats(1).Value
                        ' Matches a path whose first folder starts with "l." or "L." and which
                        ' ends in .rc. Only that folder is swapped, so "l.deu\afxres.rc" becomes
                        ' "$\afxres.rc".
                        Dim mat As Match = Regex.Match(FileName, "(?<subdir>[lL]\.[^\\]+)\\.+\.rc")
                        If mat.Success Then
                            Dim subdir = mat.Groups("subdir").Value
                            InputLine = InputLine.Replace(subdir, "$")
                        Else
                            ' FileName still holds its quotes, which Substring strips. The probe
                            ' uses the fixed "l.fra\" folder, and the "$\" prefix is added only if
                            ' that file is found.
                            Dim filestring = "l.fra\" & FileName.Substring(1, FileName.Length - 2)
                            Dim fullname = FindIncludeFile(filestring)
                            If Not String.IsNullOrEmpty(fullname) Then
                                ' Replaces every space followed by a quote on the line, turning
                                ' #include "afxres.rc" into #include "$\afxres.rc", the form
                                ' ExportTextInclude3 matches.
                                InputLine = InputLine.Replace(" """, " ""$\")
                            End If
                        End If
                    End If
                Case Else
            End Select
MoveOn:
            ' Lines before the original-language LANGUAGE line are never kept; after it, every
            ' line is kept, including nested #if and #endif lines.
            If InMacroBlock AndAlso Not DoneWithTextInclude3 Then
                mFromTextInclude3 &= InputLine & vbCrLf
            End If
        Next
    End Sub

    ''' <summary>
    ''' Find a specific #include file, which may or may not exist.
    ''' </summary>
    ''' <param name="IncludeFileName">Name of the file to find.</param>
    ''' <returns>If the file exists, returns the full path of the file; otherwise returns Nothing.</returns>
    Private Function FindIncludeFile(ByVal IncludeFileName As String) As String
        Dim res As String = Nothing
        Dim Path As String = Nothing
        ' Reads the project model late-bound through Object. Without the project object, its first
        ' configuration or its compiler tool, it returns Nothing, even for a file in the base
        ' directory.
        Dim vcpro As Object = mMLProject.Project.Object
        If vcpro IsNot Nothing Then
            Dim vccfg As Object = vcpro.Configurations.Item(1)
            If vccfg IsNot Nothing Then
                Dim vctool As Object = vccfg.Tools.Item("VCCLCompilerTool")
                If vctool IsNot Nothing Then
                    ' Search order is the project base directory, then FullIncludePath, then
                    ' AdditionalIncludeDirectories. A later list is searched only if an earlier
                    ' one found nothing.
                    Dim [try] = IO.Path.Combine(mMLProject.BaseDirectory, IncludeFileName)
                    If IO.File.Exists([try]) Then
                        res = [try]
                    End If
                    If res Is Nothing Then
                        Path = vctool.FullIncludePath
                        If Not String.IsNullOrEmpty(Path) Then
                            ' The loop does not stop at a hit, so if several directories hold the
                            ' file, the last one in the list wins.
                            For Each Dir As String In Path.Split(mDelimiterSemiColon)
                                Dim tryh = IO.Path.Combine(Dir, IncludeFileName)
                                If IO.File.Exists(tryh) Then
                                    res = tryh
                                End If
                            Next
                        End If
                    End If
                    If res Is Nothing Then
                        Path = vctool.AdditionalIncludeDirectories
                        If Not String.IsNullOrEmpty(Path) Then
                            For Each Dir As String In Path.Split(mDelimiterSemiColon)
                                Dim tryh = IO.Path.Combine(Dir, IncludeFileName)
                                If IO.File.Exists(tryh) Then
                                    res = tryh
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
        FindIncludeFile = res
    End Function

    Private Sub ExportTextInclude3(ByVal sw As StreamWriter, ByVal ci As CultureInfo, ByVal NeutralIetfTag As String,
        ByVal OriginalIetfTag As String)
        ' Parse the resource statement.
        Dim InputLine As String
        Dim Lines() As String = Regex.Split(mFromTextInclude3, vbCrLf)
        ' Wraps the block in #ifndef APSTUDIO_INVOKED so the Visual Studio resource editor skips
        ' it and only the resource compiler sees it.
        sw.WriteLine("#ifndef APSTUDIO_INVOKED")
        sw.WriteLine("// from TEXTINCLUDE 3 (Added by Multi-Language for Visual Studio)")
        ' For each line in the block, replace the language placeholder in #include lines.
        For Each thisLine In Lines
            InputLine = thisLine
            ' Matches only the "$\name" placeholders written by PreProcessTextInclude3; all other
            ' lines pass through unchanged.
            Dim mm As Match = Regex.Match(InputLine, """\$\\(?<hfile>[^""]*)""")
            If mm.Success Then
                Dim filename = mm.Groups("hfile").Value
                Dim findfilename As String
                ' Uses the culture's Windows three-letter name, so German yields
                ' "l.DEU\afxres.rc". ci must not be Nothing.
                findfilename = String.Format("l.{0}\{1}", ci.ThreeLetterWindowsLanguageName, filename)
                Dim fullname = FindIncludeFile(findfilename)
                If Not String.IsNullOrEmpty(fullname) Then
                    ' The whole line is rebuilt as a bare #include. If no localized copy is found,
                    ' it falls back to the plain file name without a folder.
                    InputLine = String.Format("#include ""{0}""", findfilename)
                Else
                    InputLine = String.Format("#include ""{0}""", filename)
                End If
            End If
            sw.WriteLine(InputLine)
        Next
        sw.WriteLine("#endif")
    End Sub

    ''' <summary>
    ''' Indicates if the specified resource should be considered to be a localized copy
    ''' of the language independent resource.
    ''' </summary>
    ''' <param name="ResourceType">The type of resource being imported (e.g. "DIALOG").</param>
    ''' <returns>True if the specified resource is a localized copy of the resource; otherwise, False.</returns>
    Private Function LocalizedCopyOf(ByVal ResourceType As String) As Boolean
        ' Matches exact, case-sensitive names. Dialogs and menus are always True, and the other
        ' listed types follow CppMfcSettings. "28" is treated like RT_RIBBON_XML, and any unlisted
        ' type, including other numeric ones, returns True.
        Select Case ResourceType
            Case "DIALOG", "DIALOGEX", "MENU", "MENUEX"
                Return True
            Case "ACCELERATORS"
                Return CppMfcSettings.mLocalizedCopyOf_ACCELERATORS
            Case "BITMAP"
                Return CppMfcSettings.mLocalizedCopyOf_BITMAP
            Case "CURSOR"
                Return CppMfcSettings.mLocalizedCopyOf_CURSOR
            Case "FONT"
                Return CppMfcSettings.mLocalizedCopyOf_FONT
            Case "HTML"
                Return CppMfcSettings.mLocalizedCopyOf_HTML
            Case "ICON"
                Return CppMfcSettings.mLocalizedCopyOf_ICON
            Case "MESSAGETABLE"
                Return CppMfcSettings.mLocalizedCopyOf_MESSAGETABLE
            Case "RT_RIBBON_XML", "28"
                Return CppMfcSettings.mLocalizedCopyOf_RT_RIBBON_XML
            Case "CODE"
                Return CppMfcSettings.mLocalizedCopyOf_CODE
            Case "TYPELIB"
                Return CppMfcSettings.mLocalizedCopyOf_TYPELIB
            Case "FILE"
                Return CppMfcSettings.mLocalizedCopyOf_FILE
            Case "PNG"
                Return CppMfcSettings.mLocalizedCopyOf_PNG
            Case "RCDATA"
                Return CppMfcSettings.mLocalizedCopyOf_RCDATA
            Case "RT_MANIFEST"
                Return CppMfcSettings.mLocalizedCopyOf_RT_MANIFEST
            Case "TOOLBAR"
                Return CppMfcSettings.mLocalizedCopyOf_TOOLBAR
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Works on a line that is already read. With fewer than three tokens, or with a CONTROL line
    ''' holding fewer than five comma items, it stores the line in ConcatPrevLine and returns False
    ''' so the caller can join the next line. ConcatPrevLine is not touched otherwise.
    ''' </summary>
    Private Function HandleDialogControl(ByVal mats As MatchCollection, ByVal InputLine As String,
         ByRef ConcatPrevLine As String) As Boolean
        Dim ignore As Boolean = False
        If mats.Count >= 3 Then ' need at least CONTROL, "name" and ID
            If mats(0).Value = "CONTROL" Then
                ' Splits once at the first whitespace so that words(1) holds everything after the
                ' keyword. The fourth comma item, mats2(3), is the style; for CONTROL
                ' "",IDC_LOGO,"Static",SS_BITMAP,7,7 that is SS_BITMAP, which returns False.
                Dim words() As String = RegExWhiteSpace.Split(InputLine.TrimStart, 2)
                Dim mats2 As MatchCollection = RegExCommaTokens.Matches(words(1))
                If mats2.Count < 5 Then ' need at least "name", "id", type, style, x
                    ConcatPrevLine = InputLine
                Else ' analyze control type
                    ignore = FilterControlStyle(mats2(3).Value)
                End If
            Else
                ' Any other statement with at least three tokens returns True.
                ignore = True
            End If
        Else
            ConcatPrevLine = InputLine
        End If
        Return ignore
    End Function

    ''' <summary>
    ''' Reads continuation lines itself rather than deferring to the caller. mats, LineNumber and
    ''' InputLine are ByRef, so the caller gets back the joined text, its tokens and the advanced
    ''' line count.
    ''' </summary>
    Private Function HandleDialogControl(ByRef mats As MatchCollection, ByRef LineNumber As Integer,
            ByRef InputLine As String, ByVal sr As StreamReader) As Boolean
        ' Only one extra line is read for the keyword tokens; the later loop reads as many lines
        ' as needed to reach five comma items.
        If mats.Count < 3 Then
            InputLine &= vbCrLf & sr.ReadLine
            LineNumber += 1
            mats = RegExTokens.Matches(InputLine)
        End If
        Dim ignore As Boolean = False
        If mats(0).Value = "CONTROL" Then
            Dim words() As String = RegExWhiteSpace.Split(InputLine.TrimStart, 2)
            Dim mats2 As MatchCollection = RegExCommaTokens.Matches(words(1))
            ' Each pass rebuilds words and mats2 from the full joined text, so a field split
            ' across lines is counted once the next line is appended.
            While mats2.Count < 5 ' need at least "name", "id", type, style, x
                InputLine &= vbCrLf & sr.ReadLine
                LineNumber += 1
                words = RegExWhiteSpace.Split(InputLine.TrimStart, 2)
                mats2 = RegExCommaTokens.Matches(words(1))
            End While
            ignore = FilterControlStyle(mats2(3).Value)
        ElseIf mats.Count >= 3 Then
            ignore = True
        Else
            ignore = False
        End If
        HandleDialogControl = ignore
    End Function

    Private Function FilterControlStyle(ByVal Style As String) As Boolean
        Dim Result As Boolean
        ' Turns | and & into spaces so combined flags such as "SS_BITMAP | SS_CENTERIMAGE"
        ' tokenize into separate names.
        Dim sStyle = Style.Replace("|", " ")
        sStyle = sStyle.Replace("&", " ")
        Dim matsStyle As MatchCollection = RegExTokens.Matches(sStyle)
        For Each m As Match In matsStyle
            Dim part = m.Value
            ' Case-sensitive. Any one of the three image styles gives False; every other style,
            ' including an empty one, gives True.
            Select Case part
                Case "SS_BITMAP", "SS_ENHMETAFILE", "SS_ICON"
                    Result = False
                    Return Result
            End Select
        Next
        Result = True
        Return Result
    End Function

End Class
