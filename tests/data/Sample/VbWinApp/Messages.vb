Module Messages

    Public Count As Integer = 0

    Public Function Farewell() As String
        Return "Goodbye"
    End Function

End Module
