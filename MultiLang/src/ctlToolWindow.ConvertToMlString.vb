' Replaces a project's named string resources with ml_string expressions in their source files,
' then removes the converted entries from the named-resource file. Each affected source file is
' edited through Roslyn's DocumentEditor when the Roslyn project holds a matching document.
' Otherwise it is edited through a text view, re-parsing each statement. Full names whose file
' could not be processed are taken out of the shared set foundfiles3, so only resources from
' processed files are deleted. Properties, dirty resources and, if enabled, scan results are saved
' at the end.
Imports System.Reflection.Emit
Imports System.Threading.Tasks
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports PowerCollections
Imports MultiLangProject
Imports MultiLangCS
Imports MultiLangUtil
Imports MultiLangServices
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Converts every named-resource node of MLProject. Files are processed first and resource
    ''' entries deleted afterwards, so a failed file keeps its resources.
    ''' </summary>
    Private Async Function ConvertToMlStringAsync(ByVal MLProject As MultiLangProject.ProjectInfoEx) As Task

        ' GetNamedResourceNodes is filtered again so nodes from other projects are ignored.
        Dim rnodes As List(Of clsLanguageGridRow) = (From n In GetNamedResourceNodes(MLProject)
                                                     Where n.MLProject Is MLProject).ToList

        'Einzigartige ProjektItems ermitteln
        '----------------------------------------------------------
        Dim foundfilesPs = (From n In rnodes
                            Select n.ComponentName).ToHashSet

        ' Full names still in this set after the file loop are deleted from the named resources.
        ' Every failure path below removes the names of its component from the set.
        Dim foundfiles3 = (From n In rnodes
                           Select n.FullName).ToHashSet

        Log($"Replacing named resources with ml_string for {rnodes.Count} node(s) in {foundfilesPs.Count} source file(s)")

        ' Each distinct component name is processed once, covering all of its nodes together.
        For Each NName In foundfilesPs
            Dim fl = Await MLProject.FormsAndControls.Files.FindByInternalName(NName)
            ' When the file is unknown, its nodes stay as named resources and are not deleted
            ' later.
            If fl Is Nothing Then
                foundfiles3.ExceptWith(From n In rnodes Where n.ComponentName = NName Select n.FullName)
                Continue For
            End If
            Dim item = fl.Pit
            Log($"Processing {NName}")
            modGlobal.CheckOutProjectItem(item)
            ' A document matches by name or by the item's file name at index 1. With no Roslyn
            ' project or no match, the text-view branch below is used.
            Dim formclass = MLProject.RoslynProject?.Documents.FirstOrDefault(Function(a) a.Name = fl.Pit.Name OrElse a.FilePath = fl.Pit.FileNames(1))
            If formclass IsNot Nothing Then
                Dim r = Await formclass.GetSyntaxTreeAsync()
                Dim rRoot = r.GetRoot
                Dim SourceText = Await formclass.GetTextAsync

                'Zeilennummern bestimmen und korrigieren (das ist aufwändig, sollte effizient gemacht werden)
                '----------------------------------------------------------

                'abwärtskompatibel: hier wird die Routine genutzt, die den InternalName benutzt
                Dim success = Await LineNumberCorrectMultipleRoslynAsync(rnodes, MLProject, fl.InternalName, fl, r, rRoot, SourceText, True)

                'neu aufbauen nach Refactoring: formclass ist ungültig
                formclass = MLProject.RoslynProject.Documents.FirstOrDefault(Function(a) a.Name = fl.Pit.Name OrElse a.FilePath = fl.Pit.FileNames(1))
                'Summary der Ressourcen neu aufbauen
                '----------------------------------------------------------
                Dim namedResourcesFlat = FindComponentInSourceTreeByRelativeName(MLProject, fl.RelativePath).Nodes
                ' Nodes are collected again from the source tree after line-number correction,
                ' because their stored syntax nodes must belong to the rebuilt document.
                Dim pnodes = New List(Of clsLanguageGridRow)
                GetNamedResourceNodes(namedResourcesFlat, pnodes)
                'muss absteigend sortiert sein:

                pnodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
                ' The nodes were sorted by descending position above, so each replacement is
                ' recorded against nodes further back in the file.
                Dim editor As DocumentEditor = Await DocumentEditor.CreateAsync(formclass)
                Dim Status As NamespaceUpdateStatus = Nothing
                For Each fNode In pnodes
                    Dim flf As clsSourceNode = TryCast(fNode, clsSourceNode)

                    ' The syntax node stored by the parser is the string literal that gets
                    ' replaced.
                    Dim root = flf.ParserInfo.RoslynSyntaxNode
                    fNode.IsVerbatim = fNode.ContainsLineBreak
                    Dim LambdaPrevent As SyntaxNode = Nothing
                    ' A multi-line text produces a verbatim expression. When no expression is
                    ' produced, the node is left unchanged.
                    Dim NewNode = _RoslynUtil.MlStringExpression(fl.RoslynLanguageName, flf.StringId, flf.OriginalText, flf.IsVerbatim, LambdaPrevent)
                    If NewNode IsNot Nothing Then

                        ' Trivia is copied so surrounding comments and whitespace survive the
                        ' replacement.
                        NewNode = _RoslynUtil.CopyTriviaFrom(NewNode, root)
                        editor.ReplaceNode(root, NewNode)
                        flf.ParserInfo.RoslynNodeText = NewNode.ToString
                        fNode.NodeType = enumNodeType.ntSourceCodeStringEnabled

                        If AddInSettings.CacheAdditionalInformation Then
                            MLProject.FindBySourceScanID(flf.SourceScanID).SetNamedResourceNull()
                        End If
                    End If
                Next
                ' Only non-VB documents are checked for an import of the MultiLang namespace. For
                ' Visual Basic, Status keeps its default value.
                If fl.RoslynLanguageName <> "Visual Basic" Then
                    Status = Await _RoslynUtil.CheckForUsingNamespaceAsync("MultiLang", formclass, editor)
                End If
                Dim changedRoot = editor.GetChangedRoot

                ' Only nodes carrying the formatter annotation are reformatted, so the rest of the
                ' file keeps its layout.
                changedRoot = Formatting.Formatter.Format(changedRoot, Formatting.Formatter.Annotation, GlobalService.VSWorkspace)

                ' If the namespace check failed, the import is inserted at the top of the already
                ' formatted root.
                If Status = NamespaceUpdateStatus.Failed Then
                    changedRoot = _RoslynUtil.AddFirstUsingNamespace(fl.RoslynLanguageName, "MultiLang", changedRoot)
                End If
                ' If the workspace rejects the change, this component's names are kept so their
                ' resources are not deleted.
                If Not Await GlobalService.TryApplyChangesAsync(formclass.WithSyntaxRoot(changedRoot)) Then
                    foundfiles3.ExceptWith(From n In rnodes Where n.ComponentName = NName Select n.FullName)
                End If

            Else

                ' This is the text-based path. The parser recognises strings in the file's
                ' language and honours the project's hide-comment marker.
                Dim SourceParser As New clsSourceParser(fl.ProgLang, fl.MLProject.MlHideCommentString)
                Using Txt As New TextViewWrapper(item, False)
                    ' Without a start point the buffer cannot be edited, so the component is
                    ' skipped and its resources are kept.
                    If Txt.StartTextPoint Is Nothing Then
                        Log("Skipping nodes in {0}, because StartPoint=NULL", fl.InternalName)
                        foundfiles3.ExceptWith(From n In rnodes Where n.ComponentName = NName Select n.FullName)
                        Continue For
                    End If

                    ' Stored line numbers are corrected against the current buffer before
                    ' statements are re-parsed.
                    Await LineNumberCorrectMultipleAsync(rnodes, MLProject, NName, Txt, fl, True)

                    ' die Parser info der gefundenen Strings muss neu zugewiesen werden
                    '----------------------------------------------------------

                    For i = rnodes.Count - 1 To 0 Step -1
                        Dim scn = rnodes(i)

                        ' Only source-code nodes of this project and this component are converted.
                        If IsSourceCode(scn.NodeType) AndAlso scn.MLProject Is MLProject AndAlso scn.ComponentName = NName Then

                            Dim stringId = scn.StringId
                            Dim flf As clsSourceNode = TryCast(scn, clsSourceNode)

                            scn.NodeType = enumNodeType.ntSourceCodeStringEnabled

                            ' Only the statement span is re-parsed. IndexOnLine then picks the
                            ' matching string among those found in that statement.
                            Dim TextLine As New MyCodeBuffer(Txt, flf.ParserInfo.StartOfStatement, flf.ParserInfo.EndOfStatement)
                            SourceParser.Parse(TextLine, MLProject, fl, False, Nothing, Nothing)

                            Dim msi = SourceParser.Item(flf.IndexOnLine)
                            scn.IsVerbatim = scn.ContainsLineBreak
                            msi.IsVerbatim = scn.ContainsLineBreak

                            ' The ml_string call is inserted directly into the text buffer using
                            ' the node's string id.
                            Await QuickInsertMlStringAsync(msi, stringId, Txt, Nothing)

                            If AddInSettings.CacheAdditionalInformation Then
                                MLProject.FindBySourceScanID(flf.SourceScanID).SetNamedResourceNull()
                            End If


                        End If
                    Next
                    ' Only C# projects get the using directive check, after all strings in the
                    ' file are converted.
                    If MLProject.ProgrammingLanguage = enumProgrammingLanguage.clCSharp Then

                        ' nun sind alle Stellen fertig umgewandelt
                        Await CheckForUsingMultiLangUsingTextDocumentAsync(item)
                    End If
                    ' The buffer is saved conditionally once per file, after all of its edits.
                    Txt.SaveConditional()
                End Using
            End If
        Next



        'Named Resources entfernen
        '***********************************

        Dim namedResourcesRow = FindComponentInResourcesTreeByInternalName(MLProject, MLProject.FileForNamedResources)
        ' Either lookup may return Nothing, and each use below is guarded separately.
        Dim namedResources = MLProject.FormsAndControls.FindByInternalName(MLProject.FileForNamedResources)

        For Each NName In foundfiles3
            ' The resource is deleted by its last dot segment; for example "A.B.Text1" gives
            ' "Text1".
            Dim elements = NName.Split(DelimiterDot)

            Dim lr = elements.GetUpperBound(0)
            Dim shortName = elements(lr)
            If Not namedResources Is Nothing Then
                namedResources.DeleteResource(shortName)
            End If

            ' The property entry is removed by the full name, not the short name.
            Await MLProject.ProjectInfo.RemoveSinglePropertyAsync(MLProject.FileForNamedResources, NName)

            If Not namedResourcesRow Is Nothing Then

                ' The matching grid row is searched recursively and removed so the tree matches
                ' the deleted resources.
                Dim FoundFlatFE = FindNodeWithFullNameRecursive(namedResourcesRow.Nodes, NName)
                If Not FoundFlatFE Is Nothing Then
                    namedResourcesRow.Nodes.Remove(FoundFlatFE)
                End If

            End If
        Next

        ' Properties are saved once, after all removals.
        Await MLProject.ProjectInfo.SavePropertiesAsync

        'Ressourcen speichern
        '***********************************


        Await StoreDirtyResourcesAsync(rnodes, MLProject)


        ' Scan results are saved only when additional information is cached, matching the
        ' SetNamedResourceNull calls above.
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults()
        End If

    End Function

End Class
