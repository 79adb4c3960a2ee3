Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports CommunityToolkit.Mvvm.Input
Imports MultiLang
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class ProjectJobTests

    ' Runtime Support > Store resources (all projects) on VbWinApp and CsLib, German added to both with one translation,
    ' all ticked, Export: Form1.de.resx and StatusControl.de.resx hold the translations.
    <Fact>
    Public Sub StoringResourcesForAllProjectsWritesTheLanguageResxOfEach()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmExportToResX", Sub(f)
                                                  Click(f, "btCompAll")
                                                  Click(f, "btExport")
                                              End Sub)
                SelectProjects(h, "en-US")
                AddGerman(h, h.Project("VbWinApp"), "Greet", "Grüßen")
                AddGerman(h, h.Project("CsLib"), "Status:", "Zustand:")
                h.Execute(h.Window.Command_store_resources_all_projects)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("btnGreet.Text""[^>]*>\s*<value>Grüßen<", h.ReadFile("VbWinApp/Form1.de.resx"))
                Assert.Matches("lblCaption.Text""[^>]*>\s*<value>Zustand:<", h.ReadFile("CsLib/StatusControl.de.resx"))
            End Sub)
    End Sub

    ' Store resources on a project with alternative support: frmAlternativeRuntimeSupport, Add Support with every
    ' action: Form1.vb gets ml_UpdateControls setting the texts from its resources, and a call to it.
    <Fact>
    Public Sub StoringResourcesWithAlternativeSupportAddsMlUpdateControls()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmAlternativeRuntimeSupport", Sub(f) Press(f, "btAdd", Function() Field(f, "mComponentList") IsNot Nothing, Function() f.Cursor Is Cursors.Default))
                Dim p = Open(h, "VbWinApp")
                p.AlternativeSupport = True
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Dim form1 = h.ReadFile("VbWinApp/Form1.vb")
                Assert.Matches("Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager\(GetType\(Form1\)\)\s+(\w+.Text = resources.GetString\(""\S+""\)\s+){3}End Sub", form1)
                Assert.Matches("InitializeComponent\(\)\s+ml_UpdateControls\(\)", form1)
            End Sub)
    End Sub

    ' The same dialog, Add Support and then Remove Support: ml_UpdateControls and its call leave Form1.vb again.
    <Fact>
    Public Sub RemovingAlternativeSupportTakesMlUpdateControlsOut()
        ToolWindowHarness.Run(
            Sub(h)
                Dim added As Boolean
                Answer(h, "frmAlternativeRuntimeSupport", Sub(f)
                                                               Activate(f)
                                                               Dim buttons As New Queue(Of String)(New String() {"btAdd", "btRemove"})
                                                               Dim t As New Timer With {.Interval = 100}
                                                               AddHandler t.Tick, Sub()
                                                                                      If Field(f, "mComponentList") Is Nothing OrElse f.Cursor IsNot Cursors.Default Then Return
                                                                                      If buttons.Count = 0 Then
                                                                                          t.Dispose()
                                                                                          f.Close()
                                                                                      Else
                                                                                          If buttons.Peek() = "btRemove" Then added = h.ReadFile("VbWinApp/Form1.vb").Contains("Sub ml_UpdateControls")
                                                                                          Click(f, buttons.Dequeue())
                                                                                      End If
                                                                                  End Sub
                                                               t.Start()
                                                           End Sub)
                Dim p = Open(h, "VbWinApp")
                p.AlternativeSupport = True
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.True(added)
                Assert.DoesNotContain("ml_UpdateControls", h.ReadFile("VbWinApp/Form1.vb"))
            End Sub)
    End Sub

    ' Tools > Import from another project: CsLib's Properties/Resources.resx with a German file beside it, imported
    ' into VbWinApp (which has German): the German text lands in VbWinApp's store.
    <Fact>
    Public Sub ImportingFromAnotherProjectsResxStoresItsTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                Dim resx = Path.Combine(h.Folder, "CsLib", "Properties", "Resources.de.resx")
                File.WriteAllText(resx, h.ReadFile("CsLib/Properties/Resources.resx").Replace("Something went wrong", "Etwas ging schief"))
                Dim vm As New vmImportFromAnotherProject(p) With {.AutomaticRefresh = True}
                vm.ResourceFile = Path.Combine(h.Folder, "CsLib", "Properties", "Resources.resx")
                h.Pump(CType(vm.ImportCommand, IAsyncRelayCommand).ExecuteAsync(Nothing))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Etwas ging schief", h.ReadFile("VbWinApp/VbWinApp_ml.xml"))
            End Sub)
    End Sub

    ' Import from another project, matched on the original text, a German file translating "Greet" as "Hallo" where the
    ' project already has "Grüßen": only missing translations keep the project's, all translations take the file's.
    <Theory>
    <InlineData(ImportFromAnotherProjectTranslations.MissingTranslations, "Grüßen")>
    <InlineData(ImportFromAnotherProjectTranslations.AllTranslations, "Hallo")>
    Public Sub ImportingExistingTranslationsFollowsTheScope(scope As ImportFromAnotherProjectTranslations, expected As String)
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                Dim folder = Directory.CreateDirectory(Path.Combine(h.Folder, "Other")).FullName
                File.WriteAllText(Path.Combine(folder, "Strings.resx"), h.ReadFile("VbWinApp/Form1.resx"))
                File.WriteAllText(Path.Combine(folder, "Strings.de.resx"), h.ReadFile("VbWinApp/Form1.resx").Replace("<value>Greet</value>", "<value>Hallo</value>"))
                Dim vm As New vmImportFromAnotherProject(p) With {.MatchingOption = ImportFromAnotherProjectMatch.OriginalText, .TranslationsOption = scope, .AutomaticRefresh = True}
                vm.ResourceFile = Path.Combine(folder, "Strings.resx")
                h.Pump(CType(vm.ImportCommand, IAsyncRelayCommand).ExecuteAsync(Nothing))
                Assert.Empty(h.UnexpectedDialogs)
                Dim id = p.TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = "Greet").ID
                Assert.Equal(expected, p.TranslationStore.TranslationForIDAndLang(id, "de").Text)
            End Sub)
    End Sub

    ' Import from another project, the base file picked being "My.Strings.resx" (a dot in its name) with
    ' "My.Strings.de.resx" beside it translating "Greet" as "Hallo": the German text is imported.
    <Fact>
    Public Sub ImportingFromAResxWhoseNameHasADotStoresItsTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                Dim folder = Directory.CreateDirectory(Path.Combine(h.Folder, "Other")).FullName
                File.WriteAllText(Path.Combine(folder, "My.Strings.resx"), h.ReadFile("VbWinApp/Form1.resx"))
                File.WriteAllText(Path.Combine(folder, "My.Strings.de.resx"), h.ReadFile("VbWinApp/Form1.resx").Replace("<value>Greet</value>", "<value>Hallo</value>"))
                Dim vm As New vmImportFromAnotherProject(p) With {.MatchingOption = ImportFromAnotherProjectMatch.OriginalText, .TranslationsOption = ImportFromAnotherProjectTranslations.AllTranslations, .AutomaticRefresh = True}
                vm.ResourceFile = Path.Combine(folder, "My.Strings.resx")
                h.Pump(CType(vm.ImportCommand, IAsyncRelayCommand).ExecuteAsync(Nothing))
                Assert.Empty(h.UnexpectedDialogs)
                Dim id = p.TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = "Greet").ID
                Assert.Equal("Hallo", p.TranslationStore.TranslationForIDAndLang(id, "de").Text)
            End Sub)
    End Sub

    ' Import from another project, an .rc file whose first string table comes before any LANGUAGE statement, then an
    ' English and a German one translating "Greet" as "Hallo": the rest of the file is read and the German text imported.
    <Fact>
    Public Sub ImportingFromAnRcFileWithAStringTableBeforeAnyLanguageStoresItsTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                Dim rc = Path.Combine(Directory.CreateDirectory(Path.Combine(h.Folder, "Other")).FullName, "Strings.rc")
                File.WriteAllLines(rc, {"STRINGTABLE", "BEGIN", "    1 ""Unknown""", "END",
                                        "LANGUAGE LANG_ENGLISH, SUBLANG_ENGLISH_US", "STRINGTABLE", "BEGIN", "    2 ""Greet""", "END",
                                        "LANGUAGE LANG_GERMAN, SUBLANG_GERMAN", "STRINGTABLE", "BEGIN", "    2 ""Hallo""", "END"})
                Dim vm As New vmImportFromAnotherProject(p) With {.MatchingOption = ImportFromAnotherProjectMatch.OriginalText, .TranslationsOption = ImportFromAnotherProjectTranslations.AllTranslations, .AutomaticRefresh = True}
                vm.ResourceFile = rc
                h.Pump(CType(vm.ImportCommand, IAsyncRelayCommand).ExecuteAsync(Nothing))
                Assert.Empty(h.UnexpectedDialogs)
                Dim id = p.TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = "Greet").ID
                Assert.Equal("Hallo", p.TranslationStore.TranslationForIDAndLang(id, "de").Text)
            End Sub)
    End Sub

    ' Tools > Project properties, storage "XML files at project and solution level" chosen: the translations move to
    ' the solution's Sample_mlt.xml, the settings to VbWinApp_mlp.xml; VbWinApp_ml.xml leaves the project.
    <Fact>
    Public Sub ChangingTheDataStoreToSolutionXmlMovesTheTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                Properties(h, Function(x) enumProjectStorage.SolutionLevelXML)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal(enumProjectStorage.SolutionLevelXML, p.ProjectStorage)
                Assert.Contains("Grüßen", h.ReadFile("Sample_mlt.xml"))
                Assert.Contains("OriginalLanguageIetfTag", h.ReadFile("VbWinApp/VbWinApp_mlp.xml"))
                Assert.DoesNotContain("VbWinApp_ml.xml", h.ReadFile("VbWinApp/VbWinApp.vbproj"))
            End Sub)
    End Sub

    ' The store changed to SQL Server Compact: the project's store file starts from the shipped template and holds the translations.
    <Fact>
    Public Sub ChangingTheDataStoreToSqlCompactMovesTheTranslations()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "VbWinApp")
                AddGerman(h, p, "Greet", "Grüßen")
                h.Pump(p.ChangeDataStoreAsync(enumProjectStorage.SqlCompactDatabase))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal(enumProjectStorage.SqlCompactDatabase, p.ProjectStorage)
                Assert.Single(IO.Directory.GetFiles(h.Folder, "VbWinApp_ml.mlsdf", IO.SearchOption.AllDirectories))
                Assert.Contains(p.TranslationStore.TranslationsForLang("de", ITranslationStore.SortTranslations.stNone), Function(t) t.Text = "Grüßen")
            End Sub)
    End Sub

    ' VbWinApp, then CsLib moved to the solution-level store: CsLib's string IDs that the solution store already holds
    ' for other texts get new numbers, so each text keeps an ID of its own.
    <Fact>
    Public Sub MovingTwoProjectsToTheSolutionStoreRenumbersClashingIDs()
        ToolWindowHarness.Run(
            Sub(h)
                SelectProjects(h, "en-US")
                h.Pump(h.Project("VbWinApp").ChangeDataStoreAsync(enumProjectStorage.SolutionLevelXML))
                h.Pump(h.Project("CsLib").ChangeDataStoreAsync(enumProjectStorage.SolutionLevelXML))
                Assert.Empty(h.UnexpectedDialogs)
                Dim texts = h.Project("CsLib").TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone)
                Assert.Contains(texts, Function(t) t.Text = "Greet")
                Assert.Contains(texts, Function(t) t.Text = "Status:")
                Assert.Equal(texts.Count, texts.Select(Function(t) t.ID).Distinct().Count())
                Assert.Contains("Status:", h.ReadFile("Sample_mlt.xml"))
            End Sub)
    End Sub

    ' Tools > Project properties, alternative support ticked: Form1.vb gets ml_UpdateControls and its call.
    <Fact>
    Public Sub TurningOnAlternativeSupportInThePropertiesAddsMlUpdateControls()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "VbWinApp")
                Properties(h, Function(x)
                                  x.BeginEdit()
                                  x.AlternativeSupport = True
                                  h.Pump(x.EndEditAsync())
                                  Return x.ProjectStorage
                              End Function)
                Assert.Empty(h.UnexpectedDialogs)
                Dim form1 = h.ReadFile("VbWinApp/Form1.vb")
                Assert.Matches("Sub ml_UpdateControls\(\)\s+Dim resources As System.ComponentModel.ComponentResourceManager", form1)
                Assert.Matches("InitializeComponent\(\)\s+ml_UpdateControls\(\)", form1)
            End Sub)
    End Sub

    ' Tools > Project properties on CsLib (named resources), source code support switched to ml_string(), Yes to the
    ' question: the named resource in StatusControl.cs becomes an ml_string call with its text.
    <Fact>
    Public Sub SwitchingFromNamedResourcesToMlStringConvertsTheCalls()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "CsLib", MultiLangCommon.enumSourceCodeSupport.NamedResources)
                h.Answer(Of Form)(Sub(f)
                                      If f.GetType().Name = "MessageBoxForm" Then
                                          f.DialogResult = DialogResult.Yes
                                      Else
                                          h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                                          f.DialogResult = DialogResult.Cancel
                                      End If
                                  End Sub)
                Properties(h, Function(x)
                                  x.BeginEdit()
                                  x.SourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.MLString
                                  h.Pump(x.EndEditAsync())
                                  Return x.ProjectStorage
                              End Function)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("lblCaption.Text = ml.ml_string\(\d+, ?""Something went wrong""\);", h.ReadFile("CsLib/StatusControl.cs"))
            End Sub)
    End Sub

    ' Project list > <Select projects>, VbWinApp and CsLib ticked, original language for new projects German, OK (the
    ' several-projects answer to the new-project wizard): both open, each store holds de-DE as original language.
    <Fact>
    Public Sub SelectingNewProjectsWritesTheirOriginalLanguage()
        ToolWindowHarness.Run(
            Sub(h)
                SelectProjects(h, "de-DE")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("OriginalLanguageIetfTag</Name>\s*<TextValue>de-DE<", h.ReadFile("VbWinApp/VbWinApp_ml.xml"))
                Assert.Matches("OriginalLanguageIetfTag</Name>\s*<TextValue>de-DE<", h.ReadFile("CsLib/CsLib_ml.xml"))
            End Sub)
    End Sub

    ' The same with en-US: the SDK-style C# project CsLib gets its MlString module from the C# template, listing en-US.
    <Fact>
    Public Sub SelectingANewCSharpProjectAddsItsMlStringModule()
        ToolWindowHarness.Run(
            Sub(h)
                SelectProjects(h, "en-US")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("SupportedCultures = { ""en-US""", h.ReadFile("CsLib/MlString.cs"))
            End Sub)
    End Sub

    ' Generating the resource class of a shared C# project (CsLib plays one: the stand-in can't load a .shproj):
    ' Properties/Resources.designer.cs gets a property per string of Resources.resx.
    <Fact>
    Public Sub GeneratingTheCSharpResourceClassWritesTheDesignerFile()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "CsLib")
                GetType(MultiLangDteUtil.ProjectInfoBase).GetField("mSharedProject", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(p, True)
                Dim resx = p.Project.ProjectItems.Item("Properties").ProjectItems.Item("Resources.resx")
                p.ResXUtil.SetAndRunCustomTool(resx, False)
                Assert.Empty(h.UnexpectedDialogs)
                Dim code = h.ReadFile("CsLib/Properties/Resources.designer.cs")
                Assert.Contains("namespace CsLib.Properties", code)
                Assert.Contains("public static string ErrorText => ResourceManager.GetString(""ErrorText"", resourceCulture);", code)
            End Sub)
    End Sub

    ' Tools > Options (Command_properties): the General page, "Show comment column" switched, OK: the page is saved.
    <Fact>
    Public Sub TheOptionsCommandOpensAndSavesTheGeneralPage()
        ToolWindowHarness.Run(
            Sub(h)
                Dim shown As Boolean
                h.Answer(Of Form)(Sub(f)
                                      Dim page = CType(f.Controls.OfType(Of PropertyGrid)().Single().SelectedObject, GeneralOptions)
                                      shown = page.ShowCommentColumn
                                      page.ShowCommentColumn = Not shown
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
                h.Execute(h.Window.Command_properties)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains($"<ShowCommentColumn>{Not shown}</ShowCommentColumn>", h.ReadFile(".config/VisualStudioStandIn/DialogPage/MultiLangServices.GeneralOptions.xml"))
            End Sub)
    End Sub

    ''' <summary>Project list > &lt;Select projects&gt;: VbWinApp and CsLib ticked, the original language for new projects
    ''' chosen, OK; waits until both are open and scanned.</summary>
    Private Shared Sub SelectProjects(h As ToolWindowHarness, language As String)
        Answer(h, "frmSetLocalizable", AddressOf Activate)
        Answer(h, "frmSelectProjects", Sub(f)
                                            For Each p As ProjectInfoEx In CType(f.Controls.Find("dgvProjects", True)(0), DataGridView).DataSource
                                                p.Selected = p.ProjectName <> "CppApp"
                                            Next
                                            Dim languages = CType(f.Controls.Find("cbLanguages", True)(0), ComboBox)
                                            languages.SelectedItem = languages.Items.Cast(Of CultureInfo)().Single(Function(c) c.Name = language)
                                            f.GetType().GetMethod("CountSelectedAndEnableOKButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
                                            Click(f, "btOK")
                                        End Sub)
        h.Window.ProjectListSelectedItem = h.Window.ProjectList.OfType(Of MultiLangDteUtil.ProjectInfoDummy).Single(Function(d) d.SelectionType = MultiLangDteUtil.ProjectInfoDummy.enumSelectionType.SelectProjects)
        Dim limit = DateTime.Now.AddSeconds(120)
        ' CsLib, opened last, writes its store once its scan is done.
        Dim store = Path.Combine(h.Folder, "CsLib", "CsLib_ml.xml")
        Do Until (File.Exists(store) AndAlso File.ReadAllText(store).Contains("OriginalLanguageIetfTag")) OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
        h.Pump(Task.Delay(500))
    End Sub

    ''' <summary>Scans the project, its original language en-US seeded in the store (the new-project wizard's answer),
    ''' and makes it the menu commands' project. The scan's progress window works once shown and closes itself.</summary>
    Friend Shared Function Open(h As ToolWindowHarness, name As String, Optional sourceCode As MultiLangCommon.enumSourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.MLString) As ProjectInfoEx
        Answer(h, "frmSetLocalizable", AddressOf Activate)
        Dim p = h.Project(name)
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        p.SourceCodeSupport = sourceCode
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Window.RuntimeSupportMenuOpening()
        Return p
    End Function

    ''' <summary>Adds German to the project store with one translation (as the add-language and typing jobs do).</summary>
    Private Shared Sub AddGerman(h As ToolWindowHarness, p As ProjectInfoEx, original As String, translation As String)
        h.Pump(p.Languages.AddToPdbAsync(New MyCultureInfo(New CultureInfo("de")), p.TranslationStore))
        Dim id = p.TranslationStore.TranslationsForLang("en-US", ITranslationStore.SortTranslations.stNone).First(Function(t) t.Text = original).ID
        h.Pump(p.StoreTextAsync(id, p.Languages.GetByIetfTag("de"), translation, ITranslation.enumTranslationStatus.tsEdited))
    End Sub

    ''' <summary>Tools > Project properties, the window (WPF) played by window: it edits the project and returns the
    ''' storage chosen (Nothing: cancelled).</summary>
    Private Shared Sub Properties(h As ToolWindowHarness, window As Func(Of ProjectInfoEx, enumProjectStorage?))
        h.Pump(CType(GetType(ctlToolWindow).GetMethod("ProjectPropertiesAsync", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.Window, {window}), Task))
    End Sub

End Class
