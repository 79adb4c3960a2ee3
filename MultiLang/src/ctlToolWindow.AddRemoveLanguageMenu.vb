' Two context-menu handlers remove or add the language under the mouse (MouseClickLang,
' MouseClickIetfTag, MouseClickNode, MouseClickColumn) for the tool window's projects. Removal
' asks a wizard whether to act on the current project or on all active projects. For each chosen
' project it then drops the language from the pdb, reinitializes, deletes the ResX files and
' updates any RC files. Adding registers the language and reinitializes. It can then fill
' translations from the global database and the enabled online translators inside a bulk update,
' and finally stores the changed rows. Both handlers keep any exception and report it through
' ShowErrorAndCleanUpAsync after the Try block, because VB does not allow Await inside Catch.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports MultiLang.clsGlobalTranslationItem
Imports Microsoft.VisualStudio.Imaging
Imports Microsoft.VisualStudio.PlatformUI
Imports System.Threading
Imports System.Threading.Tasks
Imports MultiLang.clsTextWithTag
Imports EnvDTE80
Imports VSLangProj80
Imports MultiLangProject
Imports MultiLangServices
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Operations
Imports EnvDTE90a
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Threading

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' As an Async Sub event handler it returns nothing a caller could await or inspect, so every
    ''' failure is gathered in unhandledException and reported at the end.
    ''' </summary>
    Private Async Sub cmiRemoveLanguage_Click(sender As Object, e As EventArgs) Handles cmiRemoveLanguage.Click
        Dim unhandledException As Exception = Nothing
        Try
            ' result starts as No, so nothing is removed unless the wizard returns Yes;
            ' applyToAllProjects is read after the wizard call to decide the scope.
            Dim result As DialogResult = DialogResult.No
            Dim applyToAllProjects As Boolean = True

            ' The current project is resolved before the switch to the main thread, where the
            ' wizard form is shown.
            Dim currentProject As ProjectInfoEx = PseudoCurrentProject()

            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Using removeWizard As New frmRemoveLanguage
                result = removeWizard.RemoveLanguage(MouseClickLang.CultureInfo.DisplayName, ActiveProjects, currentProject, applyToAllProjects)
            End Using

            If result = DialogResult.Yes Then
                Dim scannedProjects As New List(Of ProjectInfoEx)
                If applyToAllProjects Then
                    scannedProjects.AddRange(ActiveProjects)
                Else
                    scannedProjects.Add(currentProject)
                End If

                For Each prj In scannedProjects
                    ' The original language is never removed: a message is shown and the loop
                    ' moves on to the next project.
                    If prj.IsOriginalLanguage(MouseClickLang) Then
                        Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(2190, "Not removing original language {0} from project {1}"), MouseClickLang.CultureInfo.DisplayName, prj.ProjectName))
                    Else
                        ' The language leaves the pdb first, and the project is reinitialized with
                        ' True before its ResX files are deleted; RC files are touched only when
                        ' the project has any.
                        Await prj.Languages.RemoveFromPdbAsync(prj.TranslationStore, MouseClickIetfTag)
                        Await ReinitAfterAddingLanguageAsync(prj, True)
                        Await DeleteResXAsync(prj, MouseClickIetfTag)
                        If Not prj.RcUtil().RcFiles Is Nothing Then
                            Await prj.RcUtil().RemoveLanguageFromRcFilesAsync(MouseClickIetfTag)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            unhandledException = ex
        End Try
        If unhandledException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(unhandledException, "Unhandled error", True)
        End If

    End Sub
    Private Async Sub cmiLanguageAddToProject_Click(sender As Object, e As EventArgs) Handles cmiLanguageAddToProject.Click
        Dim unhandledException As Exception = Nothing

        Try
            Dim project As ProjectInfoEx = MouseClickNode.MLProject

            'Exit if language is already in project
            If Not project.Languages.ExistsByIetfTag(MouseClickIetfTag) Then

                ' These counters are paired with the Decrement calls below, which still run when a
                ' translator throws, because that error is held and rethrown only afterwards.
                project.TranslationStore.IncrementBulkUpdate()
                project.ProjectInfo.IncrementBulkUpdate()

                ' Invalidating the clicked column in all three grids makes them repaint for the
                ' new language.
                tgvControlsGlobal.InvalidateColumn(MouseClickColumn)
                tgvSourceGlobal.InvalidateColumn(MouseClickColumn)
                tgvResourcesGlobal.InvalidateColumn(MouseClickColumn)

                'Add the language to the project
                Dim newLanguage As MyCultureInfo = ActiveLanguages.GetByIetfTag(MouseClickIetfTag)

                Await project.Languages.AddToPdbAsync(newLanguage, project.TranslationStore)

                'Add all the language files to the project
                Await ReinitAfterAddingLanguageAsync(project, False)

                'Find global translations
                Dim dirtyResources As New List(Of clsLanguageGridRow)

                'Global translations
                If AddInSettings.GlobalDBAlwaysScan Then
                    ' FindGlobalTranslationsAsync appends changed rows to dirtyResources, which
                    ' the translators below extend.
                    Await Task.Run(Function() FindGlobalTranslationsAsync(project, dirtyResources))   'Run on thread pool to avoid sporadic hanging
                End If

                'Non-deep translation
                Dim translateError As Exception = Nothing
                Try
                ' Before each enabled translator runs, every language is deselected and only the
                ' new one selected, so existing languages are not retranslated.
                If GeneralSettings.UseMicrosoftTranslator Then
                    For Each lang In project.Languages
                        lang.Selected = False
                    Next
                    newLanguage.Selected = True
                    Await DoOnlineTranslationAsync(project, MTWrapper, dirtyResources)
                End If

                If GeneralSettings.UseGoogleTranslator Then
                    For Each lang In project.Languages
                        lang.Selected = False
                    Next
                    newLanguage.Selected = True
                    Await DoOnlineTranslationAsync(project, GTWrapper, dirtyResources)
                End If

                If GeneralSettings.UseDeepLTranslator Then
                    For Each lang In project.Languages
                        lang.Selected = False
                    Next
                    newLanguage.Selected = True
                    Await DoOnlineTranslationAsync(project, DLWrapper, dirtyResources)
                End If
                Catch te As Exception
                    translateError = te
                End Try

                Await project.TranslationStore.DecrementBulkUpdateAsync()
                Await project.ProjectInfo.DecrementBulkUpdateAsync()
                ' Rethrowing through ExceptionDispatchInfo keeps the original stack trace; the
                ' outer Catch reports it and the dirty rows are not stored.
                If translateError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(translateError).Throw()

                ' Reached only when no translator failed.
                Await StoreDirtyResourcesAsync(dirtyResources, project)
            End If

        Catch ex As Exception
            unhandledException = ex
        End Try
        If unhandledException IsNot Nothing Then
            ' The True argument is passed the same way in both handlers.
            Await ShowErrorAndCleanUpAsync(unhandledException, "Unhandled error", True)
        End If


    End Sub

End Class
