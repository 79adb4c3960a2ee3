' Serves a translation project's strings, languages, control properties and settings from typed
' DataSet tables, and brings the underlying database schema up to date over an OleDb connection.
' Query and count methods turn an IETF tag into a language row through GetLanguage, then filter
' GeneralTexts by that row's LCID, either with DataTable.Select expressions or with typed key
' lookups. Setters write straight into the in-memory rows and store empty text as NULL. Each
' interface has its own bulk-update counter, raised and zeroed separately. CheckDatabaseVersion
' first enforces a unique (StringID, LanguageID) constraint, then reads the stored version, runs
' every converter newer than it in ascending order and records version 26.
Partial Public Class MdbTranslationStore
  Inherits DataSet
  Implements ITranslationStore, IProjectInfo


#Region "Implementation of ITranslationStore"

#Region "Query DB for Translations"

  ''' <summary>
  ''' Returns a new list, which is empty when the tag does not resolve to a language. Rows keep the
  ''' order TranslationsForLCID gives them unless Sort is stStringIDAscending; any other value,
  ''' including stNone, leaves that order as it is.
  ''' </summary>
  Function TranslationsForLang(IetfTag As String, _
                               Optional Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone _
                               ) As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
    Dim lLang As ILanguage
    Dim LangId As Integer
    Dim lRtrn As New System.Collections.Generic.List(Of ITranslation)

    lLang = Me.GetLanguage(IetfTag)
    If lLang Is Nothing Then Return lRtrn

    ' The language row's LCID is the LanguageID value stored in GeneralTexts, which is what the
    ' LCID-based lookups and filters below match on.
    LangId = lLang.LCID
    lRtrn.AddRange(Me.TranslationsForLCID(LangId))
    If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then
      ' List.Sort is not stable, so translations with equal IDs may end up in any relative order.
      lRtrn.Sort(AddressOf CompareTranslationByStringID)
    End If
    Return lRtrn
  End Function

  ''' <summary>
  ''' Keys each translation of one string ID by its IETF tag. Dictionary.Add throws
  ''' ArgumentException if two translations report the same tag, so the result depends on there
  ''' being at most one translation per language for an ID.
  ''' </summary>
  Function TranslationsMapForID(Id As Integer) As Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
    Dim lRtrn As New Dictionary(Of String, ITranslation)

    For Each lTrans As ITranslation In Me.TranslationsForID(Id)
      lRtrn.Add(lTrans.IetfTag, lTrans)

    Next
    Return lRtrn
  End Function

  ''' <summary>
  ''' Keys the translations of one language by string ID; a repeated ID makes Add throw, as in
  ''' TranslationsMapForID.
  ''' </summary>
  Function TranslationsMapForLang(IetfTag As String) As Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
    Dim lRtrn As New Dictionary(Of Integer, ITranslation)

    For Each lTrans As ITranslation In Me.TranslationsForIetfTag(IetfTag)
      lRtrn.Add(lTrans.ID, lTrans)

    Next
    Return lRtrn
  End Function

  ''' <summary>
  ''' Looks up the single GeneralTexts row by its composite key of string ID and language LCID. It
  ''' returns Nothing both for an unknown tag and for a pair with no translation, so callers cannot
  ''' tell these two cases apart.
  ''' </summary>
  Function TranslationForIDAndLang(Id As Integer, IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
    Dim lLang As ILanguage
    Dim lRow As GeneralTextsRow

    lLang = Me.GetLanguage(IetfTag)
    If lLang Is Nothing Then Return Nothing

    lRow = Me.mGeneralTextsTable.FindByStringIDLanguageID(Id, lLang.LCID)

    Return lRow

  End Function

#End Region

#Region "Query DB for Counts"

  ''' <summary>
  ''' Delegates to TranslationsForIetfTag, so the count matches what TranslationsMapForLang
  ''' iterates.
  ''' </summary>
  Function CountForLang(IetfTag As String) As Integer Implements ITranslationStore.CountForLang
    Return TranslationsForIetfTag(IetfTag).Count
  End Function

  ''' <summary>
  ''' Counts translations in every language except the given one. An unknown tag excludes nothing,
  ''' so the whole GeneralTexts count is returned. For a language with LCID 7 the filter becomes
  ''' LanguageID&lt;&gt;7.
  ''' </summary>
  Function CountForNotLang(IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
    Dim lLang As ILanguage

    lLang = Me.GetLanguage(IetfTag)
    If lLang Is Nothing Then
      Return Me.mGeneralTextsTable.Count
    End If

    Return Me.mGeneralTextsTable.Select(String.Format("LanguageID<>{0}", lLang.LCID)).Length
  End Function


  ''' <summary>
  ''' The enum is converted to its integer value for the filter; a status whose value is 2 gives
  ''' "Status = 2".
  ''' </summary>
  Function CountForStatus(Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
    Return Me.mGeneralTextsTable.Select(String.Format("Status = {0}", CInt(Status))).Length
  End Function

  ''' <summary>
  ''' Uses the same fallback as CountForNotLang: an unknown tag excludes no language, so the result
  ''' equals CountForStatus(Status). Otherwise both conditions must hold; status 1 and LCID 7 give
  ''' (Status=1) AND (LanguageID&lt;&gt;7).
  ''' </summary>
  Function CountForStatusAndNotLang(Status As ITranslation.enumTranslationStatus,
                                    IetfTag As String
                                   ) As Integer Implements ITranslationStore.CountForStatusAndNotLang
    Dim lLang As ILanguage

    lLang = Me.GetLanguage(IetfTag)
    If lLang Is Nothing Then Return Me.CountForStatus(Status)

    Return Me.mGeneralTextsTable.Select(String.Format("(Status={0}) AND (LanguageID<>{1})",
                                                       CInt(Status),
                                                       lLang.LCID)).Length
  End Function


  ''' <summary>
  ''' Number of translations recorded for one string ID, across all languages.
  ''' </summary>
  Function CountForId(Id As Integer) As Integer Implements ITranslationStore.CountForId
    Return TranslationsForID(Id).Count
  End Function


#End Region

#Region "Find or Create StringID for Text"

  ''' <summary>
  ''' Finds the string ID whose text in the original language equals Text exactly. It returns
  ''' Nothing when there is no such text or when the language tag is unknown; only the unknown tag
  ''' is logged.
  ''' </summary>
  Function FindExistingStringId(Text As String, OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
    Dim lSafeText As String
    Dim lRows() As GeneralTextsRow
    Dim lLang As ILanguage

    ' Single quotes are doubled so the text can sit inside a quoted literal of a DataTable filter
    ' expression; it's becomes 'it''s'. Without this, a quote in the text would end the literal
    ' early and break the expression.
    lSafeText = Replace(Text, "'", "''")

    lLang = Me.GetLanguage(OriginalLangIetfTag)
    If lLang Is Nothing Then
      _log.Log("Language IetfTag={0} not found in function FindExistingId().", New Object() {OriginalLangIetfTag})
      Return Nothing
    End If

    ' The filter narrows the search, but DataTable string comparison follows the table's
    ' CaseSensitive setting, which is off by default, so rows that differ only in case can still
    ' match here.
    lRows = Me.mGeneralTextsTable.Select(String.Format("LanguageID = {0} AND LanguageText = '{1}'", lLang.LCID, lSafeText))
    For Each lRow As GeneralTextsRow In lRows
      ' The ordinal comparison keeps only a true match. The first such row wins, and its parent
      ' GeneralIds row is returned through the typed relation.
      If lRow.LanguageText = Text Then
        Return lRow.GeneralIdsRow
      End If

    Next
    Return Nothing

  End Function

  ''' <summary>
  ''' Integer form of FindExistingStringId. It returns -1 for no match or an unknown language, so a
  ''' real string ID is taken never to be -1.
  ''' </summary>
  Public Function FindExistingId(Text As String, OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
    Dim lTmp As IStringID

    lTmp = FindExistingStringId(Text, OriginalLangIetfTag)
    If lTmp Is Nothing Then
      Return -1
    End If

    Return lTmp.ID
  End Function

#End Region

#Region "BulkUpdate"

  ''' <summary>
  ''' Hands out the Languages table itself rather than a copy, so enumerating it reflects rows added
  ''' later.
  ''' </summary>
  ReadOnly Property AllLanguages() As System.Collections.IEnumerable Implements ITranslationStore.AllLanguages
    Get
      Return Me.Languages
    End Get
  End Property

  ''' <summary>
  ''' True while any IncrementBulkUpdate call is outstanding. It is also True for as long as
  ''' mBulkUpdateTS_ClearedFirstTime is False, whatever the counter holds.
  ''' </summary>
  ReadOnly Property BulkUpdate As Boolean Implements ITranslationStore.BulkUpdate
    Get
      Return Me.mBulkUpdateTS_Counter > 0 OrElse _
            (Me.mBulkUpdateTS_ClearedFirstTime = False)
    End Get
  End Property

  ''' <summary>
  ''' Nested increments only raise the count; there is no matching decrement.
  ''' </summary>
  Sub IncrementBulkUpdate() Implements ITranslationStore.IncrementBulkUpdate
    Me.mBulkUpdateTS_Counter += 1
  End Sub

  ''' <summary>
  ''' Resets the count outright, so one call ends every nested bulk update at once. BulkUpdate can
  ''' still report True because of the ClearedFirstTime flag.
  ''' </summary>
  Sub ZeroBulkUpdate() Implements ITranslationStore.ZeroBulkUpdate
    Me.mBulkUpdateTS_Counter = 0
  End Sub

  ''' <summary>
  ''' Uses its own counter and flag, separate from the ITranslationStore pair, so a bulk update
  ''' started through one interface is not seen by the other.
  ''' </summary>
  ReadOnly Property BulkUpdate_projectinfo As Boolean Implements IProjectInfo.BulkUpdate
    Get
      Return Me.mBulkUpdatePI_Counter > 0 OrElse _
            (Me.mBulkUpdatePI_ClearedFirstTime = False)

    End Get
  End Property

  Sub IncrementBulkUpdate_projectinfo() Implements IProjectInfo.IncrementBulkUpdate
    Me.mBulkUpdatePI_Counter += 1
  End Sub

  Sub ZeroBulkUpdate_projectinfo() Implements IProjectInfo.ZeroBulkUpdate
    Me.mBulkUpdatePI_Counter = 0
  End Sub

#End Region

  ''' <summary>
  ''' One flag answers IsReadOnly for both interfaces.
  ''' </summary>
  Private ReadOnly Property IsReadOnly As Boolean Implements ITranslationStore.IsReadOnly, IProjectInfo.IsReadOnly
    Get
      Return mPdbReadOnly
    End Get
  End Property

  Private ReadOnly Property CheckOutAttempted As Boolean
    Get
      Return mCheckOutAttempted
    End Get
  End Property

  ''' <summary>
  ''' Highest StringID in GeneralIds, or 0 when the table is empty. The Count check avoids calling
  ''' Compute on an empty table, where it returns DBNull and CInt would fail. Any other failure in
  ''' Compute or in the conversion also yields 0, so a result of 0 does not tell an empty table from
  ''' a failed query.
  ''' </summary>
  ReadOnly Property MaxStringID As Integer Implements ITranslationStore.MaxStringID
    Get
      Dim lRtrn = 0
      If Me.GeneralIds.Count > 0 Then
        Try
          lRtrn = CInt(Me.GeneralIds.Compute("Max(StringID)", String.Empty))
        Catch ex As Exception
          lRtrn = 0
        End Try
      End If
      Return lRtrn
    End Get
  End Property

  ''' <summary>
  ''' Select with no arguments returns a new array of the current rows, leaving out deleted ones.
  ''' The collection is therefore a snapshot and does not follow later changes.
  ''' </summary>
  ReadOnly Property ProjectLanguages() As System.Collections.Generic.ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
    Get
      Return Me.Languages.Select()
    End Get
  End Property

  ''' <summary>
  ''' Snapshot of the current rows, as in ProjectLanguages.
  ''' </summary>
  ReadOnly Property ProjectStringIDs() As System.Collections.Generic.ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
    Get
      Return Me.GeneralIds.Select()
    End Get
  End Property

  ''' <summary>
  ''' Snapshot of the current rows, as in ProjectLanguages.
  ''' </summary>
  ReadOnly Property ProjectTranslations() As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
    Get
      Return Me.GeneralTexts.Select()
    End Get
  End Property


  ''' <summary>
  ''' Primary-key lookup; returns Nothing when no GeneralIds row has that ID.
  ''' </summary>
  Function GetStringID(Id As Integer) As IStringID Implements ITranslationStore.GetStringID
    Return Me.GeneralIds.FindByStringID(Id)
  End Function

  ''' <summary>
  ''' An unknown ID is silently ignored. Nothing and the empty string are both stored as a database
  ''' NULL, not as empty text.
  ''' </summary>
  Sub SetComment(Id As Integer, Comment As String) Implements ITranslationStore.SetComment
    Dim lRow As GeneralIdsRow

    lRow = Me.GeneralIds.FindByStringID(Id)
    If lRow IsNot Nothing Then
      If String.IsNullOrEmpty(Comment) Then
        lRow.SetCommentNull()
      Else
        lRow.Comment = Comment
      End If
    End If

  End Sub

  ''' <summary>
  ''' Overload that takes the row itself. The assignment depends on the IStringID being a
  ''' GeneralIdsRow; any other implementation fails the conversion at run time. Passing Nothing does
  ''' nothing.
  ''' </summary>
  Sub SetComment(StringID As IStringID, Comment As String) Implements ITranslationStore.SetComment
    Dim lRow As GeneralIdsRow

    lRow = StringID
    If lRow IsNot Nothing Then
      If String.IsNullOrEmpty(Comment) Then
        lRow.SetCommentNull()
      Else
        lRow.Comment = Comment
      End If
    End If

  End Sub

  ''' <summary>
  ''' Applies the same NULL mapping, and the same silent skip of unknown IDs, as SetComment.
  ''' </summary>
  Sub SetResourceName(Id As Integer, ResourceName As String) Implements ITranslationStore.SetResourceName
    Dim lRow As GeneralIdsRow

    lRow = Me.GeneralIds.FindByStringID(Id)
    If lRow IsNot Nothing Then
      If String.IsNullOrEmpty(ResourceName) Then
        lRow.SetResourceNameNull()
      Else
        lRow.ResourceName = ResourceName
      End If
    End If

  End Sub

  ''' <summary>
  ''' Follows the same conversion rule as the IStringID overload of SetComment.
  ''' </summary>
  Sub SetResourceName(StringID As IStringID, ResourceName As String) Implements ITranslationStore.SetResourceName
    Dim lRow As GeneralIdsRow

    lRow = StringID
    If lRow IsNot Nothing Then
      If String.IsNullOrEmpty(ResourceName) Then
        lRow.SetResourceNameNull()
      Else
        lRow.ResourceName = ResourceName
      End If
    End If

  End Sub


  ''' <summary>
  ''' The column number is updated only when GetLanguage returns a LanguagesRow. Unknown tags and
  ''' other ILanguage implementations are ignored.
  ''' </summary>
  Sub SetColumnNumber(IetfTag As String, ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
    Dim lLang As LanguagesRow

    lLang = TryCast(Me.GetLanguage(IetfTag), LanguagesRow)
    If lLang IsNot Nothing Then : lLang.ColumnNumber = ColumnNumber : End If

  End Sub


#End Region

  ''' <summary>
  ''' Comparison delegate for List.Sort, where the sign of the difference gives ascending ID order.
  ''' IDs 3 and 10 give -7, so 3 comes first.
  ''' </summary>
  Friend Shared Function CompareTranslationByStringID(x As ITranslation, y As ITranslation) As Integer
    Return x.ID - y.ID
  End Function

#Region "IProjectInfo Interface"

  ''' <summary>
  ''' Forwards the IProjectInfo call to the class's own TryCheckOut.
  ''' </summary>
  Private Sub TryCheckOut_projectinfo(VisStudioDTE As EnvDTE.DTE) Implements IProjectInfo.TryCheckOut
    TryCheckOut(VisStudioDTE)
  End Sub

  ''' <summary>
  ''' Looks up a property by its (Component, Name) key, and a row marked Deleted counts as absent.
  ''' Any other hit gets Detected set to True, so this lookup also changes the data.
  ''' </summary>
  Function FindProperty(Component As String, Name As String) As IControlProperty Implements IProjectInfo.FindProperty
    Dim lRtrn As PropertiesRow

    lRtrn = Me.Properties.FindByComponentName(Component, Name)
    If lRtrn IsNot Nothing Then
      If lRtrn.RowState = DataRowState.Deleted Then
        lRtrn = Nothing
      Else
        lRtrn.Detected = True
      End If
    End If

    Return lRtrn

  End Function

  Function PropertiesForComponent(Component As String) As System.Collections.Generic.ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForComponent
    ' Component is quote-escaped as in FindExistingStringId. Select returns a snapshot array of
    ' rows that are not deleted.
    Return Me.Properties.Select(String.Format("Component = '{0}'", Replace(Component, "'", "''")))
  End Function

  Function PropertiesForStringID(StringID As Integer) As System.Collections.Generic.ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForStringID
    Return Me.Properties.Select(String.Format("StringID = '{0}'", StringID))
  End Function

  ''' <summary>
  ''' Collects the distinct component names in the Properties table; the HashSet removes repeats.
  ''' Deleted rows are skipped because reading a field of a deleted row throws
  ''' DeletedRowInaccessibleException.
  ''' </summary>
  Function Components() As System.Collections.Generic.ICollection(Of String) Implements IProjectInfo.Components
    Dim lRtrn = New System.Collections.Generic.HashSet(Of String)
    For Each lPropRow As PropertiesRow In Me.Properties
      If lPropRow.RowState <> DataRowState.Deleted Then lRtrn.Add(lPropRow.Component)
    Next
    Return lRtrn
  End Function

  ''' <summary>
  ''' Has three outcomes, each logged. A missing attribute returns DefaultValue, and a NULL NumValue
  ''' returns False regardless of DefaultValue. Otherwise any nonzero number is True: NumValue 2
  ''' gives True and 0 gives False.
  ''' </summary>
  Function GetBooleanAttribute(Name As String, Optional ByVal DefaultValue As Boolean = False) As Boolean Implements IProjectInfo.GetBooleanAttribute
    Dim lAttr As GeneralAttributesRow

    lAttr = Me.GeneralAttributes.FindByName(Name)
    If lAttr Is Nothing Then
      _log.Log("Attribute {0} not present.", New Object() {Name})
      Return DefaultValue
    End If

    If lAttr.IsNumValueNull Then
      _log.Log("Attribute {0} is NULL.", New Object() {Name})
      Return False
    End If

    ' Assigning to the function name sets the return value, which the log line then reads back.
    GetBooleanAttribute = (lAttr.NumValue <> 0)
    _log.Log("Attribute {0} = {1}", New Object() {Name, GetBooleanAttribute})

  End Function

  ''' <summary>
  ''' Follows the pattern of GetBooleanAttribute. A missing attribute returns DefaultValue, NULL
  ''' returns 0, and otherwise NumValue is converted to Integer.
  ''' </summary>
  Function GetIntegerAttribute(Name As String, Optional ByVal DefaultValue As Integer = 0) As Integer Implements IProjectInfo.GetIntegerAttribute
    Dim lAttr As GeneralAttributesRow
    lAttr = Me.GeneralAttributes.FindByName(Name)
    If lAttr Is Nothing Then
      _log.Log("Attribute {0} not present.", New Object() {Name})
      Return DefaultValue
    End If

    If lAttr.IsNumValueNull Then
      _log.Log("Attribute {0} is NULL.", New Object() {Name})
      Return 0
    End If

    GetIntegerAttribute = lAttr.NumValue
    _log.Log("Attribute {0} = {1}", New Object() {Name, GetIntegerAttribute})

  End Function

  ''' <summary>
  ''' A missing attribute returns DefaultValue and a NULL TextValue returns the empty string;
  ''' otherwise TextValue is returned. NumValue is not consulted.
  ''' </summary>
  Function GetStringAttribute(Name As String, Optional ByVal DefaultValue As String = "") As String Implements IProjectInfo.GetStringAttribute
    Dim lAttr As GeneralAttributesRow
    lAttr = Me.GeneralAttributes.FindByName(Name)
    If lAttr Is Nothing Then
      _log.Log("Attribute {0} not present.", New Object() {Name})
      Return DefaultValue
    End If

    If lAttr.IsTextValueNull Then
      _log.Log("Attribute {0} is NULL.", New Object() {Name})
      Return ""
    End If

    GetStringAttribute = lAttr.TextValue
    _log.Log("Attribute {0} = {1}", New Object() {Name, GetStringAttribute})

  End Function

  ''' <summary>
  ''' Copies each IgnoredModules row's module name into a new list.
  ''' </summary>
  Private Function IgnoredModuleNames() As ICollection(Of String) Implements IProjectInfo.IgnoredModuleNames
    Return Me.IgnoredModules.Select(Function(r) r.ModuleName).ToList()
  End Function

  ''' <summary>
  ''' Primary-key lookup on ModuleName that only tests membership and changes no data.
  ''' </summary>
  Function IsIgnoredModule(ModuleName As String) As Boolean Implements IProjectInfo.IsIgnoredModule
    If Me.IgnoredModules.FindByModuleName(ModuleName) Is Nothing Then
      Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' Builds the same names as IgnoredModuleNames but in a HashSet, so repeated names collapse into
  ''' one.
  ''' </summary>
  Private Function IgnoredModules_projectinfo() As ICollection(Of String)
    Dim lRtrn = New System.Collections.Generic.HashSet(Of String)
    For Each lPropRow As MdbTranslationStore.IgnoredModulesRow In Me.IgnoredModules
      lRtrn.Add(lPropRow.ModuleName)
    Next
    Return lRtrn
  End Function

#End Region

#Region "Convert Database"

  ''' <summary>
  ''' Runs the schema upgrade. The uniqueness check comes first, before the version is read, so it
  ''' applies to databases of every version. A missing DatabaseVersion row counts as version 0,
  ''' which runs every converter.
  ''' </summary>
  Private Sub CheckDatabaseVersion()
    Dim lDbVersNum As Integer
    Dim lExisting As Boolean
    Dim lCmd As System.Data.OleDb.OleDbCommand
    Dim lRdr As System.Data.OleDb.OleDbDataReader
    Dim lSql As String

    Me.CheckFor_UniqueLanguageString_Constraint()
    lDbVersNum = 0
    ' Reads straight from the database over the OleDb connection, not from the DataSet tables.
    lCmd = New System.Data.OleDb.OleDbCommand("SELECT NumValue FROM GeneralAttributes WHERE NAME='DatabaseVersion'",
                                              Me.mPdbAdoNetConnection
                                             )
    lRdr = lCmd.ExecuteReader
    ' HasRows decides later whether the new version is stored with UPDATE or INSERT. Only the
    ' first row is read.
    lExisting = lRdr.HasRows
    If lExisting Then
      lRdr.Read()
      lDbVersNum = CInt(lRdr.Item("NumValue"))
    End If
    lRdr.Close()

    _log.Log("Checking database version. Current version = " & lDbVersNum)

    ' Each step runs when the stored version is below its threshold. All steps newer than the
    ' stored version therefore run, oldest first, and later steps can rely on columns that earlier
    ' ones added. For version 16 the steps from 16_to_17 through 25_to_26 run; for version 26 none
    ' run.
    If lDbVersNum < 4 Then ConvertDbFormat_3_to_4()
    If lDbVersNum < 7 Then ConvertDbFormat_6_to_7()
    If lDbVersNum < 8 Then ConvertDbFormat_7_to_8()
    If lDbVersNum < 10 Then ConvertDbFormat_9_to_10()
    If lDbVersNum < 13 Then ConvertDbFormat_12_to_13()
    ' This step and the next share the threshold of 15, so they always run together.
    If lDbVersNum < 15 Then ConvertDbFormat_13_to_14()
    If lDbVersNum < 15 Then ConvertDbFormat_14_to_15()
    If lDbVersNum < 16 Then ConvertDbFormat_15_to_16()
    If lDbVersNum < 17 Then ConvertDbFormat_16_to_17()
    If lDbVersNum < 18 Then ConvertDbFormat_17_to_18()
    If lDbVersNum < 19 Then ConvertDbFormat_18_to_19()
    If lDbVersNum < 20 Then ConvertDbFormat_19_to_20()
    If lDbVersNum < 21 Then ConvertDbFormat_20_to_21()
    If lDbVersNum < 22 Then ConvertDbFormat_21_to_22()
    If lDbVersNum < 24 Then ConvertDbFormat_23_to_24()
    If lDbVersNum < 25 Then ConvertDbFormat_24_to_25()
    If lDbVersNum < 26 Then ConvertDbFormat_25_to_26()

    ' After the steps, the version is written as 26 in both NumValue and TextValue. The existing
    ' row is updated, or a new one is inserted if none was found.
    If lExisting Then
      lSql = String.Format("UPDATE GeneralAttributes SET NumValue={0}, TextValue='{0}' WHERE NAME='DatabaseVersion'", 26)
    Else
      lSql = String.Format("INSERT INTO GeneralAttributes ( Name, TextValue, NumValue ) Values ( 'DatabaseVersion', '{0}', {0} )", 26)
    End If

    lCmd = New System.Data.OleDb.OleDbCommand(lSql, Me.mPdbAdoNetConnection)
    lCmd.ExecuteNonQuery()

  End Sub

  ''' <summary>
  ''' Reduces every (StringID, LanguageID) pair in GeneralTexts to a single row, then adds the
  ''' UniqueLanguageString constraint. Adding the constraint first would fail while duplicates
  ''' remain.
  ''' </summary>
  Private Sub CheckFor_UniqueLanguageString_Constraint()
    Dim lExisting As Boolean
    Dim lTbl As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand
    Dim lStrID As Integer
    Dim lLangId As Integer

    ' The restriction array matches Table_Constraints on table name GeneralTexts and type UNIQUE,
    ' leaving catalog, schema and constraint name open. Any unique constraint on that table
    ' therefore counts as present and skips the whole cleanup.
    lTbl = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Table_Constraints, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, "GeneralTexts", "UNIQUE"})
    If lTbl.Rows.Count > 0 Then lExisting = True
    lTbl.Dispose()

    If lExisting = False Then
      ' Lists each duplicated pair once with its count, largest groups first.
      lCmd = New System.Data.OleDb.OleDbCommand(
        "   SELECT StringID,                       LanguageID,                     Count(*) As CNT            FROM GeneralTexts           GROUP BY LanguageID, Stringid     HAVING COUNT(*) > 1           ORDER BY COUNT(*) DESC         ",
        Me.mPdbAdoNetConnection
      )
      Dim lRdr As System.Data.OleDb.OleDbDataReader = lCmd.ExecuteReader
      While lRdr.Read
        lStrID = CInt(lRdr.Item("StringID"))
        lLangId = CInt(lRdr.Item("LanguageID"))
        lCmd = New System.Data.OleDb.OleDbCommand("SELECT * " &
          "  FROM GeneralTexts " &
          " WHERE StringID = " & lStrID &
          "   AND LanguageID = " & lLangId &
          "", Me.mPdbAdoNetConnection
        )
        Dim lAdap As New System.Data.OleDb.OleDbDataAdapter(lCmd)
        Dim lTbl2 As New DataTable
        ' Fill loads every copy of the pair as Unchanged rows; three copies of (42, 7) give three
        ' rows.
        lAdap.Fill(lTbl2)
        ' Removing from the end keeps the lower indices valid. RemoveAt drops rows from the
        ' DataTable without marking them Deleted, so the adapter later issues no DELETE for them.
        ' Only row 0 is kept, which is whichever copy the query returned first.
        For lIdx = lTbl2.Rows.Count - 1 To 1 Step -1
          lTbl2.Rows.RemoveAt(lIdx)
        Next
        ' No key tells the rows of a pair apart, so all of them are deleted and the one left in
        ' lTbl2 is inserted again.
        lCmd = New System.Data.OleDb.OleDbCommand("DELETE FROM GeneralTexts WHERE StringID = ? AND LanguageID = ?", Me.mPdbAdoNetConnection)
        ' OleDb binds parameters by position to the ? markers, so they must be added in this
        ' order; their names are ignored.
        lCmd.Parameters.AddWithValue("@StringID", lStrID)
        lCmd.Parameters.AddWithValue("@LanguageID", lLangId)
        lCmd.ExecuteNonQuery()
        ' SetAdded turns the surviving row into an Added row so that Update inserts it. SetAdded
        ' requires an Unchanged row, which Fill provides.
        lTbl2.Rows(0).SetAdded()
        ' The command builder derives the INSERT from the SELECT * columns. Bracket quoting stops
        ' column names that clash with reserved words from breaking the statement.
        lAdap.InsertCommand = (New System.Data.OleDb.OleDbCommandBuilder(lAdap) With {.QuotePrefix = "[", .QuoteSuffix = "]"}).GetInsertCommand()
        lAdap.Update(lTbl2)
      End While
      lRdr.Close()
      lRdr = Nothing
      lCmd.Dispose()
      lCmd = Nothing
      ' Runs only after every pair has been reduced to one row, so the constraint can be created.
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralTexts " &
        "ADD Constraint UniqueLanguageString UNIQUE ( StringID, LanguageID )",
        Me.mPdbAdoNetConnection
      )
      lCmd.ExecuteNonQuery()

    End If

  End Sub

  ''' <summary>
  ''' Like the other column-adding steps, it first asks the schema whether the column exists; the
  ''' restrictions are catalog, schema, table and column. Running it on a database that already has
  ''' the column changes nothing.
  ''' </summary>
  Private Sub ConvertDbFormat_3_to_4()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Properties", "Selected"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties ADD COLUMN Selected BIT DEFAULT 1 NOT NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub

  ''' <summary>
  ''' Adds the Properties.ResourceName column that ConvertDbFormat_9_to_10 later resizes. That step
  ''' can rely on it because the steps run in ascending order.
  ''' </summary>
  Private Sub ConvertDbFormat_6_to_7()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_6_to_7")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Properties", "ResourceName"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties ADD COLUMN ResourceName varchar(255) NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub

  ''' <summary>
  ''' Adds Properties.Hidden with default 0, only when the column is absent.
  ''' </summary>
  Private Sub ConvertDbFormat_7_to_8()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_7_to_8")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Properties", "Hidden"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties ADD COLUMN Hidden BIT DEFAULT 0 NOT NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub

  ''' <summary>
  ''' Rebuilds Properties.Name and Properties.ResourceName as varchar(255) when the schema reports a
  ''' shorter maximum length. Each column's type is changed in several steps: its values are copied
  ''' to a temporary column, the column is dropped and added again, the values are copied back and
  ''' the temporary column is dropped.
  ''' </summary>
  Private Sub ConvertDbFormat_9_to_10()

    'so I screwed up, in the schema which I made at the same time I made the data,
    ' Property.Name and .ResourceName were INTERNALLY versions of a memo field (they were larger than 255)
    ' So now I have to fix that
    _log.Log("ConvertDbFormat_9_to_10")

    Dim lSchm As DataTable = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Properties", "Name"})
    ' Rows(0) expects the Name column to exist. The comparison is late-bound against the schema's
    ' CHARACTER_MAXIMUM_LENGTH value.
    If lSchm.Rows(0).Item("CHARACTER_MAXIMUM_LENGTH") < 255 Then

      Dim lCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "ADD COLUMN TempName varchar(255) NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      lCmd = New System.Data.OleDb.OleDbCommand("UPDATE Properties SET TempName = Name", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      Try
        ' The index on Name is dropped first because a column still used by an index cannot be
        ' dropped. If the index is missing, the error is ignored.
        lCmd = New System.Data.OleDb.OleDbCommand("DROP INDEX Name ON Properties", Me.mPdbAdoNetConnection)
        lCmd.ExecuteNonQuery()
      Catch ex As Exception

      End Try

      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "DROP COLUMN Name", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "ADD COLUMN Name varchar(255) NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      lCmd = New System.Data.OleDb.OleDbCommand("UPDATE Properties SET Name = TempName", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "DROP COLUMN TempName", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      ' Recreates the index dropped above, now on the new Name column.
      lCmd = New System.Data.OleDb.OleDbCommand("CREATE INDEX Name ON Properties(Name)", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

    End If


    Dim lSchm2 As DataTable = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Properties", "ResourceName"})
    ' ResourceName exists here because ConvertDbFormat_6_to_7 runs earlier. Unlike Name, it has no
    ' index to drop and recreate.
    If lSchm2.Rows(0).Item("CHARACTER_MAXIMUM_LENGTH") < 255 Then

      Dim lCmd2 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "ADD COLUMN TempResourceName varchar(255) NULL", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

      lCmd2 = New System.Data.OleDb.OleDbCommand("UPDATE Properties SET TempResourceName = ResourceName", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

      lCmd2 = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "DROP COLUMN ResourceName", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

      lCmd2 = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "ADD COLUMN ResourceName varchar(255) NULL", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

      lCmd2 = New System.Data.OleDb.OleDbCommand("UPDATE Properties SET ResourceName = TempResourceName", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

      lCmd2 = New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties " & _
                                 "DROP COLUMN TempResourceName", Me.mPdbAdoNetConnection)
      lCmd2.ExecuteNonQuery()

    End If

  End Sub

  ''' <summary>
  ''' Gives every language an IETF tag and then makes tags unique.
  ''' </summary>
  Private Sub ConvertDbFormat_12_to_13()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_12_to_13")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Languages", "IetfLanguageTag"})
    If lSchm.Rows.Count = 0 Then
      ' The 'x-ML' default fills the new NOT NULL column for existing rows until each value is
      ' overwritten below.
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE Languages ADD COLUMN IetfLanguageTag varchar(50) Default 'x-ML' NOT NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

      Dim lIetfTmp As String
      Dim lLangID As Integer
      Dim lUnknownTagNumber As Integer = 1

      lCmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM Languages", Me.mPdbAdoNetConnection)
      Dim lAdap As New System.Data.OleDb.OleDbDataAdapter(lCmd)
      Dim lTbl As New DataTable
      lAdap.Fill(lTbl)
      For Each lRow As DataRow In lTbl.Rows
        lLangID = CInt(lRow("LanguageID"))
        Try
          ' LanguageID is treated as an LCID. CultureInfo throws for values it does not recognise,
          ' and the fallback then numbers placeholders in sequence. Two unknown IDs become x-ML1
          ' and x-ML2, so they never share a tag.
          lIetfTmp = (New System.Globalization.CultureInfo(lLangID)).Name
        Catch ex As Exception
          lIetfTmp = "x-ML" & lUnknownTagNumber
          lUnknownTagNumber += 1
        End Try
        ' The tag is quote-escaped because it is placed inside a SQL string literal.
        Dim lCmd2 = New System.Data.OleDb.OleDbCommand(String.Format(
                    "UPDATE Languages SET IetfLanguageTag = '{0}' WHERE LanguageID = {1}",
                    lIetfTmp.Replace("'", "''"), lLangID), Me.mPdbAdoNetConnection
                )
        lCmd2.ExecuteNonQuery()

      Next

      ' Created only after every row has its own tag. While rows still shared the 'x-ML' default,
      ' the unique index could not be built.
      lCmd = New System.Data.OleDb.OleDbCommand("CREATE UNIQUE INDEX UniqueIetfLanguageTag ON Languages(IetfLanguageTag)", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()

    End If


  End Sub

  ''' <summary>
  ''' Drops four obsolete tables. Each DROP has its own Try, so a table that is already gone raises
  ''' an ignored error without stopping the remaining drops.
  ''' </summary>
  Private Sub ConvertDbFormat_13_to_14()
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_13_to_14")

    ' Originally code I had written to scan project for references to existing stringid and langIDs.
    ' I  need to remove, but can't remove from project until
    ' I remove from here too! (since .mdb table exists as long as project is open
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("DROP TABLE SourceScanResults", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try

    ' Same Reason
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("DROP TABLE ControlsScanResults", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try

    ' Originally a cache of all bitmaps for toolboxes scanned -- to speed up RAD development
    ' (See CopyFormOrControl & CopyComponent Class in ctlEditTextForm.vb)
    ' Delete from UpdateSourceScanResults.vb BuildControlProperties()
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("DROP TABLE ToolboxBitmapCache", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try


    ' Another cache to speed up scanning
    ' Originally a cache of all properties so if a control was place on a form twice, it wouldn't have
    ' to be scanned twice. Have decided that scanning is not slow enough to merit cache.
    ' Delete from modScanUserControls.vb CacheScanResults_CreateComponentInfo
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("DROP TABLE ComponentInfoCache", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try


  End Sub

  Private Sub ConvertDbFormat_14_to_15()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_14_to_15")

    ' Adds the Comment column that SetComment writes, only when it is missing.
    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralIds", "Comment"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIds ADD COLUMN Comment MEMO NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    End If

    'Need to drop SourceCodeString becuase I set it it to UNIQUE early in dB design
    '  Then I use it to hold invalid of stringLiteral which sometimes dups the empty string 
    'Suprise!
    ' Do after dropping SourceCodeString because
    ' (1) if DontTranslate was not dropped first, it will report column in use by another database object
    ' (2) there is an outside chance that the SourceCodeString column deletion will fail for some reason
    '       and we would be stuck with the column
    '     becuase the next time around then we would get 'Column already exists'
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs DROP COLUMN SourceCodeString", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try

    ' As with SourceCodeString, a missing column makes the DROP fail and the error is ignored.
    Try
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs DROP COLUMN DontTranslate", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try


  End Sub

  ''' <summary>
  ''' Adds GeneralIds.ResourceName, the column SetResourceName writes, as a unique 255-character
  ''' text column when it is absent.
  ''' </summary>
  Private Sub ConvertDbFormat_15_to_16()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_15_to_16")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralIds", "ResourceName"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs ADD COLUMN ResourceName Text(255) UNIQUE", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub

  ''' <summary>
  ''' The check is inverted here: the step removes ContainsLineBreak only if the schema still lists
  ''' it.
  ''' </summary>
  Private Sub ConvertDbFormat_16_to_17()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_16_to_17")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralIds", "ContainsLineBreak"})
    If lSchm.Rows.Count > 0 Then
      'NOTE: This code will probably never be run, as I added ContainsLineBreak
      ' to the same Database version as LanguageLiteral stringID & DontTranslateFlag
      ' and I separate all of those out later -- before this test
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs DROP COLUMN ContainsLineBreak", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub


  ''' <summary>
  ''' Adds GeneralTexts.Status with default 0, the column that CountForStatus and
  ''' CountForStatusAndNotLang filter on.
  ''' </summary>
  Private Sub ConvertDbFormat_17_to_18()
    Dim lSchm As DataTable
    Dim lCmd As System.Data.OleDb.OleDbCommand

    _log.Log("ConvertDbFormat_17_to_18")

    lSchm = Me.mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralTexts", "Status"})
    If lSchm.Rows.Count = 0 Then
      lCmd = New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralTexts ADD COLUMN Status TINYINT DEFAULT 0 NOT NULL", Me.mPdbAdoNetConnection)
      lCmd.ExecuteNonQuery()
      lCmd.Connection = Nothing
      lCmd.Dispose()
    End If

  End Sub

#End Region

End Class
