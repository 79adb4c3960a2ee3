' Closes projects in the tool window and runs scan passes over them. Closing a project saves its
' tree expand state when extra information is not cached, then closes its database, detaches its
' root nodes from the three global tree grids and drops it from ActiveProjects; once no project
' remains, the window's commands and selection state are reset. Each single-project scan disables
' the interface, scans, collects modified texts, marks required resources and stores the dirty
' ones, and re-enables the interface in a Finally block. The all-projects scan wraps each project
' in balanced bulk-update increments and decrements.
Imports MultiLang.CodeParser.Html.Html
Imports MultiLang.CodeParser.Razor.Parser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangBase
Imports EnvDTE
Imports Microsoft.VisualStudio.Threading
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports Microsoft.VisualStudio.Shell
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged
#Region "Project Commands"

    Private Async Function ProjectCloseAsync(MLProject As ProjectInfoEx) As Task
        ' Moves to the main thread before any of the tree grid or property-change work below.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync

        If Not MLProject Is Nothing Then
            ' With caching off, expand state is saved here at close; with caching on,
            ' HtmlScanOnlyAsync saves the HTML state before rescanning instead.
            If Not AddInSettings.CacheAdditionalInformation Then
                If MLProject.WebProject Then
                    Await StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
                Else
                    Await StoreControlsExpandStatusAsync(MLProject)
                End If
            End If

            ProjectInfoExtensions.CloseDatabase(MLProject)
            ' Each root node is null-checked, so a project whose grids were never filled closes
            ' without error. Each node is detached from its grid and then cleared on the project.
            If Not ProjectInfoExtensions.RootNodeControls(MLProject) Is Nothing Then
                tgvControlsGlobal.Nodes.Remove(ProjectInfoExtensions.RootNodeControls(MLProject))
                ProjectInfoExtensions.Set_RootNodeControls(MLProject, Nothing)
            End If
            If Not ProjectInfoExtensions.RootNodeSource(MLProject) Is Nothing Then
                tgvSourceGlobal.Nodes.Remove(ProjectInfoExtensions.RootNodeSource(MLProject))
                ProjectInfoExtensions.Set_RootNodeSource(MLProject, Nothing)
            End If
            If Not ProjectInfoExtensions.RootNodeResources(MLProject) Is Nothing Then
                tgvResourcesGlobal.Nodes.Remove(ProjectInfoExtensions.RootNodeResources(MLProject))
                ProjectInfoExtensions.Set_RootNodeResources(MLProject, Nothing)
            End If
            ProjectInfoExtensions.ClearStringIDIndex(MLProject)
            ActiveProjects.Remove(MLProject)
        End If

        ' Also runs when MLProject is Nothing, so a call with Nothing still resets the window if
        ' no project is active.
        If ActiveProjects.Count = 0 Then
            Enabled_project_commands = False
            OnPropertyChanged("Enabled_project_commands")

            Enabled_goto_line = False
            OnPropertyChanged("Enabled_goto_line")
            iActiveDesigner = Nothing
            ActiveFoc = Nothing
            ActiveComponentName = String.Empty
            tgvControlsGlobal.Nodes.Clear()
            tgvSourceGlobal.Nodes.Clear()
            tgvResourcesGlobal.Nodes.Clear()
            ProjectInfoEx.SolutionLevelTS = Nothing
            LanguageListEnabled = False
        End If
    End Function
    Private Async Function SourceScanOnlyAsync(MLProject As ProjectInfoEx) As Task
        CompareToResXMode = False
        Try
            EnableUserInterface(False, False)
            ShowProgressBar()

            Await ProjectInfoExtensions.InitialiseFormsAndControlsAsync(MLProject)
            Await ProjectInfoExtensions.CreateNamespaceResourceMapAsync(MLProject)

            Await ScanSourceCodeAsync(MLProject)
            CloseNonVisibleWindows()
            ' Modified texts are collected after the source scan but stored only after required
            ' resources are marked and the support mode is read.
            Dim DirtyResources = Await CheckForModifiedTextsAsync(MLProject)
            MarkRequiredResources(MLProject)
            Await GetSuppportModeInClassAsync(MLProject)
            Await StoreDirtyResourcesAsync(DirtyResources, MLProject)
            ProjectInfoExtensions.CheckForInconsistentCase(MLProject)

        Finally
            ' Runs whether or not a scan step throws, so the interface is never left disabled. Any
            ' exception still propagates to the caller.
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try
    End Function
    Private Async Function HtmlScanOnlyAsync(MLProject As ProjectInfoEx) As Task
        CompareToResXMode = False
        Try
            EnableUserInterface(False, False)
            ShowProgressBar()

            If AddInSettings.CacheAdditionalInformation Then
                Await StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
            End If

            ' Unlike the source scan, no forms or namespace map are initialised first, and the
            ' case check runs before dirty resources are stored.
            Await ScanHtmlAsync(MLProject)
            CloseNonVisibleWindows()
            Dim DirtyResources = Await CheckForModifiedTextsAsync(MLProject)

            MarkRequiredResources(MLProject)
            ProjectInfoExtensions.CheckForInconsistentCase(MLProject)

            Await StoreDirtyResourcesAsync(DirtyResources, MLProject)

        Finally
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try
    End Function
    ''' <summary>
    ''' Scans each active project in turn with DoubleScanAsync, inside a bulk update on both its
    ''' translation store and its project info.
    ''' </summary>
    Private Async Function DoubleScanAllProjectsAsync(RescanSource As enumScanRestore, RescanControls As enumScanRestore, IsRescan As Boolean, Optional ImportResX As Boolean = False) As Task
        Dim MLProject As ProjectInfoEx

        For Each MLProject In ActiveProjects
            MLProject.TranslationStore.IncrementBulkUpdate()
            MLProject.ProjectInfo.IncrementBulkUpdate()
            Dim ScanFailure As Exception = Nothing
            Try
                Await DoubleScanAsync(MLProject, RescanSource, RescanControls, IsRescan, ImportResX)
            Catch ex As Exception
                ScanFailure = ex
            End Try
            ' Both decrements run even when the scan failed, keeping each store's bulk-update
            ' count balanced.
            Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
            Await MLProject.ProjectInfo.DecrementBulkUpdateAsync()
            If ScanFailure IsNot Nothing Then
                ' Rethrows the scan's exception with its original stack trace after cleanup, which
                ' also ends the loop, so later projects are not scanned.
                ExceptionDispatchInfo.Capture(ScanFailure).Throw()
            End If
        Next
    End Function

#End Region

End Class
