' Part of a DataSet-backed translation store that creates and removes string IDs, languages and
' translations, and moves texts from one language to another, saving to XML. After changing rows,
' the mutating methods call InternalWriteXmlIfNotBulkUpdateAsync, which works with a bulk-update
' counter; DecrementBulkUpdateAsync tries that write once the counter falls back to zero. The
' RowChanged handlers of the three tables also route through
' InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync, and mAddingRowInternal is set while the
' comment-only NewStringIDAsync adds its row.
Option Explicit On

Imports MultiLanguageForVisualStudio.ComponentModelCommon
Imports MultiLanguageForVisualStudio.Common
Imports System.Data.SqlServerCe

Partial Public Class PdbXml_TranslationStore

    Inherits System.Data.DataSet
    Implements ITranslationStore

#Region "ITranslationStore interface"

    ''' <summary>
    ''' The counter is clamped at zero, so extra decrements do no harm. Only the call that brings it
    ''' to zero tries to write: going from 2 to 1 exits, and going from 1 to 0 writes.
    ''' </summary>
    Private Async Function DecrementBulkUpdateAsync() As Task Implements ITranslationStore.DecrementBulkUpdateAsync
        mBulkUpdateTS_Counter -= 1
        If mBulkUpdateTS_Counter < 0 Then mBulkUpdateTS_Counter = 0
        If mBulkUpdateTS_Counter <> 0 Then Exit Function
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function ITranslationStore_NewStringIDAsync(Comment As String) As Task(Of Integer) Implements ITranslationStore.NewStringIDAsync
        Dim Row As GeneralIdsRow
        Dim TheStringId As Integer = -1
        ' This flag stays set across the row insert and the write, so RowChanged events raised
        ' meanwhile go through the flag-checking write path.
        mAddingRowInternal = True
        Row = GeneralIds.AddGeneralIdsRow(Comment, "")
        Row.SetResourceNameNull()
        ' The ID comes from the column's auto-increment seed, which the explicit-ID overload
        ' resets.
        TheStringId = Row.StringID
        Await InternalWriteXmlIfNotBulkUpdateAsync()
        mAddingRowInternal = False

        _log.Log("NewStringID {0}", TheStringId)

        Return TheStringId
    End Function

    Private Async Function ITranslationStore_NewStringIDAsync(StringID As Integer, Comment As String, ResourceName As String) As Task Implements ITranslationStore.NewStringIDAsync

        Dim row = GeneralIds.FindByStringID(StringID)

        ' When the ID already exists, the call returns without touching its comment or resource
        ' name.
        If (row IsNot Nothing) Then
            Return
        End If

        row = mGeneralIdsTable.AddGeneralIdsRow("", "")
        row.StringID = StringID

        If (String.IsNullOrEmpty(Comment)) Then
            row.SetCommentNull()
        Else
            row.Comment = Comment
        End If

        If (String.IsNullOrEmpty(ResourceName)) Then
            row.SetResourceNameNull()
        Else
            row.ResourceName = ResourceName
        End If

        Await InternalWriteXmlIfNotBulkUpdateAsync()

        GeneralIds.StringIDColumn.AutoIncrementSeed = CLng(Me.GeneralIds.Compute("Max(StringID)", String.Empty) + 1)

    End Function

    Private Async Function ITranslationStore_NewStringIDAsync(StringID As Integer) As Task Implements ITranslationStore.NewStringIDAsync
        ' Passing Nothing stores both the comment and the resource name as null.
        Await ITranslationStore_NewStringIDAsync(StringID, Nothing, Nothing)
    End Function

    Private Async Function ITranslationStore_RemoveLanguageAsync(Language As ILanguage) As Task(Of Boolean) Implements ITranslationStore.RemoveLanguageAsync
        'Delete all rows with translations of the language
        For Each grow As GeneralTextsRow In mGeneralTextsTable.Select("LanguageID = " & Language.LCID)
            ' Text rows are removed from the collection outright, while the language row below is
            ' only marked deleted.
            mGeneralTextsTable.Rows.Remove(grow)
        Next

        Dim row As LanguagesRow = mLanguagesTable.FindByLanguageID(Language.LCID)
        If row IsNot Nothing Then
            row.Delete()
            'WriteXml will be done when BulkUpdate is set to False
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If

        ' The method returns True whether or not the language existed.
        Return True
    End Function

    Private Async Function ITranslationStore_RemoveStringIDAsync(StringId As IStringID) As Task(Of Boolean) Implements ITranslationStore.RemoveStringIDAsync
        If StringId Is Nothing Then
            Return True
        End If
        ' Texts are removed even when no GeneralIds row exists for the ID.
        Dim GeneralTexts As GeneralTextsRow() = CType(mGeneralTextsTable.Select("StringID = " & CStr(StringId.ID)), GeneralTextsRow())
        For Each GeneralTextRow In GeneralTexts
            mGeneralTextsTable.Rows.Remove(GeneralTextRow)
        Next
        Dim GeneralIdsRow = Me.mGeneralIdsTable.FindByStringID(StringId.ID)
        If GeneralIdsRow Is Nothing Then
            Return True
        End If
        GeneralIdsRow.Delete()
        Await InternalWriteXmlIfNotBulkUpdateAsync()
        Return True
    End Function

    Private Async Function ITranslationStore_RemoveTranslationAsync(Translation As ITranslation) As Task(Of Boolean) Implements ITranslationStore.RemoveTranslationAsync
        Dim row = CType(Translation, GeneralTextsRow)
        row.Delete()
        Await InternalWriteXmlIfNotBulkUpdateAsync()
        Return True
    End Function

    Private Async Function ITranslationStore_TransferAsync(Destination As ILanguage, Source As ILanguage) As Task(Of Boolean) Implements ITranslationStore.TransferAsync
        ' Holding a bulk update stops each reassigned row from triggering its own write.
        IncrementBulkUpdate()
        Dim TransferError As Exception = Nothing
        Try
            Dim TargetLanguagesRow As LanguagesRow = mLanguagesTable.FindByLanguageID(Destination.LCID)
            Dim SourceTexts As GeneralTextsRow() = CType(mGeneralTextsTable.Select("LanguageID = " & CStr(Source.LCID)), GeneralTextsRow())
            For Each SourceText As GeneralTextsRow In SourceTexts
                SourceText.LanguagesRow = TargetLanguagesRow
                ' AcceptChanges commits each reassignment immediately.
                SourceText.AcceptChanges()
            Next
        Catch ex As Exception
            TransferError = ex
        End Try
        Await DecrementBulkUpdateAsync
        ' Any captured exception is rethrown with its original stack trace after the counter is
        ' released, so the final write is skipped.
        If TransferError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(TransferError).Throw()
        ' This write happens regardless of the counter state.
        Await InternalWriteXmlAsync()
        Return True
    End Function

#End Region

#Region "TypedDataSetHandlers"


    ''' <summary>
    ''' Row edits made through these typed tables are saved unless a bulk update or an internal add
    ''' is in progress.
    ''' </summary>
    Private Async Sub mGeneralTextsTable_RowChanged(
        sender As Object,
        e As System.Data.DataRowChangeEventArgs) _
        Handles mGeneralTextsTable.RowChanged

        Await InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync()

    End Sub

    Private Async Sub mGeneralIdsTable_RowChanged(
        sender As Object,
        e As System.Data.DataRowChangeEventArgs) _
        Handles mGeneralIdsTable.RowChanged

        Await InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync()

    End Sub

    Private Async Sub mLanguagesTable_RowChanged(
        sender As Object,
        e As System.Data.DataRowChangeEventArgs) _
        Handles mLanguagesTable.RowChanged

        Await InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync()

    End Sub

#End Region

End Class
