' Rewrites the selected source-code string occurrences so that each one refers to a single chosen
' string ID, either as a multi-language string call, an attribute encoding, or a named resource
' reference. Selected rows are grouped first by project and then by file. Each file goes down one
' of two paths: the live text buffer is edited through the custom source parser when no Roslyn
' document matches the file, otherwise a Roslyn DocumentEditor replaces syntax nodes and the
' formatted result is applied to the workspace. Line numbers are corrected before any edit so that
' stored statement positions match the current text. When extra caching is enabled, matching
' scan-cache rows are updated and saved once per project.
Option Explicit On
Option Infer On
Option Strict On

Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports VSLangProj80
Imports Wintellect.PowerCollections

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Applies StringId to every selected source-code row. Rows of other node types in
    ''' SelectedNodes are ignored, and the full list is still passed on to the line-number
    ''' correction calls.
    ''' </summary>
    Friend Async Function UpdateStringIdsInSourceCodeForNodesAsync(SelectedNodes As List(Of clsLanguageGridRow), StringId As Integer) As Task
        ' The HashSet drops duplicate rows, so no occurrence is rewritten twice.
        Dim SelectedSourceNodes = SelectedNodes.Where(Function(n) modGlobal.IsSourceCode(n.NodeType)).ToHashSet
        Dim SelectedProjects As HashSet(Of ProjectInfoEx) = SelectedSourceNodes.Select(Function(x) x.MLProject).ToHashSet

        For Each Project As ProjectInfoEx In SelectedProjects
            ' Projects are matched by reference (Is), not by value, so each row belongs to exactly
            ' one project group.
            Dim SelectedProjectSourceNodes = SelectedSourceNodes.Where(Function(x) Project Is x.MLProject).ToHashSet
            Dim NameOfResourceString As String = Nothing
            Dim translationForResourceID As MultiLangProjectDatabase.ITranslation
            Dim TextFromSelectedNode As String

            ' For unmanaged projects the resource name comes from the stored string ID record. For
            ' managed projects it is looked up only when a named-resource row is selected,
            ' otherwise it stays Nothing.
            If Project.ManagedCode = False Then
                Dim ThisStringID As MultiLangProjectDatabase.IStringID = Project.TranslationStore.GetStringID(StringId)
                NameOfResourceString = ThisStringID.ResourceName
            Else
                If SelectedProjectSourceNodes.Any(Function(n) IsNamedResource(n.NodeType)) Then
                    Dim RelatedProperties = Project.ProjectInfo.PropertiesForComponent(Project.FileForNamedResources)
                    Dim ThisProperty = RelatedProperties.FirstOrDefault(Function(y) y.StringID = StringId)
                    NameOfResourceString = ThisProperty.ResourceName
                End If
            End If
            ' Text in the project's original language; the Roslyn path embeds it next to the ID in
            ' generated multi-language strings and attributes.
            translationForResourceID = Project.TranslationStore.TranslationForIDAndLang(StringId, Project.OriginalIetfTag)
            TextFromSelectedNode = translationForResourceID.Text
            Dim converted As Boolean = False   ' Needed to update Cached information since VS might terminate before saving the solution

            ' Several rows can share a file, so each file is opened and edited only once per
            ' project.
            Dim ProjectFiles As HashSet(Of clsFile) = SelectedProjectSourceNodes.Select(Function(x) x.File).ToHashSet

            For Each ThisFile As clsFile In ProjectFiles
                Dim ComponentName As String = ThisFile.InternalName
                Dim Pit = ThisFile.Pit
                Dim NodeAttributesByLine As OrderedMultiDictionary(Of Integer, EnvDTE.CodeAttribute) = Nothing
                Dim AnychangesMade As Boolean = False
                Dim RoslynEncoding As String = ThisFile.RoslynLanguageName

                ' The file path is compared case-insensitively; if the project has no Roslyn
                ' project, the null-conditional yields Nothing and the text-buffer path is used.
                Dim ThisRoslynDocument As Microsoft.CodeAnalysis.Document = Project.RoslynProject?.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(ThisFile.FullPath, StringComparison.OrdinalIgnoreCase))

                If ThisRoslynDocument Is Nothing Then
                    ' A new parser is created for each file, because it depends on that file's
                    ' programming language and the project's hide-comment string.
                    Dim ThisParser As New clsSourceParser(ThisFile.ProgLang, ThisFile.MLProject.MlHideCommentString)
                    Using ThisTextDocument As New TextViewWrapper(Pit, False)
                        ' Must run before the statement spans are read below, so that
                        ' StartOfStatement and EndOfStatement point at the current lines.
                        Await LineNumberCorrectMultipleAsync(SelectedNodes, Project, ComponentName, ThisTextDocument, ThisFile, True)    ' Update Line numbers
                        For Each ThisNode As clsLanguageGridRow In SelectedProjectSourceNodes
                            ' The project's row set spans several files, so only rows for the
                            ' component being edited are processed here.
                            If IsSourceCode(ThisNode.NodeType) AndAlso ThisNode.ComponentName = ComponentName Then
                                Dim ThisSourceNode As clsSourceNode = TryCast(ThisNode, clsSourceNode)
                                ThisNode.StringId = StringId

                                ' The attribute map is built lazily, at most once per file, and
                                ' only when an attribute row is met; later attribute rows reuse
                                ' it.
                                If NodeAttributesByLine Is Nothing AndAlso IsAttribute(ThisNode.NodeType) Then NodeAttributesByLine = modCodeModel.GetAttributesMap(Pit)

                                ' The buffer covers only this row's statement span, so the parser
                                ' sees just that statement.
                                Dim myCodeBuffer As New MyCodeBuffer(ThisTextDocument, ThisSourceNode.ParserInfo.StartOfStatement, ThisSourceNode.ParserInfo.EndOfStatement)
                                ThisParser.Parse(myCodeBuffer, Project, ThisFile, False, NodeAttributesByLine, Nothing)

                                ' A statement can hold several strings; IndexOnLine selects the
                                ' one this row stands for.
                                Dim CurrentSourceString As SourceStringInfo = ThisParser(ThisSourceNode.IndexOnLine)
                                If IsAttribute(ThisNode.NodeType) Then
                                    Await QuickInsertAttribEncodingAsync(CurrentSourceString, StringId, ThisTextDocument)
                                Else
                                    If IsNamedResource(ThisNode.NodeType) Then
                                        ' A row whose name already equals the resolved resource
                                        ' name is left unchanged, so converting again does not
                                        ' insert a second copy.
                                        If ThisNode.FullName <> NameOfResourceString Then
                                            ' An outer resource
                                            ThisNode.FullName = NameOfResourceString
                                            Dim OuterText As String = Project.OuterTextForNamedResources(NameOfResourceString)
                                            Await QuickInsertOuterStringAsync(CurrentSourceString, OuterText, ThisTextDocument)
                                            ' Only outer-resource insertions set this flag, so the
                                            ' namespace check after the loop runs only when such a
                                            ' reference was written.
                                            AnychangesMade = True
                                        End If
                                    Else
                                        ' In unmanaged projects the string is marked as a C++
                                        ' define named after the resource before insertion, so the
                                        ' inserted code uses that define name.
                                        If Project.ManagedCode = False Then
                                            ThisSourceNode.FullName = NameOfResourceString
                                            SetCppDefine(ThisSourceNode.NodeType)
                                            CurrentSourceString.CppDefineName = NameOfResourceString
                                            CurrentSourceString.IsCppDefine = True
                                        End If
                                        Await QuickInsertMlStringAsync(CurrentSourceString, StringId, ThisTextDocument, enumProgrammingLanguage.clCSharp)
                                    End If
                                End If
                                ' Keeps the persisted scan results consistent with the edit; rows
                                ' without a cache entry are skipped silently.
                                If AddInSettings.CacheAdditionalInformation Then
                                    Dim FoundRow As SourceScanResultsCache.SourceScanResultsRow = Project.FindBySourceScanID(ThisSourceNode.SourceScanID)
                                    If FoundRow IsNot Nothing Then
                                        FoundRow.StringID = StringId

                                        If IsNamedResource(ThisNode.NodeType) Then FoundRow.NamedResource = NameOfResourceString

                                        converted = True
                                    End If
                                End If
                            End If
                        Next
                        If AnychangesMade Then
                            Await Project.CheckForUsingResourceNamespaceAsync(ThisFile)
                        End If
                        ' Runs once per file after all its rows are handled, while the wrapper is
                        ' still open inside the Using block.
                        ThisTextDocument.SaveConditional()
                    End Using
                Else
                    Dim _RoslynText As Microsoft.CodeAnalysis.Text.SourceText
                    Dim ParsedDocument As SyntaxTree
                    Dim Root As SyntaxNode

                    Dim ThisDocumentEditor As DocumentEditor

                    ' The tree, root and text are taken from the document before correction, and
                    ' the line-number correction reads positions from them.
                    ParsedDocument = Await ThisRoslynDocument.GetSyntaxTreeAsync()
                    Root = ParsedDocument.GetRoot()
                    _RoslynText = Await ThisRoslynDocument.GetTextAsync()

                    Await LineNumberCorrectMultipleRoslynAsync(SelectedNodes, Project, ComponentName, ThisFile, ParsedDocument, Root, _RoslynText, True)    ' Update Line numbers

                    Dim ThisProject As Microsoft.CodeAnalysis.Project = Project.RoslynProject
                    ' The document is looked up again from the project's current Roslyn project,
                    ' and the editor is created on that snapshot.
                    ThisRoslynDocument = ThisProject.Documents.FirstOrDefault(Function(y) String.Equals(y.FilePath, ThisFile.FullPath, StringComparison.OrdinalIgnoreCase))
                    ThisDocumentEditor = Await DocumentEditor.CreateAsync(ThisRoslynDocument)

                    ' Set only when a named-resource member access is inserted; it decides whether
                    ' a using directive is checked after the loop.
                    Dim RequiresUsing As Boolean = False
                    For Each ThisNode As clsLanguageGridRow In SelectedProjectSourceNodes
                        If IsSourceCode(ThisNode.NodeType) AndAlso ThisNode.ComponentName = ComponentName Then
                            Dim ThisSourceNode As clsSourceNode = TryCast(ThisNode, clsSourceNode)
                            Dim currentNode As SyntaxNode = ThisSourceNode.ParserInfo.RoslynSyntaxNode
                            ThisNode.StringId = StringId

                            ' Display attributes get their whole argument list replaced by
                            ' resource-based arguments. OldAttributeNode starts as Nothing and is
                            ' read afterwards to record the node text.
                            If IsDisplayAttribute(ThisNode.NodeType) Then
                                If ThisNode.FullName <> NameOfResourceString Then
                                    ThisSourceNode.FullName = NameOfResourceString
                                    Dim NamespaceForNamedResources As String = Project.NamespaceForNamedResources
                                    Dim OldAttributeNode As SyntaxNode = Nothing

                                    Dim TargetArgs = _RoslynUtil.ContainingAttributeArgumentListNode(RoslynEncoding, currentNode)

                                    Dim ResArgs As SyntaxNode = _RoslynUtil.DisplayAttributeArgumentListWithResources(RoslynEncoding, NameOfResourceString, NamespaceForNamedResources, OldAttributeNode)
                                    ThisDocumentEditor.ReplaceNodeWithCheck(TargetArgs, ResArgs)
                                    ThisSourceNode.ParserInfo.RoslynNodeText = OldAttributeNode?.ToString
                                End If
                            Else
                                If IsValidationAttribute(ThisSourceNode.NodeType) Then
                                    ' Validation attributes are changed only when the project has
                                    ' some source-code support and the resource name differs.
                                    If Project.SourceCodeSupport <> enumSourceCodeSupport.None Then
                                        If ThisNode.FullName <> NameOfResourceString Then
                                            ThisSourceNode.FullName = NameOfResourceString

                                            Dim TargetArgs = _RoslynUtil.ContainingAttributeArgumentListNode(RoslynEncoding, currentNode)
                                            _RoslynUtil.AddLocalizationToValidationAttributeArgumentList(RoslynEncoding, NameOfResourceString,
                                                                                                         Project.NamespaceForNamedResources,
                                                                                                         TargetArgs, ThisDocumentEditor)
                                        End If
                                    End If
                                Else
                                    If IsAttribute(ThisNode.NodeType) Then
                                        Dim AttributeNode = _RoslynUtil.ContainingAttributeNode(RoslynEncoding, currentNode)
                                        Dim AttributeListNode = _RoslynUtil.ContainingAttributeListNode(RoslynEncoding, currentNode)
                                        Dim AttributeName As String = ThisSourceNode.ParserInfo.AttribName

                                        ' Any SourceCodeSupport value other than the two cases
                                        ' below leaves the attribute untouched.
                                        Select Case Project.SourceCodeSupport
                                            Case enumSourceCodeSupport.MLString

                                                Dim AttrLocation As FileLinePositionSpan = ParsedDocument.GetLineSpan(AttributeListNode.Span)

                                                Dim OldAttributeNode As SyntaxNode = Nothing
                                                Dim _cbNode As SyntaxNode
                                                Dim newList As SyntaxNode
                                                Dim IsVerbatimString As Boolean = ThisSourceNode.IsVerbatim

                                                ' Unlike the named-resource case, this always
                                                ' rewrites without comparing names. The new
                                                ' attribute carries the ID, the original text and
                                                ' the verbatim flag, so a verbatim literal stays
                                                ' verbatim.
                                                _cbNode = _RoslynUtil.ml_Attribute_Node(RoslynEncoding, AttributeName, StringId, TextFromSelectedNode, IsVerbatimString, OldAttributeNode)
                                                newList = _RoslynUtil.AttributeListWithReplace(RoslynEncoding, AttributeListNode, AttributeNode, _cbNode)

                                                ' The whole attribute list is replaced with a copy
                                                ' in which only this attribute is swapped, so
                                                ' sibling attributes in the same list are kept.
                                                ThisDocumentEditor.ReplaceNode(AttributeListNode, newList)
                                                ThisSourceNode.ParserInfo.RoslynNodeText = OldAttributeNode?.ToString


                                            Case enumSourceCodeSupport.NamedResources
                                                If ThisNode.FullName <> NameOfResourceString Then
                                                    ThisSourceNode.FullName = NameOfResourceString

                                                    Dim CbNode As SyntaxNode = Nothing
                                                    Dim OldAttributeNode As SyntaxNode = Nothing
                                                    ' Builds an attribute that refers to the resource
                                                    ' name instead of carrying the literal text.
                                                    CbNode = _RoslynUtil.ma_Attribute_Node(RoslynEncoding, AttributeName, NameOfResourceString, OldAttributeNode)
                                                    Dim newList As SyntaxNode = _RoslynUtil.AttributeListWithReplace(RoslynEncoding, AttributeListNode, AttributeNode, CbNode)
                                                    ThisDocumentEditor.ReplaceNode(AttributeListNode, newList)
                                                    ThisSourceNode.ParserInfo.RoslynNodeText = OldAttributeNode?.ToString
                                                End If
                                        End Select
                                    Else
                                        If IsNamedResource(ThisNode.NodeType) Then
                                            If ThisNode.FullName <> NameOfResourceString Then

                                                ThisNode.FullName = NameOfResourceString

                                                ' The resource name is prefixed with a namespace
                                                ' according to the current setting before the dotted
                                                ' member-access expression is built.
                                                Dim resourceName As String = Project.PrefixNamespaceForNamedResources(NameOfResourceString, GetResource.UseSetting)

                                                Dim dottedNode As SyntaxNode = _RoslynUtil.DottedExpression(RoslynEncoding, resourceName)

                                                ' Trivia is copied so that whitespace and comments
                                                ' around the original literal survive the
                                                ' replacement.
                                                dottedNode = _RoslynUtil.CopyTriviaFrom(dottedNode, currentNode)
                                                ThisDocumentEditor.ReplaceNodeWithCheck(currentNode, dottedNode)
                                                ThisSourceNode.ParserInfo.RoslynNodeText = dottedNode.ToString()
                                                RequiresUsing = True
                                            End If
                                        Else
                                            ' Plain strings become a multi-language string
                                            ' expression holding the row's ID, now equal to
                                            ' StringId, and the original-language text.
                                            Dim OldStringNode As SyntaxNode = Nothing
                                            Dim idNode = _RoslynUtil.MlStringExpression(RoslynEncoding, ThisSourceNode.StringId,
                                                                                        TextFromSelectedNode, ThisSourceNode.IsVerbatim, OldStringNode)
                                            idNode = _RoslynUtil.CopyTriviaFrom(idNode, currentNode)

                                            ThisDocumentEditor.ReplaceNodeWithCheck(currentNode, idNode)
                                            ThisSourceNode.ParserInfo.RoslynNodeText = idNode.ToString

                                        End If
                                    End If
                                End If
                            End If

                            ' Same cache update as in the text-buffer path, so both paths leave
                            ' the cache in the same state.
                            If AddInSettings.CacheAdditionalInformation Then
                                Dim FoundRow As SourceScanResultsCache.SourceScanResultsRow = Project.FindBySourceScanID(ThisSourceNode.SourceScanID)
                                If FoundRow IsNot Nothing Then
                                    FoundRow.StringID = StringId
                                    If IsNamedResource(ThisNode.NodeType) Then FoundRow.NamedResource = NameOfResourceString
                                    converted = True
                                End If
                            End If
                        End If
                    Next
                    ' A using directive is considered only when a member access was inserted, full
                    ' resource names are turned off, and the project defines a namespace to
                    ' import.
                    If RequiresUsing AndAlso GeneralSettings.FullResourceNames = False Then
                        If Project.UsingForNamedResources.HasContent Then
                            Await _RoslynUtil.CheckForUsingNamespaceAsync(Project.UsingForNamedResources, ThisRoslynDocument, ThisDocumentEditor)
                        End If
                    End If
                    ' All replacements are collected in the editor first; the changed root is then
                    ' formatted only where nodes carry the formatter annotation.
                    Root = ThisDocumentEditor.GetChangedRoot()
                    Dim Formatted = Formatting.Formatter.Format(Root, Formatting.Formatter.Annotation, GlobalService.VSWorkspace)
                    ' Applies the formatted root to the workspace in a single change for the whole
                    ' file.
                    Await GlobalService.TryApplyChangesAsync(ThisRoslynDocument.WithSyntaxRoot(Formatted))
                End If
            Next
            ' Cache rows are saved once per project, and only if at least one row was changed.
            If converted AndAlso AddInSettings.CacheAdditionalInformation Then Project.SaveSourceScanResults()
        Next

    End Function

End Class
