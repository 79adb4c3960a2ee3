' Keeps a project's languages, string IDs, translated texts, properties, attributes and ignored
' modules in a typed DataSet, and serves them through the translation-store and project-info
' interfaces. Lookups first turn an IETF tag into its language row with GetLanguage, then filter
' the cached tables by LCID or string ID with DataTable.Select or the typed Find methods. Changes
' are written straight away, through OleDb table adapters in ADONET mode or by rewriting XML
' otherwise, unless the matching BulkUpdate flag is set; setting that flag back to False flushes
' the tables in one pass. RowChanged handlers on the three cached tables write edits made directly
' to existing rows, and mAddingRowInternal silences the GeneralIds handler while NewStringID
' builds rows.
Option Explicit On

Imports System.Data.Common

Partial Public Class MdbTranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo

#Region "Members"
    ''' <summary>
    ''' Chosen between ADONET and XML; every branch that writes data checks it to pick either an
    ''' adapter update or an XML rewrite.
    ''' </summary>
    Private mStorageMode As enumStorageMode
    ''' <summary>
    ''' Only read by IsReadOnly in this class.
    ''' </summary>
    Private mPdbReadOnly As Boolean
    ''' <summary>
    ''' Used to open a separate connection that flushes the project-info tables when their bulk
    ''' update ends.
    ''' </summary>
    Private mConnectionString As String
    ''' <summary>
    ''' Shared by the direct OleDb commands (identity query, inserts, deletes, updates); the
    ''' connection must already be open when those commands run.
    ''' </summary>
    Private mPdbAdoNetConnection As System.Data.OleDb.OleDbConnection

    ''' <summary>
    ''' Used in ADONET mode to send single rows or whole tables to the database for the three
    ''' translation tables.
    ''' </summary>
    Private mAdapterGeneralIDs As MultiLang.MdbTranslationStoreTableAdapters.GeneralIdsTableAdapter
    Private mAdapterLanguages As MultiLang.MdbTranslationStoreTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As MultiLang.MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter

    ''' <summary>
    ''' While True, language, string ID and text changes stay in memory and the RowChanged handlers
    ''' write nothing; clearing it through ITranslationStore_BulkUpdate flushes all three tables.
    ''' </summary>
    Private mBulkUpdateTS As Boolean
    ''' <summary>
    ''' Set and cleared through IProjectInfo.BulkUpdate; clearing it flushes Properties,
    ''' GeneralAttributes and IgnoredModules.
    ''' </summary>
    Private mBulkUpdatePI As Boolean

    ''' <summary>
    ''' While True, mGeneralIdsTable_RowChanged ignores events, so rows that NewStringID is still
    ''' building are not written halfway.
    ''' </summary>
    Private mAddingRowInternal As Boolean
    ''' <summary>
    ''' Set to True each time the matching bulk flag returns to False and never reset in this class.
    ''' </summary>
    Private mBulkUpdateTS_ClearedFirstTime As Boolean
    Private mBulkUpdatePI_ClearedFirstTime As Boolean
#End Region

#Region "Friend Copy Functionallity for testing to also run on .pot files"
    ''' <summary>
    ''' Copies languages first, then string IDs, then translations, because adding a translation
    ''' needs its language and string ID to exist already (as AddTranslation below requires). The
    ''' whole copy runs inside the destination's bulk update, so it can write once at the end.
    ''' </summary>
    Private Sub StoreContents(ByVal DestinationStore As ITranslationStore) Implements ITranslationStore.StoreContents
        DestinationStore.BulkUpdate = True
        For Each Ln As ILanguage In ProjectLanguages
            DestinationStore.AddLanguage(Ln.IetfTag, Ln.LCID, Ln.Name, Ln.ColumnNumber)
        Next
        For Each sId As IStringID In ProjectStringIDs
            DestinationStore.NewStringID(sId.ID, sId.Comment, sId.ResourceName)
        Next
        ' Take the ByRef outputs of AddTranslation; their values are not used here.
        Dim AddStatus As ITranslationStore.AddTranslationStatus
        Dim OldStatus As ITranslation.enumTranslationStatus
        Dim OldText As String
        For Each T As ITranslation In ProjectTranslations
            ' OldText is ByRef and is reused by every call, so it is reset to keep one
            ' translation's old text from reaching the next call.
            OldText = Nothing
            DestinationStore.AddTranslation(T.ID, T.IetfTag, T.Text, T.Status, OldText, AddStatus, OldStatus)
        Next
        DestinationStore.BulkUpdate = False
    End Sub
    ''' <summary>
    ''' Copies attributes, properties and ignored modules into another project-info store inside one
    ''' bulk update of that store.
    ''' </summary>
    Private Sub StoreContents(ByVal DestinationStore As IProjectInfo) Implements IProjectInfo.StoreContents
        DestinationStore.BulkUpdate = True
        '''GENERAL 
        For Each GenAttRow As GeneralAttributesRow In GeneralAttributes
            ' The third argument makes the comparison ignore case, so both version attributes are
            ' skipped in any casing and are not copied to the destination.
            If String.Compare(GenAttRow.Name, "DatabaseVersion", True) <> 0 AndAlso
                String.Compare(GenAttRow.Name, "XmlDatabaseVersion", True) <> 0 Then
                ' Only the exact strings "True" and "False" become booleans. Numeric text such as
                ' "12" becomes an integer attribute, but the value passed is the row's NumValue
                ' column, not the parsed text. Everything else is copied as a string.
                If GenAttRow.TextValue = "True" Then
                    DestinationStore.SetBooleanAttribute(GenAttRow.Name, True)
                ElseIf GenAttRow.TextValue = "False" Then
                    DestinationStore.SetBooleanAttribute(GenAttRow.Name, False)
                ElseIf IsNumeric(GenAttRow.TextValue) Then
                    DestinationStore.SetIntegerAttribute(GenAttRow.Name, GenAttRow.NumValue)
                Else
                    DestinationStore.SetStringAttribute(GenAttRow.Name, GenAttRow.TextValue)
                End If
            End If
        Next
        For Each PropRow As PropertiesRow In Properties
            Dim mStringid As Integer
            ' A null StringID is passed as -1 and a null ResourceName as an empty string, because
            ' the destination's AddProperty takes plain values.
            If PropRow.IsStringIDNull Then
                mStringid = -1
            Else
                mStringid = PropRow.StringID
            End If
            Dim mResourcename As String
            If PropRow.IsResourceNameNull Then
                mResourcename = ""
            Else
                mResourcename = PropRow.ResourceName
            End If
            DestinationStore.AddProperty(PropRow.Component, PropRow.Name, mStringid, PropRow.Selected, mResourcename, PropRow.Hidden)
        Next
        For Each IgnModRow As IgnoredModulesRow In IgnoredModules
            ' Every row present in IgnoredModules is passed on as ignored (True).
            DestinationStore.IgnoreModule(IgnModRow.ModuleName, True)
        Next
        DestinationStore.BulkUpdate = False
    End Sub
#End Region

#Region "Languages Cache"
    ''' <summary>
    ''' Declared WithEvents so that mLanguagesTable_RowChanged can write edits to language rows,
    ''' such as a new column number.
    ''' </summary>
    Private WithEvents mLanguagesTable As MultiLang.MdbTranslationStore.LanguagesDataTable
#End Region

    ''' <summary>
    ''' Declared WithEvents so that mGeneralIdsTable_RowChanged can write comment and resource-name
    ''' edits.
    ''' </summary>
    Private WithEvents mGeneralIdsTable As MdbTranslationStore.GeneralIdsDataTable

#Region "ITranslationStore"
    ''' <summary>
    ''' Returns the language row for a tag, or Nothing when no row matches. If the tag appears more
    ''' than once, the duplicate is logged and the first row that Select returns is used.
    ''' </summary>
    Private Function GetLanguage(ByVal IetfTag As String) As ILanguage Implements ITranslationStore.GetLanguage
        Dim Found As ILanguage
        Dim Rows() As MdbTranslationStore.LanguagesRow
        Rows = CType(mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", IetfTag)), MdbTranslationStore.LanguagesRow())

        Select Case Rows.Length
            Case 0
                Found = Nothing
            Case 1
                Found = Rows(0)
            Case Else
                Log("Multiple languages with same Ietf tag {0}", IetfTag)
                Found = Rows(0)
        End Select

        Return Found
    End Function

    ''' <summary>
    ''' Find all translations for one StringID
     ''' </summary>
    Private Function TranslationsForID(ByVal Id As Integer) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForID
        ' Select returns a GeneralTextsRow array, which is handed out as ICollection(Of
        ' ITranslation) through array covariance. The array has a fixed size, and an unknown ID
        ' gives an empty array.
        Dim Rows() As MdbTranslationStore.GeneralTextsRow

        Rows = CType(mGeneralTextsTable.Select(String.Format("StringID={0}", Id)), MdbTranslationStore.GeneralTextsRow())

        Return Rows
    End Function

    ''' <summary>
    ''' The LanguageID column holds the language's LCID, so filtering by LCID gives every text of
    ''' one language.
    ''' </summary>
    Private Function TranslationsForLCID(ByVal LCID As Integer) As ICollection(Of ITranslation)
        Dim Rows() As MdbTranslationStore.GeneralTextsRow

        Rows = CType(mGeneralTextsTable.Select(String.Format("LanguageID={0}", LCID)), MdbTranslationStore.GeneralTextsRow())

        Return Rows
    End Function
    ''' <summary>
    ''' An unknown tag gives an empty list rather than Nothing, so CountForLang and
    ''' TranslationsMapForLang can count or loop over the result without a null check.
    ''' </summary>
    Private Function TranslationsForIetfTag(ByVal IetfTag As String) As ICollection(Of ITranslation)
        Dim Rows As ICollection(Of ITranslation)
        Dim mLanguage As ILanguage

        mLanguage = GetLanguage(IetfTag)

        If mLanguage IsNot Nothing Then
            Rows = TranslationsForLCID(mLanguage.LCID)
        Else
            Rows = New List(Of ITranslation)
        End If

        Return Rows
    End Function

    ''' <summary>
    ''' Find all translations for one language
     ''' </summary>
    Private Function TranslationsForLang(ByVal IetfTag As String, _
                                         Optional ByVal Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
        ' Returns a new List each time, so callers may add, remove or sort without touching the
        ' table. Sorting happens only for stStringIDAscending; any other value keeps the order
        ' that Select returns.
        Dim mLanguage As ILanguage
        mLanguage = GetLanguage(IetfTag)

        Dim T As New List(Of ITranslation)
        If mLanguage IsNot Nothing Then
            T.AddRange(TranslationsForLCID(mLanguage.LCID))
            If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then
                T.Sort(AddressOf CompareTranslationByStringID)
            End If
        End If

        Return T
    End Function

    ''' <summary>
    ''' Keyed by IETF tag. Dictionary.Add throws ArgumentException if two texts of this ID share a
    ''' tag, which can only happen if two language rows share a tag.
    ''' </summary>
    Private Function TranslationsMapForID(ByVal Id As Integer) As System.Collections.Generic.Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
        Dim D As New Dictionary(Of String, ITranslation)

        For Each mTrans As ITranslation In TranslationsForID(Id)
            D.Add(mTrans.IetfTag, mTrans)
        Next
        Return D
    End Function

    ''' <summary>
    ''' Keyed by string ID; GetLanguage resolves the tag first, and an unknown tag gives an empty
    ''' dictionary.
    ''' </summary>
    Private Function TranslationsMapForLang(ByVal IetfTag As String) As Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
        Dim D As New Dictionary(Of Integer, ITranslation)

        For Each mTrans As ITranslation In TranslationsForIetfTag(IetfTag)
            D.Add(mTrans.ID, mTrans)
        Next
        Return D
    End Function

    ''' <summary>
    ''' FindByStringIDLanguageID looks up the (StringID, LanguageID) pair directly. The result is
    ''' Nothing when the language is unknown or that pair has no text.
    ''' </summary>
    Private Function TranslationForIDAndLang(ByVal Id As Integer, ByVal IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
        Dim Trans As MdbTranslationStore.GeneralTextsRow
        Dim mLanguage As ILanguage

        mLanguage = GetLanguage(IetfTag)

        If mLanguage Is Nothing Then
            Trans = Nothing
        Else
            Trans = mGeneralTextsTable.FindByStringIDLanguageID(Id, mLanguage.LCID)
        End If

        Return Trans
    End Function

    Private Function CountForLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForLang
        Return TranslationsForIetfTag(IetfTag).Count
    End Function

    ''' <summary>
    ''' When the tag is unknown, no row can belong to it, so all rows are counted. Otherwise rows of
    ''' every other language are counted: for example, 10 IDs in three languages with one excluded
    ''' gives 20.
    ''' </summary>
    Private Function CountForNotLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
        Dim mLanguage As ILanguage

        mLanguage = GetLanguage(IetfTag)
        If mLanguage Is Nothing Then
            Return mGeneralTextsTable.Count
        Else
            Return mGeneralTextsTable.Select(String.Format("LanguageID<>{0}", mLanguage.LCID)).Length
        End If
    End Function

    ''' <summary>
    ''' The enum is turned into its integer value because the Status column stores it as a byte.
    ''' </summary>
    Private Function CountForStatus(ByVal Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
        Return mGeneralTextsTable.Select(String.Format("Status = {0}", CInt(Status))).Length
    End Function

    Private Function CountForStatusAndNotLang(ByVal Status As ITranslation.enumTranslationStatus, ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForStatusAndNotLang
        Dim mLanguage As ILanguage

        mLanguage = GetLanguage(IetfTag)
        If mLanguage Is Nothing Then
            Return CountForStatus(Status)
        Else
            Return mGeneralTextsTable.Select(String.Format("(Status={0}) AND (LanguageID<>{1})", CInt(Status), mLanguage.LCID)).Length
        End If
    End Function

    Private Function CountForId(ByVal Id As Integer) As Integer Implements ITranslationStore.CountForId
        Return TranslationsForID(Id).Count
    End Function

    ''' <summary>
    ''' Returns the string ID of the first text in the original language that equals Text exactly,
    ''' or Nothing. Apostrophes are doubled so the text can sit inside the quoted filter literal:
    ''' for example, it's becomes 'it''s'.
    ''' </summary>
    Private Function FindExistingStringId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
        Dim Found As IStringID
        Dim SqlText As String

        SqlText = Replace(Text, "'", "''")
        Dim mLanguage As ILanguage = GetLanguage(OriginalLangIetfTag)

        If mLanguage Is Nothing Then
            Log("Language IetfTag={0} not found in function FindExistingId().", OriginalLangIetfTag)
        Else
            Dim Rows() As MdbTranslationStore.GeneralTextsRow
            Rows = CType(mGeneralTextsTable.Select(String.Format("LanguageID = {0} AND LanguageText = '{1}'", mLanguage.LCID, SqlText)), MdbTranslationStore.GeneralTextsRow())

            ' Each candidate is checked again with the = operator, because the Select filter may
            ' ignore case (DataTable.CaseSensitive is False by default) and could match text that
            ' differs only in case.
            For Each mTrans As MdbTranslationStore.GeneralTextsRow In Rows
                If mTrans.LanguageText = Text Then
                    Found = mTrans.GeneralIdsRow
                    Return Found
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Turns FindExistingStringId's result into an integer, with -1 meaning no text in that
    ''' language matches.
    ''' </summary>
    Private Function FindExistingId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
        Dim Found As IStringID
        Found = FindExistingStringId(Text, OriginalLangIetfTag)
        If Found Is Nothing Then
            Return -1
        Else
            Return Found.ID
        End If
    End Function

    ''' <summary>
    ''' A language is added only if neither its LCID nor its IETF tag is already present. An
    ''' existing row is returned unchanged, so a different name or column number given in the call
    ''' is not applied to it.
    ''' </summary>
    Private Function AddLanguage(ByVal IetfTag As String, ByVal LCID As Integer, ByVal Name As String, ByVal ColumnNumber As Integer) As ILanguage Implements ITranslationStore.AddLanguage
        Dim lg As MultiLang.MdbTranslationStore.LanguagesRow = Languages.FindByLanguageID(LCID)

        If lg Is Nothing = False Then
            Log("Not adding language with existing LCID={0}", LCID)
        End If

        If lg Is Nothing Then
            'Also search for ietf tag
            Dim Rows() As MdbTranslationStore.LanguagesRow
            Rows = CType(mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", IetfTag)), MdbTranslationStore.LanguagesRow())
            If Rows.Length > 0 Then
                lg = Rows(0)
                Log("Not adding language with existing IetfTag={0}", IetfTag)
            End If
        End If

        If lg Is Nothing Then
            Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
            lg = Languages.AddLanguagesRow(LCID, Name, IetfTag, ColumnNumber)
            ' When not in a bulk update, the new row is written at once; during a bulk update it
            ' waits for the flush in ITranslationStore_BulkUpdate.
            If mBulkUpdateTS = False Then
                If mStorageMode = enumStorageMode.ADONET Then
                    mAdapterLanguages.Update(lg)
                Else
                    InternalWriteXmlIfNotBulkUpdate()
                End If
            End If
        End If

        Return lg
    End Function

    ''' <summary>
    ''' Adds or updates the text for one string ID and language, and reports the outcome through the
    ''' ByRef Status, OldText and OldTranslationStatus parameters. If the language or the string ID
    ''' is missing, it returns Nothing, and Status and OldText keep whatever the caller passed in.
    ''' </summary>
    Private Function AddTranslation(ByVal ID As Integer, ByVal IetfTag As String, ByVal Text As String, _
                                    ByVal TranslationStatus As ITranslation.enumTranslationStatus, ByRef OldText As String, _
                                    ByRef Status As ITranslationStore.AddTranslationStatus, _
                                    ByRef OldTranslationStatus As ITranslation.enumTranslationStatus) As ITranslation Implements ITranslationStore.AddTranslation
        Dim Translation As MdbTranslationStore.GeneralTextsRow = Nothing
        Dim StringID As MdbTranslationStore.GeneralIdsRow = Nothing
        Dim Language As ILanguage = Nothing

        ' Stays tsUnknown unless a text already existed for this pair.
        OldTranslationStatus = ITranslation.enumTranslationStatus.tsUnknown

        Language = GetLanguage(IetfTag)
        If Language Is Nothing Then
            Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", IetfTag)
        Else
            Translation = mGeneralTextsTable.FindByStringIDLanguageID(ID, Language.LCID)

            If Translation IsNot Nothing Then
                Dim T As ITranslation = Translation

                OldText = T.Text
                OldTranslationStatus = T.Status
                ' With identical text nothing changes, even if TranslationStatus differs from the
                ' stored status.
                If OldText = Text Then
                    Log("Identical text")
                    Status = ITranslationStore.AddTranslationStatus.IdenticalText
                Else
                    Log("Text modified. Old: {0}, New: {1}", OldText, Text)
                    ' Changing these columns raises RowChanged with Action Change, and
                    ' mGeneralTextsTable_RowChanged writes the row unless a bulk update is active.
                    Translation.LanguageText = Text
                    Translation.Status = CByte(TranslationStatus)
                    Status = ITranslationStore.AddTranslationStatus.ModifiedText
                End If
            Else
                StringID = GeneralIds.FindByStringID(ID)
                If StringID Is Nothing Then
                    Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
                ElseIf StringID Is Nothing = False AndAlso Language IsNot Nothing Then
                    Log("Adding new translation")
                    Status = ITranslationStore.AddTranslationStatus.NewTranslation
                    OldText = String.Empty
                    ' A new text needs its parent GeneralIds row and language row, and both are
                    ' passed as the typed rows. The language is cast from ILanguage, which works
                    ' because GetLanguage returns LanguagesRow objects.
                    Translation = GeneralTexts.AddGeneralTextsRow(StringID, CType(Language, MdbTranslationStore.LanguagesRow), Text, CByte(TranslationStatus))
                    If mBulkUpdateTS = False Then
                        If mStorageMode = enumStorageMode.ADONET Then
                            mAdapterGeneralTexts.Update(Translation)
                        Else
                            InternalWriteXmlIfNotBulkUpdate()
                        End If
                    End If
                End If
            End If
        End If

        ' Runs on every path through the method, including those that changed nothing.
        SaveHashAttribute()

        Return Translation
    End Function

    ''' <summary>
    ''' Ignored when the translation is not a GeneralTextsRow. The status change is written by the
    ''' RowChanged handler, not here.
    ''' </summary>
    Private Sub SetTranslationStatus(ByVal Translation As ITranslation, ByVal Status As ITranslation.enumTranslationStatus) Implements ITranslationStore.SetTranslationStatus
        Dim R As MdbTranslationStore.GeneralTextsRow = TryCast(Translation, MdbTranslationStore.GeneralTextsRow)
        If R IsNot Nothing Then
            R.Status = CByte(Status)
            SaveHashAttribute()
        End If
    End Sub

    ''' <summary>
    ''' Returns the typed Languages table itself, so enumerating it gives its rows.
    ''' </summary>
    Private ReadOnly Property AllLanguages() As System.Collections.IEnumerable Implements ITranslationStore.AllLanguages
        Get
            Return Languages
        End Get
    End Property
#End Region

#Region "Bulk Update"
    ''' <summary>
    ''' Acts only when the value actually changes. Moving to False writes Properties,
    ''' GeneralAttributes and IgnoredModules in ADONET mode, each through a new adapter on a freshly
    ''' opened connection.
    ''' </summary>
    Private Property IProjectInfo_BulkUpdate() As Boolean Implements IProjectInfo.BulkUpdate
        Get
            Return mBulkUpdatePI
        End Get
        Set(ByVal value As Boolean)
            If Not (value = mBulkUpdatePI) Then
                mBulkUpdatePI = value
                If mBulkUpdatePI = False Then
                    mBulkUpdatePI_ClearedFirstTime = True
                    If mStorageMode = enumStorageMode.ADONET Then
                        Dim UpdRows As Integer
                        Dim mConnection As New System.Data.OleDb.OleDbConnection(mConnectionString)
                        mConnection.Open()
                        Try
                        With New MultiLang.MdbTranslationStoreTableAdapters.PropertiesTableAdapter
                            .Connection = mConnection
                            ' With this setting, Properties rows that fail to update are marked
                            ' with errors and the rest still update; the other two tables stop at
                            ' their first failure.
                            .ContinueUpdateOnError = True
                            UpdRows = .Update(Properties)
                            Log("Update Properties table. {0} records updated.", UpdRows)
                            .Connection = Nothing
                            .Dispose()
                        End With
                        With New MultiLang.MdbTranslationStoreTableAdapters.GeneralAttributesTableAdapter
                            .Connection = mConnection
                            UpdRows = .Update(GeneralAttributes)
                            Log("Update GeneralAttributes table. {0} records updated.", UpdRows)
                            .Connection = Nothing
                            .Dispose()
                        End With
                        With New MultiLang.MdbTranslationStoreTableAdapters.IgnoredModulesTableAdapter
                            .Connection = mConnection
                            UpdRows = .Update(IgnoredModules)
                            Log("Update IgnoredModules table. {0} records updated.", UpdRows)
                            .Connection = Nothing
                            .Dispose()
                        End With
                        Finally
                        mConnection.Close()
                        mConnection.Dispose()
                        End Try
                    Else
                        InternalWriteXmlIfNotBulkUpdate()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Acts only when the value actually changes. Moving to False sends all pending changes of the
    ''' three translation tables.
    ''' </summary>
    Private Property ITranslationStore_BulkUpdate() As Boolean Implements ITranslationStore.BulkUpdate
        Get
            Return mBulkUpdateTS
        End Get
        Set(ByVal value As Boolean)
            If Not (value = mBulkUpdateTS) Then
                mBulkUpdateTS = value
                If mBulkUpdateTS = False Then
                    mBulkUpdateTS_ClearedFirstTime = True
                    If mStorageMode = enumStorageMode.ADONET Then
                        Dim Rows As Integer
                        ' GeneralIds and Languages go before GeneralTexts, so that inserted texts
                        ' find the string IDs and languages they refer to already in the database.
                        Rows = Me.mAdapterGeneralIDs.Update(Me)
                        Log("Update GeneralIDs table. {0} records updated.", Rows)
                        Rows = mAdapterLanguages.Update(Me)
                        Log("Update Languages table. {0} records updated.", Rows)
                        Rows = mAdapterGeneralTexts.Update(Me)
                        Log("Update GeneralTexts table. {0} records updated.", Rows)
                    Else
                        InternalWriteXmlIfNotBulkUpdate()
                    End If
                End If
            End If
        End Set
    End Property
#End Region

#Region "String IDs"
    Private ReadOnly Property IsReadOnly() As Boolean
        Get
            Return mPdbReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Creates a string ID with no resource name and returns its new ID. In ADONET mode the row is
    ''' written at once, even during a bulk update, because the ID has to come back from the
    ''' database.
    ''' </summary>
    Private Function NewStringID(ByVal Comment As String) As Integer Implements ITranslationStore.NewStringID
        Dim mNewId As Integer = -1
        Dim GeneralIDsRow As MdbTranslationStore.GeneralIdsRow
        ' Setting the resource name to null and overwriting StringID both raise Change events;
        ' this flag stops mGeneralIdsTable_RowChanged from sending the half-built row.
        mAddingRowInternal = True
        GeneralIDsRow = GeneralIds.AddGeneralIdsRow(Comment, "")
        GeneralIDsRow.SetResourceNameNull()
        If mStorageMode = enumStorageMode.ADONET Then
            mAdapterGeneralIDs.Update(GeneralIDsRow)
            ' @@IDENTITY gives the last autonumber created on the connection that runs the query,
            ' so the result is correct only when the adapter's insert ran on mPdbAdoNetConnection.
            Dim Scmd As New OleDb.OleDbCommand("SELECT @@IDENTITY", mPdbAdoNetConnection)
            mNewId = CInt(Scmd.ExecuteScalar)
            Scmd.Connection = Nothing
            Scmd.Dispose()
            ' The local row received a temporary key from the DataTable; it is replaced by the
            ' database value, and AcceptChanges marks the row unchanged so it is not inserted
            ' again later.
            GeneralIDsRow.StringID = mNewId
            GeneralIDsRow.AcceptChanges()
        Else
            ' In XML mode the key comes from the column's AutoIncrement seed, which the other
            ' NewStringID overload keeps above the highest ID in use.
            mNewId = GeneralIDsRow.StringID
            InternalWriteXmlIfNotBulkUpdate()
        End If
        mAddingRowInternal = False
        Log("NewStringID {0}", mNewId)

        Return mNewId
    End Function

    ''' <summary>
    ''' Create a new string ID
     ''' </summary>
    Private Sub NewStringID(ByVal StringID As Integer, ByVal Comment As String, ByVal ResourceName As String) Implements ITranslationStore.NewStringID
        Dim Row As MdbTranslationStore.GeneralIdsRow = GeneralIds.FindByStringID(StringID)

        If Row Is Nothing Then
            If mStorageMode = enumStorageMode.ADONET Then
                ' Pending GeneralIds changes are sent first; the row with an explicit StringID is
                ' then inserted by plain SQL, since the adapter's insert would let the database
                ' pick the ID.
                mAdapterGeneralIDs.Update(GeneralIds)
                Dim SqlString As String = "INSERT INTO GeneralIds (StringID) VALUES (" & CInt(StringID) & ")"
                Dim Cmd As New OleDb.OleDbCommand(SqlString, mPdbAdoNetConnection)
                Cmd.ExecuteNonQuery()
                Cmd.Connection = Nothing
                Cmd.Dispose()
                ' The matching local row is built and marked unchanged while the handler is muted.
                ' The comment and resource name set after the flag is cleared raise Change events,
                ' and the handler then writes those two columns to the row already inserted.
                mAddingRowInternal = True
                Row = mGeneralIdsTable.AddGeneralIdsRow("", "")
                Row.StringID = StringID
                Row.AcceptChanges()
                mAddingRowInternal = False
                If String.IsNullOrEmpty(Comment) = True Then
                    Row.SetCommentNull()
                Else
                    Row.Comment = Comment
                End If
                If String.IsNullOrEmpty(ResourceName) Then
                    Row.SetResourceNameNull()
                Else
                    Row.ResourceName = ResourceName
                End If
            Else
                Row = mGeneralIdsTable.AddGeneralIdsRow("", "")
                Row.StringID = StringID
                If String.IsNullOrEmpty(Comment) = True Then
                    Row.SetCommentNull()
                Else
                    Row.Comment = Comment
                End If
                If String.IsNullOrEmpty(ResourceName) Then
                    Row.SetResourceNameNull()
                Else
                    Row.ResourceName = ResourceName
                End If
                InternalWriteXmlIfNotBulkUpdate()
                ' Moves the auto-increment seed past the highest ID, so later IDs from
                ' NewStringID(Comment) cannot collide: importing ID 40 into IDs 1 to 5 makes the
                ' next generated ID 41.
                GeneralIds.StringIDColumn.AutoIncrementSeed = CLng(GeneralIds.Compute("Max(StringID)", String.Empty) + 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passing Nothing stores both Comment and ResourceName as null.
    ''' </summary>
    Private Sub NewStringID(ByVal StringID As Integer) Implements ITranslationStore.NewStringID
        NewStringID(StringID, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Find highest StringID in database
     ''' </summary>
    Public ReadOnly Property MaxStringID() As Integer Implements ITranslationStore.MaxStringID
        Get
            MaxStringID = 0
            If GeneralIds.Count > 0 Then
                Try
                    MaxStringID = CInt(GeneralIds.Compute("Max(StringID)", String.Empty))
                Catch ex As Exception
                    MaxStringID = 0
                End Try
            End If
        End Get
    End Property
#End Region

#Region "IProjectInfo testability"
    ''' <summary>
    ''' Select() with no filter returns an array of the current, non-deleted rows. It is handed out
    ''' as a fixed-size collection, so Add or Remove on it throws.
    ''' </summary>
    Private ReadOnly Property ProjectLanguages() As System.Collections.Generic.ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
        Get
            Return Languages.Select()
        End Get
    End Property

    Private ReadOnly Property ProjectStringIDs() As System.Collections.Generic.ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
        Get
            Return GeneralIds.Select()
        End Get
    End Property

    Private ReadOnly Property ProjectTranslations() As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
        Get
            Return GeneralTexts.Select()
        End Get
    End Property
#End Region

#Region "Test changes / experimental"
    ''' <summary>
    ''' Declared WithEvents so that text edits are written by mGeneralTextsTable_RowChanged.
    ''' </summary>
    Private WithEvents mGeneralTextsTable As MdbTranslationStore.GeneralTextsDataTable

    ''' <summary>
    ''' In ADONET mode the language's texts are deleted in the database by SQL first. Locally,
    ''' Rows.Remove drops them without pending deletions, so no later adapter update sends those
    ''' deletes again. Returns True whether or not the language existed.
    ''' </summary>
    Private Function RemoveLanguage(ByVal Language As ILanguage) As Boolean Implements ITranslationStore.RemoveLanguage
        Dim Cmd As OleDb.OleDbCommand
        Dim SqlString As String

        If mStorageMode = enumStorageMode.ADONET Then
            SqlString = "DELETE FROM GeneralTexts WHERE LanguageID = " & Language.LCID
            Cmd = New OleDb.OleDbCommand(SqlString, mPdbAdoNetConnection)
            Cmd.ExecuteNonQuery()
        End If

        For Each t As GeneralTextsRow In Me.mGeneralTextsTable.Select("LanguageID = " & Language.LCID)
            mGeneralTextsTable.Rows.Remove(t)
        Next

        Dim mRow As LanguagesRow = Me.mLanguagesTable.FindByLanguageID(Language.LCID)
        If Not mRow Is Nothing Then
            ' The language row itself is marked deleted, and the adapter update then issues the
            ' database delete, unless a bulk update defers it.
            mRow.Delete()
            If mBulkUpdateTS = False Then
                If mStorageMode = enumStorageMode.ADONET Then
                    mAdapterLanguages.Update(mRow)
                Else
                    InternalWriteXmlIfNotBulkUpdate()
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes a string ID with its texts, and detaches any properties pointing at it (StringID set
    ''' to null, Selected set to False). Nothing is ignored, and True is returned in every case.
    ''' </summary>
    Private Function RemoveStringID(ByVal StringId As IStringID) As Boolean Implements ITranslationStore.RemoveStringID
        If Not StringId Is Nothing Then
            Dim Cmd As OleDb.OleDbCommand
            Dim SqlString As String
            If mStorageMode = enumStorageMode.ADONET Then
                SqlString = "DELETE FROM GeneralTexts WHERE StringID = " & StringId.ID
                Cmd = New OleDb.OleDbCommand(SqlString, mPdbAdoNetConnection)
                Cmd.ExecuteNonQuery()
                ' Mirrors the local change below, so the database and the DataSet agree without a
                ' later flush of Properties.
                SqlString = "UPDATE Properties SET StringID = NULL, Selected=False WHERE (NOT StringID IS NULL) AND (StringID = " & StringId.ID & ")"
                Cmd = New OleDb.OleDbCommand(SqlString, mPdbAdoNetConnection)
                Cmd.ExecuteNonQuery()
            End If

            For Each PropRow As PropertiesRow In Properties.Select("(NOT StringID IS NULL) AND (StringID = " & StringId.ID.ToString() & ")")
                PropRow.SetStringIDNull()
                PropRow.Selected = False
                ' AcceptChanges keeps the already-applied property change from being sent again
                ' when the project-info bulk update ends.
                PropRow.AcceptChanges()
            Next

            For Each t As GeneralTextsRow In Me.mGeneralTextsTable.Select("StringID = " & StringId.ID)
                mGeneralTextsTable.Rows.Remove(t)
            Next

            Dim mRow As MdbTranslationStore.GeneralIdsRow = mGeneralIdsTable.FindByStringID(StringId.ID)
            If Not mRow Is Nothing Then
                mRow.Delete()
                If mBulkUpdateTS = False Then
                    If mStorageMode = enumStorageMode.ADONET Then
                        mAdapterGeneralIDs.Update(mRow)
                    Else
                        InternalWriteXmlIfNotBulkUpdate()
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when the ID does not exist.
    ''' </summary>
    Private Function GetStringID(ByVal Id As Integer) As IStringID Implements ITranslationStore.GetStringID
        Return GeneralIds.FindByStringID(Id)
    End Function

    ''' <summary>
    ''' An unknown ID is ignored. An empty comment is stored as null. The edit is written by
    ''' mGeneralIdsTable_RowChanged unless a bulk update is active.
    ''' </summary>
    Private Sub SetComment(ByVal Id As Integer, ByVal Comment As String) Implements ITranslationStore.SetComment
        Dim mRow As MdbTranslationStore.GeneralIdsRow = Me.GeneralIds.FindByStringID(Id)
        If Not mRow Is Nothing Then
            If String.IsNullOrEmpty(Comment) = True Then
                mRow.SetCommentNull()
            Else
                mRow.Comment = Comment
            End If
        End If
    End Sub


    ''' <summary>
    ''' CType throws InvalidCastException for an IStringID that is not a GeneralIdsRow of this
    ''' store; Nothing passes the cast and is ignored.
    ''' </summary>
    Private Sub SetComment(ByVal StringID As IStringID, ByVal Comment As String) Implements ITranslationStore.SetComment
        Dim mRow As MdbTranslationStore.GeneralIdsRow = CType(StringID, Global.MultiLang.MdbTranslationStore.GeneralIdsRow)
        If Not mRow Is Nothing Then
            If String.IsNullOrEmpty(Comment) = True Then
                mRow.SetCommentNull()
            Else
                mRow.Comment = Comment
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as SetComment: an unknown ID is ignored, empty becomes null, and the RowChanged
    ''' handler writes the change.
    ''' </summary>
    Private Sub SetResourceName(ByVal Id As Integer, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        Dim mRow As MdbTranslationStore.GeneralIdsRow = Me.GeneralIds.FindByStringID(Id)
        If Not mRow Is Nothing Then
            If String.IsNullOrEmpty(ResourceName) = True Then
                mRow.SetResourceNameNull()
            Else
                mRow.ResourceName = ResourceName
            End If
        End If
    End Sub

    Private Sub SetResourceName(ByVal StringID As IStringID, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        Dim mRow As MdbTranslationStore.GeneralIdsRow = CType(StringID, Global.MultiLang.MdbTranslationStore.GeneralIdsRow)
        If Not mRow Is Nothing Then
            If String.IsNullOrEmpty(ResourceName) = True Then
                mRow.SetResourceNameNull()
            Else
                mRow.ResourceName = ResourceName
            End If
        End If
    End Sub

#End Region


#Region "Transfer of meta data"

    ''' <summary>
    ''' CType throws for anything but a GeneralTextsRow. Delete marks the row, and the adapter
    ''' update sends the delete unless a bulk update is active.
    ''' </summary>
    Private Function RemoveTranslation(ByVal Translation As ITranslation) As Boolean Implements ITranslationStore.RemoveTranslation
        Dim mRow As MdbTranslationStore.GeneralTextsRow = CType(Translation, Global.MultiLang.MdbTranslationStore.GeneralTextsRow)

        mRow.Delete()
        If mBulkUpdateTS = False Then
            If mStorageMode = enumStorageMode.ADONET Then
                mAdapterGeneralTexts.Update(mRow)
            Else
                InternalWriteXmlIfNotBulkUpdate()
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Moves every text from Source to Destination. Destination must have no text for the same
    ''' string IDs, because (StringID, LanguageID) identifies a text. Returns True in every case.
    ''' </summary>
    Private Function Transfer(ByVal Destination As ILanguage, ByVal Source As ILanguage) As Boolean Implements ITranslationStore.Transfer
        Dim Cmd As OleDb.OleDbCommand
        Dim SqlString As String
        Dim PrevBulk As Boolean
        Dim mLangDsgT As MdbTranslationStore.LanguagesRow

        If mStorageMode = enumStorageMode.ADONET Then
            ' In ADONET mode the move is done in the database by SQL, and pending Languages
            ' changes are also sent.
            SqlString = "UPDATE GeneralTexts SET LanguageID = " & Destination.LCID & " WHERE LanguageID = " & Source.LCID
            Cmd = New OleDb.OleDbCommand(SqlString, mPdbAdoNetConnection)
            Cmd.ExecuteNonQuery()
            Cmd.Dispose()
            mAdapterLanguages.Update(Me)
        End If

        ' Turning on the bulk flag for the loop keeps mGeneralTextsTable_RowChanged from writing
        ' each moved row again; the Finally block restores the caller's setting even if the loop
        ' throws.
        PrevBulk = mBulkUpdateTS
        mBulkUpdateTS = True

        Try
            mLangDsgT = mLanguagesTable.FindByLanguageID(Destination.LCID)

            For Each t As GeneralTextsRow In mGeneralTextsTable.Select("LanguageID = " & Source.LCID)
                t.LanguagesRow = mLangDsgT
                ' AcceptChanges leaves the moved rows unchanged, so a later adapter flush does not
                ' repeat the SQL update.
                t.AcceptChanges()
            Next
        Finally
            mBulkUpdateTS = PrevBulk
        End Try
        If mStorageMode = enumStorageMode.XML Then
            ' Calls InternalWriteXml rather than the bulk-aware variant, so in XML mode the result
            ' is written even during a bulk update.
            InternalWriteXml()
        End If
        Return True
    End Function

    ''' <summary>
    ''' An unknown tag is ignored. The new value is written by mLanguagesTable_RowChanged.
    ''' </summary>
    Private Sub SetColumnNumber(ByVal IetfTag As String, ByVal ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
        Dim mLang As MdbTranslationStore.LanguagesRow = TryCast(GetLanguage(IetfTag), MdbTranslationStore.LanguagesRow)

        If Not mLang Is Nothing Then
            mLang.ColumnNumber = ColumnNumber
        End If
    End Sub
#End Region

#Region "Changed datatables"
    ''' <summary>
    ''' Whenever the GeneralTexts table changes
     ''' </summary>
    Private Sub mGeneralTextsTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles mGeneralTextsTable.RowChanged
        ' Only edits of existing rows (Action Change) are written here; callers write added rows
        ' themselves, and deleted rows through explicit adapter updates.
        If mBulkUpdateTS = False Then
            If e.Action = DataRowAction.Change Then
                If mStorageMode = enumStorageMode.ADONET Then
                    mAdapterGeneralTexts.Update(e.Row)
                Else
                    InternalWriteXmlIfNotBulkUpdate()
                End If
            End If
        End If
    End Sub

    Private Sub mGeneralIdsTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles mGeneralIdsTable.RowChanged
        ' Returns early while NewStringID is building a row, so that row's temporary values never
        ' reach the store.
        If mAddingRowInternal = False Then
            Select Case e.Action
                Case DataRowAction.Change
                    If mBulkUpdateTS = False Then
                        If mStorageMode = enumStorageMode.ADONET Then
                            mAdapterGeneralIDs.Update(e.Row)
                        Else
                            InternalWriteXmlIfNotBulkUpdate()
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Persists edits to language rows, such as SetColumnNumber, as a single row update, or by
    ''' rewriting XML when not in ADONET mode.
    ''' </summary>
    Private Sub mLanguagesTable_RowChanged(sender As Object, e As System.Data.DataRowChangeEventArgs) Handles mLanguagesTable.RowChanged
        If mBulkUpdateTS = False Then
            If e.Action = DataRowAction.Change Then
                If mStorageMode = enumStorageMode.ADONET Then
                    mAdapterLanguages.Update(e.Row)
                Else
                    InternalWriteXmlIfNotBulkUpdate()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Find string ID"
    ''' <summary>
    ''' A negative result sorts x first: for IDs 3 and 7 it returns -4, so ID 3 comes before ID 7.
    ''' </summary>
    Private Shared Function CompareTranslationByStringID(ByVal x As ITranslation, ByVal y As ITranslation) As Integer
        Return x.ID - y.ID
    End Function

#End Region
End Class
