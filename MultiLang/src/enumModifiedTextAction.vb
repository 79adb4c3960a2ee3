''' <summary>
''' What the modified-texts dialog (wndModifiedTexts) does with a text changed in the source:
''' accept it for this row, for every row of the string ID (Everywhere), reject it, or ignore it.
''' </summary>
Public Enum enumModifiedTextAction
    NotSet
    Accept
    Reject
    Ignore
    Everywhere
End Enum
