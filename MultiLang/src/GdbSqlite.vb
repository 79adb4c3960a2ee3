' Keeps a typed DataSet of the global database in step with its SQLite file. InitGdb binds every
' table adapter to one shared connection and must run before any member that uses an adapter.
' After that, the IGlobalDatabase members forward fills, queries and updates to those adapters.
' SaveString is the main write path: it strips the accelerator from a text, stores the text in
' GeneralTexts and passes it to AddWordIndex, which splits it into words, reuses or adds Words
' rows and links them to the text through WordMap. Languages are added from CultureInfo objects
' and removed together with their texts and word links. Format upgrades run in version order and
' record the reached version in GeneralAttributes.
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports MultiLang.GlobalDatabaseUI
Imports MultiLangServices

Partial Public Class GdbSqlite
    Inherits System.Data.DataSet
    Implements IGlobalDatabase

#Region "Operations on global database"

    ''WORKAROUND
    'If a GdbTranslation object exists on the Form level, then whenever Visual studio re-creates
    'the form, it also re-creates the Gdb object and calls the sub New() function 
    ''Similarly, we cannot create its Connection object in the priovate sub New() variable
    'Insteaqd we use InitGdb() to initialize the different objects
    Public Function InitGdb(gdbnet As SQLiteConnection) As Boolean
        ' The connection is stored first because each adapter below is bound to mConnection. Only
        ' Languages and GeneralAttributes are filled here; the other tables are filled later by
        ' the query methods. Every call that completes returns True, and failures surface as
        ' exceptions.
        mConnection = gdbnet

        mAdapterLanguages = New GdbSqliteTableAdapters.LanguagesTableAdapter
        mAdapterLanguages.Connection = mConnection
        ' Languages must be loaded before RestoreSelected below and before
        ' AddCultureInfoToGlobalDb searches it for existing tags and IDs.
        mAdapterLanguages.Fill(Languages)

        mAdapterGeneralTexts = New GdbSqliteTableAdapters.GeneralTextsTableAdapter
        mAdapterGeneralTexts.Connection = mConnection

        mAdapterGeneralTextsNeutral = New GdbSqliteTableAdapters.GeneralTextsNeutralTableAdapter
        mAdapterGeneralTextsNeutral.Connection = mConnection

        mAdapterGeneralIds = New GdbSqliteTableAdapters.GeneralIdsTableAdapter
        mAdapterGeneralIds.Connection = mConnection

        mAdapterWords = New GdbSqliteTableAdapters.WordsTableAdapter
        mAdapterWords.Connection = mConnection

        mAdapterWordMap = New GdbSqliteTableAdapters.WordMapTableAdapter
        mAdapterWordMap.Connection = mConnection

        mAdapterGeneralAttributes = New GdbSqliteTableAdapters.GeneralAttributesTableAdapter
        mAdapterGeneralAttributes.Connection = mConnection
        mAdapterGeneralAttributes.Fill(GeneralAttributes)

        ' Runs only after the Languages fill above, so it works on the stored language rows.
        Languages.RestoreSelected()

        Return True
    End Function

    ''Old interface: Internal fields

#Region "Convert from old interface"

    ''' <summary>
    ''' These Private members can be reached only through IGlobalDatabase. Each one forwards to the
    ''' matching typed adapter, fills the shared table of this DataSet and returns the adapter's
    ''' result, which is normally the number of rows loaded.
    ''' </summary>
    Private Function GeneralTexts_FillByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDAndLanguageIDAndText
        Return AdapterGeneralTexts.FillByStringIDAndLanguageIDAndText(GeneralTexts, StringID, LanguageID, LanguageText)
    End Function

    Private Function GeneralTexts_FillByLanguageIDPreferredOnlyOrdered(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageIDPreferredOnlyOrdered
        Return AdapterGeneralTexts.FillByLanguageIDPreferredOnlyOrdered(GeneralTexts, LanguageID)
    End Function

    Private Function GeneralTexts_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByNeutralIDAndText
        Return AdapterGeneralTexts.FillByNeutralIDAndText(GeneralTexts, NeutralID, LanguageText)
    End Function

    Private Function GeneralTexts_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringID
        Return AdapterGeneralTexts.FillByStringID(GeneralTexts, StringID)
    End Function

    Private Function GeneralTexts_FillByLanguageID(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageID
        Return AdapterGeneralTexts.FillByLanguageID(GeneralTexts, LanguageID)
    End Function

    Private Function GeneralTexts_FillByStringIDOrdered(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDOrdered
        Return AdapterGeneralTexts.FillByStringIDOrdered(GeneralTexts, StringID)
    End Function

    Private Function GeneralTexts_FillByTextID(TextID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByTextID
        Return AdapterGeneralTexts.FillByTextID(GeneralTexts, TextID)
    End Function

    ''' <summary>
    ''' Unlike the Fill variants, the GetData variants return a new table and leave the shared
    ''' GeneralTexts table untouched.
    ''' </summary>
    Private Function GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByStringIDAndLanguageIDAndText
        Return AdapterGeneralTexts.GetDataByStringIDAndLanguageIDAndText(StringID, LanguageID, LanguageText)
    End Function

    Private Function GeneralTexts_GetDataByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByNeutralIDAndText
        Return AdapterGeneralTexts.GetDataByNeutralIDAndText(NeutralID, LanguageText)
    End Function

    Private Function GeneralTexts_GetCountForStringIDAndLanguageID(LanguageID As Integer, StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_GetCountForStringIDAndLanguageID
        Return AdapterGeneralTexts.GetCountForStringIDAndLanguageID(LanguageID, StringID)
    End Function

    ''' <summary>
    ''' DirectCast requires the row to be this DataSet's GeneralTextsRow. Passing any other
    ''' IGdbGeneralTextsRow implementation throws InvalidCastException. The table overload below has
    ''' the same requirement.
    ''' </summary>
    Private Function GeneralTexts_Update(TextRow As IGdbGeneralTextsRow) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(DirectCast(TextRow, GeneralTextsRow))
    End Function

    Private Function GeneralTexts_Update(TextTab As IGdbGeneralTexts) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(DirectCast(TextTab, GeneralTextsDataTable))
    End Function

    ''' <summary>
    ''' Writes every pending change in the shared GeneralTexts table, such as rows added or edited
    ''' after one of the Fill calls above.
    ''' </summary>
    Private Function GeneralTexts_Update() As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(GeneralTexts)
    End Function

    Private Function GeneralTexts_GetMaxTextID() As Integer Implements IGlobalDatabase.GeneralTexts_GetMaxTextID
        Return AdapterGeneralTexts.GetMaxTextID()
    End Function

    Private Function GeneralTextsNeutral_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringID
        Return AdapterGeneralTextsNeutral.FillByStringID(GeneralTextsNeutral, StringID)
    End Function

    Private Function GeneralTextsNeutral_FillByStringIDPreferredOnly(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringIDPreferredOnly
        Return AdapterGeneralTextsNeutral.FillByStringIDPreferredOnly(GeneralTextsNeutral, StringID)
    End Function

    Private Function GeneralTextsNeutral_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByNeutralIDAndText
        Return AdapterGeneralTextsNeutral.FillByNeutralIDAndText(GeneralTextsNeutral, NeutralID, LanguageText)
    End Function

    ''' <summary>
    ''' Builds a literal IN list because the number of words varies per call. For example, the words
    ''' it's and a give the list 'it''s','a'. The result is then read into the shared Words table.
    ''' </summary>
    Private Function Words_FillByNeutralIdAndWordList(NeutralId As Integer, WordList As HashSet(Of String)) As Integer Implements IGlobalDatabase.Words_FillByNeutralIdAndWordList

        Dim WordInList As String
        Dim SearchWords As String = ""

        For Each w In WordList
            If SearchWords.Length > 0 Then
                SearchWords &= ","
            End If
            ' Doubling single quotes keeps a word such as it's inside its SQL string literal
            ' instead of ending it early.
            WordInList = Replace(w, "'", "''")
            SearchWords &= "'" & WordInList & "'"
        Next

        Const WordIndexQuery As String = "SELECT WordID, NeutralLanguageID, WordText, Ignored " &
                                         "  FROM Words WHERE NeutralLanguageID = {0} " &
                                         "  AND WordText IN ( {1} ) ORDER BY WordText"
        Dim q As String = String.Format(WordIndexQuery, NeutralId, SearchWords)

        ' This replaces the adapter's select command, so later Fill calls through
        ' AdapterWords.Adapter run this word query until the command is replaced again.
        AdapterWords.Adapter.SelectCommand = New SQLiteCommand(q, mConnection)

        ' Clearing first leaves only this query's words in Words. The returned value is the number
        ' of rows the fill added.
        Words.Clear()
        Return AdapterWords.Adapter.Fill(Words)
    End Function

    Private Function Words_Update() As Integer Implements IGlobalDatabase.Words_Update
        Return AdapterWords.Update(Words)
    End Function

    Private Function TranslationMemory_FillByNeutralIDsAndWordList(OldNeutralId As Integer, NewNeutralId As Integer, WordIdList As HashSet(Of Integer) _
                                                           ) As Integer Implements IGlobalDatabase.TranslationMemory_FillByNeutralIDsAndWordList
        ' A fresh adapter is created on each call. Its generated select text must define the
        ' aliases NL, OL and W, because the WHERE clause built below refers to them.
        Dim sa As New GdbSqliteTableAdapters.TranslationMemoryTableAdapter
        Dim TrMemSelect As String = sa.SelectSqlString
        Dim TrMemWhere As String
        Dim TrMemFull As String
        Dim IsFirst As Boolean = True
        Dim TrMemResult As Integer = 0

        ' For example, old ID 9, new ID 7 and word IDs {3, 5} give WHERE NL.NeutralID = 7 AND
        ' OL.NeutralID = 9 AND W.WordID IN (3,5) ORDER BY W.WordText.
        TrMemWhere = " WHERE NL.NeutralID = " & NewNeutralId & " AND OL.NeutralID = " & OldNeutralId & " AND W.WordID IN ("
        For Each wid In WordIdList
            If IsFirst Then
                IsFirst = False
            Else
                TrMemWhere &= ","
            End If
            TrMemWhere &= wid.ToString
        Next
        TrMemWhere &= ") ORDER BY W.WordText"
        TrMemFull = TrMemSelect & TrMemWhere
        sa.Adapter.SelectCommand.CommandText = TrMemFull
        TranslationMemory.Clear()
        ' The new adapter has to be given the shared connection before Fill, because it was not
        ' set up by InitGdb.
        sa.Connection = mConnection
        Try
            TrMemResult = sa.Adapter.Fill(TranslationMemory)
        Catch ex As Exception
            ' Query errors are shown together with the SQL text. TrMemResult then stays 0, and the
            ' cleared TranslationMemory table stays empty.
            ErrorMessageService.ShowErrorDialog(ex, TrMemFull)
        End Try

        Return TrMemResult
    End Function


    Private Function IGlobalDatabase_AddCultureInfoToGlobalDb(NewCi As Globalization.CultureInfo) As IGdbLanguagesRow Implements IGlobalDatabase.AddCultureInfoToGlobalDb
        Return AddCultureInfoToGlobalDb(NewCi)
    End Function

    Private Function IGlobalDatabase_NewStringId(OriginalLanguageID As Integer) As Integer Implements IGlobalDatabase.NewStringId
        Return NewStringId(OriginalLanguageID)
    End Function

    Private Sub IGlobalDatabase_AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As Globalization.CultureInfo, TextID As Integer) Implements IGlobalDatabase.AddWordIndex
        AddWordIndex(LanguageText, GdbNeutralId, ci, TextID)

    End Sub

    Private Sub IGlobalDatabase_SaveString(ByRef StringID As Integer, ByRef TextID As Integer, LangRow As IGdbLanguagesRow, NewText As String) Implements IGlobalDatabase.SaveString
        SaveString(StringID, TextID, DirectCast(LangRow, LanguagesRow), NewText)
    End Sub


    Private Sub IGlobalDatabase_RemoveLanguage(lr As IGdbLanguagesRow) Implements IGlobalDatabase.RemoveLanguage
        RemoveLanguage(DirectCast(lr, LanguagesRow))
    End Sub

    ''' <summary>
    ''' Reads the distinct StringIDs straight from the database in ascending order, bypassing the
    ''' typed tables. An empty GeneralTexts table yields an empty list. The reader is closed before
    ''' the command is disposed.
    ''' </summary>
    Private Function GetUsedStringIDs() As List(Of Integer) Implements IGlobalDatabase.GetUsedStringIDs

        Dim UsedStringIds As New List(Of Integer)
        Dim StringIdCommand As New SQLiteCommand("SELECT DISTINCT StringID FROM GeneralTexts ORDER BY StringID", mConnection)

        Dim RowReader = StringIdCommand.ExecuteReader
        While RowReader.Read
            UsedStringIds.Add(CType(RowReader.Item("StringId"), Integer))
        End While
        RowReader.Close()
        StringIdCommand.Dispose()
        Return UsedStringIds
    End Function

    Private Sub GlobalDatabaseDoctor()

    End Sub

#End Region

    ''' <summary>
    ''' These adapter properties return Nothing until InitGdb has run.
    ''' </summary>
    Public ReadOnly Property AdapterLanguages As GdbSqliteTableAdapters.LanguagesTableAdapter
        Get
            Return Me.mAdapterLanguages
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralTexts As GdbSqliteTableAdapters.GeneralTextsTableAdapter
        Get
            Return Me.mAdapterGeneralTexts
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralTextsNeutral As GdbSqliteTableAdapters.GeneralTextsNeutralTableAdapter
        Get
            Return Me.mAdapterGeneralTextsNeutral
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralIds As GdbSqliteTableAdapters.GeneralIdsTableAdapter
        Get
            Return Me.mAdapterGeneralIds
        End Get
    End Property

    Public ReadOnly Property AdapterWords As GdbSqliteTableAdapters.WordsTableAdapter
        Get
            Return Me.mAdapterWords
        End Get
    End Property


    Public ReadOnly Property AdapterWordMap As GdbSqliteTableAdapters.WordMapTableAdapter
        Get
            Return Me.mAdapterWordMap
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralAttributes As GdbSqliteTableAdapters.GeneralAttributesTableAdapter
        Get
            Return Me.mAdapterGeneralAttributes
        End Get
    End Property


#Region "Convenience routines"

    ''' <summary>
    ''' Inserts a GeneralIds record and takes the largest StringID afterwards as the ID of that new
    ''' record.
    ''' </summary>
    Public Function NewStringId(OriginalLanguageID As Integer) As Integer
        mAdapterGeneralIds.InsertNewRecord(OriginalLanguageID)
        Return mAdapterGeneralIds.GetMaxStringID()
    End Function

    ''' <summary>
    ''' Stores one text for a string and language. StringID and TextID are ByRef: a value of -1
    ''' means none yet, and the new IDs are written back to the caller. An empty or whitespace text
    ''' deletes the existing text instead of saving it.
    ''' </summary>
    Public Sub SaveString(ByRef StringID As Integer, ByRef TextID As Integer, LangRow As GdbSqlite.LanguagesRow, NewText As String)

        ' Deleting a text is the only work done for blank input. If TextID is -1 there is nothing
        ' to delete, and the IDs are left unchanged.
        If String.IsNullOrWhiteSpace(NewText) Then
            If TextID <> -1 Then
                ' WordMap rows are deleted before the text they point to, so no map entry is left
                ' referring to a removed TextID.
                mAdapterWordMap.DeleteByTextID(TextID)
                mAdapterGeneralTexts.DeleteByTextID(TextID)
            End If
            Exit Sub
        End If

        ' A text longer than the column allows is skipped without any error, and StringID and
        ' TextID keep their incoming values.
        If NewText.Length > GeneralTexts.LanguageTextColumn.MaxLength Then
            ' Skip
            Exit Sub
        End If

        ' A new string ID is requested only when the caller has none. It is created with this
        ' language recorded as the original.
        If StringID = -1 Then
            'Create a new string ID
            StringID = NewStringId(LangRow.LanguageID)
        End If

        'put old text into glabal database - maybe new/changed entry
        Dim AcceleratorPosition As Integer = NewText.IndexOf("&"c)
        Dim NoAcceleratorText As String
        ' Only the first & is removed, and its index is kept. For example, &File gives File with
        ' position 0, and Save && Exit gives Save & Exit with position 5.
        If AcceleratorPosition < 0 Then
            NoAcceleratorText = NewText
        Else
            NoAcceleratorText = Replace(NewText, "&", "", , 1)
        End If
        ' No row for TextID means the text must be added; otherwise the existing row is edited in
        ' place.
        Dim LanguageTextDataTable As GeneralTextsDataTable = mAdapterGeneralTexts.GetDataByTextID(TextID)
        Dim LanguageTextDataRow As GdbSqlite.GeneralTextsRow
        Dim NewEntry As Boolean = False
        Dim TextChanged As Boolean = True
        If LanguageTextDataTable.Rows.Count = 0 Then
            'Add a new entry to global database
            Dim gid As GdbSqlite.GeneralIdsDataTable = mAdapterGeneralIds.GetDataByStringID(StringID)
            ' The GeneralIds row for StringID must already exist, because gid.Rows(0) is read
            ' unconditionally. The last argument to AddGeneralTextsRow is True only when the
            ' string has no text in this language yet, so only the first text per string and
            ' language gets that flag.
            Dim CountForStringIDAndLanguageID As Integer = CInt(mAdapterGeneralTexts.GetCountForStringIDAndLanguageID(LangRow.LanguageID, StringID))
            LanguageTextDataRow = LanguageTextDataTable.AddGeneralTextsRow(DirectCast(gid.Rows(0), GeneralIdsRow),
                                                                    LangRow, NoAcceleratorText, AcceleratorPosition,
                                                                    CountForStringIDAndLanguageID = 0)
            NewEntry = True
        Else
            LanguageTextDataRow = DirectCast(LanguageTextDataTable.Rows(0), GeneralTextsRow)
            ' The comparison uses the text without the accelerator. A text that differs only in
            ' the position of its & therefore counts as unchanged, and nothing is written or
            ' re-indexed.
            If LanguageTextDataRow.LanguageText = NoAcceleratorText Then
                TextChanged = False
            Else
                'text should by modified
                LanguageTextDataRow.LanguageText = NoAcceleratorText
                LanguageTextDataRow.AcceleratorPosition = AcceleratorPosition
            End If
        End If

        If TextChanged Then
            If AcceleratorPosition < 0 Then
                ' A text without an & stores NULL rather than the -1 that IndexOf returned.
                LanguageTextDataRow.SetAcceleratorPositionNull()
            End If
            mAdapterGeneralTexts.Update(LanguageTextDataRow)

            If NewEntry Then
                ' A new row's TextID is only known after the update, so it is taken as the largest
                ' TextID and handed back through the ByRef parameter.
                TextID = AdapterGeneralTexts.GetMaxTextID()
            End If

            Dim Ci As Globalization.CultureInfo
            Try
                ' An IetfLanguageTag that .NET cannot turn into a culture falls back to the
                ' invariant culture, so indexing still runs.
                Ci = New Globalization.CultureInfo(LangRow.IetfLanguageTag)
            Catch ex As Exception
                Ci = Globalization.CultureInfo.InvariantCulture
            End Try

            ' The word index is rebuilt only when the text was added or changed.
            AddWordIndex(NoAcceleratorText, LangRow.NeutralID, Ci, TextID)
        End If

        Return
    End Sub

    ''' <summary>
    ''' Rebuilds the word index of one text. Its old WordMap rows are dropped first; then each
    ''' distinct word of the text is looked up or added in Words for the given neutral language and
    ''' linked to TextID.
    ''' </summary>
    Friend Sub AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As Globalization.CultureInfo, TextID As Integer)

        mAdapterWordMap.DeleteByTextID(TextID)

        ' Split text into words
        LanguageText = TrimAndRemoveDoubleSpaces(LanguageText, ci)
        ' Split with no delimiter splits on spaces. Duplicates are removed before punctuation is
        ' trimmed, so "end" and "end." both trim to "end"; DoneWords maps it only once.
        Dim TextWords() As String = Split(LanguageText)
        Dim WordsHash As HashSet(Of String) = TextWords.ToHashSet()
        Dim DoneWords As New HashSet(Of String)

        Dim WordID As Integer

        For Each UsedWord As String In WordsHash
            UsedWord = RemoveLeadingAndTrailingPunctuation(UsedWord)

            ' Words that are empty after trimming, such as a lone dash, are skipped, as are words
            ' already mapped for this text.
            If UsedWord.Length <= 0 OrElse Not DoneWords.Add(UsedWord) Then Continue For

            If IsNumeric(UsedWord) Then
                ' We want to keep the numbers in the words, but do not want
                ' add them to the word index. Skip this word.
                Continue For

            End If

            ' Check if word already exists in word index
            Dim WID As WordsDataTable = Nothing
            Try
                ' The lookup is keyed by word and neutral language, so the same spelling in two
                ' neutral languages gives two separate Words rows.
                WID = mAdapterWords.GetDataByWord(UsedWord, GdbNeutralId)
            Catch vEx As System.Data.ConstraintException
                ' The handler treats the constraint failure as coming from Words rows whose
                ' Ignored is NULL. It sets them to 0 in the database for this neutral language,
                ' repeats the lookup, clears any remaining NULLs in memory and writes the rows
                ' back.
                Using IgnoredCmd As New SQLiteCommand("UPDATE Words SET Ignored = 0 WHERE Ignored IS NULL AND NeutralLanguageID = @NeutralID", mConnection)
                    IgnoredCmd.Parameters.AddWithValue("@NeutralID", GdbNeutralId)
                    IgnoredCmd.ExecuteNonQuery()
                End Using
                WID = mAdapterWords.GetDataByWord(UsedWord, GdbNeutralId)
                For Each rr As WordsRow In WID
                    If rr.IsNull(Words.IgnoredColumn.ColumnName) Then
                        rr.Ignored = False
                    End If
                Next
                EnforceConstraints = True
                mAdapterWords.Update(WID)
            End Try


            ' An unknown word is added unless it exceeds the WordText column length. In that case
            ' WordID becomes -1 and the word gets no map entry.
            If WID.Rows.Count = 0 Then
                'Add entry to Word index 
                If UsedWord.Length > WID.WordTextColumn.MaxLength Then
                    ' Skip
                    WordID = -1
                Else
                    Dim NewWortRow As WordsRow

                    NewWortRow = WID.AddWordsRow(GdbNeutralId, UsedWord, False)
                    mAdapterWords.Update(NewWortRow)
                    ' last_insert_rowid on the same connection returns the key SQLite assigned to
                    ' the row just inserted by the update above.
                    Dim com As New System.Data.SQLite.SQLiteCommand("select last_insert_rowid()", mConnection)
                    WordID = CType(com.ExecuteScalar, Integer)
                End If
            Else
                ' For a known word, the ID of the first matching row is used.
                WordID = CType(WID.Rows(0), WordsRow).WordID 'New WordsDataTable, first (only) WordsRow, field WordID
            End If

            If WordID <> -1 Then
                'Add map entry
                mAdapterWordMap.AddMapEntry(WordID, TextID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Strips whitespace and punctuation from both ends only, so inner characters survive. For
    ''' example, (end.) gives end, don't stays don't, and ... gives an empty string.
    ''' </summary>
    Public Function RemoveLeadingAndTrailingPunctuation(Word As String) As String
        Dim StartPos As Integer = 0
        Dim EndPos As Integer = Word.Length
        While (StartPos < EndPos) AndAlso (char.IsWhiteSpace(Word.Chars(StartPos)) OrElse char.IsPunctuation(Word.Chars(StartPos)))
            StartPos += 1
        End While
        While (StartPos < EndPos) AndAlso (char.IsWhiteSpace(Word.Chars(EndPos - 1)) OrElse char.IsPunctuation(Word.Chars(EndPos - 1)))
            EndPos -= 1
        End While
        Return Word.Substring(StartPos, EndPos - StartPos)
    End Function

    ''' <summary>
    ''' Returns the Languages row for a culture, adding and saving one if neither its tag nor its
    ''' LCID is already known. The new row is appended, with position equal to the previous row
    ''' count, and gets the font Arial at size 8.
    ''' </summary>
    Friend Function AddCultureInfoToGlobalDb(NewCi As Globalization.CultureInfo) As LanguagesRow
        Dim lr As LanguagesRow
        Dim IetfTag As String = NewCi.Name
        ' A culture with an empty name, such as the invariant culture, is stored and searched
        ' under the tag xx.
        If String.IsNullOrEmpty(IetfTag) Then IetfTag = "xx"
        Dim LanguageID As Integer
        Dim Pos As Integer
        Dim NeutralID As Integer
        Dim Name As String
        lr = Languages.FindByIetfTag(IetfTag)
        ' The LCID fallback is skipped for 4096, because many cultures share that value and a
        ' match on it would return the wrong language.
        If lr Is Nothing AndAlso NewCi.LCID <> 4096 Then
            lr = Languages.FindByLanguageID(NewCi.LCID)
        End If
        If lr Is Nothing Then
            Pos = Languages.Count
            Name = NewCi.DisplayName
            'Find a language ID for the new name. Using NewCi.LCID doesn't work, because some
            'languages (like en-ZW) are not in our list.
            'The global database uses the following scheme for the primary language IDs:
            'Value 0=Not defined, Value 1=Read from FindLanguageInRegistry()
            'Value 2 - 1023: Reserved for future use (in single byte languages as second byte)
            'Value 1024 - 4095: Only two byte languages (like Chinese)
            'Value 4096 - 65535: Not used
            'Values >65535: Use for other two byte cultures (like en-ZW)
            LanguageID = NewCi.LCID
            If LanguageID = 4096 Then
                '!!! Column LangaugeID is a tinyint - to high a value creates an error message
                Dim MaxLangID As Integer = CInt(mAdapterLanguages.GetMaxLanguageID())
                ' Cultures with LCID 4096 get IDs from &H20000 upward. If the current maximum is
                ' &H20005 the new ID is &H20006; if the maximum is lower, the ID is &H20000.
                If MaxLangID >= &H20000 Then
                    LanguageID = MaxLangID + 1
                Else
                    LanguageID = &H20000
                End If
                ' A neutral culture, or one whose parent is invariant or also has LCID 4096,
                ' becomes its own neutral language. Otherwise the parent's LCID is used as
                ' NeutralID.
                If NewCi.IsNeutralCulture OrElse
                        NewCi.Parent Is System.Globalization.CultureInfo.InvariantCulture OrElse
                        NewCi.Parent.LCID = 4096 Then 'neutralCulture added and will be processed again
                    NeutralID = LanguageID
                Else
                    NeutralID = NewCi.Parent.LCID
                End If
            Else
                ' Keeps the low 10 bits of the LCID. For example, LCID 1033 (&H409) gives
                ' NeutralID 9.
                NeutralID = LanguageID And &H3FF
            End If

            Log("Add language to global database, ID={0}, IetfTag={1}, Name={2}, NeutralID={3}", LanguageID, IetfTag, Name, NeutralID)
            lr = Languages.AddLanguagesRow(LanguageID, Name, NeutralID, Pos, "Arial", 8, IetfTag)
            'Store changes here, needed for table Languages
            mAdapterLanguages.Update(lr)
        End If
        Return lr
    End Function

    ''' <summary>
    ''' Removes a language with all its texts. A Nothing argument does nothing. Words rows of the
    ''' language are left in place.
    ''' </summary>
    Public Sub RemoveLanguage(lr As GdbSqlite.LanguagesRow)
        If lr Is Nothing Then Exit Sub
        ' The order of deletes matters: WordMap rows are found through the language's texts, so
        ' they must go before the texts themselves. GeneralIds rows survive, with their
        ' OriginalLanguage cleared.
        Dim LangCom As New SQLiteCommand("DELETE FROM WordMap WHERE TextID IN ( SELECT TextID FROM GeneralTexts " &
                                         "WHERE LanguageID = " & lr.LanguageID & " )", mConnection)
        LangCom.ExecuteNonQuery()
        LangCom.CommandText = "DELETE FROM GeneralTexts WHERE LanguageID = " & lr.LanguageID
        LangCom.ExecuteNonQuery()
        LangCom.CommandText = "UPDATE GeneralIds SET OriginalLanguage = NULL WHERE OriginalLanguage = " & lr.LanguageID
        LangCom.ExecuteNonQuery()
        ' The row is only marked deleted here; the update of the Languages table that follows
        ' deletes it from the database.
        lr.Delete()
        mAdapterLanguages.Update(Languages)
    End Sub

#End Region

#End Region

#Region "Global database file format version check, update"

    ''' <summary>
    ''' Reads the stored version and applies each needed upgrade in order. GenerateWordIndex tells
    ''' the caller that the word index must be built, which is true only when upgrading from below
    ''' version 3.
    ''' </summary>
    Private Sub CheckGlobalDatabaseVersion(gdbn As SQLiteConnection, ByRef GenerateWordIndex As Boolean)
        'Currently, we only test the version to see if we should generate a word index. We assume that
        'the formats of the global database and projects will stay close enough together so that we can also
        'use the global database with newer versions than the version created the database.
        Dim sqliteCommand2 As New SQLiteCommand(
            "SELECT * FROM GeneralAttributes WHERE Name = 'DatabaseVersion'", gdbn)
        Dim sqlr2 As SQLiteDataReader = sqliteCommand2.ExecuteReader
        ' A database without a DatabaseVersion entry counts as version 1.
        Dim DatabaseVersion As Integer = 1
        GenerateWordIndex = False
        If sqlr2.HasRows Then
            sqlr2.Read()
            DatabaseVersion = CInt(sqlr2.Item("NumValue"))
        End If
        sqlr2.Close()
        ' The two checks are separate Ifs, so a version 1 or 2 database runs both upgrades in
        ' order.
        If DatabaseVersion < 3 Then
            ConvertGlobalDbFormat_2_to_3(gdbn)
            GenerateWordIndex = True
        End If
        If DatabaseVersion < 4 Then
            ConvertGlobalDbFormat_3_to_4(gdbn)
        End If
    End Sub

    ''' <summary>
    ''' Add tables needed for global word index and word statistics
    ''' </summary>
    Private Sub ConvertGlobalDbFormat_2_to_3(gdbn As SQLiteConnection)

        'NEW Table "Words" stores all words from all languages
        Dim ExistsTable As Integer
        ' Each table is created only if sqlite_master does not list it yet, so repeating the
        ' upgrade does not fail on existing tables.
        ExistsTable = CInt(New SQLiteCommand("SELECT Count(*) FROM sqlite_master WHERE type='table' AND name='Words'", gdbn).ExecuteScalar)
        If ExistsTable = 0 Then
            Dim NewWordTableCmd As New SQLiteCommand(
                "CREATE TABLE Words (" &
                "  WordID             Integer NOT NULL," &
                "  NeutralLanguageID  Integer NOT NULL," &
                "  WordText           Varchar(255) NOT NULL," &
                "  Ignored            Bit Default 0 NOT NULL," &
                "  PRIMARY KEY(WordID))", gdbn)
            NewWordTableCmd.ExecuteNonQuery()

            'Index on main WordText selection
            Dim NewLangIndexCmd As New SQLiteCommand(
                "CREATE INDEX WordIndex ON Words(NeutralLanguageID, " &
                "WordText)", gdbn)
            NewLangIndexCmd.ExecuteNonQuery()
        End If

        ' WordMap is the link table between Words and GeneralTexts. Its foreign keys name the IDs
        ' that AddWordIndex writes.
        ExistsTable = CInt(New SQLiteCommand("SELECT Count(*) FROM sqlite_master WHERE type='table' AND name='WordMap'", gdbn).ExecuteScalar)
        If ExistsTable = 0 Then
            'NEW Table "WordMap" stores the links between words and general texts
            Dim NewWordMapTableCmd As New SQLiteCommand(
                "CREATE TABLE WordMap (" &
                "  WordID             Integer NOT NULL," &
                "  TextId             Integer NOT NULL," &
                "  CONSTRAINT FK_WordMap_Words        FOREIGN KEY (WordID) REFERENCES Words(WordID)," &
                "  CONSTRAINT FK_WordMap_GeneralTexts FOREIGN KEY (TextID) REFERENCES GeneralTexts(TextID))", gdbn)
            NewWordMapTableCmd.ExecuteNonQuery()

            'Index on main WordText selection
            Dim NewLangIndexCommand As New SQLiteCommand(
                "CREATE INDEX WordIDIndex ON WordMap(WordID)", gdbn)
            NewLangIndexCommand.ExecuteNonQuery()
        End If

        'Make this version the current
        SaveGdbAttribute("DatabaseVersion", "3", 3)

    End Sub

    ''' <summary>
    ''' Add IetfLanguageTag field to Languages table
    ''' </summary>
    Private Sub ConvertGlobalDbFormat_3_to_4(gdbn As SQLiteConnection)
        Log("ConvertDbFormat_3_to_4")

        Dim Com As SQLiteCommand
        Dim ColumnExists As Boolean = False

        'Check if this is actually a version before 4
        Com = New SQLiteCommand("PRAGMA table_info('Languages')", gdbn)
        Dim r As SQLiteDataReader = Com.ExecuteReader()
        While r.Read()
            If String.Compare(CStr(r("name")), "IetfLanguageTag", True) = 0 Then
                ColumnExists = True
                Exit While
            End If
        End While
        r.Close()
        If Not ColumnExists Then
            'add field IetfLanguageTag to table Languages
            Com = New SQLiteCommand("ALTER TABLE Languages ADD IetfLanguageTag varchar(50) Default 'x-ML' NOT NULL", gdbn)
            ' SQLite requires a default when a NOT NULL column is added to a table that has rows.
            ' The temporary x-ML value is replaced for each row below.
            Com.ExecuteNonQuery()

            'Fill empty IetfLanguageTag fields
            Dim LangID As Integer
            Dim ietfLangTag As String
            Dim cu As Globalization.CultureInfo
            ' The counter makes every fallback tag distinct, which the unique index created at the
            ' end requires. For example, two rows with unknown IDs get x-ML1 and x-ML2.
            Dim XmlCount As Integer = 1

            Dim DbComm As New SQLiteCommand("SELECT * FROM Languages", gdbn)
            Dim DbAdapter As New SQLiteDataAdapter(DbComm)
            ' The command builder derives the UPDATE from the SELECT, so DbAdapter.Update can
            ' write the new tag values back.
            Dim DbBuilder As New SQLiteCommandBuilder(DbAdapter)
            Dim DbTable As New DataTable
            DbAdapter.Fill(DbTable)

            ' Update specific field value in selected rows of the DataTable.
            For Each DbRow As DataRow In DbTable.Rows
                'Try to map old LanguageID to new IetfLanguageTag
                LangID = CInt(DbRow("LanguageID"))
                Try
                    cu = New Globalization.CultureInfo(LangID)
                    ietfLangTag = (cu.Name)
                Catch ex As Exception
                    'if this didn't work, try to get language of parent culture (Chinese probably)
                    LangID = CInt(DbRow("NeutralID"))
                    Try
                        cu = New Globalization.CultureInfo(LangID)
                        ' When the LanguageID is not a valid culture, the culture of NeutralID
                        ' gives the tag, with a numbered private-use suffix so it does not collide
                        ' with the parent culture's own tag.
                        ietfLangTag = cu.Name & "-x-ML" & XmlCount
                    Catch ex2 As Exception
                        ietfLangTag = "x-ML" & XmlCount
                    End Try
                    XmlCount += 1
                End Try

                DbRow("IetfLanguageTag") = ietfLangTag
            Next

            ' Push changes to database.
            DbAdapter.Update(DbTable)

            'add unique index on IetfLanguageTag field 
            Com = New SQLiteCommand("CREATE UNIQUE INDEX UniqueIetfLanguageTag ON Languages(IetfLanguageTag)", gdbn)
            ' The unique index is created only after every row has its tag, because the shared
            ' default value would otherwise violate it.
            Com.ExecuteNonQuery()

        End If

        SaveGdbAttribute("DatabaseVersion", "4", 4)

    End Sub

    ''' <summary>
    ''' Writes one attribute row. Quotes are doubled because the values are placed directly into the
    ''' SQL text. The count of DatabaseVersion rows decides between INSERT and UPDATE.
    ''' </summary>
    Private Sub SaveGdbAttribute(Name As String, StringVal As String, NumVal As Integer)

        Name = Name.Replace("'", "''")
        StringVal = StringVal.Replace("'", "''")
        Dim ExistsEntry As Integer
        ExistsEntry = CInt(New SQLiteCommand("SELECT Count(*) FROM GeneralAttributes WHERE Name = 'DatabaseVersion'", mConnection).ExecuteScalar)
        If ExistsEntry = 0 Then
            Dim i As New SQLiteCommand(String.Format("INSERT INTO GeneralAttributes ( Name, TextValue, NumValue ) VALUES ( '{0}', '{1}', {2} )", Name, StringVal, NumVal), mConnection)
            i.ExecuteNonQuery()
        Else
            Dim u As New SQLiteCommand(String.Format("UPDATE GeneralAttributes SET TextValue='{1}', NumValue={2} WHERE Name='{0}'", Name, StringVal, NumVal), mConnection)
            u.ExecuteNonQuery()
        End If

    End Sub

    <Serializable()>
    <System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>
    Partial Public Class GeneralAttributesDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralAttributesRow)

        ''' <summary>
        ''' Backing fields for the three column accessors below. They are assigned by InitVars or
        ''' InitClass.
        ''' </summary>
        Private columnName As Global.System.Data.DataColumn

        Private columnTextValue As Global.System.Data.DataColumn

        Private columnNumValue As Global.System.Data.DataColumn

        ''' <summary>
        ''' A new table gets the name GeneralAttributes. Its columns are built inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub New()
            MyBase.New
            Me.TableName = "GeneralAttributes"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Settings are copied only where the source table differs from its DataSet, so values
            ' it merely inherits are not fixed on the copy.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            ' After deserialization the columns already exist, so only the column fields are
            ' reattached through InitVars.
            MyBase.New(info, context)
            Me.InitVars
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public ReadOnly Property NameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public ReadOnly Property TextValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextValue
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public ReadOnly Property NumValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNumValue
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), Global.System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Count() As Integer
            Get
                ' Count and Item give typed access to the rows. Item casts each row to
                ' GeneralAttributesRow.
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralAttributesRow
            Get
                Return CType(Me.Rows(index), GeneralAttributesRow)
            End Get
        End Property

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Event GeneralAttributesRowChanging As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Event GeneralAttributesRowChanged As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Event GeneralAttributesRowDeleting As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Event GeneralAttributesRowDeleted As GeneralAttributesRowChangeEventHandler

    End Class

#End Region
End Class
