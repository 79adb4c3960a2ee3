Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports TreeGridViewVirtual

' The WPF jobs on a user's WPF project (tests/data/Sample/WpfApp, solution Wpf.sln): the product reads and edits its
' XAML, code and resx through the DTE.
Public Class WpfJobTests

    ' Scan (1.4, XAML part): the window's texts are rows of the controls grid, a text already localized with the markup
    ' extension ({m:Lang name}) shows its named resource's text.
    <Fact>
    Public Sub ScanningAWpfProjectReadsItsXaml()
        ToolWindowHarness.Run(
            Sub(h)
                Edit(h, "</StackPanel>", "<Label Content=""{m:Lang GreetingText}"" /></StackPanel>")
                Edit(h, "<Window ", "<Window xmlns:m=""clr-namespace:MultiLanguageMarkup"" ")
                Scan(h)
                Dim texts = GridTexts(h.Controls)
                Assert.Contains("Main window", texts)
                Assert.Contains("Press me", texts)
                Assert.Contains("Hello from WPF", texts)
                Assert.Contains("Good day from WPF", texts)
            End Sub, "Wpf.sln")
    End Sub

    ' Localize a XAML text (3.3, Space on its row): the attribute becomes the markup extension {m:Lang name} and the
    ' text goes into the project's named resources.
    <Fact>
    Public Sub SpaceOnAXamlTextLocalizesIt()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h)
                Press(h, h.Controls, "Press me", Keys.Space, Function() h.ReadFile("WpfApp/My Project/Resources.resx").Contains("Press_me"))
                Assert.Contains("<Button x:Name=""btnOk"" Content=""{m:Lang Press_me}"" />", h.ReadFile("WpfApp/MainWindow.xaml"))
                Assert.Contains("xmlns:m=""clr-namespace:MultiLanguageMarkup""", h.ReadFile("WpfApp/MainWindow.xaml"))
                Assert.Contains("<data name=""Press_me""><value>Press me</value></data>", h.ReadFile("WpfApp/My Project/Resources.resx"))
            End Sub, "Wpf.sln")
    End Sub

    ' Space again on the localized XAML text takes the markup extension back out: the attribute holds the text again.
    <Fact>
    Public Sub SpaceOnALocalizedXamlTextRestoresTheText()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h)
                Press(h, h.Controls, "Press me", Keys.Space, Function() h.ReadFile("WpfApp/MainWindow.xaml").Contains("{m:Lang Press_me}"))
                Press(h, h.Controls, "Press me", Keys.Space, Function() Not h.ReadFile("WpfApp/MainWindow.xaml").Contains("{m:Lang Press_me}"))
                Assert.Contains("<Button x:Name=""btnOk"" Content=""Press me"" />", h.ReadFile("WpfApp/MainWindow.xaml"))
            End Sub, "Wpf.sln")
    End Sub

    ' With the WPF option "generate x:Uid" on, a localized XAML element also gets an x:Uid.
    <Fact>
    Public Sub LocalizingAXamlTextCanGiveTheElementAnUid()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h)
                MultiLangServices.SettingsService.WPFProjectSettings.WpfGenerateUid = True
                Press(h, h.Controls, "Press me", Keys.Space, Function() h.ReadFile("WpfApp/MainWindow.xaml").Contains("x:Uid"))
                Assert.Contains("<Button x:Name=""btnOk"" Content=""{m:Lang Press_me}"" x:Uid=""ML_0000"" />", h.ReadFile("WpfApp/MainWindow.xaml"))
            End Sub, "Wpf.sln")
    End Sub

    ' Migrate old-style XAML localization (1.13): a text bound to a numbered resource ({x:Static ml:MultiLang._N}) becomes
    ' {m:Lang name} of the named resources, and the window's code loses its ml_UpdateControls. The scan asks first (WPF
    ' window): the run starts at the migration taking its answer, after a controls rescan of the old-style XAML.
    <Fact>
    Public Sub OldStyleXamlLocalizationIsMigrated()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = ScanOldStyle(h)
                Edit(h, "WpfApp/MainWindow.xaml.vb", "End Class", "    Private Sub ml_UpdateControls()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf & "End Class")
                Dim asked As New List(Of String)
                Dim query As Func(Of IEnumerable(Of String), Boolean?) = Function(files)
                                                                               asked.AddRange(files)
                                                                               Return True
                                                                           End Function
                h.Pump(CType(GetType(ctlToolWindow).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).Single(
                    Function(m) m.Name = "RemoveOldStyleXamlLocalizationAsync" AndAlso m.GetParameters().Length = 2).Invoke(h.Window, {p, query}), Task))
                Assert.Equal({"MainWindow.xaml"}, asked)
                Assert.Contains("<Button x:Name=""btnOk"" Content=""{m:Lang Press_me}"" />", h.ReadFile("WpfApp/MainWindow.xaml"))
                Assert.DoesNotContain("ml_UpdateControls", h.ReadFile("WpfApp/MainWindow.xaml.vb"))
            End Sub, "Wpf.sln")
    End Sub

    ' Add the language-selection window (7.3, WPF): the window from the WPF templates joins the project and the
    ' application's Startup handler shows it.
    <Fact>
    Public Sub AddingTheLanguageSelectionWindowToAWpfProject()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h)
                ToolWindowHarness.Answer(h, "frmAddLanguageSelect2", AddressOf TemplateJobTests.AddNow)
                h.Window.RuntimeSupportMenuOpening()
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Dim vbproj = h.ReadFile("WpfApp/WpfApp.vbproj")
                Assert.Contains("<Page Include=""SelectLanguage.xaml"" />", vbproj)
                Assert.Contains("<Compile Include=""SelectLanguage.xaml.vb"">", vbproj)
                Assert.Contains("Private SupportedCultures() As String = { ""en-US"" } 'MLHIDE", h.ReadFile("WpfApp/SelectLanguage.xaml.vb"))
                Assert.Contains("Startup=""Application_Startup""", h.ReadFile("WpfApp/Application.xaml"))
                Assert.Matches("Private Sub Application_Startup \(.*\)\s+'.*\s+.*\s+.*\s+Dim sl As New MultiLang.SelectLanguage\s+sl.LoadSettingsAndShow", h.ReadFile("WpfApp/Application.xaml.vb"))
            End Sub, "Wpf.sln")
    End Sub

    ' The same on a C# WPF project (tests/data/Sample/CsWpfApp): the C# templates, the window and the markup extension
    ' module, this one with the project's root namespace.
    <Fact>
    Public Sub AddingTheLanguageSelectionWindowToACSharpWpfProject()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "CsWpfApp")
                ToolWindowHarness.Answer(h, "frmAddLanguageSelect2", AddressOf TemplateJobTests.AddNow)
                h.Window.RuntimeSupportMenuOpening()
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<Compile Include=""SelectLanguage.xaml.cs"">", h.ReadFile("CsWpfApp/CsWpfApp.csproj"))
                Assert.Contains("private static string[] SupportedCultures = { ""en-US"" } ; //MLHIDE", h.ReadFile("CsWpfApp/SelectLanguage.xaml.cs"))
                Assert.Matches("private void Application_Startup \(.*\)\s+\{\s+//.*\s+.*\s+.*\s+MultiLang.SelectLanguage sl = new MultiLang.SelectLanguage\(\) ;\s+sl.LoadSettingsAndShow\(\) ;", h.ReadFile("CsWpfApp/App.xaml.cs"))
                Assert.Contains("public const string RootNamespace = ""CsWpfApp"";", h.ReadFile("CsWpfApp/MLExtension.cs"))
            End Sub, "Wpf.sln")
    End Sub

    ' Tools > Update supported cultures (2.7, its notice answered OK) on the WPF project: the markup extension module
    ' MLExtension.vb gets the project's root namespace, by which it finds Resources.resx.
    <Fact>
    Public Sub UpdatingSupportedCulturesWritesTheRootNamespaceIntoTheMarkupExtension()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h)
                h.Answer(Of Form)(Sub(f) f.DialogResult = If(f.GetType().Name = "MessageBoxForm", DialogResult.OK, DialogResult.Cancel))
                ' (Opening the project wrote it already: the module as the template gives it.)
                Edit(h, "WpfApp/MLExtension.vb", "Public Const RootNamespace As string = ""WpfApp""", "Public Shared RootNamespace As String = """"")
                h.Pump(h.Window.RefreshMenuOpeningAsync())
                h.Execute(h.Window.Command_update_supported_cultures)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Public Const RootNamespace As string = ""WpfApp""", h.ReadFile("WpfApp/MLExtension.vb"))
            End Sub, "Wpf.sln")
    End Sub

    ' Project properties (3.17, WPF part; the window is WPF: the run starts at the method taking its result), source code
    ' support switched from ml_string() to named resources, Yes to the question: the XAML text bound to its numbered
    ' resource becomes {m:Lang name}, and the text a named resource.
    <Fact>
    Public Sub SwitchingToNamedResourcesConvertsTheNumberedXamlResources()
        ToolWindowHarness.Run(
            Sub(h)
                ScanOldStyle(h)
                h.Answer(Of Form)(Sub(f) f.DialogResult = If(f.GetType().Name = "MessageBoxForm", DialogResult.Yes, DialogResult.Cancel))
                Dim window As Func(Of MultiLangProject.ProjectInfoEx, MultiLangServices.enumProjectStorage?) =
                    Function(x)
                        x.BeginEdit()
                        x.SourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.NamedResources
                        h.Pump(x.EndEditAsync())
                        Return x.ProjectStorage
                    End Function
                h.Pump(CType(GetType(ctlToolWindow).GetMethod("ProjectPropertiesAsync", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.Window, {window}), Task))
                Assert.Contains("<Button x:Name=""btnOk"" Content=""{m:Lang Press_me}"" />", h.ReadFile("WpfApp/MainWindow.xaml"))
                Assert.Contains("<data name=""Press_me""><value>Press me</value></data>", h.ReadFile("WpfApp/My Project/Resources.resx"))
            End Sub, "Wpf.sln")
    End Sub

    ''' <summary>Scans WpfApp, then binds the button's text to a numbered resource the old way and rescans its controls
    ''' (a full scan would ask about migrating them, in a WPF window).</summary>
    Private Shared Function ScanOldStyle(h As ToolWindowHarness) As MultiLangProject.ProjectInfoEx
        Scan(h)
        Dim id = NewString(h, "Press me")
        Edit(h, "Content=""Press me""", $"Content=""{{x:Static ml:MultiLang._{id}}}""")
        Edit(h, "<Window ", "<Window xmlns:ml=""clr-namespace:WpfApp.ml_resources"" ")
        h.Pump(h.Window.RefreshMenuOpeningAsync())
        h.Execute(h.Window.Command_rescan_controls_current_project)
        Return h.Project("WpfApp")
    End Function

    ''' <summary>A new string of the project store in the original language; its ID.</summary>
    Private Shared Function NewString(h As ToolWindowHarness, text As String) As Integer
        Dim p = h.Project("WpfApp")
        Dim t = p.TranslationStore.NewStringIDAsync(String.Empty)
        h.Pump(t)
        h.Pump(p.StoreTextAsync(t.Result, p.Languages.GetByIetfTag("en-US"), text, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText))
        Return t.Result
    End Function

    Private Shared Sub Edit(h As ToolWindowHarness, text As String, replacement As String)
        Dim f = Path.Combine(h.Folder, "WpfApp", "MainWindow.xaml")
        File.WriteAllText(f, File.ReadAllText(f).Replace(text, replacement))
    End Sub

    ''' <summary>Code is changed in its editor, and saved, as the user does.</summary>
    Private Shared Sub Edit(h As ToolWindowHarness, name As String, text As String, replacement As String)
        Dim doc = h.Host.Dte.Solution.FindProjectItem(Path.Combine(h.Folder, name)).Open().Document
        CType(doc.Object("TextDocument"), EnvDTE.TextDocument).ReplacePattern(text, replacement, 0, Nothing)
        doc.Save()
        Assert.Contains(replacement, h.ReadFile(name))
    End Sub

    ''' <summary>Selects the grid row showing text and presses the key on it, as a user would; pumps until done holds.</summary>
    Private Shared Sub Press(h As ToolWindowHarness, g As TreeGridView, text As String, key As Keys, done As Func(Of Boolean))
        g.ExpandAll()
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text)).Cells(1)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(key)})
        Dim limit = DateTime.Now.AddSeconds(60)
        Do Until done() OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
    End Sub

    Private Shared Sub Scan(h As ToolWindowHarness, Optional project As String = "WpfApp")
        Dim p = h.Project(project)
        ' The original language comes from the new-project wizard (WPF): it is in the project store already.
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        Assert.Empty(h.UnexpectedDialogs)
    End Sub

    Private Shared Function GridTexts(g As TreeGridView) As List(Of String)
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().SelectMany(
            Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

End Class
