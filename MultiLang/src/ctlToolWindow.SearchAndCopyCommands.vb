' Handles the tool window's commands for searching, copying text across languages, and opening the
' options page. Search and copy settings live in shared state, SearchInfo and CopyInfo, and not in
' arguments. The search dialog fills SearchInfo, and the next and previous commands reuse it
' later. Copy records the selected grid row in CopyInfo, shows the copy dialog, runs the copy, and
' saves the rows it changed. Each handler catches any exception and reports it through
' ShowErrorAndCleanUpAsync.
Imports System.ComponentModel

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports VSLangProj80

Imports MultiLangProject
Imports MultiLangUtil
Imports MultiLangDteUtil

Imports ResFileUtil
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region " Search "

    Private Async Function Execute_Command_search() As Task

        ' The exception is kept in a local because Visual Basic does not allow Await inside a
        ' Catch block, so the error report is awaited after End Try.
        Dim caughtEx As Exception = Nothing
        Try

            Dim frmSearch As frmSearch
            ' Direction is reset to forwards every time the dialog opens; the dialog may change
            ' it, and the branch below then picks the search direction.
            SearchInfo.Forwards = True  ' set default order
            ' The WinForms dialog is created and shown only after switching to the main UI thread.
            Await VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            frmSearch = New frmSearch
            Using frmSearch
                If frmSearch.ShowSearchDialog = System.Windows.Forms.DialogResult.OK Then
                    ' Next and previous are enabled only when the dialog left a valid search, and
                    ' raising PropertyChanged lets any bound UI pick up the new state.
                    Enabled_search_next_prev = SearchInfo.Valid
                    OnPropertyChanged("Enabled_search_next_prev")
                    If SearchInfo.Forwards Then
                        Await SearchNextAsync(True)
                    Else
                        Await SearchPrevAsync()
                    End If
                End If
            End Using

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function

    Private Async Function Execute_Command_search_next() As Task

        Dim caughtEx As Exception = Nothing
        Try

            ' Reuses the criteria left in SearchInfo by the last search dialog.
            Await SearchNextAsync(True)

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function

    Private Async Function Execute_Command_search_prev() As Task

        Dim caughtEx As Exception = Nothing
        Try

            Await SearchPrevAsync()

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function
#End Region

#Region " Copy "

    '----------------------------------------------------------------------
    ' Execute_Command_copy
    '
    ' Purpose: Copy a string from one language to a list of other languages
    '          or copy a form or dialog from one language to a list of 
    '          other languages.
    '
    '----------------------------------------------------------------------
    Private Async Function Execute_Command_copy() As Task
        Dim caughtEx As Exception = Nothing
        Try
            ' The active tab decides which of the three grids supplies the current row.
            Dim tab As enumTabNumbers = UITabIndex()
            Dim oldText As String = Nothing
            Dim oldFile As clsFile = Nothing
            Dim Index As Integer
            ' If the row's node type is not enabled, StringId stays -1 and oldText stays Nothing,
            ' but the component name and project are still taken from the row.
            Dim StringId As Integer = -1
            Dim CompName As String = ""
            Dim row As clsLanguageGridRow = Nothing
            Dim MLProj As ProjectInfoEx = Nothing
            ' For a tab outside these three cases, row and MLProj stay Nothing and CompName stays
            ' empty.
            Select Case tab
                Case enumTabNumbers.tnControls
                    Index = tgvControlsGlobal.CurrentRow.Index
                    row = tgvControlsGlobal.GetNodeForVirtualIndex(Index)
                    If IsEnabled(row.NodeType) Then
                        StringId = row.StringId
                        oldText = row.OriginalText
                    End If
                    CompName = row.ComponentName
                    MLProj = row.MLProject
                Case enumTabNumbers.tnSource
                    Index = tgvSourceGlobal.CurrentRow.Index
                    row = tgvSourceGlobal.GetNodeForVirtualIndex(Index)
                    If IsEnabled(row.NodeType) Then
                        StringId = row.StringId
                        oldText = row.OriginalText
                    End If
                    CompName = row.ComponentName
                    MLProj = row.MLProject
                Case enumTabNumbers.tnResources
                    Index = tgvResourcesGlobal.CurrentRow.Index
                    row = tgvResourcesGlobal.GetNodeForVirtualIndex(Index)
                    If IsEnabled(row.NodeType) Then
                        StringId = row.StringId
                        oldText = row.OriginalText
                    End If
                    CompName = row.ComponentName
                    MLProj = row.MLProject
            End Select
            ' An empty component name skips the file lookup, so oldFile is passed to the dialog as
            ' Nothing.
            If CompName.Length > 0 Then
                oldFile = Await MLProj.FormsAndControls.Files.FindByInternalName(CompName)
            End If

            ' The selection is stored in the shared CopyInfo before the dialog opens, because the
            ' copy step below is called with only the dirty-row list.
            CopyInfo.CurrentTab = tab
            CopyInfo.CurrentIndex = Index
            CopyInfo.CurrentNode = row
            CopyInfo.StringID = StringId
            CopyInfo.ComponentName = CompName
            CopyInfo.MLProject = MLProj

            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Dim frmCopy As New frmCopy
            Using frmCopy
                If frmCopy.ShowCopyDialog(MLProj, Nothing, oldText, StringId, oldFile) = System.Windows.Forms.DialogResult.OK Then
                    ' The copy adds the rows it changes to this list, which are then saved for the
                    ' project in one call before the case check runs.
                    Dim DirtyResources As New List(Of clsLanguageGridRow)
                    Await DoCopyOperationAsync(DirtyResources)
                    Await StoreDirtyResourcesAsync(DirtyResources, MLProj)
                    CheckForInconsistentCase(MLProj)
                End If
            End Using

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

#End Region ' Copy

#Region " Options "

    Private Async Function Execute_Command_properties() As Task

        Dim caughtEx As Exception = Nothing
        Try

            ' Waits briefly before opening the options page for GeneralOptions.
            Await WaitABit()
            GlobalService.OptionPage.ShowOptionPage(GetType(GeneralOptions))

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function
#End Region

End Class
