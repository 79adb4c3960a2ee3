' Turns one scanned string literal in a source file on or off for localization. It keeps the
' project's translation store, the resource tree and the source text in step with each other. The
' statement is re-parsed from the live text view, a string ID is found or created (or released),
' and the literal is rewritten in a form that depends on the project's or class's support mode and
' on whether the node is an attribute. CumulativeLineOffset is shared across calls in one pass:
' each edit that adds or removes lines bumps it so later nodes' stored line numbers still map onto
' the edited buffer.
Imports System.IO
Imports EnvDTE
Imports System.Globalization
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.ComponentModel
Imports Microsoft.VisualStudio.Shell.FindAllReferences
Imports Microsoft.VisualStudio.Shell.TableControl
Imports Microsoft.VisualStudio.Shell.TableManager
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Threading
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangOnline
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design
Imports Microsoft.CodeAnalysis.CSharp.Syntax
Imports MultiLangCs
Imports TreeGridViewVirtual
Imports MultiLangCommon
Imports MultiLangServices
Imports MultiLangBase
Imports Wintellect.PowerCollections

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Node mode/unmode functionality"


    ''' <summary>
    ''' Returns False only when a new string ID is needed but the translation store is read-only.
    ''' Every other path, including when the node is already in the requested state, returns True.
    ''' NewState True enables the node, False disables it.
    ''' </summary>
    Private Async Function SelectOrDeselectSourceNodeCoreAsync(ByVal NewState As Boolean, SourceNode As clsSourceNode, ViewWrapper As TextViewWrapper,
                                                           cf As clsFile, CodeInfo As clsFileCodeInfo, CumulativeLineOffset As Ref(Of Integer)) As Task(Of Boolean)
        Dim ShowResourceNode As clsLanguageGridRow

        Dim NewStringID As Integer
        Dim NewText As String
        Dim ResourceName As String
        Dim MethodName As String
        Dim ParserInfo As SourceStringInfo
        Dim SearchText As String
        ' The project item backing the file is used both to read attributes and, for C#, to check
        ' the using directive.
        Dim textDoc As ProjectItem = cf.Pit
        Dim SourceParser As clsSourceParser
        ' Set True only after a newly created ID's text has been stored in the original language.
        ' That is the one case that triggers the global-database scan further down.
        Dim StringExistedBefore As Boolean
        Dim ApplNode As clsLanguageGridRow
        Dim OldStringID As Integer
        Dim vbCodeBuffer As MyCodeBuffer
        Dim Pi As ProjectInfoEx
        Dim SuppportMode As enumSourceCodeSupport
        Dim r As clsLanguageGridRow
        Dim rn As String
        ' Last line of the outer statement before a named-resource rewrite, compared afterwards to
        ' measure how many lines the edit added or removed.
        Dim OldOuterEndLine As Integer

        Dim AttribMap As OrderedMultiDictionary(Of Integer, CodeAttribute)

        ' Starts as the node's current ID. On disable it becomes the old ID and is then replaced
        ' by -1, which every later branch treats as "revert to plain literal".
        NewStringID = SourceNode.StringId
        Pi = SourceNode.MLProject
        ' Current state comes from the node type flags, so a request that matches it skips all
        ' work and still returns True.
        Dim Enabled As Boolean = IsEnabled(SourceNode.NodeType)
        ResourceName = Nothing
        MethodName = Nothing
        SuppportMode = Pi.SourceCodeSupport

        If NewState <> Enabled Then
            AttribMap = Nothing

            If IsAttribute(SourceNode.NodeType) Then
                ' Only attribute nodes need the file's attribute map, which the parser uses to
                ' recognise attribute arguments.
                AttribMap = GetAttributesMap(textDoc)
            End If

            'Need to check for class/code behind file level support mode
            If NewState AndAlso Pi.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer AndAlso
                    Not SourceNode.IsController AndAlso
                    Not IsAttribute(SourceNode.NodeType) Then
                ' Per-class support modes are cached on the project, so the main-thread query
                ' below runs at most once per class name.
                If Pi.SuppportModeInClass.ContainsKey(SourceNode.ClassName) Then
                    SuppportMode = Pi.SuppportModeInClass.Item(SourceNode.ClassName)
                Else
                    ' The query needs the UI thread. From here on the method may continue on the
                    ' main thread.
                    Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                    SuppportMode = QuerySupportModeInClass(SourceNode.ClassName)
                    Pi.SuppportModeInClass.Add(SourceNode.ClassName, SuppportMode)
                End If
            End If

            'Parse string to see if it has call information

            SourceParser = New clsSourceParser(cf.ProgLang, cf.MLProject.MlHideCommentString)
            vbCodeBuffer = New MyCodeBuffer(ViewWrapper, SourceNode.ParserInfo.StartOfStatement + CumulativeLineOffset.Value, SourceNode.ParserInfo.EndOfStatement + CumulativeLineOffset.Value)

            SourceParser.Parse(vbCodeBuffer, Pi, cf, False, AttribMap, CodeInfo)
            ' The fresh parse result for this literal's position on the line replaces the stale
            ' one on the node, so all later edits use current coordinates.
            ParserInfo = SourceParser(SourceNode.IndexOnLine)
            SourceNode.ParserInfo = ParserInfo

            If NewState Then
                If SourceNode.IsInterpolatedString Then
                    ' The interpolated form is first turned into plain text, and that text becomes
                    ' the string stored in the database.
                    SourceNode.OriginalText = Await ConvertInterpolatedStringAsync(ParserInfo, ViewWrapper)
                    SourceNode.IsInterpolatedString = False 'While processing
                End If

                NewText = SourceNode.OriginalText
                StringExistedBefore = False

                ' Identical text reuses an existing ID, so duplicate literals share one
                ' translation entry. -1 means no match.
                NewStringID = GetExistingStringIdForText(Pi, NewText)

                If NewStringID = -1 Then
                    'New Text
                    If Pi.TranslationStore.IsReadOnly Then
                        ' Without a writable store no ID can be allocated, so the node is left
                        ' untouched and the caller is told by the False result.
                        Await ErrorMessageService.ShowMessageAsync(ml_string(272, "Project database is Read-Only.") + vbNewLine + ml_string(273, "A new StringID cannot be created"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return False
                    Else
                        NewStringID = Await Pi.GetNewStringIDValueExAsync(SourceNode.OriginalText, Nothing)
                    End If
                    If Pi.OriginalLanguageDefined Then
                        Dim OriginalLanguage = Await Pi.OriginalLanguageAsync
                        Await Pi.StoreTextAsync(NewStringID, OriginalLanguage, NewText, ITranslation.enumTranslationStatus.tsEdited)
                        ' The text has just been written in the original language. The flag makes
                        ' the later global-text lookup fill in other languages for this new ID.
                        StringExistedBefore = True
                    End If
                End If

                'Turn string on in source file
                SourceNode.StringId = NewStringID
                ' The node is marked enabled and visible before any source edit. The source
                ' rewrites below then read the new ID from NewStringID rather than from these
                ' flags.
                SourceNode.Enabled = True
                SourceNode.IsHiddenString = False

                If Not IsAttribute(SourceNode.NodeType) Then
                    Select Case SuppportMode
                        Case enumSourceCodeSupport.None

                        Case enumSourceCodeSupport.NamedResources
                            ' Non-attribute nodes record which encoding style they now carry, so a
                            ' later disable knows which flags to clear. Mode None sets nothing.
                            SetNamedResource(SourceNode.NodeType)
                        Case enumSourceCodeSupport.StringLocalizer
                            SetLocalizer(SourceNode.NodeType)
                        Case Else

                    End Select
                End If

                ' Only runs for a freshly created ID, and only when the global-database scan
                ' setting is on.
                If StringExistedBefore AndAlso AddInSettings.GlobalDBAlwaysScan Then Await FindGlobalTextsNewStringIDAsync(SourceNode)

                If SuppportMode = enumSourceCodeSupport.StringLocalizer Then
                    For Each tran In Pi.TranslationStore.TranslationsForID(NewStringID)
                        ' Every language that already has a translation for this ID is flagged
                        ' dirty for the class, so its localizer resources get regenerated.
                        Pi.DirtyAspCoreLanguages.Add(SourceNode.ClassName, tran.IetfTag)
                    Next
                End If

                If Not Pi.ManagedCode Then
                    Dim StringInfo As IStringID = Pi.TranslationStore.GetStringID(NewStringID)
                    ' For non-managed projects the store's resource name is shown in a
                    ' resource-tree row, created or refreshed below.
                    ResourceName = StringInfo.ResourceName

                    ShowResourceNode = FindResourceNodeForStringID(Pi, NewStringID)
                    If ShowResourceNode Is Nothing Then
                        ' No row yet: a new required named-resource row is created under the
                        ' resources root, sharing the root's file.
                        r = Pi.RootNodeResources

                        ShowResourceNode = New clsLanguageGridRow(enumNodeType.ntNamedResourceRequired, Pi, ResourceName, "Resources", r.File, Nothing)
                        ShowResourceNode.OriginalText = NewText
                        ShowResourceNode.IsHidden = False
                        ShowResourceNode.FullName = ResourceName
                        ShowResourceNode.StringID = NewStringID
                        ShowResourceNode.Comment = StringInfo.Comment
                        r.Nodes.Add(ShowResourceNode)
                        ' The root is collapsed while its children are re-sorted by string ID,
                        ' then expanded, so the grid redraws in the new order.
                        Await CollapseOnMainThreadAsync(r)
                        r.Nodes.Sort(AddressOf clsLanguageGridRow.CompareStringIDs)
                        Await ExpandOnMainThreadAsync(r)
                    Else
                        'Same Stringid, same resource name
                        ShowResourceNode.OriginalText = NewText
                        ' An existing row for the same ID is refreshed and forced back to the
                        ' required named-resource type, un-hiding it.
                        ShowResourceNode.IsHidden = False
                        ShowResourceNode.FullName = ResourceName
                        ShowResourceNode.StringID = NewStringID
                        ShowResourceNode.Comment = StringInfo.Comment
                        ShowResourceNode.NodeType = enumNodeType.ntNamedResourceRequired
                    End If
                End If
            Else
                'Turn string off in source file
                If IsNamedResourceEnabled(SourceNode.NodeType) Then
                    ' The named resource is captured before the flags are cleared. The
                    ' named-resources branch below needs it to remove a resource that no longer
                    ' has users.
                    ResourceName = SourceNode.FullName
                End If

                SourceNode.Enabled = False

                ' Both flag sets are cleared whatever the mode, so a node never keeps a stale
                ' encoding marker.
                ClearNamedResource(SourceNode.NodeType)
                ClearLocalizer(SourceNode.NodeType)

                ' OldStringID keeps the released ID for the cleanup checks. From here on
                ' NewStringID is -1 and drives the revert paths.
                OldStringID = NewStringID
                NewStringID = -1

                SourceNode.StringId = NewStringID

                'Check to see if stringID is not used anymore

                If SourceNode.OriginalText.IsNullOrEmpty Then
                    'Text is empty, removing stringID
                    Await RemoveStringIdIfUnusedAsync(Pi.TranslationStore, OldStringID, True)
                End If
                ' The resource-tree row is dropped only when no source node anywhere in the tree
                ' still refers to the old ID.
                If Not Pi.ManagedCode Then
                    Dim refList As New List(Of clsLanguageGridRow)
                    GetNodesForStringIdRecursive(Pi.RootNodeSource.Nodes, Pi.TranslationStore, OldStringID, refList)
                    If refList.Count = 0 Then
                        ApplNode = FindResourceNodeForStringID(Pi, OldStringID)
                        If Not ApplNode Is Nothing Then
                            Pi.RootNodeResources.Nodes.Remove(ApplNode)
                        End If
                    End If
                End If

            End If

            If IsAttribute(SourceNode.NodeType) Then
                ' The parsed attribute name is both the source of the attribute class name and the
                ' name used to search for it.
                SearchText = ParserInfo.AttribName

                If IsDisplayAttribute(SourceNode.NodeType) Then
                    'Check if stringID is -1
                    If NewStringID = -1 Then
                        ' Rewriting with an empty resource name puts the attribute back to its
                        ' literal form.
                        QuickInsertDisplayAttribEncoding(ParserInfo, String.Empty, ViewWrapper, Pi)
                    Else
                        ' A resource name is reused if the store has one, otherwise one is made
                        ' from the text. It is kept on the node for later disable and cache
                        ' updates.
                        ResourceName = Await Pi.GetOrFabricateResourceNameAsync(NewStringID, SourceNode.OriginalText, Nothing)

                        SourceNode.FullName = ResourceName
                        QuickInsertDisplayAttribEncoding(ParserInfo, ResourceName, ViewWrapper, Pi)
                    End If

                ElseIf IsValidationAttribute(SourceNode.NodeType) Then
                    If SuppportMode = enumSourceCodeSupport.StringLocalizer Then
                        If NewStringID = -1 Then
                            ' Literals containing a line break are written back verbatim so they
                            ' stay valid after the revert.
                            SourceNode.IsVerbatim = SourceNode.ContainsLineBreak
                            ParserInfo.IsVerbatim = SourceNode.ContainsLineBreak
                            Await QuickInsertMlStringAsync(ParserInfo, NewStringID, ViewWrapper, enumProgrammingLanguage.clVisualBasic)
                            ResourceName = SourceNode.FullName
                            If Not String.IsNullOrEmpty(ResourceName) Then
                                Await RemoveLocalizerResoourceIfNotUsedAsync(Pi, SourceNode.ClassName, ResourceName)
                            End If
                        Else
                            'Replace string with a resource name
                            ResourceName = ParserInfo.Text
                            ' In localizer mode the literal itself is the resource key, so the
                            ' attribute text is left as it is and only resources are updated.
                            SourceNode.FullName = ResourceName
                            SetLocalizer(SourceNode.NodeType)
                            Await SimilarStuffLocalizerResourcesAsync(Pi, NewStringID, SourceNode.ClassName, ParserInfo.Text)
                        End If
                    Else
                        If NewStringID = -1 Then
                            ' In the other modes, validation attributes use the same empty-name
                            ' revert and fabricated-name insert as display attributes.
                            QuickInsertValidationAttribEncoding(ParserInfo, String.Empty, ViewWrapper, Pi)
                        Else
                            ResourceName = Await Pi.GetOrFabricateResourceNameAsync(NewStringID, SourceNode.OriginalText, Nothing)

                            SourceNode.FullName = ResourceName
                            QuickInsertValidationAttribEncoding(ParserInfo, ResourceName, ViewWrapper, Pi)
                        End If
                    End If

                Else
                    'Display Name is False, and this is a code attribute
                    'stringid could be -1

                    Select Case SuppportMode
                        Case enumSourceCodeSupport.MLString
                            ' MLString encoding takes the ID directly, and -1 restores the
                            ' literal. StringLocalizer mode makes no edit for these attributes.
                            Await QuickInsertAttribEncodingAsync(ParserInfo, NewStringID, ViewWrapper)
                        Case enumSourceCodeSupport.NamedResources
                            If NewStringID = -1 Then
                                Await QuickInsertAttribEncodingAsync(ParserInfo, String.Empty, ViewWrapper)
                            Else
                                ResourceName = Await Pi.GetOrFabricateResourceNameAsync(NewStringID, SourceNode.OriginalText, Nothing)

                                SourceNode.FullName = ResourceName
                                Await QuickInsertAttribEncodingAsync(ParserInfo, ResourceName, ViewWrapper)
                            End If

                        Case enumSourceCodeSupport.StringLocalizer

                    End Select

                    ' A wrapper attribute class is only needed while the attribute is localized.
                    ' Disabling never removes the class.
                    If NewStringID <> -1 Then
                        ' Names that already start with ml_ or ma_ are used unchanged. Otherwise a
                        ' trailing "Attribute" (9 characters) is stripped and added back. For
                        ' example, both Description and DescriptionAttribute give
                        ' DescriptionAttribute, which becomes ml_DescriptionAttribute when the
                        ' project-wide mode is MLString and ma_DescriptionAttribute in any other
                        ' mode.
                        If SearchText.StartsWith("ml_") OrElse SearchText.StartsWith("ma_") Then
                        Else
                            ' Example: DescriptionAttribute has 9 characters removed to give
                            ' Description, and rn then becomes DescriptionAttribute again.
                            If SearchText.EndsWith("Attribute") Then SearchText = SearchText.Substring(0, SearchText.Length - 9)
                            rn = SearchText & "Attribute"
                            If Pi.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                                SearchText = "ml_" & rn
                            Else
                                SearchText = "ma_" & rn
                            End If
                            ' The wrapper class is added to the project only if no non-shared
                            ' class with that name exists in the code model.
                            If RecursiveFindCodeElement(SearchText, vsCMElement.vsCMElementClass, Pi.Project.CodeModel.CodeElements,
                                                enumShared.IsNotShared, enumScanClasses.Yes, False, 0) Is Nothing Then
                                ' The parser's full attribute name is preferred. The short rebuilt
                                ' name is the fallback when the parser found none.
                                Dim AttribFullName As String = SourceParser(SourceNode.IndexOnLine).AttribFullName
                                If AttribFullName.IsNullOrEmpty Then
                                    AttribFullName = rn
                                End If
                                Await AddAttributeClassAsync(Pi, SearchText, AttribFullName)
                            End If
                        End If

                        ' For C# the using directive may be inserted. It adds one line, so the
                        ' offset is bumped for the following nodes.
                        If Pi.ProgrammingLanguage = enumProgrammingLanguage.clCSharp Then
                            If Await CheckForUsingMultiLangUsingTextDocumentAsync(textDoc) Then
                                CumulativeLineOffset.Value += 1
                            End If
                        End If
                    End If
                End If

            Else
                Select Case SuppportMode
                    Case enumSourceCodeSupport.MLString
                        ' In non-managed projects the store's resource name is emitted as a C++
                        ' define instead of a bare number.
                        If NewStringID <> -1 Then
                            If Not Pi.ManagedCode Then
                                With Pi.TranslationStore.GetStringID(NewStringID)
                                    ResourceName = .ResourceName
                                    SourceNode.FullName = ResourceName
                                    SetCppDefine(SourceNode.NodeType)
                                    ParserInfo.CppDefineName = ResourceName
                                    ParserInfo.IsCppDefine = True
                                End With
                            End If
                        End If

                        ' This one call both encodes (with an ID) and reverts (with -1) for
                        ' MLString mode.
                        Await QuickInsertMlStringAsync(ParserInfo, NewStringID, ViewWrapper, enumProgrammingLanguage.clVisualBasic)

                    Case enumSourceCodeSupport.NamedResources
                        ' Taken before any edit, because both branches below may change how many
                        ' lines the outer statement spans.
                        OldOuterEndLine = ParserInfo.OuterEndLine

                        If NewStringID = -1 Then
                            SourceNode.IsVerbatim = SourceNode.ContainsLineBreak
                            ParserInfo.IsVerbatim = SourceNode.ContainsLineBreak
                            Await QuickInsertMlStringAsync(ParserInfo, NewStringID, ViewWrapper, enumProgrammingLanguage.clVisualBasic)
                            If Not String.IsNullOrEmpty(ResourceName) Then
                                Await RemoveNamedResourceIfUnusedAsync(Pi, ResourceName)
                            End If
                        Else
                            ' Disable reverts via the -1 path and removes the named resource
                            ' captured earlier if nothing uses it. Enable fabricates or reuses a
                            ' name.
                            ResourceName = Await Pi.GetOrFabricateResourceNameAsync(NewStringID, SourceNode.OriginalText, Nothing)

                            SourceNode.FullName = ResourceName

                            ' The replacement text for the whole outer expression is built by the
                            ' project from the resource name.
                            NewText = Pi.OuterTextForNamedResources(ResourceName)

                            Await QuickInsertOuterStringAsync(ParserInfo, NewText, ViewWrapper)

                            ' Adding the resource namespace import may insert lines, and the
                            ' returned count is added to the offset.
                            CumulativeLineOffset.Value += Await Pi.CheckForUsingResourceNamespaceAsync(cf)

                        End If

                        Dim lineCount As Integer = ParserInfo.OuterEndLine
                        If lineCount <> OldOuterEndLine Then
                            CumulativeLineOffset.Value += lineCount - OldOuterEndLine
                        End If

                    Case enumSourceCodeSupport.StringLocalizer
                        If NewStringID = -1 Then
                            SourceNode.IsVerbatim = SourceNode.ContainsLineBreak
                            ParserInfo.IsVerbatim = SourceNode.ContainsLineBreak
                            Await QuickInsertMlStringAsync(ParserInfo, NewStringID, ViewWrapper, enumProgrammingLanguage.clVisualBasic)
                            ResourceName = SourceNode.FullName
                            If Not String.IsNullOrEmpty(ResourceName) Then
                                Await RemoveLocalizerResoourceIfNotUsedAsync(Pi, SourceNode.ClassName, ResourceName)
                            End If
                        Else
                            'Replace string with a resource name
                            ResourceName = ParserInfo.Text
                            SourceNode.FullName = ResourceName
                            Dim QuoteString As String = Nothing
                            ' The class's own IStringLocalizer field, as the scan found it, reads the string.
                            MethodName = CodeInfo.GetClass(ParserInfo.OuterLine).Localizers.FirstOrDefault()
                            ' Example with a localizer field L and text Hello: Visual Basic gets
                            ' L("Hello") and C# gets L["Hello"].
                            Select Case Pi.ProgrammingLanguage
                                Case enumProgrammingLanguage.clVisualBasic
                                    QuoteString = $"{MethodName}(""{ParserInfo.Text}"")"
                                Case enumProgrammingLanguage.clCSharp
                                    QuoteString = $"{MethodName}[""{ParserInfo.Text}""]"
                                Case Else

                            End Select

                            ' For other languages no replacement text is built, so the source is
                            ' left unchanged while resources are still updated.
                            If QuoteString.HasContent Then
                                Await QuickInsertOuterStringAsync(ParserInfo, QuoteString, ViewWrapper)
                            End If

                            ' The localizer resources for the class are updated for this ID, keyed
                            ' by the literal text.
                            Await SimilarStuffLocalizerResourcesAsync(Pi, NewStringID, SourceNode.ClassName, ParserInfo.Text)
                        End If

                End Select
            End If

            ' The cached scan record mirrors the node's final ID and resource name. An ID of -1 or
            ' an empty name is stored as null rather than as a value.
            If AddInSettings.CacheAdditionalInformation Then
                With Pi.FindBySourceScanID(SourceNode.SourceScanID)
                    If NewStringID = -1 Then
                        ' A disabled node leaves no ID behind in the cache.
                        .SetStringIDNull()
                    Else
                        .StringID = NewStringID
                    End If
                    If String.IsNullOrEmpty(ResourceName) Then
                        .SetNamedResourceNull()
                    Else
                        .NamedResource = ResourceName
                    End If
                End With
            End If

            ' Redraws the grid row so it shows the new enabled state, ID and resource name.
            SourceNode.InvalidateRow()
        End If

        ' Also reached when NewState already matched the node's state, so True does not mean
        ' anything changed.
        Return True
    End Function

#End Region

End Class
