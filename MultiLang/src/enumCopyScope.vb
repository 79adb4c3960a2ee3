''' <summary>
''' Range that frmCopy works on: one text, the current text, a component, a project or the
''' solution.
''' </summary>
Public Enum enumCopyScope
    csSingleText
    csCurrentText
    csComponent
    csProject
    csSolution
End Enum
