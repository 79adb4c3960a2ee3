''' <summary>
''' Selects the area searched: controls, source code, additional resources, or all.
''' </summary>
Friend Enum enumSearchMode

    smControls
    smSourceCode
    smAdditionalResources
    smAll

End Enum
