''' <summary>
''' Removes the "Previous text:" note from a string's comment once none of its translations is still
''' out of date. The shortened comment is written back through the translation store.
''' </summary>
Module modTranslationStoreUtil
    Friend Sub CheckPreviousTextComment2(ByVal TransStore As MultiLangProjectDatabase.ITranslationStore, StringID As Integer)
        Dim StringIdent As MultiLangProjectDatabase.IStringID
        Dim Comment As String
        Dim bOk As Boolean
        Dim iPrev As Integer
        Dim Trl As MultiLangProjectDatabase.ITranslation
        StringIdent = TransStore.GetStringID(StringID)
        Comment = StringIdent.Comment
        bOk = True
        iPrev = Comment.IndexOf("Previous text:")
        If iPrev <> -1 Then
            'Check if there is at least one reviewed translation
            For Each Trl In TransStore.TranslationsForID(StringID)
                ' bOk stays True only when no translation for this ID has status tsOutOfDate; a
                ' single such translation keeps the note in place.
                If Trl.Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate Then
                    bOk = False
                    Exit For
                End If
            Next
            If bOk Then
                ' Keeps only the text before the marker and trims trailing whitespace, so "Caption
                ' Previous text: Old" becomes "Caption".
                Comment = Comment.Substring(0, iPrev).TrimEnd
                TransStore.SetComment(StringIdent, Comment)
            End If
        End If
    End Sub
End Module
