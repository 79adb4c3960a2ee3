' Five tool-window commands that act on the global translation database or on every project at
' once: view the global database, remove support from all projects, list unused string IDs, look
' up global translations, and save to the global database. Each handler catches any exception into
' a local variable and awaits ShowErrorAndCleanUpAsync only after the Try block, because Visual
' Basic does not allow Await inside a Catch. The three dialog-based commands switch to the main
' thread first. The two per-project commands loop over ActiveProjects one project at a time.
Imports System.ComponentModel
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Controls
Imports EnvDTE
Imports EnvDTE80
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Threading
Imports Microsoft.Win32
Imports MultiLangOnline.Online
Imports MultiLangProjectDatabase
Imports Task = System.Threading.Tasks.Task

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region "View global database"
    Private Async Function Execute_Command_view_global_database() As Task
        Dim caughtExc As Exception = Nothing
        Try
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Using frm As New frmGlobalTranslations
                Await frm.ShowGlobalDatabase
            End Using
        Catch exc As Exception
            caughtExc = exc
        End Try
        If caughtExc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtExc, "Unhandled error", True)
        End If
    End Function

#End Region

#Region "Remove support from all projects"
    Private Async Function Execute_Command_remove_ml_all_projects() As Task
        Dim caughtExc As Exception = Nothing
        Try
            ' The form below is UI, so it has to be created and shown on the main thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Using frm As New frmRemoveSupportAllProjects
                ' Passing Nothing leaves the choice of projects to the dialog; the steps below run
                ' only if the user confirms with OK.
                If frm.RemoveSupport(Nothing) = System.Windows.Forms.DialogResult.OK Then
                    Await CloseAllProjectsAsync()
                    ' After all projects are closed, the selection is reset to NoProject.
                    ProjectListSelectedItem = NoProject
                End If
            End Using
        Catch exc As Exception
            caughtExc = exc
        End Try
        If caughtExc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtExc, "Unhandled error", True)
        End If
    End Function

#End Region

#Region "Look for unused string IDs in all projects"
    Private Async Function Execute_Command_remove_unused_all_projects() As Task
        Dim caughtExc As Exception = Nothing
        Try
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Dim dStores As New Dictionary(Of ITranslationStore, UsedIDsInStore)
            ' ArrayOfUsedStringIDs fills dStores in place, keyed by translation store, and the
            ' dialog then reads it.
            ArrayOfUsedStringIDs(Nothing, dStores)

            Using frmRemember As New frmUnusedStringIDs
                frmRemember.ShowUnusedIDs(dStores)
            End Using
        Catch exc As Exception
            caughtExc = exc
        End Try
        If caughtExc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtExc, "Unhandled error", True)
        End If
    End Function

#End Region

#Region "Look in global database in all projects"
    Private Async Function Execute_Command_look_in_gdb_all_projects() As Task
        Dim caughtExc As Exception = Nothing
        Try
            ' Projects run one after another; an exception stops the loop, so later projects are
            ' skipped.
            For Each pi In ActiveProjects
                ' Both bulk-update counters are raised before the search and lowered after it.
                pi.TranslationStore.IncrementBulkUpdate()
                pi.ProjectInfo.IncrementBulkUpdate()
                Dim ResourcesWithMissingID As New List(Of clsLanguageGridRow)
                ' This Task.Run overload unwraps the returned task, so the await waits for the
                ' whole async search off the UI thread.
                Await Task.Run(Function() FindGlobalTranslationsAsync(pi, ResourcesWithMissingID))
                Await pi.TranslationStore.DecrementBulkUpdateAsync()
                Await pi.ProjectInfo.DecrementBulkUpdateAsync()
                ' Storing happens only after both counters have been decremented.
                Await StoreDirtyResourcesAsync(ResourcesWithMissingID, pi)
            Next
        Catch exc As Exception
            caughtExc = exc
        End Try
        If caughtExc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtExc, "Unhandled error", True)
        End If
    End Function

#End Region

#Region "Save to global database from all projects"
    Private Async Function Execute_Command_save_in_gdb_all_projects() As Task
        Dim caughtExc As Exception = Nothing
        Try
            For Each pi In ActiveProjects
                ' Each save is awaited before the next project starts.
                Await SaveAllToGlobalDBAsync(pi)
            Next
        Catch exc As Exception
            caughtExc = exc
        End Try
        If caughtExc IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtExc, "Unhandled error", True)
        End If
    End Function

#End Region
End Class
