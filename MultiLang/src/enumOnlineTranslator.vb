' Names three online translation services: Microsoft, Google and DeepL.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumOnlineTranslator

    otMicrosoft
    otGoogle
    otDeepL

End Enum
