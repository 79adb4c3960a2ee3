''' <summary>
''' Tab indexes 0 to 2 for the controls, source and resources tabs.
''' </summary>
Friend Enum enumTabNumbers

    tnControls = 0
    tnSource = 1
    tnResources = 2

End Enum
