' Writes edited grid text back into source files, reacts to shortcut keys in the translation cell
' editor, and copies the translation of the clicked language column into the current text.
' UpdateNodesInSourceCodeNonRoslynCoreAsync checks each source node's line number, re-parses only
' that node's statement, replaces the string and saves once at the end. LangEdit_KeyDown reads
' mEditCell and the editor's grid, opening the translation memory dialog for F12/F3 or moving
' between cells for Ctrl/Alt arrows. cmiCopyToCurrentText_Click reads the mouse-click fields,
' updates one row or every selected row, and then stores resources for all rows it collected.
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Threading
Imports EnvDTE
Imports MultiLang.clsLanguageGridRow

Imports MultiLangBase

Imports System.Runtime.InteropServices
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUtil
Imports TreeGridViewVirtual

Imports Microsoft.VisualStudio.Shell

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged


    Private Async Function UpdateNodesInSourceCodeNonRoslynCoreAsync(cf As clsFile, RelevantNodes As List(Of clsLanguageGridRow)) As Threading.Tasks.Task

        Dim SourceCodeProject As ProjectInfoEx = cf.MLProject
        Dim SourceCodeProjectItem As ProjectItem = cf.Pit
        ' The sort is done in place, so the caller's list is left in this order too.
        RelevantNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)

        ' One parser is built for the file's language and reused for every node in the loop.
        Dim SourceParser As New clsSourceParser(cf.ProgLang, SourceCodeProject.MlHideCommentString)

        ' The wrapper is disposed when the block ends, after the single save below.
        Using TextView As New TextViewWrapper(SourceCodeProjectItem, False)

            For Each strNode In RelevantNodes

                ' Rows that are not source nodes are skipped, as are nodes whose line check fails.
                Dim SourceNode = TryCast(strNode, clsSourceNode)

                If SourceNode IsNot Nothing Then

                    ' The Ref lets LineNumberCorrect2Async hand back a different row. The text
                    ' comes from that row, while line, statement span and index still come from
                    ' the original SourceNode.
                    Dim FirstNode As New Ref(Of clsLanguageGridRow)(strNode)
                    Dim LineNumOK = Await LineNumberCorrect2Async(TextView, FirstNode, False)

                    Dim FullNode = FirstNode.Value

                    If LineNumOK Then

                        modGlobal.Log("Update original string in source code")
                        modGlobal.Log("File: " & FullNode.ComponentName)
                        modGlobal.Log("Line: " & SourceNode.LineNumber)

                        Dim EscapedString = EscapeUtil.Escape(FullNode.TextForUpdate, FullNode.MLProject.ProgrammingLanguage, FullNode.IsVerbatim)
                        ' Only the span from start to end of the statement is parsed, so
                        ' SourceParser(IndexOnLine) picks the string at the node's index within
                        ' that statement.
                        Dim cb As New MyCodeBuffer(TextView, SourceNode.ParserInfo.StartOfStatement, SourceNode.ParserInfo.EndOfStatement)
                        SourceParser.Parse(cb, SourceCodeProject, cf, False, Nothing, Nothing)

                        ' Strings reported as named resources are left unchanged in the source.
                        If SourceParser(SourceNode.IndexOnLine).IsNamedResource Then Continue For

                        Await modSubStringInfo.QuickUpdateStringAsync(SourceParser(SourceNode.IndexOnLine), EscapedString, TextView, Nothing)

                    End If

                End If

            Next

            ' Called once after the loop, even when no string was replaced.
            TextView.SaveConditional()

        End Using

    End Function

    ''' <summary>
    ''' Being Async Sub, any awaited work runs after the key event has returned. Exceptions are
    ''' caught and logged here because nothing awaits this handler.
    ''' </summary>
    Private Async Sub LangEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles LangEdit.KeyDown

        Try
            'if editing and the user presses ctrl-up or down ,then
            'make the change in the DataGridView. This is a hack as the underlying
            'control - DataGridViewtextBox does not respond when you change the 
            'selected row. So ctrl-up or down should automatically commit the edits,
            'make the change and then go into Edit mode in the new cell.
            Dim Tgv = DirectCast(LangEdit.EditingControlDataGridView, TreeGridView)

            ' Cell is Nothing when the edited cell is not a language text cell. F12/F3 then does
            ' nothing, and the arrow keys still move without setting a status.
            Dim Cell As clsDgvLanguageTextCell = TryCast(mEditCell, clsDgvLanguageTextCell)

            If e.KeyCode = Keys.F12 OrElse e.KeyCode = Keys.F3 Then
                If Cell Is Nothing Then Return

                Dim Ci = Tgv.CurrentCell.ColumnIndex
                ' Example: with Ci = 3 or Ci = gCommentCol the handler returns without opening the
                ' dialog.
                If Ci < 5 OrElse Ci = gCommentCol Then Return

                Dim Result As DialogResult = System.Windows.Forms.DialogResult.Cancel

                ' Passed by Ref so the dialog can return the edited text; it starts as the
                ' editor's current text.
                Dim NewText = New Ref(Of String)(LangEdit.Text)

                Dim node = DirectCast(Tgv.GetNodeForVirtualIndex(LangEdit.EditingControlRowIndex), clsLanguageGridRow)

                Dim col = TryCast(Tgv.Columns(Ci), clsDgvLanguageTextColumn)

                If node IsNot Nothing AndAlso col IsNot Nothing Then

                    Dim Project = node.MLProject

                    'For the moment always offer all languages
                    Dim sl As MyCultureInfo = Project.Languages().GetByIetfTag(col.LanguageIetfTag)

                    Dim sourcetext = node.OriginalText

                    Dim NodeType = node.NodeType

                    ' For source code, Razor or unmanaged projects, the original is escaped for
                    ' the project's language before display, and only when the project shows
                    ' escape sequences.
                    If IsSourceCodeInclRazor(NodeType) OrElse Not Project.ManagedCode Then
                        'need to escape everything but string tables.
                        If Project.ReallyShowEscapeSequences Then
                            sourcetext = EscapeUtil.Escape(sourcetext, Project.ProgrammingLanguage, node.IsVerbatim)
                        End If
                    End If


                    ' Starts from the cell's pending status so the dialog can show it and return a
                    ' changed one.
                    Dim DialogStatus As New Ref(Of MultiLangProjectDatabase.ITranslation.enumTranslationStatus)(Cell.NewEditStatus)

                    ' The form is created and shown on the UI thread.
                    Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                    Using f As New frmTranslationMemory

                        Result = Await f.ShowTranslationMemoryAsync(Project, Await Project.OriginalLanguageAsync, sl, sourcetext, NewText, DialogStatus)

                    End Using

                    ' Only OK copies the results. The text goes into the editor control and the
                    ' status onto the cell, so both are still pending edits.
                    If Result = System.Windows.Forms.DialogResult.OK Then
                        LangEdit.Text = NewText.Value
                        Cell.NewEditStatus = DialogStatus.Value
                    End If

                End If

            ElseIf e.Control AndAlso e.KeyCode = Keys.Up Then
                ' Ctrl+arrow moves without changing the status. Alt+arrow marks the cell
                ' out of date before moving.
                Tgv.SimulateUpKey()
            ElseIf e.Control AndAlso e.KeyCode = Keys.Down Then
                Tgv.SimulateDownKey()
            ElseIf e.Alt AndAlso e.KeyCode = Keys.Up Then
                If Cell IsNot Nothing Then Cell.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
                Tgv.SimulateUpKey()
            ElseIf e.Alt AndAlso e.KeyCode = Keys.Down Then
                If Cell IsNot Nothing Then Cell.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
                Tgv.SimulateDownKey()
            ElseIf e.Alt AndAlso e.KeyCode = Keys.Left Then
                If Cell IsNot Nothing Then Cell.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
                Tgv.SimulateLeftKey()
            ElseIf e.Alt AndAlso e.KeyCode = Keys.Right Then
                If Cell IsNot Nothing Then Cell.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
                Tgv.SimulateRightKey()
            ElseIf e.Alt AndAlso e.KeyCode = Keys.Enter Then
                ' Alt+Enter only marks the cell out of date and does not move.
                If Cell IsNot Nothing Then Cell.NewEditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate
            End If
        Catch ex As Exception
            LoggingService.GetService.LogException(ex, "LangEdit_KeyDown")

        End Try


    End Sub

    Private Async Sub cmiCopyToCurrentText_Click(sender As Object, e As EventArgs) Handles cmiCopyToCurrentText.Click

        ' Await cannot be used inside a Catch block in Visual Basic, so the exception is kept and
        ' shown after the Try.
        Dim ExceptionForAsync As Exception = Nothing

        ' Collects every row changed by UpdateLanguageStringAsync, for storing at the end.
        Dim UpdatedNodes As New List(Of clsLanguageGridRow)

        Try

            Dim TranslationToCopy As ITranslation

            Dim LineNumOK As New Ref(Of Boolean)(False)

            ' The single-row path is used when the clicked row is not part of a selection of more
            ' than one row.
            If MouseClickNode IsNot Nothing AndAlso Not (MouseClickNode.Selected AndAlso MouseClickGrid.SelectedRows.Count > 1) Then

                Dim Project = MouseClickNode.MLProject
                TranslationToCopy = Project.TranslationStore.TranslationForIDAndLang(MouseClickNode.StringId, MouseClickIetfTag)

                ' With no translation for that language nothing is updated.
                If TranslationToCopy Is Nothing Then

                Else
                    Dim l As MyCultureInfo = Await MouseClickNode.MLProject.OriginalLanguageAsync
                    Await UpdateLanguageStringAsync(MouseClickNode, TranslationToCopy.Text, TranslationToCopy.Status, l, False, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, UpdatedNodes, LineNumOK)

                End If

            Else
                ' Cleared before the batch so the multiple-usage choice starts off for these rows.
                MultiUseInfo.ApplyToAll = False

                For Each gridRow As DataGridViewRow In MouseClickGrid.SelectedRows
                    Dim row As clsLanguageGridRow = MouseClickGrid.GetNodeForVirtualIndex(gridRow.Index)

                    ' Rows whose node type is not enabled are skipped.
                    If IsEnabled(row.NodeType) Then

                        Dim Project = row.MLProject
                        Dim RowTranslation As ITranslation = Project.TranslationStore.TranslationForIDAndLang(row.StringId, MouseClickIetfTag)

                        If RowTranslation Is Nothing Then
                        Else
                            Dim l As MyCultureInfo = Await Project.OriginalLanguageAsync

                            Await UpdateLanguageStringAsync(row, RowTranslation.Text, RowTranslation.Status, l, False, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, False, UpdatedNodes, LineNumOK)

                            ' LineNumOK starts False and is shared by all rows; the loop ends
                            ' after the first row whose update sets it True.
                            If LineNumOK.Value Then
                                Exit For
                            End If
                        End If
                    End If
                Next

            End If

            ' Runs for both paths, including when UpdatedNodes is empty.
            Await StoreDirtyResourcesForDirtyNodesAsync(UpdatedNodes)

        Catch ex As Exception
            ExceptionForAsync = ex

        End Try

        ' The error is shown only after the Try has finished, with the exception kept in the
        ' Catch.
        If ExceptionForAsync IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(ExceptionForAsync, "Unhandled error", True)
        End If

    End Sub
End Class
