' Handles three tool-window actions on grid string nodes: syncing the clicked string with the
' global database, choosing a translation for the clicked cell from translation memory, and
' writing current texts of a form or control into its open designer or its original .resx file.
' Both click handlers act on the MouseClickNode, MouseClickCell, MouseClickLang and
' MouseClickIetfTag values, and do nothing unless a node was clicked and its node type is enabled.
' After a change, the rows touched are collected, stored through StoreDirtyResourcesAsync and
' invalidated so the grid repaints. Each handler keeps any exception in a local and reports it
' after the Try block, because Visual Basic does not allow Await inside a Catch block.
Option Strict Off
Option Explicit On
Imports Microsoft
Imports Microsoft.CodeAnalysis

Imports EnvDTE
Imports System.IO
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Text.Classification
Imports Microsoft.VisualStudio.Text.Formatting
Imports Microsoft.VisualStudio.Utilities
Imports Microsoft.VisualStudio.ComponentModelHost
Imports Microsoft.VisualStudio.OLE.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports System.Timers
Imports System.Data.Common
Imports MultiLanguageForVS.Trace
Imports Microsoft.VisualStudio.Threading
Imports MultiLangDteUtil
Imports MultiLangNodeType
Imports MultiLang.TreeGridView
Imports MultiLangProject
Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Specific code"

    ''' <summary>
    ''' Synchronize the string of the clicked node with the global database
    ''' </summary>
    Private Async Sub cmiSyncWithGlobalDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiSyncWithGlobalDatabase.Click
        ' Holds the exception until after the Try block so that the error dialog can be awaited,
        ' which is not allowed inside Catch.
        Dim caughtEx As Exception = Nothing
        Try
            ' The global database check and the sync dialog both run on the UI thread, so the
            ' switch happens before either of them.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            'is the global database available ?
            If gdb Is Nothing Then
                'Nope. Display a message to the user and abort
                Await ErrorMessageService.ShowMessageAsync(ml_string(867, "Global database not available. Database file or connection string must be configured via the Multi-Language for Visual Studio setup dialog."),
                                                           MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                ' Leaving here means nothing is synced, stored or repainted.
                Exit Sub
            End If
            If MouseClickNode IsNot Nothing Then
                If IsEnabled(MouseClickNode.NodeType) Then
                    Dim Proj As ProjectInfoEx = MouseClickNode.MLProject
                    Dim fSyncString As New frmGlobalSyncString
                    Using fSyncString
                        ' The sync dialog compares the clicked node's string against the project's
                        ' original language; the Using block disposes the form once the await
                        ' finishes.
                        Await fSyncString.SyncSingleAsync(Proj, MouseClickNode, Proj.OriginalLanguageID)
                    End Using
                    Dim lRowsImpacted As New List(Of clsLanguageGridRow)
                    ' A synced string can appear in several rows with the same StringId, so all of
                    ' those rows are gathered, stored and repainted, not only the clicked one.
                    GetNodesForStringId(Proj.TranslationStore, MouseClickNode.StringId, lRowsImpacted)
                    Await StoreDirtyResourcesAsync(lRowsImpacted, Proj)
                    InvalidateNodes(lRowsImpacted)
                End If
            End If
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            ' Any failure from the thread switch, the dialogs or storing ends up here, once the
            ' Try block has exited.
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' handle user selection of 'View translation memory' for the clicked cell
    ''' </summary>
    Private Async Sub cmiTranslationMemory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiTranslationMemory.Click
        Dim lRowsImpacted As New List(Of clsLanguageGridRow)
        Dim caughtEx As Exception = Nothing
        Try
            Dim TranslationMemoryResult As DialogResult
            If MouseClickNode IsNot Nothing AndAlso MouseClickCell IsNot Nothing AndAlso IsEnabled(MouseClickNode.NodeType) Then
                ' Starts as Cancel so that nothing is written unless the dialog actually returns
                ' OK.
                TranslationMemoryResult = DialogResult.Cancel
                Dim Proj As ProjectInfoEx = MouseClickNode.MLProject
                ' The Ref wrappers let the async dialog hand back the edited text and status,
                ' since Async methods cannot take ByRef parameters.
                Dim Value As Ref(Of String) = New Ref(Of String)(CType(MouseClickCell.Value, String))
                Dim [Protected] As Ref(Of Boolean) = New Ref(Of Boolean)(False)
                Dim Translation As MultiLangProjectDatabase.ITranslation = Proj.TranslationStore.TranslationForIDAndLang(MouseClickNode.StringId, MouseClickIetfTag)
                ' For example, a translation stored with some status is shown with that status,
                ' while a cell with no stored translation is shown as tsUnknown.
                Dim Status As Ref(Of MultiLangProjectDatabase.ITranslation.enumTranslationStatus) = New Ref(Of MultiLangProjectDatabase.ITranslation.enumTranslationStatus)
                ' A cell with no stored translation yet is offered to the dialog as tsUnknown.
                If Translation Is Nothing Then
                    Status.Value = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsUnknown
                Else
                    Status.Value = Translation.Status
                End If
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                Using fTranslationMemory As New frmTranslationMemory
                    TranslationMemoryResult = Await fTranslationMemory.ShowTranslationMemoryAsync(Proj, Await Proj.OriginalLanguageAsync(), MouseClickLang, MouseClickNode.OriginalText,
                                                                                                  Value, Status)
                End Using
                If TranslationMemoryResult = DialogResult.OK Then
                    ' Passing the ShowDialogForAnyStatus behaviour means that for any status, a
                    ' string used in several places is handled through a dialog; each row changed
                    ' is added to lRowsImpacted.
                    Await UpdateLanguageStringAsync(MouseClickNode, Value.Value, Status.Value, MouseClickLang, False, enumMultipleUsageBehaviour.ShowDialogForAnyStatus, True, lRowsImpacted, [Protected])
                    ' Only the rows changed by the update are stored; on Cancel nothing is
                    ' written.
                    Await StoreDirtyResourcesAsync(lRowsImpacted, Proj)
                End If
            End If
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Get the texts of the enabled string nodes of a form or control for the current texts, and write them to the open designer or to the original resource file
    ''' </summary>
    ''' <param name="PreviewMode">When True, the update texts are not copied to the original texts</param>
    Friend Async Function CopyToCurrentForControlsAsync(ByVal foc As clsFormOrControl, ByVal PreviewMode As Boolean, Optional ByVal StringIDs As ICollection(Of Integer) = Nothing) As Task
        Dim lStringNodes As New List(Of clsLanguageGridRow)
        Dim Proj As ProjectInfoEx = foc.MLProject
        Await WaitABit()
        ' A Nothing StringIDs takes every enabled node of the component; otherwise only nodes
        ' whose IDs are in the collection are used.
        If StringIDs Is Nothing Then
            GetEnabledNodesForComponentInControlsTree(Proj, foc.InternalName, lStringNodes)
        Else
            GetEnabledNodesForComponentStringIDsInControlsTree(Proj, foc.InternalName, StringIDs, lStringNodes)
        End If
        GetTextsForCopyToCurrent(lStringNodes, PreviewMode)
        ' An open designer is updated in place; otherwise the texts are exported straight into the
        ' component's original .resx file.
        If IsDesignerOpenInLanguage(foc.MainPit, Nothing) Then
            Await UpdateNodesInDesignerWindowAsync(Proj, foc.MainPit, lStringNodes, enumUpdateSource.TextForUpdate, "").ConfigureAwait(True)
        Else
            ' For example, with FileNames(0) "C:\p\Form1.vb" and InternalName "Form1.vb", a normal
            ' project gives "C:\p\Form1.resx"; a web project with InternalName "Default.aspx"
            ' gives "C:\p\App_LocalResources\Default.aspx.resx".
            Dim ResXPath As String = Path.GetDirectoryName(foc.MainPit.FileNames(0))
            Dim ResXFileName As String
            If Proj.WebProject Then
                ResXPath &= "\App_LocalResources"
                ResXFileName = Path.GetFileName(foc.InternalName)
            Else
                ResXFileName = Path.GetFileNameWithoutExtension(foc.InternalName)
            End If
            Dim ResXFullPath As String = String.Concat(ResXPath, "\", ResXFileName, ".resx")
            Log("Exporting to " & ResXFullPath)

            Await Proj.ResXUtil.ExportSpecificNodesToOriginalResxAsync(ResXFullPath, foc.InternalName, lStringNodes)
        End If
        ' This runs after the designer or .resx has been written, so the texts written out are the
        ' update texts and not the original ones.
        If PreviewMode = False Then CopyUpdateTextToOriginalText(lStringNodes)   'This second test prevents the deletion of 'modifications' issued by the user
        InvalidateNodes(lStringNodes)
    End Function

#End Region


End Class
