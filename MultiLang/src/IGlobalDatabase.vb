''' <summary>
''' The global translation database as the add-in uses it, whatever the back end: GlobalDatabase (OLE DB / Access),
''' GdbSqlCompact (SQL Server Compact) and GdbSqlite (SQLite) implement it. modGlobal.gdb holds the open one.
''' </summary>
Public Interface IGlobalDatabase

    ''' <summary>
    ''' Each property exposes one table as a typed interface, and the functions below use the same
    ''' table names as prefixes. Every table has a Fill function, GetData functions exist only for
    ''' GeneralIds and GeneralTexts, and Update functions exist only for Languages, GeneralTexts and
    ''' Words.
    ''' </summary>
    ReadOnly Property Languages As IGdbLanguages
    ReadOnly Property GeneralIds As IGdbGeneralIds
    ReadOnly Property GeneralTexts As IGdbGeneralTexts
    ReadOnly Property GeneralTextsNeutral As IGdbGeneralTextsNeutral
    ReadOnly Property Words As IGdbWords
    ReadOnly Property TranslationMemory As IGdbTranslationMemory

    ''' <summary>
    ''' State reports a System.Data ConnectionState value, such as Open or Closed, so callers can
    ''' test the connection before filling any table.
    ''' </summary>
    Sub Open(ConnectionString As String)
    Sub Close()
    ReadOnly Property State As ConnectionState
    ReadOnly Property ConnectionString As String

    ''' <summary>
    ''' Each Fill function takes only key values, and for some a text to match, and returns an
    ''' Integer. The GetData variants return a table interface instead of a count.
    ''' </summary>
    Function Languages_Fill() As Integer
    Function Languages_Update(LangRow As IGdbLanguagesRow) As Integer

    Function GeneralIds_Fill() As Integer
    Function GeneralIds_FillByStringID(StringID As Integer) As Integer
    Function GeneralIds_GetDataByStringID(StringID As Integer) As IGdbGeneralIds

    Function GeneralTexts_Fill() As Integer
    Function GeneralTexts_FillByLanguageID(LanguageID As Integer) As Integer
    Function GeneralTexts_FillByLanguageIDAndText(LanguageID As Integer, LanguageText As String) As Integer
    Function GeneralTexts_FillByLanguageIDPreferredOnlyOrdered(LanguageID As Integer) As Integer
    Function GeneralTexts_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer
    Function GeneralTexts_FillByStringID(StringID As Integer) As Integer
    Function GeneralTexts_FillByStringIDOrdered(StringID As Integer) As Integer
    Function GeneralTexts_FillByStringIDAndLanguageID(StringID As Integer, LanguageID As Integer) As Integer
    Function GeneralTexts_FillByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As Integer
    Function GeneralTexts_FillByTextID(TextID As Integer) As Integer
    Function GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As IGdbGeneralTexts
    Function GeneralTexts_GetDataByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As IGdbGeneralTexts
    ''' <summary>
    ''' The arguments come in LanguageID, StringID order, the reverse of the order in the function
    ''' name, so positional calls must pass them that way round.
    ''' </summary>
    Function GeneralTexts_GetCountForStringIDAndLanguageID(LanguageID As Integer, StringID As Integer) As Integer
    Function GeneralTexts_GetMaxTextID() As Integer
    ''' <summary>
    ''' There are three overloads: no argument, a single row, or a whole IGdbGeneralTexts table. A
    ''' bare Nothing converts to both the row type and the table type, so passing it without a cast
    ''' leaves no single best overload.
    ''' </summary>
    Function GeneralTexts_Update() As Integer
    Function GeneralTexts_Update(TextRow As IGdbGeneralTextsRow) As Integer
    Function GeneralTexts_Update(TextTab As IGdbGeneralTexts) As Integer

    Function GeneralTextsNeutral_FillByStringID(StringID As Integer) As Integer
    Function GeneralTextsNeutral_FillByStringIDPreferredOnly(StringID As Integer) As Integer
    Function GeneralTextsNeutral_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer

    ''' <summary>
    ''' The word list is a HashSet, so each word is passed once however often it occurs in the text,
    ''' and the set gives no fixed order.
    ''' </summary>
    Function Words_FillByNeutralIdAndWordList(NeutralId As Integer, WordList As HashSet(Of String)) As Integer
    Function Words_Update() As Integer

    ''' <summary>
    ''' The word IDs are the WordID values of IGdbWordsRow. Because they come as a HashSet, each ID
    ''' is sent once.
    ''' </summary>
    Function TranslationMemory_FillByNeutralIDsAndWordList(OldNeutralId As Integer, NewNeutralId As Integer, WordIdList As HashSet(Of Integer)) As Integer

    ''' <summary>
    ''' The row it returns has the IGdbLanguagesRow type that SaveString and RemoveLanguage take.
    ''' </summary>
    Function AddCultureInfoToGlobalDb(NewCi As System.Globalization.CultureInfo) As IGdbLanguagesRow
    Function NewStringId(OriginalLanguageID As Integer) As Integer
    Sub AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As System.Globalization.CultureInfo, TextID As Integer)
    ''' <summary>
    ''' StringID and TextID are ByRef, so the implementation can write values back into the caller's
    ''' variables. If a literal or an expression is passed, it is copied into a temporary, and any
    ''' value written back is lost.
    ''' </summary>
    Sub SaveString(ByRef StringID As Integer, ByRef TextID As Integer, LangRow As IGdbLanguagesRow, NewText As String)
    Sub RemoveLanguage(lr As IGdbLanguagesRow)
    ''' <summary>
    ''' Runs asynchronously and yields a Windows Forms DialogResult. Callers must await the task, or
    ''' read its Result, to learn that value, and an exception inside the task only surfaces there.
    ''' </summary>
    Function RemoveStringAsync(StringID As Integer) As System.Threading.Tasks.Task(Of DialogResult)
    Function GetUsedStringIDs() As List(Of Integer)

End Interface

''' <summary>The Languages table of a global database.</summary>
Public Interface IGdbLanguages
    Inherits IEnumerable
    ''' <summary>
    ''' Count and Item give typed rows by position, Rows exposes a System.Data DataRowCollection,
    ''' and Select takes a DataTable filter expression; the other table interfaces repeat this
    ''' shape. The inherited IEnumerable is non-generic, so For Each yields Object, and typed code
    ''' must cast or use Item.
    ''' </summary>
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbLanguagesRow
    ReadOnly Property Rows As DataRowCollection
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbLanguagesRow()
    ''' <summary>
    ''' Every column is a parameter, and ColumnNumber and PreferredSize are plain Integers that
    ''' cannot carry null. To store a null there, add the row and then call the matching Set...Null
    ''' method on it.
    ''' </summary>
    Function AddLanguagesRow(LanguageID As Integer, LanguageName As String, NeutralID As Integer, ColumnNumber As Integer, PreferredFont As String, PreferredSize As Integer, IetfLanguageTag As String) As IGdbLanguagesRow
    Function FindByLanguageID(LanguageID As Integer) As IGdbLanguagesRow
    Function FindByIetfTag(IetfTag As String) As IGdbLanguagesRow
    Sub SaveSelected()
    Sub RestoreSelected()
End Interface

Public Interface IGdbLanguagesRow
    Property LanguageID As Integer
    Property LanguageName As String
    Property NeutralID As Integer
    Property ColumnNumber As Integer
    Property PreferredFont As String
    Property PreferredSize As Integer
    Property IetfLanguageTag As String
    Property Selected As Boolean
    ''' <summary>
    ''' Each Is...Null / Set...Null pair covers a column that the typed property cannot show as
    ''' null, since Integer has no null value. Test Is...Null before trusting the property's value.
    ''' </summary>
    Function IsColumnNumberNull() As Boolean
    Sub SetColumnNumberNull()
    Function IsPreferredFontNull() As Boolean
    Sub SetPreferredFontNull()
    Function IsPreferredSizeNull() As Boolean
    Sub SetPreferredSizeNull()
End Interface

''' <summary>The GeneralIds table: one row per string, with the language it was first written in.</summary>
Public Interface IGdbGeneralIds
    Inherits IEnumerable
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbGeneralIdsRow
    ReadOnly Property Rows As DataRowCollection
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbGeneralIdsRow()
    Function FindByStringID(StringID As Integer) As IGdbGeneralIdsRow
End Interface

Public Interface IGdbGeneralIdsRow
    Property StringID As Integer
    Property OriginalLanguage As Integer
    ''' <summary>
    ''' LanguagesRow and GeneralTextsNeutralRow sit next to the OriginalLanguage key, so a row can
    ''' be followed to its language and its neutral text directly.
    ''' </summary>
    Property LanguagesRow As IGdbLanguagesRow
    Property GeneralTextsNeutralRow As IGdbGeneralTextsNeutralRow
    Function IsOriginalLanguageNull() As Boolean
    Sub SetOriginalLanguageNull()
End Interface

''' <summary>The GeneralTexts table: the text of a string in one language.</summary>
Public Interface IGdbGeneralTexts
    Inherits IEnumerable
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbGeneralTextsRow
    ReadOnly Property Rows As DataRowCollection
    ReadOnly Property MaxTextLength As Integer
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbGeneralTextsRow()
    Function FindByTextID(TextID As Integer) As IGdbGeneralTextsRow
    ''' <summary>
    ''' Takes parent rows rather than IDs for the string and the language, so the caller must
    ''' already hold those rows, for example from FindByStringID and FindByLanguageID.
    ''' </summary>
    Function AddGeneralTextsRow(parentGeneralIdsRow As IGdbGeneralIdsRow, parentLanguagesRow As IGdbLanguagesRow, LanguageText As String, AcceleratorPosition As Integer, PreferredTranslation As Boolean) As IGdbGeneralTextsRow
End Interface

Public Interface IGdbGeneralTextsRow
    Property TextID As Integer
    Property StringID As Integer
    Property LanguageID As Integer
    Property LanguageText As String
    ''' <summary>
    ''' TextWithAccelerator is read-only while LanguageText and AcceleratorPosition can be set, so
    ''' the text is changed through those two.
    ''' </summary>
    ReadOnly Property TextWithAccelerator As String
    Property AcceleratorPosition As Integer
    Property PreferredTranslation As Boolean
    Property GeneralIdsRow As IGdbGeneralIdsRow
    Property LanguagesRow As IGdbLanguagesRow
    Property GeneralTextsNeutralRow As IGdbGeneralTextsNeutralRow
    Function IsAcceleratorPositionNull() As Boolean
    Sub SetAcceleratorPositionNull()
    Sub DeleteMe()
End Interface

''' <summary>GeneralTexts joined with Languages: each text with the neutral language it belongs to.</summary>
Public Interface IGdbGeneralTextsNeutral
    Inherits IEnumerable
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbGeneralTextsNeutralRow
    ReadOnly Property Rows As DataRowCollection
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbGeneralTextsNeutralRow()
End Interface

Public Interface IGdbGeneralTextsNeutralRow
    Property TextID As Integer
    Property StringID As Integer
    Property LanguageID As Integer
    Property LanguageText As String
    ''' <summary>
    ''' Has the same text columns as IGdbGeneralTextsRow plus NeutralID, but no parent-row
    ''' properties. IGlobalDatabase has no Update for this table, so changes to these rows have no
    ''' save path in the interface.
    ''' </summary>
    ReadOnly Property TextWithAccelerator As String
    Property AcceleratorPosition As Integer
    Property PreferredTranslation As Boolean
    Property NeutralID As Integer
    Function IsAcceleratorPositionNull() As Boolean
    Sub SetAcceleratorPositionNull()
End Interface

''' <summary>The word index: every word of the stored texts, per neutral language.</summary>
Public Interface IGdbWords
    Inherits IEnumerable
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbWordsRow
    ReadOnly Property Rows As DataRowCollection
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbWordsRow()
End Interface

Public Interface IGdbWordsRow
    Property WordID As Integer
    ''' <summary>
    ''' Ignored is a flag set on each word row, and Words_Update is the only save function
    ''' IGlobalDatabase offers for this table.
    ''' </summary>
    Property NeutralLanguageID As Integer
    Property WordText As String
    Property Ignored As Boolean
End Interface

''' <summary>Pairs of texts (original and target language) that share an indexed word.</summary>
Public Interface IGdbTranslationMemory
    Inherits IEnumerable
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(index As Integer) As IGdbTranslationMemoryRow
    ReadOnly Property Rows As DataRowCollection
    Sub Clear()
    Function [Select](filterExpression As String) As IGdbTranslationMemoryRow()
End Interface

Public Interface IGdbTranslationMemoryRow
    ''' <summary>
    ''' Every property is ReadOnly and IGlobalDatabase has no TranslationMemory update, so these
    ''' rows are only read after TranslationMemory_FillByNeutralIDsAndWordList.
    ''' </summary>
    ReadOnly Property TextID As Integer
    ReadOnly Property StringID As Integer
    ReadOnly Property WordID As Integer
    ReadOnly Property WordText As String
    ReadOnly Property OriginalText As String
    ReadOnly Property TargetText As String
End Interface
