' Chooses whether a search matches the string alone or the whole code line.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumSearchOption

    soStringOnly
    soFullCodeLine

End Enum
