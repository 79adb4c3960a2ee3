using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Immutable;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeActions;
using Microsoft.CodeAnalysis.CodeFixes;
using Microsoft.CodeAnalysis.Diagnostics;
using Microsoft.CodeAnalysis.Text;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using Microsoft.VisualStudio.Threading;
using MultiLangCodeAnalyzer;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangProject;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangCodeAnalyzer
{
    // The fixes run as in the IDE: the analyzer assembly's exported providers over a copy of the sample solution
    // opened in the stand-in host, one copy for the process (the providers' project service is process-wide).
    [Collection("MultiLangServices")]
    public class CodeFixTests
    {
        static string _dir;
        static VisualStudioHost _host;
        static List<CodeFixProvider> _providers;
        static object _projects;
        static readonly FieldInfo Projects = typeof(ProjectService).GetField("_projects", BindingFlags.NonPublic | BindingFlags.Static);

        static string SampleDir([CallerFilePath] string here = "")
            => Path.GetFullPath(Path.Combine(Path.GetDirectoryName(here), "..", "..", "data", "Sample"));

        static void OnSample(Func<string, Task> body)
        {
            Exception error = null;
            var thread = new Thread(() =>
            {
                // The project service and the DTE the services hold are this class's while it runs, and given back after.
                var (projects, dte) = (Projects.GetValue(null), GlobalService.oDte);
                try
                {
                    Projects.SetValue(null, _projects);
                    GlobalService.oDte = _host?.Dte;
                    ThreadHelper.UseCurrentThreadAsUIThread();
                    ThreadHelper.JoinableTaskFactory.Run(async () => { await OpenAsync(); await body(_dir); });
                }
                catch (Exception e) { error = e; }
                finally
                {
                    _projects = Projects.GetValue(null);
                    Projects.SetValue(null, projects);
                    GlobalService.oDte = dte;
                }
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
        }

        static async Task OpenAsync()
        {
            if (_dir != null)
                return;
            var dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            foreach (var f in Directory.GetFiles(SampleDir(), "*", SearchOption.AllDirectories))
            {
                var to = dir + f.Substring(SampleDir().Length);
                Directory.CreateDirectory(Path.GetDirectoryName(to));
                File.Copy(f, to);
            }
            LoggingService.InitServiceForUnitTests();
            SettingsService.GeneralSettings = new GeneralOptions();
            SettingsService.CppMfcSettings = new CppMfcOptions();
            _host = VisualStudioHost.Open(Path.Combine(dir, "Sample.sln"));
            GlobalService.CAEvents = new CodeAnalyzerEvents();
            // The ml_string fix adds the project's MlString module from the templates beside the program.
            GlobalService.MultiLangRoot = Path.GetDirectoryName(typeof(CodeAnalyzerEvents).Assembly.Location);
            var assembly = typeof(Localize_or_Hide_CS_Analyzer).Assembly;
            _providers = assembly.GetTypes().Where(t => t.GetCustomAttributes(typeof(ExportCodeFixProviderAttribute), false).Any())
                .Select(t => (CodeFixProvider)Activator.CreateInstance(t, true)).ToList();
            await (JoinableTask)assembly.GetType("MultiLangCodeAnalyzer.AnalyzerGlobal").GetProperty("JT").GetValue(null);
            foreach (var project in new[] { "CsLib/CsLib.csproj", "VbWinApp/VbWinApp.vbproj" })
                await PrepareAsync(Path.Combine(dir, project));
            _dir = dir;
            AppDomain.CurrentDomain.ProcessExit += (s, e) => Directory.Delete(dir, true);
        }

        static async Task PrepareAsync(string projectFile)
        {
            var info = Info(projectFile);
            await info.OpenDataStoreAsync();
            await info.TranslationStore.AddLanguageAsync("en-US", 1033, "English", 1);
            info.OriginalIetfTag = "en-US";
        }

        // Adds a project file (a new one with this text) to the solution, once the project service has taken it in.
        static async Task<string> AddProjectAsync(string dir, string project, string text = null)
        {
            var file = Path.Combine(dir, project);
            if (text != null)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                File.WriteAllText(file, text);
            }
            _host.Dte.Solution.AddFromFile(file);
            for (int i = 0; i < 100 && Info(file) == null; i++)
                await Task.Delay(50);
            return file;
        }

        static ProjectInfoEx Info(string projectFile) => ProjectService.GetProjectInfo(projectFile);

        static string ProjectFile(string language) => Path.Combine(_dir, language == LanguageNames.CSharp ? "CsLib/CsLib.csproj" : "VbWinApp/VbWinApp.vbproj");

        // Puts code in a document of the sample project (an AdhocWorkspace whose project has the project's path),
        // analyses it and returns the fixes offered for the first diagnostic.
        static async Task<(AdhocWorkspace, DocumentId, List<CodeAction>)> FixesAsync(string language, string code, string projectFile = null)
        {
            var workspace = new AdhocWorkspace();
            projectFile = projectFile ?? ProjectFile(language);
            var project = workspace.AddProject(ProjectInfo.Create(ProjectId.CreateNewId(), VersionStamp.Create(), "P", "P", language, filePath: projectFile,
                metadataReferences: new[] { MetadataReference.CreateFromFile(typeof(object).Assembly.Location) }));
            var document = workspace.AddDocument(DocumentInfo.Create(DocumentId.CreateNewId(project.Id), "Fix", filePath: Path.Combine(Path.GetDirectoryName(projectFile), "Fix" + (language == LanguageNames.CSharp ? ".cs" : ".vb")),
                loader: TextLoader.From(TextAndVersion.Create(SourceText.From(code), VersionStamp.Create()))));
            DiagnosticAnalyzer analyzer = language == LanguageNames.CSharp ? new Localize_or_Hide_CS_Analyzer() : (DiagnosticAnalyzer)new Localize_or_Hide_VB_Analyzer();
            var diagnostic = (await (await document.Project.GetCompilationAsync()).WithAnalyzers(ImmutableArray.Create(analyzer)).GetAnalyzerDiagnosticsAsync()).First();
            var actions = new List<CodeAction>();
            foreach (var provider in _providers.Where(p => p.FixableDiagnosticIds.Contains(diagnostic.Id)))
                await provider.RegisterCodeFixesAsync(new CodeFixContext(document, diagnostic, (a, d) => actions.Add(a), CancellationToken.None));
            return (workspace, document.Id, actions);
        }

        static async Task<string> ApplyAsync(string language, string code, string title, string projectFile = null)
        {
            var (workspace, id, actions) = await FixesAsync(language, code, projectFile);
            foreach (var operation in await actions.Single(a => a.Title == title).GetOperationsAsync(CancellationToken.None))
                operation.Apply(workspace, CancellationToken.None);
            return (await workspace.CurrentSolution.GetDocument(id).GetTextAsync()).ToString();
        }

        const string Cs = "class C\r\n{\r\n    string M()\r\n    {\r\n        var s = \"Save file\";\r\n        return s;\r\n    }\r\n}\r\n";
        const string Vb = "Class C\r\n    Function M() As String\r\n        Dim s = \"Save file\"\r\n        Return s\r\n    End Function\r\nEnd Class\r\n";

        static string Code(string language) => language == LanguageNames.CSharp ? Cs : Vb;

        // Line ends as Environment.NewLine writes them here; "»" pads its line to column 70.
        static string Lines(string text) => Regex.Replace(text.Replace("\r\n", "\n"), "(?m)^(.*)»", m => m.Groups[1].Value.PadRight(70));

        [Theory]
        [InlineData("C#", "Disable localization with double brackets", "var s = \"Save file\";", "var s = ((\"Save file\"));")]
        [InlineData("C#", "Disable localization with comment //MLHIDE", "var s = \"Save file\";", "var s = \"Save file\";»//MLHIDE")]
        [InlineData("C#", "Disable localization in this file with comment //MLHIDEFILE", "class C", "//MLHIDEFILE\nclass C")]
        [InlineData("C#", "Disable localization with comments //MLHIDEON and //MLHIDEOFF", "var s = \"Save file\";", "//MLHIDEON\n        var s = \"Save file\";\n        //MLHIDEOFF")]
        [InlineData("Visual Basic", "Disable localization with double brackets", "Dim s = \"Save file\"", "Dim s = ((\"Save file\"))")]
        [InlineData("Visual Basic", "Disable localization with comment 'MLHIDE", "Dim s = \"Save file\"", "Dim s = \"Save file\"»'MLHIDE")]
        [InlineData("Visual Basic", "Disable localization in this file with comment 'MLHIDEFILE", "Class C", "'MLHIDEFILE\nClass C")]
        [InlineData("Visual Basic", "Disable localization with comments 'MLHIDEON and 'MLHIDEOFF", "Dim s = \"Save file\"", "'MLHIDEON\n        Dim s = \"Save file\"\n        'MLHIDEOFF")]
        public void HideFixesMarkTheString(string language, string title, string line, string marked) => OnSample(async dir =>
            Assert.Equal(Lines(Code(language).Replace(line, marked)), Lines(await ApplyAsync(language, Code(language), title))));

        // ml_string() in projects in ml_string mode, a named resource in the others; StringLocalizer only in ASP.NET Core projects.
        [Theory]
        [InlineData("C#", "//", "Localize with resource")]
        [InlineData("Visual Basic", "'", "Localize with a resource")]
        public void OfferedFixesFollowTheProjectsMode(string language, string comment, string resourceTitle) => OnSample(async dir =>
        {
            var info = Info(ProjectFile(language));
            var hides = $"Disable localization with double brackets|Disable localization in this file with comment {comment}MLHIDEFILE|"
                + $"Disable localization with comments {comment}MLHIDEON and {comment}MLHIDEOFF|Disable localization with comment {comment}MLHIDE|";
            Assert.Equal(hides + "Localize with ml_string()", string.Join("|", (await FixesAsync(language, Code(language))).Item3.Select(a => a.Title)));
            info.SourceCodeSupport = enumSourceCodeSupport.NamedResources;
            try
            {
                Assert.Equal(hides + resourceTitle, string.Join("|", (await FixesAsync(language, Code(language))).Item3.Select(a => a.Title)));
            }
            finally { info.SourceCodeSupport = enumSourceCodeSupport.MLString; }
        });

        static Dictionary<string, string> Resx(string file)
        {
            using (var reader = new ResXResourceReader(file))
                return reader.Cast<DictionaryEntry>().ToDictionary(e => (string)e.Key, e => e.Value as string);
        }

        // The fix stores the text in the background: the en-US text of the ID, once it is there (null after 5 s).
        static async Task<string> StoredTextAsync(ProjectInfoEx info, int id)
        {
            for (int i = 0; i < 100 && info.TranslationStore.TranslationForIDAndLang(id, "en-US") == null; i++)
                await Task.Delay(50);
            return info.TranslationStore.TranslationForIDAndLang(id, "en-US")?.Text;
        }

        // The string becomes ml_string(ID, text); the next free ID gets the text in the project store and in
        // MultiLang.resx (as "_ID"), which the fix adds to the project, as it adds the project's MlString module.
        [Theory]
        [InlineData("C#", "using MultiLang;\r\n", "ml.ml_string({0}, \"Save file\")")]
        [InlineData("Visual Basic", "", "ml_string({0}, \"Save file\")")]
        public void LocalizeWithMlString(string language, string header, string call) => OnSample(async dir =>
        {
            var info = Info(ProjectFile(language));
            var id = info.TranslationStore.MaxStringID + 1;

            var text = await ApplyAsync(language, Code(language), "Localize with ml_string()");

            Assert.Equal(Lines(header + Code(language).Replace("\"Save file\"", string.Format(call, id))), Lines(text));
            Assert.Equal("Save file", Resx(Path.Combine(info.MultiLangResxDirectory, "MultiLang.resx"))["_" + id]);
            Assert.NotNull(ProjectUtil.FindProjectItemRecursive(info.Project.ProjectItems, "MultiLang.resx"));
            Assert.NotNull(ProjectUtil.FindProjectItemRecursive(info.Project.ProjectItems, info.MlStringModuleName()));
            Assert.Equal("Save file", await StoredTextAsync(info, id));
        });

        // Fix All would give each new string the ID the first one found, and store no ID or resource (the batch fixer
        // keeps only each fix's edit; here it fails on it): the ml_string and resource fixes offer none.
        [Theory]
        [InlineData("Localize_with_ml_string_CS")]
        [InlineData("Localize_with_ml_string_VB")]
        [InlineData("Localize_with_Resource_CS")]
        [InlineData("Localize_with_Resource_VB")]
        public void MlStringAndResourceFixesOfferNoFixAll(string provider) => OnSample(async dir =>
            Assert.Null(_providers.Single(p => p.GetType().Name == provider).GetFixAllProvider()));

        // An interpolated string's hole holding a call with two arguments is one placeholder of the stored text.
        [Fact]
        public void LocalizeAnInterpolatedStringWithMlString() => OnSample(async dir =>
        {
            var info = Info(ProjectFile(LanguageNames.CSharp));
            var id = info.TranslationStore.MaxStringID + 1;

            await ApplyAsync(LanguageNames.CSharp, Cs.Replace("\"Save file\"", "$\"Saved {System.Math.Max(1, 2)} files\""), "Localize with ml_string()");

            Assert.Equal("Saved {0} files", await StoredTextAsync(info, id));
        });

        // The string becomes the resource's property; the resource goes into the project's resource file and the
        // project store links its name to an ID that holds the original text. A new SDK-style project has no
        // Properties folder yet: the fix makes it.
        [Theory]
        [InlineData("C#", "Localize with resource", "Properties.Resources.Save_file", null)]
        [InlineData("Visual Basic", "Localize with a resource", "My.Resources.Resources.Save_file", null)]
        [InlineData("C#", "Localize with resource", "Properties.Resources.Save_file", "NewLib/NewLib.csproj")]
        public void LocalizeWithNamedResource(string language, string title, string property, string newProject) => OnSample(async dir =>
        {
            var projectFile = newProject == null ? ProjectFile(language) : await AddProjectAsync(dir, newProject, "<Project Sdk=\"Microsoft.NET.Sdk\">\r\n</Project>\r\n");
            if (newProject != null)
                await PrepareAsync(projectFile);
            var info = Info(projectFile);
            var resx = Path.Combine(info.BaseDirectory, info.NamedResxDirectoryRel, info.FileForNamedResources);
            // An existing resource file with metadata keeps its resources.
            var kept = File.Exists(resx) ? Resx(resx).Keys.ToList() : new List<string>();
            if (kept.Any())
                File.WriteAllText(resx, File.ReadAllText(resx).Replace("</root>", "<metadata name=\"Note\"><value>x</value></metadata></root>"));
            var inserted = new TaskCompletionSource<AnalzerEventArgs>();
            CodeAnalyzerEvents.AnalyzerEventHandler handler = (sender, e) => inserted.TrySetResult(e);
            GlobalService.CAEvents.CodeAnalyzerEvent += handler;
            info.SourceCodeSupport = enumSourceCodeSupport.NamedResources;
            try
            {
                var text = await ApplyAsync(language, Code(language), title, projectFile);

                Assert.Equal(Lines(Code(language).Replace("\"Save file\"", property)), Lines(text));
                Assert.Equal("Save file", Resx(resx)["Save_file"]);
                Assert.Subset(new HashSet<string>(Resx(resx).Keys), new HashSet<string>(kept));
                Assert.Same(inserted.Task, await Task.WhenAny(inserted.Task, Task.Delay(10000)));
                var id = inserted.Task.Result.StringID;
                Assert.Equal((AnalyzerEventType.ResourceInserted, id), (inserted.Task.Result.EventType, info.ProjectInfo.FindProperty(info.FileForNamedResources, "Save_file").StringID));
                Assert.Equal("Save file", info.TranslationStore.TranslationForIDAndLang(id, "en-US").Text);
            }
            finally
            {
                info.SourceCodeSupport = enumSourceCodeSupport.MLString;
                GlobalService.CAEvents.CodeAnalyzerEvent -= handler;
            }
        });

        // In ASP.NET Core projects (here the sample's, added to the solution, which the project service takes in), a string
        // in a class with an IStringLocalizer<T> field becomes that localizer's indexer.
        [Fact]
        public void LocalizeWithStringLocalizer() => OnSample(async dir =>
        {
            var web = await AddProjectAsync(dir, "CoreWebApp/CoreWebApp.csproj");
            const string code = "namespace Microsoft.Extensions.Localization { public interface IStringLocalizer<T> { string this[string name] { get; } } }\r\n"
                + "class C\r\n{\r\n    Microsoft.Extensions.Localization.IStringLocalizer<C> _loc;\r\n    string M() => \"Save file\";\r\n}\r\n";

            Assert.Equal(code.Replace("=> \"Save file\"", "=> _loc[\"Save file\"]"), await ApplyAsync(LanguageNames.CSharp, code, "Localize with StringLocalizer", web));
            Assert.DoesNotContain("Localize with StringLocalizer", (await FixesAsync(LanguageNames.CSharp, code)).Item3.Select(a => a.Title));
            // An interpolated string is no literal for the localizer: asking for fixes gives no error and no localizer fix.
            Assert.DoesNotContain("Localize with StringLocalizer", (await FixesAsync(LanguageNames.CSharp, code.Replace("\"Save file\"", "$\"Save {1} files\""), web)).Item3.Select(a => a.Title));
        });
    }
}
