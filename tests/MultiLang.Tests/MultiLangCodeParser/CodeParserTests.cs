using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Text;
using MultiLangCodeParser;
using MultiLangCommon;
using Xunit;

namespace MultiLang.Tests.MultiLangCodeParser
{
    public class CodeParserTests
    {
        private const string CsSource =
@"class Form1
{
    void Init()
    {
        string a = ""Hello world"";
        string b = ""By comment"";  //MLHIDE
        string c = ((""By brackets""));
        //MLHIDEON
        string d = ""In block"";
        //MLHIDEOFF
        string e = ml.ml_string(12, ""With id"");
    }
    void Blocked() { string f = ""Never seen""; }
}
";

        private const string VbSource =
@"Class Form1
    Sub Init()
        Dim a = ""Hello world""
        Dim b = ""By comment""  'MLHIDE
        Dim c = ((""By brackets""))
        'MLHIDEON
        Dim d = ""In block""
        'MLHIDEOFF
        Dim e = ml_string(12, ""With id"")
    End Sub
    Sub Blocked()
        Dim f = ""Never seen""
    End Sub
End Class
";

        private static Document MakeDocument(string language, string code)
        {
            var workspace = new AdhocWorkspace();
            var project = workspace.AddProject("P", language)
                                   .AddMetadataReference(MetadataReference.CreateFromFile(typeof(object).Assembly.Location));
            return project.AddDocument(language == LanguageNames.CSharp ? "a.cs" : "a.vb", SourceText.From(code));
        }

        [Theory]
        [InlineData(LanguageNames.CSharp, CsSource)]
        [InlineData(LanguageNames.VisualBasic, VbSource)]
        public async Task ParseAsync_FindsStringsAndMarksHiddenOnes(string language, string code)
        {
            var parser = new Parser();
            await parser.ParseAsync(MakeDocument(language, code), language, new Dictionary<string, Dictionary<string, ResourceString>>(),
                                    "", "MLHIDE", new List<string> { "blocked" });

            var found = parser.StringInfos.ToDictionary(x => x.Text);
            Assert.Equal(new[] { "By brackets", "By comment", "Hello world", "In block", "With id" }, found.Keys.OrderBy(x => x));
            Assert.False(found["Hello world"].IsHiddenLine || found["Hello world"].IsHiddenBlock || found["Hello world"].IsHiddenString);
            Assert.True(found["By comment"].IsHiddenLine);
            Assert.True(found["By brackets"].IsHiddenString);
            Assert.True(found["In block"].IsHiddenBlock);
            Assert.Equal(12, found["With id"].StringID);
            Assert.Equal(language == LanguageNames.CSharp ? 5 : 3, found["Hello world"].InnerLine);
            Assert.All(parser.StringInfos, x => Assert.NotNull(x.RoslynNodePath));
        }

        // A validation attribute's positional pattern is no text and leaves the file's other strings found; a
        // Display name hidden in double brackets is read from its literal.
        [Fact]
        public async Task ParseAsync_ReadsVisualBasicAttributeArguments()
        {
            const string code = "Imports System.ComponentModel.DataAnnotations\r\nClass Order\r\n"
                + "    <RegularExpression(\"[a-z]+\", ErrorMessage:=\"Letters only\")>\r\n    <Display(Name:=((\"Order name\")))>\r\n"
                + "    Property Name As String\r\n    Sub Init()\r\n        Dim a = \"Hello world\"\r\n    End Sub\r\nEnd Class\r\n";
            var document = MakeDocument(LanguageNames.VisualBasic, code).Project
                .AddMetadataReference(MetadataReference.CreateFromFile(typeof(System.ComponentModel.DataAnnotations.ValidationAttribute).Assembly.Location)).Documents.Single();
            var parser = new Parser();
            await parser.ParseAsync(document, LanguageNames.VisualBasic, new Dictionary<string, Dictionary<string, ResourceString>>(), "", "MLHIDE", new List<string>());

            Assert.Equal(new[] { "Hello world", "Letters only", "Order name" }, parser.StringInfos.Select(x => x.Text).OrderBy(x => x));
        }

        [Fact]
        public async Task ParseAsync_KeepsDoubledQuotesOfAVisualBasicString()
        {
            var parser = new Parser();
            await parser.ParseAsync(MakeDocument(LanguageNames.VisualBasic, "Class A\n    Dim a = \"Type \"\"\"\" for none\"\nEnd Class\n"), LanguageNames.VisualBasic,
                                    new Dictionary<string, Dictionary<string, ResourceString>>(), "", "MLHIDE", new List<string>());

            Assert.Equal("Type \"\" for none", parser.StringInfos.Single().Text);
        }

        private static SyntaxTree Parse(string language, string code)
        {
            return language == "C#" ? Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(code)
                                    : Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(code);
        }

        private const string CsClass = "class A\n{\n    string a = \"x\";\n    string b = \"y\";\n}\n";
        private const string VbClass = "Class A\n    Dim a = \"x\"\n    Dim b = \"y\"\nEnd Class\n";

        [Theory]
        [InlineData("C#", CsClass, "//MLHIDE")]
        [InlineData("Visual Basic", VbClass, "'MLHIDE")]
        public void InsertRemoveMlHide_HidesListedLinesAndUnhidesAll(string language, string code, string comment)
        {
            var util = new RoslynUtil();
            string hidden = util.InsertRemoveMlHide(language, Parse(language, code), true, new List<int> { 2 }).ToFullString();
            string[] lines = hidden.Split('\n');
            Assert.Equal(code.Split('\n').Length, lines.Length);
            Assert.EndsWith(comment, lines[2]);
            Assert.DoesNotContain("MLHIDE", lines[1] + lines[3]);

            // Hiding again adds no second comment; unhiding takes every comment away.
            var hiddenTree = Parse(language, hidden);
            Assert.Equal(hidden, util.InsertRemoveMlHide(language, hiddenTree, true, new List<int> { 2 }).ToFullString());
            string unhidden = util.InsertRemoveMlHide(language, hiddenTree, false, new List<int>()).ToFullString();
            Assert.Equal(code, unhidden.Replace("    \n", "\n"));
        }

        [Theory]
        [InlineData("C#", CsClass)]
        [InlineData("Visual Basic", VbClass)]
        public async Task AddMLHideToLine_HidesAndUnhidesTheNodesLine(string language, string code)
        {
            var util = new RoslynUtil();
            var tree = Parse(language, code);
            var literal = tree.GetRoot().DescendantNodes().First(n => util.IsStringLiteralSyntax(language, n) && n.ToString() == "\"x\"");
            var replacements = new Dictionary<SyntaxTrivia, SyntaxTrivia>();
            await util.AddMLHideToLineAsync(language, literal, replacements, "MLHIDE", true);
            string hidden = util.ProcessTriviaReplacementList(language, tree.GetRoot(), replacements).ToFullString();

            var parser = new Parser();
            var hiddenTree = Parse(language, hidden);
            Assert.Equal(code.Split('\n').Length, hidden.Split('\n').Length);
            await parser.ParseAsync(MakeDocument(language == "C#" ? LanguageNames.CSharp : LanguageNames.VisualBasic, hidden), language,
                                    new Dictionary<string, Dictionary<string, ResourceString>>(), "", "MLHIDE", new List<string>());
            Assert.Equal(new[] { true, false }, parser.StringInfos.OrderBy(x => x.Text).Select(x => x.IsHiddenLine));

            literal = hiddenTree.GetRoot().DescendantNodes().First(n => util.IsStringLiteralSyntax(language, n) && n.ToString() == "\"x\"");
            replacements.Clear();
            await util.AddMLHideToLineAsync(language, literal, replacements, "MLHIDE", false);
            string unhidden = util.ProcessTriviaReplacementList(language, hiddenTree.GetRoot(), replacements).ToFullString();
            Assert.Equal(code, unhidden.Replace("\r\n", "\n"));
        }

        [Theory]
        [InlineData(LanguageNames.CSharp, CsClass)]
        [InlineData(LanguageNames.VisualBasic, VbClass)]
        public async Task HideWithDoubleBrackets_WrapsAndUnwrapsTheLiteral(string language, string code)
        {
            var util = new RoslynUtil();
            var doc = MakeDocument(language, code);
            var editor = await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(doc);
            var literal = (await doc.GetSyntaxRootAsync()).DescendantNodes().First(n => util.IsStringLiteralSyntax(language, n));
            var path = RoslynPath.PathFromNode(literal);
            util.HideWithDoubleBrackets(language, path, literal, editor, true);
            string hidden = editor.GetChangedRoot().ToFullString();
            Assert.Contains("((\"x\"))", hidden);

            doc = MakeDocument(language, hidden);
            editor = await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(doc);
            literal = (await doc.GetSyntaxRootAsync()).DescendantNodes().First(n => util.IsStringLiteralSyntax(language, n));
            util.HideWithDoubleBrackets(language, path, literal, editor, false);
            Assert.Equal(code, editor.GetChangedRoot().ToFullString());
        }

        [Theory]
        [InlineData("C#", "ml.ml_string(5, \"say \\\"hi\\\"\")")]
        [InlineData("Visual Basic", "ml_string(5, \"say \"\"hi\"\"\")")]
        public void MlStringExpression_EscapesTheTextForTheLanguage(string language, string expected)
        {
            SyntaxNode literal = null;
            var call = new RoslynUtil().MlStringExpression(language, 5, "say \"hi\"", false, ref literal);
            Assert.Equal(expected, call.NormalizeWhitespace().ToFullString());
            Assert.Equal("say \"hi\"", literal.GetFirstToken().ValueText);
        }

        [Theory]
        [InlineData(LanguageNames.CSharp, "using System;\nclass A { }\n", NamespaceUpdateStatus.OK)]
        [InlineData(LanguageNames.CSharp, "using MultiLang;\nclass A { }\n", NamespaceUpdateStatus.NoneRequired)]
        [InlineData(LanguageNames.CSharp, "class A { }\n", NamespaceUpdateStatus.Failed)]
        [InlineData(LanguageNames.VisualBasic, "Imports System\nClass A\nEnd Class\n", NamespaceUpdateStatus.OK)]
        [InlineData(LanguageNames.VisualBasic, "Imports MultiLang\nClass A\nEnd Class\n", NamespaceUpdateStatus.NoneRequired)]
        [InlineData(LanguageNames.VisualBasic, "Class A\nEnd Class\n", NamespaceUpdateStatus.Failed)]
        public async Task CheckForUsingNamespace_AddsTheImportOnce(string language, string code, NamespaceUpdateStatus expected)
        {
            var util = new RoslynUtil();
            var doc = MakeDocument(language, code);
            var editor = await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(doc);
            Assert.Equal(expected, await util.CheckForUsingNamespaceAsync("MultiLang", doc, editor));

            var root = editor.GetChangedRoot();
            if (expected == NamespaceUpdateStatus.Failed)
                root = util.AddFirstUsingNamespace(language, "MultiLang", root);
            string text = root.ToFullString();
            Assert.Single(System.Text.RegularExpressions.Regex.Matches(text, "(using|Imports) MultiLang"));
        }

        // A missing ml_ attribute class goes into the C# string module's namespace, block or file-scoped; a module with
        // no namespace gets it after its last type.
        [Theory]
        [InlineData("namespace MultiLang\n{\n    public class ml { }\n}\n", "MultiLang")]
        [InlineData("namespace MultiLang;\npublic class ml { }\n", "MultiLang")]
        [InlineData("public class ml { }\n", null)]
        public async Task AddAttributeClass_MLString_PutsTheClassInTheModulesNamespace(string code, string ns)
        {
            var editor = await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(MakeDocument(LanguageNames.CSharp, code));
            await new RoslynUtil().AddAttributeClass_MLStringAsync("C#", editor, "ml_TextAttribute", "TextAttribute");
            var added = editor.GetChangedRoot().DescendantNodes().OfType<Microsoft.CodeAnalysis.CSharp.Syntax.ClassDeclarationSyntax>()
                              .Single(x => x.Identifier.Text == "ml_TextAttribute");
            Assert.Equal(ns, (added.Parent as Microsoft.CodeAnalysis.CSharp.Syntax.BaseNamespaceDeclarationSyntax)?.Name.ToString());
        }

        [Theory]
        [InlineData("C#", CsClass)]
        [InlineData("Visual Basic", VbClass)]
        public void MlHideFile_InsertLocateRemove(string language, string code)
        {
            var util = new RoslynUtil();
            var tree = Parse(language, code);
            Assert.False(util.Locate_MLHIDEFILE(language, tree, tree.GetRoot()));

            var marked = Parse(language, util.Insert_MLHIDEFILE(language, tree.GetRoot()).ToFullString());
            Assert.True(util.Locate_MLHIDEFILE(language, marked, marked.GetRoot()));
            Assert.Equal(code, util.Remove_MLHIDEFILE(language, marked, marked.GetRoot()).ToFullString().Replace("\r\n", "\n"));
        }
    }
}
