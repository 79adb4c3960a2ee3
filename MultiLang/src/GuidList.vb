''' <summary>
''' Holds GUID constants as strings, one of them also as a parsed Guid; all members are shared or
''' constant, so the class is never instantiated.
''' </summary>
Friend Class GuidList
    Public Const guidMultiLanguagePkgString As String = "aada7072-1e79-4e3f-9cef-44fb70496fe0"
    Public Const guidMultiLanguageCmdSetString As String = "d70828dc-1958-4ba7-a1d8-28272e8d0e90"
    Public Const guidToolWindowPersistanceString As String = "611e332f-b0e6-4940-a9b8-3dc90ee812ac"
    Public Const guidToolWindow_WPFVersion As String = "486f2a74-1a11-424a-8c4a-eb68dabce390"
    ''' <summary>
    ''' Same value as guidToolWindow_WPFVersion, wrapped in braces.
    ''' </summary>
    Public Const guidToolWindow_WPFVersion_Curly As String = "{486f2a74-1a11-424a-8c4a-eb68dabce390}"

    ''' <summary>
    ''' Parsed once from the string constant when the class is first used.
    ''' </summary>
    Public Shared ReadOnly guidMultiLanguageCmdSet As New Guid(guidMultiLanguageCmdSetString)

    Private Sub New()
    End Sub
End Class
