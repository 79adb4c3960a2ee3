''' <summary>
''' How the tool window shows strings marked hidden: all shown, all hidden, or some hidden.
''' The callers also name the shown state ShowAll, FullyVisible, Shown, NotHidden and Show, and
''' the hidden state Hide; those names stand for the same values.
''' </summary>
Public Enum HiddenModeUI
    Visible
    Hidden
    PartiallyHidden
    ShowAll = Visible
    FullyVisible = Visible
    Shown = Visible
    NotHidden = Visible
    Show = Visible
    Hide = Hidden
End Enum
