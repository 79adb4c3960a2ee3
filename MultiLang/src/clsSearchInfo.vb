' Holds the settings of one search, along with a history of the texts searched for. SetSearchText
' stores the text, marks the search valid only when the text is non-empty, and moves that text to
' the newest end of the history.
Imports System.Collections
Class clsSearchInfo
    Public Valid As Boolean
    Public SearchMode As enumSearchMode
    Public CaseSensitive As Boolean = False
    Public Forwards As Boolean = True
    Public MatchFullString As Boolean
    Public MatchMode As enumMatchMode = enumMatchMode.PartialString
    Public IgnoreAndSigns As Boolean = True
    Public SearchHidden As Boolean = False
    Public SearchText As String
    Public LanguageMode As enumSearchLanguages = enumSearchLanguages.slAllLanguagesAndCurrentText
    Public SearchLangIetfTag As String
    Public SearchForWhat As enumSearchForWhat
    Public SearchStringID As Integer
    Public SearchHistory As New ArrayList

    Public Sub New()
        SearchLangIetfTag = ""
        SearchMode = enumSearchMode.smAll
        SearchText = ""
        Valid = False
        SearchForWhat = enumSearchForWhat.Text
        SearchStringID = 0
    End Sub

    Public Sub AddToHistory()
        ' ArrayList.IndexOf compares strings by value, and an earlier copy is removed first, so
        ' each text appears once with the newest last: {"a","b"} becomes {"b","a"} when "a" is
        ' searched again.
        Dim i = SearchHistory.IndexOf(SearchText)
        If i <> -1 Then
            SearchHistory.RemoveAt(i)
        End If
        SearchHistory.Add(New String(SearchText))
    End Sub

    Public Sub RemoveFromHistory(str As String)
        Dim i = SearchHistory.IndexOf(str)
        If i <> -1 Then
            SearchHistory.RemoveAt(i)
        End If
    End Sub

    Public Sub SetSearchText(str As String)
        SearchText = str
        ' An empty text leaves Valid false but is still added to the history.
        Valid = (Not String.IsNullOrEmpty(SearchText))
        AddToHistory()
    End Sub

End Class
