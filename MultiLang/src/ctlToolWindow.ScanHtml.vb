' Rebuilds the ASP.NET branch of the controls tree from the project's HTML files. ScanHtmlAsync
' clears the branch and rescans every ASP file, while RescanSingleHtmlFileAsync refreshes one
' file. Both hold a bulk update on the translation store and suspend renumbering of
' tgvControlsGlobal, and both release these even when scanning fails, then rethrow. Each file goes
' through ScanSingleHtmlFileAsync, which parses it, infers attributes from its local resource set,
' adds the resulting nodes and closes the set. Project properties are saved only after a scan
' succeeds.
Option Explicit On

Imports System.IO
Imports EnvDTE
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLang.MLHelpers
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    Private Async Function ScanHtmlAsync(MLProject As ProjectInfoEx) As Task
        Log("ScanHtml()")
        MLProject.TranslationStore.IncrementBulkUpdate()

        tgvControlsGlobal.SuspendRenumbering()

        ' VB does not allow Await inside a Finally block, so the exception is kept here and
        ' rethrown after the awaited cleanup.
        Dim scanError As Exception = Nothing
        Try
            Dim foc As clsFormOrControl
            Dim aspFiles As List(Of clsFormOrControl)
            aspFiles = MLProject.FormsAndControls.Asp
            Await SetTabIndexAsync(enumTabNumbers.tnControls)
            InitProgressBar(aspFiles.Count, String.Format(ml_string(1637, "Scanning HTML: {0}"), MLProject.ProjectName))
            ' Entries for the old nodes are removed from the string ID index before the nodes are
            ' cleared from the tree.
            RemoveNodesFromStringIDIndex(MLProject, MLProject.RootNodeControls.Nodes)

            MLProject.RootNodeControls.Nodes.Clear()

            ' web.config is read once, before any page is parsed.
            HtmlParser.ScanWebConfig(MLProject)

            For Each foc In aspFiles
                ' Ignored modules are not parsed; their controls are marked as ignored instead.
                ' The progress bar advances for every file either way.
                If MLProject.ProjectInfo.IsIgnoredModule(foc.InternalName) Then
                    IgnoreControlsSingleComponent(foc)
                Else
                    Await ScanSingleHtmlFileAsync(foc)
                End If

                IncrementProgressBar()
            Next
            Await CollapseOnMainThreadAsync(MLProject.RootNodeControls)

            MLProject.RootNodeControls.Nodes.Sort(AddressOf clsLanguageGridRow.CompareNames)
            Await ExpandOnMainThreadAsync(MLProject.RootNodeControls)

            If AddInSettings.CacheAdditionalInformation Then
                Await RestoreHtmlExpandStatusAsync(MLProject)
            End If
        Catch ex As Exception
            scanError = ex
        End Try

        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
        Await ResumeRenumberingOnMainThreadAsync(tgvControlsGlobal)
        ' ExceptionDispatchInfo rethrows the exception with its original stack trace.
        If scanError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(scanError).Throw()

        ' save list of ignored controls / view code
        Await MLProject.ProjectInfo.SavePropertiesAsync()
    End Function

    ''' <summary>
    ''' rescan single .aspx and .aspx.('vb)/cs files internal function
    ''' </summary>
    Private Async Function RescanSingleHtmlFileAsync(foc As clsFormOrControl, WithProgress As enumProgress) As Task(Of clsLanguageGridRow)
        Dim MLProject = foc.MLProject
        Dim NewRow As clsLanguageGridRow = Nothing
        EnableUserInterface(False, False)
        If WithProgress = enumProgress.WithProgress Then
            Await SetTabIndexAsync(enumTabNumbers.tnControls)
            InitProgressBar(10, ml_string(242, "Rescanning source of ") & foc.InternalName)
            ShowProgressBar()
        End If

        If AddInSettings.CacheAdditionalInformation Then
            ' When caching is on, the expand state and original texts are stored before the
            ' rescan, so the restore below can reapply them. ScanHtmlAsync only restores.
            Await StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
        End If
        MLProject.TranslationStore.IncrementBulkUpdate()
        tgvControlsGlobal.SuspendRenumbering()
        Dim scanError As Exception = Nothing
        Try
            HtmlParser.ScanWebConfig(MLProject)


            NewRow = Await ScanSingleHtmlFileAsync(foc)
            ' The check for modified texts runs only when the file has no current language.
            If foc.CurrentLanguage Is Nothing Then
                Await CheckForModifiedTextsAsync(MLProject)
            End If

            If AddInSettings.CacheAdditionalInformation Then
                Await RestoreHtmlExpandStatusAsync(MLProject)
            End If
        Catch ex As Exception
            scanError = ex
        End Try

        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

        Await ResumeRenumberingOnMainThreadAsync(tgvControlsGlobal)
        If scanError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(scanError).Throw()

        ' save list of ignored controls / view code
        Await MLProject.ProjectInfo.SavePropertiesAsync()
        If WithProgress = enumProgress.WithProgress Then
            ShowProjectsList()
        End If

        EnableUserInterface(True, False)

        Return NewRow
    End Function

    Private Async Function ScanSingleHtmlFileAsync(foc As clsFormOrControl) As Task(Of clsLanguageGridRow)
        Dim newRow As clsLanguageGridRow = Nothing
        ' A missing main file returns Nothing before any resource set is opened.
        If foc.MainFile.FileExists = False Then Return Nothing

        Dim MLProject = foc.MLProject

        ' Parse for missing content languages
        HtmlParser.ScanSingleHtmlFile(foc)
        ' For a main file C:\Site\Default.aspx with InternalName "Default.aspx", this gives
        ' C:\Site\App_LocalResources\Default.aspx.
        Dim mainResFile As String = Path.GetDirectoryName(foc.MainPit.FileNames(0)) & "\App_LocalResources" & "\" & Path.GetFileName(foc.InternalName)
        MLProject.Languages.OpenResourceSet(mainResFile, MLProject.TypeResolver)
        ' If no resource set could be opened, attribute inference is skipped.
        If Not MLProject.Languages.ResourceSet Is Nothing Then
            GetInferredAttributesForAspNodes(HtmlParser.AspTree, MLProject.Languages.ResourceSet)
        End If

        newRow = Await AddNodesAfterHtmlScanAsync(foc)
        If Not newRow Is Nothing Then
            ' The hidden-node setting is applied to the grid only when a row was actually added.
            tgvControlsGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties
        End If

        ' dispose the resource set
        MLProject.Languages.CloseResourceSet()
        MarkRequiredResourcesLocal(MLProject, foc, True)
        Return newRow
    End Function

End Class
