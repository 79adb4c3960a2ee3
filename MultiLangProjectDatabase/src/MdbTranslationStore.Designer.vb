Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports MultiLangServices

Partial Public Class MdbTranslationStore
    Inherits DataSet

    Implements ITranslationStore
    Implements IProjectInfo

    Private Async Function SetStatus(translation As ITranslation, status As ITranslation.enumTranslationStatus) As Task Implements ITranslationStore.SetTranslationStatusAsync
        Dim row As GeneralTextsRow = TryCast(translation, GeneralTextsRow)
        If row Is Nothing Then
            Exit Function
        End If
        row.Status = status
        Await SaveHashAttributeAsync()
    End Function

    Private Async Function DecrementBulkUpdate() As Task Implements ITranslationStore.DecrementBulkUpdateAsync
        mBulkUpdateTS_Counter -= 1
        If mBulkUpdateTS_Counter < 0 Then mBulkUpdateTS_Counter = 0
        If mBulkUpdateTS_Counter = 0 Then
            mBulkUpdateTS_ClearedFirstTime = True
            Dim n As Integer
            If mStorageMode = enumStorageMode.AccessDatabase Then
                n = mAdapterGeneralIDs.Update(Me)
                _log.Log("Update GeneralIDs table. {0} records updated.", n)
                n = mAdapterLanguages.Update(Me)
                _log.Log("Update Languages table. {0} records updated.", n)
                n = mAdapterGeneralTexts.Update(Me)
                _log.Log("Update GeneralTexts table. {0} records updated.", n)
            Else
                Await InternalWriteXmlIfNotBulkUpdateAsync()
            End If
        End If
    End Function

    Private Async Function DecrementBulkUpdate_Info() As Task Implements IProjectInfo.DecrementBulkUpdateAsync
        mBulkUpdatePI_Counter -= 1
        If mBulkUpdatePI_Counter < 0 Then mBulkUpdatePI_Counter = 0
        If mBulkUpdatePI_Counter = 0 Then
            mBulkUpdatePI_ClearedFirstTime = True
            Dim n As Integer
            If mStorageMode = enumStorageMode.AccessDatabase Then
                Dim AdoNetConnection1 = New OleDbConnection(mConnectionString)
                AdoNetConnection1.Open()

                Dim NewAdapterProperties As New MdbTranslationStoreTableAdapters.PropertiesTableAdapter
                NewAdapterProperties.Connection = AdoNetConnection1
                NewAdapterProperties.ContinueUpdateOnError = True
                n = NewAdapterProperties.Update(Me.Properties)
                _log.Log("Update Properties table. {0} records updated.", n)
                NewAdapterProperties.Connection = Nothing
                NewAdapterProperties.Dispose()
                NewAdapterProperties = Nothing

                Dim NewAdapterGeneralAttributes As New MdbTranslationStoreTableAdapters.GeneralAttributesTableAdapter
                NewAdapterGeneralAttributes.Connection = AdoNetConnection1
                n = NewAdapterGeneralAttributes.Update(Me.GeneralAttributes)
                _log.Log("Update GeneralAttributes table. {0} records updated.", n)
                NewAdapterGeneralAttributes.Connection = Nothing
                NewAdapterGeneralAttributes.Dispose()
                NewAdapterGeneralAttributes = Nothing

                Dim NewAdapterIgnoredModules As New MdbTranslationStoreTableAdapters.IgnoredModulesTableAdapter
                NewAdapterIgnoredModules.Connection = AdoNetConnection1
                n = NewAdapterIgnoredModules.Update(Me.IgnoredModules)
                _log.Log("Update IgnoredModules table. {0} records updated.", n)
                NewAdapterIgnoredModules.Connection = Nothing
                NewAdapterIgnoredModules.Dispose()
                NewAdapterIgnoredModules = Nothing

                AdoNetConnection1.Close()
                AdoNetConnection1.Dispose()
                AdoNetConnection1 = Nothing
            Else
                Await InternalWriteXmlIfNotBulkUpdateAsync()
            End If
        End If
    End Function

    Private Async Function NewStringIDAsync(Comment As String) As Task(Of Integer) Implements ITranslationStore.NewStringIDAsync
        Dim ret As Integer = -1

        If SettingsService.GeneralSettings.NewStringIdAtMax = False Then
            Dim IDrows() = DirectCast(GeneralIds.Select("", "StringID ASC"), GeneralIdsRow())
            ret = 1 : Dim row As GeneralIdsRow
            For Each row In IDrows
                If row.StringID > 0 Then
                    If row.StringID <> ret Then Exit For
                    ret = ret + 1
                End If
            Next
            Await NewStringIDAsync(ret, Comment, "")
        Else
            mAddingRowInternal = True
            Dim newr = GeneralIds.AddGeneralIdsRow(Comment, "")
            newr.SetResourceNameNull()
            If mStorageMode = enumStorageMode.AccessDatabase Then
                mAdapterGeneralIDs.Update(newr)
                Dim cmd As New OleDbCommand("SELECT @@IDENTITY", mPdbAdoNetConnection)
                ret = CInt(cmd.ExecuteScalar())
                cmd.Connection = Nothing
                cmd.Dispose()
                newr.StringID = ret
                newr.AcceptChanges()
            Else
                ret = newr.StringID
                Await InternalWriteXmlIfNotBulkUpdateAsync()
            End If
            mAddingRowInternal = False
        End If
        _log.Log("NewStringID {0}", ret)
        Return ret
    End Function

    Private Async Function NewStringIDAsync(StringID As Integer, Comment As String, ResourceName As String) As Task Implements ITranslationStore.NewStringIDAsync
        Dim row As GeneralIdsRow = GeneralIds.FindByStringID(StringID)
        If row IsNot Nothing Then
            Exit Function
        End If

        If mStorageMode = enumStorageMode.AccessDatabase Then
            mAdapterGeneralIDs.Update(GeneralIds)
            Dim sql = "INSERT INTO GeneralIds (StringID) VALUES (?)"
            Dim cmd As New OleDbCommand(sql, mPdbAdoNetConnection)
            cmd.Parameters.AddWithValue("@StringID", StringID)
            cmd.ExecuteNonQuery()
            cmd.Connection = Nothing
            cmd.Dispose()

            mAddingRowInternal = True
            row = mGeneralIdsTable.AddGeneralIdsRow("", "")
            row.StringID = StringID
            row.AcceptChanges()
            mAddingRowInternal = False

            If String.IsNullOrEmpty(Comment) Then
                row.SetCommentNull()
            Else
                row.Comment = Comment
            End If
            If String.IsNullOrEmpty(ResourceName) Then
                row.SetResourceNameNull()
            Else
                row.ResourceName = ResourceName
            End If
        Else
            row = mGeneralIdsTable.AddGeneralIdsRow("", "")
            row.StringID = StringID
            If String.IsNullOrEmpty(Comment) Then
                row.SetCommentNull()
            Else
                row.Comment = Comment
            End If
            If String.IsNullOrEmpty(ResourceName) Then
                row.SetResourceNameNull()
            Else
                row.ResourceName = ResourceName
            End If
            Await InternalWriteXmlIfNotBulkUpdateAsync()
            GeneralIds.StringIDColumn.AutoIncrementSeed = GeneralIds.Compute("Max(StringID)", String.Empty) + 1
        End If
    End Function

    Private Async Function NewStringIDAsync(StringID As Integer) As Task Implements ITranslationStore.NewStringIDAsync
        Await NewStringIDAsync(StringID, Nothing, Nothing)
    End Function
End Class
