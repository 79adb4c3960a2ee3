Imports System.Data.SQLite
Imports System.Globalization
Imports MultiLang
Imports MultiLangServices

Public Class GlobalDatabaseJobTests

    ' Translation Memory > Save in global database (current project): the project's texts and translations go
    ' into the shipped (empty) global database.
    <Fact>
    Public Sub SavingTheProjectPutsItsTextsInTheGlobalDatabase()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), p.Languages.GetByIetfTag("de-DE"), "Grüßen", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                h.Execute(h.Window.Command_save_in_gdb_current_project)
                Assert.Empty(Unexpected(h))
                Assert.Equal("Grüßen", Query(GermanOfGreet))
            End Sub)
    End Sub

    ' Tools > Options > Translation Memory: the user picks the SQL Server Compact engine (with no database file of his
    ' own, the shipped empty one was copied for him) and applies it; Save in global database (current project) puts the texts there.
    <Fact>
    Public Sub SavingTheProjectPutsItsTextsInTheSqlCompactGlobalDatabase()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                h.UnexpectedDialogs.Clear()
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), p.Languages.GetByIetfTag("de-DE"), "Grüßen", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                SettingsService.TranslationMemorySettings.GlobalDBConnectionMode = enumGbdConnectionMode.SQLServerCompact
                ToolWindowHarness.Invoke(h.Window, "TranslationMemorySettingsChangedAsync") ' as the page's OK does
                ToolWindowHarness.PumpUntil(h, Function() TypeOf GlobalDatabaseSyncJobTests.Gdb() Is GdbSqlCompact)
                h.Execute(h.Window.Command_save_in_gdb_current_project)
                Assert.Empty(Unexpected(h))
                Assert.Equal("Grüßen", Query(GermanOfGreet, SettingsService.TranslationMemorySettings.GlobalDBSQLCompactFileName.ExpandPathMacros()))
            End Sub)
    End Sub

    ' Translation Memory > Look in global database (current project): a text the global database knows gets its
    ' translation in the project.
    <Fact>
    Public Sub LookingUpFillsMissingTranslationsFromTheGlobalDatabase()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                Dim g As IGlobalDatabase = New GdbSqlite()
                g.Open("Data Source=" & GdbFile() & "; Version=3;")
                Dim sid = -1, t1 = -1, t2 = -1
                g.SaveString(sid, t1, g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")), "Greet")
                g.SaveString(sid, t2, g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE")), "Grüßen")
                g.Close()
                h.Execute(h.Window.Command_look_in_gdb_current_project)
                Assert.Empty(Unexpected(h))
                Assert.Equal("Grüßen", p.TranslationStore.TranslationForIDAndLang(IdOf(p, "Greet"), "de-DE")?.Text)
            End Sub)
    End Sub

    ' Translation Memory option "always look in the global database" on, German and French in the project: Space on the
    ' source string "Goodbye", which the global database knows in both languages, gives it both translations.
    <Fact>
    Public Sub LocalizingAStringTakesEveryLanguageFromTheGlobalDatabase()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New CultureInfo("fr-FR")), p.TranslationStore))
                Dim g As IGlobalDatabase = New GdbSqlite()
                g.Open("Data Source=" & GdbFile() & "; Version=3;")
                Dim sid = -1, t1 = -1, t2 = -1, t3 = -1
                g.SaveString(sid, t1, g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")), "Goodbye")
                g.SaveString(sid, t2, g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE")), "Auf Wiedersehen")
                g.SaveString(sid, t3, g.AddCultureInfoToGlobalDb(New CultureInfo("fr-FR")), "Au revoir")
                g.Close()
                SettingsService.TranslationMemorySettings.GlobalDBAlwaysScan = True
                SourceAndResourceJobTests.Press(h, h.Source, "Goodbye", System.Windows.Forms.Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("VbWinApp/Messages.vb").Contains("ml_string("))
                Assert.Empty(Unexpected(h))
                Assert.Equal("Auf Wiedersehen", p.TranslationStore.TranslationForIDAndLang(IdOf(p, "Goodbye"), "de-DE")?.Text)
                Assert.Equal("Au revoir", p.TranslationStore.TranslationForIDAndLang(IdOf(p, "Goodbye"), "fr-FR")?.Text)
            End Sub)
    End Sub

    ' The German "Greet" is changed from "Hallo" to "Servus", which the global database already holds as an alternative
    ' German text of that string: the old "Hallo" leaves the global database, and "Servus" takes over its preferred flag.
    <Fact>
    Public Sub ChangingATranslationToAGlobalAlternativeReplacesTheOldText()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                Dim de = p.Languages.GetByIetfTag("de-DE")
                SettingsService.TranslationMemorySettings.GlobalDBStoreAll = True
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), de, "Hallo", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Dim g = GlobalDatabaseSyncJobTests.Gdb()
                Dim sid = CInt(Query("SELECT StringID FROM GeneralTexts WHERE LanguageText = 'Greet'")), tid = -1
                g.SaveString(sid, tid, g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE")), "Servus")
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), de, "Servus", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Assert.Empty(Unexpected(h))
                Assert.Equal("Servus*", Query(GermansOfGreet))
            End Sub)
    End Sub

    ' The global database holds "Hallo" as the (preferred) German "Greet"; the project's German "Greet" is set to "Hallo", then
    ' changed to "Servus": the global German text stays the preferred one each time, so look-ups keep finding it.
    <Fact>
    Public Sub StoringATranslationKeepsTheGlobalTextPreferred()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h)
                Dim de = p.Languages.GetByIetfTag("de-DE")
                SettingsService.TranslationMemorySettings.GlobalDBStoreAll = True
                Dim g = GlobalDatabaseSyncJobTests.Gdb()
                Dim sid = -1, t1 = -1, t2 = -1
                g.SaveString(sid, t1, g.AddCultureInfoToGlobalDb(New CultureInfo("en-US")), "Greet")
                g.SaveString(sid, t2, g.AddCultureInfoToGlobalDb(New CultureInfo("de-DE")), "Hallo")
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), de, "Hallo", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Assert.Equal("Hallo*", Query(GermansOfGreet))
                h.Pump(p.StoreTextAsync(IdOf(p, "Greet"), de, "Servus", MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsEdited))
                Assert.Equal("Servus*", Query(GermansOfGreet))
                Assert.Empty(Unexpected(h))
            End Sub)
    End Sub

    ''' <summary>Scans VbWinApp (original language en-US, the wizard's answer) with German added; makes it the commands' project.</summary>
    Friend Shared Function Open(h As ToolWindowHarness) As MultiLangProject.ProjectInfoEx
        Dim p = h.Project("VbWinApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New CultureInfo("de-DE")), p.TranslationStore))
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Window.RuntimeSupportMenuOpening()
        Return p
    End Function

    ''' <summary>The dialogs nobody answered, but for the Localizable progress window of every scan, which closes itself.</summary>
    Friend Shared Function Unexpected(h As ToolWindowHarness) As IEnumerable(Of String)
        Return h.UnexpectedDialogs.Where(Function(d) Not d.StartsWith("frmSetLocalizable:"))
    End Function

    Friend Shared Function IdOf(p As MultiLangProject.ProjectInfoEx, text As String) As Integer
        Return p.TranslationStore.TranslationsForLang("en-US", MultiLangProjectDatabase.ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = text).Id
    End Function

    Friend Shared Function GdbFile() As String
        Return SettingsService.TranslationMemorySettings.GlobalDBSQLiteFileName.ExpandPathMacros()
    End Function

    Private Const GermanOfGreet = "SELECT d.LanguageText FROM GeneralTexts e JOIN GeneralTexts d ON d.StringID = e.StringID " &
                                  "JOIN Languages l ON l.LanguageID = d.LanguageID WHERE e.LanguageText = 'Greet' AND l.IetfLanguageTag = 'de-DE'"
    ' The German texts of "Greet", each preferred one marked with *.
    Private Shared ReadOnly GermansOfGreet As String = GermanOfGreet.Replace("SELECT d.LanguageText", "SELECT group_concat(d.LanguageText || CASE WHEN d.PreferredTranslation <> 0 THEN '*' ELSE '' END)")

    ''' <summary>The answer from the global database file: the SQLite one, or the given one (an .sdf is an SQLite file here).</summary>
    Private Shared Function Query(sql As String, Optional file As String = Nothing) As Object
        Using c As New SQLiteConnection("Data Source=" & If(file, GdbFile()) & "; Version=3;")
            c.Open()
            Return New SQLiteCommand(sql, c).ExecuteScalar()
        End Using
    End Function

End Class
