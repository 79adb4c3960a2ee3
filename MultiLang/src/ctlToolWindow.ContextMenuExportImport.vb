' Handles three project context-menu actions of the tool window: exporting translations to ResX
' files, importing them back, and opening the alternative runtime support dialog. Each action
' switches to the UI thread and opens a modal form; export and import receive the chosen cultures
' and options through Ref holders and continue only when the dialog returns OK. The tool window UI
' is disabled while an action runs and re-enabled in a Finally block, so an exception does not
' leave it locked. mSelectedLanguages is shared state filled from the dialog; export resets it
' afterwards, and import resets it before opening its dialog.
Imports EnvDTE
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports PowerCollections
Imports TreeGridView
Imports TreeGridViewVirtual
Imports System.Runtime.InteropServices
Imports Microsoft.Windows.Themes
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports System.Threading.Tasks
Imports ResFileUtil
Imports System.ComponentModel.Design
Imports MLShell = Microsoft.VisualStudio.Shell.ThreadHelper

Imports VSLangProj80

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Ref wrappers let the async dialog methods hand several results back, because an Async
    ''' function cannot take ByRef parameters.
    ''' </summary>
    Private Async Function ContextMenuExportResourcesAsync(MLProject As ProjectInfoEx) As Task
        Dim UseGlobalResxStrings As New Ref(Of Boolean)(False)
        Dim CultureSelection As New Ref(Of MyCultureInfoCollection)
        Dim CleanUpResourceStrings As New Ref(Of Boolean)(False)

        Try
            Await MLShell.JoinableTaskFactory.SwitchToMainThreadAsync

            Dim DlgResult As DialogResult
            Using lMainForm As New frmExportToResX
                DlgResult = Await lMainForm.ExportResxAsync(MLProject, CultureSelection, UseGlobalResxStrings, CleanUpResourceStrings)
            End Using
            ' Assigned before the OK check, so it is set even on cancel; the outer Finally resets
            ' it to Nothing either way.
            mSelectedLanguages = CultureSelection.Value

            If DlgResult <> DialogResult.OK Then Exit Function

            Log("Exporting resources (native mode) ScanResourceNames = {0}, CleanUpResourceStrings = {1}",
                        UseGlobalResxStrings, CleanUpResourceStrings)

            'User has checked the GenerateResx-Flag
            ClearCompareToResXMode()


            Try

                ' The inner Finally re-enables the UI and shows the project list again, even if
                ' one of the export steps throws.
                EnableUserInterface(False, False)
                ShowProgressBar()

                CloseNonVisibleWindows()
                Await CloseResourceEditorWindows()

                Await SetLocalizableAllAsync(MLProject, True)

                If UseGlobalResxStrings.Value Then
                    'This step ist only necessary, when scanning with ResourceManager was not done --> Global.resX filled
                    Await FixInfragisticsResourecNamesAsync(MLProject)
                End If

                ' Total progress steps are one per selected language, one extra, and one per
                ' language per selected designer item. For example, 2 languages and 5 selected
                ' forms give 2 + 1 + 10 = 13 steps.
                InitProgressBar(mSelectedLanguages.Count + 1 + mSelectedLanguages.Count * MLProject.FormsAndControls.WithDesignerSelectedCount,
                            MLString.ml_string(277, "Exporting Properties"))

                Dim prjItemArray As New clsProjectItemArray(MLProject.Project, clsProjectItemArray.enumFilter.OnlyResX)

                ' Runs only when the project's GenerateMultilangResx flag is set. This is the only
                ' export step here that reports progress; the global-resources step passes
                ' WithoutProgress.
                If MLProject.GenerateMultilangResx Then
                    ' Native ressources, manageable via SDL-Interface
                    Await MLProject.ResXUtil.ExportToResx_AllStr_SelLangAsync(prjItemArray,
                                                             Me.mSelectedLanguages,
                                                             enumProgress.WithProgress) 'Progress DOne
                End If

                'Das schließt auch Sourcedateien ein, die keine Designerinformationen erhalten haben....

                ' Export localized resources  for windows forms
                Await MLProject.ResXUtil.ExportLocalResxForWindowsFormsAsync(prjItemArray,
                                                            Me.mSelectedLanguages, CleanUpResourceStrings.Value)

                'Export additional global resources
                Await MLProject.ResXUtil.ExportAdditionalGlobalResourcesAsync(prjItemArray, Me.mSelectedLanguages, enumProgress.WithoutProgress)

                ' Reached only when all export calls above have completed without an exception, so
                ' a failed export leaves the project dirty.
                MLProject.Dirty = False

            Finally
                ShowProjectsList()
                EnableUserInterface(True, False)
            End Try

        Finally
            Me.mSelectedLanguages = Nothing
        End Try

    End Function

    Private Async Function ContextMenuImportResourcesAsync(MLProject As ProjectInfoEx) As Task

        Dim ImportedRows As New List(Of clsLanguageGridRow)
        Dim ImportCulture As New Ref(Of MyCultureInfoCollection)
        ' The current tab is captured so it can be restored at the end. That restore sits outside
        ' the Finally, so it is skipped if the import throws.
        Dim PrevTabIndex = Me.UITabIndex

        Try
            Me.mSelectedLanguages = Nothing

            Dim DlgResult As DialogResult

            ' Unlike the export, the UI is disabled and the progress bar is shown before the
            ' dialog opens.
            EnableUserInterface(False, False)
            ShowProgressBar()

            Await MLShell.JoinableTaskFactory.SwitchToMainThreadAsync

            Using lMainForm As New frmImportFromResX
                ImportCulture.Value = Nothing
                DlgResult = Await lMainForm.ImportResxAsync(MLProject, ImportCulture)
            End Using
            mSelectedLanguages = ImportCulture.Value

            If DlgResult = DialogResult.OK Then

                Dim LanguagesAdded As Boolean = False

                Dim Languages = MLProject.Languages

                If Me.mSelectedLanguages IsNot Nothing Then

                    ' Cultures not yet known to the project, matched by IETF tag, are added to the
                    ' translation store. Adding any of them triggers a full reinitialisation below
                    ' instead of only clearing compare mode.
                    For Each lng In Me.mSelectedLanguages
                        If Not Languages.ExistsByIetfTag(lng.CultureInfo.Name) Then
                            Await Languages.AddToPdbAsync(lng, MLProject.TranslationStore)
                            LanguagesAdded = True
                        End If
                    Next lng
                End If

                Languages = Nothing

                If LanguagesAdded Then
                    Await ReinitAfterAddingLanguageAsync(MLProject, True)
                Else
                    ClearCompareToResXMode()
                End If

                ' ImportedRows collects the grid rows changed by the import, and the next call
                ' stores those dirty rows for the project.
                Await ImportLocalResxForWindowsFormsAsync(MLProject, mSelectedLanguages, ImportedRows)
                Await StoreDirtyResourcesAsync(ImportedRows, MLProject)

            End If

        Finally
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try

        Await SetTabIndexAsync(PrevTabIndex)

    End Function

    Private Async Function ContextMenuAlternativeSupportAsync(MLProject As ProjectInfoEx) As Task

        Try
            Await MLShell.JoinableTaskFactory.SwitchToMainThreadAsync

            EnableUserInterface(False, False)

            ' AddSupport runs while the form is alive inside the Using block. The Finally
            ' re-enables the UI even if AddSupport throws.
            Using MainForm As New frmAlternativeRuntimeSupport
                MainForm.AddSupport(MLProject)
            End Using

        Finally
            EnableUserInterface(True, False)
        End Try

    End Function

End Class
