' Converts each translatable ml_string call in a project's source files into a reference to a
' named resource. Each affected file is handled once: stored node positions are first realigned
' with the current text, then the nodes are rewritten. The rewrite goes through a Roslyn
' DocumentEditor when the workspace holds the file, and through a text-view buffer and the source
' parser otherwise. The resource name chosen for each string ID is written back to its grid row
' and, when caching is on, to the scan results. Dirty resources are stored once, after every file
' has been processed.
Imports System.Data.SqlServerCe
Imports System.Data.SQLite
Imports System.Threading.Tasks
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangProject
Imports MultiLangServices
Partial Public Class ctlToolWindow

    Inherits System.Windows.Forms.UserControl

    Private Async Function ConvertToNamedResourcesAsync(MLProject As ProjectInfoEx) As Task
        Dim imlGrdRows As List(Of clsLanguageGridRow) = GetMlStringNodes(MLProject)
        ' The hash set keeps one entry per component name, so a file holding many ml_string nodes
        ' is opened and rewritten only once.
        Dim imlFiles = (From Row In imlGrdRows
                        Where IsTranslatable(Row.NodeType) AndAlso Row.MLProject Is MLProject
                        Select Row.ComponentName).ToHashSet
        Log($"Replacing ml_string with named resources for {imlGrdRows.Count} node(s) in {imlFiles.Count} source file(s)")

        For Each FileName In imlFiles
            Dim prjFile As clsFile
            prjFile = Await MLProject.FormsAndControls.Files.FindByInternalName(FileName)
            ' Names that no longer resolve to a project file are skipped without logging.
            If prjFile Is Nothing Then
                Continue For
            End If
            Dim prjItem = prjFile.Pit
            Log($"Processing {FileName}")
            CheckOutProjectItem(prjItem)

            Dim document As Microsoft.CodeAnalysis.Document = Nothing
            Dim prj As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
            If prj IsNot Nothing Then
                ' Paths are compared case-insensitively; when no Roslyn document matches, the file
                ' falls through to the text-view branch below.
                document = prj.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(prjFile.FullPath, StringComparison.InvariantCultureIgnoreCase))
            End If
            If document IsNot Nothing Then
                Dim syntaxT = Await document.GetSyntaxTreeAsync
                Dim root As SyntaxNode = syntaxT.GetRoot
                Dim tx As Microsoft.CodeAnalysis.Text.SourceText = Await DirectCast(document, Microsoft.CodeAnalysis.TextDocument).GetTextAsync
                ' After positions are corrected, the project and document are read again, so the
                ' editor below works on the snapshot current after the correction rather than the
                ' one read before it.
                Await LineNumberCorrectMultipleRoslynAsync(imlGrdRows, MLProject, prjFile.InternalName, prjFile, syntaxT, root, tx, True)
                prj = MLProject.RoslynProject
                document = prj.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(prjFile.FullPath, StringComparison.InvariantCultureIgnoreCase))

                Dim fileRow As clsLanguageGridRow
                fileRow = FindComponentInSourceTreeByRelativeName(MLProject, prjFile.RelativePath)
                Dim rows As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)
                GetMlStringNodes(fileRow.Nodes, rows)
                ' Sorting by inner position descending means rows are handled from the end of the
                ' file toward its start.
                rows.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
                Dim newNode As SyntaxNode
                Dim oldNode As SyntaxNode
                Dim sourceNode As clsSourceNode
                Dim Editor = Await DocumentEditor.CreateAsync(document)
                For Each languageGridRow In rows
                    sourceNode = TryCast(languageGridRow, clsSourceNode)
                    ' ReplaceNode needs this node to belong to the tree of the document the editor
                    ' was created from.
                    oldNode = sourceNode.ParserInfo.RoslynSyntaxNode
                    Dim ml_StringID = languageGridRow.StringId
                    ' The same string ID yields the resource name already assigned to it, or a new
                    ' one built from the original text.
                    Dim sNamedResource As String = Await MLProject.GetOrFabricateResourceNameAsync(ml_StringID, languageGridRow.OriginalText, Nothing)
                    languageGridRow.FullName = sNamedResource
                    If MLProject.WindowsStoreApp Then
                        newNode = _RoslynUtil.WinStoreResourceExpression(prjFile.RoslynLanguageName, sNamedResource)
                    Else
                        Dim namedResource As String = MLProject.PrefixNamespaceForNamedResources(sNamedResource, GetResource.UseSetting)
                        newNode = _RoslynUtil.DottedExpression(prjFile.RoslynLanguageName, namedResource)
                    End If
                    ' When neither builder returns a node, the row keeps its old node type and its
                    ' source text is left unchanged.
                    If newNode IsNot Nothing Then
                        ' Copying trivia keeps the whitespace and comments around the old call
                        ' attached to the new expression.
                        newNode = _RoslynUtil.CopyTriviaFrom(newNode, oldNode)
                        Editor.ReplaceNode(oldNode, newNode)
                        sourceNode.ParserInfo.RoslynNodeText = newNode.ToString
                        languageGridRow.NodeType = enumNodeType.ntNamedResourceEnabled
                        If AddInSettings.CacheAdditionalInformation Then
                            MLProject.FindBySourceScanID(sourceNode.SourceScanID).NamedResource = sNamedResource
                        End If
                    End If
                Next
                Dim newSyntaxRoot = Editor.GetChangedRoot
                ' Only nodes carrying Formatter.Annotation are reformatted, so the rest of the
                ' file keeps its layout.
                newSyntaxRoot = Formatter.Format(newSyntaxRoot, Formatter.Annotation, GlobalService.VSWorkspace, Nothing, Nothing)
                Dim changedOK = Await GlobalService.TryApplyChangesAsync(document.WithSyntaxRoot(newSyntaxRoot))
                Await MLProject.CheckForUsingResourceNamespaceAsync(prjFile)
            Else
                Dim objSourceParser = New clsSourceParser(prjFile.ProgLang, prjFile.MLProject.MlHideCommentString)
                Using MyTarget = New TextViewWrapper(prjItem, False)
                    ' Continue For leaves the Using block, so the wrapper is still disposed when a
                    ' file is skipped.
                    If MyTarget.StartTextPoint Is Nothing Then
                        Log("Skipping nodes in {0}, because StartPoint=NULL", prjFile.InternalName)
                        Continue For
                    End If
                    Await LineNumberCorrectMultipleAsync(imlGrdRows, MLProject, FileName, MyTarget, prjFile, True)
                    ' The loop walks the full row list backwards and keeps only source-code rows
                    ' of this project that sit in the current file.
                    For index = imlGrdRows.Count - 1 To 0 Step -1
                        Dim Row = imlGrdRows(index)
                        If Not IsSourceCode(Row.NodeType) OrElse Row.MLProject IsNot MLProject OrElse Row.ComponentName <> FileName Then Continue For
                        Dim SourceNode As clsSourceNode = TryCast(Row, clsSourceNode)
                        Dim ml_StringID = Row.StringId

                        Dim sNamedResource As String = Nothing
                        Row.NodeType = enumNodeType.ntNamedResourceEnabled
                        ' Only the span of the row's own statement is parsed again, so that the
                        ' string can be found by its index on the line.
                        Dim MyBuffer = New MyCodeBuffer(MyTarget, SourceNode.ParserInfo.StartOfStatement, SourceNode.ParserInfo.EndOfStatement)
                        objSourceParser.Parse(MyBuffer, MLProject, prjFile, False, Nothing, Nothing)
                        sNamedResource = Await MLProject.GetOrFabricateResourceNameAsync(ml_StringID, Row.OriginalText, Nothing)
                        Dim prefix = MLProject.OuterTextForNamedResources(sNamedResource)
                        Row.FullName = sNamedResource
                        ' The parsed string at this node's index is wrapped with the prefix text
                        ' built for the resource name.
                        Await QuickInsertOuterStringAsync(objSourceParser(SourceNode.IndexOnLine), prefix, MyTarget)
                        If AddInSettings.CacheAdditionalInformation Then
                            MLProject.FindBySourceScanID(SourceNode.SourceScanID).NamedResource = sNamedResource
                        End If
                    Next
                    Await MLProject.CheckForUsingResourceNamespaceAsync(prjFile)
                    ' The buffer is saved through SaveConditional rather than unconditionally.
                    MyTarget.SaveConditional()
                End Using
            End If
        Next
        ' Resources are stored once for all rows, after every file has been edited.
        Await StoreDirtyResourcesAsync(imlGrdRows, MLProject)
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults
        End If
    End Function

End Class
