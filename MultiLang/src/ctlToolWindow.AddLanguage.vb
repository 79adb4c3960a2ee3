' Runs two tool-window commands: adding a language to the active projects, and storing resources
' for every active project. The add-language path gathers the projects' original cultures and
' shows a modal window. It then passes the chosen culture and options to AddLanguageAsync. For
' each project that lacks the culture, that method opens a bulk update on the translation store
' and project info. Inside it, it adds the language, reloads, and runs the optional
' global-database look-up and online translations. It then closes the bulk update and stores the
' dirty rows. Every command keeps any exception and reports it through ShowErrorAndCleanUpAsync
' after the Try block.
Imports System.ComponentModel
Imports System.Resources
Imports EnvDTE80
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLang.MultiLangConstants
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProjectDatabase
Imports MultiLangResx
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports TClass
Imports TModelBase.TStringFunctions

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "SharedItems"

    Private Async Function Execute_Command_add_language() As Task
        Dim caughtEx As Exception = Nothing
        Try
            ' Showing the WPF dialog and reading the project objects both happen on the UI thread,
            ' so the rest of the method runs there.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Dim vm As New vmLanguageViewModel

            ' A set is used so that a culture shared by several projects is offered only once.
            Dim languages = New HashSet(Of Globalization.CultureInfo)

            For Each objProject In modGlobal.ActiveProjects
                Dim originalCultureInfo = Await objProject.OriginalLanguageAsync
                If originalCultureInfo IsNot Nothing Then
                    languages.Add(objProject.OriginalCultureInfo)
                End If
            Next

            vm.OriginalLanguages = languages

            If ShowAddLanguageWindow(vm) Then
                ' Each translator flag is ANDed with its availability, so a translator that was
                ' ticked but is unavailable is passed as False.
                Await AddLanguageAsync(New MyCultureInfo(vm.SelectedLanguage), vm.UseGlobalDatabase, vm.UseMicrosoftTranslator AndAlso vm.AvailableMicrosoftTranslator, vm.UseGoogleTranslator AndAlso vm.AvailableGoogleTranslator, vm.UseDeepLTranslator AndAlso vm.AvailableDeepLTranslator)
            End If
        Catch ex As Exception
            ' VB does not allow Await inside Catch, so the exception is kept and reported after
            ' End Try.
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

    ''' <summary>
    ''' Shows the add-language window (WPF). Kept apart so that AddLanguageAsync runs where WPF
    ''' cannot load.
    ''' </summary>
    Private Function ShowAddLanguageWindow(vm As vmLanguageViewModel) As Boolean
        Dim w = New wndAddLanguage(vm)
        ' ShowDialog returns a nullable Boolean; comparing it with True turns both False and
        ' Nothing into False.
        Return w.ShowDialog() = True
    End Function

    ''' <summary>
    ''' Adds the language chosen in the add-language window, with the window's look-up and
    ''' translator choices, to each active project that lacks it.
    ''' </summary>
    Private Async Function AddLanguageAsync(newCultureInfo As MyCultureInfo, blnGlobalDBAlwaysScan As Boolean, blnTranslateWithMicrosoft As Boolean, blnTranslateWithGoogle As Boolean, blnTranslateWithDeepL As Boolean) As Task
        Dim caughtEx As Exception = Nothing
        Try
            ' dblRes gates the adding block; it is cleared only when no project needs the
            ' language.
            Dim dblRes = True
            If dblRes Then
                ' This counts the projects that do not yet have the culture, matched by IETF tag.
                ' For example, with three projects of which two already have it, the count is 1
                ' and work goes on.
                Dim numExistingProjects = 0

                For Each objProject In modGlobal.ActiveProjects
                    If Not objProject.Languages.ExistsByIetfTag(newCultureInfo.CultureInfo.Name) Then
                        numExistingProjects += 1
                    End If
                Next

                If numExistingProjects = 0 Then
                    ' When the count is zero, the wording of the message depends on whether
                    ' exactly one project is active.
                    If modGlobal.ActiveProjects.Count <> 1 Then
                        Await ErrorMessageService.ShowMessageAsync(String.Format(MLString.ml_string(1662, "{0} is already present in all projects"), newCultureInfo.CultureInfo.DisplayName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Else
                        Await ErrorMessageService.ShowMessageAsync(String.Format(MLString.ml_string(1663, "{0} is already present in the project"), newCultureInfo.CultureInfo.DisplayName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If

                    dblRes = False
                End If
            End If

            If dblRes Then
                ' The language columns are set up once, before the per-project loop.
                Await InitLanguageColumnsAsync(newCultureInfo)

                For Each objProject In modGlobal.ActiveProjects
                    If Not objProject.Languages.ExistsByIetfTag(newCultureInfo.CultureInfo.Name) Then
                        Dim lstRows As List(Of clsLanguageGridRow)

                        ' Both bulk-update counters are raised for the whole add-and-translate
                        ' sequence. The inner Try ensures they are lowered again even if a
                        ' translation fails.
                        objProject.TranslationStore.IncrementBulkUpdate()
                        objProject.ProjectInfo.IncrementBulkUpdate()

                        Await objProject.Languages.AddToPdbAsync(newCultureInfo, objProject.TranslationStore)

                        ' Reinit must finish loading the project data before any rows are
                        ' collected or translated.
                        Await ReinitAfterAddingLanguageAsync(objProject, False)

                        ' Antes de hacer Async los siguientes pasos hay que cargar todos datos con Reinit
                        lstRows = New List(Of clsLanguageGridRow)

                        ' The global-database look-up runs on the thread pool and fills lstRows.
                        ' The same list is then shared with the translators and with
                        ' StoreDirtyResourcesAsync.
                        If blnGlobalDBAlwaysScan Then Await System.Threading.Tasks.Task.Run(Function() FindGlobalTranslationsAsync(objProject, lstRows))

                        Dim translateError As Exception = Nothing
                        Try
                        ' Before each translator runs, every project language is deselected and
                        ' the new culture is marked selected. The translators run in a fixed
                        ' order: Microsoft, then Google, then DeepL.
                        If blnTranslateWithMicrosoft Then
                            For Each l In objProject.Languages
                                l.Selected = False
                            Next

                            newCultureInfo.Selected = True
                            Await DoOnlineTranslationAsync(objProject, modGlobal.MTWrapper, lstRows)
                        End If

                        If blnTranslateWithGoogle Then
                            For Each l In objProject.Languages
                                l.Selected = False
                            Next

                            newCultureInfo.Selected = True
                            Await DoOnlineTranslationAsync(objProject, modGlobal.GTWrapper, lstRows)
                        End If

                        If blnTranslateWithDeepL Then
                            For Each l In objProject.Languages
                                l.Selected = False
                            Next

                            newCultureInfo.Selected = True
                            Await DoOnlineTranslationAsync(objProject, modGlobal.DLWrapper, lstRows)
                        End If
                        Catch te As Exception
                            translateError = te
                        End Try

                        Await objProject.TranslationStore.DecrementBulkUpdateAsync
                        Await objProject.ProjectInfo.DecrementBulkUpdateAsync
                        ' The rethrow keeps the original stack trace. It happens only after both
                        ' counters are lowered. It skips storing this project's rows and ends the
                        ' loop, so later projects are left unchanged.
                        If translateError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(translateError).Throw()

                        ' store all dirty and status changed resources
                        Await StoreDirtyResourcesAsync(lstRows, objProject)
                    End If
                Next
            End If
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function


#End Region

    ''' <summary>
    ''' Each project goes to the first matching branch: web, then Windows Store, then unmanaged,
    ''' then alternative support, otherwise the normal export. An exception stops the loop for the
    ''' remaining projects.
    ''' </summary>
    Private Async Function Execute_Command_store_resources_all_projects() As Task
        Dim caughtEx As Exception = Nothing
        Try
            For Each objProject In modGlobal.ActiveProjects
                If objProject.WebProject Then
                    Await ExportResourcesForWebProjectAsync(objProject)
                ElseIf objProject.WindowsStoreApp Then
                    Await ExportResourcesForWindowsStoreProjectAsync(objProject)
                ElseIf Not objProject.ManagedCode Then
                    Await ExportResourcesForUnmanagedProjectsAsync(objProject)
                ElseIf objProject.AlternativeSupport Then
                    Await Me.ContextMenuAlternativeSupportAsync(objProject)
                Else
                    Await Me.ContextMenuExportResourcesAsync(objProject)
                End If
            Next
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

End Class
