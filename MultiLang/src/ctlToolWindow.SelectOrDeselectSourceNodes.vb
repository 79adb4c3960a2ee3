' Selects or deselects grid rows for translation by editing the source files they point into, then
' stores the changed resources. Rows are grouped by project and then by file, and each file takes
' one of three paths. Code files with a Roslyn document are edited through one shared
' DocumentEditor and applied once. Other code files are edited through a text view wrapper. Razor
' files get a localizer injected and replace code added. Each project's translation store and
' project info stay in bulk update mode between the increment and decrement calls, both on the
' normal path and on the early returns.
Option Explicit On
Option Infer On
Option Strict On

Imports System.ComponentModel
Imports System.Security
Imports System.Windows.Forms
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.Threading
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangCommon.Win.Forms
Imports MultiLangControls
Imports MultiLangControls.LanguageGrid
Imports MultiLangControls.ViewModel.Grid.Models
Imports MultiLangProject
Imports MultiLangProject.Interfaces
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUtil
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' NewState True selects the rows and False deselects them. Nodes is sorted in place, so the
    ''' caller's list comes back reordered. Rows may belong to several projects and files.
    ''' </summary>
    Friend Async Function SelectOrDeselectSourceNodesAsync(NewState As Boolean, Nodes As List(Of clsLanguageGridRow), ReselectNodes As Boolean, Optional AttribEncoding As Boolean = False) As Task
        'Select or deselect source nodes, correcting line numbers and adding xNamespace or xLanguageSKD.<Proj>
        Dim Changed As Boolean
        Dim Projects As HashSet(Of ProjectInfoEx)
        Dim Files As HashSet(Of String)

        Changed = False
        'Sort branch from deepest level to the top level
        Nodes.Sort(AddressOf clsLanguageGridRow.CompareSortKeys)

        ' Only translatable node types decide which projects are visited, and the HashSet drops
        ' duplicates. For an empty list, or one with no translatable rows, nothing is edited,
        ' Changed stays False and only the final log line is written.
        Projects = Nodes.Where(Function(x) IsTranslatable(x.NodeType)).Select(Function(x) x.MLProject).ToHashSet

        For Each Project In Projects
            ' Each increment here is matched by the decrements after the file loop or by the ones
            ' before an early Return; a new exit path must decrement both as well.
            Project.TranslationStore.IncrementBulkUpdate()
            Project.ProjectInfo.IncrementBulkUpdate()

            ' The files come from every row of this project, not only the translatable ones.
            ' Components whose file is not found are skipped at the Nothing check below.
            Files = Nodes.Where(Function(x) x.MLProject Is Project).Select(Function(x) x.ComponentName).ToHashSet
            ' Nodes.Count is the total over all projects, not the count for this project.
            Log($"Set={NewState} for {Nodes.Count} node(s) in {Files.Count} source files")

            For Each Component In Files
                Dim FileInfo As clsFile
                Dim VBFunctions As clsFileCodeInfo
                Dim Pit As EnvDTE.ProjectItem
                Dim RoslynProject As Microsoft.CodeAnalysis.Project
                Dim RoslynDocument As Document
                Dim GridRowRoot As clsLanguageGridRow
                Dim SyntaxTree As SyntaxTree
                Dim SyntaxRoot As SyntaxNode
                Dim SourceText As Microsoft.CodeAnalysis.Text.SourceText
                Dim ProjectIsDirty As Boolean
                Dim Editor As DocumentEditor

                FileInfo = Await ProjectInfoExtensions.FormsAndControls(Project).Files.FindByInternalName(Component)

                If FileInfo IsNot Nothing Then
                    Pit = FileInfo.Pit
                    VBFunctions = Nothing
                    Log($"Processing {Component}")

                    If FileInfo.CodeFile Then
                        RoslynProject = ProjectInfoExtensions.RoslynProject(Project)
                        RoslynDocument = Nothing
                        If RoslynProject IsNot Nothing Then
                            ' Documents are matched by file name only, and the first match is
                            ' taken.
                            RoslynDocument = RoslynProject.Documents.FirstOrDefault(Function(x) x.Name = IO.Path.GetFileName(FileInfo.FullPath))
                        End If

                        If RoslynDocument IsNot Nothing Then
                            GridRowRoot = FindComponentInSourceTreeByRelativeName(Project, FileInfo.RelativePath)
                            SyntaxTree = Await RoslynDocument.GetSyntaxTreeAsync()
                            SyntaxRoot = SyntaxTree.GetRoot()
                            SourceText = Await RoslynDocument.GetTextAsync

                            ' VB's Or does not short-circuit, so the correction runs even when
                            ' Changed is already True.
                            Changed = Changed Or Await LineNumberCorrectMultipleRoslynAsync(Nodes, Project, Component, FileInfo, SyntaxTree, SyntaxRoot, SourceText, True)

                            'Refresh RoslynDocument
                            RoslynProject = ProjectInfoExtensions.RoslynProject(Project)
                            ' Roslyn documents are immutable snapshots, so the document is fetched
                            ' again after the correction, which may have applied edits, and the
                            ' editor is built on the current one.
                            RoslynDocument = RoslynProject.Documents.FirstOrDefault(Function(x) x.Name = IO.Path.GetFileName(FileInfo.FullPath))
                            Editor = Await DocumentEditor.CreateAsync(RoslynDocument)

                            ' Async functions cannot take ByRef parameters, so these Ref wrappers
                            ' let each per-node call pass results to the next node. The last two
                            ' flags are combined over all nodes and used once in the namespace
                            ' step.
                            Dim FoundRoslynLanguageName As Ref(Of String) = New Ref(Of String)(Nothing)
                            Dim AddAnyGridRow As Ref(Of Boolean) = New Ref(Of Boolean)(False)
                            Dim RequireMultilangNamespace As Ref(Of Boolean) = New Ref(Of Boolean)(False)

                            For Each Node In Nodes
                                If IsSourceCode(Node.NodeType) AndAlso Node.MLProject Is Project AndAlso Node.ComponentName = Component Then
                                    ' A False result returns from the whole method at once, so
                                    ' the remaining nodes, files and projects and the
                                    ' reselection are skipped; the bulk updates are closed and
                                    ' the store done first.
                                    If Not Await SelectOrDeselectRoslynNodeCoreAsync(NewState, GridRowRoot, DirectCast(Node, clsSourceNode), FileInfo, RoslynProject, RoslynDocument, SyntaxTree, SyntaxRoot, SourceText, Editor, FoundRoslynLanguageName, AddAnyGridRow, RequireMultilangNamespace) Then
                                        Await Project.TranslationStore.DecrementBulkUpdateAsync
                                        Await Project.ProjectInfo.DecrementBulkUpdateAsync
                                        Await StoreDirtyResourcesAsync(Nothing, Project)
                                        Return
                                    End If
                                End If
                            Next
                            ' The root taken from the editor holds every per-node edit plus the
                            ' namespace logic, and is applied to the workspace in one call below.
                            SyntaxRoot = Await NewRootWithNamespaceLogicAsync(FileInfo.RoslynLanguageName, Project, RoslynDocument, Editor, AddAnyGridRow.Value, RequireMultilangNamespace.Value)

                            Await GlobalService.TryApplyChangesAsync(RoslynDocument.WithSyntaxRoot(SyntaxRoot))

                            ' Attribute classes are inserted only when selecting, and only after
                            ' the file's changes have been applied.
                            If NewState Then
                                For Each Node In Nodes
                                    If IsSourceCode(Node.NodeType) AndAlso Node.MLProject Is Project AndAlso Node.ComponentName = Component Then
                                        Await InsertAttributeClassesRoslynAsync(DirectCast(Node, clsSourceNode), FileInfo)
                                    End If
                                Next
                            End If
                        Else
                            ' Managed projects rebuild the code info from the file code model each
                            ' time. Other projects reuse a cached entry keyed by the lowercased
                            ' file name, or use an empty instance if none is cached.
                            If Project.ManagedCode Then
                                VBFunctions = New clsFileCodeInfo
                                Await VBFunctions.InitFromFileCodeModel(Project, FileInfo.Pit)
                            Else
                                Dim FileName As String = Pit.FileNames(0).ToLower
                                If ProjectInfoExtensions.FuntionsInSourceFile(Project).ContainsKey(FileName) Then
                                    VBFunctions = ProjectInfoExtensions.FuntionsInSourceFile(Project).Item(FileName)
                                End If
                                If VBFunctions Is Nothing Then
                                    VBFunctions = New clsFileCodeInfo
                                End If
                            End If

                            Using TVW As New TextViewWrapper(Pit, False)
                                ' Without a start point the whole file is skipped: its rows stay
                                ' unchanged and nothing is saved.
                                If TVW.StartTextPoint Is Nothing Then
                                    Log("Skipping nodes in {0}, because StartPoint=NULL", FileInfo.InternalName)
                                Else
                                    If FileInfo.CodeFile Then
                                        'Not HTML, XML or CSHTML file
                                        Changed = Changed Or Await LineNumberCorrectMultipleAsync(Nodes, Project, Component, TVW, FileInfo, True)

                                        ' The counter starts at zero for each file and is shared
                                        ' by every node call on that file.
                                        Dim TextLinesAddedPerFilename As Ref(Of Int32) = New Ref(Of Int32)(0)
                                        For Each Node In Nodes
                                            If IsSourceCode(Node.NodeType) AndAlso Node.MLProject Is Project AndAlso Node.ComponentName = Component Then
                                                If Not Await SelectOrDeselectSourceNodeCoreAsync(NewState, DirectCast(Node, clsSourceNode), TVW, FileInfo, VBFunctions, TextLinesAddedPerFilename) Then
                                                    Await Project.TranslationStore.DecrementBulkUpdateAsync
                                                    Await Project.ProjectInfo.DecrementBulkUpdateAsync
                                                    Await StoreDirtyResourcesAsync(Nothing, Project)
                                                    Return
                                                End If
                                            End If
                                        Next

                                        If NewState Then
                                            ' The VB namespace check runs only for MLString or
                                            ' Windows Store projects. The C++ include check runs
                                            ' only when no precompiled header is used.
                                            If Project.ProgrammingLanguage = enumProgrammingLanguage.clVisualBasic AndAlso (Project.SourceCodeSupport = enumSourceCodeSupport.MLString OrElse Project.WindowsStoreApp) Then
                                                Await CheckForUsingMultiLangUsingTextDocumentAsync(Pit)
                                            End If

                                            If Project.ProgrammingLanguage = enumProgrammingLanguage.clCpp AndAlso Not Project.UsesPreCompiledHeader Then
                                                Await CheckForInclude_MlString_dot_hAsync(TVW)
                                            End If
                                        End If

                                        TVW.SaveConditional()
                                    End If
                                End If
                            End Using
                        End If
                    ElseIf FileInfo.RazorFile Then
                        'Razor file
                        Using TVW As New TextViewWrapper(Pit, False)
                            If TVW.StartTextPoint Is Nothing Then
                                Log("Skipping nodes in {0}, because StartPoint=NULL", FileInfo.InternalName)
                            Else
                                ' The localizer is injected only when selecting in a
                                ' StringLocalizer project, and only if the file has none yet.
                                ' Setting RazorLocalizer afterwards stops a second injection.
                                If NewState AndAlso Project.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                                    Await CheckForLocalisationServicesRoslyn(Project)
                                    If FileInfo.RazorLocalizer.IsNullOrEmpty Then
                                        Dim EditPoint = TVW.StartEditPoint
                                        If EditPoint.GetLines(1, 2).Trim = "@page" Then EditPoint.LineDown()
                                        Await TVW.InsertLineAsync(EditPoint, "@inject IViewLocalizer Localizer;")
                                        EditPoint = Nothing
                                        Dim LinesAdded As Integer = 1
                                        LinesAdded += Await CheckForUsingNamespaceAsync(TVW, "Microsoft.AspNetCore.Mvc.Localization", Project, FileInfo.ProgLang)
                                        FileInfo.RazorLocalizer = "Localizer"

                                        ' The rows are shifted before the Razor line correction
                                        ' below, so that the correction starts from positions that
                                        ' already count the inserted lines.
                                        MoveNodesDown(Project, FileInfo, LinesAdded)
                                    End If
                                End If

                                Await LineNumberCorrectRazorMultipleAsync(Nodes, Project, Component, TVW, FileInfo)
                                ' This starts True so that, when the file has no Razor rows, the
                                ' replace loop does nothing but the resource namespace using is
                                ' still added on select.
                                ProjectIsDirty = True
                                For Each Node In Nodes
                                    If IsRazor(Node.NodeType) AndAlso Node.MLProject Is Project AndAlso Node.ComponentName = Component Then
                                        ' The first row whose string ID fails stops the loop and
                                        ' skips the replace code for the whole file. Unlike the
                                        ' code branch, the method does not return.
                                        ProjectIsDirty = Await FindOrCreateStringIDAsync(Node)
                                        If Not ProjectIsDirty Then Exit For
                                    End If
                                Next
                                If ProjectIsDirty Then
                                    'Add Replace code to ends of razor nodes, from bottom to top of file
                                    For I = Nodes.Count - 1 To 0 Step -1
                                        Dim Node = Nodes(I)
                                        If IsRazor(Node.NodeType) AndAlso Node.MLProject Is Project AndAlso Node.ComponentName = Component Then
                                            ' A False result stops the remaining rows of this
                                            ' file, but the file is still saved.
                                            ProjectIsDirty = Await SelectOrDeselectRazorNodeCoreAsync(NewState, Node, TVW, FileInfo)
                                            If Not ProjectIsDirty Then Exit For
                                        End If
                                    Next
                                    If NewState Then
                                        ' The using goes in at the top of the view, so its nodes move down by the lines added.
                                        MoveNodesDown(Project, FileInfo, Await ProjectInfoExtensions.CheckForUsingResourceNamespaceAsync(Project, FileInfo))
                                    End If
                                End If

                                TVW.SaveConditional()
                            End If
                        End Using
                    End If
                End If
            Next ' Component
            ' This is the normal end of each project: the bulk updates are closed, dirty resources
            ' stored, the case check run, and the scan results cached if the setting allows.
            Await Project.TranslationStore.DecrementBulkUpdateAsync
            Await Project.ProjectInfo.DecrementBulkUpdateAsync
            Await StoreDirtyResourcesAsync(Nothing, Project)
            ProjectInfoExtensions.CheckForInconsistentCase(Project)
            If AddInSettings.CacheAdditionalInformation Then ProjectInfoExtensions.SaveSourceScanResults(Project)
        Next ' Project

        ' Changed is set only by the two code-file line corrections; the Razor correction's result
        ' is not used. Reselection therefore happens only when a code file's line numbers changed
        ' and the caller asked for it.
        If Changed Then
            If ReselectNodes Then
                ' The whole grid selection is cleared first. Then every row in Nodes is selected
                ' again, including rows from skipped files or other projects.
                tgvSourceGlobal.ClearSelection()
                For Each Node In Nodes
                    Node.Selected = True
                    Log($"Selecting node: {Node.Name}")
                Next
            End If
        End If
        Log($"Finished: Set={NewState} for {Nodes.Count} node(s)")
    End Function

    ''' <summary>
    ''' Moves the rows of a file's component down by lines inserted above them.
    ''' </summary>
    Private Sub MoveNodesDown(Project As ProjectInfoEx, FileInfo As clsFile, LinesAdded As Integer)
        ' Only the direct child rows of the component row are shifted. A LinesAdded of zero leaves
        ' them as they are.
        Dim ComponentRow As clsLanguageGridRow = FindComponentInSourceTreeByRelativeName(Project, FileInfo.RelativePath)
        For Each GridRow As clsLanguageGridRow In ComponentRow.Nodes
            Dim SourceNode As clsSourceNode = TryCast(GridRow, clsSourceNode)
            Dim RazorNode As clsRazorNode = TryCast(GridRow, clsRazorNode)
            If SourceNode IsNot Nothing Then
                SourceNode.LineNumber += LinesAdded
            End If
            If RazorNode IsNot Nothing Then
                ' For Razor rows only the line index moves. AbsoluteIndex and CharacterIndex are
                ' kept, so a row at LineIndex 5 with LinesAdded 2 gets LineIndex 7 and the same
                ' absolute index.
                Dim OuterPos As System.Web.Razor.Text.SourceLocation = RazorNode.OuterPos
                Dim OuterEnd As System.Web.Razor.Text.SourceLocation = RazorNode.OuterEnd
                OuterPos = New System.Web.Razor.Text.SourceLocation(OuterPos.AbsoluteIndex, OuterPos.LineIndex + LinesAdded, OuterPos.CharacterIndex)
                OuterEnd = New System.Web.Razor.Text.SourceLocation(OuterEnd.AbsoluteIndex, OuterEnd.LineIndex + LinesAdded, OuterEnd.CharacterIndex)
                ' New locations are built from the old values and written back together through
                ' SetPositions.
                RazorNode.SetPositions(OuterPos, OuterEnd)
            End If
        Next
    End Sub

End Class
