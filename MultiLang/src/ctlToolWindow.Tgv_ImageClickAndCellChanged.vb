' Handles events from the source, controls and resources tree grids. Clicking the image on an
' optional-translation row applies one select-or-deselect action to that row or to every selected
' translatable row, while the user interface is disabled. Reordering a column in one grid copies
' the new display order to the other two and stores each language column's position in every
' active project's translation store. Delayed cell changes in the controls and source grids show
' the matching control or source line. Errors are kept and reported after the Try block, because
' Visual Basic does not allow Await inside a Catch.
Imports EnvDTE

Imports MultiLang.clsParseTSQL
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports Microsoft.VisualStudio
Imports TreeGridViewVirtual
Imports System.Resources
Imports System.Runtime.ExceptionServices
Imports MultiLangProject
Imports MultiLangUI.ctlLanguageEditorSource
Imports Microsoft.VisualBasic.MyServices
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic.Syntax
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports MultiLangUI
Imports Microsoft.CodeAnalysis.Text
Imports Microsoft.VisualStudio.Text.Classification
Imports Microsoft.VisualStudio.Text.Outlining
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "Public methods, Functions, Property, Event"

#Region "Grid Events handler"

    Private Async Sub tgv_TreeGridCellImageClick(tgv As Object, e As TreeGridCellImageClickEventArgs) Handles tgvSource.TreeGridCellImageClick, tgvControls.TreeGridCellImageClick, tgvResources.TreeGridCellImageClick
        Dim exCaught As Exception = Nothing
        Try
            Dim tgvThis As TreeGridView = DirectCast(tgv, TreeGridView)
            Dim nodTranslatableProxy As clsLanguageGridRow = DirectCast(e.Node, clsLanguageGridRow)

            ' Rows whose node type is not an optional translation are ignored, and the user
            ' interface is left untouched.
            If Not IsOptionalTranslation(nodTranslatableProxy.NodeType) Then Exit Sub

            Try
                'Select or deselect nodes based on action (checked state) of control image click.
                EnableUserInterface(False, False)
                ' The action is worked out once from the clicked row's node type and then applied
                ' to every collected node. A mixed selection therefore ends up in the same state.
                Dim bAction = IsNotEnabled(nodTranslatableProxy.NodeType)

                'Get a list of translatable nodes, the image click was performed on or in case of a selected image click the selected translatable nodes.
                Dim lstTranslatableNodes As New List(Of clsLanguageGridRow)
                ' If the clicked row is not selected, only that row changes. If it is one of five
                ' selected rows, all five selected translatable nodes are collected and changed.
                If Not e.Row.Selected Then
                    lstTranslatableNodes.Add(nodTranslatableProxy)   'Add focused node (the one the image was clicked on)
                Else
                    GetSelectedTranslatableNodes(tgvThis, lstTranslatableNodes)  'Add all selected translatable control nodes
                End If

                ' The sender is matched by reference against the global grid fields. A grid that
                ' matches none of them leaves the list unprocessed.
                If tgvThis Is tgvSourceGlobal Then
                    Await SelectOrDeselectSourceNodesAsync(bAction, lstTranslatableNodes, True, False)
                ElseIf tgvThis Is tgvControlsGlobal Then
                    Await SelectOrDeselectControlsNodesAllProjectsAsync(bAction, lstTranslatableNodes)
                ElseIf tgvThis Is tgvResourcesGlobal Then
                    Await SelectOrDeselectResourceNodesAsync(bAction, lstTranslatableNodes)
                End If
            Finally
                ' This runs even when the awaited select or deselect call throws, so the user
                ' interface is always enabled again.
                EnableUserInterface(True, False)
            End Try

        Catch ex As Exception
            ' The exception is stored here and reported after the Try block, since Await cannot
            ' appear in a Catch.
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Sub

    Private Async Sub tgvControls_ColumnDisplayIndexChanged(tgv As Object, e As DataGridViewColumnEventArgs) Handles tgvSource.ColumnDisplayIndexChanged, tgvControls.ColumnDisplayIndexChanged, tgvResources.ColumnDisplayIndexChanged
        ' Setting DisplayIndex on the other grids raises this same event for them. This flag makes
        ' those nested calls exit at once instead of mirroring back and forth.
        If bInternalUpdate Then Exit Sub
        Dim exCaught As Exception = Nothing
        Try
            'Adjust preferences containing control to be translated
            bInternalUpdate = True
            Dim tgvThis As TreeGridView = DirectCast(tgv, TreeGridView)
            For Each ap In ActiveProjects
                ' Each store's bulk-update counter is raised before any column numbers are
                ' written. It is lowered by the awaited decrement once all columns are done.
                ap.TranslationStore.IncrementBulkUpdate()
            Next
            'Adjust other grids
            For Each col As DataGridViewColumn In DirectCast(tgvThis, DataGridView).Columns
                ' Columns are matched by Index, so all three grids need the same columns in the
                ' same order. For example, moving column 3 to display position 1 in the source
                ' grid also puts column 3 of the controls and resources grids at position 1.
                Dim idx As Int32 = col.Index
                If tgvThis Is tgvSourceGlobal Then
                    tgvControlsGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                    tgvResourcesGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                ElseIf tgvThis Is tgvControlsGlobal Then
                    tgvSourceGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                    tgvResourcesGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                ElseIf tgvThis Is tgvResourcesGlobal Then
                    tgvSourceGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                    tgvControlsGlobal.Columns.Item(idx).DisplayIndex = col.DisplayIndex
                End If
                ' Only language text columns have their position recorded, keyed by the language's
                ' IETF tag, in every active project.
                Dim tc As clsDgvLanguageTextColumn = TryCast(col, clsDgvLanguageTextColumn)
                If tc IsNot Nothing Then
                    For Each ap In ActiveProjects
                        ap.TranslationStore.SetColumnNumber(tc.LanguageIetfTag, col.DisplayIndex)
                    Next
                End If
            Next
            For Each ap In ActiveProjects
                Await ap.TranslationStore.DecrementBulkUpdateAsync()
            Next
        Catch ex As Exception
            exCaught = ex
        Finally
            ' The flag is cleared whether or not mirroring failed, so later column moves are still
            ' handled.
            bInternalUpdate = False
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Sub

    Private Async Sub tgvControls_CurrentCellChanged(sender As Object, e As EventArgs) Handles tgvControls.DelayedCellChangedInteractive
        Dim exCaught As Exception = Nothing
        Try
            ' Nothing happens when no project is active, the grid is busy, showing the selected
            ' control is turned off, or no row is selected.
            If ActiveProjects.Count <= 0 OrElse tgvControlsGlobal.InUnsiting OrElse tgvControlsGlobal.CurrentRow Is Nothing OrElse Not AddInSettings.ShowSelectedControl OrElse tgvControlsGlobal.SelectedRows.Count <= 0 Then Exit Sub

            Dim treeControlNode As clsLanguageGridRow
            ' When the current row is not part of the selection, the first selected row is used
            ' instead. Its virtual row index is mapped back to its tree node.
            If tgvControlsGlobal.CurrentRow.Selected Then
                treeControlNode = DirectCast(tgvControlsGlobal.CurrentNode, clsLanguageGridRow)
            Else
                treeControlNode = DirectCast(tgvControlsGlobal.GetNodeForVirtualIndex(tgvControlsGlobal.SelectedRows(0).Index), clsLanguageGridRow)
            End If
            Await ShowControlsNodeAsync(treeControlNode)

            ' After the control is shown, focus goes to the language editor if one exists,
            ' otherwise back to the grid.
            If LangEdit IsNot Nothing Then
                LangEdit.Focus()
            Else
                tgvControls.Focus()
            End If

        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Sub

    Private Async Sub tgvSource_CurrentCellChanged(sender As Object, e As EventArgs) Handles tgvSource.DelayedCellChangedInteractive
        Dim exCaught As Exception = Nothing
        Try
            ' Unlike the controls handler, this one also skips work while row renumbering is
            ' suspended.
            If ActiveProjects.Count <= 0 OrElse tgvSourceGlobal.CurrentRow Is Nothing OrElse tgvSourceGlobal.InUnsiting OrElse tgvSourceGlobal.RenumberingSuspended OrElse Not AddInSettings.ShowSelectedLine OrElse tgvSourceGlobal.SelectedRows.Count <= 0 Then Exit Sub

            Dim treeSourceNode = DirectCast(tgvSourceGlobal.CurrentNode, clsLanguageGridRow)
            ' Source rows whose project has no translation store are skipped before anything is
            ' shown.
            If treeSourceNode.MLProject.TranslationStore Is Nothing Then Exit Sub
            Dim aSourceLine = New Ref(Of clsLanguageGridRow)(treeSourceNode)
            Await ShowSourceLineAsync(aSourceLine)

            If LangEdit IsNot Nothing Then
                LangEdit.Focus()
            Else
                tgvSource.Focus()
            End If

        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Sub

#End Region

#End Region

End Class
