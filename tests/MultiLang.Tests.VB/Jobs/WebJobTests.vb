Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual
Imports MultiLang.Tests.VB.ToolWindowHarness

Public Class WebJobTests

    ' Pick the web application with "scan": the .aspx page's texts (its controls' Text attributes) fill the controls grid;
    ' Rescan > Controls (the HTML scan of a web project) sees a text changed in the page.
    <Fact>
    Public Sub ScanningAWebProjectListsThePageTexts()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "WebApp")
                Assert.Contains("Welcome to the web sample", GridTexts(h.Controls))
                Assert.Contains("Send", GridTexts(h.Controls))
                Dim page = Path.Combine(h.Folder, "WebApp", "Default.aspx")
                File.WriteAllText(page, File.ReadAllText(page).Replace("Text=""Send""", "Text=""Submit"""))
                h.Execute(h.Window.Command_rescan_controls_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Submit", GridTexts(h.Controls))
                Assert.DoesNotContain("Send", GridTexts(h.Controls))
            End Sub, "Web.sln")
    End Sub

    ' Space on a page text in the controls grid localizes it: the tag gets a meta:resourcekey and its text a string ID.
    <Fact>
    Public Sub LocalizingAPageTextAddsItsResourceKey()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Welcome to the web sample")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<asp:Label ID=""lblWelcome"" runat=""server"" Text=""Welcome to the web sample"" meta:resourcekey=", h.ReadFile("WebApp/Default.aspx"))
                Assert.Contains("Welcome to the web sample", h.ReadFile("WebApp/App_Data/WebApp_ml.xml"))
            End Sub, "Web.sln")
    End Sub

    ' Space again on the localized text takes it back: the resource key leaves the page (open in the editor since the
    ' first Space showed the text there, so changed unsaved, as in Visual Studio), the property its string ID.
    <Fact>
    Public Sub UnlocalizingAPageTextRemovesItsResourceKey()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Welcome to the web sample")
                Localize(h, "Welcome to the web sample")
                Assert.Empty(h.UnexpectedDialogs)
                Dim doc = CType(h.Host.Dte.Solution.FindProjectItem(Path.Combine(h.Folder, "WebApp", "Default.aspx")).Document.Object("TextDocument"), EnvDTE.TextDocument)
                Assert.Contains("<asp:Label ID=""lblWelcome"" runat=""server"" Text=""Welcome to the web sample""/>", doc.StartPoint.CreateEditPoint().GetText(doc.EndPoint))
                Assert.Equal(-1, h.Project("WebApp").ProjectInfo.FindProperty("Default.aspx", "lblWelcome.Text").StringID)
            End Sub, "Web.sln")
    End Sub

    ' Space on a plain HTML text of the page: it becomes an expression reading a named resource of the project's resx
    ' (the default way for plain HTML), which holds the text.
    <Fact>
    Public Sub LocalizingPlainHtmlTextReadsItFromANamedResource()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Plain page text")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<p><%=WebApp.Properties.Resources.Plain_page_text%></p>", h.ReadFile("WebApp/Default.aspx"))
                Assert.Matches("Plain_page_text""[^>]*>\s*<value>Plain page text<", h.ReadFile("WebApp/Properties/Resources.resx"))
            End Sub, "Web.sln")
    End Sub

    ' Runtime Support > Store resources on WebApp with the label localized, German added and the label translated: the
    ' page's local resources (App_LocalResources\Default.aspx.resx and .de.resx) hold its texts and join the project.
    <Fact>
    Public Sub StoringResourcesWritesThePageLocalResx()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Welcome to the web sample")
                SourceAndResourceJobTests.AddLanguage(h, "WebApp", "de", "Welcome to the web sample", "Willkommen")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("lblWelcomeResource1.Text""[^>]*>\s*<value>Welcome to the web sample<", h.ReadFile("WebApp/App_LocalResources/Default.aspx.resx"))
                Assert.Matches("lblWelcomeResource1.Text""[^>]*>\s*<value>Willkommen<", h.ReadFile("WebApp/App_LocalResources/Default.aspx.de.resx"))
                Assert.Contains("App_LocalResources\Default.aspx.de.resx", h.ReadFile("WebApp/WebApp.csproj"))
            End Sub, "Web.sln")
    End Sub

    ' Runtime Support > Add language selection on WebApp: SelectLanguage.ascx and its C# code-behind come from the web
    ' template and join the project; the string class lists the project's languages.
    <Fact>
    Public Sub AddingTheLanguageSelectionAddsTheUserControl()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.Open(h, "WebApp", "MessageBoxForm", Sub(f) f.DialogResult = DialogResult.OK) ' "added to project"
                h.Execute(h.Window.Command_add_language_selection)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<asp:DropDownList ID=""lstLanguages""", h.ReadFile("WebApp/SelectLanguage.ascx"))
                Assert.Contains("class SelectLanguage", h.ReadFile("WebApp/SelectLanguage.ascx.cs"))
                Dim csproj = h.ReadFile("WebApp/WebApp.csproj")
                Assert.Contains("SelectLanguage.ascx""", csproj)
                Assert.Contains("SelectLanguage.ascx.cs""", csproj)
                Assert.Contains("SupportedCultures = { ""en-US""", h.ReadFile("WebApp/MlString.cs")) ' the list the control shows
            End Sub, "Web.sln")
    End Sub

    ' Tools > Upgrade ASP.NET 1.1 project: a page text localized in the store (as a 1.1 project's store holds it: page,
    ' control property, string ID) but without a meta:resourcekey in the page gets its resource key inserted.
    <Fact>
    Public Sub UpgradingAnAsp11ProjectInsertsTheResourceKeys()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = SourceAndResourceJobTests.Open(h, "WebApp").Project("WebApp")
                h.Pump(p.TranslationStore.NewStringIDAsync(1))
                h.Pump(p.StoreTextAsync(1, p.Languages.GetByIetfTag("en-US"), "Welcome to the web sample", ITranslation.enumTranslationStatus.tsOriginalText))
                h.Pump(p.ProjectInfo.AddPropertyAsync("Default.aspx", "lblWelcome.Text", 1, True, "lblWelcome.Text", False))
                h.Execute(h.Window.Command_rescan_controls_current_project)
                h.Execute(h.Window.Command_upgrade_asp_1p1_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<asp:Label ID=""lblWelcome"" runat=""server"" Text=""Welcome to the web sample"" meta:resourcekey=""lblWelcomeResource1""/>", h.ReadFile("WebApp/Default.aspx"))
                Assert.Contains("<asp:Button ID=""btnSend"" runat=""server"" Text=""Send"" />", h.ReadFile("WebApp/Default.aspx"))
                Assert.True(h.Window.Enabled_UI) ' the tool window is usable again
            End Sub, "Web.sln")
    End Sub

    ''' <summary>Selects the controls grid's row showing text and presses Space on it, as a user would.</summary>
    Private Shared Sub Localize(h As ToolWindowHarness, text As String)
        Dim g = h.Controls
        g.ExpandAll()
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text)).Cells(1)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)})
        Dim limit = DateTime.Now.AddSeconds(60) ' the key handler runs on its own (Async Sub) with the tool window disabled
        Do Until h.Window.Enabled_UI OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
    End Sub

End Class
