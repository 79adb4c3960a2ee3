Option Strict Off
Option Explicit On

Partial Public Class GlobalDatabase
    Inherits Global.System.Data.DataSet
    Implements IGlobalDatabase

#Region "IGlobalDatabase"
    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDAndLanguageIDAndText
        Return AdapterGeneralTexts.FillByStringIDAndLanguageIDAndText(GeneralTexts, StringID, LanguageID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageIDPreferredOnlyOrdered(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageIDPreferredOnlyOrdered
        Return AdapterGeneralTexts.FillByLanguageIDPreferredOnlyOrdered(GeneralTexts, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByNeutralIDAndText
        LanguageText = Replace(LanguageText, "[", "[[]")
        Return AdapterGeneralTexts.FillByNeutralIDAndText(GeneralTexts, NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringID
        Return AdapterGeneralTexts.FillByStringID(GeneralTexts, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageID(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageID
        Return AdapterGeneralTexts.FillByLanguageID(GeneralTexts, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDOrdered(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDOrdered
        Return AdapterGeneralTexts.FillByStringIDOrdered(GeneralTexts, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByTextID(TextID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByTextID
        Return AdapterGeneralTexts.FillByTextID(GeneralTexts, TextID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByStringIDAndLanguageIDAndText
        Return AdapterGeneralTexts.GetDataByStringIDAndLanguageIDAndText(StringID, LanguageID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetDataByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByNeutralIDAndText
        Return AdapterGeneralTexts.GetDataByNeutralIDAndText(NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetCountForStringIDAndLanguageID(LanguageID As Integer, StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_GetCountForStringIDAndLanguageID
        Return CInt(AdapterGeneralTexts.GetCountForStringIDAndLanguageID(LanguageID, StringID))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update(TextRow As IGdbGeneralTextsRow) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(CType(TextRow, GeneralTextsRow))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update(TextTab As IGdbGeneralTexts) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(CType(TextTab, GeneralTextsDataTable))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update() As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return AdapterGeneralTexts.Update(Me.GeneralTexts)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetMaxTextID() As Integer Implements IGlobalDatabase.GeneralTexts_GetMaxTextID
        Return CInt(AdapterGeneralTexts.GetMaxTextID)
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringID
        Return AdapterGeneralTextsNeutral.FillByStringID(GeneralTextsNeutral, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByStringIDPreferredOnly(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringIDPreferredOnly
        Return AdapterGeneralTextsNeutral.FillByStringIDPreferredOnly(GeneralTextsNeutral, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByNeutralIDAndText
        Return AdapterGeneralTextsNeutral.FillByNeutralIDAndText(GeneralTextsNeutral, NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_Words_FillByNeutralIdAndWordList(NeutralId As Integer, WordList As HashSet(Of String)) As Integer Implements IGlobalDatabase.Words_FillByNeutralIdAndWordList
        Dim sSelectSql As String
        Dim sWords As String = ""

        For Each Word In WordList
            If sWords.Length > 0 Then
                sWords &= ","
            End If
            Dim EscW As String = Replace(Word, "'", "''")
            sWords &= "'" & EscW & "'"
        Next
        sSelectSql = "SELECT WordID, NeutralLanguageID, WordText, Ignored " &
            "  FROM Words WHERE NeutralLanguageID = " & NeutralId & "  " &
            " AND WordText IN ( " & sWords & " ) ORDER BY WordText"
        AdapterWords.Adapter.SelectCommand = New OleDb.OleDbCommand(sSelectSql, mConnection)

        Words.Clear()
        Return AdapterWords.Adapter.Fill(Words)
    End Function

    Private Function IGlobalDatabase_Words_Update() As Integer Implements IGlobalDatabase.Words_Update
        Return AdapterWords.Update(Words)
    End Function


    Private Function IGlobalDatabase_TranslationMemory_FillByNeutralIDsAndWordList(OldNeutralId As Integer, NewNeutralId As Integer, WordIdList As HashSet(Of Integer)) As Integer Implements IGlobalDatabase.TranslationMemory_FillByNeutralIDsAndWordList
        Dim TmAdapter As New GlobalDatabaseTableAdapters.TranslationMemoryTableAdapter

        Dim sSelectSqlBasic As String = TmAdapter.SelectSqlString
        Dim sSelectSqlWhere As String
        Dim sSelectSql As String

        Dim bIsFirst As Boolean = True
        Dim Count As Integer = 0

        sSelectSqlWhere = " WHERE NL.NeutralID = " & NewNeutralId &
            " AND OL.NeutralID = " & OldNeutralId &
            " AND W.WordID IN ("
        For Each WordId In WordIdList
            If bIsFirst Then
                bIsFirst = False
            Else
                sSelectSqlWhere &= ","
            End If
            sSelectSqlWhere &= WordId.ToString
        Next
        sSelectSqlWhere &= ") " &
            "ORDER BY W.WordText"
        sSelectSql = sSelectSqlBasic & sSelectSqlWhere
        TmAdapter.Adapter.SelectCommand.CommandText = sSelectSql

        TranslationMemory.Clear()

        ' This results in the global database being written to e.g. a Project Database and we need to avoid that.
        TmAdapter.Connection = mConnection
        Try
            Count = TmAdapter.Adapter.Fill(TranslationMemory)
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, sSelectSql)
        End Try

        Return Count
    End Function

#End Region

    Private Function IGlobalDatabase_AddCultureInfoToGlobalDb(NewCi As System.Globalization.CultureInfo) As IGdbLanguagesRow Implements IGlobalDatabase.AddCultureInfoToGlobalDb
        Return AddCultureInfoToGlobalDb(NewCi)
    End Function

    Private Function IGlobalDatabase_NewStringId(OriginalLanguageID As Integer) As Integer Implements IGlobalDatabase.NewStringId
        Return NewStringId(OriginalLanguageID)
    End Function

    Private Sub IGlobalDatabase_AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As System.Globalization.CultureInfo, TextID As Integer) Implements IGlobalDatabase.AddWordIndex
        AddWordIndex(LanguageText, GdbNeutralId, ci, TextID)
    End Sub

    Private Sub IGlobalDatabase_SaveString(ByRef StringID As Integer, ByRef TextID As Integer, LangRow As IGdbLanguagesRow, NewText As String) Implements IGlobalDatabase.SaveString
        SaveString(StringID, TextID, CType(LangRow, LanguagesRow), NewText)
    End Sub

    Private Sub IGlobalDatabase_RemoveLanguage(lr As IGdbLanguagesRow) Implements IGlobalDatabase.RemoveLanguage
        RemoveLanguage(CType(lr, LanguagesRow))
    End Sub

    Private Function IGlobalDatabase_GetUsedStringIDs() As List(Of Integer) Implements IGlobalDatabase.GetUsedStringIDs
        Dim UsedStringIDs As New List(Of Integer)

        Dim OleDbCommandUsedStringIds As New OleDb.OleDbCommand("SELECT DISTINCT StringID FROM GeneralTexts ORDER BY StringID", mConnection)
        Dim OleDbDataReader As OleDb.OleDbDataReader = OleDbCommandUsedStringIds.ExecuteReader
        Do While OleDbDataReader.Read
            UsedStringIDs.Add(CInt(OleDbDataReader.Item("StringId")))
        Loop
        OleDbDataReader.Close()
        OleDbCommandUsedStringIds.Dispose()

        Return UsedStringIDs
    End Function


    Public Function InitGdb(gdbnet As OleDb.OleDbConnection) As Boolean
        mConnection = gdbnet

        mAdapterLanguages = New GlobalDatabaseTableAdapters.LanguagesTableAdapter
        mAdapterLanguages.Connection = mConnection
        mAdapterLanguages.Fill(Me.Languages)

        mAdapterGeneralTexts = New GlobalDatabaseTableAdapters.GeneralTextsTableAdapter
        mAdapterGeneralTexts.Connection = mConnection

        mAdapterGeneralTextsNeutral = New GlobalDatabaseTableAdapters.GeneralTextsNeutralTableAdapter
        mAdapterGeneralTextsNeutral.Connection = mConnection

        mAdapterGeneralIds = New GlobalDatabaseTableAdapters.GeneralIdsTableAdapter
        mAdapterGeneralIds.Connection = mConnection

        mAdapterWords = New GlobalDatabaseTableAdapters.WordsTableAdapter
        mAdapterWords.Connection = mConnection

        mAdapterWordMap = New GlobalDatabaseTableAdapters.WordMapTableAdapter
        mAdapterWordMap.Connection = mConnection

        mAdapterGeneralAttributes = New GlobalDatabaseTableAdapters.GeneralAttributesTableAdapter
        mAdapterGeneralAttributes.Connection = mConnection

        mAdapterGeneralAttributes.Fill(Me.GeneralAttributes)

        Me.Languages.RestoreSelected()

        Return True
    End Function

    Public ReadOnly Property AdapterLanguages As GlobalDatabaseTableAdapters.LanguagesTableAdapter
        Get
            Return mAdapterLanguages
        End Get
    End Property
    Public ReadOnly Property AdapterGeneralTexts As GlobalDatabaseTableAdapters.GeneralTextsTableAdapter
        Get
            Return mAdapterGeneralTexts
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralTextsNeutral As GlobalDatabaseTableAdapters.GeneralTextsNeutralTableAdapter
        Get
            Return mAdapterGeneralTextsNeutral
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralIds As GlobalDatabaseTableAdapters.GeneralIdsTableAdapter
        Get
            Return mAdapterGeneralIds
        End Get
    End Property

    Public ReadOnly Property AdapterWords As GlobalDatabaseTableAdapters.WordsTableAdapter
        Get
            Return mAdapterWords
        End Get
    End Property

    Public ReadOnly Property AdapterWordMap As GlobalDatabaseTableAdapters.WordMapTableAdapter
        Get
            Return mAdapterWordMap
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralAttributes As GlobalDatabaseTableAdapters.GeneralAttributesTableAdapter
        Get
            Return mAdapterGeneralAttributes
        End Get
    End Property

    Public Function NewStringId(OriginalLanguageID As Integer) As Integer
        mAdapterGeneralIds.InsertNewRecord(OriginalLanguageID)
        Dim StringID As Integer = CInt(mAdapterGeneralIds.GetMaxStringID)
        Return StringID
    End Function

    Public Sub SaveString(ByRef StringID As Integer,
                          ByRef TextID As Integer,
                          LangRow As GlobalDatabase.LanguagesRow,
                          NewText As String)

        If MultiLangBase.ExtensionMethodsBase.IsNullOrEmpty(NewText) Then
            If Not TextID = -1 Then
                mAdapterWordMap.DeleteByTextID(TextID)
                mAdapterGeneralTexts.DeleteByTextID(TextID)
            End If
        Else
            If NewText.Length <= Me.GeneralTexts.LanguageTextColumn.MaxLength Then

                If StringID = -1 Then
                    StringID = NewStringId(LangRow.LanguageID)
                End If

                Dim mnemonic As Integer = NewText.IndexOf("&"c)
                Dim LanguageText As String

                If (mnemonic < 0) Then
                    LanguageText = NewText
                Else
                    LanguageText = Replace(NewText, "&", "", 1, 1)
                End If

                Dim GeneralTextsTab As GlobalDatabase.GeneralTextsDataTable = mAdapterGeneralTexts.GetDataByTextID(TextID)
                Dim GeneralTextsRow As GlobalDatabase.GeneralTextsRow
                Dim bNewText As Boolean = False
                Dim bTextChanged As Boolean = True
                If GeneralTextsTab.Rows.Count = 0 Then
                    Dim GeneralIdsTab As GlobalDatabase.GeneralIdsDataTable = mAdapterGeneralIds.GetDataByStringID(StringID)
                    Dim CountForStringIDAndLanguageID As Integer = CInt(mAdapterGeneralTexts.GetCountForStringIDAndLanguageID(LangRow.LanguageID, StringID))

                    'New Text
                    GeneralTextsRow = GeneralTextsTab.AddGeneralTextsRow(GeneralIdsTab.Rows(0), LangRow, LanguageText, mnemonic, CountForStringIDAndLanguageID = 0)
                    bNewText = True
                Else
                    GeneralTextsRow = GeneralTextsTab.Rows(0)
                    If GeneralTextsRow.LanguageText = LanguageText Then
                        'Ничего не изменилось в строке
                        bTextChanged = False
                    Else
                        'Существующий текст изменён
                        GeneralTextsRow.LanguageText = LanguageText
                        GeneralTextsRow.AcceleratorPosition = mnemonic
                    End If
                End If

                If bTextChanged Then
                    If mnemonic < 0 Then
                        GeneralTextsRow.SetAcceleratorPositionNull()
                    End If

                    mAdapterGeneralTexts.Update(GeneralTextsRow)
                    If bNewText Then
                        TextID = AdapterGeneralTexts.GetMaxTextID()
                    End If

                    Dim Ci As Globalization.CultureInfo
                    Try
                        Ci = New Globalization.CultureInfo(LangRow.IetfLanguageTag)
                    Catch ex As Exception
                        Ci = System.Globalization.CultureInfo.InvariantCulture
                    End Try
                    AddWordIndex(LanguageText, LangRow.NeutralID, Ci, TextID)
                End If
            End If
        End If
    End Sub

    Friend Sub AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As Globalization.CultureInfo, TextID As Integer)
        mAdapterWordMap.DeleteByTextID(TextID)

        LanguageText = TrimAndRemoveDoubleSpaces(LanguageText, ci)
        Dim WordId As Integer

        Dim WordList As HashSet(Of String) = Split(LanguageText, " ").ToHashSet
        Dim DoneWords As New HashSet(Of String)

        For Each Word In WordList
            Word = RemoveLeadingAndTrailingPunctuation(Word)

            If Word.Length > 0 AndAlso DoneWords.Add(Word) Then
                If Not modGlobal.IsNumeric(Word) Then
                    Dim Words As GlobalDatabase.WordsDataTable = Nothing

                    Try
                        Words = mAdapterWords.GetDataByWord(Word, GdbNeutralId)
                    Catch ex As System.Data.ConstraintException
                        ' Apparently there are two rows in the table where Neutral, Word match. One with Ignored = True, the other with Ignored = NULL
                        ' Try to find out which one must go
                        'Apparently this happens if the Word is translated to its own language
                        'Removing All Attributes doesn't help because Ignored is null
                        Using IgnoredCmd As New OleDb.OleDbCommand("UPDATE Words SET Ignored = 0 WHERE Ignored IS NULL AND NeutralLanguageID = ?", mConnection)
                            IgnoredCmd.Parameters.AddWithValue("@NeutralID", GdbNeutralId)
                            IgnoredCmd.ExecuteNonQuery()
                        End Using
                        Words = mAdapterWords.GetDataByWord(Word, GdbNeutralId)
                        For Each Row In Words
                            If Row.IsNull(Me.Words.IgnoredColumn.ColumnName) Then
                                Row.Ignored = False
                            End If
                        Next

                        Me.EnforceConstraints = True
                        mAdapterWords.Update(Words)
                    End Try

                    If Words.Rows.Count = 0 Then
                        If Word.Length > Words.WordTextColumn.MaxLength Then
                            WordId = -1
                        Else
                            Dim NewWordRow As GlobalDatabase.WordsRow =
                            Words.AddWordsRow(GdbNeutralId, Word, False)
                            mAdapterWords.Update(NewWordRow)

                            ' Get WordID
                            Dim WordCommand As OleDb.OleDbCommand
                            WordCommand = New OleDb.OleDbCommand("SELECT @@IDENTITY", mConnection)
                            WordId = CType(WordCommand.ExecuteScalar, Integer)
                        End If
                    Else
                        WordId = CType(Words.Rows(0), GlobalDatabase.WordsRow).WordID
                    End If

                    If WordId <> -1 Then
                        mAdapterWordMap.AddMapEntry(WordId, TextID)
                    End If
                End If
            End If
        Next
    End Sub

    Public Function RemoveLeadingAndTrailingPunctuation(Word As String) As String
        Dim lo As Integer = 0
        Dim hi As Integer = Word.Length
        While lo < hi
            If Char.IsWhiteSpace(Word(lo)) OrElse Char.IsPunctuation(Word(lo)) Then
                lo += 1
            Else
                Exit While
            End If
        End While

        While lo < hi
            If Char.IsWhiteSpace(Word(hi - 1)) OrElse
                    Char.IsPunctuation(Word(hi - 1)) Then
                hi -= 1
            Else
                Exit While
            End If
        End While
        Return Word.Substring(lo, hi - lo)
    End Function

    Friend Function AddCultureInfoToGlobalDb(NewCi As System.Globalization.CultureInfo) As LanguagesRow
        ' Adds a new language to the Global Database.
        ' If the language already exists no entry is made and the existing record return
        Dim IetfTag As String
        Dim DisplayName As String
        Dim LCID As Integer
        Dim NeutralId As Integer

        IetfTag = NewCi.Name
        If String.IsNullOrEmpty(IetfTag) Then
            ' apparently Mono does not provide the IetfTag Name for the InvariantCulture
            ' Need to create an IetfTag to be used in the Global Database and in .resx files
            IetfTag = "xx"
        End If

        Dim LanguageRow As LanguagesRow = Languages.FindByIetfTag(IetfTag)
        If LanguageRow Is Nothing Then
            If NewCi.LCID <> 4096 Then
                LanguageRow = Languages.FindByLanguageID(NewCi.LCID)
            End If
        End If

        If LanguageRow Is Nothing Then
            ' No language exists
            Dim ColumnNumber As Integer = Languages.Count

            DisplayName = NewCi.DisplayName
            LCID = NewCi.LCID

            If LCID = 4096 Then
                ' Generate a Language ID to be used in the database.
                Dim MaxLanguageID As Integer = CInt(mAdapterLanguages.GetMaxLanguageID)
                If MaxLanguageID >= 131072 Then
                    LCID = MaxLanguageID + 1
                Else
                    LCID = 131072
                End If
                If NewCi.IsNeutralCulture OrElse NewCi.Parent Is System.Globalization.CultureInfo.InvariantCulture OrElse
                        NewCi.Parent.LCID = 4096 Then
                    ' The neutral language, use itself. Should also catch the Invariant culture above
                    NeutralId = LCID
                Else
                    NeutralId = NewCi.Parent.LCID
                End If
            Else
                ' NeutralId is the lower 10 bits of the LCID
                NeutralId = LCID And 1023

            End If

            Log("Add language to global database, ID={0}, IetfTag={1}, Name={2}, NeutralID={3}",
                LCID, IetfTag, DisplayName, NeutralId)

            LanguageRow = Languages.AddLanguagesRow(LCID,
                                                    DisplayName,
                                                    NeutralId,
                                                    ColumnNumber,
                                                    "Arial", 8, IetfTag)

            mAdapterLanguages.Update(LanguageRow)
        End If

        Return LanguageRow

    End Function

    Public Sub RemoveLanguage(lr As GlobalDatabase.LanguagesRow)
        If lr Is Nothing Then Return

        Dim Command As OleDb.OleDbCommand

        Command = New OleDb.OleDbCommand("DELETE FROM WordMap " &
            "WHERE TextID IN ( " &
                "SELECT TextID FROM GeneralTexts " &
                    "WHERE LanguageID = " & lr.LanguageID & " )", mConnection)
        Command.ExecuteNonQuery()

        Command = New OleDb.OleDbCommand("DELETE FROM GeneralTexts " &
                          "WHERE LanguageID = " & lr.LanguageID, mConnection)
        Command.ExecuteNonQuery()

        Command = New OleDb.OleDbCommand("UPDATE GeneralIds SET OriginalLanguage = NULL " &
                          "WHERE OriginalLanguage = " & lr.LanguageID, mConnection)
        Command.ExecuteNonQuery()

        lr.Delete()
        mAdapterLanguages.Update(Me.Languages)
    End Sub

    Private Sub CheckGlobalDatabaseVersion(gdbn As OleDb.OleDbConnection, ByRef GenerateWordIndex As Boolean)
        Dim VersionQuery As OleDb.OleDbCommand
        Dim VersionReader As OleDb.OleDbDataReader
        Dim DatabaseVersion As Integer = 1

        VersionQuery = New OleDb.OleDbCommand("SELECT * FROM GeneralAttributes WHERE Name = 'DatabaseVersion'", gdbn)
        VersionReader = VersionQuery.ExecuteReader
        GenerateWordIndex = False
        If VersionReader.HasRows Then
            VersionReader.Read()
            DatabaseVersion = CInt(VersionReader.Item("NumValue"))
        End If
        VersionReader.Close()

        If DatabaseVersion < 3 Then
            ConvertGlobalDbFormat_2_to_3(gdbn)
            GenerateWordIndex = True
        End If

        If DatabaseVersion < 4 Then
            ConvertGlobalDbFormat_3_to_4(gdbn)
        End If

    End Sub

    Private Sub ConvertGlobalDbFormat_2_to_3(gdbn As OleDb.OleDbConnection)
        'This function adds
        '- the Words Table
        '- the WordMap Table
        Dim WordsTableSchema As DataTable
        Dim WordMapTableSchema As DataTable

        WordsTableSchema = gdbn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing,
                                                    Nothing, "Words", "TABLE"})
        If WordsTableSchema.Rows.Count = 0 Then
            Dim AddWordsTable As OleDb.OleDbCommand

            AddWordsTable = New OleDb.OleDbCommand("CREATE TABLE Words (" &
                "  WordID             IDENTITY(1,1) NOT NULL," &
                "  NeutralLanguageID  Integer NOT NULL," &
                "  WordText           Varchar(255) WITH COMPRESSION NOT NULL," &
                "  Ignored            Bit Default 0 NOT NULL," &
                "  PRIMARY KEY(WordID))", gdbn)
            AddWordsTable.ExecuteNonQuery()

            AddWordsTable = New OleDb.OleDbCommand("CREATE INDEX WordIndex ON Words(NeutralLanguageID, WordText)", gdbn)
            AddWordsTable.ExecuteNonQuery()
        End If

        WordMapTableSchema = gdbn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing,
                                                      Nothing, "WordMap", "TABLE"})
        If WordMapTableSchema.Rows.Count = 0 Then
            Dim AddWordMapTable As OleDb.OleDbCommand

            AddWordMapTable = New OleDb.OleDbCommand("CREATE TABLE WordMap (" &
                "  WordID             Integer NOT NULL," &
                "  TextId             Integer NOT NULL," &
                "  CONSTRAINT FK_WordMap_Words        FOREIGN KEY (WordID) REFERENCES Words(WordID)," &
                "  CONSTRAINT FK_WordMap_GeneralTexts FOREIGN KEY (TextID) REFERENCES GeneralTexts(TextID))", gdbn)
            AddWordMapTable.ExecuteNonQuery()

            AddWordMapTable = New OleDb.OleDbCommand("CREATE INDEX WordIDIndex ON WordMap(WordID)", gdbn)
            AddWordMapTable.ExecuteNonQuery()
        End If

        SaveGdbAttribute("DatabaseVersion", "3", 3)
    End Sub


    Private Sub ConvertGlobalDbFormat_3_to_4(gdbn As OleDb.OleDbConnection)

        Log("ConvertDbFormat_3_to_4")

        Dim LanguagesTableSchema As DataTable

        LanguagesTableSchema = gdbn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Languages", "IetfLanguageTag"})
        If LanguagesTableSchema.Rows.Count = 0 Then
            Dim Command As OleDb.OleDbCommand
            Dim LcidInt As Integer
            Dim LcidString As String
            Dim newLcid As Integer

            Command = New OleDb.OleDbCommand("ALTER TABLE Languages " &
               "ADD IetfLanguageTag varchar(50) " &
               "Default 'x-ML' NOT NULL", gdbn)
            Command.ExecuteNonQuery()

            Dim SelectCommand As OleDb.OleDbCommand
            newLcid = 1
            SelectCommand = New OleDb.OleDbCommand("SELECT * FROM Languages", gdbn)
            Dim dataAdapter As OleDb.OleDbDataAdapter
            dataAdapter = New OleDb.OleDbDataAdapter(SelectCommand)
            Dim CommandBuilder As New OleDb.OleDbCommandBuilder(dataAdapter)
            Dim LanguagesTable = New DataTable()
            dataAdapter.Fill(LanguagesTable)
            For Each LanguageRow As DataRow In LanguagesTable.Rows
                LcidInt = CInt(LanguageRow.Item("LanguageID"))
                Try
                    LcidString = New Globalization.CultureInfo(LcidInt).Name
                Catch ex As Exception
                    ' No language with the specified ID, Create the neutral language from the language ID
                    LcidInt = CInt(LanguageRow.Item("NeutralID"))
                    Try
                        LcidString = New Globalization.CultureInfo(LcidInt).Name & "-x-ML" & newLcid
                    Catch
                        LcidString = "x-ML" & newLcid
                    End Try
                    newLcid += 1
                End Try
                LanguageRow.Item("IetfLanguageTag") = LcidString
            Next
            dataAdapter.Update(LanguagesTable)

            Command = New OleDb.OleDbCommand("CREATE UNIQUE INDEX UniqueIetfLanguageTag " &
               "ON Languages(IetfLanguageTag)", gdbn)
            Command.ExecuteNonQuery()
        End If

        SaveGdbAttribute("DatabaseVersion", "4", 4)
    End Sub

    Private Sub GlobalDatabaseDoctor()
    End Sub


    Private Sub SaveGdbAttribute(Name As String, StringVal As String, NumVal As Integer)
        Dim ReaderCommand As OleDb.OleDbCommand
        Dim WriteCommand As OleDb.OleDbCommand

        Name = Name.Replace("'", "''")
        StringVal = StringVal.Replace("'", "''")

        ReaderCommand = New OleDb.OleDbCommand("SELECT Count(*) FROM GeneralAttributes WHERE Name = 'DatabaseVersion'", mConnection)
        If CInt(ReaderCommand.ExecuteScalar) = 0 Then
            WriteCommand = New OleDb.OleDbCommand(
                String.Format("INSERT INTO GeneralAttributes (" &
                            " Name," &
                            " TextValue," &
                            " NumValue" &
                            " ) VALUES (" &
                            " '{0}'," &
                            " '{1}'," &
                            " {2}" &
                            " )", Name, StringVal, NumVal), mConnection)
            WriteCommand.ExecuteNonQuery()
        Else
            WriteCommand = New OleDb.OleDbCommand(
                String.Format("UPDATE GeneralAttributes SET" &
                            " TextValue='{1}'," &
                            " NumValue={2}" &
                            " WHERE Name='{0}'", Name, StringVal, NumVal), mConnection)
            WriteCommand.ExecuteNonQuery()
        End If
    End Sub
End Class
