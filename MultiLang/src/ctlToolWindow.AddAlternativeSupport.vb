' Adds alternative localisation support to each form or user control with a designer, by editing
' its user code file. Roslyn is used when the project has a document whose path matches that file;
' otherwise EnvDTE code-model editing through a text view is used. Both routes make two edits in
' order: first the update-controls code, then the call to it. The second edit is always built from
' the result of the first. A progress bar counts one step per designer item, and the projects list
' is shown again even if an edit throws.
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLang.CodeModelExtensions
Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    Private Async Function AddAlternativeSupportAsync(ByVal MLProject As MultiLangProject.ProjectInfoEx) As Task
        Try
            ShowProgressBar()
            ' The maximum equals WithDesignerCount, and the loop steps once per item, so the bar
            ' ends full.
            InitProgressBar(MLProject.FormsAndControls.WithDesignerCount, ml_string(1385, "Initialising alternative support"))
            Await SetLocalizableAllAsync(MLProject, False)

            For Each formOrControl As clsFormOrControl In MLProject.FormsAndControls.WithDesigner
                Dim userCodeFile = formOrControl.UserCodeFile
                If userCodeFile IsNot Nothing Then
                    'Roslyn code
                    Dim roslynProject As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
                    Dim doc As Microsoft.CodeAnalysis.Document = Nothing
                    If roslynProject IsNot Nothing Then
                        ' Compares FilePath, or Name when FilePath is Nothing, with String.Equals,
                        ' which is case-sensitive; a path differing only in case finds nothing and
                        ' takes the EnvDTE branch.
                        doc = roslynProject.Documents.FirstOrDefault(Function(d) If((If(d.FilePath, d.Name) IsNot Nothing), (If(d.FilePath, d.Name)).Equals(userCodeFile.FullPath), False))
                    End If
                    If doc IsNot Nothing Then
                        ' Ref wrappers carry results out of the awaited helpers, because Async
                        ' functions cannot take ByRef parameters.
                        Dim methodName As New Ref(Of String)(CStr(Nothing))
                        Dim callAdded As New Ref(Of Boolean)(False)
                        Dim className As New Ref(Of String)(CStr(Nothing))

                        Dim root As SyntaxNode
                        Dim classNode As SyntaxNode

                        Dim editor As DocumentEditor = Await DocumentEditor.CreateAsync(doc, Nothing)
                        ' Also fills className, which is later passed to
                        ' AddCallToUpdateControlsWithRoslyn.
                        classNode = Await _RoslynUtil.FormControlPageClassAsync(userCodeFile.RoslynLanguageName, doc, className, Nothing, Nothing)
                        Await modCodeModel.AddMlUpdateControlsWithRoslyn(editor, classNode, formOrControl)
                        root = editor.GetChangedRoot()

                        ' Only nodes carrying Formatter.Annotation are reformatted; the rest of
                        ' the file keeps its layout.
                        root = Formatter.Format(root, Formatter.Annotation, GlobalService.VSWorkspace, Nothing, Nothing)
                        doc = doc.WithSyntaxRoot(root)
                        Dim updateApplied As Boolean = Await GlobalService.TryApplyChangesAsync(doc)

                        ' Roslyn snapshots are immutable, so the document is looked up again;
                        ' editing the old one would drop the change just applied.
                        roslynProject = MLProject.RoslynProject
                        doc = roslynProject.Documents.FirstOrDefault(Function(d) If((If(d.FilePath, d.Name) IsNot Nothing), (If(d.FilePath, d.Name)).Equals(userCodeFile.FullPath), False))

                        editor = Await DocumentEditor.CreateAsync(doc, Nothing)
                        classNode = Await _RoslynUtil.FormControlPageClassAsync(userCodeFile.RoslynLanguageName, doc, className, Nothing, Nothing)
                        Await modCodeModel.AddCallToUpdateControlsWithRoslyn(editor, classNode, className.Value, formOrControl, methodName, callAdded)
                        root = editor.GetChangedRoot()

                        root = Formatter.Format(root, Formatter.Annotation, GlobalService.VSWorkspace, Nothing, Nothing)
                        doc = doc.WithSyntaxRoot(root)
                        Dim callApplied As Boolean = Await GlobalService.TryApplyChangesAsync(doc)

                        Await modCodeModel.CheckForUsingMultiLangUsingRoslyn(formOrControl)
                    Else
                        Dim pit As ProjectItem = formOrControl.UserCodePit
                        Using tvw As New TextViewWrapper(pit, False)
                            Using classArray As New clsClassArray(pit)
                                Dim classElement As CodeElement = classArray.FormControlPageClass()
                                Await modCodeModel.AddMlUpdateControlsProjectItemExAsync(tvw, formOrControl, classElement)
                            End Using
                            ' A fresh class array is built so the lookup sees the code inserted by
                            ' the first edit.
                            Using classArray As New clsClassArray(pit)
                                Dim classElement As CodeElement = classArray.FormControlPageClass()
                                Await modCodeModel.AddCallToUpdateControlsProjectItemAsync(tvw, pit, classElement)
                            End Using
                            tvw.SaveConditional()
                        End Using
                    End If
                End If
                ' Runs for items without a user code file too, keeping the count aligned with the
                ' maximum.
                modProgress.IncrementProgressBar()
            Next
        Finally
            ShowProjectsList()
        End Try
    End Function
End Class
