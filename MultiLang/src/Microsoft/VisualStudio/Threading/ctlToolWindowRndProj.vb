' Rescans the components a user picks in a project in two stages: a WPF dialog collects which
' components and which scan kinds, then an async pass scans controls and/or source code. Web
' projects scan HTML with bulk updates and renumbering held back. Other projects scan XAML
' directly or open each component's designer. Both paths then run shared steps that check modified
' texts, mark required resources and store dirty resources, with the user interface disabled until
' a Finally block re-enables it.
Imports MultiLang
#If VS2022 Then
Imports Microsoft.VisualStudio.Threading
#Else
Namespace Global.Microsoft.VisualStudio.Threading
    ''' <summary>
    ''' The empty module gives the namespace a member, so the namespace exists in builds without the
    ''' VS2022 symbol.
    ''' </summary>
    Module Dummy
    End Module
End Namespace
#End If

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region "Import Custom Language Settings"


#End Region

#Region "Rescan selected Components"

    Private Async Function RescanSelectedComponentsAsync(MLProject As MultiLangProject.ProjectInfoEx) As Task
        ' The dialog and the tool window controls are touched next, so the rest of this method
        ' runs on the main thread.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Dim ScanControls, ScanSourceCode As Boolean
        ' False when the dialog was not closed with OK or when neither scan kind was ticked, and
        ' then nothing is rescanned.
        If SelectComponentsToRescan(MLProject, ScanControls, ScanSourceCode) Then
            Await RescanSelectedComponentsAsync(MLProject, ScanControls, ScanSourceCode)
        End If
    End Function

    ''' <summary>
    ''' Asks in its WPF window which components and which scans. Kept apart so that the rescan runs
    ''' where WPF cannot load.
    ''' </summary>
    Private Function SelectComponentsToRescan(MLProject As MultiLangProject.ProjectInfoEx, ByRef ScanControls As Boolean, ByRef ScanSourceCode As Boolean) As Boolean
        Dim selectComponentsVm As New vmSelectComponents(MLProject)
        ' ShowDialog blocks until the window closes, so the view model's flags are read only after
        ' the user's final choice.
        Call New wndSelectComponents(selectComponentsVm).ShowDialog()
        ScanControls = selectComponentsVm.ScanControls
        ScanSourceCode = selectComponentsVm.ScanSourceCode
        ' For example, OK with both scan kinds unticked returns False, the same as a cancel.
        Return selectComponentsVm.Result = System.Windows.MessageBoxResult.OK AndAlso (ScanControls OrElse ScanSourceCode)
    End Function

    ''' <summary>
    ''' Rescans the project's selected components (their Selected flags), their controls and/or source code.
    ''' </summary>
    Private Async Function RescanSelectedComponentsAsync(MLProject As MultiLangProject.ProjectInfoEx, ScanControls As Boolean, ScanSourceCode As Boolean) As Task
            Me.CompareToResXMode = False

            Try
                Me.EnableUserInterface(False, False)
                ' Restored at the end, because the web path switches to the controls tab while
                ' scanning.
                Dim savedTabIndex As Integer = Me.UITabIndex
                Me.ShowProgressBar()

                ' Built once before either scan kind runs, so both use the same map.
                Await MLProject.CreateNamespaceResourceMapAsync()

                If ScanControls Then
                    If MLProject.WebProject Then
                        Await Me.SetTabIndexAsync(enumTabNumbers.tnControls)
                        ' The maximum equals the number of selected components with a designer,
                        ' and the loop below increments once per component, including ignored
                        ' ones.
                        modProgress.InitProgressBar(MLProject.FormsAndControls.WithDesignerSelectedCount, String.Format(MLString.ml_string(1637, "Scanning HTML: {0}"), MLProject.ProjectName))

                        If modGlobal.AddInSettings.CacheAdditionalInformation Then
                            ' The expand state is saved before scanning and reapplied after the
                            ' sort below.
                            Await Me.StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
                        End If

                        ' The bulk update and the suspended renumbering are undone by the matching
                        ' calls after the loop, also when the scan throws.
                        MLProject.TranslationStore.IncrementBulkUpdate()
                        modGlobal.tgvControlsGlobal.SuspendRenumbering()
                        ' Await is not allowed in a VB Finally block, so the exception is held
                        ' here and the async cleanup runs before it is rethrown.
                        Dim scanError As Exception = Nothing
                        Try
                            modGlobal.HtmlParser.ScanWebConfig(MLProject)

                            For Each f As clsFormOrControl In MLProject.FormsAndControls.WithDesignerSelected
                                If MLProject.ProjectInfo.IsIgnoredModule(f.InternalName) Then
                                    Me.IgnoreControlsSingleComponent(f)
                                Else
                                    Await Me.ScanSingleHtmlFileAsync(f)
                                End If
                                modProgress.IncrementProgressBar()
                            Next

                            Await modGlobal.CollapseOnMainThreadAsync(MLProject.RootNodeControls)
                            ' Root nodes are sorted by name after collapsing, so rows added by the
                            ' scan appear in order.
                            MLProject.RootNodeControls.Nodes.Sort(Function(a0 As TreeGridViewVirtual.TreeGridNode, a1 As TreeGridViewVirtual.TreeGridNode) clsLanguageGridRow.CompareNames(DirectCast(a0, clsLanguageGridRow), DirectCast(a1, clsLanguageGridRow)))

                            If modGlobal.AddInSettings.CacheAdditionalInformation Then
                                Await Me.RestoreHtmlExpandStatusAsync(MLProject)
                            End If
                        Catch ex As Exception
                            scanError = ex
                        End Try

                        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
                        Await modGlobal.ResumeRenumberingOnMainThreadAsync(modGlobal.tgvControlsGlobal)
                        If scanError IsNot Nothing Then
                            ' Rethrows with the original stack trace. SavePropertiesAsync below is
                            ' then skipped, while the outer Finally still re-enables the UI.
                            System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(scanError).Throw()
                        End If
                        Await MLProject.ProjectInfo.SavePropertiesAsync()
                    Else
                        Await Me.ActionPreScanPropertiesAsync(MLProject)
                        Me.ActionPreScanControlsProgressBar(MLProject, String.Format(MLString.ml_string(245, "Scanning Controls: {0}"), MLProject.ProjectName), False)

                        For Each f As clsFormOrControl In MLProject.FormsAndControls.WithDesignerSelected
                            If MLProject.ProjectInfo.IsIgnoredModule(f.InternalName) Then
                                Me.IgnoreControlsSingleComponent(f)
                            ElseIf modCodeModel.IsWPF(f.UiType) Then
                                Await Me.ScanSingleXamlFileAsync(f)
                            Else
                                modGlobal.Log("Open the designer window for " & f.InternalName)
                                ' The Using block disposes the designer info even when a scan
                                ' throws.
                                Using designerInfo As clsDesignerWindowInfo = modComponentModel.GetDesignerWindowInfo(f.MainPit, False)
                                    If designerInfo.HasDesigner Then
                                        ' Only roots that are a form, control or web page are
                                        ' scanned. Other designers are opened and closed without
                                        ' scanning.
                                        If modCodeModel.RootIsFormControlWebPage(designerInfo.IDH) Then
                                            Await Me.ScanControlsSingleComponentAsync(f, designerInfo.IDH, designerInfo.Doc, False)
                                        End If
                                        ' Keeps the close on dispose from saving the document,
                                        ' which was opened only to read controls.
                                        designerInfo.SaveOnClose = False
                                    End If
                                End Using
                            End If
                        Next

                        Await Me.ActionPostScanControlsAsync(MLProject)
                    End If
                End If

                ' Runs after any controls scan, for web and non-web projects alike.
                If ScanSourceCode Then
                    Await Me.ScanSourceCodeSelectedComponentsAsync(MLProject)
                End If

                ' The rows found here are handed to StoreDirtyResourcesAsync after required
                ' resources and support mode are updated.
                Dim modifiedRows As List(Of clsLanguageGridRow) = Await Me.CheckForModifiedTextsAsync(MLProject)
                Me.MarkRequiredResources(MLProject)
                Await Me.GetSuppportModeInClassAsync(MLProject)
                Await Me.StoreDirtyResourcesAsync(modifiedRows, MLProject)

                MLProject.CheckForInconsistentCase()
                Me.ShowProjectsList()
                Await Me.SetTabIndexAsync(CType(savedTabIndex, enumTabNumbers))
            Finally
                ' Runs on success and on failure, including the rethrown scan error.
                Me.EnableUserInterface(True, False)
            End Try
    End Function

#End Region


End Class
