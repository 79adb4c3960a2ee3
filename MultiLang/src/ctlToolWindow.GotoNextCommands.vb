' Context-menu handlers for the tool window's tree grids: three move the selection to the next row
' with a missing translation, an out-of-date translation or a line break conflict, and two act in
' bulk on the rows of the clicked grid. Each one works on the grid and row recorded by the last
' mouse click (MouseClickGrid, MouseClickNode), so that state must be set before a menu item
' fires. The goto handlers pass a start row to a Find function. They then expand, select and
' scroll to the row it returns, or show an information message when it returns Nothing. The bulk
' handlers collect rows with GetNonHiddenNonEnabledNodes and pass them to the select or hide
' routine that matches the grid.
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports System.Runtime.InteropServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region "Other Events"

    Private Async Sub cmiLanguageGoToNextMissingTranslation_Click(sender As Object, e As EventArgs) Handles cmiLanguageGoToNextMissingTranslation.Click
        Try
            Dim WentToTop As Boolean = False

            ' Start from the right-clicked row; when none was recorded, fall back to the grid's
            ' current row, which may itself be Nothing and is passed to the search as is.
            Dim MouseClickNodeX As clsLanguageGridRow = MouseClickNode

            If MouseClickNodeX Is Nothing Then
                MouseClickNodeX = MouseClickGrid.CurrentNode
            End If
            Dim NodeAtStart As clsLanguageGridRow = MouseClickNodeX
            ' The clicked column's language tag limits the search to that one language's missing
            ' translations; WentToTop starts False on every click.
            Dim NextNodeMissingTranslation As clsLanguageGridRow = FindNextMissingTranslationInLanguage(MouseClickGrid.Nodes, MouseClickIetfTag, NodeAtStart, WentToTop)

            If NextNodeMissingTranslation Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(419, "No (more) missing translations found.") _
                    , MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                ' Expand the ancestors first so the row is displayed before it is selected and
                ' scrolled to; ClearSelection leaves it as the only selected row.
                NextNodeMissingTranslation.ExpandParent()
                CType(MouseClickGrid, DataGridView).ClearSelection()
                NextNodeMissingTranslation.Selected = True
                EnsureRowVisible(MouseClickGrid, NextNodeMissingTranslation.VirtualIndex)
                ' Unlike the other goto handlers, this one also runs the usage form's node-click
                ' handling for the found row.
                Await UsageForm_NodeClickedAsync(NextNodeMissingTranslation)
            End If
        Catch ex As Exception
            ' Visual Basic does not allow Await inside a Catch block, so the error display is
            ' started here without waiting for it.
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    Private Async Sub cmiGotoNextOutOfDate_Click(sender As Object, e As EventArgs) Handles cmiGotoNextOutOfDate.Click
        Try
            Dim WentToTop As Boolean = False
            Dim MouseClickNodeX As clsLanguageGridRow = MouseClickNode

            If MouseClickNodeX Is Nothing Then
                MouseClickNodeX = MouseClickGrid.CurrentNode
            End If
            Dim NextNodeOutOfDate As clsLanguageGridRow = FindNextOutOfDateTranslation(MouseClickGrid.Nodes, MouseClickNodeX, WentToTop)

            If NextNodeOutOfDate Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(422, "No (more) 'out of date' translations.") _
                    , MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                NextNodeOutOfDate.ExpandParent()
                CType(MouseClickGrid, DataGridView).ClearSelection()
                NextNodeOutOfDate.Selected = True
                EnsureRowVisible(MouseClickGrid, NextNodeOutOfDate.VirtualIndex)
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    Private Async Sub cmiGotoNextLineBreakConflict_Click(sender As Object, e As EventArgs) Handles cmiGotoNextLineBreakConflict.Click
        Try
            Dim WentToTop As Boolean = False
            Dim MouseClickNodeX As clsLanguageGridRow = MouseClickNode

            If MouseClickNodeX Is Nothing Then
                MouseClickNodeX = MouseClickGrid.CurrentNode
            End If
            Dim NextLineBreakConflict As clsLanguageGridRow = FindNextLineBreakConflict(MouseClickGrid.Nodes, MouseClickNodeX, WentToTop)

            If NextLineBreakConflict Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(1106, "No (more) line break conflicts found.") _
                    , MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                NextLineBreakConflict.ExpandParent()
                CType(MouseClickGrid, DataGridView).ClearSelection()
                NextLineBreakConflict.Selected = True
                EnsureRowVisible(MouseClickGrid, NextLineBreakConflict.VirtualIndex)
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    Private Async Sub cmiSelectAllNonHidden_Click(sender As Object, e As EventArgs) Handles cmiSelectAllNonHidden.Click
        ' The exception is stored and handled after the Try block, because Visual Basic does not
        ' permit Await inside Catch; this lets the error display be awaited.
        Dim CaughtException As Exception = Nothing

        Try
            Dim Nodes As New List(Of clsLanguageGridRow)

            GetNonHiddenNonEnabledNodes(MouseClickGrid.Nodes, Nodes)
            ' Only the three global grids are handled; for any other grid the rows are collected
            ' but nothing is done with them.
            If MouseClickGrid Is tgvSourceGlobal Then
                Await SelectOrDeselectSourceNodesAsync(True, Nodes, False, False)
            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                Await SelectOrDeselectControlsNodesAllProjectsAsync(True, Nodes)
            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await SelectOrDeselectResourceNodesAsync(True, Nodes)
            End If

        Catch ex As Exception
            CaughtException = ex
        End Try
        If CaughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(CaughtException, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Handles two menu items, so the same hide logic runs from either menu.
    ''' </summary>
    Private Async Sub cmiHideAllNonSelected_Click(sender As Object, e As EventArgs) Handles cmiSMHideAllNonSelected.Click, cmiHideAllNonSelected.Click
        Dim CaughtException As Exception = Nothing

        Try
            Dim Nodes As New List(Of clsLanguageGridRow)

            GetNonHiddenNonEnabledNodes(MouseClickGrid.Nodes, Nodes)
            If MouseClickGrid Is tgvSourceGlobal Then
                ' The source grid also passes the HideInSourceCode setting, which the control and
                ' resource routines do not take.
                Await ShowOrHideSourceNodesAsync(True, Nodes, False, AddInSettings.HideInSourceCode)
            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                Await ShowOrHideControlsAndHtmlNodesAsync(True, Nodes)
            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await ShowOrHideResourceNodesAsync(True, Nodes)
            End If

        Catch ex As Exception
            CaughtException = ex
        End Try
        If CaughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(CaughtException, "Unhandled error", True)
        End If
    End Sub

#End Region

End Class
