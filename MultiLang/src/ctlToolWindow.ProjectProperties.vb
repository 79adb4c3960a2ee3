' Handles the project properties command by saving the current project's settings, showing the
' properties window and then bringing the project in line with whatever the window changed. The
' command entry passes ShowProjectPropertiesWindow as a delegate to ProjectPropertiesAsync.
' ProjectPropertiesAsync compares each saved value with the one now on the project and runs only
' the conversions whose setting moved: data store, multilingual resx, alternative support,
' original-language resx, the unmanaged string module and rc layout, the resource prefix, the
' string class and source code support. When a project exists, the work ends by storing dirty
' resources, and any exception is reported after the Try block.
Imports System.Threading.Tasks
Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements ComponentModel.INotifyPropertyChanged

    Private Function Execute_Command_project_properties() As Task
        ' The window is passed as a delegate, so ProjectPropertiesAsync only reaches the dialog
        ' type when it calls showWindow.
        Return ProjectPropertiesAsync(AddressOf ShowProjectPropertiesWindow)
    End Function

    ''' <summary>
    ''' Shows the project properties window (WPF) and returns the storage chosen there, or Nothing
    ''' when it was cancelled. Kept apart so that ProjectPropertiesAsync runs where WPF cannot load.
    ''' </summary>
    Private Function ShowProjectPropertiesWindow(oPrj As MultiLangProject.ProjectInfoEx) As enumProjectStorage?
        Dim oDlg As MultiLangProject.ProjectProperties
        oDlg = New MultiLangProject.ProjectProperties(oPrj)

        ' GetWindow finds the WPF window that hosts the tool window, so the dialog opens modal
        ' over it and not behind Visual Studio.
        oDlg.Owner = System.Windows.Window.GetWindow(GlobalService.WPFToolWindow)
        ' ShowDialog returns a nullable Boolean, and If treats Nothing as False, so only an
        ' explicit OK yields a storage value; cancelling or closing returns Nothing and skips
        ' every conversion below.
        If oDlg.ShowDialog Then Return oDlg.NewProjectStorage
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies what the project properties window (showWindow) changed in the current project.
    ''' </summary>
    Private Async Function ProjectPropertiesAsync(showWindow As Func(Of MultiLangProject.ProjectInfoEx, enumProjectStorage?)) As Task

        ' The exception is kept and shown after End Try because Visual Basic does not allow Await
        ' inside a Catch block.
        Dim exUnhandled As Exception = Nothing
        Try
            ' With no current project the function returns at once, so it shows no window and
            ' stores nothing.
            Dim oPrj = PseudoCurrentProject()
            If oPrj Is Nothing Then Exit Function
            ' These snapshots must be taken before showWindow runs, because the window edits oPrj
            ' in place, and each later step detects a change by comparing a snapshot with the live
            ' property.
            Dim bAlternativeSupport = oPrj.AlternativeSupport
            Dim bResxForOriginalLang = oPrj.ResxForOriginalLang
            Dim bMfcPerLanguageRcFile = oPrj.MfcPerLanguageRcFile
            Dim bGenerateMultilangResx = oPrj.GenerateMultilangResx
            Dim bMfcSatForOriginalLang = oPrj.MfcSatForOriginalLang
            Dim oldsc = oPrj.SourceCodeSupport
            Dim bSupportSourceCode = oPrj.SupportSourceCode
            Dim sUnmanagedResourcePrefix = oPrj.UnmanagedResourcePrefix
            Dim oOldStringClass = oPrj.UnmanagedStringClass

            ' Cleared first so that a True value after the window can only come from the window,
            ' where it forces the named-resource conversion further down without asking.
            oPrj.CheckNamedResources = False
            Dim NewProjectStorage = showWindow(oPrj)
            If NewProjectStorage.HasValue Then

                ' The data store is switched before every other step, so the later conversions
                ' read and write the new store.
                If Not NewProjectStorage.Value = oPrj.ProjectStorage Then
                    Await oPrj.ChangeDataStoreAsync(NewProjectStorage.Value)
                End If

                ' Enabling marks the project and every language dirty, so StoreDirtyResourcesAsync
                ' at the end regenerates the multilingual resx files; disabling deletes them.
                If oPrj.GenerateMultilangResx <> bGenerateMultilangResx Then
                    If oPrj.GenerateMultilangResx Then
                        oPrj.Dirty = True
                        For Each lng In oPrj.Languages
                            lng.Dirty = True
                        Next
                        Await oPrj.AddMlStringModuleAsync()
                    Else
                        Await DeleteMultiLangeResXAsync(oPrj)
                    End If
                End If

                ' Alternative support is only reconciled for Windows Forms projects, and nothing
                ' happens for other project types even if the flag changed.
                If oPrj.AlternativeSupport <> bAlternativeSupport AndAlso
                   oPrj.WindowsForms Then
                    If oPrj.AlternativeSupport Then
                        Await AddAlternativeSupportAsync(oPrj)
                    Else
                        Await ContextMenuExportResourcesAsync(oPrj)
                    End If
                    ' Reactivating the active document window goes through the automation object,
                    ' and any exception here is swallowed so it cannot stop the remaining steps.
                    Try
                        If Not oDte Is Nothing AndAlso
                            Not oDte.ActiveDocument Is Nothing AndAlso
                            Not oDte.ActiveDocument.ActiveWindow Is Nothing Then
                            oDte.ActiveDocument.ActiveWindow.Activate()
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Only a change in the setting counts: turning it off deletes the original
                ' language resx, turning it on marks the original language and every designer form
                ' dirty for that tag so the end step writes them.
                If bResxForOriginalLang AndAlso
                    Not oPrj.ResxForOriginalLang Then
                    Await DeleteResXAsync(oPrj, oPrj.OriginalIetfTag)
                ElseIf Not bResxForOriginalLang AndAlso
                        oPrj.ResxForOriginalLang Then
                    Dim cmi = Await oPrj.OriginalLanguageAsync
                    cmi.Dirty = True
                    For Each fc In oPrj.FormsAndControls.WithDesigner
                        fc.SetDirtyLanguage(oPrj.OriginalIetfTag)
                    Next
                End If

                ' Source code support modules are only added or removed here for unmanaged
                ' projects.
                If Not oPrj.ManagedCode Then
                    If oPrj.SupportSourceCode AndAlso
                       Not bSupportSourceCode Then
                        Await oPrj.AddMlStringModuleAsync()
                    ElseIf Not oPrj.SupportSourceCode AndAlso
                            bSupportSourceCode Then
                        Await oPrj.RemoveMlStringModule(True)
                    End If
                End If

                If Not oPrj.ManagedCode Then
                    ' A change to MfcSatForOriginalLang re-exports the unmanaged resources.
                    If bMfcSatForOriginalLang <> oPrj.MfcSatForOriginalLang Then
                        Await ExportResourcesForUnmanagedProjectsAsync(oPrj)
                    End If

                    If bMfcPerLanguageRcFile AndAlso
                       Not oPrj.MfcPerLanguageRcFile Then
                        Await oPrj.RcUtil.ConvertToSingleRcFilesAsync
                    ElseIf Not bMfcPerLanguageRcFile AndAlso
                            oPrj.MfcPerLanguageRcFile Then
                        Await oPrj.RcUtil.ConvertToMultipleRcFilesAsync
                    End If


                    ' For example, with an old prefix "IDS_" and a new prefix "STR_", "IDS_HELLO"
                    ' becomes "STR_HELLO", while IDs that do not start with the old prefix keep
                    ' their names.
                    If sUnmanagedResourcePrefix <> oPrj.UnmanagedResourcePrefix Then

                        'rename resource IDs
                        oPrj.TranslationStore.IncrementBulkUpdate

                        ' The renames happen between IncrementBulkUpdate and
                        ' DecrementBulkUpdateAsync, so the store treats them as one batch update.
                        For Each oId In oPrj.TranslationStore.ProjectStringIDs
                            If oId.ResourceName.StartsWith(sUnmanagedResourcePrefix) Then
                                Dim sNewResourceName = oPrj.UnmanagedResourcePrefix & oId.ResourceName.Substring(sUnmanagedResourcePrefix.Length)
                                oPrj.TranslationStore.SetResourceName(oId, sNewResourceName)
                            End If
                        Next
                        Await oPrj.TranslationStore.DecrementBulkUpdateAsync

                        'rename resrouce symbols
                        Await oPrj.RcUtil.ChangeResourcePrefixAsync(sUnmanagedResourcePrefix, oPrj.UnmanagedResourcePrefix)
                        Await oPrj.RcUtil.ExportRcStringsAsync(True)
                        ' The rc strings have just been exported, so the project is marked clean
                        ' again after the rename.
                        oPrj.Dirty = False
                    End If

                    If Not oOldStringClass = oPrj.UnmanagedStringClass Then

                        Dim oTemplateFiles As New TemplateFiles
                        ' atl_CString gets the ATL templates and every other string class gets the
                        ' std templates; both paths then include the header and regenerate the
                        ' supported cultures list.
                        If oPrj.UnmanagedStringClass = UnmanagedCodeStringType.atl_CString Then

                            Await oPrj.ReplaceFileFromTemplateAsync("MlString.cpp", oTemplateFiles.Unmanaged_atl_MlString_cpp)
                            Await oPrj.ReplaceFileFromTemplateAsync("MlString.h", oTemplateFiles.Unmanaged_atl_MlString_h)
                        Else
                            Await oPrj.ReplaceFileFromTemplateAsync("MlString.cpp", oTemplateFiles.Unmanaged_std_MlString_cpp)
                            Await oPrj.ReplaceFileFromTemplateAsync("MlString.h", oTemplateFiles.Unmanaged_std_MlString_h)
                        End If
                        Await oPrj.IncludeMlHeaderFile("MlString.h")
                        Await oPrj.GenSupportedCulturesListInMlStringModuleAsync
                    End If
                End If

                ' Entered either when the window set CheckNamedResources or when the source code
                ' support mode changed.
                If oPrj.CheckNamedResources OrElse
                   Not oldsc = oPrj.SourceCodeSupport Then
                    'user changed source code support option

                    'check for existing source code source code support
                    Dim eResp As DialogResult = DialogResult.No
                    ' eResp starts as No, so when there are no nodes to convert the user is not
                    ' asked and no conversion runs.
                    If oPrj.CheckNamedResources Then
                        eResp = DialogResult.Yes
                    ElseIf oPrj.SourceCodeSupport = enumSourceCodeSupport.NamedResources Then
                        If modNewGridsUtil.AnyMlStringNodes(oPrj) OrElse
                            modNewGridsUtil.AnyPotentialNamedResourceNodes_WPF(oPrj) Then
                            eResp = Await ErrorMessageService.ShowMessageAsync(ml_string(3655, "Do you want to replace ml_string() functions with named resources?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        End If
                    ElseIf oPrj.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                        If modNewGridsUtil.AnyNamedResourceNodes(oPrj) OrElse
                            modNewGridsUtil.AnyNamedResourceNodes_WPF(oPrj) Then
                            eResp = Await ErrorMessageService.ShowMessageAsync(ml_string(3656, "Do you want to replace named resources with calls to the ml_string() function?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        End If
                    End If

                    ' Each direction converts two things separately: code strings, and WPF
                    ' resources in WPF projects only. Each conversion runs only when matching
                    ' nodes exist.
                    If eResp = DialogResult.Yes Then
                        If oPrj.SourceCodeSupport = enumSourceCodeSupport.NamedResources Then
                            'change from numbered resources to named resources

                            If AnyMlStringNodes(oPrj) Then
                                Await ConvertToNamedResourcesAsync(oPrj)
                            End If
                            If oPrj.WPFProject AndAlso
                               modNewGridsUtil.AnyPotentialNamedResourceNodes_WPF(oPrj) Then
                                Await ConvertToNamedResources_WPF(oPrj)
                            End If
                        ElseIf oPrj.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                            'change from named resources to numbered resources

                            If modNewGridsUtil.AnyNamedResourceNodes(oPrj) Then
                                Await ConvertToMlStringAsync(oPrj)
                            End If
                            If oPrj.WPFProject AndAlso
                               modNewGridsUtil.AnyNamedResourceNodes_WPF(oPrj) Then
                                Await ConvertToNumberedResources_WPF(oPrj)
                            End If
                        End If
                    End If
                End If
            End If

            ' Runs even when the window was cancelled, so resources left dirty before the command
            ' are still saved.
            Await StoreDirtyResourcesAsync(Nothing, oPrj)
        Catch ex As Exception
            exUnhandled = ex
        End Try
        ' The error is shown only after the Try block has finished, using the exception captured
        ' in Catch.
        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If

    End Function


End Class
