Imports System.ComponentModel
Imports EnvDTE
Imports MultiLangProject
Imports MultiLangCodeParser
Imports MultiLangProjectDatabase
Imports MultiLangBase
Imports System.IO
Imports Microsoft.VisualStudio.LanguageServices
Imports MultiLangDteUtil

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Settings edit mode"
    Private Async Function AdditionalResourcesScanOnlyAsync(MLProject As ProjectInfoEx) As Task
        Log("AdditionalResourcesScanOnly()")
        Me.CompareToResXMode = False ' to ensure we cleanup generated wrapper code if necessary
        Try
            ' get translated literals from resource files (avoid screwing up layout if there are translations
            ' from Excel that have not yet been checksumed, and imported as resource files)
            EnableUserInterface(False, False)
            ShowProgressBar()
            Await MLProject.InitialiseFormsAndControlsAsync()

            ' always start with scanning additional resources, for two reasons: we want to avoid affecting the layout
            ' of projects that have not yet been checksumed; and we need to be able to tell imported resources from
            ' anything else.
            Await ScanAdditionalResourceFilesAsync(MLProject) ' note that we import the resources themselves, but don't translate them to code yet
            ' find and import changed default texts, and mark them as changed
            Dim dirty As List(Of clsLanguageGridRow) = Await CheckForModifiedTextsAsync(MLProject)
            MarkRequiredResources(MLProject)
            For Each foc As clsFormOrControl In MLProject.FormsAndControls.WithDesigner
                MarkRequiredResourcesLocal(MLProject, foc, MLProject.WebProject)
            Next

            ' call MarkRequiredResourcesAspNetCore() for all classes in the files of the component tree
            Dim compNodes As New List(Of clsLanguageGridRow)
            GetComponentNodes(MLProject.RootNodeSource.Nodes, compNodes)
            For Each LGR As clsLanguageGridRow In compNodes
                Dim classes As New List(Of String)
                Await GetAllClassesInFile(LGR.File, classes)
                For Each Name As String In classes
                    MarkRequiredResourcesAspNetCore(MLProject, LGR, Name)
                Next
            Next

            ' Dirty rows are stored only after all required resources have been marked.
            Await StoreDirtyResourcesAsync(dirty, MLProject)
            MLProject.CheckForInconsistentCase
        Finally
            ' The finally block restores the project list and the UI even when the scan fails.
            ShowProjectsList()
            EnableUserInterface(True, False)
        End Try

    End Function
#End Region

#Region "import additional resource file strings"

    ''' <summary>
    ''' Scans extra resource files for strings, and reports changed texts
    ''' </summary>
    ''' <param name="MLProject">The project whose resource files are scanned</param>
    ''' <remarks></remarks>
    Private Async Function ScanAdditionalResourceFilesAsync(MLProject As ProjectInfoEx) As Task
        Log("ScanAdditionalResourceFiles")
        Dim fcs As List(Of clsFormOrControl)
        ' Renumbering stays suspended while rows are rebuilt and is resumed only after all of them
        ' are added and expanded.
        tgvResourcesGlobal.SuspendRenumbering()
        Dim scanFailure As System.Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Try
        ' Remove these rows from the string ID index before clearing them; after Clear they can no
        ' longer be reached, and the index would keep pointing at discarded rows.
        MLProject.RemoveNodesFromStringIDIndex(MLProject.RootNodeResources.Nodes)
        MLProject.RootNodeResources.Nodes.Clear()
        ' Take a snapshot list so the progress total and the loop see the same set of files.
        fcs = MLProject.FormsAndControls.GlobalResources.ToList
        InitProgressBar(fcs.Count, String.Format(ml_string(1387, "Scanning additional resource files: {0}"), MLProject.ProjectName))
        For Each foc As clsFormOrControl In fcs
            ' the global resource file itself is not scanned
            If String.Compare(foc.MainPit.Name, "multilang.resx", True) <> 0 Then
                Await ScanSingleAdditionalResourceFileGlobalAsync(MLProject, foc)
            End If
            ' Advance the progress bar even for the skipped global file, so it ends at exactly
            ' fcs.Count.
            IncrementProgressBar()
        Next
        ' Local and ASP.NET Core resource files are scanned only when the setting is on, and they
        ' do not advance the progress bar.
        If AddInSettings.ScanLocalResources Then
            For Each foc As clsFormOrControl In MLProject.FormsAndControls.WithDesigner
                Await ScanSingleAdditionalResourceFileLocalAsync(MLProject, foc)
            Next

            If MLProject.AspNetCore Then
                For Each foc As clsFormOrControl In MLProject.FormsAndControls.AspCoreResourceFiles
                    Await ScanSingleAdditionalResourceFileAspCoreAsync(MLProject, foc.MainFile)
                Next
            End If
        End If

        ' The grid is a UI control, so expanding and renumbering run on the main thread.
        Await ExpandAllOnMainThreadAsync(tgvResourcesGlobal)
        Catch ex As Exception
            scanFailure = System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
        End Try
        Await ResumeRenumberingOnMainThreadAsync(tgvResourcesGlobal)
        If scanFailure IsNot Nothing Then
            scanFailure.Throw()
        End If
    End Function

    Private Async Function ScanSingleAdditionalResourceFileGlobalAsync(MLProject As ProjectInfoEx, foc As clsFormOrControl) As Task(Of clsLanguageGridRow)
        Dim PIT As EnvDTE.ProjectItem
        Dim isDesigner As Boolean
        Dim MLGR As clsLanguageGridRow = Nothing

        isDesigner = False
        Dim fn As String = Nothing
        PIT = foc.MainPit
        If PIT.Name = MLProject.FileForNamedResources Then
            isDesigner = True
        End If
        fn = PIT.FileNames(0)
        ' Each changed string ID marks its languages dirty for this form or control.
        MLGR = Await ScanSingleAdditionalResourceFileCoreAsync(MLProject, foc.MainFile, False, False, fn, Nothing, isDesigner, Sub(StringID) MarkDirtyLanguages(MLProject, foc, StringID))
        Await ImportLocalizedResourceStringsAsync(MLProject, foc)
        Return MLGR
    End Function

    Private Async Function ScanSingleAdditionalResourceFileLocalAsync(MLProject As ProjectInfoEx, foc As clsFormOrControl) As Task(Of clsLanguageGridRow)
        Dim fn As String
        Dim MLGR As clsLanguageGridRow = Nothing
        ' Items without a local resource file add no rows and return Nothing.
        If foc.LocalResourceFile Is Nothing Then
            Return MLGR
        End If
        fn = foc.LocalResourceFile.FullPath
        MLGR = Await ScanSingleAdditionalResourceFileCoreAsync(MLProject, foc.LocalResourceFile, True, False,
            fn, Nothing, False, Sub(StringID) MarkDirtyLanguages(MLProject, foc, StringID))
        Return MLGR
    End Function

#End Region

End Class
