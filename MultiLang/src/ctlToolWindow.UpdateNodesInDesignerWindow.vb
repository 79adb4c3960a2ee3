' Writes edited or translated strings back into a project item, either as property values on
' components in its open designer or as replacement expressions in its source code. The designer
' path resolves each node's dot-separated full name to a designer component, walks any nested
' child objects, and sets a string or string-array element through a PropertyDescriptor. The
' source path first re-corrects node positions against the current Roslyn tree and re-fetches the
' document. It then replaces each node's syntax with a literal, localizer or MLString expression,
' formats the result and applies it to the workspace. When no Roslyn document is found, a separate
' non-Roslyn routine handles the file. Per-node failures are reported through AddError so the
' remaining nodes are still processed.
Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.LanguageServices
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangCommon
Imports MultiLangUtil
Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports System.Linq
Imports MetaDataUtilCLR
Imports MultiLangUI
Imports MultiLangCodeParser
Imports Microsoft.VisualStudio.Shell

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Async Function UpdateNodesInDesignerWindowAsync(ByVal MLProject As ProjectInfoEx, ByVal Pit As ProjectItem, Nodes As List(Of clsLanguageGridRow), ByVal Mode As enumUpdateSource, IetfTag As String) As Task
        ' The designer host and its components are accessed on the Visual Studio UI thread, so the
        ' switch happens before any designer object is touched.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
        Using DesignerInfo As clsDesignerWindowInfo = GetDesignerWindowInfo(Pit, False)
            ' With no open designer for the item, nothing is updated and no error is reported.
            If DesignerInfo.HasDesigner = False Then
                Exit Function
            End If
            For Each Node As clsLanguageGridRow In Nodes
                If IsControls(Node.NodeType) = False Then
                    Continue For
                End If
                ' Parses as (ComponentName = Pit.Name) = False, so rows belonging to another
                ' component are skipped.
                If Node.ComponentName = Pit.Name = False Then
                    Continue For
                End If
                If Node.MLProject.ContainsProjectItem(Pit) = False Then
                    Continue For
                End If
                Dim NodeControls As clsControlsNodeBase = TryCast(Node, clsControlsNodeBase)
                If NodeControls Is Nothing Then
                    Continue For
                End If

                'Now get the corresponding property
                Dim Parts() As String = Node.FullName.Split(DelimiterDot)
                ' The first segment names the root component in the designer container. For a name
                ' like "button1.FlatAppearance.BorderColor", it looks up "button1", and the loop
                ' below walks "FlatAppearance".
                Dim theObject As Object = DesignerInfo.IDH.Container.Components(Parts(0))

                If theObject Is Nothing Then
                    AddError(MLString.ml_string(893, "Failed to get object ") & Parts(0))
                    Continue For
                Else
                    ' The loop stops before the last segment. The property itself is then looked
                    ' up by SimpleName, so one- and two-segment names never enter the loop.
                    For I As Integer = 1 To Parts.Length - 2
                        Dim PartName As String = Parts(I)
                        theObject = GetChildViaPropertyDescriptor(theObject, PartName)
                        If theObject Is Nothing Then
                            AddError(MLString.ml_string(423, "Failed to get child object ") & Node.FullName)
                            Continue For
                        End If
                    Next
                End If

                If theObject Is Nothing Then
                    Continue For
                End If

                ' The PropertyDescriptorCollection indexer returns Nothing when the object has no
                ' property of that name, which the next check reports.
                Dim PD As System.ComponentModel.PropertyDescriptor = TypeDescriptor.GetProperties(theObject)(NodeControls.SimpleName)
                If PD Is Nothing Then
                    AddError(MLString.ml_string(278, "Failed to get property descriptor for ") & Node.FullName)
                    Continue For
                End If

                'Now get the value
                Dim Value As String = Node.OriginalText
                Select Case Mode
                    Case enumUpdateSource.OriginalText
                        Value = Node.OriginalText
                    Case enumUpdateSource.TextForUpdate
                        Value = Node.TextForUpdate
                    Case enumUpdateSource.Language
                        If IsEnabled(Node.NodeType) Then
                            Dim Trans As ITranslation = Nothing
                            Trans = MLProject.TranslationStore.TranslationForIDAndLang(Node.StringId, IetfTag)
                            If Trans Is Nothing Then
                                'Handle fallback - e.g. en-US use translation for en
                                Dim CI As New System.Globalization.CultureInfo(IetfTag)
                                If CI.IsNeutralCulture = False Then
                                    If Not CI.Parent Is System.Globalization.CultureInfo.InvariantCulture Then
                                        Dim NewTag As String = CI.Parent.Name
                                        Trans = MLProject.TranslationStore.TranslationForIDAndLang(Node.StringId, NewTag)
                                    End If
                                End If
                            End If
                            If Trans Is Nothing = False Then
                                Value = Trans.Text
                            End If
                        End If
                End Select

                Select Case Node.NodeType
                    Case enumNodeType.ntSimpleProperty, enumNodeType.ntExtendedProperty,
                         enumNodeType.ntSimplePropertyDisabled, enumNodeType.ntExtendedPropertyDisabled
                        Try
                            ' Disabled property variants are written the same way, so they still
                            ' receive the chosen value.
                            PD.SetValue(theObject, Value)
                        Catch ex As Exception
                            AddError(MLString.ml_string(279, "Failed to update property ") & Node.FullName)
                        End Try
                    Case enumNodeType.ntStringArrayElementDisabled, enumNodeType.ntStringArrayElement
                        ' ArrayIndexOrCount is used here as the element position. An out-of-range
                        ' index throws and is reported by the catch below.
                        Dim Index As Integer = NodeControls.ArrayIndexOrCount
                        Try
                            Dim Result As Object = PD.GetValue(theObject)
                            Dim SArray As System.String() = TryCast(Result, String())

                            If SArray Is Nothing = False Then
                                ' The modified array is assigned back through SetValue so the
                                ' designer sees a property change, not only an in-place edit.
                                SArray(Index) = Value
                                PD.SetValue(theObject, SArray)
                            Else
                                ' Collection-typed properties are handled as IList. A value that
                                ' is neither a string array nor an IList is left unchanged without
                                ' an error.
                                Dim List As System.Collections.IList = TryCast(Result, System.Collections.IList)
                                If List Is Nothing = False Then
                                    List(Index) = Value
                                    PD.SetValue(theObject, List)
                                End If
                            End If
                        Catch ex As Exception
                            AddError(MLString.ml_string(279, "Failed to update property ") & Node.FullName)
                        End Try
                End Select
            Next
        End Using

    End Function

    ''' <summary>
    ''' Pushes the TextForUpdate of this file's source-code nodes into the file. It uses the Roslyn
    ''' path when the project exposes a Roslyn project with a document at the file's path, and the
    ''' non-Roslyn path otherwise.
    ''' </summary>
    Private Async Function UpdateSpecificNodesInSourceCodeAsync(ByVal cf As clsFile, ByVal Nodes As List(Of clsLanguageGridRow)) As Task
        Dim bOK As Boolean = True
        Dim MLProject As ProjectInfoEx = cf.MLProject
        Dim ProjectItemName As String = cf.InternalName
        Dim RoslynLanguageName As String = cf.RoslynLanguageName
        CheckOutProjectItem(cf.Pit)
        Dim RoslynProject As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject()
        ' The path match ignores case. A missing Roslyn project or no matching document both lead
        ' to the non-Roslyn branch.
        Dim Doc = If(RoslynProject Is Nothing, Nothing, RoslynProject.Documents.FirstOrDefault(Function(doc1) doc1.FilePath.Equals(cf.FullPath, StringComparison.InvariantCultureIgnoreCase)))
        If Doc IsNot Nothing Then
            Dim AST = Await Doc.GetSyntaxTreeAsync
            Dim CU = AST.GetRoot
            'Get source text as well so the text properties are updated, otherwise line/col isn't updated, this caused problems
            Dim SourceText = Await Doc.GetTextAsync
            ' Brings the nodes' stored positions and syntax references up to date with the current
            ' tree before any replacement is made.
            If (Await LineNumberCorrectMultipleRoslynAsync(Nodes, MLProject, ProjectItemName, cf, AST, CU, SourceText, True)) = False Then
                bOK = False
            End If
            'The source text is updated as part of the operations below but we lose the reference to it, we get the updated reference here
            RoslynProject = MLProject.RoslynProject()
            ' Roslyn documents are immutable snapshots, so a fresh one is fetched from the project
            ' to work on the current solution state.
            Doc = RoslynProject.Documents.FirstOrDefault(Function(doc1) doc1.FilePath.Equals(cf.FullPath, StringComparison.InvariantCultureIgnoreCase))

            ' Only nodes whose File is this exact clsFile instance and whose type is source code
            ' are kept. They are ordered by descending inner position, so the file is processed
            ' from its last string to its first.
            Dim RelevantNodes As List(Of clsLanguageGridRow) = (From n In Nodes Where n.File Is cf AndAlso modGlobal.IsSourceCode(n.NodeType)).ToList
            RelevantNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
            Await UpdateNodesInSourceCodeRoslynCoreAsync(cf, Doc, RelevantNodes)
        Else
            Dim RelevantNodesNonRoslyn As List(Of clsLanguageGridRow) = (From n In Nodes Where n.File Is cf AndAlso modGlobal.IsSourceCode(n.NodeType)).ToList
            RelevantNodesNonRoslyn.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
            Await UpdateNodesInSourceCodeNonRoslynCoreAsync(cf, RelevantNodesNonRoslyn)
        End If
        'We are done
        Return
    End Function
    ''' <summary>
    ''' Collects all replacements in one DocumentEditor and applies them as a single formatted
    ''' change. A node contributes only when its generated text differs from the text last recorded
    ''' for it.
    ''' </summary>
    Private Async Function UpdateNodesInSourceCodeRoslynCoreAsync(cf As clsFile, RoslynDoc As Microsoft.CodeAnalysis.Document, RelevantNodes As List(Of clsLanguageGridRow)) As Task
        Dim MLProject As ProjectInfoEx = cf.MLProject
        Dim RoslynLanguageName As String = cf.RoslynLanguageName
        'Create a new CU to replace
        Dim DocumentEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(RoslynDoc)
        Dim DocumentEditorChanged As Boolean = False
        Dim GridRow As clsLanguageGridRow
        ' Sorting again keeps the descending order even when the caller passes an unsorted list.
        RelevantNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
        'Now we process each node
        For Each GridRow In RelevantNodes
            Dim Node As clsSourceNode = TryCast(GridRow, clsSourceNode)
            If Node Is Nothing = False Then
                If Node.ParserInfo Is Nothing = False Then
                    Dim OldNode As Microsoft.CodeAnalysis.SyntaxNode = Node.ParserInfo.RoslynSyntaxNode
                    Dim NewNode As Microsoft.CodeAnalysis.SyntaxNode = Nothing
                    ' Display and validation attributes always become plain string literals that
                    ' keep the node's verbatim setting.
                    If IsDisplayAttribute(GridRow.NodeType) Then
                        NewNode = _RoslynUtil.LiteralStringNode(RoslynLanguageName, GridRow.TextForUpdate, Node.IsVerbatim)
                    ElseIf IsValidationAttribute(Node.NodeType) Then
                        NewNode = _RoslynUtil.LiteralStringNode(RoslynLanguageName, GridRow.TextForUpdate, Node.IsVerbatim)
                    ElseIf IsLocalizer(GridRow.NodeType) Then
                        NewNode = _RoslynUtil.LocalizerExpression(RoslynLanguageName, Node.ParserInfo.LocalizerVariable, GridRow.TextForUpdate)
                    ElseIf IsNamedResourceEnabled(GridRow.NodeType) = False Then
                        If IsAttribute(GridRow.NodeType) Then
                            NewNode = _RoslynUtil.LiteralStringNode(RoslynLanguageName, GridRow.TextForUpdate, Node.IsVerbatim)
                        ElseIf IsEnabled(Node.NodeType) Then
                            ' In MLString projects an enabled string becomes a call that carries
                            ' its StringId. Otherwise it becomes a plain literal.
                            If MLProject.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                                Dim SN As Microsoft.CodeAnalysis.SyntaxNode = Nothing
                                NewNode = _RoslynUtil.MlStringExpression(RoslynLanguageName, Node.StringId, GridRow.TextForUpdate, Node.IsVerbatim, SN)
                            Else
                                NewNode = _RoslynUtil.LiteralStringNode(RoslynLanguageName, GridRow.TextForUpdate, Node.IsVerbatim)
                            End If
                        End If
                    End If
                    ' Comparing against the recorded text skips no-op replacements. Updating
                    ' RoslynNodeText afterwards means a repeated run with the same text changes
                    ' nothing.
                    If NewNode Is Nothing = False AndAlso Node.ParserInfo.RoslynNodeText <> NewNode.ToString Then
                        DocumentEditorChanged = True
                        ' Copying trivia keeps the surrounding whitespace and comments of the
                        ' replaced expression.
                        NewNode = _RoslynUtil.CopyTriviaFrom(NewNode, OldNode)
                        DocumentEditor.ReplaceNode(OldNode, NewNode)
                        Node.ParserInfo.RoslynNodeText = NewNode.ToString
                    End If
                End If
            End If
        Next

        If DocumentEditorChanged Then
            Dim ChangedRoot As Microsoft.CodeAnalysis.SyntaxNode = DocumentEditor.GetChangedRoot
            ' Only nodes carrying the formatter annotation are reformatted, so the rest of the
            ' file keeps its existing layout.
            Dim FormattedRoot = Microsoft.CodeAnalysis.Formatting.Formatter.Format(ChangedRoot, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation, GlobalService.VSWorkspace)
            ' The formatted root is applied as a new document version through the Visual Studio
            ' workspace. Nothing is applied when no node changed.
            Dim Result As Boolean = Await GlobalService.TryApplyChangesAsync(RoslynDoc.WithSyntaxRoot(FormattedRoot))
        End If
    End Function

End Class
