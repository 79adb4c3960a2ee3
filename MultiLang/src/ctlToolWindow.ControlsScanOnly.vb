' Rescans the Controls Only view, either for a whole project or for one component, and then saves
' any changed resources. Both routines disable the user interface and show a progress bar, and
' their Finally block shows the projects list again and re-enables the interface even if a scan
' throws. The order is fixed: first the scan, then CheckForModifiedTextsAsync builds the new
' resource rows, then MarkRequiredResources runs, and StoreDirtyResourcesAsync writes those rows
' last. Both clear CompareToResXMode before scanning.
Option Explicit On
Option Strict On
Imports MultiLangCommon
Imports MultiLangProject
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangDteUtil

Partial Class ctlToolWindow
  Inherits System.Windows.Forms.UserControl

#Region "Updating the Controls Only dialog"

  Private Async Function ControlsScanOnlyAsync(MLProject As ProjectInfoEx) As Task
    Log("ControlsScanOnly()")
    CompareToResXMode = False
    Try
      EnableUserInterface(False)
      ShowProgressBar()
      ' Expand status, and for web projects the original text, is stored only when the caching
      ' setting is on, and before InitialiseFormsAndControlsAsync runs.
      If AddInSettings.CacheAdditionalInformation Then
        If MLProject.WebProject Then
          Await StoreHtmlExpandStatusAndOriginalTextAsync(MLProject)
        Else
          Await StoreControlsExpandStatusAsync(MLProject)
        End If
      End If
      Await MLProject.InitialiseFormsAndControlsAsync()
      ' Projects without managed code go through the RC file scan. Managed projects need the
      ' namespace resource map created before their controls are scanned.
      If Not MLProject.ManagedCode Then
        Await RcFileScanAsync(MLProject)
      Else
        Await MLProject.CreateNamespaceResourceMapAsync
        Await ScanControlsAsync(MLProject)
      End If

      Dim newResourceRowList = Await CheckForModifiedTextsAsync(MLProject)

      MarkRequiredResources(MLProject)

      If MLProject.WindowsForms AndAlso _
          MLProject.NativeSupport AndAlso _
          AddInSettings.RefreshLocalization Then
        ' Switches to the main thread only for Windows Forms projects with native support when the
        ' RefreshLocalization setting is on.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        QueryAndRefreshLocalizable(MLProject)
      End If

      Await StoreDirtyResourcesAsync(newResourceRowList, MLProject)
      MLProject.CheckForInconsistentCase
    Finally
      Me.ShowProjectsList()
      EnableUserInterface(True)
    End Try
  End Function

#End Region

#Region "Rescan single component for Controls Only"

  Private Async Function RescanSingleComponentAsync(foc As clsFormOrControl) As Task
    Dim MLProject = foc.MLProject
    CompareToResXMode = False
    ' The tab is captured here and restored near the end of the Try, so it is not restored if a
    ' scan throws.
    Dim currentTabIndex = UITabIndex
    Try
    EnableUserInterface(False)
    ShowProgressBar()
    'Check whether foc.InternalName is an ignored module
    If MLProject.ProjectInfo.IsIgnoredModule(foc.InternalName) Then
      IgnoreControlsSingleComponent(foc)
    Else
      ' The local additional resource file is scanned first. The component is then scanned by
      ' project kind: HTML for web projects, XAML for WPF, and otherwise through its designer
      ' window.
      Await ScanSingleAdditionalResourceFileLocalAsync(MLProject, foc)
      If MLProject.WebProject Then
        Dim lgrHtml = Await RescanSingleHtmlFileAsync(foc, enumProgress.WithProgress)
        If Not lgrHtml.IsHidden Then
          EnsureRowVisible(tgvControlsGlobal, lgrHtml.VirtualIndex)
        End If
      ElseIf MLProject.ManagedCode Then
        Await ActionPreScanPropertiesAsync(MLProject)
        If IsWPF(foc.UiType) Then
          Dim lgrXaml = Await ScanSingleXamlFileAsync(foc)
          'Expand all expanded nodes
          If lgrXaml IsNot Nothing Then Await lgrXaml.ExpandOnMainThreadAsync()
        Else
          InitProgressBar(10, String.Format(ml_string(245, "Scanning Controls: {0}"), MLProject.ProjectName))

          Log("Open the designer window for " & foc.InternalName)

          Using FormsWindow = GetDesignerWindowInfo(foc.MainPit, False)
            If FormsWindow.HasDesigner Then
              ' The designer window is disposed when the Using block ends. The component is
              ' scanned only if the designer's root is a form, control or web page.
              If RootIsFormControlWebPage(FormsWindow.IDH) Then
                Await ScanControlsSingleComponentAsync(foc, FormsWindow.IDH, FormsWindow.Doc, False)
              End If
              'Necessary because otherwise we get a crash on closing
              FormsWindow.SaveOnClose = False
            End If
          End Using
        End If

        'Mark file as processed
        Await ActionPostScanControlsAsync(MLProject)
      End If
    End If
    ' This runs even for ignored modules. The parent row is collapsed before ExpandParent, and the
    ' row is then scrolled into view in the source grid.
    If foc.UserCodeFile IsNot Nothing Then
      Dim lgr = Await RescanSourceSingleComponentAsync(foc.UserCodeFile)
      If lgr IsNot Nothing AndAlso Not lgr.IsHidden Then
        lgr.Parent.IsExpanded = False
        lgr.ExpandParent()
        EnsureRowVisible(tgvSourceGlobal, lgr.VirtualIndex)
      End If
    End If
    ' Only global resource files (as in FormsAndControls.GlobalResources) have their global resource file rescanned.
    If foc.UiType = enumFormOrControl.GlobalResourceFile Then
      ' The returned row is not used after this.
      Dim lgrGlobal As clsLanguageGridRow = Await ScanSingleAdditionalResourceFileGlobalAsync(MLProject, foc)
    End If

    Dim newResourceRowList = Await CheckForModifiedTextsAsync(MLProject)

    MarkRequiredResources(MLProject)

    'Check if there is any support mode for singlecomponent 
    Await GetSuppportModeInClassAsync(MLProject)

    Await StoreDirtyResourcesAsync(newResourceRowList, MLProject)

    MLProject.CheckForInconsistentCase
    Await SetTabIndexAsync(CType(currentTabIndex, enumTabNumbers))
    Finally
    Me.ShowProjectsList()
    EnableUserInterface(True)
    End Try
  End Function

#End Region

End Class
