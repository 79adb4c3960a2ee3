' Reads Windows resource script (.rc) content for a translation project. One routine scans a whole
' .rc file for LANGUAGE statements and registers each new language, making the first one the
' original language of an empty project. The other walks one resource template line by line and
' builds language grid nodes for dialog captions, dialog control texts, menus, popups and menu
' items. That walk is a single pass driven by each line's first token, using a BEGIN/END depth
' counter, a dialog flag, a menu flag and two stacks kept in step for popup numbering and parent
' grid rows. It also records in class fields the highest resource and control ID values found
' among the header symbols.
Option Compare Binary
Option Explicit On
Option Strict On
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports MultiLangCommon

Partial Public Class clsRcFile

    ''' <summary>
    ''' Reads the whole file into memory and handles every LANGUAGE statement in it. If the file
    ''' cannot be opened, this is only logged. LanguageAdded is set True only when a language is
    ''' actually added and is never reset to False here.
    ''' </summary>
    Private Async Function GetLanguagesFromRcCoreAsync(FullPathToRcFile As String, LanguageAdded As Ref(Of Boolean)) As Task
        Dim wLCID As Integer
        Dim wCulture As CultureInfo

        ' Each part may be a LANG_/SUBLANG_ symbol, a decimal number or a 0x hex number. For
        ' "0x0409" the decimal branch first takes only "0", the comma test then fails at "x", and
        ' the engine backtracks into the hex branch. A whitespace character must follow the
        ' sublanguage token.
        Dim wLangSubLangRE As New Regex("LANGUAGE\s+(?<lang>(LANG_[^\s,]+)|([0-9]+)|(0x[0-9a-fA-F]+))\s*,\s*(?<sublang>(SUBLANG_[^\s]+)|([0-9]+)|(0x[0-9a-fA-F]+))\s") ' RegEx expression to search for language statements
        Dim wMatchCollection As MatchCollection
        Dim wStreamReader As StreamReader

        Log("Fetching languages from {0}", FullPathToRcFile)
        Try
            ' The third argument makes a byte order mark override Encoding.Default. An open
            ' failure leaves the reader Nothing so the scan below is skipped.
            wStreamReader = New IO.StreamReader(FullPathToRcFile, System.Text.Encoding.Default, True)
        Catch ex As Exception
            Log("Failed to open file {0}", FullPathToRcFile)
            wStreamReader = Nothing
        End Try

        If wStreamReader IsNot Nothing Then
            Try
            Dim wFileContent = wStreamReader.ReadToEnd
            wMatchCollection = wLangSubLangRE.Matches(wFileContent) 'With this command it is searched for all language blocks in the created string. (All matches are returned.)
            For Each wMatch As Match In wMatchCollection
                Dim wLangGroup As Group
                Dim wSubLangGroup As Group
                Dim wLangStr As String
                Dim wSubLangStr As String

                wLangGroup = wMatch.Groups("lang")
                wSubLangGroup = wMatch.Groups("sublang")
                wLangStr = wLangGroup.Value
                wSubLangStr = wSubLangGroup.Value
                ' Clearing the culture keeps one from an earlier match from carrying into this
                ' one. An LCID of 0 counts as unresolved and the match is skipped.
                wCulture = Nothing
                LcidAndCultureForLangSubLang(wLangStr, wSubLangStr, wLCID, wCulture)
                If wLCID <> 0 Then
                    Dim wTmpMyCulture As New MyCultureInfo(wCulture)
                    ' Resource scripts usually repeat LANGUAGE per block, so this check adds each
                    ' LCID once.
                    If Not mMLProject.Languages.ExistsByLCID(wLCID) Then
                        Await mMLProject.Languages.AddToPdbAsync(wTmpMyCulture, mMLProject.TranslationStore)
                        LanguageAdded.Value = True
                        ' A count of 1 right after an add means the project had no languages
                        ' before, so the first new language in file order becomes the original
                        ' language, stored by its IETF tag.
                        If mMLProject.Languages.Count = 1 Then
                            Await mMLProject.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", wCulture.Name)
                        End If
                    End If
                End If
            Next wMatch
            Finally
            ' Runs in Finally so the file is released even when adding a language throws.
            wStreamReader.Close()
            wStreamReader.Dispose()
            wStreamReader = Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Only top-level DIALOG/DIALOGEX and MENU/MENUEX blocks produce component nodes under the
    ''' controls root; their contents are added beneath them through NodeFromRcFileAsync, whose
    ''' third argument is the column (ID symbol, "CAPTION", numbered item or popup path) and fourth
    ''' the element kind.
    ''' </summary>
    Private Async Function ScanRcTemplateAsync(ComponentName As String, rt As ResourceTemplate) As Task
        Dim wTemplateLines() As String

        wTemplateLines = Regex.Split(rt.Template, vbCrLf)
        'Analyze resource file template ================================================
        Dim wLine As String
        Dim wPrevLine As String = Nothing
        Dim wMatchControlTextId As String = Nothing
        Dim wLeadingTableColumn As String = Nothing
        Dim wAddRowsToLanguageTable As Boolean = False
        Dim wDialogStarted As Boolean = False
        Dim wResourceTemplateName As String = Nothing
        ' Depth of BEGIN/{ nesting across all blocks, not just popups; 0 means top level.
        Dim wCurrentPopup As Integer = 0
        ' One entry per open popup, holding its 1-based position among its siblings.
        ' wHighestTemplatePopup counts popups already seen at the current level, and
        ' wPopupStackGrids saves the parent row to restore at each popup's END.
        Dim wPopupStack As New Stack(Of Integer)
        Dim wHighestTemplatePopup As Integer = 0
        Dim wParentItem As String = Nothing
        Dim wPopupStackGrids As New Stack(Of clsLanguageGridRow)
        Dim wCurrentParentGridRow As clsLanguageGridRow = Nothing

        'If we are dealing with custom marked up languages that don't actually need a translation
        'wCustLang is set to true.
        Dim wCustLang As Boolean = False

        ' Marks a template whose culture differs from the project's original; every node created
        ' below receives this flag.
        If rt.ci IsNot Nothing AndAlso rt.ci.Name <> mMLProject.OriginalIetfTag Then
            wCustLang = True
        End If

        For Each wLine In wTemplateLines
            Dim wTokenMatchCollection As MatchCollection
            Dim wControlTextId As String
            Dim wResourceId As String
            Dim wControlPropertyName As String

            ' wPrevLine is only ever given a value through the HandleDialogControl call, and its
            ' text is tokenized together with this line.
            If wPrevLine IsNot Nothing Then
                wLine = wPrevLine & vbCrLf & wLine
                wPrevLine = Nothing
            End If

            wTokenMatchCollection = RegExTokens.Matches(wLine)

            If wTokenMatchCollection.Count >= 1 Then
                'retrieve the next token in the resource string, ignoring comment stuff.
                Dim wTokenStr As String = wTokenMatchCollection(0).Value

                ' With Option Compare Binary these string cases are case-sensitive, so only
                ' upper-case keywords match.
                Select Case wTokenStr
                    Case "BEGIN", "{"
                        wCurrentPopup += 1
                    Case "END", "}"
                        ' Ignoring an unmatched END keeps the depth from going negative.
                        If wCurrentPopup > 0 Then
                            'When in dialog processing and END statement is encountered,
                            'decrement the popup counter.  If we are no longer in the dialog,
                            'reset the flag preventing POPUP processing.
                            wCurrentPopup -= 1

                            ' Resetting the flags here, before the pop below, means the END that
                            ' closes the menu itself does not pop the stacks, which are empty at
                            ' that point.
                            If wCurrentPopup = 0 Then
                                wDialogStarted = False
                                wAddRowsToLanguageTable = False
                            End If

                            'The EndDialog statement will be encountered if we are in the
                            'progress of building menus embedded in the dialog.  As a result
                            'we will (somewhat) recreate the state of menu definitions
                            'before encountering the Dialog statement to add the
                            'rows to our table.
                            If wAddRowsToLanguageTable Then
                                ' Restores the sibling count and the parent row that were current
                                ' before this popup opened, so the next sibling popup gets the
                                ' next number.
                                wHighestTemplatePopup = wPopupStack.Pop
                                wCurrentParentGridRow = wPopupStackGrids.Pop
                            End If
                        End If 'If wCurrentPopup > 0
                    Case "CAPTION" 'CAPTION
                        'If dialog started then get Dialog captions and build the language table
                        If wDialogStarted AndAlso wTokenMatchCollection.Count >= 2 Then
                            wMatchControlTextId = wTokenMatchCollection(1).Value
                            ' Drops the first and last characters, the quotes, then undoes .rc
                            ' escapes.
                            wMatchControlTextId = wMatchControlTextId.Substring(1, wMatchControlTextId.Length - 2)
                            wMatchControlTextId = EscapeUtil.UnEscape(wMatchControlTextId, enumProgrammingLanguage.clRCFile, False)
                            Await NodeFromRcFileAsync(ComponentName, wResourceTemplateName, "CAPTION", "CAPTION", wMatchControlTextId, wCurrentParentGridRow, wCustLang, "A")
                        End If

                    Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", _
                         "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON", _
                         "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", _
                         "RADIOBUTTON", "RTEXT", "STATE3"
                        ' Tokens 1 and 2 are read as the quoted text and the control ID symbol
                        ' only when HandleDialogControl returns True. The keyword itself, such as
                        ' LTEXT, is passed as the element kind.
                        If wDialogStarted AndAlso HandleDialogControl(wTokenMatchCollection, wLine, wPrevLine) Then

                            wControlTextId = wTokenMatchCollection(0).Value
                            wLeadingTableColumn = wTokenMatchCollection(2).Value
                            wControlPropertyName = wTokenMatchCollection(1).Value
                            wControlPropertyName = wControlPropertyName.Substring(1, wControlPropertyName.Length - 2)
                            wControlPropertyName = EscapeUtil.UnEscape(wControlPropertyName, enumProgrammingLanguage.clRCFile, False)
                            'Generate the language table as soon as we have scanned
                            ' the dialog (wAddRowsToLanguageTable is set to true)
                            '=========================================
                            Await NodeFromRcFileAsync(ComponentName, wResourceTemplateName, wLeadingTableColumn, wControlTextId, wControlPropertyName, wCurrentParentGridRow, wCustLang, "B")

                            If mResourceHSymbols.ContainsKey(wLeadingTableColumn) Then
                                Dim wTmpID As Integer = mResourceHSymbols(wLeadingTableColumn)
                                ' A strict comparison keeps the first symbol seen on ties. Symbols
                                ' missing from mResourceHSymbols are not counted.
                                If wTmpID > mHighestControlIDValue Then
                                    mHighestControlIDValue = wTmpID
                                    mHighestControlIDName = wLeadingTableColumn
                                End If
                            End If
                        End If

                    Case "COMBOBOX", "EDITTEXT", "ICON", "LISTBOX", "SCROLLBAR"
                        'Controls without a text to translate are skipped

                    Case "MENUITEM"
                        ' Menu mode is set only by a top-level MENU, so menu items inside dialogs
                        ' are not added.
                        If wAddRowsToLanguageTable AndAlso wTokenMatchCollection.Count >= 3 Then
                            Dim wControlTextColumn As String
                            Dim wItemName As String
                            wControlTextColumn = wTokenMatchCollection(2).Value
                            wItemName = wTokenMatchCollection(1).Value
                            wItemName = wItemName.Substring(1, wItemName.Length - 2)
                            wItemName = EscapeUtil.UnEscape(wItemName, enumProgrammingLanguage.clRCFile, False)
                            ' A Stack enumerates from the top and each number is prepended, so the
                            ' path reads outermost first: stack 2 (top) over 1 with ID_OPEN gives
                            ' "1.2.ID_OPEN".
                            For Each wCurrPopup In wPopupStack
                                wControlTextColumn = wCurrPopup.ToString & "." & wControlTextColumn
                            Next
                            Await NodeFromRcFileAsync(ComponentName, wParentItem, wControlTextColumn, "MENUITEM", wItemName, wCurrentParentGridRow, wCustLang, "B")
                        End If

                    Case "POPUP" 'POPUP
                        If wAddRowsToLanguageTable AndAlso wTokenMatchCollection.Count >= 2 Then
                            Dim wTmpStr As String
                            Dim wTreeLevel As Integer

                            'Add to the popup stack
                            wHighestTemplatePopup += 1
                            ' The push records this popup's position; the counter is then zeroed
                            ' so its own children number from 1.
                            wPopupStack.Push(wHighestTemplatePopup)

                            'Add to the parent stack
                            wPopupStackGrids.Push(wCurrentParentGridRow)

                            wHighestTemplatePopup = 0
                            wTmpStr = ""
                            ' Built the same way as menu item columns: the second popup inside the
                            ' first top-level popup yields "Popup.1.2".
                            For Each wTreeLevel In wPopupStack
                                wTmpStr = "." & wTreeLevel.ToString & wTmpStr
                            Next
                            wTmpStr = "Popup" & wTmpStr
                            wControlTextId = wTokenMatchCollection(1).Value
                            wControlTextId = wControlTextId.Substring(1, wControlTextId.Length - 2)
                            wControlTextId = EscapeUtil.UnEscape(wControlTextId, enumProgrammingLanguage.clRCFile, False)
                            ' The returned row becomes the parent of the entries until the
                            ' matching END pops the saved parent back.
                            wCurrentParentGridRow = Await NodeFromRcFileAsync(ComponentName, wParentItem, wTmpStr, "POPUP", wControlTextId, wCurrentParentGridRow, wCustLang, "B")
                        End If

                    Case Else
                        If wTokenMatchCollection.Count >= 2 Then
                            wResourceId = wTokenMatchCollection(1).Value
                            Select Case wResourceId
                                Case "DIALOG", "DIALOGEX"
                                    ' wCurrentPopup counts every open block, so any DIALOG
                                    ' statement inside another block is skipped.
                                    If wCurrentPopup = 0 Then 'Ignore Dialogs embedded in Dialogs --> process only Dialogs, that are NOT embedded in another Dialog
                                        wResourceTemplateName = wTokenMatchCollection(0).Value
                                        If mResourceHSymbols.ContainsKey(wResourceTemplateName) Then
                                            Dim wTmpID As Integer = mResourceHSymbols(wResourceTemplateName)
                                            ' Keeps the highest ID value among dialog symbols,
                                            ' first name on ties.
                                            If wTmpID > mHighestResourceIDValue Then
                                                mHighestResourceIDValue = wTmpID
                                                mHighestResourceIDName = wResourceTemplateName
                                            End If
                                        End If
                                        ' Enables control and caption handling but not menu mode,
                                        ' so POPUP and MENUITEM lines inside a dialog are ignored.
                                        wDialogStarted = True
                                        Dim wRoot = RootNodeControls(mMLProject)
                                        wCurrentParentGridRow = clsLanguageGridRow.NewComponentNode(mMLProject, mFile, wResourceTemplateName)
                                        wCurrentParentGridRow.Name = wResourceTemplateName
                                        SetComponentNodeImageControls(wCurrentParentGridRow, "Dialog")

                                        ' Dialog and menu nodes share the root and are kept in
                                        ' name order.
                                        InsertNodeAlphabetically(wRoot.Nodes, wCurrentParentGridRow)

                                        Await CollapseOnMainThreadAsync(wCurrentParentGridRow) 'See also: clsRcFile.LoadControlIdsFromRc()
                                    End If
                                Case "MENU", "MENUEX" 'MENU
                                    If wCurrentPopup = 0 Then 'Ignore Menus embedded in Dialogs --> process only Menus, that are NOT embedded in a Dialog
                                        wParentItem = wTokenMatchCollection(0).Value
                                        Dim wRoot = RootNodeControls(mMLProject)
                                        wCurrentParentGridRow = clsLanguageGridRow.NewComponentNode(mMLProject, mFile, wParentItem)
                                        wCurrentParentGridRow.Name = wParentItem
                                        SetComponentNodeImageControls(wCurrentParentGridRow, "Menu")

                                        InsertNodeAlphabetically(wRoot.Nodes, wCurrentParentGridRow)

                                        Await CollapseOnMainThreadAsync(wCurrentParentGridRow) 'See also: clsRcFile.LoadControlIdsFromRc()
                                        ' Starts a fresh popup numbering for this menu so the
                                        ' numbers restart at 1 in each menu.
                                        wAddRowsToLanguageTable = True
                                        wHighestTemplatePopup = 0
                                        wPopupStack.Clear()
                                    End If
                            End Select
                        End If
                End Select
            End If
        Next
    End Function
End Class
