' Command handlers for the tool window: online translation of the current project, importing an
' existing localization, importing from another project, and regenerating the SupportedCultures
' definitions. Each handler works on the shared MenuCommandProject and keeps any exception in a
' local variable. After the Try block it reports that exception through ShowErrorAndCleanUpAsync,
' because Visual Basic does not allow Await inside a Catch block.
Imports System.ComponentModel
Imports MultiLangBase
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Threading
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Asks which languages to translate to, then runs the translation for MenuCommandProject while
    ''' both its TranslationStore and its ProjectInfo are in bulk-update mode.
    ''' </summary>
    Private Async Function Online_translator_current_project(TranslatorWrapper As ITranslatorService) As Task
        Dim ex As Exception = Nothing
        ' DoOnlineTranslationAsync fills this list, and StoreDirtyResourcesAsync later saves the
        ' rows it contains.
        Dim ListOfUpdatedResources As New List(Of clsLanguageGridRow)
        Try
            Dim dlgResult As DialogResult = DialogResult.Cancel
            ' The language dialog is a form, so the code moves to the UI thread before it is
            ' created.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            '**************************************************
            '* ask which languages to translate to
            '**************************************************
            Using frm As New frmMicrosoftTranslator
                dlgResult = frm.GetOnlineTranslationLanguages(MenuCommandProject.Languages, TranslatorWrapper.ID)
            End Using
            If dlgResult = DialogResult.OK Then
                ' The bulk-update counters go up before translation starts; the inner Try makes
                ' sure the two matching decrements below still run when the translation throws.
                MenuCommandProject.TranslationStore.IncrementBulkUpdate()
                MenuCommandProject.ProjectInfo.IncrementBulkUpdate()
                Dim translateError As Exception = Nothing
                Try
                    Await DoOnlineTranslationAsync(MenuCommandProject, TranslatorWrapper, ListOfUpdatedResources)
                Catch te As Exception
                    ' The error is held rather than rethrown, so the awaited decrements can run
                    ' first.
                    translateError = te
                End Try
                Await MenuCommandProject.TranslationStore.DecrementBulkUpdateAsync()
                Await MenuCommandProject.ProjectInfo.DecrementBulkUpdateAsync()
                ' Resources are stored only after a successful translation; after a failure
                ' nothing is saved, and the error is shown below.
                If translateError Is Nothing Then
                    ' store any modifications
                    Await StoreDirtyResourcesAsync(ListOfUpdatedResources, MenuCommandProject)
                Else
                    ex = translateError
                End If
            End If

        Catch e As Exception
            ex = e
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function


    ''' <summary>
    ''' Shows the import dialog, then refreshes the project state when the user confirms it.
    ''' </summary>
    Private Async Function Execute_Command_import_existing_localization() As Task
        Dim dlgResult As DialogResult
        Dim ex As Exception = Nothing
        Try
            ' This local starts as False and is changed only through the ShowImportLocalization
            ' call, so it becomes True only if that method takes it by reference.
            Dim ChangeSourceLanguage = False
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Using Frm As New frmImportLocalization
                dlgResult = Frm.ShowImportLocalization(MenuCommandProject, ChangeSourceLanguage)
            End Using

            If dlgResult = DialogResult.OK Then
                Log("Reinitialising after ImportExistingLocalization()")
                If ChangeSourceLanguage Then
                    ' Full reinitialisation is needed only when the import changed the source
                    ' language.
                    Await ReinitAfterAddingLanguageAsync(MenuCommandProject, True)
                End If
                ' After any import, the sources are rescanned and the Source tab is shown.
                Await SourceScanOnlyAsync(MenuCommandProject)
                Await SetTabIndexAsync(enumTabNumbers.tnSource)
            End If
        Catch e As Exception
            ex = e
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function

    Private Async Function Execute_Command_import_from_another_project() As Task
        Dim ex As Exception = Nothing
        Try
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Dim importFromVM As New vmImportFromAnotherProject(MenuCommandProject) With {.AutomaticRefresh = True}
            Dim wndImport As New wndImportFromAnotherProject(importFromVM)
            Try
                ' The flag marks that a modal dialog is open; the Finally block clears it even
                ' when the dialog throws.
                _InModalDialog = True
                Dim CloseWithOK = Await wndImport.ShowDialogAsync()
                If CloseWithOK Then
                    ' Nothing is passed here instead of a list of updated rows.
                    Await StoreDirtyResourcesAsync(Nothing, MenuCommandProject)
                    MenuCommandProject.CheckForInconsistentCase()
                End If
            Finally
                wndImport = Nothing
                _InModalDialog = False
            End Try

        Catch e As Exception
            ex = e
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function


    Private Async Function Execute_Command_update_supported_cultures() As Task
        Dim ex As Exception = Nothing
        Try
            ' The user must confirm before the module definitions are regenerated.
            Dim dlgResult As DialogResult = Await ErrorMessageService.ShowMessageAsync(
"This is a test function, which will update the definitions of SupportedCultures and RootNamespace in the MlString module." & vbCrLf &
"These updates are performed automatically when you add or remove a language, so there should be no need to use this function.",
  MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            If dlgResult = DialogResult.OK Then
                Await MenuCommandProject.GenerateSupportedCulturesListAsync()
                ' The RootNamespace definition is regenerated only for WPF projects.
                If MenuCommandProject.WPFProject Then
                    Await MenuCommandProject.GenRootNamespaceInLangExtensionModuleAsync()
                End If
            End If

        Catch e As Exception
            ex = e
        End Try

        If ex IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End If

    End Function

End Class
