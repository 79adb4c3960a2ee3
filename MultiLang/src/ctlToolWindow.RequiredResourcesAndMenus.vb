' Marks resource rows as required when scanned controls, XAML nodes or source strings refer to
' them, and refreshes the captions, enabled flags and project name that the tool window's menu
' reads through PropertyChanged. For managed projects the match is by resource full name against
' the named-resources component; otherwise it is by numeric string id against the resources root.
' The local variant does the same for one form's local resource file, then removes resource rows
' tied to disabled controls. Incremental search resets the shared search settings, tries the
' active grid's current row and falls back to searching onward.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow : Inherits UserControl
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Collects every referenced name, then walks the translatable resource rows and flags those
    ''' referenced. Rows are only ever set here, never reset, so a row flagged earlier stays
    ''' flagged.
    ''' </summary>
    Private Sub MarkRequiredResources(ByVal MLProject As ProjectInfoEx)
        If MLProject.ManagedCode Then
            ' A HashSet gives constant-time lookup per resource row and absorbs duplicate names
            ' coming from several referencing nodes.
            Dim ReferencedNamedResources As New HashSet(Of String)
            Dim NamedResources = GetNamedResourceNodes(MLProject)
            For Each ResourceNode As clsLanguageGridRow In NamedResources
                ReferencedNamedResources.Add(ResourceNode.FullName)
            Next

            Dim EnabledNodes As New List(Of clsLanguageGridRow)
            GetEnabledNodes(MLProject.RootNodeControls, EnabledNodes, (False))
            For Each EnabledNode As clsLanguageGridRow In EnabledNodes
                ' Only enabled rows that are clsXamlNode contribute a name, taken from
                ' ResourceNameFromScan.
                Dim LanguageNode = TryCast(EnabledNode, clsXamlNode)
                If LanguageNode IsNot Nothing Then
                    ReferencedNamedResources.Add(LanguageNode.ResourceNameFromScan)
                End If
            Next

            ' Only rows under the component named by FileForNamedResources are matched; if that
            ' component is not found, nothing is flagged in the managed branch.
            Dim ResourcesRoot = FindComponentInResourcesTreeByInternalName(MLProject, MLProject.FileForNamedResources)
            If ResourcesRoot IsNot Nothing Then
                Dim ResourcesList As New List(Of clsLanguageGridRow)
                GetTranslatableNodes(ResourcesRoot.Nodes, ResourcesList)
                For Each ResourceNode As clsLanguageGridRow In ResourcesList
                    If ReferencedNamedResources.Contains(ResourceNode.FullName) Then
                        Select Case ResourceNode.NodeType
                            Case enumNodeType.ntUndefined
                            Case enumNodeType.ntFixedResourceRequired
                        End Select
                        ' A dotted full name such as Form1.Text is flagged as a fixed required
                        ' resource, while a plain name such as Greeting is flagged as a named
                        ' required resource.
                        If ResourceNode.FullName.Contains(".") Then
                            ResourceNode.NodeType = enumNodeType.ntFixedResourceRequired
                        Else
                            ResourceNode.NodeType = enumNodeType.ntNamedResourceRequired
                        End If
                    End If
                Next
            End If
        Else
            ' Unmanaged projects match by numeric StringId rather than by name, so every resource
            ' row sharing a referenced id is flagged.
            Dim ReferencedFixedResources = GetEnabledNodes(MLProject.RootNodeSource)
            Dim ReferencedFixedResourcesIds As New HashSet(Of Int32)
            For Each ResourceNode As clsLanguageGridRow In ReferencedFixedResources
                ReferencedFixedResourcesIds.Add(ResourceNode.StringId)
            Next

            Dim ResourcesRoot = MLProject.RootNodeResources
            Dim ResourcesList As New List(Of clsLanguageGridRow)
            GetTranslatableNodes(ResourcesRoot.Nodes, ResourcesList)
            For Each ResourceNode As clsLanguageGridRow In ResourcesList
                If ReferencedFixedResourcesIds.Contains(ResourceNode.StringId) Then
                    ' Every match here gets the named flag, with no split by name shape as in the
                    ' managed branch.
                    ResourceNode.NodeType = enumNodeType.ntNamedResourceRequired
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works on a single form or control. Both its node in the controls tree and its local resource
    ''' root must be found, otherwise it returns without changing anything.
    ''' </summary>
    Private Sub MarkRequiredResourcesLocal(ByVal MLProject As ProjectInfoEx, ByVal foc As clsFormOrControl, ByVal IsAsp As Boolean)
        If foc.LocalResourceFile Is Nothing Then Exit Sub
        Dim FormNode = FindComponentInControlsTreeByRelativeName(MLProject, foc.RelativePath)
        Dim ResourcesRoot = FindComponentInResourcesTreeByRelativeName(MLProject, foc.LocalResourceFile.RelativePath)
        If FormNode Is Nothing OrElse ResourcesRoot Is Nothing Then Exit Sub
        Dim ReferencedNamedResources As New HashSet(Of String)
        Dim ControlNodes As New List(Of clsLanguageGridRow)
        GetEnabledNodes(FormNode, ControlNodes, (False))
        For Each LanguageNode In ControlNodes
            ' ASP pages carry the resource name on the HtmlStringInfo attached to the row; other
            ' forms read it from the controls node and skip names without content.
            If IsAsp Then
                Dim Info = TryCast(LanguageNode.AssociatedObject, HtmlStringInfo)
                If Info IsNot Nothing Then
                    ReferencedNamedResources.Add(Info.ResourceName)
                End If
            Else
                Dim CoreNode = TryCast(LanguageNode, clsControlsNodeBase)
                If CoreNode IsNot Nothing Then
                    Dim ResourceName = CoreNode.ResourceName
                    If ResourceName.HasContent Then
                        ReferencedNamedResources.Add(ResourceName)
                    End If
                End If
            End If
        Next

        Dim ResourcesList As New List(Of clsLanguageGridRow)
        GetTranslatableNodes(ResourcesRoot.Nodes, ResourcesList)
        For Each ResourceNode As clsLanguageGridRow In ResourcesList
            If ReferencedNamedResources.Contains(ResourceNode.FullName) Then
                ' Every local match is flagged fixed, whatever the shape of its name.
                ResourceNode.NodeType = enumNodeType.ntFixedResourceRequired
            End If
        Next

        ' Only direct children of the form node are checked. The lazy query enumerates
        ' FormNode.Nodes, while the removals below change ResourcesRoot.Nodes.
        Dim TrimmedControls = FormNode.Nodes.Where(Function(x As clsLanguageGridRow) IsNotEnabled(x.NodeType))
        For Each TrimmedNode As clsLanguageGridRow In TrimmedControls
            Dim TrimmedControl = TryCast(TrimmedNode, clsControlsNodeBase)
            If TrimmedControl IsNot Nothing Then
                ' Only the first top-level resource row whose full name equals the control's
                ' resource name is removed.
                Dim TrimmedResource = DirectCast(ResourcesRoot.Nodes.FirstOrDefault(Function(x) DirectCast(x, clsLanguageGridRow).FullName = TrimmedControl.ResourceName), clsLanguageGridRow)
                If TrimmedResource IsNot Nothing Then
                    ResourcesRoot.Nodes.Remove(TrimmedResource)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' CallerMemberName supplies the calling member's name when none is passed; the callers in this
    ''' file pass NameOf explicitly because they set properties from inside other methods.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Menu entry point. With no active projects it offers project selection, but only when
    ''' settings allow it and the solution has projects. Otherwise it may offer a rescan dialog that
    ''' lists the active project names comma-separated, for example App,Lib.
    ''' </summary>
    Public Async Function SelectedViaAddInMenuAsync() As Task
        If ActiveProjects Is Nothing OrElse ActiveProjects.Count = 0 Then
            If AddInSettings.ShowSelectDialog AndAlso oDte.Solution.Projects.Count > 0 Then
                Await ShowSelectProjectDialogAsync()
            End If
        Else
            If AddInSettings.ShowRescanDialog Then
                Dim ProjectNames As String = ""
                For Each MLProject In ActiveProjects
                    If ProjectNames.Length > 0 Then ProjectNames &= ","
                    ProjectNames &= MLProject.Project.Name
                Next
                ' The rescan dialog is a form, so execution moves to the main thread before the
                ' form is created.
                Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                Using frmRescan As New frmRescanProject
                    Select Case frmRescan.ShowRescanDialog(ProjectNames, oDte.Solution.Projects.Count)
                        Case frmRescanProject.enumRescanResponse.rrSelectProject
                            Await ShowSelectProjectDialogAsync()
                        Case frmRescanProject.enumRescanResponse.rrRescan
                            ' Rescan is requested for both passes of the double scan.
                            Await DoubleScanAllProjectsAsync(enumScanRestore.Rescan, enumScanRestore.Rescan, True, False)
                    End Select
                End Using
            End If
        End If
    End Function

    ''' <summary>
    ''' Recomputes menu state each time the menu opens. The locals start as disabled, so when no
    ''' matching component is found the component command stays off and its caption keeps the
    ''' generic text set below.
    ''' </summary>
    Public Async Function RefreshMenuOpeningAsync() As Task
        Dim CurrentMenuProjectItem As ProjectItem = Nothing
        Dim EnabledRescanProject As Boolean = False
        Dim EnabledRescanObject As Boolean = False

        Caption_rescan_current_component = MLString.ml_string(3957, "Rescan current component")

        ' The exception is stored and handled after the Try, because Visual Basic does not allow
        ' Await inside a Catch block.
        Dim ErrorOccured As Exception = Nothing
        Try
            ' A full rescan of all projects is only offered when more than one project is active.
            Enabled_full_rescan_all_projects = ActiveProjects IsNot Nothing AndAlso ActiveProjects.Count > 1
            OnPropertyChanged(NameOf(Enabled_full_rescan_all_projects))

            ' The branches below cover the case where either the project item or the project comes
            ' back Nothing.
            GetCurrentProjectItemAndProject(CurrentMenuProjectItem, MenuCommandProject)

            If MenuCommandProject IsNot Nothing Then
                CurrentProjectName = $"({MenuCommandProject.ProjectName})"
                EnabledRescanProject = True
                If MenuCommandProject.WebProject Then
                    Caption_rescan_controls = MLString.ml_string(1527, "Rescan ASP/HTML")
                Else
                    Caption_rescan_controls = MLString.ml_string(417, "Rescan Controls")
                End If
                OnPropertyChanged(NameOf(Caption_rescan_controls))

                If CurrentMenuProjectItem IsNot Nothing Then
                    ' A component caption such as "Rescan Form1" is used only when the current
                    ' item maps to a scanned form or control.
                    Dim SearchItem As clsFormOrControl = Await MenuCommandProject.FormsAndControls.FindByProjectItem(CurrentMenuProjectItem, (True))
                    If SearchItem IsNot Nothing Then
                        EnabledRescanObject = True
                        Caption_rescan_current_component = String.Format(MLString.ml_string(508, "Rescan {0}"), SearchItem.InternalName)
                    End If
                End If
            Else
                CurrentProjectName = MLString.ml_string(1658, "(Current project)")
                EnabledRescanProject = False
            End If

            ' Notifications are raised after every value has been assigned, so bound menu items
            ' read a consistent state.
            OnPropertyChanged(NameOf(CurrentProjectName))
            Enabled_rescan_current_project = EnabledRescanProject
            OnPropertyChanged(NameOf(Enabled_rescan_current_project))
            Enabled_rescan_current_component = EnabledRescanObject
            OnPropertyChanged(NameOf(Enabled_rescan_current_component))
            OnPropertyChanged(NameOf(Caption_rescan_current_component))
        Catch ex As Exception
            ErrorOccured = ex
        End Try

        If ErrorOccured IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ErrorOccured, "Unhandled error", True)
        End If
    End Function

    ''' <summary>
    ''' Overwrites the shared search settings on each call: case-insensitive, forward, starts-with
    ''' matching on the current text of visible rows, across all search modes.
    ''' </summary>
    Public Async Function IncrementalSearchAsync(SearchText As String) As Task
        Dim SearchInfo As clsSearchInfo = modGlobal.SearchInfo
        SearchInfo.SearchMode = enumSearchMode.smAll
        SearchInfo.CaseSensitive = False
        SearchInfo.Forwards = True
        SearchInfo.MatchMode = enumMatchMode.StartsWith
        SearchInfo.MatchFullString = False
        SearchInfo.IgnoreAndSigns = True
        SearchInfo.SearchHidden = False
        SearchInfo.LanguageMode = enumSearchLanguages.slCurrentText
        SearchInfo.SearchLangIetfTag = String.Empty

        SearchInfo.SetSearchText(SearchText)

        ' Next and previous are enabled only when the new text leaves the search valid.
        Enabled_search_next_prev = modGlobal.SearchInfo.Valid
        OnPropertyChanged(NameOf(Enabled_search_next_prev))

        Dim ActiveTreeView As TreeGridView = Nothing
        Dim SearchLocated As Boolean = False
        ' Tabs other than these three grids leave ActiveTreeView as Nothing, so the search goes
        ' straight to SearchNextAsync.
        Select Case UITabIndex
            Case enumTabNumbers.tnControls
                ActiveTreeView = tgvControlsGlobal
            Case enumTabNumbers.tnSource
                ActiveTreeView = tgvSourceGlobal
            Case enumTabNumbers.tnResources
                ActiveTreeView = tgvResourcesGlobal
        End Select

        If ActiveTreeView IsNot Nothing AndAlso ActiveTreeView.CurrentRow IsNot Nothing Then
            ' A hit on the current row itself ends the search there; only a miss, or no current
            ' row, moves on through SearchNextAsync(False).
            SearchLocated = SearchCore(CType(ActiveTreeView.CurrentNode, clsLanguageGridRow))
        End If
        If SearchLocated Then Exit Function
        Await SearchNextAsync(False)
    End Function

End Class
