Imports System.Data
Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports MultiLang

''' <summary>
''' Checks the SQLite-backed global database through IGlobalDatabase: each database test builds a
''' fresh file with the version-4 tables, adds cultures, saves texts with SaveString and reads them
''' back through the Fill and Get methods. SaveString takes the string ID and the text ID by
''' reference, so -1 asks for new rows, and later calls pass the returned IDs to change or delete
''' that same text. The last test round-trips the source-scan cache through XML and does not touch
''' the database.
''' </summary>
Public Class GlobalDatabaseTests

    ' A version-4 global database (SQLite) with empty tables, opened through IGlobalDatabase as modGlobalDbUtil does.
    Private Shared Function OpenNew() As IGlobalDatabase
        ' Logging is set up before GdbSqlite is used, and each call makes a new temporary file, so
        ' no test sees another test's rows.
        MultiLangServices.LoggingService.InitServiceForUnitTests()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sqlite")
        ' Version=3 is the SQLite connection-string setting; the database version stored for the
        ' code is the 4 in GeneralAttributes.
        Dim cs = "Data Source=" & file & "; Version=3;"
        Using c As New SQLiteConnection(cs)
            c.Open()
            For Each q As String In {
                "CREATE TABLE GeneralAttributes (Name varchar(255) PRIMARY KEY, TextValue varchar(255), NumValue integer)",
                "INSERT INTO GeneralAttributes (Name, TextValue, NumValue) VALUES ('DatabaseVersion', '4', 4)",
                "CREATE TABLE Languages (LanguageID integer PRIMARY KEY, LanguageName varchar(50) NOT NULL, NeutralID integer NOT NULL, ColumnNumber integer, PreferredFont varchar(50), PreferredSize integer, IetfLanguageTag varchar(50) NOT NULL UNIQUE)",
                "CREATE TABLE GeneralIds (StringID integer PRIMARY KEY AUTOINCREMENT, OriginalLanguage integer)",
                "CREATE TABLE GeneralTexts (TextID integer PRIMARY KEY AUTOINCREMENT, StringID integer NOT NULL, LanguageID integer NOT NULL, LanguageText varchar(4000) NOT NULL, AcceleratorPosition integer, PreferredTranslation bit NOT NULL DEFAULT 0)",
                "CREATE TABLE Words (WordID integer PRIMARY KEY AUTOINCREMENT, NeutralLanguageID integer NOT NULL, WordText varchar(255) NOT NULL, Ignored bit NOT NULL DEFAULT 0)",
                "CREATE TABLE WordMap (WordID integer NOT NULL, TextID integer NOT NULL)"}
                Using cmd As New SQLiteCommand(q, c)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The raw connection is disposed first, then the same connection string is opened through
        ' GdbSqlite, and the test fails at once if it is not open.
        Dim g As IGlobalDatabase = New GdbSqlite()
        g.Open(cs)
        Assert.Equal(ConnectionState.Open, g.State)
        Return g
    End Function

    <Fact>
    Public Sub SavedTranslationsAreStoredAndFoundAgain()
        Dim g = OpenNew()
        Dim en = g.AddCultureInfoToGlobalDb(New CultureInfo("en-US"))
        Dim de = g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE"))
        ' Adding a culture that is already present returns the same row object rather than a
        ' second language row.
        Assert.Same(en, g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")))
        ' -1 in these ByRef variables asks SaveString for a new ID; after the first call sid holds
        ' the new string ID, so the German text joins the same string.
        Dim sid = -1, enText = -1, deText = -1
        g.SaveString(sid, enText, en, "&Open file")
        g.SaveString(sid, deText, de, "Datei &öffnen")
        Assert.NotEqual(-1, sid)
        Assert.NotEqual(enText, deText)

        g.GeneralTexts_FillByStringID(sid)
        Dim texts = g.GeneralTexts.Cast(Of IGdbGeneralTextsRow).OrderBy(Function(t) t.LanguageID).ToArray()
        ' German comes first although it was added second, so LanguageID does not follow insertion
        ' order; TextWithAccelerator gives back each text with its '&' as saved.
        Assert.Equal({"Datei &öffnen", "&Open file"}, texts.Select(Function(t) t.TextWithAccelerator))
        Assert.All(texts, Sub(t) Assert.True(t.PreferredTranslation))
        Assert.Equal(1, g.GeneralTexts_GetCountForStringIDAndLanguageID(de.LanguageID, sid))
        ' "DATEI öffnen" still finds the saved "Datei &öffnen", so the neutral lookup ignores
        ' letter case and the accelerator mark.
        Assert.Equal(1, g.GeneralTextsNeutral_FillByNeutralIDAndText(7, "DATEI öffnen"))
        Assert.Equal(sid, g.GeneralTextsNeutral(0).StringID)

        ' A changed text keeps its TextID; blank text removes it.
        g.SaveString(sid, deText, de, "Datei öffnen?")
        ' Passing deText back updates that row in place, and the new text has no '&', so its
        ' accelerator position is null.
        g.GeneralTexts_FillByTextID(deText)
        Assert.Equal("Datei öffnen?", g.GeneralTexts(0).LanguageText)
        Assert.True(g.GeneralTexts(0).IsAcceleratorPositionNull)
        g.SaveString(sid, deText, de, " ")
        ' Fill returns the row count, here zero, because saving whitespace-only text deleted the
        ' row.
        Assert.Equal(0, g.GeneralTexts_FillByTextID(deText))
        g.Languages_Fill()
        Assert.Equal(2, g.Languages.Count)
        Assert.Equal(7, g.Languages.FindByIetfTag("de-DE").NeutralID)
        g.Close()
    End Sub

    <Fact>
    Public Sub TranslationMemoryPairsTextsSharingIndexedWords()
        Dim g = OpenNew()
        Dim en = g.AddCultureInfoToGlobalDb(New CultureInfo("en-US"))
        Dim fr = g.AddCultureInfoToGlobalDb(New CultureInfo("fr-FR"))
        Dim sid = -1, t1 = -1, t2 = -1
        g.SaveString(sid, t1, en, "Save the file.")
        g.SaveString(sid, t2, fr, "Enregistrer le fichier")

        ' Only "file" and "save" were indexed from the saved texts; "missing" matches no word, so
        ' two of the three are found.
        Assert.Equal(2, g.Words_FillByNeutralIdAndWordList(9, New HashSet(Of String) From {"file", "save", "missing"}))
        Dim ids As New HashSet(Of Integer)(g.Words.Cast(Of IGdbWordsRow).Select(Function(w) w.WordID))
        ' The memory joins the English original with the French target of the same string and
        ' reports the French TextID; the count is 2 although only one such pair exists.
        Assert.Equal(2, g.TranslationMemory_FillByNeutralIDsAndWordList(en.NeutralID, fr.NeutralID, ids))
        Dim tm = g.TranslationMemory(0)
        Assert.Equal({"Save the file.", "Enregistrer le fichier", t2.ToString()}, {tm.OriginalText, tm.TargetText, tm.TextID.ToString()})

        ' Removing a language removes its texts and its row; the string stays without an original language.
        Dim enId = en.LanguageID
        ' The string row survives the removal, but its OriginalLanguage is cleared.
        g.RemoveLanguage(en)
        g.Languages_Fill()
        Assert.Null(g.Languages.FindByLanguageID(enId))
        Assert.Equal(0, g.GeneralTexts_GetCountForStringIDAndLanguageID(enId, sid))
        g.GeneralIds_FillByStringID(sid)
        Assert.True(g.GeneralIds(0).IsOriginalLanguageNull)
        g.Close()
    End Sub

    <Fact>
    Public Sub SourceScanCacheIsReadBackInSourceOrder()
        Dim cache As New SourceScanResultsCache()
        With cache.SourceScanResults
            .AddSourceScanResultsRow(2, "A.vb", 9, 1, 5, "b", False, 0, 0, 9, False, False, "Sub B", 2, Nothing, False, False, "A", False)
            .AddSourceScanResultsRow(1, "A.vb", 3, 4, 7, "a", False, 0, 0, 3, False, False, "Sub A", 1, "A_a", False, False, "A", False)
            .AddSourceScanResultsRow(3, "B.vb", 1, 1, 8, "c", False, 0, 0, 1, False, False, Nothing, -1, Nothing, False, False, "B", False)
        End With
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        cache.WriteXml(file)
        Dim back As New SourceScanResultsCache()
        back.ReadXml(file)
        Dim rows = CType(back.SourceScanResults.Select("ModuleName = 'A.vb'", "LineNumber, ColumnNumber"), SourceScanResultsCache.SourceScanResultsRow())
        Assert.Equal({1, 2}, rows.Select(Function(r) r.SourceScanID))
        Assert.Equal("A_a", rows(0).NamedResource)
        Assert.True(rows(1).IsNamedResourceNull)
        Assert.Equal(3, CInt(back.SourceScanResults.Compute("Max(SourceScanID)", "")))
    End Sub

End Class
