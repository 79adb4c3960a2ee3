''' <summary>
''' Holds the package, command-set and tool-window persistence GUID strings, and the command-set
''' GUID parsed once. The private constructor prevents instances.
''' </summary>
Friend Class GuidList
    Public Const guidMultiLanguagePkgString As String = "aada7072-1e79-4e3f-9cef-44fb70496fe0"
    Public Const guidMultiLanguageCmdSetString As String = "d70828dc-1958-4ba7-a1d8-28272e8d0e90"
    Public Const guidToolWindowPersistanceString As String = "611e332f-b0e6-4940-a9b8-3dc90ee812ac"
    Public Shared ReadOnly guidMultiLanguageCmdSet As New Guid(guidMultiLanguageCmdSetString)

    Private Sub New()
    End Sub
End Class
