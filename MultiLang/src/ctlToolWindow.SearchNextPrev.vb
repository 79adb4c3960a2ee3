' Implements next and previous search across the tool window's three tree grids (controls, source
' code and additional resources), driven by the shared SearchInfo state and the current tab in
' UITabIndex. Each search first looks from the active grid's current node in the search direction.
' If that finds nothing, it tries other grids in a fixed cycle, passing Nothing as their current
' node. Last, it returns to the starting grid and searches up to its current node. A match has its
' parent expanded and hidden-row state updated. The window then switches to the tab that owns the
' match's node type, clears that grid's selection, scrolls the row into view and selects it.
Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLangDteUtil

Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports TreeGridView
Imports TreeGridViewVirtual
Imports VB = Microsoft.VisualBasic
Imports Microsoft.CodeAnalysis.CodeActions
Imports MultiLangCS
Imports System.ComponentModel.DataAnnotations
Imports MultiLangOnline
Imports Microsoft.CodeAnalysis.CSharp.Syntax

Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.CSharp.Formatting
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.VisualStudio.Shell

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Finds the next match and shows it. MessageOnFail decides whether a failed search tells the
    ''' user, so a caller can run it silently; SearchPrevAsync has no such switch and always reports
    ''' failure.
    ''' </summary>
    Private Async Function SearchNextAsync(MessageOnFail As Boolean) As System.Threading.Tasks.Task
        Dim FoundNode As clsLanguageGridRow = Nothing
        Dim WasFromWrappedSearch As Boolean = False

        ' When SearchInfo is not valid, nothing is searched, no message is shown and selection
        ' stays as it was.
        If SearchInfo.Valid Then
            Select Case SearchInfo.SearchMode
                ' Single-grid modes use two calls on the same grid, each given its current node.
                ' The second call runs only when the first returns Nothing, which makes the search
                ' wrap within that grid.
                Case enumSearchMode.smControls
                    WasFromWrappedSearch = False
                    FoundNode = SearchForwardsFromCurrent(tgvControlsGlobal.Nodes, tgvControlsGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchForwardsToCurrent(tgvControlsGlobal.Nodes, tgvControlsGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                Case enumSearchMode.smSourceCode
                    WasFromWrappedSearch = False
                    FoundNode = SearchForwardsFromCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchForwardsToCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                Case enumSearchMode.smAdditionalResources
                    WasFromWrappedSearch = False
                    FoundNode = SearchForwardsFromCurrent(tgvResourcesGlobal.Nodes, tgvResourcesGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchForwardsToCurrent(tgvResourcesGlobal.Nodes, tgvResourcesGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                ' In the all-grids mode the order depends on the visible tab, cycling Controls,
                ' then Source, then Resources, then back. For example, on the Source tab with no
                ' further match after the current row, Resources is tried, then Controls, then
                ' Source up to its current row. A UITabIndex outside these three cases leaves
                ' FoundNode as Nothing and falls through to the "no more" handling.
                Case enumSearchMode.smAll

                    Select Case UITabIndex
                        Case enumTabNumbers.tnControls
                            WasFromWrappedSearch = False
                            FoundNode = SearchForwardsFromCurrent(tgvControlsGlobal.Nodes,
                                tgvControlsGlobal.CurrentNode, WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                ' Grids other than the starting one get Nothing instead of their
                                ' own CurrentNode, so their search does not begin from the row
                                ' that happens to be current there.
                                FoundNode = SearchForwardsToCurrent(tgvSourceGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvResourcesGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            ' Returning to the starting grid last means a match earlier in the
                            ' same grid is reached only after every other grid has been checked.
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvControlsGlobal.Nodes,
                                    tgvControlsGlobal.CurrentNode, WasFromWrappedSearch)
                            End If

                        ' Same pattern starting from the Source grid: Resources and then Controls
                        ' are checked before wrapping back to Source.
                        Case enumTabNumbers.tnSource
                            WasFromWrappedSearch = False
                            FoundNode = SearchForwardsFromCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                                WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvResourcesGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvControlsGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                                    WasFromWrappedSearch)
                            End If

                        ' Starting from Resources, the cycle continues to Controls, then Source,
                        ' and ends in Resources up to its current node.
                        Case enumTabNumbers.tnResources
                            WasFromWrappedSearch = False
                            FoundNode = SearchForwardsFromCurrent(tgvResourcesGlobal.Nodes,
                                tgvResourcesGlobal.CurrentNode, WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvControlsGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvSourceGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchForwardsToCurrent(tgvResourcesGlobal.Nodes,
                                    tgvResourcesGlobal.CurrentNode, WasFromWrappedSearch)
                            End If

                    End Select

            End Select

            ' With MessageOnFail False a failed search is silent and the current selection is left
            ' untouched.
            If FoundNode Is Nothing Then
                If MessageOnFail Then
                    Await ErrorMessageService.ShowMessageAsync(
                            MLString.ml_string(286, "No more occurances found."),
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' The parent is expanded first so the found row belongs to the visible tree before
                ' it is scrolled to and selected.
                FoundNode.ExpandParent()
                Log("FoundNode in SearchNext()")
                LogNodeInformation(FoundNode)
                ' A match inside a hidden row or hidden block is marked HiddenPending and the
                ' grid's virtual rows are renumbered. This happens before VirtualIndex is read for
                ' scrolling below. The UI is then switched to the partially hidden mode, and the
                ' property change is raised so anything bound to HiddenModeForUI updates.
                If FoundNode.IsHidden OrElse FoundNode.IsHiddenBlock Then
                    FoundNode.HiddenPending = True
                    FoundNode.Grid.NumberVirtualRows()
                    HiddenModeForUI = HiddenModeUI.PartiallyHidden
                    OnPropertyChanged("HiddenModeForUI")
                End If

                ' The node type decides which tab and grid show the match. Only source-code nodes
                ' go through ShowSourceLineAsync, and only controls nodes go through
                ' ShowControlsNodeAsync.
                If IsSourceCode(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnSource)
                    tgvSourceGlobal.ClearSelection()
                    ' ShowSourceLineAsync receives the node wrapped in a Ref and may hand back a
                    ' different node. FoundNode is reassigned from NodeRef.Value so that scrolling
                    ' and selection act on the node it returns, not the original match.
                    Dim NodeRef As New Ref(Of clsLanguageGridRow)(FoundNode)
                    Await ShowSourceLineAsync(NodeRef)
                    FoundNode = NodeRef.Value
                    EnsureRowVisible(tgvSourceGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                ElseIf IsRazor(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnSource)
                    tgvSourceGlobal.ClearSelection()
                    EnsureRowVisible(tgvSourceGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                ElseIf IsAdditionalResources(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnResources)
                    tgvResourcesGlobal.ClearSelection()
                    EnsureRowVisible(tgvResourcesGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                Else
                    ' Every other node type is treated as a controls node. ShowControlsNodeAsync
                    ' runs after the tab switch and selection clear but before the row is scrolled
                    ' into view.
                    Await SetTabIndexAsync(enumTabNumbers.tnControls)
                    tgvControlsGlobal.ClearSelection()
                    Await ShowControlsNodeAsync(FoundNode)
                    EnsureRowVisible(tgvControlsGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Mirrors SearchNextAsync in the opposite direction, with the same single-grid wrap and the
    ''' same handling of a found node. The difference is that the cross-grid cycle is reversed and a
    ''' failed search always shows the message.
    ''' </summary>
    Private Async Function SearchPrevAsync() As System.Threading.Tasks.Task
        Dim FoundNode As clsLanguageGridRow = Nothing
        Dim WasFromWrappedSearch As Boolean = False

        If SearchInfo.Valid Then
            Select Case SearchInfo.SearchMode
                ' Each single-grid mode searches backwards from the current node, then wraps
                ' within the same grid back to that node when the first call returns Nothing.
                Case enumSearchMode.smControls
                    WasFromWrappedSearch = False
                    FoundNode = SearchBackwardsFromCurrent(tgvControlsGlobal.Nodes, tgvControlsGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchBackwardsToCurrent(tgvControlsGlobal.Nodes, tgvControlsGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                Case enumSearchMode.smSourceCode
                    WasFromWrappedSearch = False
                    FoundNode = SearchBackwardsFromCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchBackwardsToCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                Case enumSearchMode.smAdditionalResources
                    WasFromWrappedSearch = False
                    FoundNode = SearchBackwardsFromCurrent(tgvResourcesGlobal.Nodes, tgvResourcesGlobal.CurrentNode,
                        WasFromWrappedSearch)
                    If FoundNode Is Nothing Then
                        WasFromWrappedSearch = False
                        FoundNode = SearchBackwardsToCurrent(tgvResourcesGlobal.Nodes, tgvResourcesGlobal.CurrentNode,
                            WasFromWrappedSearch)
                    End If
                ' Backwards in the all-grids mode the cycle runs Controls, then Resources, then
                ' Source, then back. For example, on the Controls tab with no earlier match,
                ' Resources is searched, then Source, and finally Controls back to its current
                ' row.
                Case enumSearchMode.smAll
                    Select Case UITabIndex
                        Case enumTabNumbers.tnControls
                            WasFromWrappedSearch = False
                            FoundNode = SearchBackwardsFromCurrent(tgvControlsGlobal.Nodes,
                                tgvControlsGlobal.CurrentNode, WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvResourcesGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvSourceGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvControlsGlobal.Nodes,
                                    tgvControlsGlobal.CurrentNode, WasFromWrappedSearch)
                            End If

                        ' From the Source tab the backward cycle checks Controls, then Resources,
                        ' before wrapping to Source.
                        Case enumTabNumbers.tnSource
                            WasFromWrappedSearch = False
                            FoundNode = SearchBackwardsFromCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                                WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvControlsGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvResourcesGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvSourceGlobal.Nodes, tgvSourceGlobal.CurrentNode,
                                    WasFromWrappedSearch)
                            End If

                        ' From the Resources tab the backward cycle checks Source, then Controls,
                        ' before wrapping to Resources.
                        Case enumTabNumbers.tnResources
                            WasFromWrappedSearch = False
                            FoundNode = SearchBackwardsFromCurrent(tgvResourcesGlobal.Nodes,
                                tgvResourcesGlobal.CurrentNode, WasFromWrappedSearch)
                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvSourceGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvControlsGlobal.Nodes, Nothing,
                                    WasFromWrappedSearch)
                            End If

                            If FoundNode Is Nothing Then
                                WasFromWrappedSearch = False
                                FoundNode = SearchBackwardsToCurrent(tgvResourcesGlobal.Nodes,
                                    tgvResourcesGlobal.CurrentNode, WasFromWrappedSearch)
                            End If

                    End Select

            End Select

            ' Unlike SearchNextAsync there is no MessageOnFail flag here, so a failed backward
            ' search always shows the "no more" message.
            If FoundNode Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(
                        MLString.ml_string(286, "No more occurances found."),
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                FoundNode.ExpandParent()
                Log("FoundNode in SearchPrev()")
                LogNodeInformation(FoundNode)
                ' Hidden matches are handled as in SearchNextAsync, with the virtual rows
                ' renumbered before VirtualIndex is used for scrolling.
                If FoundNode.IsHidden OrElse FoundNode.IsHiddenBlock Then
                    FoundNode.HiddenPending = True
                    FoundNode.Grid.NumberVirtualRows()
                    HiddenModeForUI = HiddenModeUI.PartiallyHidden
                    OnPropertyChanged("HiddenModeForUI")
                End If

                If IsSourceCode(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnSource)
                    tgvSourceGlobal.ClearSelection()
                    ' FoundNode is replaced with whatever ShowSourceLineAsync leaves in the Ref,
                    ' so the later scroll and selection target that node.
                    Dim NodeRef As New Ref(Of clsLanguageGridRow)(FoundNode)
                    Await ShowSourceLineAsync(NodeRef)
                    FoundNode = NodeRef.Value
                    EnsureRowVisible(tgvSourceGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                ElseIf IsRazor(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnSource)
                    tgvSourceGlobal.ClearSelection()
                    EnsureRowVisible(tgvSourceGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                ElseIf IsAdditionalResources(FoundNode.NodeType) Then
                    Await SetTabIndexAsync(enumTabNumbers.tnResources)
                    tgvResourcesGlobal.ClearSelection()
                    EnsureRowVisible(tgvResourcesGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                Else
                    ' The controls branch is the fallback for any node type not matched above, and
                    ' ShowControlsNodeAsync is awaited before the row is scrolled into view and
                    ' selected.
                    Await SetTabIndexAsync(enumTabNumbers.tnControls)
                    tgvControlsGlobal.ClearSelection()
                    Await ShowControlsNodeAsync(FoundNode)
                    EnsureRowVisible(tgvControlsGlobal, FoundNode.VirtualIndex)
                    FoundNode.Selected = True
                End If

            End If

        End If

    End Function

End Class
