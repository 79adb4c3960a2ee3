' Reads a language-specific resource template and stores its dialog captions, dialog control
' texts, menu items and popup captions as imported translations, and writes string-table IDs to
' the resource file. GetTranslationsFromRcTemplateAsync tokenizes each line with RegExTokens and
' tracks brace depth along with dialog and menu state. It hands each quoted text to
' StoreQuotedText2Async, which unquotes and unescapes it, stores it if that string ID has no
' translation yet in that language, and records it in the matching controls node.
' ExportRcStringsToFileAsync gathers string IDs that fall in range, gives header symbols to
' resource names not yet in mResourceHSymbols, then passes the ID sets to
' ExportRcStringsCommonAsync.
Imports MultiLangCommon
Imports MultiLangCommon.DebugUtil
Imports MultiLang.CppUtil
Imports EnvDTE
Imports EnvDTE80
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Bibliography
Imports MultiLangBase
Imports System.Web.Razor.Text
Imports System.Web.Razor.Tokenizer.Symbols
Imports Microsoft.VisualStudio.Shell


Partial Public Class clsRcFile

    Private Async Function StoreQuotedText2Async(QuotedString As String, mci As MyCultureInfo, ComponentName As String, PropertyName As String) As Task
        Dim StringValue As String
        ' Drops the first and last characters, the surrounding quotes, so the token "&Open"
        ' becomes &Open before C++ escape sequences are resolved.
        StringValue = QuotedString.Substring(1, QuotedString.Length - 2)
        StringValue = EscapeUtil.UnEscape(StringValue, enumProgrammingLanguage.clCpp, False)

        Dim PropertyFullName = ComponentName & "." & PropertyName

        Dim ip = mMLProject.ProjectInfo.FindProperty(ComponentName, PropertyFullName)
        ' An existing translation wins, so an imported value never overwrites text already stored
        ' for this string ID and IETF tag.
        If ip IsNot Nothing AndAlso mMLProject.TranslationStore.TranslationForIDAndLang(ip.StringID, mci.IetfTag) Is Nothing Then
            Await mMLProject.StoreTextAsync(ip.StringID, mci, StringValue, ITranslation.enumTranslationStatus.tsImportedLocalization)
        End If

        'Should we add it to the control info now? We could use the lanHash if we require need a return value
        Dim cn = TryCast(modNewGridsUtil.FindNodeWithFullNameRecursive(mMLProject.RootNodeControls.Nodes, PropertyFullName), clsControlsNode)
        ' This runs whether or not the translation was stored above, so the node always shows the
        ' text found in the template.
        If cn IsNot Nothing Then
            If cn.OriginalTexts Is Nothing Then
                cn.OriginalTexts = New Dictionary(Of String, String)
            End If

            ' Keyed by IETF tag, so each language keeps one original text, and a later occurrence
            ' of the same property replaces an earlier one.
            cn.OriginalTexts(mci.IetfTag) = StringValue
        End If

    End Function

    Private Async Function GetTranslationsFromRcTemplateAsync(rt As ResourceTemplate, mci As MyCultureInfo) As Task
        Dim lines = Regex.Split(rt.Template, vbCrLf)
        ' When set, this partial line is joined to the next line with a CRLF, so a quoted text
        ' that spans lines is tokenized as one line.
        Dim QuoteContinuation As String = Nothing
        Dim InDialog As Boolean = False
        Dim InPopupMenu As Boolean = False
        ' Counts BEGIN/{ nesting, and DIALOG and MENU headers are only recognised at depth 0.
        Dim OpenBrace As Integer = 0
        Dim DialogID As String = Nothing
        Dim PopupMenuId = 0
        ' Holds the index of each enclosing popup, while PopupMenuId counts siblings at the
        ' current level.
        Dim PopupMenuIds As New Stack(Of Integer)
        Dim PopupMenuParentID As String = Nothing

        For Each curLine In lines
            If Not QuoteContinuation Is Nothing Then
                curLine = QuoteContinuation & vbCrLf & curLine
                QuoteContinuation = Nothing
            End If

            Dim matches As MatchCollection = RegExTokens.Matches(curLine)
            If matches.Count >= 1 Then
                Dim FirstMatchValue As String = matches(0).Value
                Select Case FirstMatchValue
                    Case "BEGIN", "{"
                        'This likely comes after the STRINGTABLE command or in embedded dialogs
                        OpenBrace = OpenBrace + 1
                    Case "END", "}"
                        ' An END with no open block is ignored, so the depth never goes negative.
                        If OpenBrace > 0 Then
                            OpenBrace = OpenBrace - 1
                            If OpenBrace = 0 Then
                                InDialog = False
                                InPopupMenu = False
                            End If

                            ' The flags are cleared first, so the END that closes the menu itself
                            ' does not pop; the stack is empty by then. Inside a menu, the pop
                            ' restores the sibling counter of the parent level.
                            If InPopupMenu Then
                                PopupMenuId = PopupMenuIds.Pop()
                            End If
                        End If
                    Case "CAPTION"
                        If InDialog AndAlso matches.Count >= 2 Then
                            Dim CaptionText = matches(1).Value
                            Await StoreQuotedText2Async(CaptionText, mci, DialogID, "CAPTION")
                        End If

                    Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON", "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3"
                        ' The caption at matches(1) and the control ID at matches(2) are used only
                        ' when HandleDialogControl returns True; the property becomes
                        ' DialogID.ControlID.
                        If InDialog AndAlso HandleDialogControl(matches, curLine, QuoteContinuation) Then
                            'We now have no continuation
                            Dim ControlID As String = matches(2).Value
                            Dim CaptionText = matches(1).Value
                            Await StoreQuotedText2Async(CaptionText, mci, DialogID, ControlID)
                        End If

                    Case "COMBOBOX", "EDITTEXT", "ICON", "LISTBOX", "SCROLLBAR" 'Ignore
                        '(do nothing)
                    Case "MENUITEM"
                        If InPopupMenu AndAlso matches.Count >= 3 Then
                            Dim CaptionText = matches(1).Value
                            Dim ControlID As String = matches(2).Value

                            ' The stack enumerates innermost first and each index is prepended, so
                            ' the outermost comes first. With bottom 1 and top 3, ID_X becomes
                            ' 3.ID_X and then 1.3.ID_X.
                            For Each CurPopupMenuId In PopupMenuIds
                                ControlID = CurPopupMenuId.ToString() & "." & ControlID
                            Next

                            Await StoreQuotedText2Async(CaptionText, mci, PopupMenuParentID, ControlID)
                        End If

                    Case "POPUP"
                        If InPopupMenu AndAlso matches.Count >= 2 Then
                            ' Numbers this popup among its siblings, pushes that number, and
                            ' restarts the counter at 0 for its children.
                            PopupMenuId = PopupMenuId + 1

                            PopupMenuIds.Push(PopupMenuId)
                            PopupMenuId = 0

                            Dim ControlID As String = ""
                            Dim CaptionText = matches(1).Value
                            ' Same ordering as for menu items. With bottom 1 and top 2 this builds
                            ' ".2" and then ".1.2", giving Popup.1.2.
                            For Each CurPopupMenuId In PopupMenuIds
                                ControlID = "." & CurPopupMenuId.ToString() & ControlID
                            Next

                            ControlID = "Popup" & ControlID

                            Await StoreQuotedText2Async(CaptionText, mci, PopupMenuParentID, ControlID)
                        End If
                    Case Else
                        If matches.Count >= 2 Then
                            Select Case matches(1).Value
                                Case "DIALOG", "DIALOGEX"
                                    ' For a top-level header such as IDD_ABOUT DIALOGEX, the first
                                    ' token is the resource symbol used as the component name.
                                    If OpenBrace = 0 Then
                                        DialogID = matches(0).Value
                                        InDialog = True
                                    End If
                                Case "MENU", "MENUEX"
                                    If OpenBrace = 0 Then
                                        PopupMenuParentID = matches(0).Value
                                        InPopupMenu = True
                                        PopupMenuId = 0
                                        ' Each new menu restarts the popup numbering from an empty
                                        ' stack.
                                        PopupMenuIds.Clear()
                                    End If

                                Case Else

                            End Select
                        End If
                End Select
            End If
        Next
    End Function

    Public Async Function ExportRcStringsToFileAsync(RegenerateForLanguages As Boolean) As Task
        'Collect requested string ids
        Dim RequestedIDs As New SortedSet(Of Integer)
        Dim NodesFound As New List(Of clsLanguageGridRow)
        Dim MarkedUnused As New HashSet(Of Integer)
        ' Control nodes are included only when the settings put all strings in the string table;
        ' source nodes and resource nodes are always collected.
        If modGlobal.CppMfcSettings.MfcAllStringsInStringTable Then
            GetEnabledNodesForProject(mMLProject, modGlobal.tgvControlsGlobal.Nodes, NodesFound)
        End If

        GetEnabledNodesForProject(mMLProject, modGlobal.tgvSourceGlobal.Nodes, NodesFound)

        'Always export the stuff which is only used in resource files (probably for legacy reasons)
        GetTranslatableNodes(mMLProject.RootNodeResources.Nodes, NodesFound)

        For Each lgr In NodesFound
            Dim StringID As Integer = lgr.StringId
            ' Only IDs within this file's min–max range are requested. Disabled nodes are still
            ' requested but are also recorded in MarkedUnused.
            If (StringID >= Me.mMinStringID AndAlso StringID <= mMaxStringID) Then
                RequestedIDs.Add(StringID)

                If Not lgr.Enabled Then
                    MarkedUnused.Add(StringID)
                End If
            End If
        Next

        'Just add the ones without a name yet
        'We can't do that earlier 
        Dim UnnamedIDs As New SortedSet(Of Integer)
        For Each RequestedID In RequestedIDs
            Dim sid = mMLProject.TranslationStore.GetStringID(RequestedID)
            ' Picks IDs whose resource name has no symbol in mResourceHSymbols yet; IDs with an
            ' empty name are skipped.
            If Not String.IsNullOrEmpty(sid.ResourceName) Then
                If Not mResourceHSymbols.ContainsKey(sid.ResourceName) Then
                    UnnamedIDs.Add(RequestedID)
                End If
            End If
        Next

        If UnnamedIDs.Count > 0 Then
            ' The header object starts from the highest known resource and control IDs and the
            ' file that holds the next values.
            Using ResH As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue, mHighestControlIDName, mHighestControlIDValue)
                For Each CurId In UnnamedIDs
                    'Add an id, scanning for plugin added ids as well
                    Dim sid = mMLProject.TranslationStore.GetStringID(CurId)
                    If Not String.IsNullOrEmpty(sid.ResourceName) Then
                        ' If two requested IDs share one resource name, the first adds it to
                        ' mResourceHSymbols and the second is logged here.
                        If mResourceHSymbols.ContainsKey(sid.ResourceName) Then
                            Log(String.Format("Unexpected duplicate symbol {0} detected in ExportRcStringsToFile", sid.ResourceName))
                        Else
                            ResH.NewStringID(sid.ResourceName, CurId)
                            mResourceHSymbols.Add(sid.ResourceName, CurId)
                        End If
                    End If

                Next
                ' The header is saved once, after all new symbols are added and before the
                ' resource strings are exported.
                Await ResH.SaveAsync()
            End Using
        End If

        UnnamedIDs = Nothing

        ' Exports to this file's own path using the sorted requested IDs and the set of IDs marked
        ' unused.
        Await ExportRcStringsCommonAsync(mFullPath, Nothing, RequestedIDs, MarkedUnused, RegenerateForLanguages)
    End Function

End Class
