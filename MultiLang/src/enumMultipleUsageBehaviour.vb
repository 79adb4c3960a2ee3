''' <summary>
''' How UpdateLanguageStringAsync handles a string ID that is used in several places.
''' </summary>
Public Enum enumMultipleUsageBehaviour
    ''' <summary>Ask through the multiple-usage dialog whatever the translation status.</summary>
    ShowDialogForAnyStatus
    ''' <summary>Always ask.</summary>
    MultipleUsageAsk
    ''' <summary>Global-database and online translations go to every usage without asking.</summary>
    MultipleUsageAlwaysForGlobalOrOnline
    ''' <summary>A row whose ID already has a different translation gets a new ID of its own.</summary>
    MultipleUsageOnlyIfNoPreviousTranslation
End Enum
