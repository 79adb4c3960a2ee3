Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices


Partial Public Class clsRcFile


#Region "Local Variables"

#End Region ' Local Variables

#Region "Methods"

    ''' <summary>
    ''' Searches for IDC_STATIC in dialog resources. Stops and returns when first occurrence is found
    ''' </summary>
    ''' <param name="FullPathToRcFile">Full path to resource file to check</param>
    ''' <returns>True if IDC_STATIC found</returns>
    ''' <remarks>We don’t care about conditional compilation here, this is rare.</remarks>
    Private Function IdcStaticInFile(ByVal FullPathToRcFile As String) As Boolean


#Region "Local variables"

        Dim LcidFromFile As Integer
        Dim regexResult As MatchCollection
        Dim Line As String
        Dim LanguageIETFTag As CultureInfo
        Dim InsideDialog As Integer
        Dim DialogHasBeenStarted As Boolean
        Dim FoundOriginalLcid As Boolean
        Dim ControlDepth As Integer
        Dim IdcStaticFound As Boolean

#End Region ' Local variables

        ProgressBarService.GetService().ProgressText = String.Format(MLString.ml_string(1414, "Checking for IDC_STATIC in {0}"), Path.GetFileName(FullPathToRcFile))
        Dim SourceFile As StreamReader

#Region "Initialization"

        LanguageIETFTag = Nothing

        InsideDialog = 0
        DialogHasBeenStarted = False
        FoundOriginalLcid = False
        IdcStaticFound = False

        ControlDepth = 0

#End Region ' Initialization

#Region "        ' Open source file"

        ' Open source file
        Try
            ' With Encoding.Default and byte order mark detection, a byte order mark selects the
            ' encoding; otherwise the system ANSI code page is used. If opening fails, the
            ' function returns False.
            SourceFile = New StreamReader(FullPathToRcFile, Encoding.Default, True)
        Catch ex As Exception
            Log("Failed to open input file {0}", FullPathToRcFile)
            SourceFile = Nothing
        End Try

        If (SourceFile Is Nothing = False) Then


#End Region ' Open source file

#Region "            ' Read lines to search for dialog resources"

            ' Read lines to search for dialog resources
            Do
                Line = SourceFile.ReadLine

                ' Are we finished?
                If (Line Is Nothing) Then
                    Exit Do
                End If

                ' Find list of tokens on line
                regexResult = RegExTokens.Matches(Line)

                If (regexResult.Count >= 1) Then
                    Select Case regexResult(0).Value

                        Case "LANGUAGE"
                            ' Is this the original language?
                            If (regexResult.Count >= 3) Then
                                ' While a dialog or menu of the original language is open,
                                ' LcidFromFile is kept. A LANGUAGE statement with a different LCID
                                ' only clears both flags.
                                If (DialogHasBeenStarted = True OrElse FoundOriginalLcid = True) Then
                                    Dim TempLcid As Integer = -1
                                    Dim LangTemp As CultureInfo = Nothing
                                    LcidAndCultureForLangSubLang(regexResult(1).Value, regexResult(2).Value,
                                                                 TempLcid,
                                                                 LangTemp)

                                    If TempLcid <> LcidFromFile Then
                                        DialogHasBeenStarted = False
                                        FoundOriginalLcid = False
                                    End If
                                Else
                                    LcidAndCultureForLangSubLang(regexResult(1).Value, regexResult(2).Value,
                                                                 LcidFromFile,
                                                                 LanguageIETFTag)
                                End If
                            End If

                        ' InsideDialog counts all BEGIN/END nesting in the file, not only dialogs.
                        Case "BEGIN", "{"
                            ' Increase level
                            InsideDialog = InsideDialog + 1

                        Case "END", "}"
                            ' Decrement level
                            If (InsideDialog > 0) Then
                                InsideDialog = InsideDialog - 1

                                ' Look for nested items
                                If (InsideDialog = 0) Then
                                    ' End of dialog, or something else, reset flags
                                    DialogHasBeenStarted = False
                                    FoundOriginalLcid = False
                                End If
                            End If

                        Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON",
               "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3"
                            ' The AndAlso order means HandleDialogControl runs only inside a
                            ' started dialog of the original language. The ID token is read only
                            ' after HandleDialogControl returns True. An ID of IDC_STATIC or -1
                            ' ends the search.
                            If (DialogHasBeenStarted = True AndAlso
                                HandleDialogControl(regexResult, ControlDepth, Line, SourceFile) = True AndAlso
                                (regexResult(2).Value = "IDC_STATIC" OrElse regexResult(2).Value = "-1")) Then

                                IdcStaticFound = True
                            End If


                        Case Else

                            If (regexResult.Count >= 2) Then
                                Select Case regexResult(1).Value

                                    Case "DIALOG", "DIALOGEX"
                                        ' Is this the original language?
                                        If (InsideDialog = 0 AndAlso LcidFromFile = ProjectInfoExtensions.OriginalLanguageID(mMLProject)) Then
                                            DialogHasBeenStarted = True
                                        End If

                                    Case "MENU", "MENUEX"
                                        ' Is this the original language?
                                        If (InsideDialog = 0 AndAlso LcidFromFile = ProjectInfoExtensions.OriginalLanguageID(mMLProject)) Then
                                            FoundOriginalLcid = True
                                        End If

                                End Select
                            End If


                    End Select
                End If

            Loop While (IdcStaticFound = False)


#End Region ' Read lines to search for dialog resources

        End If

#Region "        ' Close files"

        ' Close files
        If Not (SourceFile Is Nothing) Then
            SourceFile.Close()
            SourceFile.Dispose()
            SourceFile = Nothing
        End If

#End Region ' Close files

        IdcStaticInFile = IdcStaticFound

    End Function


    Private Sub GetTemplatesFromRcFile(ByVal FileName As String)
        ' Each call starts a fresh map, so templates from an earlier file are discarded.
        ' CreatePhaseTwoLists still runs, on an empty map, if the file could not be opened.
        mTemplateMap = New TwoLevelTemplateMap(mMLProject)
        GetTemplatesFromRcCore(FileName)

        '* Set up lists, so PhaseTwo templates can be easily accessed
        mTemplateMap.CreatePhaseTwoLists()

    End Sub

#Region "GetTemplatesFromRcCore"
    Private Sub GetTemplatesFromRcCore(ByVal FileName As String)


#Region "Local Variables"

        '* File handles
        Dim FileStrm As StreamReader

        '* For line parsing
        Dim Line As String

        ' Language of the current block
        Dim LanguageLcid As Integer = -1
        Dim LanguageIETFTag As CultureInfo = Nothing
        ' Language used for the templates
        Dim TemplateLcid As Integer = -1
        Dim TemplateIETFTag As CultureInfo = Nothing
        Dim InsideDialog As Integer = 0
        Dim EncounteredType As String = ""


        Dim ControlID As String = ""
        Dim DialogType As Boolean = False

        Dim arrcolections As MatchCollection
        Dim ParsingTemplate As Boolean = False
        Dim BufferedTemplate As String = ""
        Dim LineNumber As Integer = 0

        ' Index of current block in mBlockList
        Dim BlockIdx As Integer = 0

#End Region ' Local Variables


#Region "Initialization"


        Log("Fetching templates from {0}", FileName)

#End Region ' Initialization

#Region "Open files"

        ' Open source file
        Try
            ' If opening fails, nothing is collected and the template map stays empty.
            FileStrm = New StreamReader(FileName, Encoding.Default, True)

        Catch ex As Exception
            Log("Failed to open file {0}", FileName)
            FileStrm = Nothing
        End Try

#End Region ' Open files


        ' This follows the logic of GetStringsFromRcFile, but only looks at dialogs etc.
        If (FileStrm Is Nothing = False) Then


#Region "Read strings for default language"

            Do
                Line = FileStrm.ReadLine
                LineNumber = LineNumber + 1

                ' Adjust language dynamically
                Dim NextBlockIdx As Integer = BlockIdx + 1
                If (NextBlockIdx < mBlockList.Count AndAlso LineNumber >= mBlockList(NextBlockIdx).Line) Then
                    BlockIdx = NextBlockIdx

                    ' Is this a language change?
                    If (LanguageIETFTag IsNot mBlockList(BlockIdx).ci) Then
                        LanguageIETFTag = mBlockList(BlockIdx).ci
                        LanguageLcid = If(LanguageIETFTag Is Nothing, 0, LanguageIETFTag.LCID)
                    End If

                    ' Every block boundary resets the template language to the block language,
                    ' even in the middle of a template.
                    TemplateIETFTag = LanguageIETFTag
                    TemplateLcid = LanguageLcid
                End If

                '* Are we finished?
                If (Line Is Nothing) Then
                    Exit Do
                End If

                '* Parse line
                arrcolections = RegExTokens.Matches(Line)

                '* Is line valid?
                If (arrcolections.Count >= 1) Then
                    '* Possible values: "/", "#", "END", "}", "DIALOG", "DIALOGEX", "MENU",
                    '*    "ACCELERATORS", "RCDATA", "LANGUAGE"
                    Select Case arrcolections(0).Value
                        Case "LANGUAGE"
                            '* Line contains a language statement
                            '* Do we have any parameters?
                            If (arrcolections.Count >= 3) Then
                                ' Only a language statement inside a template changes the template language
                                If (ParsingTemplate = True) Then
                                    LcidAndCultureForLangSubLang(arrcolections(1).Value,
                                                                    arrcolections(2).Value,
                                                                    TemplateLcid,
                                                                    TemplateIETFTag)
                                End If
                            End If

                        Case "BEGIN", "{"
                            InsideDialog = InsideDialog + 1

                        Case "END", "}"
                            If InsideDialog > 0 Then
                                InsideDialog = InsideDialog - 1

                                If (InsideDialog = 0) Then
                                    '* This is the end of the current object
                                    If (ParsingTemplate = True) Then
                                        ' Create template
                                        BufferedTemplate = BufferedTemplate & Line & vbCrLf

                                        ' See if the previous object is a text include
                                        If EncounteredType = "TEXTINCLUDE" Then
                                            ' TEXTINCLUDE 3 goes to PreProcessTextInclude3 and is
                                            ' never added to the template map.
                                            PreProcessTextInclude3(BufferedTemplate)
                                        Else
                                            ' A template whose language is unknown is dropped
                                            ' rather than filed under any culture.
                                            If TemplateIETFTag IsNot Nothing Then
                                                mTemplateMap.AddTemplate(TemplateIETFTag, ControlID, EncounteredType, DialogType, BufferedTemplate)
                                            End If
                                        End If
                                        '* No longer parsing template
                                        ParsingTemplate = False

                                        ' Return to the language of the current block
                                        TemplateIETFTag = LanguageIETFTag
                                        TemplateLcid = LanguageLcid
                                    End If

                                End If
                            End If

                        Case Else

                            If (arrcolections.Count >= 2) Then
                                '* Now check the second parameter of the command
                                Select Case arrcolections(1).Value
                                    Case "DIALOG", "DIALOGEX", "MENU", "MENUEX", "ACCELERATORS", "RCDATA", "TOOLBAR"
                                        If (InsideDialog = 0) Then
                                            '* This is the start of a new top level object
                                            ControlID = arrcolections(0).Value
                                            EncounteredType = arrcolections(1).Value
                                            If EncounteredType = "DIALOG" OrElse EncounteredType = "DIALOGEX" OrElse
                                                EncounteredType = "MENU" OrElse EncounteredType = "MENUEX" Then
                                                ' Dialogs and menus are flagged as DialogType;
                                                ' accelerators, RCDATA and toolbars are not.
                                                DialogType = True
                                            Else
                                                DialogType = False
                                            End If
                                            ' The header line itself is appended at the bottom of
                                            ' the loop, because ParsingTemplate is now True.
                                            ParsingTemplate = True
                                            BufferedTemplate = ""
                                        End If

                                    Case "BITMAP", "CURSOR", "FONT", "HTML",
                                    "ICON", "MESSAGETABLE", "RT_RIBBON_XML", "28", "CODE", "TYPELIB", "FILE", "PNG",
                                    "RT_MANIFEST"
                                        ' These statements have no body, so ParsingTemplate stays
                                        ' False and nothing is buffered.
                                        If (InsideDialog = 0) Then
                                            ' This is a single line resource statement
                                            ControlID = arrcolections(0).Value
                                            EncounteredType = arrcolections(1).Value
                                            DialogType = False

                                            If (TemplateIETFTag Is Nothing = False) Then
                                                ' A single-line resource is stored as one line
                                                ' ending in vbLf, while block templates use vbCrLf.
                                                mTemplateMap.AddTemplate(TemplateIETFTag, ControlID, EncounteredType, DialogType, Line & vbLf)
                                            End If
                                        End If


                                    Case "TEXTINCLUDE"
                                        ' Only the 3 version of TEXTINCLUDE is kept
                                        If arrcolections(0).Value = "3" Then
                                            ControlID = arrcolections(0).Value
                                            EncounteredType = arrcolections(1).Value
                                            DialogType = False
                                            ParsingTemplate = True
                                            BufferedTemplate = ""
                                        End If

                                    Case Else
                                        ' Wait for next line
                                End Select
                            End If

                    End Select

                End If

                If ParsingTemplate = True Then
                    '* Add line
                    BufferedTemplate = BufferedTemplate + Line + vbCrLf
                End If

            Loop While (Line Is Nothing = False)
#End Region

        End If

        '* Clean up
        If Not (FileStrm Is Nothing) Then
            FileStrm.Close()
            FileStrm.Dispose()
            FileStrm = Nothing
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Finds the translated text for a string id, falling back to the neutral and then the original language
    ''' </summary>
    ''' <returns>True if a translation was found, false otherwise</returns>
    Private Function GetTextForStringID(ByVal StringID As Integer,
                               ByVal IetfTag As String,
                               ByVal NeutralIetfTag As String,
                               ByVal OriginalIetfTag As String,
                               ByRef Text As String) As Boolean

        Dim TranslationEntry As MultiLangProjectDatabase.ITranslation
        Dim TranslationStore As MultiLangProjectDatabase.ITranslationStore = mMLProject.TranslationStore

        TranslationEntry = TranslationStore.TranslationForIDAndLang(StringID, IetfTag)

        ' Lookup order is the exact tag, then the neutral tag, then the original tag. An empty tag
        ' skips its step. Example: "de-AT" falls back to "de", then to the original language tag.
        If (TranslationEntry Is Nothing AndAlso NeutralIetfTag.Length > 0) Then
            ' Try to use culture neutral translation
            TranslationEntry = TranslationStore.TranslationForIDAndLang(StringID, NeutralIetfTag)
        End If

        If (TranslationEntry Is Nothing AndAlso OriginalIetfTag.Length > 0) Then
            ' Try to use original translation
            TranslationEntry = TranslationStore.TranslationForIDAndLang(StringID, OriginalIetfTag)
        End If

        If (TranslationEntry Is Nothing) Then
            GetTextForStringID = False
            ' On a miss, Text is set to empty rather than left as passed in.
            Text = ""
        Else
            GetTextForStringID = True
            Text = TranslationEntry.Text
        End If

    End Function


    ''' <summary>
    ''' Returns quoted translation for specified item, or quoted original text at the end of the chain
    ''' </summary>
    Private Function GetQuotedText(ByVal ParentID As String,
                               ByVal ItemID As String,
                               ByVal IetfTag As String,
                               ByVal NeutralIetfTag As String,
                               ByVal OriginalIetfTag As String,
                               ByRef QuotedString As String) As Boolean

        Dim Text As String = String.Empty
        Dim ReturnValue As Boolean = False
        Dim FullItemId As String
        Dim MLControl As MultiLangProjectDatabase.IControlProperty
        Dim StringId As Integer

        '==== Find Item in tree ====

        '* Assemble full item id
        FullItemId = ParentID + "." + ItemID

        MLControl = mMLProject.ProjectInfo.FindProperty(ParentID, FullItemId)
        If MLControl IsNot Nothing Then
            '* Are we able to move the property into the .ML file?
            If MLControl.Selected() = True Then

                If (MLControl.StringID = -1) Then
                    ' This control is not translated
                    ReturnValue = False
                Else
                    '* Set string id
                    StringId = MLControl.StringID
                    ReturnValue = GetTextForStringID(StringId, IetfTag, NeutralIetfTag, OriginalIetfTag, Text)
                End If

            Else
                '==== Not translated, use original text ====
                Dim Node As clsLanguageGridRow

                ' Find node
                Node = FindNodeWithFullNameRecursive(ProjectInfoExtensions.RootNodeControls(mMLProject).Nodes, FullItemId)
                If Node IsNot Nothing Then
                    Text = Node.OriginalText
                    ReturnValue = True
                End If


            End If

        Else
            ' Should be checked for controls that do not exist in the original language
            ' Happens for GROUPBOX GROUPBOX "",-1,34,34,240,35 when translated but not in
            ' original language, for example jpn (jpn.rc2)
            ReturnValue = False
            ' Only this path sets QuotedString when returning False, to an empty quoted pair. On
            ' the other False paths the caller's value is left unchanged.
            QuotedString = Chr(34) + Chr(34)
        End If

        If (ReturnValue = True) Then
            ' Escape text for the resource file
            QuotedString = Chr(34) + EscapeUtil.EscapeRc(Text) + Chr(34)
        End If

        GetQuotedText = ReturnValue

    End Function

#Region "Find regions with conditional compilation"

    ' For a defined RC file, find areas of conditional compilation for the original language
    ' Originally implemented for AddStringsToLang, to avoid adding strings that should go with additional
    ' languages, though extensions are possible.
    Private Sub DetectConditionalCompilation(ByVal FileName As String)

#Region "Local Variables"

        ' Regular expression to find any number of spaces
        Dim SpacesTest As New Regex("\s+")

        Dim LcidFromFile As Integer
        Dim LanguageIETFTag As CultureInfo = Nothing

        Dim line As String

        '* Language code from an ApplyResourceDll tag
        Dim modBaseCode As String = ""
        ' Level after an ApplyResourceDll tag was seen
        Dim ResourceDllLevel As Integer = -1

        ' Counters
        Dim lineno As Integer = 0
        Dim HashIfDepth As Integer = 0

        ' Type of last block
        Dim LastBlockType As BlockType = BlockType.None
        ' True while inside a resource definition
        Dim FoundLanguageBlock As Boolean = False
        ' Used to count nested BEGIN keywords
        Dim BeginLevel As Integer = 0
        ' True while inside a #IF APSTUDIO_INVOKED block
        Dim InApstudioInvoked As Boolean = False

        ' Level after a #IF APSTUDIO_INVOKED was seen
        Dim ApstudioInvokedLevel As Integer = -1

#End Region ' Local Variables


        SaveFileIfOpen(FileName)
        ' Both collections are rebuilt on each call, so they describe only this file. If the file
        ' cannot be opened, they stay empty.
        mBlockList = New List(Of BlockInfo)
        mInsertionPoint = New Dictionary(Of String, Integer)

        ' Open file
        Dim FileStrm As StreamReader
        Try
            FileStrm = New StreamReader(FileName, Encoding.Default, True)

        Catch ex As Exception
            Log("Failed to open file {0}", FileName)
            FileStrm = Nothing
        End Try

        ' Read file, analyzing all lines
        If (FileStrm Is Nothing = False) Then

            Do
                ' Read next line
                line = FileStrm.ReadLine()
                lineno = lineno + 1

                ' Empty and whitespace-only lines add no block, and they do not break a run of
                ' comment or content lines.
                If Not (line Is Nothing) AndAlso
                    line.Length > 0 Then

                    ' Trim line and skip empty lines
                    Dim trimmedLine As String = line.TrimStart()

                    If (trimmedLine.Length > 0) Then

                        ' Examine first token on line
                        Dim arrstrarr() As String = SpacesTest.Split(trimmedLine, 2)

                        If (arrstrarr Is Nothing = False AndAlso
                       arrstrarr.Length > 0 AndAlso
                       arrstrarr(0).Length > 0) Then

                            ' Keywords are matched case-insensitively here, while APSTUDIO_INVOKED
                            ' and the resource types below are compared exactly as written.
                            Select Case arrstrarr(0).ToUpper()

                                Case "LANGUAGE"
                                    ' Expected syntax:
                                    ' LANGUAGE LANG_CATALAN,LANG_NEUTRAL
                                    If FoundLanguageBlock = True Then
                                        modGlobal.Log("DetectConditionalCompilation ignoring LANGUAGE statement in resource definition")
                                        Continue Do
                                    End If

                                    If arrstrarr.Length > 1 Then
                                        Dim RestOfLine As String = arrstrarr(1)

                                        ' Replace commas with spaces, then split
                                        RestOfLine = RestOfLine.Replace(",", " ")

                                        arrstrarr = SpacesTest.Split(RestOfLine)
                                        If (arrstrarr Is Nothing = False AndAlso
                                        arrstrarr.Length > 0) Then
                                            LcidAndCultureForLangSubLang(arrstrarr(0), arrstrarr(1),
                     LcidFromFile,
                     LanguageIETFTag)

                                            ' Track block
                                            LastBlockType = BlockType.Language
                                            mBlockList.Add(New BlockInfo(BlockType.Language,
                                                                    lineno,
                                                                    LanguageIETFTag,
                                                                    HashIfDepth,
                                                                    line))

                                            ' A LANGUAGE statement whose three-letter Windows name
                                            ' differs from the tag of the pending resource-dll
                                            ' section ends that section.
                                            If modBaseCode.Length > 0 Then
                                                If LanguageIETFTag.ThreeLetterWindowsLanguageName <> modBaseCode Then
                                                    ' We have now switched to a new set, with a new base code
                                                    modBaseCode = ""
                                                    ResourceDllLevel = -1
                                                End If
                                            End If

                                        End If
                                    End If

                                Case "#IF", "#IFDEF", "#IFNDEF"
                                    ' Looking for #IF APSTUDIO_INVOKED
                                    LastBlockType = BlockType.HashIf
                                    HashIfDepth = HashIfDepth + 1

                                    ' The depth of the APSTUDIO_INVOKED #IF is kept so the
                                    ' matching #ENDIF can clear InApstudioInvoked. For other #IF
                                    ' lines, a RegExResDll match records the language tag and the
                                    ' depth of that #IF.
                                    If arrstrarr.Length > 1 AndAlso arrstrarr(1) = "APSTUDIO_INVOKED" Then
                                        InApstudioInvoked = True
                                        ApstudioInvokedLevel = HashIfDepth
                                    Else
                                        Dim resmatch As Match = RegExResDll.Match(line)
                                        If resmatch.Success = True Then
                                            modBaseCode = resmatch.Groups("tag").Value
                                            ResourceDllLevel = HashIfDepth
                                        End If
                                    End If

                                    ' Keep track of depth
                                    mBlockList.Add(New BlockInfo(BlockType.HashIf,
                                                                    lineno,
                                                                    Nothing,
                                                                    HashIfDepth,
                                                                    line))

                                ' Walk back from the newest block to the #IF that opens this
                                ' depth, stopping early if a shallower block is reached. That #IF
                                ' gets the culture that was current here, unless some block in
                                ' between carries a different CultureInfo object, in which case it
                                ' gets Nothing. For example, #IF, LANGUAGE German, content, #ENDIF
                                ' gives the #IF the German culture.
                                Case "#ENDIF"
                                    ' Assign culture to all previous blocks of this depth, until hitting a change in depth
                                    Dim ThisCulture As CultureInfo = LanguageIETFTag
                                    For i As Integer = mBlockList.Count - 1 To 0 Step -1
                                        If mBlockList(i).Level < HashIfDepth Then
                                            ' We are exiting the current hash depth
                                            Exit For
                                        End If

                                        If mBlockList(i).Type = BlockType.HashIf AndAlso
                                            mBlockList(i).Level = HashIfDepth Then
                                            mBlockList(i).ci = ThisCulture


                                            ' Assign NULL to this, so  #endif for PRIMARY_LANG_AFX_RESOURCE_DLL
                                            ' does not mean much
                                            If mBlockList(i).LineText.Contains("AFX_RESOURCE_DLL") OrElse
                                                mBlockList(i).LineText.Contains("AFX_TARG_") Then
                                                ' After an AFX_RESOURCE_DLL or AFX_TARG_ section
                                                ' closes, the current language is cleared. Following
                                                ' blocks carry no culture until the next LANGUAGE
                                                ' statement.
                                                LanguageIETFTag = Nothing
                                            End If

                                            ' See if this is the culture ID we want to use for insertion
                                            If HashIfDepth = ResourceDllLevel _
                            AndAlso ThisCulture IsNot Nothing Then
                                                modBaseCode = ""
                                                ResourceDllLevel = -1

                                                ' This is the culture block where we may want to insert strings
                                                If InApstudioInvoked = False Then
                                                    ' The #ENDIF block is not added yet, so this index
                                                    ' points to the last block inside the resource-dll
                                                    ' section. Insertion points are recorded only
                                                    ' outside an APSTUDIO_INVOKED section. A later
                                                    ' section for the same culture name replaces the
                                                    ' earlier entry.
                                                    mInsertionPoint(ThisCulture.Name) = mBlockList.Count - 1
                                                End If
                                            End If

                                            If HashIfDepth = ApstudioInvokedLevel Then
                                                InApstudioInvoked = False
                                                ApstudioInvokedLevel = -1

                                            End If

                                            ' Was there a comment before the start of this block?
                                            If i > 0 AndAlso mBlockList(i - 1).Type = BlockType.CommentsOnly Then
                                                ' Keep track of comments that preceed #IF blocks, which will be removed if
                                                ' the block adds no lines
                                                mBlockList(i - 1).ci = ThisCulture
                                            End If

                                            Exit For
                                        End If

                                        ' Cultures are compared by reference, and blocks at deeper
                                        ' levels in between also count.
                                        If ThisCulture IsNot Nothing AndAlso
                        mBlockList(i).ci IsNot ThisCulture Then
                                            ' We have similar languages nested together (but not identical)
                                            ThisCulture = Nothing
                                        End If
                                    Next

                                    LastBlockType = BlockType.HashEndIf

                                    ' Keep track of depth
                                    mBlockList.Add(New BlockInfo(BlockType.HashEndIf,
                                                                    lineno,
                                                                    ThisCulture,
                                                                    HashIfDepth,
                                                                    line))

                                    ' The depth is decremented only after the #ENDIF block is
                                    ' recorded. This gives an #IF and its #ENDIF the same Level,
                                    ' which the backward walk relies on.
                                    HashIfDepth = HashIfDepth - 1

                                Case Else
                                    ' Is this a comment line?
                                    If (arrstrarr(0).StartsWith("//")) Then
                                        ' See if we already have comments here
                                        If (LastBlockType <> BlockType.HashEndIf OrElse lineno > mBlockList(mBlockList.Count - 1).Line + 1) _
                   AndAlso
                   LastBlockType <> BlockType.CommentsOnly Then


                                            LastBlockType = BlockType.CommentsOnly

                                            ' Track block
                                            mBlockList.Add(New BlockInfo(BlockType.CommentsOnly,
                                                                    lineno,
                                                                    LanguageIETFTag,
                                                                    HashIfDepth,
                                                                    line))
                                        End If

                                    Else
                                        ' We have a content line
                                        ' If we had comments previously, remove them from the collection
                                        If LastBlockType = BlockType.CommentsOnly Then
                                            LastBlockType = BlockType.Content

                                            ' Two possibilities:
                                            ' 1) ...CommentOnly, Content => remove the last element
                                            ' 2) ...CommentOnly, EndIf, Content => last element, change type from EndIf to Content
                                            If mBlockList.Count > 1 AndAlso mBlockList(mBlockList.Count - 2).Type = BlockType.Content Then
                                                mBlockList.RemoveAt(mBlockList.Count - 1)

                                            Else
                                                mBlockList(mBlockList.Count - 1).Type = BlockType.Content

                                            End If
                                        ElseIf LastBlockType <> BlockType.Content Then
                                            LastBlockType = BlockType.Content

                                            ' Track block
                                            mBlockList.Add(New BlockInfo(BlockType.Content,
                                                                    lineno,
                                                                    LanguageIETFTag,
                                                                    HashIfDepth,
                                                                    line))
                                        End If

                                        ' Track depth of begin...end blocks, so we don’t consider statements like
                                        ' IDR_MESSAGETABLE MESSAGETABLE
                                        ' BEGIN
                                        '     1 "STRING"
                                        ' END
                                        ' as defines
                                        Dim StartEndToken As String = arrstrarr(0).ToUpper()

                                        Select Case StartEndToken

                                            Case "BEGIN", "{"
                                                ' Increase level
                                                BeginLevel = BeginLevel + 1

                                            Case "END", "}"
                                                ' Decrement level
                                                If (BeginLevel > 0) Then
                                                    BeginLevel = BeginLevel - 1

                                                    If (BeginLevel = 0) Then
                                                        ' End of dialog, or something else, reset flags
                                                        FoundLanguageBlock = False
                                                    End If
                                                End If


                                            Case Else
                                                ' Check if this is a resource match
                                                If arrstrarr.Length > 1 Then
                                                    ' Example: "IDD_MAIN DIALOGEX 0, 0, 200, 100" yields
                                                    ' "DIALOGEX" as the first token of the rest.
                                                    arrstrarr = SpacesTest.Split(arrstrarr(1))

                                                    Select Case arrstrarr(0)
                                                        Case "DIALOG", "DIALOGEX",
                                                            "MENU", "MENUEX",
                                                            "ACCELERATORS",
                                                            "RCDATA",
                                                            "TOOLBAR"

                                                            ' Only top-level headers count, so a type keyword
                                                            ' inside a resource body is ignored.
                                                            If BeginLevel = 0 Then
                                                                ' Found definitive evidence of this as a resource
                                                                FoundLanguageBlock = True
                                                            End If

                                                    End Select

                                                End If

                                        End Select
                                    End If
                            End Select

                        End If
                    End If
                End If

            Loop Until (line Is Nothing)

        End If

        ' Close file
        If (FileStrm Is Nothing = False) Then
            FileStrm.Close()
            FileStrm.Dispose()
            FileStrm = Nothing

        End If

    End Sub

#End Region


#End Region ' Methods



End Class
