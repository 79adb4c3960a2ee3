''' <summary>
''' The bar shown at the bottom of the tool window: progress, project selection or tool tip.
''' </summary>
Public Enum VisibleBar
    ProjectsBar
    ProgressBar
    ToolTipBar
End Enum
