Imports System.Windows.Forms
Imports MultiLangCommon
Imports MultiLang.Tests.VB.ToolWindowHarness

' The ASP.NET Core jobs on a user's ASP.NET Core project (tests/data/Sample/CoreWebApp, solution AspNetCore.sln): the
' product knows it by its project file's Sdk (Microsoft.NET.Sdk.Web) and localizes it with IStringLocalizer, the mode the
' project is opened in here.
Public Class AspNetCoreJobTests

    ' Pick the project with "scan": the Razor view's texts and the controller's string fill the source grid.
    <Fact>
    Public Sub ScanningListsTheViewAndSourceTexts()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                Assert.Empty(h.UnexpectedDialogs)
                Dim texts = GridTexts(h.Source)
                Assert.Contains("Our products", texts)
                Assert.Contains("Prices include tax.", texts)
                Assert.Contains("Welcome to the shop", texts)
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on a text of the view: the view injects an IViewLocalizer and reads the text from it; the view's resx in the
    ' project's resource directory joins the project.
    <Fact>
    Public Sub LocalizingARazorTextReadsItFromTheViewLocalizer()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Our products", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Views/Home/Index.cshtml").Contains("Localizer["))
                Assert.Empty(h.UnexpectedDialogs)
                Dim view = h.ReadFile("CoreWebApp/Views/Home/Index.cshtml")
                Assert.Contains("@inject IViewLocalizer Localizer", view)
                Assert.Contains("<h1>@Localizer[""Our products""]</h1>", view)
                Assert.Contains("Resources\Views\Home\Index.resx", h.ReadFile("CoreWebApp/CoreWebApp.csproj"))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on the controller's string: it becomes the indexer of the controller's IStringLocalizer field (the one it has);
    ' the controller's resx in the resource directory joins the project.
    <Fact>
    Public Sub LocalizingASourceStringReadsItFromTheStringLocalizer()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Welcome to the shop", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Controllers/HomeController.cs").Contains("_localizer["))
                Assert.Empty(h.UnexpectedDialogs)
                Dim code = h.ReadFile("CoreWebApp/Controllers/HomeController.cs")
                Assert.Contains("ViewData[""Message""] = _localizer[""Welcome to the shop""];", code)
                Assert.Single(Text.RegularExpressions.Regex.Matches(code, "IStringLocalizer<HomeController> _localizer;"))
                Assert.Contains("Resources\Controllers\HomeController.resx", h.ReadFile("CoreWebApp/CoreWebApp.csproj"))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on the string of a plain class with no using directive, answered "Localizer" (the per-class question is WPF,
    ' so its answer stands in the class's support mode): the class gets the using, the field and a public constructor.
    <Fact>
    Public Sub LocalizingAPlainClassStringGivesItAnInjectableLocalizer()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                ProjectInfoExtensions.SuppportModeInClass(p)("CoreWebApp.Models.StockReport") = enumSourceCodeSupport.StringLocalizer
                SourceAndResourceJobTests.Press(h, h.Source, "Stock on hand", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Models/StockReport.cs").Contains("_localizer["))
                Assert.Empty(h.UnexpectedDialogs)
                Dim code = h.ReadFile("CoreWebApp/Models/StockReport.cs")
                Assert.Contains("using Microsoft.Extensions.Localization;", code)
                Assert.Contains("return _localizer[""Stock on hand""];", code)
                Assert.Contains("public StockReport(IStringLocalizer<StockReport> localizer)", code)
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on the first string of a plain class, then on its second: the using, field and constructor the first added moved
    ' the class's lines, so it is rescanned first, its plain literal among the localizer's strings; the second is localized too.
    <Fact>
    Public Sub LocalizingTwoStringsOfAPlainClassLocalizesBoth()
        ToolWindowHarness.Run(
            Sub(h)
                Dim p = ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                ProjectInfoExtensions.SuppportModeInClass(p)("CoreWebApp.Models.StockReport") = enumSourceCodeSupport.StringLocalizer
                SourceAndResourceJobTests.Press(h, h.Source, "Stock on hand", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Models/StockReport.cs").Contains("_localizer["))
                SourceAndResourceJobTests.Press(h, h.Source, "Counted at closing", Keys.Space, Function() h.UnexpectedDialogs.Count > 0 OrElse h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Models/StockReport.cs").Contains("_localizer[""Counted"))
                Assert.Empty(h.UnexpectedDialogs)
                Dim code = h.ReadFile("CoreWebApp/Models/StockReport.cs")
                Assert.Contains("return _localizer[""Stock on hand""];", code)
                Assert.Contains("return _localizer[""Counted at closing""];", code)
            End Sub, "AspNetCore.sln")
    End Sub

    ' Runtime Support > Store resources with the controller's string localized, German added and the string translated:
    ' the controller's German resx in the resource directory holds the translation and joins the project.
    <Fact>
    Public Sub StoringResourcesWritesTheClassResxOfTheLanguage()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Welcome to the shop", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Controllers/HomeController.cs").Contains("_localizer["))
                SourceAndResourceJobTests.AddLanguage(h, "CoreWebApp", "de", "Welcome to the shop", "Willkommen im Laden")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("<data name=""Welcome to the shop""[^>]*>\s*<value>Willkommen im Laden<", h.ReadFile("CoreWebApp/Resources/Controllers/HomeController.de.resx"))
                Assert.Contains("Resources\Controllers\HomeController.de.resx", h.ReadFile("CoreWebApp/CoreWebApp.csproj"))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on a view text, a click on its row, Space again: the click shows the text where it now stands (the view's nodes
    ' moved with every line the localizing added) and the second Space gives the literal back in the view.
    <Fact>
    Public Sub LocalizingAViewTextAndBackGivesTheLiteral()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Our products", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Views/Home/Index.cshtml").Contains("Localizer["))
                NavigationJobTests.ClickRow(h.Source, "Our products")
                PumpUntil(h, Function() CType(h.Host.Dte.ActiveDocument?.Object("TextDocument"), EnvDTE.TextDocument)?.Selection.Text = "@Localizer[""Our products""]")
                h.Host.Dte.ActiveDocument.Close() ' the view is saved by the next Space again, as when it isn't open
                SourceAndResourceJobTests.Press(h, h.Source, "Our products", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Views/Home/Index.cshtml").Contains("<h1>Our products</h1>"))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("<h1>Our products</h1>", h.ReadFile("CoreWebApp/Views/Home/Index.cshtml"))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Rescan source after a view text is localized: the @inject line the program put in the view is a directive, not a
    ' text to localize; the view's resx found in the resource directory is taken as the view's own without an error.
    <Fact>
    Public Sub RescanningAViewDoesNotListTheInjectLine()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Our products", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Views/Home/Index.cshtml").Contains("Localizer["))
                h.Execute(h.Window.Command_rescan_source_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.DoesNotContain(GridTexts(h.Source), Function(t) t.Contains("IViewLocalizer"))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Rescan source after the controller's string is localized: of the controller's strings only the localizer's indexers
    ' are read from its resx (ViewData["Message"] is a plain literal); the controller's rows stay, the string's among them.
    <Fact>
    Public Sub RescanningALocalizedClassKeepsItsRows()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Welcome to the shop", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Controllers/HomeController.cs").Contains("_localizer["))
                h.Execute(h.Window.Command_rescan_source_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("Welcome to the shop", GridTexts(h.Source))
            End Sub, "AspNetCore.sln")
    End Sub

    ' Space on the controller's string, then a new text typed into its original-language cell: the indexer and the
    ' controller's resx key follow the text; a rescan keeps the string's ID and shows the new text.
    <Fact>
    Public Sub TypingANewOriginalTextOfALocalizedClassStringRenamesItsKey()
        ToolWindowHarness.Run(
            Sub(h)
                ProjectJobTests.Open(h, "CoreWebApp", enumSourceCodeSupport.StringLocalizer)
                SourceAndResourceJobTests.Press(h, h.Source, "Welcome to the shop", Keys.Space, Function() h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Controllers/HomeController.cs").Contains("_localizer["))
                Dim id = EditingJobTests.Node(h.Source, "Welcome to the shop").StringId
                Dim english = h.Source.Columns.OfType(Of clsDgvLanguageTextColumn)().Single(Function(c) c.LanguageIetfTag = "en-US").Index
                EditingJobTests.Type(h, "Welcome to the shop", english, "Welcome to our shop", Keys.None, h.Source)
                PumpUntil(h, Function() h.UnexpectedDialogs.Count > 0 OrElse h.Window.Enabled_UI AndAlso h.ReadFile("CoreWebApp/Controllers/HomeController.cs").Contains("our shop"))
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Contains("ViewData[""Message""] = _localizer[""Welcome to our shop""];", h.ReadFile("CoreWebApp/Controllers/HomeController.cs"))
                Dim resx = h.ReadFile("CoreWebApp/Resources/Controllers/HomeController.resx")
                Assert.Contains("<data name=""Welcome to our shop""", resx)
                Assert.DoesNotContain("<data name=""Welcome to the shop""", resx)
                h.Execute(h.Window.Command_rescan_source_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal(id, EditingJobTests.Node(h.Source, "Welcome to our shop")?.StringId)
            End Sub, "AspNetCore.sln")
    End Sub

End Class
