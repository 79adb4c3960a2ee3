' Saves the translation status chosen in any of the three translation grids when an edit ends. The
' handler resolves the row, the language column and the shared edit cell held in mEditCell, then
' writes the new status through the project's translation store if the license check passes.
' Normal paths end by showing the projects list and clearing the edit state; an exception goes to
' ShowErrorAndCleanUpAsync instead.
#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports EnvDTE
Imports Microsoft.VisualStudio.Shell
Imports Prodige.Drawing.Controls
Imports System.Runtime.InteropServices    ' StructLayout
Imports Microsoft.VisualStudio.OLE.Interop
Imports Task = System.Threading.Tasks.Task
Imports System.Web.Razor.Generator
Imports System.Web
Imports MultiLangProject
Imports System.Web.Razor.Tokenizer.Symbols
Imports System.Runtime.CompilerServices
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports System.Threading

#End Region


Partial Public Class ctlToolWindow
   Inherits System.Windows.Forms.UserControl

   Implements INotifyPropertyChanged

#Region "Control Editing Events"

#Region "Handled Control Events"

   Private Async Sub tgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
         Handles tgvControls.CellEndEdit, tgvSource.CellEndEdit, tgvResources.CellEndEdit

      Dim caughtEx As Exception = Nothing

      Try

            ' Edits in the first five columns and in the comment column never save a status.
            If e.ColumnIndex < 5 OrElse e.ColumnIndex = gCommentCol Then
                GoTo ReleaseFocus
            End If


         Dim tgv As TreeGridViewVirtual.TreeGridView = Nothing
         Dim proj As ProjectInfoEx = Nothing
         Dim row As clsLanguageGridRow = Nothing
         Dim DgvEditingCell As clsDgvLanguageTextCell = Nothing
         Dim TextColumn As clsDgvLanguageTextColumn = Nothing
         ' Lookup or cast failures are swallowed here, leaving a variable as Nothing so the check
         ' below ends the edit.
         Try
            tgv = sender
            row = tgv.GetNodeForVirtualIndex(e.RowIndex)
            DgvEditingCell = TryCast(mEditCell, clsDgvLanguageTextCell)
            TextColumn = TryCast(tgv.Columns(e.ColumnIndex), clsDgvLanguageTextColumn)
            proj = row?.MLProject
         Catch ex As Exception
         End Try

         ' An unchanged status means there is nothing to save.
         If TextColumn Is Nothing OrElse row Is Nothing OrElse
                    DgvEditingCell Is Nothing OrElse proj Is Nothing OrElse
                    DgvEditingCell.EditStatus = DgvEditingCell.NewEditStatus Then
            GoTo ReleaseFocus
         End If

         Dim tran = proj.TranslationStore.TranslationForIDAndLang(row.StringId, TextColumn.LanguageIetfTag)

         If tran Is Nothing Then
            GoTo ReleaseFocus
         End If

         Dim proceed As Boolean = Await proj.LicenseCheckAsync(DgvEditingCell.NewEditStatus)

         If Not proceed Then
            GoTo ReleaseFocus
         End If

         Await proj.TranslationStore.SetTranslationStatusAsync(tran, DgvEditingCell.NewEditStatus)

         ' EditStatus still holds the status from before this edit, because it is updated only
         ' further down.
         If DgvEditingCell.EditStatus = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited Then
            proj.CheckPreviousTextComment(row.StringId)
         End If

         modNewGridsUtil.InvalidateNodesForStringId(proj.TranslationStore, row.StringId)
         ' Recording the saved status means a later end-edit with the same choice is treated as
         ' unchanged.
         DgvEditingCell.EditStatus = DgvEditingCell.NewEditStatus

ReleaseFocus:
         ' Release Focus
         ShowProjectsList()
         LangEdit = Nothing
         mEditCell = Nothing

      Catch ex As Exception

         ' The exception is kept here because Visual Basic does not allow Await inside a Catch
         ' block.
         caughtEx = ex

      End Try

      If caughtEx IsNot Nothing Then
         Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
      End If

   End Sub

#End Region

#End Region

#Region "Private Sub"


#End Region


End Class
