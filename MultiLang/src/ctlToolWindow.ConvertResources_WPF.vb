' Converts a project's WPF XAML nodes from hard-coded or numbered string resources to named
' resources, and back again. The forward path gets or fabricates a resource name for each XAML
' node and records it on the node and in the project's property store. It then passes the node
' list to XamlParser.SelectOrDeselectNodes for each affected WPF component and stores the dirty
' resources. The reverse path handles the components first, then deletes each named resource from
' the named-resources file, the property store and the resources tree, and saves once at the end.
Imports System.ComponentModel
Imports MultiLangProject
Imports MultiLangProjectDatabase

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region "WPF support"

    Private Async Function ConvertToNamedResources_WPF(MLProject As ProjectInfoEx) As Task
        ' Rows that are not clsXamlNode get no name, but they still count in the logged total and
        ' are passed to the parser.
        Dim listOfNodesWithHardCodedStrings As List(Of clsLanguageGridRow) = GetPotentialNamedResourceNodesWPF(MLProject)
        Dim componentNode As clsXamlNode
        Dim MLLanguageList As IEnumerable(Of clsLanguageGridRow)

        For Each row As clsLanguageGridRow In listOfNodesWithHardCodedStrings
            componentNode = TryCast(row, clsXamlNode)
            If componentNode IsNot Nothing Then
                Dim resourceName As String = Nothing
                resourceName = Await MLProject.GetOrFabricateResourceNameAsync(row.StringId, row.OriginalText, Nothing)

                ' This node is the same object later handed to the parser, so it already carries
                ' the new name at that point.
                componentNode.ResourceName = resourceName

                Dim propertyRowEx As IControlProperty = Await GetPropertyRowAsync(MLProject, row.ComponentName, row.FullName)
                Await MLProject.ProjectInfo.SetResourceNameAsync(propertyRowEx, resourceName)
            End If
        Next
        ' Only translatable rows of this project decide which components are visited; for example,
        ' rows in files A, A and B give two components.
        MLLanguageList = listOfNodesWithHardCodedStrings.Where(Function(x) IsTranslatable(x.NodeType) AndAlso x.MLProject Is MLProject)
        Dim uniqueComponents As HashSet(Of String) = MLLanguageList.Select(Function(x) x.ComponentName).ToHashSet

        Log($"Replacing numbered resources with named resources for {listOfNodesWithHardCodedStrings.Count} node(s) in {uniqueComponents.Count} XAML file(s)")

        For Each componentName As String In uniqueComponents
            ' A component that cannot be found by its internal name, or is not a WPF UI type, is
            ' skipped with no further action.
            Dim clsComponent As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(componentName)
            If clsComponent IsNot Nothing Then
                Log($"Processing {componentName}")
                If IsWPF(clsComponent.UiType) Then
                    Await XamlParser.SelectOrDeselectNodes(True, listOfNodesWithHardCodedStrings, clsComponent)
                End If
            End If
        Next
        Await StoreDirtyResourcesAsync(Nothing, MLProject)
    End Function

    Private Async Function ConvertToNumberedResources_WPF(MLProject As ProjectInfoEx) As Task
        Dim listOfNodesWithNamedResources As List(Of clsLanguageGridRow) = GetNamedResourceNodes_WPF(MLProject)
        Dim namedResourceNodes As IEnumerable(Of clsLanguageGridRow) = listOfNodesWithNamedResources.Where(Function(x) IsTranslatable(x.NodeType) AndAlso x.MLProject Is MLProject)

        Dim uniqueComponents As HashSet(Of String) = namedResourceNodes.Select(Function(x) x.ComponentName).ToHashSet
        ' A set of FullName values, so several rows sharing one resource cause only one deletion.
        Dim uniqueResources As HashSet(Of String) = namedResourceNodes.Select(Function(x) x.FullName).ToHashSet

        Log($"Replacing named resources with numbered resources for {namedResourceNodes.Count} node(s) in {uniqueComponents.Count} source file(s)")

        For Each componentName As String In uniqueComponents
            Dim clsComponent As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(componentName)
            If clsComponent IsNot Nothing Then
                Log($"Processing {componentName}")
                If IsWPF(clsComponent.UiType) Then
                    ' namedResourceNodes is a lazy query, so ToList re-runs the filter for each
                    ' component.
                    Await XamlParser.SelectOrDeselectNodes(True, namedResourceNodes.ToList(), clsComponent)
                End If
            End If
        Next

        ' Either lookup may return Nothing; the null-conditional call and the IsNot check below
        ' handle that case.
        Dim componentNode As clsLanguageGridRow = FindComponentInResourcesTreeByInternalName(MLProject, MLProject.FileForNamedResources)
        Dim namedResourceFile As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(MLProject.FileForNamedResources)


        For Each fullName As String In uniqueResources
            ' The local name is the last part after splitting; with a dot delimiter,
            ' "Form1.Label1.Text" gives "Text".
            Dim parts() As String = fullName.Split(DelimiterDot)
            Dim ub As Integer = parts.GetUpperBound(0)
            Dim localName As String = parts(ub)
            namedResourceFile?.DeleteResource(localName)
            ' The property entry is removed even when the named-resources file was not found.
            Await MLProject.ProjectInfo.RemoveSinglePropertyAsync(MLProject.FileForNamedResources, fullName)
            If componentNode IsNot Nothing Then
                Dim row As clsLanguageGridRow = FindNodeWithFullNameRecursive(componentNode.Nodes, fullName)
                If row IsNot Nothing Then
                    componentNode.Nodes.Remove(row)
                End If
            End If
        Next
        ' Properties are saved once, after all removals are done.
        Await MLProject.ProjectInfo.SavePropertiesAsync()
        Await StoreDirtyResourcesAsync(namedResourceNodes.ToList(), MLProject)
        ' Scan results are saved only when caching of additional information is enabled.
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults
        End If
    End Function

    Private Async Function Execute_Command_test() As Task
        ' The exception is captured here and handled after the Try block, because Visual Basic
        ' does not allow Await inside a Catch block.
        Dim error1 As Exception = Nothing
        Try
            Await WaitABit()
        Catch ex As Exception
            error1 = ex
        End Try
        If error1 IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(error1, "Unhandled error", True)
        End If
    End Function

#End Region

End Class
