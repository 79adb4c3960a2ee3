''' <summary>
''' Read-only view of one project language, keyed by LCID or by IETF tag.
''' </summary>
Public Interface ILanguage
  ReadOnly Property LCID As Integer
  ReadOnly Property IetfTag As String
  ReadOnly Property Name As String
  ReadOnly Property ColumnNumber As Integer
End Interface
