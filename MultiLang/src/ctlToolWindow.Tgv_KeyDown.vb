' Handles keyboard shortcuts for the controls, resources and source tree grids of the tool window.
' Space toggles a state for the current row or for the selected rows. Plain Space enables or
' disables translation, Shift+Space hides or shows items, and Ctrl+Shift+Space toggles whether the
' module is ignored. Which helper runs depends on which grid raised the event, found by comparing
' it with the tgv...Global references. Left and Right collapse or expand the current node.
Option Explicit On
Imports MultiLangCommon
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits UserControl

    ''' <summary>
    ''' Wired to all three grids, so the sender must be cast back to find out which one had the key.
    ''' A grid with no current row ignores the key.
    ''' </summary>
    Private Async Sub tgv_KeyDown(sender As Object, e As KeyEventArgs) Handles tgvControls.KeyDown, tgvResources.KeyDown, tgvSource.KeyDown
        Dim exError As Exception = Nothing
        Try
            Dim tgv As TreeGridView

            If e.KeyCode = Keys.Space Then
                tgv = CType(sender, TreeGridView)
                If tgv.CurrentRow Is Nothing Then
                    Exit Sub
                End If

                Try
                    ' The interface stays disabled while the awaited updates run. The Finally
                    ' block turns it back on even when a helper throws.
                    EnableUserInterface(False, False)
                    ' The target state always comes from this clicked node, not from each selected
                    ' node. A mixed selection therefore gets one value: if the clicked node is
                    ' enabled, enable is False and every node in the list is disabled.
                    Dim clickedNode As clsLanguageGridRow = CType(tgv.CurrentNode, clsLanguageGridRow)
                    Dim nodes As New List(Of clsLanguageGridRow)
                    ' Add clicked node if not already included
                    If Not tgv.CurrentRow.Selected Then
                        nodes.Add(clickedNode)
                    Else
                        ' Add selected nodes
                        GetSelectedTranslatableNodes(tgv, nodes)
                    End If

                    ' Modifiers And Shift gives a nonzero value when Shift is held, and VB turns
                    ' that into True.
                    If (e.Modifiers And Keys.Shift) Then
                        If (e.Modifiers And Keys.Control) Then
                            ' Toggle whether module is ignored
                            If clickedNode.Selected Then
                                ' Also add selected nodes which are not translatable
                                For Each selectedRow As DataGridViewRow In tgv.SelectedRows
                                    ' Only non-project rows that are not translatable are added
                                    ' here, so module ignoring also reaches rows the earlier
                                    ' selection gathering left out.
                                    Dim node As clsLanguageGridRow = CType(tgv.GetNodeForVirtualIndex(selectedRow.Index), clsLanguageGridRow)
                                    If node.NodeType <> enumNodeType.ntProject AndAlso IsNotTranslatable(node.NodeType) Then
                                        nodes.Add(node)
                                    End If
                                Next
                            End If
                            ' The ignore flag is read for the clicked node's module, then inverted
                            ' and applied to every collected node.
                            Dim isIgnored As Boolean = clickedNode.MLProject.ProjectInfo.IsIgnoredModule(clickedNode.ComponentName)
                            Await IgnoreModulesForNodesAsync(Not isIgnored, nodes)
                        Else
                            ' The new hidden value is True only when the clicked node has neither
                            ' IsHidden nor IsHiddenString set. Either flag makes the keypress
                            ' unhide. Resources check IsHidden alone.
                            If IsTranslatable(clickedNode.NodeType) Then
                                If tgv Is tgvSourceGlobal Then
                                    ' Toggle whether source code is hidden
                                    Await ShowOrHideSourceNodesAsync(Not clickedNode.IsHidden AndAlso Not clickedNode.IsHiddenString, nodes, True, AddInSettings.HideInSourceCode)
                                ElseIf tgv Is tgvControlsGlobal Then
                                    ' Toggle whether control is hidden
                                    Await ShowOrHideControlsAndHtmlNodesAsync(Not clickedNode.IsHidden AndAlso Not clickedNode.IsHiddenString, nodes)
                                ElseIf tgv Is tgvResourcesGlobal Then
                                    ' Toggle whether resource is hidden
                                    Await ShowOrHideResourceNodesAsync(Not clickedNode.IsHidden, nodes)
                                End If
                            End If
                        End If
                    Else
                        If IsTranslatable(clickedNode.NodeType) Then
                            ' Toggle whether translation is enabled
                            Dim enable As Boolean = IsNotEnabled(clickedNode.NodeType)
                            If tgv Is tgvSourceGlobal Then
                                Await SelectOrDeselectSourceNodesAsync(enable, nodes, True, False)
                            ElseIf tgv Is tgvControlsGlobal Then
                                Await SelectOrDeselectControlsNodesAllProjectsAsync(enable, nodes)
                            ElseIf tgv Is tgvResourcesGlobal Then
                                Await SelectOrDeselectResourceNodesAsync(enable, nodes)
                            End If
                        End If
                    End If
                Finally
                    EnableUserInterface(True, False)
                End Try
            ElseIf e.KeyCode = Keys.Left Then
                tgv = CType(sender, TreeGridView)
                If tgv.CurrentRow Is Nothing Then
                    Exit Sub
                End If

                ' Left collapses and Right expands the current node, without changing the
                ' selection.
                Await modGlobal.CollapseOnMainThreadAsync(CType(tgv.CurrentNode, clsLanguageGridRow))
            ElseIf e.KeyCode = Keys.Right Then
                tgv = CType(sender, TreeGridView)
                If tgv.CurrentRow Is Nothing Then
                    Exit Sub
                End If

                Await ExpandOnMainThreadAsync(CType(tgv.CurrentNode, clsLanguageGridRow))
            End If
        Catch ex As Exception
            exError = ex
        End Try

        ' The error is reported after the Try block because VB does not allow Await inside a
        ' Catch.
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub

End Class
