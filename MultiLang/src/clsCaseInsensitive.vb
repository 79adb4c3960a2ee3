' Adapts CaseInsensitiveComparer.Default, which compares by the current culture, to IComparer(Of
' String) for string sorts and collections.
Option Explicit On
Option Strict On

Friend Class clsCaseInsensitive : Implements IComparer(Of String)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
        Return CaseInsensitiveComparer.Default.Compare(x, y)
    End Function

End Class
