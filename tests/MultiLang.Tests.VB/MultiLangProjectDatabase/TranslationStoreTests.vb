Imports System.Data
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Threading.Tasks
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus
Imports AddStatus = MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus

''' <summary>
''' Checks the three ITranslationStore kinds for languages, string IDs and translation statuses;
''' each is written through one instance, disposed, and read back through a second instance on the
''' same file. OpenAsync prepares a missing file, and for the Sdf kind it initializes the
''' IProjectInfo side before the translation side. NewSdf, shared with the project-info tests,
''' creates the tables that PdbSqlCompact reads. AddAsync hides the Ref out-parameters of
''' AddTranslationAsync and returns only the add status.
''' </summary>
Public Class TranslationStoreTests

    Public Sub New()
        MultiLangServices.LoggingService.InitServiceForUnitTests()
    End Sub

    ' Opens the store kind on its file: MdbTranslationStore in XML mode, the solution-level PdbXml store, or
    ' PdbSqlCompact on a database with the project tables (an SQLite file through the SQL Server Compact stand-in).
    Private Shared Async Function OpenAsync(kind As String, file As String) As Task(Of ITranslationStore)
        Dim ts As ITranslationStore
        Select Case kind
            Case "Mdb" : ts = New MdbTranslationStore()
            Case "PdbXml" : ts = New PdbXml_TranslationStore()
            Case Else : ts = New PdbSqlCompact()
        End Select
        If IO.File.Exists(file) Then
        ElseIf kind <> "Sdf" Then
            CType(ts, DataSet).WriteXml(file)
        Else
            NewSdf(file)
        End If
        If kind = "Sdf" Then Assert.True(Await CType(ts, IProjectInfo).InitForProjectAsync(Nothing, False, file))
        Assert.True(Await ts.InitForProjectAsync(Nothing, False, file))
        If ts.BulkUpdate Then Await ts.DecrementBulkUpdateAsync()
        Return ts
    End Function

    ' A project database with the tables of PdbSqlCompact.
    Friend Shared Sub NewSdf(file As String)
        ' One command carries all six CREATE TABLE statements, separated by semicolons.
        Using c As New SqlCeConnection("Data Source=" & file)
            c.Open()
            Call New SqlCeCommand("CREATE TABLE GeneralIDs (StringID int PRIMARY KEY, Comment ntext, ResourceName nvarchar(255));" &
                "CREATE TABLE Languages (LanguageID int PRIMARY KEY, LanguageName nvarchar(255), IetfLanguageTag nvarchar(50), ColumnNumber int);" &
                "CREATE TABLE GeneralTexts (StringID int, IetfLanguageTag nvarchar(50), LanguageText ntext, Status int);" &
                "CREATE TABLE Properties (Component nvarchar(100), Name nvarchar(255), StringID int, Selected bit, ResourceName nvarchar(255), Hidden bit);" &
                "CREATE TABLE GeneralAttributes (Name nvarchar(50), TextValue nvarchar(100), NumValue int);" &
                "CREATE TABLE IgnoredModules (ModuleName nvarchar(255))", c).ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Async Function AddAsync(ts As ITranslationStore, id As Integer, tag As String, text As String, st As Status) As Task(Of AddStatus)
        ' Only the add status is returned; the other two Ref values are filled by the call and
        ' then dropped.
        Dim result As New Ref(Of AddStatus)
        Await ts.AddTranslationAsync(id, tag, text, st, New Ref(Of String), result, New Ref(Of Status))
        Return result.Value
    End Function

    <Theory>
    <InlineData("Mdb", "P_ml.xml")>
    <InlineData("PdbXml", "S_mlt.xml")>
    <InlineData("Sdf", "P_ml.sdf")>
    Public Async Function SavedAndLoadedBack(kind As String, name As String) As Task
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim ts = Await OpenAsync(kind, file)
        ' The arguments are tag, LCID, name and column number; the LCID and column number are
        ' checked after reload for German.
        Await ts.AddLanguageAsync("en-US", 1033, "English", 0)
        Await ts.AddLanguageAsync("de-DE", 1031, "German", 1)
        Await ts.AddLanguageAsync("fr-FR", 1036, "French", 2)
        ' String 7 gets a comment and a resource name; string 8 has neither, both passed as
        ' Nothing.
        Await ts.NewStringIDAsync(7, "greeting", "Hello_Res")
        Await ts.NewStringIDAsync(8, Nothing, Nothing)
        Assert.Equal(AddStatus.NewTranslation, Await AddAsync(ts, 7, "en-US", "Hello", Status.tsOriginalText))
        Assert.Equal(AddStatus.NewTranslation, Await AddAsync(ts, 7, "de-DE", "Hallo", Status.tsOnlineTranslation))
        ' For de-DE on string 7, the first text is NewTranslation, a different text is
        ' ModifiedText, and the same text with another status is IdenticalText; the reload still
        ' shows tsEdited, so an identical text leaves the stored status as it was.
        Assert.Equal(AddStatus.ModifiedText, Await AddAsync(ts, 7, "de-DE", "Guten Tag", Status.tsEdited))
        Assert.Equal(AddStatus.IdenticalText, Await AddAsync(ts, 7, "de-DE", "Guten Tag", Status.tsOutOfDate))
        Await AddAsync(ts, 8, "fr-FR", "Oui", Status.tsExcelImport)
        ' Removing French drops its text for string 8, leaving two translations, while string 8
        ' itself stays.
        Assert.True(Await ts.RemoveLanguageAsync(ts.GetLanguage("fr-FR")))
        ' The first instance is disposed before a second one opens the same file.
        ts.Dispose()

        Dim back = Await OpenAsync(kind, file)
        ' The order of the languages is not relied on, so the tags are sorted before they are
        ' compared.
        Assert.Equal({"de-DE", "en-US"}, back.ProjectLanguages.Select(Function(l) l.IetfTag).OrderBy(Function(t) t))
        Assert.Equal(1031, back.GetLanguage("de-DE").LCID)
        Assert.Equal(1, back.GetLanguage("de-DE").ColumnNumber)
        Assert.Equal({7, 8}, back.ProjectStringIDs.Select(Function(s) s.ID).OrderBy(Function(i) i))
        Assert.Equal("Hello_Res", back.GetStringID(7).ResourceName)
        Assert.Equal("greeting", back.GetStringID(7).Comment)
        Dim de = back.TranslationForIDAndLang(7, "de-DE")
        Assert.Equal("Guten Tag", de.Text)
        Assert.Equal(Status.tsEdited, de.Status)
        Assert.Equal(Status.tsOriginalText, back.TranslationForIDAndLang(7, "en-US").Status)
        Assert.Equal(2, back.ProjectTranslations.Count)
        back.Dispose()
    End Function

End Class
