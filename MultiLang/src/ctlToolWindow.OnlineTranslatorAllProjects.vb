' Runs one online translation across every active project with a chosen translator service, and
' removes multilingual support from the project the menu command targets. The three translator
' commands differ only in the wrapper they pass to the shared routine. That routine collects one
' entry per distinct language tag across all projects and shows a single language dialog on the
' main thread. It then copies the choices back to each project and translates and stores the
' projects one after another inside bulk-update brackets. In both routines, errors are caught,
' kept and shown once after the try block.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.Office.Interop
Imports AODL.Document.SpreadsheetDocuments
Imports Microsoft

Imports EnvDTE
Imports EnvDTE80
Imports MultiLangUtil
Imports MetaDataUtil
Imports MultiLangOnline
Imports Task = System.Threading.Tasks.Task
Imports MultiLangCS
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLangProject

Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports VSLangProj
Imports HotKeyManagementCLR
Imports System.Runtime.CompilerServices
Imports DocumentFormat.OpenXml
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.Text.Editor
Imports System.Security.Policy
Imports Microsoft.VisualStudio
Imports MultiLangDteUtil
Imports System.Threading

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Async Function Execute_Command_microsoft_translator_all_projects() As Task
        Await Online_translator_all_projects(MTWrapper)
    End Function
    Private Async Function Execute_Command_google_translator_all_projects() As Task
        Await Online_translator_all_projects(GTWrapper)
    End Function
    Private Async Function Execute_Command_deepl_translator_all_projects() As Task
        Await Online_translator_all_projects(DLWrapper)
    End Function
    Private Async Function Online_translator_all_projects(ByVal TranslatorWrapper As ITranslatorService) As Task
        ' Holds either a translation failure or any other exception, so that both are reported
        ' through the same single call at the end.
        Dim ex As Exception = Nothing
        Dim aliResource As New List(Of clsLanguageGridRow)
        Try

            Dim ret As DialogResult = DialogResult.Cancel
            Dim mcicAllAvailableLanguages = New MyCultureInfoCollection

            'determine all languages supported by the projects, one each
            For Each proj In ActiveProjects
                ' Languages are merged by IETF tag, so the first project listing a tag sets its
                ' starting selection: if project A has de-DE unselected and project B has it
                ' selected, the dialog starts unselected when A comes first.
                For Each lang In proj.Languages()
                    If Not mcicAllAvailableLanguages.ExistsByIetfTag(lang.IetfTag) Then
                        Dim mci = mcicAllAvailableLanguages.AddIetfTag(lang.IetfTag)
                        ' Only the service behind the passed wrapper is checked for support of
                        ' each language.
                        Select Case TranslatorWrapper.ID
                            Case enumOnlineTranslator.otMicrosoft
                                mci.InitMicrosoftTranslatorSupport()
                            Case enumOnlineTranslator.otGoogle
                                mci.InitGoogleTranslatorSupport()
                            Case enumOnlineTranslator.otDeepL
                                mci.InitDeepLTranslatorSupport()
                        End Select
                        mci.Selected = lang.Selected
                    End If
                Next
            Next

            ' The dialog must run on the UI thread, so the switch happens after the language scan
            ' and before the form is created.
            Await Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            'call language selection dialog
            Using frm As New frmMicrosoftTranslator
                ret = frm.GetOnlineTranslationLanguages(mcicAllAvailableLanguages, TranslatorWrapper.ID)
            End Using

            ' Any other dialog result leaves every project unchanged.
            If ret = DialogResult.OK Then

                'update project's selected languages from dialog
                For Each proj In ActiveProjects
                    ' Both stores are bracketed for the whole translation, and the matching
                    ' decrements run even on failure because the inner catch captures the error
                    ' instead of letting it escape.
                    proj.TranslationStore.IncrementBulkUpdate()
                    proj.ProjectInfo.IncrementBulkUpdate()
                    For Each lang In proj.Languages()
                        ' The lookup always finds the tag, because the scan above added every tag
                        ' of every project.
                        lang.Selected = mcicAllAvailableLanguages.GetByIetfTag(lang.IetfTag).Selected
                    Next
                    ' A fresh list for each project keeps one project's changed resources from
                    ' being stored into the next.
                    aliResource = New List(Of clsLanguageGridRow)
                    Dim translateError As Exception = Nothing
                    Try
                        Await DoOnlineTranslationAsync(proj, TranslatorWrapper, aliResource)
                    Catch te As Exception
                        translateError = te
                    End Try
                    Await proj.TranslationStore.DecrementBulkUpdateAsync
                    Await proj.ProjectInfo.DecrementBulkUpdateAsync
                    ' A failure stops the loop and skips storing this project's resources, while
                    ' projects already handled keep their stored results.
                    If translateError IsNot Nothing Then
                        ex = translateError
                        Exit For
                    End If
                    Await StoreDirtyResourcesAsync(aliResource, proj)
                Next

            End If

        Catch ex1 As Exception
            ex = ex1
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function
    Private Async Function Execute_Command_remove_ml_current_project() As Task

        Dim ex As Exception = Nothing

        Try
            Await Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Using frmRemove As New frmRemoveSupportAllProjects
                ' The project is closed and the list selection cleared only when removal is
                ' confirmed with OK.
                If frmRemove.RemoveSupport(MenuCommandProject) = System.Windows.Forms.DialogResult.OK Then
                    Await ProjectCloseAsync(MenuCommandProject)
                    ProjectListSelectedItem = NoProject
                End If
            End Using
        Catch ex1 As Exception
            ex = ex1
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function

End Class
