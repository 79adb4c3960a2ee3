''' <summary>
''' Kind of an HtmlStringInfo: not a string, a plain translatable string, a string to translate,
''' or a hidden one.
''' </summary>
Public Enum enumHtmlStringType
    NotString
    Basic
    Translate
    Hidden
End Enum
