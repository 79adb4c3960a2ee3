Imports System.Data.OleDb

Partial Public Class GlobalDatabase
    Inherits System.Data.DataSet
    Implements IGlobalDatabase

    Public Async Function RemoveStringAsync(StringID As Integer) As System.Threading.Tasks.Task(Of DialogResult) Implements IGlobalDatabase.RemoveStringAsync

        Dim lResult = DialogResult.OK

        If StringID <> -1 Then

            Me.mAdapterGeneralIds.FillByStringID(Me.GeneralIds, StringID)
            If (Me.GeneralIds.Count > 0) Then

                Dim lRow = DirectCast(Me.GeneralIds.Rows(0), GeneralIdsRow)

                Dim lOriginalLanguageId = -1
                Dim lOriginalLanguageName = MLString.ml_string(859, "<unknown>")

                If Not lRow.IsOriginalLanguageNull Then
                    lOriginalLanguageId = lRow.OriginalLanguage
                    Dim LangRow = Me.Languages.FindByLanguageID(lOriginalLanguageId)
                    If LangRow IsNot Nothing Then
                        lOriginalLanguageName = LangRow.LanguageName
                    End If
                End If

                Dim lTable As GlobalDatabase.GeneralTextsDataTable = Me.mAdapterGeneralTexts.GetDataByStringID(StringID)
                If lTable.Count > 0 Then
                    Dim x As GlobalDatabase.GeneralTextsRow() = DirectCast(lTable.Select(String.Format("LanguageID = {0} AND PreferredTranslation=1", lOriginalLanguageId)), GlobalDatabase.GeneralTextsRow())
                    Dim lOriginalLanguageText As String
                    If x.Length = 0 Then
                        x = DirectCast(lTable.Select(String.Format("LanguageID = {0}", lOriginalLanguageId)), GlobalDatabase.GeneralTextsRow())
                    End If
                    If x.Length = 0 Then
                        Dim y = DirectCast(lTable.Rows(0), GlobalDatabase.GeneralTextsRow)
                        lOriginalLanguageText = y.LanguageText
                    Else
                        Dim y = x(0)
                        lOriginalLanguageText = y.LanguageText
                    End If

                    lResult = Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(860, "Do you really want to delete the selected text?") + ControlChars.CrLf +
                                                                                           MLString.ml_string(861, "Original Language: ") + ControlChars.CrLf + lOriginalLanguageName + ControlChars.CrLf +
                                                                    MLString.ml_string(862, "Text: ") + ControlChars.CrLf + lOriginalLanguageText,
                                                                    MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                End If

                If lResult = DialogResult.OK Then
                    Using Query1 = New OleDbCommand("DELETE FROM WordMap      WHERE TextID IN ( SELECT TextID FROM GeneralTexts WHERE StringID = ? )", Me.mConnection)
                        Query1.Parameters.AddWithValue("StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                    Using Query1 = New OleDbCommand("DELETE FROM GeneralTexts WHERE StringID = ?", Me.mConnection)
                        Query1.Parameters.AddWithValue("StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                    Using Query1 = New OleDbCommand("DELETE FROM GeneralIds   WHERE StringID = ?", Me.mConnection)
                        Query1.Parameters.AddWithValue("StringID", StringID)
                        Call Query1.ExecuteNonQuery()
                    End Using
                End If

            End If

        End If

        Return lResult
    End Function

    Public Delegate Sub TranslationMemoryRowChangeEventHandler(ByVal sender As Object, ByVal e As TranslationMemoryRowChangeEvent)

    Public Delegate Sub GeneralTextsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralTextsRowChangeEvent)

    Public Delegate Sub GeneralTextsNeutralRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralTextsNeutralRowChangeEvent)

    Public Delegate Sub GeneralIdsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralIdsRowChangeEvent)

    Public Delegate Sub GeneralAttributesRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralAttributesRowChangeEvent)

    Public Delegate Sub WordsRowChangeEventHandler(ByVal sender As Object, ByVal e As WordsRowChangeEvent)

    Public Delegate Sub WordMapRowChangeEventHandler(ByVal sender As Object, ByVal e As WordMapRowChangeEvent)

    Public Delegate Sub LanguagesRowChangeEventHandler(ByVal sender As Object, ByVal e As LanguagesRowChangeEvent)

End Class
