' Fills the source-code tab of the tool window in one of two ways: by rebuilding the source tree
' from results cached by an earlier scan, or by rescanning the selected forms and controls. Both
' paths change nodes under the project's source root node while renumbering of the global source
' grid is suspended. They then collapse, sort by name, expand and resume renumbering, in that
' order. The rescan path also wraps its work in a bulk update of the translation store and can
' save its results for the cache-based path to reuse.
Imports System.ComponentModel
Imports MultiLangProject

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function FromDbSourceCodeAsync(MLProject As ProjectInfoEx) As Task
        Log("FromDbSourceCode")
        Await SetTabIndexAsync(enumTabNumbers.tnSource)

        ' Get saved results from last source code scan
        Dim dt As SourceScanResultsCache.SourceScanResultsDataTable = MLProject.GetSourceScanResults
        InitProgressBar(dt.Count, ml_string(399, "Loading results of previous source code scan"))
        tgvSourceGlobal.SuspendRenumbering()

        ' Entries are removed from the string ID index before the nodes are cleared, so the index
        ' keeps nothing for rows that are about to vanish.
        MLProject.RemoveNodesFromStringIDIndex(MLProject.RootNodeSource.Nodes)
        MLProject.RootNodeSource.Nodes.Clear()

        For Each vbFile As clsFile In MLProject.FormsAndControls.Files
            ' Files that are not code files are skipped, and no cached results are loaded for
            ' them.
            If vbFile.CodeFile Then
                Await FromDbSourceCodeSingleComponentAsync(vbFile, dt)
            End If
        Next

        Await CollapseOnMainThreadAsync(MLProject.RootNodeSource)

        MLProject.RootNodeSource.Nodes.Sort(AddressOf clsLanguageGridRow.CompareNames)
        Await ExpandAllOnMainThreadAsync(tgvSourceGlobal, MLProject.RootNodeSource)

        Await ResumeRenumberingOnMainThreadAsync(tgvSourceGlobal)
    End Function
    ''' <summary>
    ''' Scan source code when selected components change
    ''' </summary>
    ''' <param name="MLProject"></param>
    ''' <remarks></remarks>
    Private Async Function ScanSourceCodeSelectedComponentsAsync(MLProject As ProjectInfoEx) As Task
        Await SetTabIndexAsync(enumTabNumbers.tnSource)

        Dim vbf As clsFile
        Dim vbFiles As List(Of clsFile)
        Dim progress As Integer

        vbFiles = New List(Of clsFile)
        For Each vbFile As clsFormOrControl In MLProject.FormsAndControls.Selected
            If vbFile.IsAsp Then
                ' Only add the ASP page
                If Not vbFile.SecondaryFile Is Nothing Then vbFiles.Add(vbFile.SecondaryFile)
            Else
                ' Not ASP - add both files if there are two
                vbFiles.Add(vbFile.MainFile)
                ' The secondary file is added only when it is a different object from the main
                ' file, so a single file is never queued twice.
                If Not vbFile.SecondaryFile Is Nothing AndAlso vbFile.MainFile IsNot vbFile.SecondaryFile Then
                    vbFiles.Add(vbFile.SecondaryFile)
                End If
            End If
        Next vbFile

        MLProject.GetFunctionsInSourceFiles()
        ' Each file is worth 10 progress steps, matching the weight passed to the single-file
        ' scan; for example, 3 files give a maximum of 30.
        InitProgressBar(10 * vbFiles.Count, String.Format(ml_string(238, "Scanning Source Code: {0}"), MLProject.ProjectName))

        MLProject.TranslationStore.IncrementBulkUpdate()
        tgvSourceGlobal.SuspendRenumbering()
        progress = 0
        For Each vbf In vbFiles
            If vbf.CodeFile Then
                Await ScanSourceCodeSingleComponentAsync(vbf, 10)
            End If
            progress += 1
            ' Progress also advances for files that are not code files, so the bar still reaches
            ' its maximum.
            SetProgressBar(10 * progress)
        Next

        ' Save results in case we can reuse some of them later
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults()
        End If

        Await CollapseOnMainThreadAsync(MLProject.RootNodeSource)

        MLProject.RootNodeSource.Nodes.Sort(AddressOf clsLanguageGridRow.CompareNames)
        Await ExpandAllOnMainThreadAsync(tgvSourceGlobal, MLProject.RootNodeSource)

        ' This call pairs with the increment made before the loop and must run before renumbering
        ' resumes.
        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
        Await ResumeRenumberingOnMainThreadAsync(tgvSourceGlobal)
    End Function
End Class
