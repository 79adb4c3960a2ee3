Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class StoreAppJobTests

    ' Pick the Windows Store app with "scan", no original language seeded: the project file's DefaultLanguage is the
    ' original, the Strings\<language> folders give the languages, the .resw texts (German too) fill the resources grid
    ' and the store, and the string class (from the store template) lists the languages.
    <Fact>
    Public Sub ScanningAStoreAppReadsItsLanguagesAndResw()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim p = h.Project("StoreApp")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal("en-US", p.OriginalIetfTag)
                Assert.True(p.Languages.ExistsByIetfTag("de"))
                Assert.Contains("Hello from the store", GridTexts(h.Resources))
                Assert.Contains("Hello from the store", GridTexts(h.Controls)) ' the x:Uid text
                Assert.Contains("Press me", GridTexts(h.Controls))
                Assert.Contains("Hallo aus dem Store", h.ReadFile("StoreApp/StoreApp_ml.xml"))
                Assert.Matches("SupportedCultures = { ""(en-US|de)"", ""(en-US|de)"" }", h.ReadFile("StoreApp/MlString.cs"))
            End Sub, "Store.sln")
    End Sub

    ' Runtime Support > Store resources with French added and the text translated: Strings\fr\Resources.resw holds it
    ' and joins the project as a PRI resource.
    <Fact>
    Public Sub StoringResourcesWritesTheLanguageResw()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(Open(h), "StoreApp", "fr", "Hello from the store", "Bonjour du magasin")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("txtHello.Text""[^>]*>\s*<value>Bonjour du magasin<", h.ReadFile("StoreApp/Strings/fr/Resources.resw"))
                Assert.Contains("<PRIResource Include=""Strings\fr\Resources.resw""", h.ReadFile("StoreApp/StoreApp.csproj"))
            End Sub, "Store.sln")
    End Sub

    ' Space on the button's text in the controls grid localizes it: the element gets an x:Uid, and the page's named
    ' resources (Strings\en-US\Resources.resw) hold the text under the Uid and property.
    <Fact>
    Public Sub LocalizingAPageTextGivesItAnUidAndAResource()
        ToolWindowHarness.Run(
            Sub(h)
                Press(Open(h), "Press me", Sub(g) GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)}))
                ToolWindowHarness.PumpUntil(h, Function() h.ReadFile("StoreApp/Strings/en-US/Resources.resw").Contains("<value>Press me<"))
                Dim uid = Text.RegularExpressions.Regex.Match(h.ReadFile("StoreApp/MainPage.xaml"), "<Button x:Name=""btnOk"" Content=""Press me"" x:Uid=""(\w+)""").Groups(1).Value
                Assert.NotEmpty(uid)
                Assert.Matches(uid & ".Content""[^>]*>\s*<value>Press me<", h.ReadFile("StoreApp/Strings/en-US/Resources.resw"))
            End Sub, "Store.sln")
    End Sub

    ' Typing a new original text for the localized button text: the page's markup and its .resw get it.
    <Fact>
    Public Sub TypingANewOriginalTextWritesItIntoThePage()
        ToolWindowHarness.Run(
            Sub(h)
                Press(Open(h), "Press me", Sub(g) GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)}))
                ToolWindowHarness.PumpUntil(h, Function() h.Window.Enabled_UI AndAlso h.ReadFile("StoreApp/Strings/en-US/Resources.resw").Contains("<value>Press me<")) ' localized, the handler done
                Press(h, "Press me", Sub(g)
                                         g.CurrentCell = g.CurrentRow.Cells(g.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = "en-US").Index)
                                         Assert.True(g.BeginEdit(False))
                                         g.EditingControl.Text = "Push me"
                                         g.EndEdit()
                                     End Sub)
                ToolWindowHarness.PumpUntil(h, Function() h.ReadFile("StoreApp/MainPage.xaml").Contains("Content=""Push me""") AndAlso
                    Text.RegularExpressions.Regex.IsMatch(h.ReadFile("StoreApp/Strings/en-US/Resources.resw"), ".Content""[^>]*>\s*<value>Push me<"))
            End Sub, "Store.sln")
    End Sub

    ' Space on a source string of the store app: it becomes ml.GetString of a named resource, which the .resw holds.
    <Fact>
    Public Sub LocalizingASourceStringReadsItFromTheResw()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim g = h.Source
                g.ExpandAll()
                g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = "Welcome to the store")).Cells(1)
                GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)})
                ToolWindowHarness.PumpUntil(h, Function() h.ReadFile("StoreApp/MainPage.xaml.cs").Contains("ml.GetString"))
                Dim name = Text.RegularExpressions.Regex.Match(h.ReadFile("StoreApp/MainPage.xaml.cs"), "return ml\.GetString\(""(\w+)""\);").Groups(1).Value
                Assert.NotEmpty(name)
                Assert.Matches(name & """[^>]*>\s*<value>Welcome to the store<", h.ReadFile("StoreApp/Strings/en-US/Resources.resw"))
            End Sub, "Store.sln")
    End Sub

    ' Runtime Support > Add language selection, "Add Now": the SelectLanguage page (with the app's cultures) joins the
    ' project, and OnLaunched navigates to it with the start page and its arguments.
    <Fact>
    Public Sub AddingTheLanguageSelectionPage()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h, "frmAddLanguageSelect2", AddressOf TemplateJobTests.AddNow)
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<Page x:Class=""MultiLang.SelectLanguage""", h.ReadFile("StoreApp/SelectLanguage.xaml"))
                Assert.Matches("SupportedCultures = { ""(en-US|de)"", ""(en-US|de)"" }", h.ReadFile("StoreApp/SelectLanguage.xaml.cs"))
                Assert.Contains("SelectLanguage.xaml.cs""", h.ReadFile("StoreApp/StoreApp.csproj"))
                Assert.Matches("MultiLang.SelectLanguageParameters\s+sl = new MultiLang.SelectLanguageParameters { MainPageType = typeof\(MainPage\), Arguments = e.Arguments } ;\s+rootFrame.Navigate\(typeof\(MultiLang.SelectLanguage\), sl\);", h.ReadFile("StoreApp/App.xaml.cs"))
            End Sub, "Store.sln")
    End Sub

    ' The German column's Remove language, Yes: Strings\de\Resources.resw leaves the project and the disk.
    <Fact>
    Public Sub RemovingALanguageDeletesItsResw()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = Open(h, "frmRemoveLanguage", Sub(f) f.DialogResult = DialogResult.Yes).Project("StoreApp")
                Dim w = h.Window.GetType()
                w.GetField("MouseClickIetfTag", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Window, "de")
                w.GetField("MouseClickLang", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Window, p.Languages.GetByIetfTag("de"))
                ToolWindowHarness.Invoke(h.Window, "cmiRemoveLanguage_Click", Nothing, EventArgs.Empty)
                ToolWindowHarness.PumpUntil(h, Function() Not File.Exists(Path.Combine(h.Folder, "StoreApp", "Strings", "de", "Resources.resw")))
                Assert.DoesNotContain("Strings\de\Resources.resw", h.ReadFile("StoreApp/StoreApp.csproj"))
            End Sub, "Store.sln")
    End Sub

    ''' <summary>Picks StoreApp with "scan" and makes it the menu commands' project; the named dialog gets the answer, any
    ''' other is cancelled and listed.</summary>
    Private Shared Function Open(h As ToolWindowHarness, Optional dialog As String = Nothing, Optional answer As Action(Of Form) = Nothing) As ToolWindowHarness
        h.Answer(Of Form)(Sub(f)
                              If f.GetType().Name = dialog Then
                                  answer(f)
                              Else
                                  h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                                  f.DialogResult = DialogResult.Cancel
                              End If
                          End Sub)
        h.Execute(h.Window.Command_select_project_scan, h.Project("StoreApp"))
        h.Window.RuntimeSupportMenuOpening()
        Return h
    End Function

    ''' <summary>Selects the controls grid row showing text and acts on the grid, as a user would; pumps while the tool window
    ''' is disabled (a key handler runs on its own, an Async Sub).</summary>
    Private Shared Sub Press(h As ToolWindowHarness, text As String, act As Action(Of TreeGridView))
        Dim g = h.Controls
        g.ExpandAll()
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text)).Cells(1)
        act(g)
        Dim limit = DateTime.Now.AddSeconds(60)
        Do Until h.Window.Enabled_UI OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
    End Sub

End Class
