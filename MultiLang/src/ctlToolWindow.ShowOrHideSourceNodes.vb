' Hides or shows the source-code locations of the given grid rows, working through them project by
' project and then file by file. Before editing a file, the line numbers of its rows are
' corrected, and any change this makes to the selection is recorded. Files with a matching Roslyn
' document are edited through a syntax tree and applied to the workspace. Other files are edited
' through a text view wrapper, with separate handling for code files and Razor files.
Imports System.ComponentModel
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports MultiLangCS
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged


#Region "Hide/Show in Source Code Handling"

#Region "Roslyn based implementation"


    Friend Async Function ShowOrHideSourceNodesAsync(NewHiddenState As Boolean, _
                                          Nodes As List(Of clsLanguageGridRow), _
                                          ReselectNodes As Boolean, _
                                          HideMode As enumHideInSourceCode) As Task

        ' The info dialog appears only when hiding, only while the setting allows it, and only
        ' once per instance, because the flag is set after it is shown; the switch to the main
        ' thread comes first because a form is displayed.
        If NewHiddenState AndAlso Not MLHideInformationShown AndAlso GeneralSettings.ShowMLHideInfo Then

            Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync

            Using Dlg = New frmHidingTextsInfo
                Dlg.ShowInfo()
            End Using
            MLHideInformationShown = True
        End If

        Dim SelectionChanged As Boolean = False

        ' Sorting here fixes the order in which every later loop visits the rows; the Razor loop
        ' walks this sorted list from its end.
        Nodes.Sort(AddressOf clsLanguageGridRow.CompareSortKeys)
        Dim MLProjects = (From Node In Nodes _
                      Select Node.MLProject).ToHashSet

        For Each MLProject In MLProjects

            Dim SelectedNodes = From Node In Nodes _
              Where Node.MLProject Is MLProject
            ' Component names are used as internal file names, and the set removes duplicates so
            ' each file is processed once per project.
            Dim SelectedFileNames As HashSet(Of String) = (From Node In SelectedNodes _
                  Select Node.ComponentName).ToHashSet  'remove doub

            ' Nodes.Count counts the rows of all projects, not only the rows of this one.
            Log($"Hidden={NewHiddenState} for {Nodes.Count} node(s) in {SelectedFileNames.Count} source files")

            For Each FileName In SelectedFileNames

                Dim SelectedFile = Await (MLProject.FormsAndControls.Files.FindByInternalName(FileName))
                ' A file that cannot be found is skipped without any message.
                If SelectedFile Is Nothing Then Continue For
                Log($"Processing {FileName}")
                Dim pit = SelectedFile.Pit

                Dim Project As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
                Dim Document As Microsoft.CodeAnalysis.Document = Nothing
                If Project IsNot Nothing Then
                    ' The document is matched to the project item by a case-insensitive name
                    ' comparison, and the first match wins; without a Roslyn project or a match,
                    ' the text view path below is used.
                    Document = (From Doc In Project.Documents
                                 Where [String].Compare(Doc.Name, SelectedFile.Pit.Name, True) = 0).FirstOrDefault
                End If
                If Document Is Nothing Then
                    ' The item is checked out before the text view edits it.
                    Call modGlobal.CheckOutProjectItem(pit)
                    Using TextView = New TextViewWrapper(SelectedFile.Pit, False)
                        If SelectedFile.CodeFile Then

                            ' A true result from the correction means the selection changed, and
                            ' it is OR-ed into the flag that drives reselection at the end.
                            Dim SelectionChanged2 = Await LineNumberCorrectMultipleAsync(Nodes, MLProject, FileName, TextView, SelectedFile, True)
                            If SelectionChanged2 Then SelectionChanged = True

                            For Each MLRow In Nodes
                                If _
                                    MLRow.MLProject Is MLProject AndAlso _
                                    MLRow.ComponentName = FileName AndAlso _
                                    Not MLRow.IsHiddenBlock AndAlso _
                                    IsSourceCode(MLRow.NodeType) AndAlso IsTranslatable(MLRow.NodeType) Then
                                    Await ShowOrHideSourceNodeCoreAsync(NewHiddenState, MLRow, TextView, SelectedFile, HideMode)
                                End If
                            Next
                        ElseIf SelectedFile.RazorFile Then
                            Await LineNumberCorrectRazorMultipleAsync(Nodes, MLProject, FileName, TextView, SelectedFile)
                            ' Only disabled Razor code-string rows of this project and file are
                            ' handled here, visited from the end of the sorted list back to its
                            ' start.
                            For idx = Nodes.Count - 1 To 0 Step -1
                                Dim MLRow = Nodes(idx)
                                If MLRow.NodeType = enumNodeType.ntRazorCodeStringDisabled AndAlso _
                            MLRow.MLProject Is MLProject AndAlso MLRow.ComponentName = FileName Then
                                    Await ShowOrHideRazorNodeCoreAsync(NewHiddenState, MLRow, TextView)
                                End If
                            Next
                        End If
                        ' Runs once per file, after all of its rows are processed, while the
                        ' wrapper is still open.
                        TextView.SaveConditional()
                    End Using
                Else
                    Dim SyntaxTree = Await Document.GetSyntaxTreeAsync
                    Dim SyntaxRoot = SyntaxTree.GetRoot
                    Dim SourceText = Await Document.GetTextAsync

                    Dim SelectionChanged2 = Await LineNumberCorrectMultipleRoslynAsync(Nodes, MLProject, FileName, SelectedFile, SyntaxTree, SyntaxRoot, SourceText, True)
                    If SelectionChanged2 Then SelectionChanged = True

                    Project = MLProject.RoslynProject
                    ' The project and document are read again so the editor is built on the
                    ' current document rather than on the one found before line-number correction.
                    Document = (From Doc In Project.Documents
                                     Where [String].Compare(Doc.Name, SelectedFile.Pit.Name, True) = 0).FirstOrDefault
                    Dim Editor = Await DocumentEditor.CreateAsync(Document)
                    ' Old-to-new trivia pairs are collected here by each row's edit and applied in
                    ' one pass below.
                    Dim TriviaReplacements As New Dictionary(Of SyntaxTrivia, SyntaxTrivia)
                    For Each MLRow In Nodes
                        If _
                            MLRow.MLProject Is MLProject AndAlso _
                            MLRow.ComponentName = FileName AndAlso _
                            Not MLRow.IsHiddenBlock AndAlso _
                            IsSourceCode(MLRow.NodeType) AndAlso IsTranslatable(MLRow.NodeType) Then

                            ShowOrHideUsingRoslyn(NewHiddenState, HideMode, MLRow, SelectedFile.RoslynLanguageName,
                                           Document, Editor, TriviaReplacements)
                        End If
                    Next

                    ' Double-bracket hiding uses the editor's changed root; every other mode
                    ' instead applies the collected trivia replacements to the original root.
                    Dim NewSyntaxRoot = If(HideMode = enumHideInSourceCode.HideWithDoubleBrackets,
                                           Editor.GetChangedRoot,
                                           _RoslynUtil.ProcessTriviaReplacementList(SelectedFile.RoslynLanguageName,
                                           Editor.OriginalRoot, TriviaReplacements))
                    Await GlobalService.TryApplyChangesAsync(Document.WithSyntaxRoot(NewSyntaxRoot))
                End If

            Next
            ' Scan results are saved once per project, after all of its files are done.
            If AddInSettings.CacheAdditionalInformation Then
                MLProject.SaveSourceScanResults
            End If
        Next

        ' Reselection clears the grid and selects every row in Nodes, across all projects, but
        ' only if the caller asked for it and a correction changed the selection.
        If SelectionChanged AndAlso ReselectNodes Then
            tgvSourceGlobal.ClearSelection()
            For Each Row In Nodes
                Row.Selected = True
                Log($"Selecting node: {Row.Name}")
            Next
        End If
        Log($"Finished: Hidden={NewHiddenState} for {Nodes.Count} node(s)")

    End Function

#End Region

#End Region


End Class
