''' <summary>
''' Result of clsLanguageGridRowEditText.EditText.
''' </summary>
Public Enum ModifyTextOutput
    ModifiedOk
End Enum
