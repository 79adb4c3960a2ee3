' Names three source columns in order: location, ID and text.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumSourceColumns

    scLocation
    scId
    scText

End Enum
