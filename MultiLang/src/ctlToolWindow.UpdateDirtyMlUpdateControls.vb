' For projects with alternative support or runtime switching, regenerates the update-controls code
' of each non-WPF form or control flagged dirty, in that item's user code file. When the Roslyn
' project has a matching document, a DocumentEditor rewrites the class node, the result is
' formatted and applied to the workspace, and then a using-directive check runs. Otherwise the
' item is opened in a text view and edited through its class array before a conditional save.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.Text
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function UpdateDirtyMlUpdateControlsAsync(MLProject As ProjectInfoEx) As Task
        If MLProject.AlternativeSupport OrElse MLProject.RuntimeSwitching Then
            For Each FormOrControl In MLProject.FormsAndControls
                If FormOrControl.MlUpdateControlsDirty AndAlso Not IsWPF(FormOrControl.UiType) Then
                    Dim pit As EnvDTE.ProjectItem = FormOrControl.UserCodePit
                    ' An item without a user code project item is only logged, and the loop moves
                    ' on.
                    If pit Is Nothing Then
                        modGlobal.Log("UpdateDirtyMlUpdateControls: UserCodePit=Null for {0}", FormOrControl.InternalName)
                    Else
                        ' Paths are compared case-insensitively, and a missing Roslyn project also
                        ' yields Nothing, which selects the text-view path.
                        Dim doc = MLProject.RoslynProject?.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(FormOrControl.UserCodeFile.FullPath, StringComparison.InvariantCultureIgnoreCase))
                        If doc Is Nothing Then
                            pit.Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
                            Using Window As New TextViewWrapper(pit, False)
                                Using ClassArr As New clsClassArray(pit)
                                    Dim ControlPageCls = ClassArr.FormControlPageClass
                                    Await AddMlUpdateControlsProjectItemExAsync(Window, FormOrControl, ControlPageCls)
                                End Using
                                ' The save runs after the class array is disposed but while the
                                ' window wrapper is still open.
                                Window.SaveConditional()
                            End Using
                        Else
                            Dim docEditor As DocumentEditor = Await DocumentEditor.CreateAsync(doc)
                            ' Only the returned class node is used; the other outputs are
                            ' discarded.
                            Dim FormOrControlNode As SyntaxNode = Await _RoslynUtil.FormControlPageClassAsync(FormOrControl.UserCodeFile.RoslynLanguageName, doc, New Ref(Of String)(Nothing), Nothing, Nothing)
                            Await modCodeModel.AddMlUpdateControlsWithRoslyn(docEditor, FormOrControlNode, FormOrControl)
                            Dim newRoot As SyntaxNode = docEditor.GetChangedRoot()
                            ' Only nodes carrying the formatter annotation are reformatted, so
                            ' existing code keeps its layout.
                            newRoot = Formatter.Format(newRoot, Formatter.Annotation, GlobalService.VSWorkspace) 'used for newly generated code
                            Await GlobalService.TryApplyChangesAsync(doc.WithSyntaxRoot(newRoot))
                            ' This runs after the changes are applied, so the check sees the
                            ' updated document.
                            Await CheckForUsingMultiLangUsingRoslyn(FormOrControl)
                        End If
                    End If
                End If
            Next
        End If
    End Function

End Class
