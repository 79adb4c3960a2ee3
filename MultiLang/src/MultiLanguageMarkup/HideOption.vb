' Lists hide choices: a single node, a whole tree, or none.
Option Strict On
Option Explicit On
Option Infer Off

Imports MultiLang
Namespace Global.MultiLanguageMarkup

Friend Enum HideOption

    node
    tree
    none

End Enum

End Namespace
