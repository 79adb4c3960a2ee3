''' <summary>
''' Value of a clsDgvExtendedCheckboxColumn cell. Unchecked marks a cell the user can toggle, and
''' toggling flips AlwaysTrue, so Checked = Unchecked Or AlwaysTrue. Cells without Unchecked show a
''' fixed true icon, a fixed false icon, or nothing.
''' </summary>
<Flags>
Public Enum enumExtendedCheckboxValue
    AlwaysBlank = 0
    AlwaysTrue = 1
    Unchecked = 2
    Checked = Unchecked Or AlwaysTrue
    AlwaysFalse = 4
End Enum
