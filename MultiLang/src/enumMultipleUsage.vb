''' <summary>
''' Answer of the multiple-usage dialog when a text whose string ID is used in several places is
''' changed: change it everywhere, only here, only at the selected places, or cancel. muSingleUse
''' is set without asking when the ID is used once.
''' </summary>
Public Enum enumMultipleUsage
    muCancel
    muEverywhere
    muHereOnly
    muSelectedLocations
    muSingleUse
End Enum
