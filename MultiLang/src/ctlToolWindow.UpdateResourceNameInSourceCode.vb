' Renames a resource key wherever the project's source files reference it, then brings the
' language grid rows and the cached scan results in line with the new name. Rows naming the old
' resource are gathered and grouped by file. A file that has a Roslyn document is rewritten
' through a DocumentEditor, formatted and applied to the workspace. Any other file is edited
' through a text view, by re-parsing each statement in code files or by patching the stored span
' positions in Razor files. In both paths line numbers are corrected before any edit, and the
' scan-result cache is saved once after every file is done.
Imports System.IO
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLangCommon
Imports MultiLangCommon.Logging
Imports MultiLangProject
Imports System.ComponentModel
Imports MultiLang.SourceScanResultsCache
Imports System.Web.Razor
Imports MultiLangServices
Imports MultiLangDteUtil.DteHelper
Imports Microsoft.VisualStudio.Text.Editor
Imports System.Collections.Immutable
Imports MultiLangOnline
Imports System.ComponentModel.DataAnnotations
Imports TreeGridViewVirtual
Imports Wintellect.PowerCollections

Imports Microsoft.CodeAnalysis
Imports MultiLangCS
Imports MultiLangCS.CodeManip
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Options


Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' ResPrefix and IsResourcesResx are used only to build named-resource expressions in the
    ''' Roslyn path, and SourceParser is used only in the text-view path for code files.
    ''' </summary>
    Friend Async Function UpdateResourceNameInSourceCodeAsync(MLProject As ProjectInfoEx, OldResourceName As String, NewResourceName As String, ResPrefix As ResourcePrefix, IsResourcesResx As Boolean, SourceParser As clsSourceParser) As Task
        'We'll save the grid view node for later, when we will update the grid
        Dim NodesToFix As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)()
        ' Fills NodesToFix with the rows under the project's source root that refer to
        ' OldResourceName; if none are found, nothing is edited and the cache is not saved.
        modNewGridsUtil.GetNodesForNamedResource(MLProject.RootNodeSource.Nodes, NodesToFix, OldResourceName)


        If NodesToFix.Count > 0 Then
            ' The set removes duplicate files, so each file is checked out, edited and saved once
            ' even when several rows point into it.
            Dim Files = (From n In NodesToFix Select n.File).ToHashSet

            For Each file In Files

                If file Is Nothing Then Continue For

                Dim InternalName = file.InternalName


                Dim p = file.Pit
                Dim RootNodeTarget As clsLanguageGridRow

                ' RootNodeTarget is only used to collect the rows again after a line-number
                ' correction in the code-file path.
                RootNodeTarget = FindComponentInSourceTreeByInternalName(MLProject, InternalName)
                'Now break this out based on top level code file display attributes
                Dim NodesToFixInThisFile = (From n In NodesToFix Where n.File.InternalName = InternalName).ToList()

                ' The item is checked out before any edit path runs, because both the workspace
                ' apply and the text-view edits write to the file.
                CheckOutProjectItem(p)

                ' Documents are matched by full path, ignoring case; a missing Roslyn project or
                ' no matching document sends the file down the text-view path instead.
                Dim ThisDocument = ProjectInfoExtensions.RoslynProject(MLProject)?.Documents.
                    FirstOrDefault(Function(d) d.FilePath.Equals(file.FullPath, StringComparison.InvariantCultureIgnoreCase))

                Dim CompileUnitNode As SyntaxNode

                If ThisDocument IsNot Nothing Then
                    Dim codeTree = Await ThisDocument.GetSyntaxTreeAsync
                    Dim RoslynTree = codeTree
                    CompileUnitNode = RoslynTree.GetRoot


                    Dim NewSource = Await ThisDocument.GetTextAsync
                    Dim Language = file.RoslynLanguageName

                    ' Line numbers are corrected first so that each row's stored syntax node and
                    ' positions match the current tree before it is edited.
                    Dim ChangeMade As Boolean = Await LineNumberCorrectMultipleRoslynAsync(NodesToFixInThisFile, MLProject, InternalName,
                        file, RoslynTree, CompileUnitNode, NewSource, True)

                    ' The document is looked up again after the correction step, so the editor is
                    ' built on the project's current document and not the instance taken before
                    ' it.
                    ThisDocument = ProjectInfoExtensions.RoslynProject(MLProject).Documents.
                        FirstOrDefault(Function(d) d.FilePath.Equals(file.FullPath, StringComparison.InvariantCultureIgnoreCase))

                    ' The editor collects every replacement for this file, and the combined result
                    ' is read once through GetChangedRoot after the loop.
                    Dim Editor = Await DocumentEditor.CreateAsync(ThisDocument)


                    For Each node In NodesToFixInThisFile
                        Dim PropertyNode As clsLanguageGridRow = node
                        Dim SrcNode As clsSourceNode = TryCast(node, clsSourceNode)
                        Dim StringID As String = node.StringId

                        ' AnNode is the syntax node stored for this row, and each edit below
                        ' locates its target from it.
                        Dim AnNode = SrcNode.ParserInfo.RoslynSyntaxNode

                        node.FullName = NewResourceName
                        node.InvalidateRow() 'We updated the FullName and are not going to update the grid row, so this is good

                        ' If the grid is editing this row, the pending edit is cancelled and the
                        ' current cell moves to column 0, so the old value cannot be committed
                        ' over the rename.
                        If Me.LangEdit IsNot Nothing AndAlso node.VirtualIndex = mEditCell.RowIndex Then
                            Dim dgv As TreeGridView = CType(LangEdit.EditingControlDataGridView, TreeGridView)
                            mEditCancelled = True
                            dgv.CurrentCell = dgv.Rows(LangEdit.EditingControlRowIndex).Cells(0)
                        End If

                        'now find and update all sources of this definition
                        If IsDisplayAttribute(node.NodeType) Then
                            'Changing the actual resource key value, which is strange, but conceivable
                            'So, what are the node locations with this name...
                            Dim [NameSpace] = MLProject.NamespaceForNamedResources
                            Dim ExpressionNode As SyntaxNode = Nothing
                            Dim ArgList = _RoslynUtil.ContainingAttributeArgumentListNode(Language, AnNode)
                            ' ExpressionNode comes back through the last argument and holds the
                            ' resource expression; its text, or Nothing, becomes the row's cached
                            ' node text.
                            Dim CopiedNode = _RoslynUtil.DisplayAttributeArgumentListWithResources(Language, NewResourceName, [NameSpace], ExpressionNode)

                            ' The whole argument list of the attribute is replaced, not just the
                            ' resource expression.
                            Editor.ReplaceNode(ArgList, CopiedNode)

                            SrcNode.ParserInfo.RoslynNodeText = ExpressionNode?.ToString
                        ElseIf IsValidationAttribute(SrcNode.NodeType) Then
                            'The only thing to change is to add root.X. to that class.property above
                            If MLProject.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then

                            Else
                                ' In the StringLocalizer case no source edit is made; only the
                                ' row's FullName changes.
                                Dim ArgList = _RoslynUtil.ContainingAttributeArgumentListNode(Language, AnNode)
                                _RoslynUtil.AddLocalizationToValidationAttributeArgumentList(Language,
                                                                                            NewResourceName,
                                                                                            MLProject.NamespaceForNamedResources,
                                                                                            ArgList, Editor)
                            End If

                        ElseIf IsAttribute(node.NodeType) Then
                            Dim AttrNode = _RoslynUtil.ContainingAttributeNode(Language, AnNode)
                            Dim List = _RoslynUtil.ContainingAttributeListNode(Language, AnNode)
                            Dim AttributeName = SrcNode.ParserInfo.AttribName

                            ' Only StringLocalizer projects get a rewritten attribute; for any
                            ' other mode the source stays as it is.
                            Select Case MLProject.SourceCodeSupport
                                Case enumSourceCodeSupport.StringLocalizer
                                    Dim Node2 As SyntaxNode = Nothing
                                    Dim Node3 = _RoslynUtil.ma_Attribute_Node(Language, AttributeName, NewResourceName, Node2)
                                    ' A new attribute list is built with the changed attribute in
                                    ' place of the old one, and that whole list replaces the
                                    ' original.
                                    Dim NewList = _RoslynUtil.AttributeListWithReplace(Language, List, AttrNode, Node3)
                                    Editor.ReplaceNode(List, NewList)
                                    SrcNode.ParserInfo.RoslynNodeText = Node2?.ToString

                                Case Else
                                    'Do Nothing, might be some weird new attribute

                            End Select
                        ElseIf IsNamedResource(node.NodeType) Then
                            ' The full-name setting applies only to Resources.resx: if
                            ' IsResourcesResx is False, True is passed whatever the setting; if it
                            ' is True and the setting is False, False is passed.
                            Dim FullResourceName As Boolean = True
                            If IsResourcesResx Then
                                FullResourceName = GeneralSettings.FullResourceNames
                            End If
                            Dim NewResName = ResPrefix.NameWithPrefix(NewResourceName, FullResourceName)

                            Dim NewNode As SyntaxNode = _RoslynUtil.DottedExpression(Language, NewResName)

                            ' Copying trivia keeps the whitespace and comments around the old
                            ' expression in place.
                            NewNode = _RoslynUtil.CopyTriviaFrom(NewNode, AnNode)

                            Editor.ReplaceNode(AnNode, NewNode)

                            SrcNode.ParserInfo.RoslynNodeText = NewNode.ToString

                        End If


                        ' In this path only named-resource rows update the cached NamedResource;
                        ' the text-view path below updates it for every row.
                        If AddInSettings.CacheAdditionalInformation Then
                            'NOTE, this only gets done for Code Files!
                            Dim rowSource = MLProject.FindBySourceScanID(SrcNode.SourceScanID)
                            If rowSource IsNot Nothing Then
                                If IsNamedResource(node.NodeType) Then
                                    rowSource.NamedResource = NewResourceName
                                End If
                            End If
                        End If

                    Next
                    Dim NewRoot = Editor.GetChangedRoot()

                    ' Formatting with Formatter.Annotation limits layout changes to nodes that
                    ' carry that annotation and leaves the rest of the file as it is.
                    NewRoot = Microsoft.CodeAnalysis.Formatting.Formatter.Format(NewRoot, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation, GlobalService.VSWorkspace, options:=Nothing)
                    ThisDocument = ThisDocument.WithSyntaxRoot(NewRoot)
                    Dim Result = Await GlobalService.TryApplyChangesAsync(ThisDocument)
                    ' If the apply fails, it is only logged; the rows have already been renamed in
                    ' memory.
                    If Not Result Then Log("Failed to update document in UpdateResourceNameInSourceCode")

                Else
                    Dim sOuterTextForNamedResources As String = Nothing
                    ' Managed code shares one outer text for every row in the file, while
                    ' unmanaged code builds its own text per row further down.
                    If MLProject.ManagedCode Then
                        sOuterTextForNamedResources = MLProject.OuterTextForNamedResources(NewResourceName)
                    End If

                    ' The wrapper is disposed in the Finally block, so it is released even when an
                    ' edit throws.
                    Dim tw As TextViewWrapper = New TextViewWrapper(p, False)
                    Try
                        If file.CodeFile Then
                            ' When the correction reports a change, the row list is rebuilt from
                            ' this file's root tree, so later steps use the refreshed rows.
                            If Await LineNumberCorrectMultipleAsync(NodesToFixInThisFile, MLProject, file.InternalName, tw, file, False) Then
                                NodesToFixInThisFile.Clear()
                                modNewGridsUtil.GetNodesForNamedResource(RootNodeTarget.Nodes, NodesToFixInThisFile, OldResourceName)
                            End If

                            ' CodeAtrMap is for caching code-model attribute elements.
                            Dim CodeAtrMap As OrderedMultiDictionary(Of Integer, CodeAttribute) = Nothing

                            For Each nde As clsLanguageGridRow In NodesToFixInThisFile
                                Dim PropertyNode = nde

                                Dim SrcNode As clsSourceNode = TryCast(nde, clsSourceNode)

                                nde.FullName = NewResourceName
                                If IsAttribute(nde.NodeType) Then
                                    ' The attribute map is fetched again for each attribute row,
                                    ' so it reflects the code as left by earlier inserts in this
                                    ' loop.
                                    CodeAtrMap = GetAttributesMap(p)
                                End If

                                ' The buffer covers only this row's statement, so Parse rescans
                                ' just that span, and the string at the row's IndexOnLine is then
                                ' taken from the parse result.
                                Dim Buf As MyCodeBuffer = New MyCodeBuffer(tw, SrcNode.ParserInfo.StartOfStatement, SrcNode.ParserInfo.EndOfStatement)

                                SourceParser.Parse(Buf, MLProject, file, False, CodeAtrMap, Nothing)
                                Dim Ssi As SourceStringInfo = SourceParser(SrcNode.IndexOnLine)

                                ' The new text is built from the freshly parsed string info as a
                                ' C++ define of the new name, replacing any shared outer text.
                                If Not MLProject.ManagedCode Then
                                    ' in unmanaged code model, we assume all of the inserted strings are #define or constant.
                                    ' Like #define someresx.somename
                                    Ssi.IsCppDefine = True
                                    Ssi.CppDefineName = NewResourceName
                                    sOuterTextForNamedResources = Ssi.FabricateOuterString(enumProgrammingLanguage.clCpp)
                                End If
                                Await QuickInsertOuterStringAsync(Ssi, sOuterTextForNamedResources, tw)


                                ' The row keeps the new parse info, so any later operation works
                                ' from the positions after this insert.
                                SrcNode.ParserInfo = Ssi

                                If AddInSettings.CacheAdditionalInformation Then
                                    'NOTE, this only gets done for Code Files!
                                    Dim rowSource = MLProject.FindBySourceScanID(SrcNode.SourceScanID)
                                    If rowSource IsNot Nothing Then
                                        rowSource.NamedResource = NewResourceName
                                    End If
                                End If

                            Next
                        Else
                            If file.RazorFile Then
                                Await LineNumberCorrectRazorMultipleAsync(NodesToFixInThisFile, MLProject, file.InternalName, tw, file)
                                ' Rows are processed from the end of the list, so when the list is
                                ' in document order, edits near the end don't shift the stored
                                ' positions of rows still waiting.
                                For i As Integer = NodesToFixInThisFile.Count - 1 To 0 Step -1
                                    'for now assume all named resources are node root level
                                    Dim PropertyNode = NodesToFixInThisFile(i)

                                    PropertyNode.FullName = NewResourceName
                                    Dim RazNode As clsRazorNode = TryCast(PropertyNode, clsRazorNode)
                                    ' Rows of type ntRazorHtmlStringEnabled get an "@" in front of
                                    ' the outer text.
                                    Dim sNewOuterText = If(PropertyNode.NodeType = enumNodeType.ntRazorHtmlStringEnabled,
                                        "@" & sOuterTextForNamedResources, sOuterTextForNamedResources)

                                    ' Calculate razor-based locations.
                                    Dim startrp As System.Web.Razor.Text.SourceLocation = RazNode.OuterPos
                                    Dim endrp As System.Web.Razor.Text.SourceLocation = RazNode.OuterEnd

                                    ' Calculate VS-based locations.
                                    Dim startvp As EditPoint = tw.EditPointAtLineAndOffset(startrp.LineIndex + 1, startrp.CharacterIndex + 1)
                                    Dim endvp As EditPoint = tw.EditPointAtLineAndOffset(endrp.LineIndex + 1, endrp.CharacterIndex + 1)

                                    ' Update the document accordingly.
                                    If startrp.AbsoluteIndex = endrp.AbsoluteIndex Then
                                        Await tw.InsertAsync(endvp, sNewOuterText)
                                    Else
                                        Await tw.ReplaceTextAsync(startvp, endvp, sNewOuterText, 0)
                                    End If

                                    ' Update the Razor parser info to the new stuff.
                                    startrp = New System.Web.Razor.Text.SourceLocation(startvp.AbsoluteCharOffset - 1, startvp.Line - 1, startvp.LineCharOffset - 1)
                                    endrp = New System.Web.Razor.Text.SourceLocation(endvp.AbsoluteCharOffset - 1, endvp.Line - 1, endvp.LineCharOffset - 1)
                                    RazNode.SetPositions(startrp, endrp)
                                    RazNode.OuterText = sNewOuterText
                                Next

                            End If
                        End If

                        ' Only managed code is checked for the resource namespace import in this
                        ' file.
                        If MLProject.ManagedCode Then
                            ' though while adding a new resource node we do not consider change imports so
                            ' we will consider changing imports (at least for the first needed resx!) while changing the
                            ' resource key name  
                            Await MLProject.CheckForUsingResourceNamespaceAsync(file)
                        End If

                        'Save
                        tw.SaveConditional()
                    Finally
                        If tw IsNot Nothing Then
                            tw.Dispose()
                        End If
                    End Try

                End If

            Next

            ' The scan-result cache is written once after every file has been processed, not once
            ' per file.
            If AddInSettings.CacheAdditionalInformation Then MLProject.SaveSourceScanResults()
        End If

    End Function


End Class
