' Keeps a project's translations in a set of typed tables (languages, string IDs, texts,
' attributes) that are loaded from and saved to one XML file, and exposes them through
' ITranslationStore. InitForProject must run first: it loads or creates the file, repairs
' constraint violations, seeds the StringID auto-increment, binds the WithEvents table fields and
' upgrades old data. Mutating methods change the in-memory rows and then rewrite the whole XML
' file, unless bulk update is on; in that case one write happens when BulkUpdate is switched back
' to False. RowChanged handlers cover edits made directly on rows. When IsLicensed is false, a
' SHA1 hash of two status counts is stored as an attribute, and CheckHashAttribute compares it
' against the current data.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports MultiLang.modEscape

Partial Public Class PdbXml_TranslationStore
    Implements ITranslationStore
    ''' <summary>
    ''' Full path of the XML store, taken from AdditionalInfo in InitForProject; every
    ''' InternalWriteXml and the format conversion use this path.
    ''' </summary>
    Private mXmlFileName As String
    ''' <summary>
    ''' Set in InitForProject from the file's ReadOnly attribute after checkout; in this class it is
    ''' only reported through IsReadOnly.
    ''' </summary>
    Private mPdbReadOnly As Boolean = False
    'Store adapters and tables
    Private mAdapterGeneralIDs As MdbTranslationStoreTableAdapters.GeneralIdsTableAdapter
    ''' <summary>
    ''' In this class these adapters are only touched by Dispose, which detaches their connections
    ''' before disposing them.
    ''' </summary>
    Private mAdapterLanguages As MdbTranslationStoreTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter
    ''' <summary>
    ''' These alias the GeneralIds, GeneralTexts and Languages tables once InitForProject assigns
    ''' them, so the RowChanged handlers below only start firing after loading and repair are done.
    ''' Most query methods read through these fields and need InitForProject to have run.
    ''' </summary>
    Private WithEvents mGeneralIdsTable As GeneralIdsDataTable
    Private WithEvents mGeneralTextsTable As GeneralTextsDataTable
    Private WithEvents mLanguagesTable As LanguagesDataTable
    'If the store is in bulk update mode then only update the DB when BulkUpdate is set to False
    Private mBulkUpdateTS As Boolean = False
    'When adding rows internally the rowchange event should not update the XML file
    Private mAddingRowInternal As Boolean = False
#Region "Explicitly implemented ITranslationStore functions"
    ''' <summary>
    ''' Each adapter gets its Connection cleared before Dispose, and every field is set to Nothing,
    ''' so a second call skips everything already released before reaching the base Dispose.
    ''' </summary>
    Private Sub ITranslationStore_Dispose() Implements ITranslationStore.Dispose
        If mAdapterGeneralIDs IsNot Nothing Then
            mAdapterGeneralIDs.Connection = Nothing
            mAdapterGeneralIDs.Dispose()
            mAdapterGeneralIDs = Nothing
        End If

        If mAdapterLanguages IsNot Nothing Then
            mAdapterLanguages.Connection = Nothing
            mAdapterLanguages.Dispose()
            mAdapterLanguages = Nothing
        End If

        If mAdapterGeneralTexts IsNot Nothing Then
            mAdapterGeneralTexts.Connection = Nothing
            mAdapterGeneralTexts.Dispose()
            mAdapterGeneralTexts = Nothing
        End If

        If mGeneralIdsTable IsNot Nothing Then
            mGeneralIdsTable.Dispose()
            mGeneralIdsTable = Nothing
        End If

        If mGeneralTextsTable IsNot Nothing Then
            mGeneralTextsTable.Dispose()
            mGeneralTextsTable = Nothing
        End If

        If mLanguagesTable IsNot Nothing Then
            mLanguagesTable.Dispose()
            mLanguagesTable = Nothing
        End If

        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when the store is ready; any exception is shown in an error dialog and gives
    ''' False. Bulk mode is switched on at the start and this method never switches it off, so no
    ''' per-change writes happen until a caller sets BulkUpdate to False.
    ''' </summary>
    Private Function ITranslationStore_InitForProject(ByVal Project As EnvDTE.Project, ByVal VisStudioDTE As EnvDTE.DTE, ByVal CreateNewStore As Boolean, ByVal AdditionalInfo As String) As Boolean Implements ITranslationStore.InitForProject
        Try
            Dim SolutionItemsProject As EnvDTE.Project

            ITranslationStore_InitForProject = False
            mBulkUpdateTS = True

            mXmlFileName = AdditionalInfo
            ' A missing file forces the create path even when the caller asked to open an existing
            ' store.
            If Not CreateNewStore AndAlso Not File.Exists(mXmlFileName) Then
                CreateNewStore = True
            End If

            'checkout file if it exists
            If File.Exists(mXmlFileName) Then
                ' The read-only flag is sampled after CheckOutFile, so it reflects the file's
                ' state once the checkout has been attempted.
                CheckOutFile(mXmlFileName)
                mPdbReadOnly = ((File.GetAttributes(mXmlFileName) And System.IO.FileAttributes.ReadOnly) <> 0)
            End If

            Try
                If CreateNewStore Then
                    'Create XML store if it does not exist
                    Directory.CreateDirectory(Path.GetDirectoryName(mXmlFileName))

                    ' On the create path an existing file is still read, so its rows are kept
                    ' rather than overwritten by an empty structure.
                    If File.Exists(mXmlFileName) Then
                        'Removes any content we don't want in the XML file
                        ReadXml(mXmlFileName)
                    Else
                        'The file does not exist, so create the basic structure with schema
                        InternalWriteXml()
                    End If

                    ' Registering the file in the solution only happens on the create path and
                    ' only when oDte is set.
                    If Not (oDte Is Nothing) Then
                        'Add the new file to the solution items
                        SolutionItemsProject = Nothing
                        For Each prj As EnvDTE.Project In oDte.Solution.Projects
                            ' The first project whose upper-cased Kind equals this GUID and whose
                            ' UniqueName starts with "Solution Items" (case-insensitive) is taken
                            ' as the target; if none matches, a new one is made by
                            ' CreateSolutionItemsFolder.
                            If prj.Kind.ToUpper = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" AndAlso _
                                prj.UniqueName.StartsWith("Solution Items", StringComparison.InvariantCultureIgnoreCase) Then
                                SolutionItemsProject = prj
                                Exit For
                            End If
                        Next

                        'If the solution items virtual project does not exist, create it
                        If SolutionItemsProject Is Nothing Then
                            SolutionItemsProject = CreateSolutionItemsFolder()
                        End If

                        Log("Adding file to solution items: " & mXmlFileName)
                        SolutionItemsProject.ProjectItems.AddFromFile(mXmlFileName)
                    End If
                Else
                    ReadXml(mXmlFileName)
                End If
            Catch xCpt As ConstraintException
                ' Only a ConstraintException raised while reading is handled here; FixConstraints
                ' removes duplicates, restores missing parent rows and re-enables constraints, and
                ' the method then carries on. Other exceptions go to the outer handler.
                FixConstraints()
            End Try

            'Turn on autoincrement values - after all rows have been loaded
            GeneralIds.StringIDColumn.AutoIncrementStep = 1
            ' The seed is set after loading so loaded IDs are never renumbered. With no rows the
            ' first new ID is 1; with loaded IDs 1, 4 and 9 the seed becomes 10, and the next
            ' AddGeneralIdsRow gets 10.
            If GeneralIds.Rows.Count = 0 Then
                GeneralIds.StringIDColumn.AutoIncrementSeed = 1
            Else
                GeneralIds.StringIDColumn.AutoIncrementSeed = GeneralIds.Compute("Max(StringID)", String.Empty) + 1
            End If

            'Generate hash value for project and store in database
            ITranslationStore_InitForProject = True
            ' Only a new store gets a fresh hash here; an existing store keeps its stored hash so
            ' CheckHashAttribute can detect edits made outside the program.
            If CreateNewStore Then
                SaveHashAttribute()
            End If

            ' Binding happens after all loading and repair, so those earlier row changes do not
            ' trigger the write-on-change handlers.
            mGeneralIdsTable = GeneralIds
            mGeneralTextsTable = GeneralTexts
            mLanguagesTable = Languages

            ' A new store is written in the current format and gets version 1 directly; an
            ' existing store may need converting first.
            If CreateNewStore Then
                'This is a new store, so there is no need to convert it
                SetIntegerAttribute("XmlDatabaseVersion", 1)
            Else
                'Check if XML database is older than most recent version number. If it is then the XML data is converted.
                CheckXmlDatabaseVersion()
            End If
        Catch xCpt As Exception
            ' The dialog is disposed after being shown, and False is returned so the caller knows
            ' the store is unusable.
            Using frm As New frmError()
                frm.ShowError(xCpt, "Error initialising translation store")
            End Using
            ITranslationStore_InitForProject = False
        End Try
    End Function

    ''' <summary>
    ''' Copies everything into another store in dependency order: languages, then string IDs, then
    ''' translations, because this class's AddTranslation refuses a text whose language or StringID
    ''' is missing. Bulk mode on the destination lets it defer writing until the final BulkUpdate =
    ''' False. The ByRef results of each AddTranslation call are discarded.
    ''' </summary>
    Private Sub ITranslationStore_StoreContents(ByVal DestinationStore As ITranslationStore) Implements ITranslationStore.StoreContents
        DestinationStore.BulkUpdate = True

        'Create all languages and string IDs
        For Each lang As ILanguage In ProjectLanguages
            ' The source's ColumnNumber is passed through, so column order carries over to the
            ' destination.
            DestinationStore.AddLanguage(lang.IetfTag, lang.LCID, lang.Name, lang.ColumnNumber)
        Next

        For Each strID As IStringID In ProjectStringIDs
            DestinationStore.NewStringID(strID.ID, strID.Comment, strID.ResourceName)
        Next

        'Create all translations
        For Each tran As ITranslation In ProjectTranslations
            Dim OldText As String = Nothing
            Dim Status As ITranslationStore.AddTranslationStatus
            Dim OldStatus As ITranslation.enumTranslationStatus

            DestinationStore.AddTranslation(tran.ID, tran.IetfTag, tran.Text, tran.Status, OldText, Status, OldStatus)
        Next

        DestinationStore.BulkUpdate = False
    End Sub

    Private Function GetLanguage(ByVal IetfTag As String) As ILanguage Implements ITranslationStore.GetLanguage
        Dim Rows() As LanguagesRow

        ' Single quotes are doubled for the filter expression; for example, the tag x'y becomes
        ' the filter IetfLanguageTag = 'x''y'.
        Rows = mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", Replace(IetfTag, "'", "''")))
        Select Case Rows.Length
            Case 0
                Return Nothing
            Case 1
                Return Rows(0)
            ' Duplicate tags are tolerated: a log line is written and the first row returned by
            ' Select is used.
            Case Else
                Log("Multiple languages with same Ietf tag {0}", IetfTag)
                Return Rows(0)
        End Select
    End Function

    Private Function TranslationsForID(ByVal Id As Integer) As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForID
        ' Select returns a GeneralTextsRow array; it is handed back as a collection of
        ' ITranslation, which works because each row implements ITranslation and arrays of a
        ' derived type convert to the interface collection.
        Return mGeneralTextsTable.Select(String.Format("StringID={0}", Id))
    End Function

    Private Function TranslationsForLCID(ByVal LCID As Integer) As System.Collections.Generic.ICollection(Of ITranslation)
        ' Languages are keyed by LCID, so the LanguageID column of a text row holds the LCID.
        Return mGeneralTextsTable.Select(String.Format("LanguageID={0}", LCID))
    End Function

    Private Function TranslationsForIetfTag(ByVal IetfTag As String) As System.Collections.Generic.ICollection(Of ITranslation)
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        If Lang IsNot Nothing Then
            Return TranslationsForLCID(Lang.LCID)
        Else
            ' An unknown tag yields an empty list instead of Nothing, so callers such as
            ' CountForLang return 0 instead of failing.
            Return New List(Of ITranslation)
        End If
    End Function

    ''' <summary>
    ''' Only stStringIDAscending changes the order; any other Sort value leaves the rows in the
    ''' order Select returned them. An unknown tag gives an empty list.
    ''' </summary>
    Private Function ITranslationStore_TranslationsForLang(ByVal IetfTag As String, Optional ByVal Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone) As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
        Dim Lang As ILanguage = GetLanguage(IetfTag)
        Dim ReturnValue As New List(Of ITranslation)

        If Lang IsNot Nothing Then
            ReturnValue.AddRange(TranslationsForLCID(Lang.LCID))

            If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then
                ReturnValue.Sort(AddressOf CompareTranslationByStringID)
            End If
        End If

        Return ReturnValue
    End Function

    Private Function ITranslationStore_TranslationsMapForID(ByVal Id As Integer) As System.Collections.Generic.Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
        Dim ReturnValue As New Dictionary(Of String, ITranslation)

        'Create a map of all existing translations for the StringID
        For Each tran As ITranslation In TranslationsForID(Id)
            ' Dictionary.Add throws ArgumentException on a repeated key, so two languages sharing
            ' one IetfTag, both with a text for this ID, make this method fail.
            ReturnValue.Add(tran.IetfTag, tran)
        Next

        Return ReturnValue
    End Function

    Private Function ITranslationStore_TranslationsMapForLang(ByVal IetfTag As String) As System.Collections.Generic.Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
        Dim ReturnValue As New Dictionary(Of Integer, ITranslation)

        For Each tran As ITranslation In TranslationsForIetfTag(IetfTag)
            ' Keys are StringIDs; the lookup by StringID and LanguageID used elsewhere implies at
            ' most one text per ID per language.
            ReturnValue.Add(tran.ID, tran)
        Next

        Return ReturnValue
    End Function

    Private Function ITranslationStore_TranslationForIDAndLang(ByVal Id As Integer, ByVal IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        If Lang Is Nothing Then
            Return Nothing
        End If

        ' A primary-key lookup on the StringID and LCID pair; it returns Nothing when no text
        ' exists.
        Return mGeneralTextsTable.FindByStringIDLanguageID(Id, Lang.LCID)
    End Function

    Private Function ITranslationStore_CountForLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForLang
        With TranslationsForIetfTag(IetfTag)
            Return .Count
        End With
    End Function

    Private Function ITranslationStore_CountForNotLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        If Lang Is Nothing Then
            ' An unknown tag excludes nothing, so every translation is counted.
            Return mGeneralTextsTable.Count
        End If

        Return mGeneralTextsTable.Select(String.Format("LanguageID<>{0}", Lang.LCID)).Length
    End Function

    Private Function CountForStatus(ByVal Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
        ' The enum is compared as its integer value against the byte Status column.
        Return mGeneralTextsTable.Select(String.Format("Status = {0}", CInt(Status))).Length
    End Function

    Private Function ITranslationStore_CountForStatusAndNotLang(ByVal Status As ITranslation.enumTranslationStatus, ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForStatusAndNotLang
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        If Lang Is Nothing Then
            ' With an unknown tag this falls back to counting that status across all languages.
            Return CountForStatus(Status)
        End If

        Return mGeneralTextsTable.Select(String.Format("(Status={0}) AND (LanguageID<>{1})", CInt(Status), Lang.LCID)).Length
    End Function

    Private Function ITranslationStore_CountForId(ByVal Id As Integer) As Integer Implements ITranslationStore.CountForId
        With TranslationsForID(Id)
            Return .Count
        End With
    End Function

    ''' <summary>
    ''' Returns the GeneralIdsRow owning the first text in the given language whose text is exactly
    ''' Text, or Nothing when the language or text is not found.
    ''' </summary>
    Private Function FindExistingStringId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
        Dim SearchText As String
        Dim Lang As ILanguage

        SearchText = Replace(Text, "'", "''")
        Lang = GetLanguage(OriginalLangIetfTag)
        If Lang Is Nothing Then
            Log("Language IetfTag={0} not found in function FindExistingId().", OriginalLangIetfTag)
            Return Nothing
        End If

        'Search for an existing ID text
        For Each row As GeneralTextsRow In mGeneralTextsTable.Select(String.Format("LanguageID = {0} AND LanguageText = '{1}'", Lang.LCID, (SearchText)))
            ' DataTable filter comparisons follow the table's CaseSensitive setting, so each hit
            ' is checked again with = before it is accepted.
            If row.LanguageText = Text Then
                Return row.GeneralIdsRow
            End If
        Next

        Return Nothing
    End Function

    Private Function ITranslationStore_FindExistingId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
        Dim StringId As IStringID = FindExistingStringId(Text, OriginalLangIetfTag)

        If StringId Is Nothing Then
            ' -1 is the not-found value, since valid IDs start at the auto-increment seed of 1 or
            ' higher.
            Return -1
        Else
            Return StringId.ID
        End If
    End Function

    ''' <summary>
    ''' Never creates a duplicate: an existing row with the same LCID is returned first, then one
    ''' with the same tag. For example, adding LCID 1033 with tag en-US when en-US already exists
    ''' under another LCID returns that other row unchanged, and the Name and ColumnNumber given are
    ''' ignored.
    ''' </summary>
    Private Function ITranslationStore_AddLanguage(ByVal IetfTag As String, ByVal LCID As Integer, ByVal Name As String, ByVal ColumnNumber As Integer) As ILanguage Implements ITranslationStore.AddLanguage
        'Add the new language to the project's language table
        Dim nrw As LanguagesRow = Languages.FindByLanguageID(LCID)
        If nrw IsNot Nothing Then
            Log("Not adding language with existing LCID={0}", LCID)
        End If

        If nrw Is Nothing Then
            Dim SameIetfTagRows() As LanguagesRow

            SameIetfTagRows = mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", Replace(IetfTag, "'", "''")))
            If SameIetfTagRows.Length > 0 Then
                nrw = SameIetfTagRows(0)
                Log("Not adding language with existing IetfTag={0}", IetfTag)
            End If
        End If

        If nrw Is Nothing Then
            Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
            ' A new language triggers an immediate file write unless bulk mode is on.
            nrw = Languages.AddLanguagesRow(LCID, Name, IetfTag, ColumnNumber)
            'If BulkUpdate is set to true, WriteXml will be done when BulkUpdate is set to False
            If Not mBulkUpdateTS Then
                InternalWriteXmlIfNotBulkUpdate()
            End If
        End If

        Return nrw
    End Function

    ''' <summary>
    ''' Inserts or updates the text for one StringID and language and reports the outcome through
    ''' the ByRef parameters. Identical text gives IdenticalText and leaves the stored status as it
    ''' was, even if TranslationStatus differs. Changed text gives ModifiedText and overwrites text
    ''' and status. A missing text row gives NewTranslation with OldText empty. When the language is
    ''' unknown, Status and OldText keep whatever the caller passed, and Nothing is returned.
    ''' </summary>
    Private Function AddTranslation(ByVal ID As Integer, ByVal IetfTag As String, ByVal Text As String, ByVal TranslationStatus As ITranslation.enumTranslationStatus, _
        ByRef OldText As String, ByRef Status As ITranslationStore.AddTranslationStatus, ByRef OldTranslationStatus As ITranslation.enumTranslationStatus) As ITranslation Implements ITranslationStore.AddTranslation
        Dim ExistingRow As GeneralTextsRow = Nothing
        Dim GeneralIdsRow As GeneralIdsRow = Nothing
        Dim Lang As ILanguage = Nothing

        ' tsUnknown stays as the old status unless an existing row is found.
        OldTranslationStatus = ITranslation.enumTranslationStatus.tsUnknown

        Lang = GetLanguage(IetfTag)
        If Lang Is Nothing Then
            Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", IetfTag)
        Else
            'Update or insert in General text table
            ExistingRow = mGeneralTextsTable.FindByStringIDLanguageID(ID, Lang.LCID)
            If ExistingRow IsNot Nothing Then
                With CType(ExistingRow, ITranslation)
                    OldText = .Text
                    OldTranslationStatus = .Status
                    If OldText = Text Then
                        Log("Identical text")
                        Status = ITranslationStore.AddTranslationStatus.IdenticalText
                    Else
                        Log("Text modified. Old: {0}, New: {1}", OldText, Text)
                        ' These assignments raise RowChanged with Change, so the GeneralTexts
                        ' handler writes the file when bulk mode is off.
                        ExistingRow.LanguageText = Text
                        ExistingRow.Status = CByte(TranslationStatus)
                        Status = ITranslationStore.AddTranslationStatus.ModifiedText
                    End If
                End With
            Else
                GeneralIdsRow = GeneralIds.FindByStringID(ID)
                ' A Nothing return separates this branch from a real insert, because Status is
                ' still set to NewTranslation below.
                If GeneralIdsRow Is Nothing Then
                    Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
                Else
                    If (GeneralIdsRow IsNot Nothing) AndAlso (Lang IsNot Nothing) Then
                        Log("Adding new translation")
                        ' The DirectCast works because GetLanguage returns LanguagesRow instances.
                        ExistingRow = GeneralTexts.AddGeneralTextsRow(GeneralIdsRow, DirectCast(Lang, LanguagesRow), Text, CByte(TranslationStatus))
                        'If BulkUpdate is set to true, WriteXml will be done when BulkUpdate is set to False
                        If Not mBulkUpdateTS Then
                            InternalWriteXmlIfNotBulkUpdate()
                        End If
                    End If
                End If
                Status = ITranslationStore.AddTranslationStatus.NewTranslation
                OldText = String.Empty
            End If
        End If

        'Generate hash value for project and store in database
        SaveHashAttribute()

        Return ExistingRow
    End Function

    Private Sub ITranslationStore_SetTranslationStatus(ByVal Translation As ITranslation, ByVal Status As ITranslation.enumTranslationStatus) Implements ITranslationStore.SetTranslationStatus
        ' Translations that are not GeneralTextsRow instances are silently ignored; for rows, the
        ' status change fires RowChanged, which persists it outside bulk mode.
        Dim Tran As GeneralTextsRow = TryCast(Translation, GeneralTextsRow)

        If Tran IsNot Nothing Then
            Tran.Status = CByte(Status)
            SaveHashAttribute()
        End If
    End Sub

    Private ReadOnly Property ITranslationStore_AllLanguages() As System.Collections.IEnumerable Implements ITranslationStore.AllLanguages
        Get
            ' Returns the live Languages table, so enumerating it yields every LanguagesRow
            ' currently in it.
            Return Languages
        End Get
    End Property

    ''' <summary>
    ''' Get or set whether the project database is in bulk mode update.
    ''' </summary>
    Private Property ITranslationStore_BulkUpdate() As Boolean Implements ITranslationStore.BulkUpdate
        Get
            Return mBulkUpdateTS
        End Get
        Set(ByVal value As Boolean)
            ' Only a change from True to False triggers a write; setting False while already False
            ' does nothing, and switching on never writes.
            If value <> mBulkUpdateTS Then
                mBulkUpdateTS = value
                If Not mBulkUpdateTS Then
                    InternalWriteXmlIfNotBulkUpdate()
                End If
            End If
        End Set
    End Property

    Private ReadOnly Property ITranslationStore_IsReadOnly() As Boolean Implements ITranslationStore.IsReadOnly
        Get
            Return mPdbReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Adds a row whose StringID comes from the auto-increment seed set in InitForProject and
    ''' returns that ID. mAddingRowInternal keeps the GeneralIds handler from writing on the
    ''' follow-up SetResourceNameNull change, so at most one write happens, through
    ''' InternalWriteXmlIfNotBulkUpdate.
    ''' </summary>
    Private Function NewStringID(ByVal Comment As String) As Integer Implements ITranslationStore.NewStringID
        NewStringID = -1

        mAddingRowInternal = True

        Dim row As GeneralIdsRow = GeneralIds.AddGeneralIdsRow(Comment, "")
        row.SetResourceNameNull()
        NewStringID = row.StringID
        'WriteXml will be done when BulkUpdate is set to False
        InternalWriteXmlIfNotBulkUpdate()
        ' The flag is reset only after the write, so the handler sees it set during the whole
        ' insert.
        mAddingRowInternal = False

        Log("NewStringID {0}", NewStringID)

        Return NewStringID
    End Function

    ''' <summary>
    ''' Creates a row with an explicit ID when that ID is free; if it already exists, nothing
    ''' happens and the comment and resource name are not updated. Empty or Nothing strings are
    ''' stored as DB nulls.
    ''' </summary>
    Private Sub NewStringID(ByVal StringID As Integer, ByVal Comment As String, ByVal ResourceName As String) Implements ITranslationStore.NewStringID
        Dim gir As GeneralIdsRow
        gir = GeneralIds.FindByStringID(StringID)
        If gir Is Nothing Then
            ' The row first takes an auto-increment ID and then gets the requested one, which is
            ' why the seed is recomputed below.
            gir = mGeneralIdsTable.AddGeneralIdsRow("", "")
            gir.StringID = StringID
            If String.IsNullOrEmpty(Comment) Then
                gir.SetCommentNull()
            Else
                gir.Comment = Comment
            End If
            If String.IsNullOrEmpty(ResourceName) Then
                gir.SetResourceNameNull()
            Else
                gir.ResourceName = ResourceName
            End If
            'WriteXml will be done when BulkUpdate is set to False
            InternalWriteXmlIfNotBulkUpdate()

            ' Moves the seed past the highest ID; for example, importing ID 50 when the maximum
            ' was 12 sets the seed to 51, so the next NewStringID(Comment) cannot collide.
            GeneralIds.StringIDColumn.AutoIncrementSeed = GeneralIds.Compute("Max(StringID)", String.Empty) + 1
        End If
    End Sub

    Private Sub NewStringID(ByVal StringID As Integer) Implements ITranslationStore.NewStringID
        ' Passing Nothing for both texts stores DB nulls in Comment and ResourceName.
        NewStringID(StringID, Nothing, Nothing)
    End Sub

    Public ReadOnly Property MaxStringID() As Integer Implements ITranslationStore.MaxStringID
        Get
            Dim Val As Integer = 0
            ' An empty table gives 0; Compute over no rows would return DBNull, which CInt cannot
            ' convert.
            If GeneralIds.Count > 0 Then
                Val = CInt(GeneralIds.Compute("Max(StringID)", (String.Empty)))
            End If
            Return Val
        End Get
    End Property

    Private ReadOnly Property ProjectLanguages() As System.Collections.Generic.ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
        Get
            ' Select with no filter returns an array of all rows in the table; the same holds for
            ' the two properties below.
            Return Languages.Select
        End Get
    End Property

    Private ReadOnly Property ProjectStringIDs() As System.Collections.Generic.ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
        Get
            Return GeneralIds.Select
        End Get
    End Property

    Private ReadOnly Property ProjectTranslations() As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
        Get
            Return GeneralTexts.Select
        End Get
    End Property

    ''' <summary>
    ''' Removes the language's texts first so no child rows still reference it when the language row
    ''' is deleted. Texts are removed from the table outright, while the language row is only marked
    ''' deleted. The result is True even when the language was not found.
    ''' </summary>
    Private Function ITranslationStore_RemoveLanguage(ByVal Language As ILanguage) As Boolean Implements ITranslationStore.RemoveLanguage
        Dim row As LanguagesRow

        'Delete all rows with translations of the language
        For Each grow As GeneralTextsRow In mGeneralTextsTable.Select("LanguageID = " & Language.LCID)
            mGeneralTextsTable.Rows.Remove(grow)
        Next

        row = mLanguagesTable.FindByLanguageID(Language.LCID)
        If row IsNot Nothing Then
            row.Delete()
            'WriteXml will be done when BulkUpdate is set to False
            If Not mBulkUpdateTS Then
                InternalWriteXmlIfNotBulkUpdate()
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same order as RemoveLanguage: child texts are removed outright, then the ID row is marked
    ''' deleted. The result is True even for Nothing or an unknown ID.
    ''' </summary>
    Private Function ITranslationStore_RemoveStringID(ByVal StringId As IStringID) As Boolean Implements ITranslationStore.RemoveStringID
        If StringId IsNot Nothing Then
            Dim idrow As GeneralIdsRow

            'delete all text rows related to this StringID
            For Each grow As GeneralTextsRow In mGeneralTextsTable.Select("StringID = " & StringId.ID)
                mGeneralTextsTable.Rows.Remove(grow)
            Next

            'Delete from the general ID table
            idrow = mGeneralIdsTable.FindByStringID(StringId.ID)
            If idrow IsNot Nothing Then
                idrow.Delete()
                InternalWriteXmlIfNotBulkUpdate()
            End If
        End If

        Return True
    End Function

    Private Function ITranslationStore_GetStringID(ByVal Id As Integer) As IStringID Implements ITranslationStore.GetStringID
        ' Returns Nothing when the ID does not exist.
        Return GeneralIds.FindByStringID(Id)
    End Function

    ''' <summary>
    ''' An empty or Nothing comment is stored as DB null; an unknown ID is ignored. The change fires
    ''' RowChanged, which persists it outside bulk mode.
    ''' </summary>
    Private Sub ITranslationStore_SetComment(ByVal Id As Integer, ByVal Comment As String) Implements ITranslationStore.SetComment
        Dim row As GeneralIdsRow = GeneralIds.FindByStringID(Id)

        If row IsNot Nothing Then
            If String.IsNullOrEmpty(Comment) Then
                row.SetCommentNull()
            Else
                row.Comment = Comment
            End If
        End If
    End Sub

    Private Sub ITranslationStore_SetComment(ByVal StringID As IStringID, ByVal Comment As String) Implements ITranslationStore.SetComment
        ' Assigning the interface to the row type is a narrowing conversion, so any IStringID that
        ' is not a GeneralIdsRow raises InvalidCastException here.
        Dim row As GeneralIdsRow = StringID

        If row IsNot Nothing Then
            If String.IsNullOrEmpty(Comment) Then
                row.SetCommentNull()
            Else
                row.Comment = Comment
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same null-for-empty rule as SetComment, applied to the resource name.
    ''' </summary>
    Private Sub ITranslationStore_SetResourceName(ByVal Id As Integer, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        Dim row As GeneralIdsRow = GeneralIds.FindByStringID(Id)

        If row IsNot Nothing Then
            If String.IsNullOrEmpty(ResourceName) Then
                row.SetResourceNameNull()
            Else
                row.ResourceName = ResourceName
            End If
        End If
    End Sub

    Private Sub ITranslationStore_SetResourceName(ByVal StringID As IStringID, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        Dim row As GeneralIdsRow = StringID

        If row IsNot Nothing Then
            If String.IsNullOrEmpty(ResourceName) Then
                row.SetResourceNameNull()
            Else
                row.ResourceName = ResourceName
            End If
        End If
    End Sub

    Private Function ITranslationStore_RemoveTranslation(ByVal Translation As ITranslation) As Boolean Implements ITranslationStore.RemoveTranslation
        Dim row As GeneralTextsRow
        ' CType requires a GeneralTextsRow and throws for any other ITranslation; the row is
        ' marked deleted rather than removed.
        row = CType(Translation, GeneralTextsRow)
        row.Delete()

        'WriteXml will be done when BulkUpdate is set to False
        InternalWriteXmlIfNotBulkUpdate()

        Return True
    End Function

    ''' <summary>
    ''' Moves every text of Source to Destination by re-pointing each row's parent language. Bulk
    ''' mode is forced on during the loop so the per-row change events do not each rewrite the file,
    ''' and it is restored in Finally even if a row fails.
    ''' </summary>
    Private Function ITranslationStore_Transfer(ByVal Destination As ILanguage, ByVal Source As ILanguage) As Boolean Implements ITranslationStore.Transfer
        Dim OrgValue As Boolean = mBulkUpdateTS
        Dim DestinationLangRow As LanguagesRow

        'Enable bulk update while transferring
        mBulkUpdateTS = True

        'set all translations from source language to destination language (only updates the LanguageID key value)
        Try
            DestinationLangRow = mLanguagesTable.FindByLanguageID(Destination.LCID)
            For Each grow As GeneralTextsRow In mGeneralTextsTable.Select("LanguageID = " & Source.LCID)
                grow.LanguagesRow = DestinationLangRow
                ' AcceptChanges after each re-point commits the new key on that row straight away.
                grow.AcceptChanges()
            Next
        Finally
            'restore original value
            mBulkUpdateTS = OrgValue
        End Try

        ' Written unconditionally, even if the caller had bulk mode on.
        InternalWriteXml()

        Return True
    End Function

    Private Sub ITranslationStore_SetColumnNumber(ByVal IetfTag As String, ByVal ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
        ' The tag is looked up first; the column change fires the Languages RowChanged handler,
        ' which persists it outside bulk mode.
        Dim row As LanguagesRow = TryCast(GetLanguage(IetfTag), LanguagesRow)
        If row IsNot Nothing Then
            row.ColumnNumber = ColumnNumber
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Only Change actions write here; adds and deletes are written by the methods that make them.
    ''' </summary>
    Private Sub mGeneralTextsTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles mGeneralTextsTable.RowChanged
        'WriteXml will be done when BulkUpdate is set to False
        If Not mBulkUpdateTS AndAlso e.Action = Data.DataRowAction.Change Then
            InternalWriteXmlIfNotBulkUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Also skipped while mAddingRowInternal is set, so NewStringID(Comment) writes once instead of
    ''' once per column it sets.
    ''' </summary>
    Private Sub mGeneralIdsTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles mGeneralIdsTable.RowChanged
        If Not mAddingRowInternal Then
            Select Case e.Action
                Case Data.DataRowAction.Change
                    If (Not mBulkUpdateTS) Then
                        InternalWriteXmlIfNotBulkUpdate()
                    End If
            End Select
        End If
    End Sub

    Private Sub mLanguagesTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles mLanguagesTable.RowChanged
        'WriteXml will be done when BulkUpdate is set to False
        If Not mBulkUpdateTS AndAlso (e.Action = Data.DataRowAction.Change) Then
            InternalWriteXmlIfNotBulkUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Subtracting the IDs gives a negative, zero or positive result, which sorts in ascending
    ''' StringID order.
    ''' </summary>
    Private Shared Function CompareTranslationByStringID(ByVal x As ITranslation, ByVal y As ITranslation) As Integer
        Return x.ID - y.ID
    End Function

    ''' <summary>
    ''' Write errors are shown to the user and not rethrown, so callers continue with the in-memory
    ''' data as if the save had succeeded.
    ''' </summary>
    Private Sub InternalWriteXml()
        'Save everything in the XML file
        Try
            WriteXml(mXmlFileName)
        Catch xCpt As UnauthorizedAccessException
            ' Access errors show the exception type and message on two lines; format item 0 is the
            ' line break.
            clsMessage.ShowMessage(String.Format("{1}{0}{2}", vbCrLf, xCpt.GetType.ToString, xCpt.Message), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        Catch xCpt As Exception
            Using frm As New frmError
                frm.ShowError(xCpt, "Error saving XML project database")
            End Using
        End Try
    End Sub

    Private Sub InternalWriteXmlIfNotBulkUpdate()
        If Not mBulkUpdateTS Then
            InternalWriteXml()
        End If
    End Sub

    ''' <summary>
    ''' Runs after ReadXml fails a constraint check. It keeps the first occurrence of each language
    ''' ID, StringID, language and StringID pair, and attribute name, and marks later duplicates
    ''' deleted. It recreates any missing parent language or ID, saves if anything changed, and then
    ''' turns constraint enforcement back on.
    ''' </summary>
    Private Sub FixConstraints()
        ' Fix and apply constraints on the loaded database
        Dim LanguageIds As New List(Of Integer)
        Dim StringIds As New List(Of Integer)
        Dim LanguageStringIds As New SortedList(Of Integer, List(Of Integer))
        Dim GeneralAttributeNames As New List(Of String)

        ' Rows are visited in Select order, so which duplicate survives depends on the order in
        ' the loaded file.
        For Each langrow As LanguagesRow In Languages.Select
            If LanguageIds.Contains(langrow.LanguageID) Then
                langrow.Delete()
            Else
                LanguageIds.Add(langrow.LanguageID)
            End If
        Next

        ' Make sure all StringIDs only appear once
        For Each strrow As GeneralIdsRow In GeneralIds.Select
            If StringIds.Contains(strrow.StringID) Then
                strrow.Delete()
            Else
                StringIds.Add(strrow.StringID)
            End If
        Next

        ' Make sure all language - string ID sets only appear once
        For Each textrow As GeneralTextsRow In GeneralTexts.Select
            Dim StringId As Integer = -1
            Dim LanguageId As Integer = -1

            Try
                ' The typed getter throws when the column is DB null, so a text without a StringID
                ' is deleted and skipped.
                StringId = textrow.StringID
            Catch ex As Exception
                textrow.Delete()
                StringId = -1
            End Try

            If StringId <> -1 Then
                Try
                    LanguageId = textrow.LanguageID
                Catch ex As Exception
                    textrow.Delete()
                    LanguageId = -1
                End Try

                If LanguageId <> -1 Then
                    ' Make sure the language ID and string IDs exists in the database
                    If Languages.FindByLanguageID(LanguageId) Is Nothing Then
                        'add non existing language
                        Try
                            ' A missing language is rebuilt from the LCID's culture data; an LCID
                            ' that CultureInfo rejects, for example 12345, becomes "Unknown
                            ' language" with tag x-12345. Either way the new row goes in the next
                            ' column, equal to the current language count.
                            Dim Ci As New System.Globalization.CultureInfo(LanguageId)
                            Languages.AddLanguagesRow(LanguageId, Ci.DisplayName, Ci.Name, Languages.Count)
                        Catch ex As Exception
                            Languages.AddLanguagesRow(LanguageId, "Unknown language", "x-" & LanguageId, Languages.Count)
                        End Try
                    End If

                    If GeneralIds.FindByStringID(StringId) Is Nothing Then
                        'add non existing StringId
                        With GeneralIds.AddGeneralIdsRow("", "")
                            .StringID = StringId
                            .SetCommentNull()
                            .SetResourceNameNull()
                        End With
                    End If

                    ' Keep the LanguageStringIds set complete and keep track of known LanguageID/StringId combinations
                    If Not LanguageStringIds.ContainsKey(LanguageId) Then
                        LanguageStringIds.Add(LanguageId, New List(Of Integer))
                    End If

                    ' The SortedList maps each language to the StringIDs already seen for it, so a
                    ' second text for the same pair is deleted.
                    With LanguageStringIds.Item(LanguageId)
                        If .Contains(StringId) Then
                            ' Duplicate translation for the same language/string ID combination
                            textrow.Delete()
                        Else
                            .Add(StringId)
                        End If
                    End With
                End If
            End If
        Next

        'Remove duplicates from GeneralAttributes
        For Each gartrib As GeneralAttributesRow In GeneralAttributes.Select
            If GeneralAttributeNames.Contains(gartrib.Name) Then
                gartrib.Delete()
            Else
                GeneralAttributeNames.Add(gartrib.Name)
            End If
        Next

        ' Setup project environment again
        If HasChanges() Then
            InternalWriteXml()
        End If

        Try
            ' A failure here is only logged, so the store continues with constraints off.
            EnforceConstraints = True
        Catch ex As Exception
            Log("FAILED TO ENFORCE CONSTRAINTS IN FixConstraints()")
        End Try
    End Sub

    ''' <summary>
    ''' A missing attribute reads as 0, so any file without XmlDatabaseVersion goes through the
    ''' 0-to-1 conversion and is then stamped as version 1.
    ''' </summary>
    Private Sub CheckXmlDatabaseVersion()
        ' Check if XML database is older than most recent version number. If it is then the XML data is converted.
        Dim DatabaseVersion As Integer = GetIntegerAttribute("XmlDatabaseVersion")

        Log("Checking XML database version. Current version = " & DatabaseVersion)

        If DatabaseVersion < 1 Then
            ConvertXmlDbFormat_0_to_1()
        End If

        If DatabaseVersion < 1 Then
            SetIntegerAttribute("XmlDatabaseVersion", 1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the raw XML file separately from the loaded tables to find StringIDs flagged
    ''' ContainsEscape='true', then rewrites every translation of those IDs in unescaped form
    ''' through AddTranslation, keeping each row's status. Identical texts come back as
    ''' IdenticalText and are left unchanged.
    ''' </summary>
    Private Sub ConvertXmlDbFormat_0_to_1()
        ' Load XML file
        Dim XmlDoc As New XmlDocument
        XmlDoc.Load(mXmlFileName)

        'Setup XPath namespaces
        Dim ns As New XmlNamespaceManager(XmlDoc.NameTable)
        ' Only namespaces declared on top-level nodes are registered, which covers the default
        ' namespace on the root element.
        For Each nd As XmlNode In XmlDoc.ChildNodes
            ProcessNamespaces(nd, ns)
        Next

        ' Select all language IDs with escaped text. There may be duplicates.
        Dim StringIDNodes As System.Xml.XmlNodeList = XmlDoc.SelectNodes("/def:MdbTranslationStore/def:GeneralIds[def:ContainsEscape='true']/def:StringID", ns)

        For Each StringIDNode As XmlNode In StringIDNodes
            Dim StringID As Integer = Integer.Parse(StringIDNode.InnerText)

            ' Get all translations for the string ID. This includes all languages
            For Each Translation As ITranslation In TranslationsForID(StringID)
                Dim OldText, UnEscapedText As String
                Dim Status As ITranslationStore.AddTranslationStatus
                Dim OldStatus As ITranslation.enumTranslationStatus

                OldText = Nothing

                ' Add unescaped text and keep the status
                UnEscapedText = UnEscape(Translation.Text, enumProgrammingLanguage.clCSharp, False)
                AddTranslation(StringID, Translation.IetfTag, UnEscapedText, Translation.Status, OldText, Status, OldStatus)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Prefixed declarations keep their own prefix, and the unprefixed xmlns is registered as def;
    ''' if a node has no attributes, nothing is added.
    ''' </summary>
    Private Sub ProcessNamespaces(ByVal RootNode As System.Xml.XmlNode, ByVal xn As System.Xml.XmlNamespaceManager)
        ' Find the namespaces declared on a node and add them to the XmlNamespaceManager
        If Not RootNode.Attributes Is Nothing Then
            For Each TagAttribute As XmlAttribute In RootNode.Attributes
                Dim Prefix, Name, Value As String

                Prefix = TagAttribute.Prefix
                Name = TagAttribute.LocalName
                Value = TagAttribute.Value

                If Prefix = "xmlns" Then
                    ' There is a prefix and this is the URI
                    xn.AddNamespace(Name, Value)
                ElseIf Prefix.Length = 0 AndAlso Name = "xmlns" Then
                    ' No prefix, this is the default namespace
                    xn.AddNamespace("def", Value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hashes only two counts: texts with tsImportedLocalization (stored in Inproposs) and texts
    ''' with tsOnlineTranslation. The eight bytes are Inproposs then Online, each a 4-byte integer
    ''' in platform byte order, and the SHA1 digest is returned as Base64. Changing text without
    ''' changing those counts leaves the hash the same.
    ''' </summary>
    Private Function GenerateHash() As String
        Dim Inproposs As Integer = 0
        Dim Online As Integer = 0
        Dim Hashbytes As New List(Of Byte)
        Dim Alg As SHA1

        For Each Tran As ITranslation In ProjectTranslations
            Select Case Tran.Status
                Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                    Online += 1
                Case ITranslation.enumTranslationStatus.tsImportedLocalization
                    Inproposs += 1
            End Select
        Next

        Hashbytes.AddRange(BitConverter.GetBytes(Inproposs))
        Hashbytes.AddRange(BitConverter.GetBytes(Online))

        Alg = New SHA1Managed()
        Return Convert.ToBase64String(Alg.ComputeHash(Hashbytes.ToArray))
    End Function

    Private Sub SaveHashAttribute()
        ' Hashing and storage are skipped entirely when IsLicensed is true; storing goes through
        ' SaveAttribute, which writes the file outside bulk mode.
        If Not IsLicensed Then
            SetStringAttribute("StatusHash", GenerateHash())
        End If
    End Sub

    ''' <summary>
    ''' When IsLicensed is false and the stored StatusHash differs from a fresh one, warns the user,
    ''' deletes every text whose Status column is 5 or 6, saves, and stores a new hash. A missing
    ''' attribute reads as an empty string, which never equals a Base64 SHA1 digest, so it always
    ''' counts as a mismatch.
    ''' </summary>
    Public Sub CheckHashAttribute()
        If Not IsLicensed Then
            Dim CalcHash As String
            Dim StoredHash As String

            CalcHash = GenerateHash()
            StoredHash = GetStringAttribute("StatusHash")

            If CalcHash <> StoredHash Then
                'changes to the project database have been made... set warning
                Dim rows() As GeneralTextsRow

                clsMessage.ShowMessage(MLString.ml_string(1280, "Changes have been made to the translation status by editing the project database directly.") & vbCrLf & vbCrLf & _
                                       MLString.ml_string(1281, "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version.") & vbCrLf & vbCrLf & _
                                       MLString.ml_string(1282, "All translations with the status ""imported localization"" or ""online translation"" will be removed."), _
                                       MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                'remove corrupted translations
                rows = GeneralTexts.Select(String.Format("Status={0} OR Status={1}", 6, 5))
                ' Select returns a snapshot array, so marking rows deleted during the loop is
                ' fine.
                For Each row As GeneralTextsRow In rows
                    row.Delete()
                Next

                InternalWriteXmlIfNotBulkUpdate()

                'update status hash
                SaveHashAttribute()
            End If
        End If
    End Sub

    ''' <summary>
    ''' An absent attribute gives DefaultValue, but a present attribute with null NumValue gives
    ''' False regardless of DefaultValue; any non-zero number is True.
    ''' </summary>
    Private Function GetBooleanAttribute(ByVal Name As String, Optional ByVal DefaultValue As Boolean = False) As Boolean
        Dim row As GeneralAttributesRow

        row = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            GetBooleanAttribute = DefaultValue
            Log("Attribute {0} not present.", Name)
        Else
            If row.IsNumValueNull Then
                GetBooleanAttribute = False
                Log("Attribute {0} is NULL.", Name)
            Else
                GetBooleanAttribute = (row.NumValue <> 0)
                Log("Attribute {0} = {1}", Name, GetBooleanAttribute)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rules as the Boolean reader: absent gives DefaultValue, null gives 0.
    ''' </summary>
    Private Function GetIntegerAttribute(ByVal Name As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        Dim row As GeneralAttributesRow

        row = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            GetIntegerAttribute = DefaultValue
            Log("Attribute {0} not present.", Name)
        Else
            If row.IsNumValueNull Then
                GetIntegerAttribute = 0
                Log("Attribute {0} is NULL.", Name)
            Else
                GetIntegerAttribute = row.NumValue
                Log("Attribute {0} = {1}", Name, GetIntegerAttribute)
            End If
        End If
    End Function

    ''' <summary>
    ''' Absent gives DefaultValue, a null TextValue gives an empty string.
    ''' </summary>
    Private Function GetStringAttribute(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        Dim row As GeneralAttributesRow

        row = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            GetStringAttribute = DefaultValue
            Log("Attribute {0} not present.", Name)
        Else
            If row.IsTextValueNull Then
                GetStringAttribute = ""
                Log("Attribute {0} is NULL.", Name)
            Else
                GetStringAttribute = row.TextValue
                Log("Attribute {0} = {1}", Name, GetStringAttribute)
            End If
        End If
    End Function

    ''' <summary>
    ''' Inserts or updates one attribute row with both a text and a numeric form, then saves unless
    ''' bulk mode is on. The Set wrappers below fill both columns: Booleans become "True"/1 or
    ''' "False"/0, integers their string and number, and strings keep NumValue 0.
    ''' </summary>
    Private Sub SaveAttribute(ByVal Name As String, ByVal TextVal As String, ByVal NumVal As Integer)
        Dim row As GeneralAttributesRow

        row = GeneralAttributes.FindByName(Name)

        If row Is Nothing Then
            row = GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            row.TextValue = TextVal
            row.NumValue = NumVal
        End If

        InternalWriteXmlIfNotBulkUpdate()
    End Sub

    Private Sub SetBooleanAttribute(ByVal Name As String, ByVal NewValue As Boolean)
        SaveAttribute(Name, If(NewValue, "True", "False"), If(NewValue, 1, 0))
    End Sub

    Private Sub SetIntegerAttribute(ByVal Name As String, ByVal NewValue As Integer)
        SaveAttribute(Name, NewValue.ToString, NewValue)
    End Sub

    Private Sub SetStringAttribute(ByVal Name As String, ByVal NewValue As String)
        SaveAttribute(Name, NewValue, 0)
    End Sub

    ''' <summary>
    ''' Marks the attribute deleted and saves; an unknown name changes nothing and writes nothing.
    ''' </summary>
    Private Sub RemoveAttribute(ByVal Name As String)
        Dim row As GeneralAttributesRow

        row = GeneralAttributes.FindByName(Name)

        If row IsNot Nothing Then
            row.Delete()
            InternalWriteXmlIfNotBulkUpdate()
        End If
    End Sub
End Class
