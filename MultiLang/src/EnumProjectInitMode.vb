''' <summary>
''' How a project selected in the tool window is initialised: scanned, loaded without scanning,
''' restored from the cached scan results (FromDB), after the component selection, or not at all.
''' </summary>
Public Enum EnumProjectInitMode
    DefaultMode
    Scan
    NoScan
    FromDB
    SelectComponents
    MultipleProjects
    NoProjectInit
End Enum
