' Reacts to a change of the selected entry in the tool window's project list. When the
' SelectProjects entry is chosen, every project in the list is prepared inactively and offered in
' a selection dialog with the active ones ticked. On OK, active projects that were unticked are
' closed and newly ticked ones are initialised in multiple-project mode. Any other entry closes
' all projects and loads the chosen one, unless it already is the only active project. Both
' methods catch every exception and report it through ShowErrorAndCleanUpAsync.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.UI
Imports stdole
Imports VSLangProj
Imports VSLangProj2
Imports VSLangProj80
Imports MultiLangDteUtil
Imports Microsoft.VisualStudio.Text
Imports MultiLangCodeParser
Imports Microsoft.Build.Evaluation
Imports System.Collections.Generic
Imports System.Data.SqlServerCe
Imports System.Threading.Tasks
Imports MultiLangProject
Imports System.Windows.Controls
Imports System.Xml.Serialization
Imports Microsoft.CodeAnalysis.Editing
Imports MultiLangCodeConvert
Imports Microsoft.VisualStudio.Workspaces

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Sub ProjectListSelectedItemChanged()

        ' Captured here and reported after the Try block, because Visual Basic does not allow
        ' Await inside a Catch block.
        Dim UnhandledEx As Exception = Nothing
        Try
            If ProjectListSelectedItem Is SelectProjects Then
                'Suche nach zusätzlichen Projekten

                Dim SearchProjects As New BindingList(Of ProjectInfoEx)()

                ' Only ProjectInfoEx entries are offered; any other kind of list entry is skipped.
                For Each ML In ProjectList
                    If TypeOf ML Is ProjectInfoEx Then
                        With CType(ML, ProjectInfoEx)
                            Await .InitInactive_Async()
                            ' Every offered project is unticked first and then the active ones are
                            ' ticked, so the dialog opens with exactly the currently active
                            ' projects selected.
                            .Selected = False
                            SearchProjects.Add(CType(ML, ProjectInfoEx))
                        End With
                    End If
                Next
                For Each ML In ActiveProjects
                    ML.Selected = True
                Next
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                Dim r As System.Windows.Forms.DialogResult
                Using NewDlg As New frmSelectProjects()
                    r = NewDlg.SelectProjects(SearchProjects)
                End Using
                If r = System.Windows.Forms.DialogResult.OK Then
                    ' Projects to close are gathered first, so ActiveProjects is not being
                    ' enumerated while they are closed.
                    Dim CloseList As New List(Of ProjectInfoEx)
                    For Each ML In ActiveProjects
                        If Not ML.Selected Then
                            CloseList.Add(ML)
                        End If
                    Next

                    For Each C In CloseList
                        Await ProjectCloseAsync(C)
                    Next

                    ' The Contains check keeps projects that stay ticked from being initialised a
                    ' second time.
                    For Each C In SearchProjects
                        If C.Selected Then
                            If Not ActiveProjects.Contains(C) Then
                                Await ProjectInitAsync(C, EnumProjectInitMode.MultipleProjects)
                            End If
                        End If
                    Next

                End If

            Else
                Dim doClose As Boolean = True
                ' For example, if A is the only active project and A is picked again, nothing is
                ' closed or reloaded. If A and B are both active, everything is closed and A is
                ' loaded alone.
                If (ActiveProjects.Count = 1) AndAlso (Object.ReferenceEquals(ActiveProjects(0), ProjectListSelectedItem)) Then
                    doClose = False
                End If
                If doClose Then
                    Await CloseAllProjectsAsync()
                    ' Selecting Nothing or the NoProject entry leaves every project closed.
                    If ProjectListSelectedItem IsNot Nothing AndAlso Not ProjectListSelectedItem Is NoProject Then
                        'Projekt suchen
                        Dim MLProject = TryCast(ProjectListSelectedItem, ProjectInfoEx)

                        If MLProject IsNot Nothing Then
                            ' Closing, loading and any error dialog touch UI and environment
                            ' objects, so they run on the main thread; this waits for the whole
                            ' load, not just its start.
                            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                            Await ProjectSelectedFromSubAsync(MLProject, EnumProjectInitMode.NoProjectInit)
                            ColumnMode = MLProject.ColumnMode
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            UnhandledEx = ex
        End Try
        ' Errors are shown and cleaned up on the same path whichever branch failed.
        If UnhandledEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(UnhandledEx, "Unhandled error", True)
        End If

    End Sub

    ''' <summary>
    ''' Closes all projects and initialises MLProject with the given Mode, unless it is already the
    ''' single active project. It handles its own errors, so an exception inside it never reaches a
    ''' caller's Catch block.
    ''' </summary>
    Private Async Function ProjectSelectedFromSubAsync(MLProject As ProjectInfoEx, Mode As EnumProjectInitMode) As Task
        Dim UnhandledEx As Exception = Nothing
        Try

            Dim doClose As Boolean = True
            If (ActiveProjects.Count = 1) AndAlso (Object.ReferenceEquals(ActiveProjects(0), MLProject)) Then
                doClose = False
            End If
            If doClose Then
                Await CloseAllProjectsAsync()

                Await ProjectInitAsync(MLProject, Mode)
                ' Copies the project's column layout to the window once loading has finished.
                ColumnMode = MLProject.ColumnMode
            End If
        Catch ex As Exception
            UnhandledEx = ex
        End Try
        If UnhandledEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(UnhandledEx, "Unhandled error", True)
        End If

    End Function

End Class
