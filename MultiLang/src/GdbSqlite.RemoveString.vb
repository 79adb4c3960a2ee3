Imports System.Data.SQLite

' The global-database part of "Remove string" (frmGlobalTranslations) for the GdbSqlite back end, as GlobalDatabase has it.
Partial Public Class GdbSqlite
    Inherits System.Data.DataSet
    Implements IGlobalDatabase

    ''' <summary>
    ''' Shows a confirmation with the string's original language and text, and on OK deletes its
    ''' word-map entries, texts and ID row. The DialogResult goes back to the caller.
    ''' </summary>
    Public Async Function RemoveStringAsync(StringID As Integer) As System.Threading.Tasks.Task(Of DialogResult) Implements IGlobalDatabase.RemoveStringAsync

        ' This stays OK when no prompt appears, so -1 or an unknown StringID returns OK and
        ' deletes nothing.
        Dim lResult = DialogResult.OK

        If StringID <> -1 Then

            Me.mAdapterGeneralIds.FillByStringID(Me.GeneralIds, StringID)
            If (Me.GeneralIds.Count > 0) Then

                Dim lRow = DirectCast(Me.GeneralIds.Rows(0), GeneralIdsRow)

                Dim lOriginalLanguageId = -1
                Dim lOriginalLanguageName = MLString.ml_string(859, "<unknown>")

                ' A NULL OriginalLanguage keeps ID -1 and the localized "<unknown>" name. A
                ' language ID missing from the loaded Languages table also keeps that name.
                If Not lRow.IsOriginalLanguageNull Then
                    lOriginalLanguageId = lRow.OriginalLanguage
                    Dim LangRow = Me.Languages.FindByLanguageID(lOriginalLanguageId)
                    If LangRow IsNot Nothing Then
                        lOriginalLanguageName = LangRow.LanguageName
                    End If
                End If

                Dim lTable As GdbSqlite.GeneralTextsDataTable = Me.mAdapterGeneralTexts.GetDataByStringID(StringID)
                If lTable.Count > 0 Then
                    ' Fallback order for the displayed text: preferred original-language text, any
                    ' original-language text, then the string's first text. For example, with ID
                    ' -1 neither filter matches, and row 0 is used.
                    Dim x As GdbSqlite.GeneralTextsRow() = DirectCast(lTable.Select(String.Format("LanguageID = {0} AND PreferredTranslation=1", lOriginalLanguageId)), GdbSqlite.GeneralTextsRow())
                    Dim lOriginalLanguageText As String
                    If x.Length = 0 Then
                        x = DirectCast(lTable.Select(String.Format("LanguageID = {0}", lOriginalLanguageId)), GdbSqlite.GeneralTextsRow())
                    End If
                    If x.Length = 0 Then
                        Dim y = DirectCast(lTable.Rows(0), GdbSqlite.GeneralTextsRow)
                        lOriginalLanguageText = y.LanguageText
                    Else
                        Dim y = x(0)
                        lOriginalLanguageText = y.LanguageText
                    End If

                    ' Only OK leads to deletion. Cancel is passed back to the caller untouched.
                    lResult = Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(860, "Do you really want to delete the selected text?") + ControlChars.CrLf +
                                                                                           MLString.ml_string(861, "Original Language: ") + ControlChars.CrLf + lOriginalLanguageName + ControlChars.CrLf +
                                                                    MLString.ml_string(862, "Text: ") + ControlChars.CrLf + lOriginalLanguageText,
                                                                    MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                End If

                ' A string without any GeneralTexts rows skips the prompt, so lResult is OK and
                ' its GeneralIds row is removed at once.
                If lResult = DialogResult.OK Then
                    ' Order matters: the WordMap subquery needs the GeneralTexts rows that the
                    ' second statement deletes, and GeneralIds goes last after its texts.
                    Using Query1 = New SQLiteCommand("DELETE FROM WordMap      WHERE TextID IN ( SELECT TextID FROM GeneralTexts WHERE StringID = @StringID )", Me.mConnection)
                        Query1.Parameters.AddWithValue("@StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                    Using Query1 = New SQLiteCommand("DELETE FROM GeneralTexts WHERE StringID = @StringID", Me.mConnection)
                        Query1.Parameters.AddWithValue("@StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                    Using Query1 = New SQLiteCommand("DELETE FROM GeneralIds   WHERE StringID = @StringID", Me.mConnection)
                        Query1.Parameters.AddWithValue("@StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                End If

            End If

        End If

        Return lResult
    End Function

End Class
