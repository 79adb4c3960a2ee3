Option Explicit On
Option Strict On

Imports EnvDTE
Imports EnvDTE80
Imports MultiLangCommon
Imports MultiLangCommon.Common
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUI.Util

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "Project Init"

    ''' <summary>
    ''' Opens the translation store, sets the project attributes, picks scan or restore for source
    ''' and controls, and runs the scan. Any result other than OK, or any exception, closes the
    ''' project and resets the selection to NoProject. The window refresh at the end runs on every
    ''' path.
    ''' </summary>
    Private Async Function ProjectInitAsync(MLProject As ProjectInfoEx, Mode As EnumProjectInitMode) As Task

        ' the following UI updates should only take place for project,
        ' that are displayed and not only created in the background
        Dim DialogResult As DialogResult = DialogResult.OK

        ' init project attributes
        Dim DetectedCommentLanguage As New Ref(Of Boolean)(False)
        Dim DetectedTranslationLanguage As New Ref(Of Boolean)(False)

        ' Await cannot appear inside a Catch block in Visual Basic, so the exception is kept here
        ' and the asynchronous close and error display run after End Try.
        Dim InitError As Exception = Nothing

        Try
            ' The event is raised only for the first project selected in this control.
            If Not FirstProjectSelected Then
                RaiseEvent OnFirstProjectSelected()
                FirstProjectSelected = True
            End If

            Log("ProjectInit for " & MLProject.Project.Name)

            DialogResult = Await MLProject.OpenDataStoreAsync()

            ' The underscore update needs an opened store and applies only to the Access database
            ' storage.
            If DialogResult = DialogResult.OK AndAlso MLProject.ProjectStorage = enumProjectStorage.AccessDatabase Then
                Await UpdateMlStringToUseUnderscoreAsync(MLProject)
            End If

            If DialogResult = DialogResult.OK Then
                ' The Boolean argument is True only in MultipleProjects mode. The two Ref flags
                ' are filled here and read later.
                DialogResult = Await MLProject.InitAttributesAsync(
                    DetectedCommentLanguage, Mode = EnumProjectInitMode.MultipleProjects, DetectedTranslationLanguage)
            End If


            If DialogResult = DialogResult.OK Then
                ' add to list of active projects
                ActiveProjects.Add(MLProject)
                ' its root rows in the three grids (ProjectCloseAsync removes them) and its language columns
                CreateProjectRootNodeControls(MLProject)
                CreateProjectRootNodeSource(MLProject)
                CreateProjectRootNodeResources(MLProject)
                Await InitLanguageColumnsAsync()

                If MLProject.WebProject Then
                    Caption_controls_tab = MLString.ml_string(805, "ASP / HTML")
                Else
                    Caption_controls_tab = MLString.ml_string(25, "Controls")
                End If
                OnPropertyChanged(NameOf(Caption_controls_tab))

                ' This refreshes the hidden-property mode from the add-in settings each time a
                ' project is initialized.
                HiddenModeForUI = If(AddInSettings.ShowHiddenProperties, HiddenModeUI.Show, HiddenModeUI.Hide)
                OnPropertyChanged(NameOf(HiddenModeForUI))
                SetHiddenStateOfNodes()

                Await Task.Run(Async Function() As Task
                                   ' update datatable for language properties
                                   Await RunWithoutEventsAsync(Sub()
                                                                   If MLProject.GetFXCopLanguages.Count > 0 Then
                                                                   End If
                                                                   If MLProject.SupportControls Then
                                                                   End If
                                                               End Sub)
                               End Function)

                Dim rescanSource As enumScanRestore = If(MLProject.AlwaysRescanSource, enumScanRestore.Rescan, enumScanRestore.Restore)
                Dim rescanControls As enumScanRestore = If(MLProject.AlwaysRescanControls, enumScanRestore.Rescan, enumScanRestore.Restore)
                ' we want 0 or 1, no need to read "add-in setting always rescan" any longer
                Select Case Mode
                    Case EnumProjectInitMode.DefaultMode           ' open project
                        rescanSource = If(MLProject.AlwaysRescanSource, enumScanRestore.Rescan, enumScanRestore.Restore)
                        rescanControls = If(MLProject.AlwaysRescanControls, enumScanRestore.Rescan, enumScanRestore.Restore)

                    Case EnumProjectInitMode.Scan             'create new translation
                        rescanSource = enumScanRestore.Rescan
                        rescanControls = enumScanRestore.Rescan
                    Case EnumProjectInitMode.NoScan  'Open translation or create new translation
                        rescanSource = enumScanRestore.NoAction
                        rescanControls = enumScanRestore.NoAction
                    Case EnumProjectInitMode.FromDB        'open recent translation
                        rescanSource = enumScanRestore.Restore
                        rescanControls = enumScanRestore.Restore

                    Case EnumProjectInitMode.SelectComponents 'update translation
                        rescanSource = enumScanRestore.NoAction
                        rescanControls = enumScanRestore.NoAction

                    Case EnumProjectInitMode.MultipleProjects
                        rescanSource = If(MLProject.AlwaysRescanSource, enumScanRestore.Rescan, enumScanRestore.Restore)
                        rescanControls = If(MLProject.AlwaysRescanControls, enumScanRestore.Rescan, enumScanRestore.Restore)
                End Select

                ' With several projects opened together, Restore falls back to NoAction when no stored
                ' scan results exist, since there is nothing to restore.
                If Mode = EnumProjectInitMode.MultipleProjects Then
                    If rescanSource = enumScanRestore.Restore AndAlso Not MLProject.SourceScanResultsAvailable() Then
                        rescanSource = enumScanRestore.NoAction
                    End If

                    If rescanControls = enumScanRestore.Restore AndAlso Not MLProject.ControlsScanResultsAvailable() Then
                        rescanControls = enumScanRestore.NoAction
                    End If
                End If

                If Not MLProject.SupportControls Then rescanControls = enumScanRestore.NoAction     ' no control support is NEVER scanned
                If Not MLProject.SupportSourceCode Then rescanSource = enumScanRestore.NoAction


                ' for NonAutomatic mode: this line shows the Source page and the MlStatus windows
                ' so the user can translate source first
                If MLProject.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                    Await SetTabIndexAsync(enumTabNumbers.tnSource)
                End If


                ' This is read before the scan so the check after it can tell whether the scan
                ' switched the project to JavaScript. The module is added only on that
                ' false-to-true change.
                Dim UsesJavaScript As Boolean = MLProject.UsesJavaScript


                ' This uses the comment-language flag that InitAttributesAsync may have set above.
                Await DoubleScanAsync(MLProject,
                                   rescanSource, rescanControls, False,
                                   DetectedCommentLanguage.Value)

                ' add script TS_string Class to every JavaScript Module,
                ' in which an MLString() function call was inserted
                If Not UsesJavaScript AndAlso MLProject.UsesJavaScript AndAlso Not _
                     (MLProject.SupportSourceCode AndAlso
                      MLProject.SourceCodeSupport = enumSourceCodeSupport.None) Then
                    Await MLProject.AddMlStringModuleAsync()
                End If

                ' Inform the user that all translations are now stored in the global DB
                ' and ask once whether to copy the existing translations there
                If MLProject.ProjectStorage = enumProjectStorage.AccessDatabase AndAlso
                    Not MLProject.ProjectInfo.GetBooleanAttribute("QuerySaveToGlobal", False) Then


                    If Await ErrorMessageService.ShowMessageAsync(
                        MLString.ml_string(885, "The normal behaviour of Multi-Language for Visual Studio" +
                        " has") + vbCrLf + MLString.ml_string(886, "been changed, so that all translations" +
                        " are automatically") + vbCrLf + MLString.ml_string(887, "stored in the Global" +
                        " Database (also known as the") + vbCrLf + MLString.ml_string(888, "translation" +
                        " memory).") + vbCrLf & vbCrLf + MLString.ml_string(889, "Do you want to copy" +
                        " all existing translations in this") + vbCrLf + MLString.ml_string(890, "project" +
                        " into the global database now?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                        Await SaveAllToGlobalDBAsync(MLProject)
                    End If
                    ' This is set whether the user answered Yes or No, so the question is asked
                    ' only once per project.
                    Await MLProject.ProjectInfo.SetBooleanAttributeAsync("QuerySaveToGlobal", True)
                End If

                Enabled_project_commands = True
                OnPropertyChanged(NameOf(Enabled_project_commands))

                ' finally decrement Bulk Update count, as this value was incremented in OpenDatastore
                ' make sure to decrement before calling RefreshWindowContent in WindowActivated
                Await MLProject.ProjectInfo.DecrementBulkUpdateAsync()
                Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
            End If

            ' This is checked separately from the OK branch, so a Cancel from either
            ' OpenDataStoreAsync or InitAttributesAsync also closes the project.
            If DialogResult <> DialogResult.OK Then
                ' if we close the project in startup routine because it was removed
                ' manually, revert back to <No Project> and do nothing
                Await ProjectCloseAsync(MLProject)
                ProjectListSelectedItem = NoProject
            End If

        Catch ex As Exception
            InitError = ex
        End Try

        If InitError IsNot Nothing Then
            Log("Error in ProjectInit. Closing project immediately.")
            Await ProjectCloseAsync(MLProject)
            ProjectListSelectedItem = NoProject
            Await ShowErrorAndCleanUpAsync(InitError, "Unhandled error", True)
        End If

        ' This also runs after a failed init, so the window reflects the NoProject state.
        WindowEv_WindowActivated(oDte.ActiveWindow, Nothing)
    End Function

    Private Async Function CloseAllProjectsAsync() As Task
        ' close all projects that are still open
        For i = ActiveProjects.Count - 1 To 0 Step -1
            Await ProjectCloseAsync(ActiveProjects(i))
        Next
    End Function

    ''' <summary>
    ''' Runs Action on the main thread with bInternalUpdate set, so the tool window's handlers
    ''' ignore the changes it makes; the earlier value is restored afterwards.
    ''' </summary>
    Private Async Function RunWithoutEventsAsync(Action As Action) As Task
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Dim WasInternalUpdate As Boolean = bInternalUpdate
        bInternalUpdate = True
        Try
            Action()
        Finally
            bInternalUpdate = WasInternalUpdate
        End Try
    End Function

#End Region

End Class
