' Selects which texts a search covers: current text, one language, or all.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumSearchLanguages

    slCurrentText
    slSelectedLanguage
    slAllLanguages
    slAllLanguagesAndCurrentText

End Enum
