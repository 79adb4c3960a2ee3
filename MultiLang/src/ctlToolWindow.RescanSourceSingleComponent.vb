Imports System.Collections.Immutable
Imports System.Windows.Threading
Imports Accessibility
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.ExceptionServices
Imports System.Security.Permissions
Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangCS
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports TreeGridViewVirtual
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Imaging
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Prodige.Drawing
Imports MultiLangDteUtil

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function RescanSourceSingleComponentAsync(cf As clsFile) As Task(Of clsLanguageGridRow)
        Dim MLProject = cf.MLProject

        Dim NewNode As clsLanguageGridRow = Nothing

        ' A maximum of 100 matches the 100 passed to the scan calls below.
        InitProgressBar(100, ml_string(242, "Rescanning source of ") & cf.InternalName)

        Await MLProject.CreateNamespaceResourceMapAsync()
        MLProject.GetFunctionsInSourceFiles()

        ' The interface stays disabled until the scan finishes and is re-enabled at the end.
        EnableUserInterface(False, False)
        ShowProgressBar()

        ' This must be balanced by the DecrementBulkUpdateAsync call below, and renumbering
        ' must be resumed, or later grid updates stay batched.
        MLProject.TranslationStore.IncrementBulkUpdate()

        ' suppress renumbering while updating lines
        tgvSourceGlobal.SuspendRenumbering()

        ' The error is kept and rethrown after the cleanup because Await is not allowed
        ' inside a Catch block.
        Dim ex As Exception = Nothing
        Try
            If cf.CodeFile Then
                NewNode = Await ScanSourceCodeSingleComponentAsync(cf, 100)
            ElseIf String.Compare(cf.DotExtension, ".cshtml", True) = 0 OrElse
                String.Compare(cf.DotExtension, ".vbhtml", True) = 0 Then
                Using XamlParser As New clsRazorParser
                    Dim RazorNode As clsLanguageGridRow = Await XamlParser.ScanRazorSingleComponentAsync(cf, 100, MLProject)
                    ' For Razor files the scanned node is returned as NewNode.
                    NewNode = RazorNode
                    If RazorNode IsNot Nothing Then tgvSourceGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties
                End Using
            End If

            If AddInSettings.CacheAdditionalInformation Then MLProject.SaveSourceScanResults()
        Catch ex2 As Exception
            ex = ex2
        End Try

        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

        Await ResumeRenumberingOnMainThreadAsync(tgvSourceGlobal)

        ShowProjectsList()
        EnableUserInterface(True, False)

        If ex IsNot Nothing Then ExceptionDispatchInfo.Capture(ex).Throw()

        Return NewNode
    End Function

    ''' <summary>
    ''' Scan properties: do all the required pre-processing
    ''' </summary>
    Private Async Function ActionPreScanPropertiesAsync(MLProject As ProjectInfoEx) As Task
        Await SetTabIndexAsync(enumTabNumbers.tnControls)

        ' Balanced by DecrementBulkUpdateAsync in ActionPostScanControlsAsync, so the two
        ' methods must always run as a pair.
        MLProject.TranslationStore.IncrementBulkUpdate()

        ' suppress renumbering while updating lines
        tgvControlsGlobal.SuspendRenumbering()

        ' The expand state is saved before the scan rebuilds the nodes, and it is restored
        ' after the scan when caching is on. This is skipped when there are no nodes yet.
        If Not MLProject.WebProject AndAlso AddInSettings.CacheAdditionalInformation AndAlso MLProject.RootNodeControls.Nodes.Count > 0 Then
            Await StoreControlsExpandStatusAsync(MLProject)
        End If

        If MLProject.FormsAndControls.WpfCount > 0 Then
            ' Load the application resources and process the *.g.cs files to retrieve the full namespace
            ' information for each view that identifies where the root resource resides. Without this
            ' information we cannot properly replace resource content with a translation expression
            ' since we cannot correctly identify the root resource.

            Log("ActionPreScanProperties: Calling LoadMetaData()")
            MLProject.LoadMetaData()
            Log("ActionPreScanProperties: Calling CheckAppRes()")

            Await XamlParser.CheckAppRes(MLProject)

            Log("ActionPreScanProperties: Done")
        End If

        If MLProject.WindowsStoreApp Then
            XamlParser.GetResourcesForWindowsStoreScan(MLProject)
        End If
    End Function

    ''' <summary>
    ''' Scan properties: do all the processing necessary after the scan has completed.
    ''' </summary>
    Private Async Function ActionPostScanControlsAsync(MLProject As ProjectInfoEx) As Task
        'Sort the controls by SortKey so that newly added properties appear
        'in alphabetical order in the grid.

        'We do a full sort recursively when initializing to ensure every property is in its proper place.
        For Each Node As clsLanguageGridRow In MLProject.RootNodeControls.Nodes
            ' Only the children are sorted, recursively; the order of the top-level nodes is
            ' left as it is.
            Node.Nodes.SortRecursive(AddressOf clsLanguageGridRow.CompareSortKeys)
        Next

        Await ExpandOnMainThreadAsync(MLProject.RootNodeControls)

        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

        ' resume renumbering
        Await ResumeRenumberingOnMainThreadAsync(tgvControlsGlobal)

        ' Save properties and Expand status in the controls grid.
        Await MLProject.ProjectInfo.SavePropertiesAsync()

        ' This runs after the properties are saved and before the second expand, so the
        ' restored state is the one shown.
        If AddInSettings.CacheAdditionalInformation Then Await RestoreControlsExpandStatusAsync(MLProject)

        ' Expanding all nodes while updating the grid doesn't really work, so do it in a (kludgy) delayed fashion.
        Await ExpandOnMainThreadAsync(MLProject.RootNodeControls)

        ' WPF projects skip this cache; the called method checks the setting again.
        If Not MLProject.WPFProject AndAlso AddInSettings.CacheAdditionalInformation Then Await CacheControlsScanResultsAsync(MLProject)

        XamlParser.PostScan() 'extra step, adds Run tags and calculates matching controls

    End Function

    ''' <summary>
    ''' Store all necessary controls scan results in database
    ''' </summary>
    ''' <param name="MLProject"></param>
    Private Async Function CacheControlsScanResultsAsync(MLProject As ProjectInfoEx) As Task

        If AddInSettings.CacheAdditionalInformation Then
            ' The error is kept and shown after End Try because Visual Basic does not allow
            ' Await inside a Catch block.
            Dim ex As Exception = Nothing
            Try
                ' The old results are cleared first, so controls that are gone leave no stale
                ' rows.
                MLProject.ClearControlsScanResults()
                CacheControlsScanResults(MLProject, MLProject.RootNodeControls.Nodes, 0)
                MLProject.SaveControlsScanResults()
            Catch ex2 As Exception
                ex = ex2
            End Try
            If ex IsNot Nothing Then Await ErrorMessageService.ShowErrorDialogAsync(ex, "Unhandled error")
        End If
    End Function

    ''' <summary>
    ''' Store control expand status in the unique identifier
    ''' </summary>
    ''' <param name="MLProject"></param>
    Private Async Function StoreControlsExpandStatusAsync(MLProject As ProjectInfoEx) As Task

        ' The error is kept and shown after End Try because Await is not allowed inside a
        ' Catch block.
        Dim ex As Exception = Nothing
        Try
            If MLProject IsNot Nothing AndAlso MLProject.RootNodeControls IsNot Nothing Then
                StoreControlsExpandStatus(MLProject, MLProject.RootNodeControls.Nodes)
                ' The expand state is written through the same save as the scan results.
                MLProject.SaveControlsScanResults()
            End If
        Catch ex2 As Exception
            ex = ex2
        End Try
        If ex IsNot Nothing Then Await ErrorMessageService.ShowErrorDialogAsync(ex, "Unhandled error")
    End Function

End Class
