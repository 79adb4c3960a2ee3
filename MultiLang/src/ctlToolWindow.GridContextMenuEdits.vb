' Handles grid context-menu commands of the tool window: copying the original text into the
' clicked language column, removing a translation, deleting a resource, and setting whether
' components are ignored. Most handlers first choose between the right-clicked row alone and the
' selected rows, using the clicked row when it is outside the selection or at most one row is
' selected. Changed rows collect in a dirty list and the touched projects in a set, so each
' project is stored once after all rows are processed. Exceptions are captured in the Try and
' reported after it, because Visual Basic does not allow Await inside a Catch block.
Imports MultiLang.MultiLangProject
Imports MultiLangProjectDatabase
Imports EnvDTE
Imports VSLangProj
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports System.Runtime.InteropServices
Imports Microsoft.CodeAnalysis
Imports Microsoft.Build.Locator
Imports MultiLangDteUtil
Imports System.Drawing
Imports Microsoft.Build.Evaluation
Imports EnvDTE80
Imports VSLangProj80
Imports ExtensionMethods.XmlExtensionMethods
Imports System.Runtime.CompilerServices
Imports System.Collections.Immutable

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "Grid Context Menu"

    Private Async Sub cmiFromCurrentText_Click(sender As Object, e As EventArgs) Handles cmiCopyFromCurrentText.Click

        Dim ex As Exception = Nothing
        Dim dirtyResources As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)

        Try

            ' Shared by reference with every helper call; once a call leaves it True, the loop
            ' stops after that row.
            Dim applyToAll As New Ref(Of Boolean)(False)
            ' A HashSet, so a project touched by several rows is stored only once.
            Dim containingProjects As New HashSet(Of ProjectInfoEx)

            'Current cell
            If MouseClickNode IsNot Nothing Then
                ' Example: right-clicking an unselected row while three other rows are selected
                ' updates only the clicked row.
                If MouseClickNode.Selected = False OrElse MouseClickGrid.SelectedRows.Count <= 1 Then
                    ' The row's original text becomes the text for the clicked language, with the
                    ' status set to edited.
                    Await UpdateLanguageStringAsync(MouseClickNode, MouseClickNode.OriginalText, ITranslation.enumTranslationStatus.tsEdited, MouseClickLang, False, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, dirtyResources, applyToAll)
                    containingProjects.Add(MouseClickNode.MLProject)
                    ' Skips the selected-rows loop and goes straight to storing.
                    GoTo DataBaseAction
                End If
            End If

            'Selected rows
            MultiUseInfo.ApplyToAll = False

            For Each gridRow As DataGridViewRow In MouseClickGrid.SelectedRows
                ' The grid is virtual, so the visible row index is mapped back to its node.
                Dim row As clsLanguageGridRow = MouseClickGrid.GetNodeForVirtualIndex(gridRow.Index)

                'module type not enabled
                If IsEnabled(row.NodeType) = False Then Continue For

                Await UpdateLanguageStringAsync(row, row.OriginalText, ITranslation.enumTranslationStatus.tsEdited, MouseClickLang, True, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, dirtyResources, applyToAll)
                containingProjects.Add(row.MLProject)

                If applyToAll.Value Then Exit For

            Next

DataBaseAction:

            'Save all parts
            For Each project As ProjectInfoEx In containingProjects
                ' Each project is given the whole dirty list collected across all rows.
                Await StoreDirtyResourcesAsync(dirtyResources, project)
            Next

        Catch ex2 As Exception
            ex = ex2
        End Try

        ' Reported here rather than in the Catch, since the report is awaited.
        If ex IsNot Nothing Then Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)

    End Sub

    Private Async Sub cmiRemoveTranslation_Click(sender As Object, e As EventArgs) Handles cmiRemoveTranslation.Click

        Dim ex As Exception = Nothing

        Try

            Dim applyToAll As New Ref(Of Boolean)(False)
            Dim containingProjects As New HashSet(Of ProjectInfoEx)
            ' Filled by RemoveLanguageStringAsync with the rows that must be stored.
            Dim dirtyResources As New List(Of clsLanguageGridRow)

            'Current cell
            If MouseClickNode IsNot Nothing Then
                If MouseClickNode.Selected = False OrElse MouseClickGrid.SelectedRows.Count <= 1 Then
                    Await RemoveLanguageStringAsync(MouseClickNode, MouseClickLang, False, dirtyResources, applyToAll)
                    containingProjects.Add(MouseClickNode.MLProject)
                    GoTo DataBaseAction
                End If
            End If

            'Selected rows
            MultiUseInfo.ApplyToAll = False

            For Each row As DataGridViewRow In MouseClickGrid.SelectedRows
                Dim l As clsLanguageGridRow = MouseClickGrid.GetNodeForVirtualIndex(row.Index)

                'module type not enabled
                If IsEnabled(l.NodeType) = False Then Continue For
                ' The loop path is the same as in the copy handler, but passes no text or status.
                Await RemoveLanguageStringAsync(l, MouseClickLang, True, dirtyResources, applyToAll)
                containingProjects.Add(l.MLProject)

                If applyToAll.Value Then Exit For
            Next

DataBaseAction:

            'Save all parts
            For Each project As ProjectInfoEx In containingProjects
                Await StoreDirtyResourcesAsync(dirtyResources, project)
                ' Run after each project's store, so the check sees the state with the
                ' translations removed.
                project.CheckForInconsistentCase()
            Next

        Catch ex2 As Exception
            ex = ex2
        End Try

        If ex IsNot Nothing Then Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)

    End Sub

    Private Async Sub cmiDeleteResource_Click(sender As Object, e As EventArgs) Handles cmiDeleteResource.Click

        Dim ex As Exception = Nothing

        Try

            Dim project As ProjectInfoEx = MouseClickNode.MLProject
            Dim resourceName As String = MouseClickNode.Name
            ' Captured first, because the node is detached from this parent only after storage
            ' succeeds.
            Dim oldParent As TreeGridViewVirtual.TreeGridNode = MouseClickNode.Parent

            Await project.ProjectInfo.RemoveSinglePropertyAsync(MouseClickNode.ComponentName, MouseClickNode.FullName)
            ' The property is removed from the project information and saved before any resource
            ' file is changed.
            Await project.ProjectInfo.SavePropertiesAsync()

            ' For ASP.NET Core resx, the deletion is only queued and the original language is
            ' marked dirty for the component; otherwise the resource is deleted at once from the
            ' named-resource file, if that file is found.
            If MouseClickNode.AspNetCoreResx Then
                project.DeletedAspCoreResources.Add(MouseClickNode.ComponentName, resourceName)
                project.DirtyAspCoreLanguages.Add(MouseClickNode.ComponentName, project.OriginalIetfTag)
            Else

                Dim file As clsFormOrControl = project.FormsAndControls.FindByInternalName(project.FileForNamedResources)
                If file IsNot Nothing Then file.DeleteResource(resourceName)

            End If

            ' No dirty rows are passed; only the pending project changes from above are stored.
            Await StoreDirtyResourcesAsync(Nothing, project)

            oldParent.Nodes.Remove(MouseClickNode)
            project.CheckForInconsistentCase()

        Catch ex2 As Exception
            ex = ex2
        End Try

        If ex IsNot Nothing Then Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)

    End Sub

    Private Async Sub cmiIgnoreThisComponent_Click(sender As Object, e As EventArgs) Handles cmiIgnoreThisComponent.Click

        Dim ex As Exception = Nothing

        Try

            Dim selectedNodes As New List(Of clsLanguageGridRow)
            ' The menu item's Tag holds the ignore state to apply, so the same item can serve for
            ' both setting and clearing.
            Dim state As Boolean = CBool(cmiIgnoreThisComponent.Tag)

            ' Same choice as the other handlers, merged into one condition, with the selected
            ' nodes gathered by a helper.
            If MouseClickNode IsNot Nothing AndAlso (MouseClickNode.Selected = False OrElse MouseClickGrid.SelectedRows.Count <= 1) Then

                'Current cell
                selectedNodes.Add(MouseClickNode)

            Else

                'Selected rows
                GetSelectedNodes(MouseClickGrid, selectedNodes)

            End If

            ' One call applies the state to all collected nodes.
            Await IgnoreModulesForNodesAsync(state, selectedNodes)

        Catch ex2 As Exception
            ex = ex2
        End Try

        If ex IsNot Nothing Then Await ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)

    End Sub

#End Region

End Class
