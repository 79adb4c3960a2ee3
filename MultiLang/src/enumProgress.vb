' Chooses whether an operation runs with or without progress reporting.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumProgress

    WithProgress
    WithoutProgress

End Enum
