' Rewrites a Win32 resource script so that its string tables and localizable resources match the
' project's translations, either for one culture or for every project language.
' ExportRcStringsCommonAsync moves the script aside as a backup, or reads mFullPath when the
' script is absent. It then streams that source line by line into a fresh UTF-16 script at the
' original path. The parse depends on class state: mBlockList splits the source into language
' blocks by start line, mInsertionPoint maps a culture name to the block at whose end its missing
' resources are written, and mTemplateMap lists the resources to track. GetQuotedText,
' ExportStringTable, AddSomethingForLanguage and InsertStuffForLanguage supply translated text and
' generated sections, and missing languages are appended at the end as new LANGUAGE sections.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MultiLang.MLString
Imports EnvDTE
Imports System.Windows.Forms
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Class clsRcFile


#Region "Basic"

    ''' <summary>
    ''' A Nothing ci runs all-languages mode, where the target culture follows each language block
    ''' of the source and every project language is considered at the end. A non-Nothing ci keeps
    ''' only that culture's blocks and culture-less blocks. IDList and DisabledIDs are only passed
    ''' through to ExportStringTable and InsertStuffForLanguage.
    ''' </summary>
    Private Async Function ExportRcStringsCommonAsync( _
        ByVal RcFileName As String, _
            ByVal ci As Globalization.CultureInfo, _
            ByVal IDList As IEnumerable(Of Integer), _
            ByVal DisabledIDs As ICollection(Of Integer),
            ByVal RegenerateForLanguages As Boolean) As Task

        Dim store = mMLProject.TranslationStore
        Dim origIetf = mMLProject.OriginalIetfTag
        ' The original culture's LCID seeds Resource_Langtags and is handed to every
        ' AddSomethingForLanguage call as the reference language.
        Dim onlyForLcid = mMLProject.OriginalCultureInfo.LCID
        ' The onlyFor* values describe the culture whose lines are being written. In
        ' single-culture mode they stay fixed to ci. In all-languages mode they are reassigned
        ' whenever the block culture changes.
        Dim onlyForCulture = ""
        Dim onlyForNeutral = ""
        Dim onlyForLcidCulture = 0
        ' Becomes True once a string table has been exported for onlyForLcidCulture, so later
        ' STRINGTABLE sections of the same LCID are dropped without being regenerated.
        Dim onlyForLcidDefault = False

        ' The neutral fallback is the parent culture only when ci is specific, its parent is not
        ' invariant and the store knows that parent. For example, "de-CH" resolves to "de" if the
        ' store has "de"; a neutral culture such as "de" resolves to "".
        If ci Is Nothing = False Then
            onlyForCulture = ci.Name
            onlyForNeutral = ""
            onlyForLcidCulture = ci.LCID
            If ci.IsNeutralCulture Then
                onlyForNeutral = ""
            ElseIf ci.Parent Is Globalization.CultureInfo.InvariantCulture Then
                onlyForNeutral = ""
            Else
                onlyForNeutral = ci.Parent.Name
                ' The empty branch keeps the parent name; a parent unknown to the store is
                ' cleared.
                If Not store.GetLanguage(onlyForNeutral) Is Nothing Then

                Else
                    onlyForNeutral = ""
                End If
            End If
        End If

        ' Ready to start the translation
        '
        If Not Await modGlobal.CheckOutAndCheckReadOnlyAsync(RcFileName) Then

            ' Close the RC file if it is open in Visual Studio
            '
            modVisualStudioSdkUtil.CloseRc(RcFileName)

            ' Try to rename the RC file to a backup file
            '
            Dim RcBackupFileName As String = Nothing
            Dim RenameOK As Boolean = False

            ' An existing script is renamed and read back from its backup. Without one, mFullPath
            ' is read instead and the rename counts as successful, so the rest still runs.
            If File.Exists(RcFileName) Then
                ' Item1 reports whether the rename succeeded and Item2 carries the backup path
                ' that becomes the input.
                Dim renameResult = Await modGlobal.RenameFileToBackupAsync(RcFileName)
                RenameOK = renameResult.Item1
                RcBackupFileName = renameResult.Item2
            Else
                RcBackupFileName = mFullPath
                RenameOK = True
            End If

            ' When the rename fails, nothing is read or written and the method just returns.
            If RenameOK Then

                ' Detect if RC file uses conditional language compilation
                '
                DetectConditionalCompilation(RcBackupFileName)

                ' Read all the templates from the RC file
                '
                If ci Is Nothing Then
                    ' Templates are reloaded only in all-languages mode; single-culture mode uses
                    ' whatever mTemplateMap already holds.
                    GetTemplatesFromRcFile(RcBackupFileName)
                End If

                ' Translate the RC file
                '
                Dim FsInp As StreamReader = Nothing
                Dim FsOut As StreamWriter = Nothing

                Try
                    ' The input is decoded with the system ANSI code page unless a byte order mark
                    ' says otherwise.
                    FsInp = New StreamReader(RcBackupFileName, Encoding.Default, True)

                Catch ex As Exception
                    Log("Failed to open input file {0}", RcBackupFileName)
                    FsInp = Nothing
                End Try

                ' Only the input failure is reported here; the output is opened only when the
                ' input succeeded.
                If FsInp Is Nothing Then
                    Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1417, "Failed to open (backup) file{0}{2}{0}in order to update the resource file{0}{1}"), vbCrLf, RcFileName, RcBackupFileName),
                                                                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else

                Try
                    ' The original path is overwritten (append False) as UTF-16 with a byte order
                    ' mark, so the result is Unicode whatever the input encoding was.
                    FsOut = New StreamWriter(RcFileName, False, Encoding.Unicode)

                Catch ex As Exception
                    Log("Failed to open output file {0}", RcFileName)
                    FsOut = Nothing
                End Try

                If FsOut Is Nothing Then
                    Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"), vbCrLf, RcFileName),
                                                                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                End If

                ' The Finally block releases whichever streams did open, including the input when
                ' only the output failed.
                Try
                If Not FsInp Is Nothing AndAlso Not FsOut Is Nothing Then
                    ' Parse the RC file
                    '
                    Dim lPreserveFlag As Boolean = False
                    ' Set when the outer END of a dropped STRINGTABLE or preserved block is
                    ' consumed; it makes the following token-less lines be dropped until a line
                    ' with a token arrives.
                    Dim lInsertFlag As Boolean = False
                    ' True while inside a STRINGTABLE, whose original text is always dropped.
                    Dim lLanguageFlag As Boolean = False

                    Dim lineIdx As Integer = 0
                    Dim lineIn As String

                    ' BEGIN/END nesting depth; resource headers count as top-level only at depth
                    ' 0.
                    Dim nBegins As Integer = 0

                    Dim MatchCollection As MatchCollection

                    Dim CaptionKey As String = Nothing
                    Dim MenuKey As String = Nothing
                    Dim ResourceKey As String
                    Dim FullResourceKey As String = ""
                    ' Holds one sibling number per open POPUP, innermost on top, while PopupItemId
                    ' counts siblings at the current level.
                    Dim PopupItemIdStack As New Stack(Of Integer)
                    Dim PopupItemId As Integer
                    Dim MenuText As String = Nothing

                    ' LCIDs whose string table has already been written to the output.
                    Dim Resource_LCIDs As List(Of Integer)
                    Dim Resource_Langtags As List(Of Integer)
                    ' Maps each template key ("TYPE:NAME") to the LCIDs in which that resource was
                    ' found, so AddSomethingForLanguage can tell what is still missing.
                    Dim Resource_Count As SortedDictionary(Of String, List(Of Integer))

                    Resource_LCIDs = New List(Of Integer)
                    Resource_Langtags = New List(Of Integer)
                    Resource_Count = New SortedDictionary(Of String, List(Of Integer))

                    ' Index into mBlockList of the block being copied. Block 0 is current from the
                    ' first line, and each later block becomes current once lineIdx reaches its
                    ' Line.
                    Dim prevLoc As Integer = 0
                    Dim tmp As Integer = 0

                    Dim prevCi As Globalization.CultureInfo = Nothing
                    Dim cultureHasChanged = False

                    ' Every primary template starts with an empty LCID list; only these keys are
                    ' counted below.
                    For Each k In mTemplateMap.PrimaryTemplates.Keys
                        Log("Checking resource {0}", k)
                        Resource_Count.Add(k, New List(Of Integer))
                    Next

                    ' Add resource strings for the original culture 
                    '
                    ' On the Original / Neutral Language
                    ' 
                    Resource_Langtags.Add(onlyForLcid)

                    ' The loop runs one extra pass with lineIn Nothing at end of file, so a block
                    ' boundary on that pass can still trigger an insertion.
                    Do
                        lineIn = FsInp.ReadLine()
                        lineIdx = lineIdx + 1

                        tmp = prevLoc + 1
                        If tmp < mBlockList.Count Then
                            If (lineIdx >= mBlockList(tmp).Line) Then

                                ' A new block of code for another language started, so we
                                ' must add any missing resource strings
                                '
                                If onlyForCulture.HasContent AndAlso
                                        mInsertionPoint.ContainsKey(onlyForCulture) AndAlso
                                        prevLoc = mInsertionPoint(onlyForCulture) Then
                                    ' The current culture's missing resources are written before
                                    ' the first line of the next block, because lineIn has been
                                    ' read but not yet written.
                                    Log("Resource insertion point for {0}", onlyForCulture)
                                    If AddSomethingForLanguage(onlyForLcidCulture, onlyForLcid, _
                                            Resource_LCIDs, _
                                            Resource_Langtags, _
                                            Resource_Count) Then

                                        ' At this point prevCi is still the culture of the block
                                        ' that is ending.
                                        InsertStuffForLanguage(prevCi, origIetf, IDList, DisabledIDs, FsOut, _
                                                Resource_LCIDs, _
                                                Resource_Langtags, _
                                                Resource_Count)

                                    End If
                                    Log(New String("-"c, 100))
                                End If

                                prevLoc = tmp

                                ' Cultures are compared by reference, so the state is recomputed
                                ' only when the next block carries a different CultureInfo
                                ' instance.
                                If prevCi Is mBlockList(prevLoc).ci = False Then
                                    prevCi = mBlockList(prevLoc).ci

                                    ' In single-culture mode, blocks of any other named culture
                                    ' are skipped, while culture-less blocks and blocks of ci
                                    ' itself are copied.
                                    If Not ci Is Nothing Then
                                        If prevCi Is Nothing Then
                                            cultureHasChanged = False
                                        ElseIf prevCi.Name = onlyForCulture Then
                                            cultureHasChanged = False
                                        Else
                                            cultureHasChanged = True
                                        End If

                                    Else
                                        ' In all-languages mode, the target culture follows the
                                        ' block, and a culture-less block marks its string table
                                        ' as already handled so no table is exported there.
                                        If prevCi Is Nothing Then
                                            onlyForCulture = ""
                                            onlyForLcidCulture = 0
                                            onlyForLcidDefault = True
                                            onlyForNeutral = ""
                                        Else
                                            onlyForCulture = prevCi.Name
                                            onlyForLcidCulture = prevCi.LCID
                                            ' A culture that already got its string table in an
                                            ' earlier block will not get a second one.
                                            onlyForLcidDefault = Resource_LCIDs.Contains(onlyForLcidCulture)
                                            If prevCi.IsNeutralCulture Then
                                                onlyForNeutral = ""
                                            ElseIf prevCi.Parent Is Globalization.CultureInfo.InvariantCulture Then
                                                onlyForNeutral = ""
                                            Else
                                                onlyForNeutral = prevCi.Parent.Name
                                                If Not store.GetLanguage(onlyForNeutral) Is Nothing Then

                                                Else
                                                    onlyForNeutral = ""
                                                End If
                                            End If
                                        End If

                                        ' Blocks whose LCID is not among the project languages are
                                        ' dropped entirely.
                                        If prevCi Is Nothing Then
                                            cultureHasChanged = False
                                        ElseIf mMLProject.Languages.ExistsByLCID(onlyForLcidCulture) Then
                                            cultureHasChanged = False
                                        Else
                                            cultureHasChanged = True
                                        End If
                                    End If
                                End If

                                ' This override is applied at every boundary. Content blocks of
                                ' any non-original culture are then skipped so that the loop after
                                ' parsing rebuilds them.
                                If ci Is Nothing AndAlso RegenerateForLanguages Then
                                    ' Regenerate all resource files for each language
                                    cultureHasChanged = onlyForCulture.HasContent AndAlso
                                        onlyForCulture <> mMLProject.OriginalIetfTag AndAlso
                                        mBlockList(prevLoc).Type = BlockType.Content
                                End If

                            End If
                        End If

                        ' Skipped lines are neither tokenized nor written, so they also leave the
                        ' flags and counters untouched.
                        If lineIn Is Nothing OrElse cultureHasChanged Then
                            ' Don't write anything, this will be added
                            '
                        Else

                            Dim Include As Boolean = True

                            ' The first token picks the statement; for resources the second token
                            ' is the type and the first is the name.
                            MatchCollection = RegExTokens.Matches(lineIn)
                            If MatchCollection.Count = 0 Then
                                ' A line without tokens is dropped only directly after a closed
                                ' STRINGTABLE or preserved block.
                                If lInsertFlag = True Then
                                    ' Delete the line after a MENUITEM or CAPTION line
                                    Include = False
                                End If

                            Else
                                lInsertFlag = False

                                Select Case MatchCollection(0).Value

                                    Case "STRINGTABLE"
                                        ' STRINGTABLE
                                        '
                                        lLanguageFlag = True
                                        ' The STRINGTABLE header is always dropped; its body goes
                                        ' too, through lLanguageFlag.
                                        Include = False

                                        ' Export the strings, once per language
                                        '
                                        If onlyForLcidCulture <> 0 AndAlso onlyForLcidDefault = False Then
                                            ' Only the first STRINGTABLE met for a culture is
                                            ' replaced by a regenerated table; the LCID is then
                                            ' recorded so ExportStringTable does not run again for
                                            ' it.
                                            ExportStringTable(IDList, DisabledIDs, FsOut, onlyForCulture, onlyForNeutral, origIetf)

                                            Resource_LCIDs.Add(onlyForLcidCulture)
                                            onlyForLcidDefault = True
                                        End If

                                    Case "BEGIN", "{"

                                        ' BEGIN
                                        '
                                        nBegins = nBegins + 1
                                        ' The opening brace of a dropped block is removed along
                                        ' with its contents.
                                        If lPreserveFlag = True OrElse lLanguageFlag = True Then
                                            Include = False
                                        End If

                                    Case "END", "}"

                                        ' END
                                        '
                                        If nBegins > 0 Then
                                            nBegins = nBegins - 1

                                            ' Only the brace that returns the depth to 0 ends a
                                            ' dropped block and arms lInsertFlag.
                                            If nBegins = 0 AndAlso _
                                               (lPreserveFlag OrElse lLanguageFlag) Then
                                                Include = False
                                                lPreserveFlag = False
                                                lLanguageFlag = False
                                                lInsertFlag = True
                                            End If

                                            ' Popping restores PopupItemId to the closed popup's
                                            ' sibling number, so the next sibling POPUP gets the
                                            ' following number.
                                            If PopupItemIdStack.Count > 0 Then
                                                PopupItemId = PopupItemIdStack.Pop
                                            End If
                                        End If

                                    Case "CAPTION"

                                        ' The dialog caption is looked up under the current dialog
                                        ' name from CaptionKey. On success the whole line is
                                        ' rebuilt from MenuText, dropping anything after the
                                        ' caption.
                                        If GetQuotedText(CaptionKey, "CAPTION", onlyForCulture, onlyForNeutral, origIetf, MenuText) Then

                                            lineIn = "CAPTION " & MenuText
                                        End If

                                    Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", _
                                         "CONTROL", "CTEXT", "DEFPUSHBUTTON", "GROUPBOX", "LTEXT", "PUSHBOX", _
                                         "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3"

                                        ' The control's text is replaced only when
                                        ' HandleDialogControl accepts the line.
                                        If HandleDialogControl(MatchCollection, lineIdx, lineIn, FsInp) Then

                                            ' The third token (the control ID) is the lookup key.
                                            ' Replace swaps every occurrence of the second token's
                                            ' text in the line.
                                            If GetQuotedText(CaptionKey, MatchCollection(2).Value, onlyForCulture, onlyForNeutral, origIetf, MenuText) Then

                                                lineIn = lineIn.Replace(MatchCollection(1).Value, MenuText)
                                            End If
                                        End If

                                    Case "COMBOBOX", "EDITTEXT", "ICON", "LISTBOX", "SCROLLBAR"
                                        ' Nothing to translate, always include the line

                                    Case "MENUITEM"

                                        If MatchCollection.Count < 3 Then
                                        Else
                                            ' MENUITEM lines with fewer than three tokens are
                                            ' written as read. Otherwise the key is the item ID
                                            ' prefixed with the popup path, outermost first.
                                            ResourceKey = MatchCollection(2).Value

                                            ' The stack enumerates from the top, and each step
                                            ' prepends. With popups 1 then 2 open, "ID_X" becomes
                                            ' "2.ID_X" and then "1.2.ID_X".
                                            For Each stackItem As Integer In PopupItemIdStack
                                                ResourceKey = stackItem.ToString & "." & ResourceKey
                                            Next

                                            If GetQuotedText(MenuKey, ResourceKey, onlyForCulture, onlyForNeutral, origIetf, MenuText) Then

                                                lineIn = lineIn.Replace(MatchCollection(1).Value, MenuText)
                                            End If
                                        End If

                                    Case "POPUP"

                                        If MatchCollection.Count < 2 Then
                                        Else
                                            ' The popup takes the next sibling number at its
                                            ' level, and the counter restarts at 0 for its
                                            ' children.
                                            PopupItemId += 1
                                            PopupItemIdStack.Push(PopupItemId)
                                            PopupItemId = 0

                                            ResourceKey = ""

                                            ' The path is built top-first by prepending. For stack
                                            ' 1 (bottom) and 2 (top), it goes ".2", then ".1.2",
                                            ' giving "Popup.1.2": the second popup inside the
                                            ' first top-level one.
                                            For Each i In PopupItemIdStack
                                                ResourceKey = "." & i.ToString & ResourceKey
                                            Next

                                            ResourceKey = "Popup" & ResourceKey

                                            If GetQuotedText(MenuKey, ResourceKey, onlyForCulture, onlyForNeutral, origIetf, MenuText) Then

                                                lineIn = lineIn.Replace(MatchCollection(1).Value, MenuText)
                                            End If
                                        End If

                                    ' Inside a dropped block every line is removed. A "from
                                    ' TEXTINCLUDE 3" line stays in the output, and the current
                                    ' block's LCID is added to Resource_Langtags. Any other line
                                    ' with two or more tokens is checked as a possible resource
                                    ' header.
                                    Case Else
                                        ' Always include the line

                                        If lPreserveFlag = True OrElse
                                           lLanguageFlag = True Then
                                            Include = False

                                        ElseIf lineIn.Contains("from TEXTINCLUDE 3") Then
                                            ' Don't add the line

                                            Resource_Langtags.Add(onlyForLcidCulture)

                                        ElseIf MatchCollection.Count >= 2 Then
                                            ' Detect resource string lines
                                            '
                                            Select Case MatchCollection(1).Value

                                                ' Resource headers are kept for the original
                                                ' language. For other languages the type decides,
                                                ' through LocalizedCopyOf, whether a translated copy
                                                ' is kept.
                                                Case "DIALOG", "DIALOGEX", _
                                                    "MENU", "MENUEX", _
                                                    "ACCELERATORS", "RCDATA", "TOOLBAR", "BITMAP", "CURSOR", "FONT", "HTML", "ICON", "MESSAGETABLE", _
                                                    "RT_MANIFEST", "RT_RIBBON_XML", "28", "CODE", "TYPELIB", "FILE", "PNG"
                                                    ' Extract the language and decide if this line should be included
                                                    '
                                                    If onlyForCulture = origIetf Then
                                                        ' Always include the 'original' language
                                                        '
                                                        Include = True

                                                    Else
                                                        Include = LocalizedCopyOf(MatchCollection(1).Value)
                                                    End If

                                                    ' Only top-level headers that are written count as
                                                    ' found. For example, "IDD_ABOUT DIALOGEX ..." is
                                                    ' recorded under "DIALOGEX:IDD_ABOUT" for the
                                                    ' current LCID.
                                                    If Include AndAlso nBegins = 0 Then
                                                        ' Remember that we found this resource
                                                        '
                                                        FullResourceKey = String.Format("{0}:{1}", MatchCollection(1).Value, MatchCollection(0).Value)
                                                        ' A header before any language block is logged but
                                                        ' not counted for any language.
                                                        If prevCi Is Nothing Then
                                                            Log("Resource {0} detected outside language blocks", FullResourceKey)

                                                        ElseIf Resource_Count.ContainsKey(FullResourceKey) Then

                                                            ' Duplicate headers in one language are recorded
                                                            ' only once.
                                                            If Not Resource_Count(FullResourceKey).Contains(onlyForLcidCulture) Then
                                                                Log("Resource {0,40} Language {1,8} : Detected", FullResourceKey, onlyForCulture)
                                                                Resource_Count(FullResourceKey).Add(onlyForLcidCulture)
                                                            Else
                                                                Log("Resource {0,40} Language {1,8} : Already detected", FullResourceKey, onlyForCulture)
                                                            End If

                                                        Else
                                                            Log("Resource {0,40} not defined in ResourceLanguages table", FullResourceKey)
                                                        End If
                                                    End If
                                            End Select

                                            Select Case MatchCollection(1).Value

                                                ' The dialog name becomes the key for the following
                                                ' CAPTION and control lines.
                                                Case "DIALOG", "DIALOGEX"
                                                    If nBegins = 0 Then
                                                        CaptionKey = MatchCollection(0).Value
                                                    End If

                                                Case "MENU", "MENUEX"

                                                    If nBegins = 0 Then
                                                        ' A new menu restarts popup numbering, so popup keys
                                                        ' are relative to this menu.
                                                        MenuKey = MatchCollection(0).Value
                                                        PopupItemId = 0
                                                        PopupItemIdStack.Clear()
                                                    End If

                                                Case "ACCELERATORS", "RCDATA", "TOOLBAR"

                                                    If nBegins = 0 Then
                                                        ' An ACCELERATORS, RCDATA or TOOLBAR block that is
                                                        ' not kept has its header dropped above, and its
                                                        ' body is dropped through lPreserveFlag.
                                                        lPreserveFlag = Not Include
                                                    End If

                                            End Select
                                        End If

                                End Select
                            End If

                            ' Lines reach the output in source order; translated text replaces
                            ' only the parts picked out above.
                            If Include Then
                                FsOut.WriteLine(lineIn)
                            End If
                        End If

                    Loop While Not lineIn Is Nothing

                    Dim AdditionalLanguageList As IEnumerable
                    ' All-languages mode checks every project language; single-culture mode checks
                    ' only ci's language.
                    If ci Is Nothing Then
                        AdditionalLanguageList = mMLProject.TranslationStore.ProjectLanguages
                    Else
                        AdditionalLanguageList = New List(Of MultiLangProjectDatabase.ILanguage) From {store.GetLanguage(onlyForCulture)}
                    End If

                    ' Now add resource strings for the rest of the new languages
                    '
                    For Each lang As MultiLangProjectDatabase.ILanguage In AdditionalLanguageList
                        ' Only the LCID is updated here; the other onlyFor* values keep their
                        ' values from the loop.
                        onlyForLcidCulture = lang.LCID

                        ' A new section is written only when AddSomethingForLanguage reports that
                        ' something is still missing for this LCID, given what the parse recorded.
                        If AddSomethingForLanguage(onlyForLcidCulture, onlyForLcid, _
                                Resource_LCIDs, _
                                Resource_Langtags, _
                                Resource_Count) Then

                            Dim idLangStart As String = Nothing
                            Dim idLangEnd As String = Nothing
                            Dim cultureInfo As New Globalization.CultureInfo(onlyForLcidCulture)

                            ' Gives the LANGUAGE primary and sub-language defines for the LCID; an
                            ' empty start value means no mapping exists.
                            modWinLang.LangSubLangForLcid(onlyForLcidCulture, idLangStart, idLangEnd)

                            ' A language without defines is reported and skipped, and the
                            ' remaining languages are still processed.
                            If String.IsNullOrEmpty(idLangStart) Then
                                Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1415, "Don't know the LANGUAGE_XXX define for {0}"), cultureInfo.DisplayName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Else
                                FsOut.WriteLine()
                                FsOut.WriteLine("/////////////////////////////////////////////////////////////////////////////")
                                FsOut.WriteLine("// {0} resources (Added by Multi-Language for Visual Studio)", cultureInfo.DisplayName)
                                FsOut.WriteLine()
                                ' The generated section follows the usual resource-script layout:
                                ' an AFX_TARG_ guard on the three-letter Windows language name,
                                ' then the LANGUAGE statement for Win32 builds.
                                FsOut.WriteLine("#if !defined(AFX_RESOURCE_DLL) || defined(AFX_TARG_{0})", cultureInfo.ThreeLetterWindowsLanguageName)
                                FsOut.WriteLine("#ifdef _WIN32")
                                FsOut.WriteLine("LANGUAGE " & idLangStart & ", " & idLangEnd)
                                FsOut.WriteLine("#endif //_WIN32")
                                FsOut.WriteLine()

                                ' InsertStuffForLanguage fills the new section for this culture,
                                ' using the same bookkeeping collections as the in-place
                                ' insertions.
                                InsertStuffForLanguage(cultureInfo, origIetf, IDList, DisabledIDs, FsOut, _
                                            Resource_LCIDs, _
                                            Resource_Langtags, _
                                            Resource_Count)

                                ' This closes the AFX guard opened above; the _WIN32 block is
                                ' already closed.
                                FsOut.WriteLine("#endif // {0} resources", cultureInfo.DisplayName)
                                FsOut.WriteLine("/////////////////////////////////////////////////////////////////////////////")
                                Log(New String("-"c, 100))
                            End If
                        End If
                    Next
                End If

                Finally
                ' Close the files
                '
                If Not FsOut Is Nothing Then
                    ' The writer is closed first so the new script is flushed to disk before the
                    ' backup input is released.
                    FsOut.Close()
                    FsOut.Dispose()
                    FsOut = Nothing
                End If
                If Not FsInp Is Nothing Then
                    FsInp.Close()
                    FsInp.Dispose()
                    FsInp = Nothing
                End If
                End Try

            End If
        End If

    End Function

#End Region

End Class
