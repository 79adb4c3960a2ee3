' Forward progress-bar initialisation, stepping and absolute positioning to the instance returned
' by ProgressBarService.GetService() on each call.
Imports MultiLangServices

Module modProgress
    Friend Sub InitProgressBar(ByVal Max As Integer, ByVal Caption As String)
        ProgressBarService.GetService().InitProgressBar(Max, Caption)
    End Sub

    Friend Sub IncrementProgressBar()
        ProgressBarService.GetService().IncrementProgressBar()
    End Sub

    Friend Sub SetProgressBar(ByVal Value As Integer)
        ProgressBarService.GetService().SetProgressBar(Value)
    End Sub

End Module
