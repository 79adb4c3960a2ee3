' Handles the project-level menu commands of the tool window: removing unused string IDs, cleaning
' up the project database, finding and saving translations in the global translation store, and
' sending the project to an online translator. Every command except the translator ones follows
' one pattern: it keeps any exception in a local and reports it through ShowErrorAndCleanUpAsync
' after End Try, because Visual Basic does not allow Await inside a Catch block. The commands act
' on MenuCommandProject, but the remove command stores resources for every project in
' ActiveProjects. The three translator commands share one routine and differ only in the wrapper
' they pass.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Editor
Imports MultiLangCommon
Imports MultiLangCommon.Controls.Classes
Imports MultiLangCommon.Localization
Imports MultiLangCommon.Profile
Imports MultiLangOnline
Imports MultiLangProject
Imports PowerCollections
Imports Prodige.Drawing
Imports WizardBase.clsWizardOptions
Imports Application = System.Windows.Forms.Application
Imports Control = System.Windows.Forms.Control
Imports ListViewItem = System.Windows.Forms.ListViewItem
Imports MultiLangCommon.Common
Imports MultiLangCommon.clsLanguage
Imports MultiLangCommon.Controls
Imports MultiLangCommon.Controls.Classes.clsLanguageGridRow
Imports MultiLangCS
Imports MultiLangProjectDatabase
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio.Text
Imports System.Windows.Documents
Imports CommunityToolkit.Mvvm.Messaging
Imports MultiLangCommon.SettingsProvider
Imports MultiLangCommon.TranslationStore
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.ApplicationServices
Imports stdole
Imports Window = System.Windows.Window
Imports ThreadHelper = Microsoft.VisualStudio.Shell.ThreadHelper

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Collects the used string IDs of MenuCommandProject and shows the unused ones in a dialog.
    ''' Only when the user confirms with OK does it store the dirty resources of each active project
    ''' and check them for inconsistent case.
    ''' </summary>
    Private Async Function Execute_Command_remove_unused_current_project() As Task
        Dim caughtException As Exception = Nothing
        Try
            ' figure out used StringIDs
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
            Dim usedIDs As New Dictionary(Of MultiLangProjectDatabase.ITranslationStore, UsedIDsInStore)
            ' The dictionary is a reference type, so entries added by ArrayOfUsedStringIDs are the
            ' same ones the dialog receives.
            ArrayOfUsedStringIDs(MenuCommandProject, usedIDs)
            Using frmUnusedStringIDs As New frmUnusedStringIDs
                If frmUnusedStringIDs.ShowUnusedIDs(usedIDs) = DialogResult.OK Then
                    For Each proj In ActiveProjects
                        Await StoreDirtyResourcesAsync(Nothing, proj)

                        proj.CheckForInconsistentCase
                    Next
                End If
            End Using

        Catch ex As Exception
            caughtException = ex
        End Try
        ' The exception is reported here and not in the Catch block, because an Await cannot
        ' appear there.
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_cleanup_project_database() As Task
        Dim caughtException As Exception = Nothing
        Try
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
            Using frmCleanup As New frmCleanup
                frmCleanup.ShowCleanupDialog()
            End Using

            ' The three grids are repainted after the dialog closes, so they show any changes the
            ' cleanup made to the data.
            tgvControlsGlobal.Invalidate()
            tgvSourceGlobal.Invalidate()
            tgvResourcesGlobal.Invalidate()

        Catch ex As Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_look_in_gdb_current_project() As Task
        Dim caughtException As Exception = Nothing
        Try
            Dim translationsToLook As New List(Of clsLanguageGridRow)

            ' Both stores are put into bulk update around the global search. The matching
            ' decrements come after the search has finished.
            MenuCommandProject.TranslationStore.IncrementBulkUpdate()
            MenuCommandProject.ProjectInfo.IncrementBulkUpdate()

            ' Task.Run runs the search on a thread-pool thread. Because the lambda returns a task,
            ' Task.Run unwraps it, so awaiting findAllTask waits for the whole search.
            Dim findAllTask As Task = Task.Run(Function() FindGlobalTranslationsAsync(MenuCommandProject, translationsToLook))

            Await findAllTask

            Await MenuCommandProject.TranslationStore.DecrementBulkUpdateAsync
            Await MenuCommandProject.ProjectInfo.DecrementBulkUpdateAsync

            ' Translations not in project db should be taken from global
            ' So these can be directly stored to project db
            ' instead of translation context
            ' do the same for all variables which are not in our db anymore (file altered externally)
            Await StoreDirtyResourcesAsync(translationsToLook, MenuCommandProject)
        Catch ex As Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_save_in_gdb_current_project() As Task
        Dim caughtException As Exception = Nothing
        Try
            ' We save complete project to global translation store for further use by other projects.
            Await SaveAllToGlobalDBAsync(MenuCommandProject)
        Catch ex As Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    ''' <summary>
    ''' These three commands add no exception capture of their own. Only the wrapper handed to
    ''' Online_translator_current_project differs between them.
    ''' </summary>
    Private Async Function Execute_Command_microsoft_translator_current_project() As Task
        Await Online_translator_current_project(MTWrapper)
    End Function
    Private Async Function Execute_Command_google_translator_current_project() As Task
        Await Online_translator_current_project(GTWrapper)
    End Function
    Private Async Function Execute_Command_deepl_translator_current_project() As Task
        Await Online_translator_current_project(DLWrapper)
    End Function

End Class
