' View model for the dialog shown when an edited or removed translation is used at several places
' in the project. The constructor chooses the wording from TranslationRemoved and builds one row
' per node of an optional translation type, flagging the row equal to the edited node. The four
' choice commands each store a value in Response and close the window held in win, which the
' caller reads once the dialog ends. The help command runs on the main thread and reports any
' failure through the error dialog.
Imports EnvDTE80
Imports EnvDTE
Imports MultiLangProject
Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUtil
Imports System.Collections.Generic
Imports System.Windows

Class vmMultipleUsage
 Public ReadOnly Property ApplyToAllCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_ApplyToAllCommand)
 Public ReadOnly Property ApplyToEditedTextOnlyCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_ApplyToEditedTextOnlyCommand)
 Public ReadOnly Property ApplyToSelectedTextsCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_ApplyToSelectedTextsCommand)
 Public ReadOnly Property CancelCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_CancelCommand)
 Public ReadOnly Property HelpCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_HelpCommand)

 Public Property WhatWasEdited As String
 Public Property NewText As String
 Public Property AllowPersistent As Boolean
 Public Property ApplyToAll As Boolean


 Public Property InfoLine1 As String
 Public Property InfoLine2 As String
 Public Property NewTextCaption As String
 ''' <summary>
 ''' Assigned by the caller after the window is created; while it is Nothing, a command only records
 ''' Response and leaves the window open.
 ''' </summary>
 Public Property win As System.Windows.Window
 Public Property Items As List(Of clsMultipleUsageItem)
 Public Property Response As enumMultipleUsage

 Sub New(EditedNode As clsLanguageGridRow,
                NodesForStringId As List(Of clsLanguageGridRow),
                AllowPersistent As Boolean,
                TranslationRemoved As Boolean,
                WhatWasEdited As String,
                NewText As String)

  Me.WhatWasEdited = WhatWasEdited
  Me.NewText = NewText
  Me.AllowPersistent = AllowPersistent

  Response = enumMultipleUsage.muCancel ' to be overwritten by caller
  ' A removal asks whether to clear the translation at every location, and its caption presents
  ' the remaining text as fallback instead of new text.
  If TranslationRemoved Then
   InfoLine1 = ml_string(1397, "The translation that you have removed is used at multiple locations in the project.")
   InfoLine2 = ml_string(1398, "Should the translation be removed at all of these locations?")
   NewTextCaption = ml_string(1399, "Fallback text")
  Else
   InfoLine1 = ml_string(143, "The string that you have edited is used at multiple locations in the project.")
   InfoLine2 = ml_string(144, "Should the new text be used at all of these locations?")
   NewTextCaption = ml_string(1400, "New text")
  End If

  Items = New List(Of clsMultipleUsageItem)
  ' Only nodes of an optional translation type become rows, and the second argument is True only
  ' for the row that Equals the edited node.
  For Each Node In NodesForStringId
   If IsOptionalTranslation(Node.NodeType) Then
    Items.Add(New clsMultipleUsageItem(Node, Node.Equals(EditedNode)))
   End If
  Next

 End Sub

 ''' <summary>
 ''' Each choice handler sets Response before closing, so the value is in place by the time the
 ''' caller regains control.
 ''' </summary>
 Private Sub Execute_ApplyToAllCommand(obj As Object)
  Response = enumMultipleUsage.muEverywhere
  win?.Close()
 End Sub

 Private Sub Execute_ApplyToEditedTextOnlyCommand(obj As Object)
  Response = enumMultipleUsage.muHereOnly
  win?.Close()
 End Sub

 Private Sub Execute_ApplyToSelectedTextsCommand(obj As Object)
  Response = enumMultipleUsage.muSelectedLocations
  win?.Close()
 End Sub

 Private Sub Execute_CancelCommand(obj As Object)
  Response = enumMultipleUsage.muCancel
  win?.Close()
 End Sub

 ''' <summary>
 ''' The exception is kept and shown after the Try block because Visual Basic does not allow Await
 ''' inside a Catch block.
 ''' </summary>
 Private Async Sub Execute_HelpCommand(obj As Object)

  Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

  Dim ex As Exception = Nothing
  Try
   System.Windows.Forms.Help.ShowHelp(Nothing, AddInSettings.HelpFileName, "The_Multiple_Usage_Dialog.htm")
  Catch ex
  End Try

  If ex IsNot Nothing Then
   Await ErrorMessageService.ShowErrorDialogAsync(ex, "Unhandled error")
  End If

 End Sub

End Class
