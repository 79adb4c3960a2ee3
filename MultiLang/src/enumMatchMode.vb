''' <summary>
''' How the search compares a text with the search text.
''' </summary>
Public Enum enumMatchMode
    FullString
    PartialString
    StartsWith
End Enum
