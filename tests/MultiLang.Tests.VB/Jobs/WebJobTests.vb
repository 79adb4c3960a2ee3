Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports TreeGridViewVirtual

Public Class WebJobTests

    ' Pick the web application with "scan": the .aspx page's texts (controls' Text attributes) fill the controls grid.
    <Fact>
    Public Sub ScanningAWebProjectListsThePageTexts()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim texts = GridTexts(h.Controls)
                Assert.Contains("Welcome to the web sample", texts)
                Assert.Contains("Send", texts)
            End Sub, "Web.sln")
    End Sub

    ' Space on a page text in the controls grid localizes it: the tag gets a meta:resourcekey and its text a string ID.
    <Fact>
    Public Sub LocalizingAPageTextAddsItsResourceKey()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Welcome to the web sample", Function() h.ReadFile("WebApp/Default.aspx").Contains("meta:"))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<asp:Label ID=""lblWelcome"" runat=""server"" Text=""Welcome to the web sample"" meta:resourcekey=", h.ReadFile("WebApp/Default.aspx"))
                Assert.Contains("Welcome to the web sample", h.ReadFile("WebApp/App_Data/WebApp_ml.xml"))
            End Sub, "Web.sln")
    End Sub

    ' Runtime Support > Store resources on WebApp with the label localized, German added and the label translated: the page's local resources
    ' (App_LocalResources\Default.aspx.resx and .de.resx) hold its texts and join the project.
    <Fact>
    Public Sub StoringResourcesWritesThePageLocalResx()
        ToolWindowHarness.Run(
            Sub(h)
                Localize(SourceAndResourceJobTests.Open(h, "WebApp"), "Welcome to the web sample", Function() h.ReadFile("WebApp/Default.aspx").Contains("meta:"))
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

    ''' <summary>Scans WebApp (its original language in the store, as the new-project wizard leaves it).</summary>
    Private Shared Sub Open(h As ToolWindowHarness)
        Dim p = h.Project("WebApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        Console.WriteLine(String.Join(Environment.NewLine, h.UnexpectedDialogs))
        Assert.Empty(h.UnexpectedDialogs)
    End Sub

    ''' <summary>Selects the controls grid's row showing text and presses Space on it, as a user would.</summary>
    Private Shared Sub Localize(h As ToolWindowHarness, text As String, done As Func(Of Boolean))
        Dim g = h.Controls
        g.ExpandAll()
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = text)).Cells(1)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)})
        Dim limit = DateTime.Now.AddSeconds(60) ' the key handler runs on its own (Async Sub)
        Do Until done() OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
    End Sub

    Private Shared Function GridTexts(g As TreeGridView) As List(Of String)
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

End Class
