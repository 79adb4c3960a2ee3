''' <summary>
''' Holds one row of the global synchronisation tree grid: language and text IDs, language names,
''' project and global texts, accelerator positions, font and the chosen sync action. IDs and
''' positions start at -1, and Action starts at actionNull until the row is filled.
''' </summary>
Friend Class clsGlobalSyncGridRow
  Inherits TreeGridViewVirtual.TreeGridNode

  Public GlobalLangID As Integer = -1
  Public IetfTag As String = ""
  Public GlobalTextID As Integer = -1
  Public ProjectAccelPos As Integer = -1
  Public GlobalAccelPos As Integer = -1
  Public Action As enumAction = enumAction.actionNull
  Public GlobalLangName As String = ""
  Public ProjectLangName As String = ""
  Public GlobalText As String = ""
  Public ProjectText As String = ""
  Public FontName As String = ""
  Public FontSize As Integer = 8

  Public Enum enumAction
    actionNone = 0
    actionNotEqual
    actionToGlobal
    actionToProject
    actionAlternative
    actionNewAlternative
    actionNewDisabled
    actionSame
    actionNull
  End Enum
End Class
