Imports System.Runtime.CompilerServices
Imports MultiLangProject

Partial Public Module ProjectInfoExtensions

    ''' <summary>
    ''' The IETF tags of the project's languages, as the code-analysis (FxCop) settings name them.
    ''' </summary>
    <Extension()>
    Public Function GetFXCopLanguages(p As ProjectInfoEx) As List(Of String)
        Return (From m As MyCultureInfo In p.Languages Select m.IetfTag).ToList()
    End Function

    ''' <summary>
    ''' A string found in the source is worth translating in this project when it holds letters,
    ''' the same rule the Roslyn parsers apply.
    ''' </summary>
    <Extension()>
    Public Function IsTranslatableStringPerProject(p As ProjectInfoEx, Text As String) As Boolean
        Return Text.ContainsLetters()
    End Function

End Module
