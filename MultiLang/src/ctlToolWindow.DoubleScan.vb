' Runs one combined scan of a project's controls (HTML, XAML, WinForms designers or RC files) and
' its source code, then updates the MultiLanguage database from the results. DoubleScanAsync
' settles for each kind whether to rescan it or restore it from the cache, then runs the steps in
' a fixed order: initialise forms, map namespaces to resources, scan, import, check modified
' texts, then store. Grid rows gathered along the way go into one list that is stored at the end.
' QueryAndRefreshLocalizable holds the WPF dialogs in a separate method, so WPF is touched only
' when those dialogs are shown.
Imports System.ComponentModel
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUtil

''' ----------------------------------------------------------------------------------------
''' <summary>
''' MultiLanguage tool window class.
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------
Partial Public Class ctlToolWindow

    Inherits UserControl
    Implements INotifyPropertyChanged

#Region " Private Methods "

#Region " Method DoubleScan "

    ''' <summary>
    ''' Asks whether to refresh the Localizable property and refreshes it (WPF windows). Kept apart so
    ''' that the scans run where WPF cannot load when the windows are not needed.
    ''' </summary>
    Private Sub QueryAndRefreshLocalizable(MLProject As ProjectInfoEx)
        ' The refresh window opens only when the query dialog returns True; otherwise nothing
        ' changes.
        Dim qrl As New wndQueryRefreshLocalizable
        If qrl.QueryRefreshLocalizable Then
            Dim RefreshLocalizable As New wndRefreshLocalizable
            RefreshLocalizable.ShowWithProject(MLProject)
        End If
    End Sub

    'Note: The VSProject and the MLProject may 
    'already be accessed by the caller!
    Private Async Function DoubleScanAsync(MLProject As ProjectInfoEx,
                                           RescanSource As enumScanRestore,
                                           RescanControls As enumScanRestore,
                                           IsRescan As Boolean,
                                           Optional ImportResX As Boolean = False) As System.Threading.Tasks.Task

        ' Collects rows from the ResX import, the modified-text check and the global translation
        ' search; StoreDirtyResourcesAsync writes them all in one pass.
        Dim LGRows = New List(Of clsLanguageGridRow)()

        Log("DoubleScan()")

        ' A kind the project cannot hold is set to Restore first. The check further down can still
        ' turn it into Rescan: for example, SupportControls False with no stored control results
        ' ends as Rescan.
        If Not MLProject.SupportControls Then
            Log("No UI support")
            RescanControls = enumScanRestore.Restore
        End If
        If Not MLProject.SupportSourceCode Then
            Log("No source code support")
            RescanSource = enumScanRestore.Restore
        End If

        Me.CompareToResXMode = False

        ' Declared outside the Try so the tab restore after the Finally block can read it.
        Dim LastSelectedMLHTCControlTabIndex As Integer

        Try
            ' The interface stays disabled for the whole scan; the Finally block enables it again,
            ' even when a step throws.
            EnableUserInterface(False, False)
            ShowProgressBar()
            CloseNonVisibleWindows()

            LastSelectedMLHTCControlTabIndex = Me.UITabIndex

            ' With caching off, leftover temporary cache files are deleted before scanning starts.
            If AddInSettings.CacheAdditionalInformation = False Then DeleteTemporaryCacheFiles(MLProject)

            ' Restore needs stored results, so a kind with none is rescanned instead.
            If RescanControls = enumScanRestore.Restore AndAlso
                Not MLProject.ControlsScanResultsAvailable Then RescanControls = enumScanRestore.Rescan
            If RescanSource = enumScanRestore.Restore AndAlso
                Not MLProject.SourceScanResultsAvailable Then RescanSource = enumScanRestore.Rescan

            ' Expand state is saved before the rescan replaces the data, and only when caching is
            ' on.
            If IsRescan AndAlso AddInSettings.CacheAdditionalInformation Then
                If MLProject.WebProject Then ' For Web Projects Only
                    Await StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
                Else
                    Await StoreControlsExpandStatusAsync(MLProject)
                End If
            End If

            ' Forms and controls are set up before the namespace map and the scans, which depend
            ' on them.
            Await InitialiseFormsAndControlsAsync(MLProject)

            'Get the information about the resources in the project, to be combined with
            'the information about the resources in the managed or unmanaged code.
            Await CreateNamespaceResourceMapAsync(MLProject)

            '************************************************
            ' Scan both files
            '************************************************

            Await ScanAdditionalResourceFilesAsync(MLProject)

            ' For web projects, Rescan and Restore both scan the HTML again.
            If MLProject.WebProject Then
                Select Case RescanControls
                    Case enumScanRestore.Rescan
                        Await ScanHtmlAsync(MLProject)
                    Case enumScanRestore.Restore
                        Await ScanHtmlAsync(MLProject)
                    Case enumScanRestore.Restore
                    Case Else
                End Select
            Else ' Is WinForms or WPF
                ' Unmanaged projects always scan the RC file, whatever RescanControls says.
                If Not MLProject.ManagedCode Then
                    Await RcFileScanAsync(MLProject)
                Else

                    If MLProject.WPFProject Then
                        Select Case RescanControls
                            Case enumScanRestore.Rescan
                                Await ScanControlsAsync(MLProject)
                            Case enumScanRestore.Restore
                                Await ScanControlsAsync(MLProject)
                            Case enumScanRestore.Restore
                            Case Else
                        End Select

                    Else     ' Is WinForms
                        Select Case RescanControls
                            Case enumScanRestore.Rescan
                                Await ScanControlsAsync(MLProject)
                            Case enumScanRestore.Restore
                                ' Restoring WinForms controls reads them from the database.
                                ' Without caching, an error is logged and the controls are not
                                ' loaded.
                                If AddInSettings.CacheAdditionalInformation Then
                                    Await FromDbControlsAsync(MLProject)
                                Else
                                    Log("Internal error: RescanControls = enumScanRestore.Restore and AddInSettings.CacheAdditionalInformation = False")
                                End If
                            Case enumScanRestore.Restore
                            Case Else
                        End Select
                    End If
                End If
            End If

            ' Source code follows the same pattern: Restore reads the database only when caching
            ' is on, and otherwise only logs.
            Select Case RescanSource
                Case enumScanRestore.Rescan
                    Await ScanSourceCodeAsync(MLProject)
                Case enumScanRestore.Restore
                    If AddInSettings.CacheAdditionalInformation Then
                        Await FromDbSourceCodeAsync(MLProject)
                    Else
                        Log("Internal error: RescanSource = enumScanRestore.Restore and AddInSettings.CacheAdditionalInformation = False")
                    End If
                Case enumScanRestore.Restore
                Case Else
            End Select

            ' Now Import Named Resources
            Await ImportNamedResourcesAsync(MLProject)
            ' Every form is selected first, so the local ResX import covers all forms and adds its
            ' rows to LGRows.
            If ImportResX Then
                ' only if this flag is set (optional parameter to the DoubleScan method)
                FormsAndControls(MLProject).SelectAll(True)
                Await ImportLocalResxForWindowsFormsAsync(MLProject, Languages(MLProject), LGRows)
            End If
            '************************************************
            '   Update the MultiLanguage DB
            '************************************************
            LGRows.AddRange(Await CheckForModifiedTextsAsync(MLProject))

            Await GetSuppportModeInClassAsync(MLProject)

            If OldStyleXamlLocalization(MLProject) Then
                Await RemoveOldStyleXamlLocalizationAsync(MLProject)
            End If

            MarkRequiredResources(MLProject)

            '************************************************
            '   Scan the multilanguage database from global
            '   resources (always scan)
            '************************************************

            If AddInSettings.GlobalDBAlwaysScan Then
                ' The global database search runs on a thread-pool thread and may add rows to
                ' LGRows before they are stored.
                Await System.Threading.Tasks.Task.Run(Function() FindGlobalTranslationsAsync(MLProject, LGRows))
            End If

            If MLProject.WindowsForms AndAlso
               MLProject.NativeSupport AndAlso
               AddInSettings.RefreshLocalization Then
                ' The WPF dialogs must run on the UI thread, so execution switches to the main
                ' thread first.
                Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                QueryAndRefreshLocalizable(MLProject)
            End If

            ' Writes every collected row, plus the project's changed resources, to the database.
            Await StoreDirtyResourcesAsync(LGRows, MLProject)

            CheckForInconsistentCase(MLProject)

            CloseNonVisibleWindows()

        Finally
            ' These run whether or not the scan succeeded, so the project list comes back and the
            ' interface is usable again.
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try

        ' This is skipped when an exception leaves the Try block, so the earlier tab is restored
        ' only after a completed scan.
        Await SetTabIndexAsync(CType(LastSelectedMLHTCControlTabIndex, enumTabNumbers))

    End Function

#End Region

#End Region

End Class
