''' <summary>
''' Has two members, Source and Grid, valued 0 and 1.
''' </summary>
Enum enumMultipleTranslations
    Source
    Grid
End Enum
