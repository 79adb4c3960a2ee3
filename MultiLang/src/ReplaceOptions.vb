''' <summary>
''' Flags passed to TextViewWrapper.ReplaceTextAsync, the vsEPReplaceTextOptions of EditPoint.ReplaceText.
''' </summary>
<Flags>
Public Enum ReplaceOptions
    None = 0
End Enum
