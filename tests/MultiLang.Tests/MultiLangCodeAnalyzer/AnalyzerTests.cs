/*
 * Compiles a C# and a Visual Basic sample with Roslyn, runs the matching localize-or-hide analyzer
 * and compares the reported messages, in source order, with the expected ones. Each variable in a
 * sample tries one way of exempting a string from the report, and only the strings left unexempted
 * must be reported. The path given to each syntax tree lets the analyzers see designer file names.
 */
using System.Collections.Immutable;
using System.Linq;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Diagnostics;
using Microsoft.CodeAnalysis.VisualBasic;
using MultiLangCodeAnalyzer;
using Xunit;

namespace MultiLang.Tests.MultiLangCodeAnalyzer
{
    public class AnalyzerTests
    {
        /// <summary>
        /// Minimal IStringLocalizer&lt;T&gt; and ml types make the sample bind. The exempt strings
        /// are letterless, double-bracketed or MLHIDE-marked texts, ml_string arguments, Debug
        /// output, localizer keys, text in an MLHIDEON/OFF block, text in InitializeComponent and
        /// attribute arguments.
        /// </summary>
        const string CsCode = @"using System.Diagnostics;
namespace Microsoft.Extensions.Localization { public interface IStringLocalizer<T> { string this[string name] { get; } } }
class ml { public static string ml_string(int id, string s) => s; }
class C
{
    Microsoft.Extensions.Localization.IStringLocalizer<C> _loc;
    [System.ComponentModel.Description(""Attribute text"")]
    void M(int n)
    {
        var a = ""Report me"";
        var b = ""123 - 4"";
        var c = ((""Bracketed""));
        var d = ""Hidden""; //MLHIDE
        var e = ml.ml_string(1, ""Wrapped"");
        Debug.WriteLine(""Debug text"");
        var f = $""Interpolated {n}"";
        var g = _loc[""Localizer key""];
        //MLHIDEON
        var h = ""Inside block"";
        //MLHIDEOFF
        var i = ""After block"";
    }
    void InitializeComponent() { var j = ""Designer code""; }
}";

        /// <summary>
        /// The continued line ends in a single MLHIDE comment, and neither of its two literals is
        /// expected in the report.
        /// </summary>
        const string VbCode = @"Imports System.Diagnostics
Class C
    <System.ComponentModel.Description(""Attribute text"")>
    Sub M(n As Integer)
        Dim a = ""Report me""
        Dim b = ""123 - 4""
        Dim c = ((""Bracketed""))
        Dim d = ""Hidden"" 'MLHIDE
        Dim e = ml_string(1, ""Wrapped"")
        Debug.WriteLine(""Debug text"")
        Dim f = $""Interpolated {n}""
        Dim g = ""Continued "" & _
            ""line"" 'MLHIDE
        'MLHIDEON
        Dim h = ""Inside block""
        'MLHIDEOFF
        Dim i = ""After block""
    End Sub
    Sub InitializeComponent()
        Dim j = ""Designer code""
    End Sub
    Function ml_string(id As Integer, s As String) As String
        Return s
    End Function
End Class";

        static string[] Reported(Compilation compilation, DiagnosticAnalyzer analyzer)
        {
            // The analyzer run is waited for through Result; sorting by span start puts the
            // diagnostics in the order in which the strings appear.
            var diagnostics = compilation.WithAnalyzers(ImmutableArray.Create(analyzer)).GetAnalyzerDiagnosticsAsync().Result;
            return diagnostics.OrderBy(d => d.Location.SourceSpan.Start).Select(d => d.Id + ":" + d.GetMessage()).ToArray();
        }

        /// <summary>
        /// References to the assemblies that define object and Debug let System.Diagnostics.Debug
        /// resolve in both samples.
        /// </summary>
        static MetadataReference[] References => new[] { typeof(object), typeof(System.Diagnostics.Debug) }
            .Select(t => (MetadataReference)MetadataReference.CreateFromFile(t.Assembly.Location)).ToArray();

        static Compilation CSharp(string code, string path) => CSharpCompilation.Create("S", new[] { CSharpSyntaxTree.ParseText(code, path: path) },
            References, new CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary));

        static Compilation VisualBasic(string code, string path) => VisualBasicCompilation.Create("S", new[] { VisualBasicSyntaxTree.ParseText(code, path: path) },
            References, new VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary));

        /// <summary>
        /// Each expected entry is the diagnostic ID, a colon and the analyzer's message for that
        /// text.
        /// </summary>
        static string[] Expected(string id, params string[] texts) => texts.Select(t => $"{id}:The string \"{t}\" should be localized or marked as not requiring localization").ToArray();

        /// <summary>
        /// For the interpolated string, only its literal part "Interpolated " is reported, with the
        /// trailing space.
        /// </summary>
        [Fact]
        public void CSharpReportsOnlyStringsNeitherLocalizedNorMarked()
            => Assert.Equal(Expected("Localize_or_Mark_CS", "Report me", "Interpolated ", "After block"),
                Reported(CSharp(CsCode, "C:/p/C.cs"), new Localize_or_Hide_CS_Analyzer()));

        [Fact]
        public void VisualBasicReportsOnlyStringsNeitherLocalizedNorMarked()
            => Assert.Equal(Expected("Localize_or_Mark_VB", "Report me", "Interpolated ", "After block"),
                Reported(VisualBasic(VbCode, "C:/p/C.vb"), new Localize_or_Hide_VB_Analyzer()));

        /// <summary>
        /// Either a .Designer path or a leading MLHIDEFILE comment line removes every diagnostic
        /// from the sample.
        /// </summary>
        [Theory]
        [InlineData("C:/p/C.Designer.cs", "")]
        [InlineData("C:/p/C.cs", "//MLHIDEFILE\r\n")]
        public void CSharpSkipsDesignerFilesAndHiddenFiles(string path, string header)
            => Assert.Empty(Reported(CSharp(header + CsCode, path), new Localize_or_Hide_CS_Analyzer()));

        [Theory]
        [InlineData("C:/p/C.Designer.vb", "")]
        [InlineData("C:/p/C.vb", "'MLHIDEFILE\r\n")]
        public void VisualBasicSkipsDesignerFilesAndHiddenFiles(string path, string header)
            => Assert.Empty(Reported(VisualBasic(header + VbCode, path), new Localize_or_Hide_VB_Analyzer()));
    }
}
