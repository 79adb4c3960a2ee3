' Grid column order; implicit numbering makes FirstLanguage index 5, after the fixed columns.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumTgvColumns

    Hidden
    Name
    Id
    ResoureName
    Flags
    FirstLanguage

End Enum
