Namespace Global.MultiLangUtil

    ''' <summary>
    ''' String tests, called unqualified where a file imports this class.
    ''' </summary>
    Public NotInheritable Class StringExtensions

        ''' <summary>
        ''' True when s is neither Nothing nor empty. White space counts as content.
        ''' </summary>
        Public Shared Function HasContent(s As String) As Boolean
            Return Not String.IsNullOrEmpty(s)
        End Function

    End Class

End Namespace
