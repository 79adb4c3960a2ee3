' A tree-grid node holding one translation-memory entry; its shared comparer sorts nodes by word
' count, largest first.
Imports TreeGridViewVirtual

Friend Class clsTransMemoryGridItem
    Inherits TreeGridNode

    Public NumberOfWords As Integer = -1
    Public TextIDInTargetLanguage As Integer = -1
    Public StringID As Integer = -1
    Public OriginalText As String
    Public Translation As String

    Public Shared Function CompareNumberOfWordsDesc(ByVal n1 As TreeGridNode, ByVal n2 As TreeGridNode) As Integer
        Dim Node1 As clsTransMemoryGridItem = CType(n1, clsTransMemoryGridItem)
        Dim Node2 As clsTransMemoryGridItem = CType(n2, clsTransMemoryGridItem)
        ' Subtracting in this order gives descending order: 5 words against 3 yields -2, so the
        ' 5-word node sorts first.
        Return Node2.NumberOfWords - Node1.NumberOfWords
    End Function

End Class
