''' <summary>
''' What the filter by regular expression (frmHideByRegEx) does with the strings it matches. The
''' value is kept in the registry as FilterAction.
''' </summary>
Public Enum enumFilterAction
    faHide
    faShow
    faSelect
    faDeselect
End Enum
