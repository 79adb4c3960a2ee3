' Runs the tool window's commands for showing or hiding every language column, filtering source
' strings with a regular expression, and hiding strings picked from the source grid's context
' menu. Each command traps any exception in a local variable and shows it only after the Try
' block, through ShowErrorAndCleanUpAsync. The regex filter moves to the main thread, switches to
' the source tab and opens the filter dialog. The settings chosen there go to
' FilterInSourceCodeAsync only when the user confirms.
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.ComponentModel
Imports VSLangProj
Imports System.Data.SQLite
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports System.Windows
Imports MultiLangServices

Partial Public Class ctlToolWindow
  Inherits UserControl
  Implements INotifyPropertyChanged

  Private Async Function Execute_Command_show_all_languages() As System.Threading.Tasks.Task
    ' Visual Basic does not allow Await inside a Catch block, so the exception is kept here and
    ' awaited afterwards.
    Dim exError As Exception = Nothing

    Try
      Await WaitABit()

      ' True shows all language columns; the "show no languages" command passes False to hide
      ' them.
      ShowAllOrNoLanguageColumns(True)

    Catch ex As Exception
      exError = ex

    End Try

    If Not exError Is Nothing Then
      Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)

    End If

  End Function

  Private Async Function Execute_Command_show_no_languages() As System.Threading.Tasks.Task
    Dim exError As Exception = Nothing

    Try
      Await WaitABit()

      ShowAllOrNoLanguageColumns(False)

    Catch ex As Exception
      exError = ex

    End Try

    If Not exError Is Nothing Then
      Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)

    End If

  End Function

  Private Async Function Execute_Command_filter_with_regex() As System.Threading.Tasks.Task
    Dim eFilterAction As enumFilterAction
    Dim bCapitalization As Boolean
    Dim bDiacriticRemoval As Boolean
    Dim eSearchOption As enumSearchOption
    Dim exError As Exception = Nothing

    Try
      Dim sRegEx As String = Nothing
      Dim eDialogResult As DialogResult = System.Windows.Forms.DialogResult.Cancel

      ' The tab change and the modal dialog work on UI objects, so they must run on the main
      ' thread.
      Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

      Await SetTabIndexAsync(enumTabNumbers.tnSource)

      Using oFilterForm As New frmHideByRegEx
        ' These same variables are forwarded to the filter call below, which runs only when the
        ' dialog returns OK.
        eDialogResult = oFilterForm.ShowFilterDialog(sRegEx, eFilterAction, bCapitalization, bDiacriticRemoval, eSearchOption)
      End Using

      If eDialogResult = System.Windows.Forms.DialogResult.OK Then
        Await FilterInSourceCodeAsync(sRegEx, eFilterAction, bCapitalization, bDiacriticRemoval, eSearchOption)

      End If

    Catch ex As Exception
      exError = ex

    End Try

    If Not exError Is Nothing Then
      Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)

    End If

  End Function

  ''' <summary>
  ''' One handler serves three menu items, so all of them start the same filter command.
  ''' </summary>
  Private Async Sub tsmiFilterUsingRegularExpressionsCurrentProject_Click(sender As Object, e As EventArgs) _
    Handles cmiFilterUsingRegex.Click, cmiCBFilterRegEx.Click, cmiSMFilterRegEx.Click

    Await Execute_Command_filter_with_regex()

  End Sub

  Private Async Function ContextMenuHideString(HideMode As enumHideInSourceCode) As System.Threading.Tasks.Task
    Dim oNode As clsLanguageGridRow
    Dim oNodeList As List(Of clsLanguageGridRow)
    Dim exError As Exception = Nothing

    Try
      ' MouseClickIndex picks the row under the last click; if there is no row there, nothing is
      ' hidden.
      oNode = modGlobal.tgvSourceGlobal.GetNodeForVirtualIndex(MouseClickIndex)

      If Not oNode Is Nothing Then
        oNodeList = New List(Of clsLanguageGridRow)

        ' Right-clicking an unselected row hides only that row. Right-clicking one of three
        ' selected rows hides every selected translatable row.
        If Not oNode.Selected Then
          oNodeList.Add(oNode)
        Else
          GetSelectedTranslatableNodes(modGlobal.tgvSourceGlobal, oNodeList)

        End If

        Await ShowOrHideSourceNodesAsync(True, oNodeList, True, HideMode)

      End If

    Catch ex As Exception
      exError = ex

    End Try

    If Not exError Is Nothing Then
      Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)

    End If

  End Function

  Private Async Sub cmiSMHideIndividualString_Click(sender As Object, e As EventArgs) Handles cmiSMHideIndividualString.Click
    ' This menu item hides a single string using the double-bracket mode.
    Await ContextMenuHideString(enumHideInSourceCode.HideWithDoubleBrackets)

  End Sub

  Private Async Sub cmiSMHideLine_Click(sender As Object, e As EventArgs) Handles cmiSMHideLine.Click
    ' This menu item hides the whole line using the comment mode.
    Await ContextMenuHideString(enumHideInSourceCode.HideLineWithComment)

  End Sub

End Class
