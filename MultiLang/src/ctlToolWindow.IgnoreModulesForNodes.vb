Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SQLite
Imports System.Runtime.InteropServices

Imports DocumentFormat.OpenXml.Presentation

Imports EnvDTE

Imports EnvDTE80

Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop

Imports MultiLangCommon.clsProjectFilesResults

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Marks or unmarks <see cref="Nodes"/> respectively as a ignored module.
    ''' </summary>
    ''' <param name="IgnoreModule">Specifies whether to ignore or unignore the modules.</param>
    Private Async Function IgnoreModulesForNodesAsync(IgnoreModule As Boolean, Nodes As List(Of clsLanguageGridRow)) As Task

        ' Await is not allowed inside a Catch block in VB, so the exception is kept here and
        ' reported after the Try.
        Dim caughtEx As Exception = Nothing
        Try
            '   write into "options" of DB
            Dim AllProjects As HashSet(Of MultiLangProject.ProjectInfoEx) = Nodes.Select(Function(x) x.MLProject).ToHashSet

            For Each prj In AllProjects

                ' increment update counter
                prj.ProjectInfo.IncrementBulkUpdate()

                ' The HashSet makes sure a file selected through several nodes is processed only
                ' once.
                Dim Files As HashSet(Of clsFile) = Nodes.Where(Function(x) x.MLProject Is prj).Where(Function(x) x.File IsNot Nothing).Select(Function(x) x.File).ToHashSet()

                '   Als ignorierte Module markieren
                '   siehe AddDocument
                Dim Components As HashSet(Of clsFormOrControl) = Files.Where(Function(x) x.ParentFOC IsNot Nothing).Select(Function(x) x.ParentFOC).ToHashSet

                ' form/control files are always in Components
                For Each comp In Components
                    ' Both files of a form or control are added, so selecting one of them ignores
                    ' or includes the whole component. AddNonNull skips a file that does not
                    ' exist.
                    Files.AddNonNull(comp.MainFile)
                    Files.AddNonNull(comp.SecondaryFile)
                Next

                For Each FileInfo In Files
                    '   Als ignorierte Module markieren
                    Dim InternalName As String = FileInfo.InternalName
                    ' Files already in the requested state are skipped, so no duplicate marker is
                    ' inserted and nothing is written again.
                    If prj.ProjectInfo.IsIgnoredModule(FileInfo.InternalName) = IgnoreModule Then Continue For
                    Await prj.ProjectInfo.IgnoreModuleAsync(InternalName, IgnoreModule)

                    'Change Symbol in the Nodes, gegen böse Exception in Dispose (mutating collection...)

                    Dim TreeNodes As New HashSet(Of clsLanguageGridRow)

                    'Check if Internal Name in Controls tree
                    TreeNodes.AddNonNull(FindComponentInControlsTreeByInternalName(prj, InternalName))

                    'Check if Internal Name in Source tree
                    TreeNodes.AddNonNull(FindComponentInSourceTreeByInternalName(prj, InternalName))

                    'Check if Internal Name in Resources tree
                    TreeNodes.AddNonNull(FindComponentInResourcesTreeByInternalName(prj, InternalName))

                    If IgnoreModule Then
                        For Each mlNode In TreeNodes
                            mlNode.ImageIndex = 93
                            ' Hiding ignored nodes depends on the setting; including them again
                            ' below always makes them visible.
                            mlNode.IsHidden = modGlobal.AddInSettings.HideIgnoredModules
                        Next

                    Else
                        Dim CompImage As enumToolbarImages
                        If FileInfo.ParentFOC IsNot Nothing Then
                            Select Case FileInfo.ParentFOC.UiType
                                Case MultiLangCommon.enumFormOrControl.Control, MultiLangCommon.enumFormOrControl.WpfUserControl
                                    CompImage = enumToolbarImages.tiControl
                                Case MultiLangCommon.enumFormOrControl.Form, MultiLangCommon.enumFormOrControl.Window
                                    CompImage = enumToolbarImages.tiForm
                                Case MultiLangCommon.enumFormOrControl.WebPage
                                    CompImage = enumToolbarImages.tiWebPage
                                Case MultiLangCommon.enumFormOrControl.WebControl
                                    CompImage = enumToolbarImages.tiWebControl
                                Case MultiLangCommon.enumFormOrControl.MasterPage
                                    CompImage = enumToolbarImages.tiMasterPage
                                ' Unknown UI types get the same folder icon as files without a
                                ' form or control.
                                Case Else
                                    CompImage = enumToolbarImages.tiClosedFolder
                            End Select
                        Else
                            CompImage = enumToolbarImages.tiClosedFolder
                        End If

                        For Each MLNode In TreeNodes
                            MLNode.ImageIndex = CompImage
                            MLNode.IsHidden = False
                        Next

                    End If

                    ' add header comment (the "ml ignore" tag) if not exists

                    ' CodeFileManager needs to load/reload
                    Dim _sdoc As Microsoft.CodeAnalysis.Document = prj.RoslynProject?.Documents.FirstOrDefault(Function(x) String.Equals(x.FilePath, FileInfo.FullPath, StringComparison.InvariantCultureIgnoreCase))

                    ' A file without a Roslyn document only gets the database flag and the icon
                    ' change, not the marker in the code.
                    If _sdoc IsNot Nothing Then
                        Dim _tree As Microsoft.CodeAnalysis.SyntaxTree = Await _sdoc.GetSyntaxTreeAsync
                        Dim _root As SyntaxNode = _tree.GetRoot

                        ' The marker is inserted or removed only when its presence differs from
                        ' the requested state.
                        Dim _mlhidefileExists As Boolean = _RoslynUtil.Locate_MLHIDEFILE(FileInfo.RoslynLanguageName, _tree, _root)

                        If IgnoreModule Then
                            If Not _mlhidefileExists Then
                                Dim _nroot As SyntaxNode = _RoslynUtil.Insert_MLHIDEFILE(FileInfo.RoslynLanguageName, _root)
                                Dim _trySetApplied = Await MultiLangServices.GlobalService.TryApplyChangesAsync(_sdoc.WithSyntaxRoot(_nroot))
                            End If
                        Else
                            If _mlhidefileExists Then
                                Dim mlRoot As SyntaxNode = _RoslynUtil.Remove_MLHIDEFILE(FileInfo.RoslynLanguageName, _tree, _root)
                                Dim _trySetApplied = Await MultiLangServices.GlobalService.TryApplyChangesAsync(_sdoc.WithSyntaxRoot(mlRoot))
                            End If
                        End If
                    End If

                    ' Files of a form or control are rescanned once per component after this loop,
                    ' not once per file.
                    If FileInfo.ParentFOC IsNot Nothing Then Continue For

                    ' this updates the module finder and the text changes + components, languageStates, controlTexts and cliTexts if not already done by updating _mlhidefileExists

                    '  after marking all files now walk over all components if the file is not in any component update only the file

                    Dim ChangedComp As clsLanguageGridRow = Await RescanSourceSingleComponentAsync(FileInfo)


                    ' The rescan can return Nothing; the parent is expanded only for a visible
                    ' node.
                    If ChangedComp IsNot Nothing Then
                        ' Refresh problematic, caused bx collection modification. Doing this outside fixes this issue.
                        If Not ChangedComp.IsHidden Then ChangedComp.ExpandParent()

                    End If

                Next
                ' Components are rescanned after all their files are marked, so each one is
                ' scanned once with both files updated.
                For Each _fic In Components
                    Await RescanSingleComponentAsync(_fic)
                Next

                ' This pairs with IncrementBulkUpdate at the start of each project.
                Await prj.ProjectInfo.DecrementBulkUpdateAsync
                ' Scan results are saved only when caching is enabled, and only after the bulk
                ' update has ended.
                If modGlobal.AddInSettings.CacheAdditionalInformation Then prj.SaveSourceScanResults()
            Next

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function


End Class
