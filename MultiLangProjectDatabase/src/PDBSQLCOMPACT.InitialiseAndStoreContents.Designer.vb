Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class PdbSqlCompact
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore, IProjectInfo


    Async Function InitialiseAsync(Project As EnvDTE.Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean) Implements ITranslationStore.InitForProjectAsync
        Dim InitError As Exception = Nothing
        Try

            Dim InitOK = Await CommonInitForProjectAsync(Project, CreateNewStore, AdditionalInfo)

            'Now set up the table adapters (this is a convenient point!)
            Me.mAdapterGeneralIDs = New PdbSqlCompactTableAdapters.GeneralIDsTableAdapter
            Me.mAdapterLanguages = New PdbSqlCompactTableAdapters.LanguagesTableAdapter
            Me.mAdapterGeneralTexts = New PdbSqlCompactTableAdapters.GeneralTextsTableAdapter

            Me.mAdapterGeneralIDs.Connection = Me.mPdbAdoNetConnection
            Me.mAdapterLanguages.Connection = Me.mPdbAdoNetConnection
            Me.mAdapterGeneralTexts.Connection = Me.mPdbAdoNetConnection

            If CreateNewStore Then
                '***** Make a note of the version of the database used to create this database *****
                Await SaveHashAttributeAsync()
            End If

            Return InitOK

        Catch ex As Exception
            InitError = ex
        End Try
        Await ErrorMessageService.ShowErrorDialogAsync(InitError, "Error initialising translation store")
        Return False
    End Function


    Public Async Function StoreContentsAsync(Destinationstore As ITranslationStore) As Task Implements ITranslationStore.StoreContentsAsync
        Destinationstore.IncrementBulkUpdate()

        For Each Lang In ProjectLanguages
            Await Destinationstore.AddLanguageAsync(Lang.IetfTag, Lang.LCID, Lang.Name, Lang.ColumnNumber)
        Next
        For Each SID In ProjectStringIDs
            Await Destinationstore.NewStringIDAsync(SID.ID, SID.Comment, SID.ResourceName)
        Next
        For Each Trans In ProjectTranslations
            Await Destinationstore.AddTranslationAsync(Trans.ID, Trans.IetfTag, Trans.Text, Trans.Status, New Ref(Of String)(Nothing), New Ref(Of ITranslationStore.AddTranslationStatus), New Ref(Of ITranslation.enumTranslationStatus))
        Next

        Await Destinationstore.DecrementBulkUpdateAsync()
    End Function


    ''' <summary> STore the contents of this database in the destination store </summary>
    Private Async Function StoreContentsAsync(Destinationstore As IProjectInfo) As Task Implements IProjectInfo.StoreContentsAsync

        Destinationstore.IncrementBulkUpdate()

        'newer files have all their attributes stored in the database, but older ones used XML. Try both
        For Each Attrib In GeneralAttributes
            If String.Compare(Attrib.Name, "DatabaseVersion", True) = 0 OrElse
                String.Compare(Attrib.Name, "XmlDatabaseVersion", True) = 0 Then
                'skip

            ElseIf Attrib.TextValue = "True" Then
                Await Destinationstore.SetBooleanAttributeAsync(Attrib.Name, True)
            ElseIf Attrib.TextValue = "False" Then
                Await Destinationstore.SetBooleanAttributeAsync(Attrib.Name, False)
            ElseIf IsNumeric(Attrib.TextValue) Then
                Await Destinationstore.SetIntegerAttributeAsync(Attrib.Name, Attrib.NumValue)
            Else
                Await Destinationstore.SetStringAttributeAsync(Attrib.Name, Attrib.TextValue)
            End If


        Next

        For Each PropertyVal In mAdapterProperties.GetData
            Dim PropStringID As Integer
            Dim PropResName As String
            If PropertyVal.IsStringIDNull Then PropStringID = -1 Else PropStringID = PropertyVal.StringID
            If PropertyVal.IsResourceNameNull Then PropResName = "" Else PropResName = PropertyVal.ResourceName
            Await Destinationstore.AddPropertyAsync(PropertyVal.Component, PropertyVal.Name, PropStringID, PropertyVal.Selected, PropResName, PropertyVal.Hidden)
        Next

        For Each IgnoredModule In mAdapterIgnoredModules.GetData
            Await Destinationstore.IgnoreModuleAsync(IgnoredModule.ModuleName, True)
        Next

        Await Destinationstore.DecrementBulkUpdateAsync()

    End Function


    Private Async Function AddLanguageAsync(IetfTag As String, LCID As Integer, Name As String, ColumnNumber As Integer) As Task(Of ILanguage) Implements ITranslationStore.AddLanguageAsync
        Await Task.CompletedTask

        Dim LangRow As PdbSqlCompact.LanguagesRow = Nothing
        Dim LangTable = mAdapterLanguages.GetDataByLanguageID(LCID)
        If LangTable.Count > 0 Then
            _log.Log("Not adding language with existing LCID={0}", LCID)
            LangRow = CType(LangTable.Rows(0), PdbSqlCompact.LanguagesRow)
        Else
            LangTable = mAdapterLanguages.GetDataByIetfTag(IetfTag)
            If LangTable.Count > 0 Then
                _log.Log("Not adding language with existing IetfTag={0}", IetfTag)
                LangRow = CType(LangTable.Rows(0), PdbSqlCompact.LanguagesRow)
            Else
                _log.Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
                mAdapterLanguages.InsertAllFields(LCID, Name, IetfTag, ColumnNumber)
                LangTable = mAdapterLanguages.GetDataByLanguageID(LCID)
                LangRow = CType(LangTable.Rows(0), PdbSqlCompact.LanguagesRow)
            End If
        End If

        Return LangRow
    End Function

End Class
