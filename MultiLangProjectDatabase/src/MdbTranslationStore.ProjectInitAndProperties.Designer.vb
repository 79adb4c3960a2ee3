Imports MultiLangCommon
Imports System.Data.OleDb
Imports MultiLangBase
Imports MultiLangServices
Imports EnvDTE
Imports System.Threading.Tasks
Imports MultiLangProjectDatabase.MdbTranslationStoreTableAdapters

Partial Public Class MdbTranslationStore
    Inherits DataSet
    Implements ITranslationStore, IProjectInfo

    Private Async Function RemoveTranslationAsync(Translation As ITranslation) As Task(Of Boolean) Implements ITranslationStore.RemoveTranslationAsync

        Dim TextRow = mGeneralTextsTable.Where(Function(pTextRow) pTextRow.StringID = Translation.ID AndAlso pTextRow.LanguageID = GetLanguage(Translation.IetfTag).LCID).FirstOrDefault
        If TextRow IsNot Nothing Then TextRow.Delete()

        Await SaveTextsAsync()

    End Function

    Private Async Function TransferAsync(Destination As ILanguage, Source As ILanguage) As Task(Of Boolean) Implements ITranslationStore.TransferAsync

        If mStorageMode = enumStorageMode.AccessDatabase Then

            Dim LOleCommand As String = $"UPDATE GeneralTexts SET LanguageID = {Destination.LCID} WHERE LanguageID = {Source.LCID}"
            Using LAccessCommand = New OleDbCommand(LOleCommand, mPdbAdoNetConnection)
                LAccessCommand.ExecuteNonQuery()
            End Using

            With mAdapterLanguages
                .Update(Me)
            End With

        End If

        IncrementBulkUpdate()

        Dim TransferError As Exception = Nothing
        Try
            Dim LLanguagesRow = mLanguagesTable.FindByLanguageID(Destination.LCID)
            For Each GeneralTextRow As GeneralTextsRow In mGeneralTextsTable.Select($"LanguageID = {Source.LCID}")
                GeneralTextRow.LanguagesRow = LLanguagesRow
                GeneralTextRow.AcceptChanges()
            Next
        Catch ex As Exception
            TransferError = ex
        End Try

        Await DecrementBulkUpdate()
        If TransferError IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(TransferError).Throw()

        If mStorageMode = enumStorageMode.XML Then
            Await InternalWriteXmlAsync()
        End If

        Return False

    End Function

    Private Async Sub mGeneralTextsTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles mGeneralTextsTable.RowChanged

        If mStorageMode = enumStorageMode.XML Then

            Await InternalWriteXmlIfNotBulkUpdateAsync()

        End If

    End Sub

    Private Async Sub mGeneralIdsTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles mGeneralIdsTable.RowChanged

        If mStorageMode = enumStorageMode.XML Then

            Await InternalWriteXmlIfNotBulkUpdateAsync()

        End If

    End Sub

    Private Async Sub mLanguagesTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles mLanguagesTable.RowChanged

        If mStorageMode = enumStorageMode.XML Then

            Await InternalWriteXmlIfNotBulkUpdateAsync()

        End If

    End Sub


    Private Async Function InitForProjectAsync(Project As Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean) Implements IProjectInfo.InitForProjectAsync

        Dim LResult As Boolean = False

        Dim LError As Exception = Nothing

        Try

            mBulkUpdatePI_Counter = 0
            mBulkUpdatePI_ClearedFirstTime = False

            LResult = Await CommonInitForProjectAsync(Project, CreateNewStore, AdditionalInfo)

            If mStorageMode = enumStorageMode.AccessDatabase Then

                Dim LGeneralAttributesAdapter As New GeneralAttributesTableAdapter With {
                    .Connection = mPdbAdoNetConnection,
                    .ClearBeforeFill = False
                }
                LGeneralAttributesAdapter.Fill(GeneralAttributes)
                LGeneralAttributesAdapter.Connection = Nothing
                LGeneralAttributesAdapter.Dispose()

                Dim LIgnoredModulesAdapter As New IgnoredModulesTableAdapter With {
                    .Connection = mPdbAdoNetConnection,
                    .ClearBeforeFill = False
                }
                LIgnoredModulesAdapter.Fill(IgnoredModules)
                LIgnoredModulesAdapter.Connection = Nothing
                LIgnoredModulesAdapter.Dispose()

            End If

        Catch ex As Exception

            LError = ex

        End Try

        If LError IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(LError, "Error initialising project-info store")
            LResult = False
        End If

        Return LResult

    End Function

    Private Async Function AddPropertyAsync(Component As String, Name As String, StringID As Integer, Selected As Boolean, ResourceName As String, Hidden As Boolean) As Task(Of IControlProperty) Implements IProjectInfo.AddPropertyAsync

        Dim LGeneralIdsRow As GeneralIdsRow

        If StringID = -1 Then
            LGeneralIdsRow = Nothing
        Else
            LGeneralIdsRow = GeneralIds.FindByStringID(StringID)
            If LGeneralIdsRow Is Nothing Then
                _log.Log("StringID {0} not found in GeneralIDs DataTable in function AddProperty().", StringID)
            End If
        End If

        Dim LPropertiesRow = Properties.FindByComponentName(Component, Name)

        If LPropertiesRow Is Nothing Then
            LPropertiesRow = Properties.AddPropertiesRow(Component, Name, LGeneralIdsRow, Selected, ResourceName, Hidden)
        Else
            LPropertiesRow.SetParentRow(LGeneralIdsRow)
            LPropertiesRow.Selected = Selected
            LPropertiesRow.ResourceName = ResourceName
            LPropertiesRow.Hidden = Hidden
        End If
        If ResourceName.IsNullOrEmpty Then
            LPropertiesRow.SetResourceNameNull()
        End If
        LPropertiesRow.Detected = True

        Await SavePropertiesIfNotBulkUpdateAsync()

        Return LPropertiesRow

    End Function

    Private Async Function SavePropertyAsync(ControlProperty As IControlProperty) As Task Implements IProjectInfo.SavePropertyAsync

        If mPdbReadOnly Then
            _log.Log("Not storing StringID for property in read only database")
            Return
        End If

        If mStorageMode = enumStorageMode.AccessDatabase Then

            Dim LConnection = New OleDbConnection(mConnectionString)
            Try
                LConnection.Open()

                Dim LAdapter As New PropertiesTableAdapter With {
                    .Connection = LConnection
                }
                LAdapter.Update(CType(ControlProperty, PropertiesRow))
                LAdapter.Connection = Nothing
                LAdapter.Dispose()

                LConnection.Close()
                LConnection.Dispose()
                LConnection = Nothing
            Finally
                LConnection?.Dispose()
            End Try

        Else

            Await InternalWriteXmlIfNotBulkUpdateAsync()

        End If

    End Function

    Private Async Function SavePropertiesAsync() As Task Implements IProjectInfo.SavePropertiesAsync

        If mStorageMode = enumStorageMode.AccessDatabase Then

            Try

                Dim LConnection = New OleDbConnection(mConnectionString)
                LConnection.Open()

                Dim LAdapter As New PropertiesTableAdapter With {
                    .Connection = LConnection,
                    .ContinueUpdateOnError = True
                }
                Dim LRowCount = LAdapter.Update(Properties)
                _log.Log("Update Properties table. {0} records updated.", LRowCount)
                LAdapter.Connection = Nothing
                LAdapter.Dispose()
                LAdapter = Nothing

                LConnection.Close()
                LConnection.Dispose()
                LConnection = Nothing

            Catch ex As DBConcurrencyException

                Dim LTable As Array = Array.CreateInstance(GetType(DataRow), ex.RowCount)
                ex.CopyToRows(LTable)
                For Each LRow As DataRow In LTable
                    Dim LProjectTypeInfoRow = TryCast(LRow, PropertiesRow)
                    If LProjectTypeInfoRow IsNot Nothing Then
                        _log.Log("Concurrency violation updating properties row: Component={0}, Name={1}", LProjectTypeInfoRow.Component, LProjectTypeInfoRow.Name)
                    End If
                Next

            End Try

        Else

            Await InternalWriteXmlIfNotBulkUpdateAsync()

        End If

    End Function

    Private Async Function RemovePropertiesAsync(Component As String, ControlName As String) As Task Implements IProjectInfo.RemovePropertiesAsync

        Dim LSelectCommand As String = String.Format("Component = '{0}' AND Name LIKE '{1}.%'", Component?.Replace("'", "''"), ControlName?.Replace("'", "''"))

        Dim LRows = Properties.Select(LSelectCommand)
        For Each LRow In LRows
            LRow.Delete()
        Next

        Await SavePropertiesIfNotBulkUpdateAsync()

    End Function

End Class
