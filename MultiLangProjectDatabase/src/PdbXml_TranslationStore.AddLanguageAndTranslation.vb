Imports System.Security.Cryptography
Imports MultiLangCommon

Partial Public Class PdbXml_TranslationStore
    Implements ITranslationStore

#Region "ITranslationStore interface"

    ''' <summary>
    ''' Raises mBulkUpdateTS_Counter. ZeroBulkUpdate resets this count, and InitForProjectAsync sets
    ''' it to 1 while loading.
    ''' </summary>
    Private Sub IncrementBulkUpdate() Implements ITranslationStore.IncrementBulkUpdate
        mBulkUpdateTS_Counter += 1
    End Sub

    Private Sub ZeroBulkUpdate() Implements ITranslationStore.ZeroBulkUpdate
        mBulkUpdateTS_Counter = 0
    End Sub

    Private Async Function AddLanguageAsync(IetfTag As String, LCID As Integer, Name As String, ColumnNumber As Integer) As Task(Of ILanguage) Implements ITranslationStore.AddLanguageAsync
        'Add the new language to the project's language table
        Dim nrw As LanguagesRow = Languages.FindByLanguageID(LCID)
        ' The lookup tries LCID first and then the IETF tag, and returns a matching row instead of
        ' adding a duplicate. For example, asking to add LCID 1031 when it already exists returns
        ' the existing row, and the given Name and ColumnNumber are ignored.
        If nrw IsNot Nothing Then
            _log.Log("Not adding language with existing LCID={0}", LCID)
        End If

        If nrw Is Nothing Then
            Dim SameIetfTagRows() As LanguagesRow

            ' Single quotes are doubled to keep the filter valid. The search uses mLanguagesTable,
            ' which InitForProjectAsync assigns, so that setup must run first. If several rows
            ' share the tag, the first one is used.
            SameIetfTagRows = mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", Replace(IetfTag, "'", "''")))
            If SameIetfTagRows.Length > 0 Then
                nrw = SameIetfTagRows(0)
                _log.Log("Not adding language with existing IetfTag={0}", IetfTag)
            End If
        End If

        If nrw Is Nothing Then
            _log.Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
            ' A save is attempted only when a language was actually added.
            nrw = Languages.AddLanguagesRow(LCID, Name, IetfTag, ColumnNumber)
            'If BulkUpdate is set to true, WriteXml will be done when BulkUpdate is set to False
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If

        Return nrw
    End Function

    Private Async Function AddTranslationAsync(ID As Integer, IetfTag As String, Text As String, TranslationStatus As ITranslation.enumTranslationStatus,
        OldText As Ref(Of String), Status As Ref(Of ITranslationStore.AddTranslationStatus), OldTranslationStatus As Ref(Of ITranslation.enumTranslationStatus)) As Task(Of ITranslation) Implements ITranslationStore.AddTranslationAsync
        Dim ExistingRow As GeneralTextsRow = Nothing
        Dim GeneralIdsRow As GeneralIdsRow = Nothing
        Dim Lang As ILanguage = Nothing

        ' The old status is reset first, so it stays tsUnknown when the language is missing or the
        ' translation is new. When the language is missing, OldText and Status are left as the
        ' caller passed them.
        OldTranslationStatus.Value = ITranslation.enumTranslationStatus.tsUnknown

        Lang = GetLanguage(IetfTag)
        If Lang Is Nothing Then
            _log.Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", IetfTag)
        Else
            'Update or insert in General text table
            ExistingRow = mGeneralTextsTable.FindByStringIDLanguageID(ID, Lang.LCID)
            If ExistingRow IsNot Nothing Then
                With CType(ExistingRow, ITranslation)
                    OldText.Value = .Text
                    OldTranslationStatus.Value = .Status
                    ' With identical text, the stored status is kept even if TranslationStatus
                    ' differs. With changed text, no save is attempted in this method; only the
                    ' hash is updated below.
                    If OldText.Value = Text Then
                        _log.Log("Identical text")
                        Status.Value = ITranslationStore.AddTranslationStatus.IdenticalText
                    Else
                        _log.Log("Text modified. Old: {0}, New: {1}", OldText.Value, Text)
                        ExistingRow.LanguageText = Text
                        ExistingRow.Status = CByte(TranslationStatus)
                        Status.Value = ITranslationStore.AddTranslationStatus.ModifiedText
                    End If
                End With
            Else
                GeneralIdsRow = GeneralIds.FindByStringID(ID)
                If GeneralIdsRow Is Nothing Then
                    _log.Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
                Else
                    _log.Log("Adding new translation")
                    ' mAddingRowInternal is set around the add, so
                    ' InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync skips writing while the row
                    ' is inserted. A single explicit save follows. The DirectCast requires Lang to
                    ' be a LanguagesRow of this store.
                    mAddingRowInternal = True
                    ExistingRow = GeneralTexts.AddGeneralTextsRow(GeneralIdsRow, DirectCast(Lang, LanguagesRow), Text, CByte(TranslationStatus))
                    mAddingRowInternal = False
                    'If BulkUpdate is set to true, WriteXml will be done when BulkUpdate is set to False
                    Await InternalWriteXmlIfNotBulkUpdateAsync()
                End If
                ' Status is set to NewTranslation even when the StringID was not found and no row
                ' was added. In that case the method returns Nothing.
                Status.Value = ITranslationStore.AddTranslationStatus.NewTranslation
                OldText.Value = String.Empty
            End If
        End If

        'Generate hash value for project and store in database
        Await SaveHashAttributeAsync()

        ' Returns the existing row, the new row, or Nothing when the language or StringID is
        ' missing. The hash is saved on every path, including those failures.
        Return ExistingRow
    End Function

    Public ReadOnly Property MaxStringID() As Integer Implements ITranslationStore.MaxStringID
        Get
            Dim Val As Integer = 0
            ' Compute over an empty table yields DBNull, which CInt cannot convert, so an empty
            ' table returns 0.
            If GeneralIds.Count > 0 Then
                Val = CInt(GeneralIds.Compute("Max(StringID)", (String.Empty)))
            End If
            Return Val
        End Get
    End Property

    Private ReadOnly Property ProjectLanguages() As ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
        Get
            ' Select with no filter returns an array snapshot of the current rows, so later table
            ' changes do not alter it.
            Return Languages.Select
        End Get
    End Property

    Private ReadOnly Property ProjectStringIDs() As ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
        Get
            Return GeneralIds.Select
        End Get
    End Property

    Private ReadOnly Property ProjectTranslations() As ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
        Get
            Return GeneralTexts.Select
        End Get
    End Property

    Private Function ITranslationStore_GetStringID(ByVal Id As Integer) As IStringID Implements ITranslationStore.GetStringID
        Return GeneralIds.FindByStringID(Id)
    End Function

    Private Sub ITranslationStore_SetComment(ByVal Id As Integer, ByVal Comment As String) Implements ITranslationStore.SetComment
        ' The row is looked up by ID and the work is passed on. An unknown ID passes Nothing,
        ' which the overload ignores.
        ITranslationStore_SetComment(GeneralIds.FindByStringID(Id), Comment)
    End Sub

    Private Sub ITranslationStore_SetComment(ByVal StringID As IStringID, ByVal Comment As String) Implements ITranslationStore.SetComment
        Dim row As GeneralIdsRow = StringID

        If row IsNot Nothing Then
            ' A null or empty comment is stored as a database null, not "". No save is attempted
            ' here.
            If String.IsNullOrEmpty(Comment) Then
                row.SetCommentNull()
            Else
                row.Comment = Comment
            End If
        End If
    End Sub

    Private Sub ITranslationStore_SetResourceName(ByVal Id As Integer, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        ITranslationStore_SetResourceName(GeneralIds.FindByStringID(Id), ResourceName)
    End Sub

    Private Sub ITranslationStore_SetResourceName(ByVal StringID As IStringID, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        Dim row As GeneralIdsRow = StringID

        If row IsNot Nothing Then
            ' As with comments, an empty resource name becomes a database null.
            If String.IsNullOrEmpty(ResourceName) Then
                row.SetResourceNameNull()
            Else
                row.ResourceName = ResourceName
            End If
        End If
    End Sub

    Private Sub ITranslationStore_SetColumnNumber(ByVal IetfTag As String, ByVal ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
        ' An unknown tag, or a language that is not a LanguagesRow of this store, is ignored.
        Dim row As LanguagesRow = TryCast(GetLanguage(IetfTag), LanguagesRow)
        If row IsNot Nothing Then
            row.ColumnNumber = ColumnNumber
        End If
    End Sub
#End Region

    Private Async Function InternalWriteXmlIfNotBulkUpdateOrAddingRowAsync() As Task
        ' Skips the save while AddTranslationAsync is inserting a row.
        If Not mAddingRowInternal Then Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Function GenerateHash() As String
        ' The hash depends only on two counts: translations with tsImportedLocalization and
        ' translations with tsOnlineTranslation. For example, 2 imported and 3 online give the
        ' same hash whichever strings they belong to. Text edits and other statuses do not change
        ' it.
        Dim Inproposs As Integer = 0
        Dim Online As Integer = 0
        Dim Hashbytes As New List(Of Byte)

        For Each Tran As ITranslation In ProjectTranslations
            Select Case Tran.Status
                Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                    Online += 1
                Case ITranslation.enumTranslationStatus.tsImportedLocalization
                    Inproposs += 1
            End Select
        Next

        ' Each count adds 4 bytes in the machine's byte order, Inproposs first and then Online.
        ' The 8 bytes are hashed with SHA-1 and Base64-encoded.
        Hashbytes.AddRange(BitConverter.GetBytes(Inproposs))
        Hashbytes.AddRange(BitConverter.GetBytes(Online))

        Return Convert.ToBase64String(New SHA1Managed().ComputeHash(Hashbytes.ToArray))
    End Function

    ''' <summary>
    ''' A missing attribute gives DefaultValue, while an attribute with a null text gives "".
    ''' </summary>
    Private Function GetStringAttribute(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        Dim row As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then Return DefaultValue
        If row.IsTextValueNull Then Return ""
        Return row.TextValue
    End Function

    ''' <summary>
    ''' A missing attribute gives DefaultValue, while an attribute with a null number gives 0.
    ''' </summary>
    Private Function GetIntegerAttribute(ByVal Name As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        Dim row As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then Return DefaultValue
        If row.IsNumValueNull Then Return 0
        Return row.NumValue
    End Function

End Class
