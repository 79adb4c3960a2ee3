''' <summary>
''' Exposes one read-only translated text for an ID and IETF language tag, with a status from the
''' nested enumeration.
''' </summary>
Public Interface ITranslation
  Enum enumTranslationStatus
    tsUnknown
    tsOriginalText
    tsEdited
    tsGlobalDatabase
    tsExcelImport
    tsOnlineTranslation
    tsImportedLocalization
    tsOutOfDate
    tsConflicted
  End Enum

  ReadOnly Property ID As Integer
  ReadOnly Property IetfTag As String
  ReadOnly Property Text As String
  ReadOnly Property Status As enumTranslationStatus

End Interface
