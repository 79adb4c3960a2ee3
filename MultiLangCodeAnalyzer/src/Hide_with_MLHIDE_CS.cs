/*
 * Code fix for the C# Localize_or_Mark_CS diagnostic that puts the project's hide comment at the
 * end of the line where a flagged string ends. Registration waits for the shared analyzer setup
 * and a known project, finds the string literal or interpolated string at the diagnostic, and
 * registers a HideCodeAction. That action calls Hide_with_MLHIDE_Async, which climbs the node's
 * ancestors until one holds the end-of-line trivia on that line, then lets MLHideRewriterCS2
 * rewrite that trivia's token's parent.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Rename;
using Microsoft.CodeAnalysis.CodeActions;
using Microsoft.CodeAnalysis.CodeFixes;
using System.Collections.Immutable;
using System.Composition;
using Microsoft.CodeAnalysis.Text;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using MultiLangProject;
using Microsoft.CodeAnalysis.CSharp;
using MultiLangCommon;
using MultiLangServices;
using MultiLangCodeParser;

namespace MultiLangCodeAnalyzer
{
    /// <summary>
    /// Exported for C# and shared, so one instance serves all requests; the constructor runs the
    /// global setup before any fix is asked for.
    /// </summary>
    [ExportCodeFixProvider("C#", Name = "Hide_with_MLHIDE_CS"), Shared]
    public class Hide_with_MLHIDE_CS : CodeFixProvider
    {
        private const string title = "Disable localization with comment //MLHIDE";

        public Hide_with_MLHIDE_CS()
        {
            AnalyzerGlobal.GlobalInit();
        }
        public sealed override ImmutableArray<string> FixableDiagnosticIds
        {
            get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
        }

        public sealed override FixAllProvider GetFixAllProvider()
        {
            // See https://github.com/dotnet/roslyn/blob/master/docs/analyzers/FixAllProvider.md for more information on Fix All Providers
            return WellKnownFixAllProviders.BatchFixer;
        }

        public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
        {
            // No fix is offered until the shared JT task has completed and setup reports success;
            // each check returns without registering anything.
            if (!AnalyzerGlobal.JT.IsCompleted)
            {
                return;
            }
            if (!AnalyzerGlobal.Initialised)
            {
                return;
            }
            // A document whose project has no file path is resolved through its own source file
            // path instead.
            string projectFile = context.Document.Project.FilePath;
            ProjectInfoEx projectInfo = null;
            if (projectFile == null)
            {
                projectInfo = ProjectService.GetProjectInfoForSourceFile(context.Document.FilePath);
            }
            else
            {
                projectInfo = ProjectService.GetProjectInfo(projectFile);
            }

            if (projectInfo == null)
            {
                return;
            }

            var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

            // Only the first diagnostic is used; its start position picks the token whose nearest
            // string-expression ancestor becomes the target, and nothing is offered if there is
            // none.
            var diagnostic = context.Diagnostics.First();
            var diagnosticSpan = diagnostic.Location.SourceSpan;
            // Find the string expression identified by the diagnostic.

            SyntaxNode declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().
        Where(x => (x is LiteralExpressionSyntax || x is InterpolatedStringExpressionSyntax)).
        FirstOrDefault();
            if(declaration == null)
            {
                return;
            }
            // The node's text before the change, passed to the action with the node and event
            // kind.
            Ref<string> OriginalText = new Ref<string>();
            OriginalText.Value = declaration.ToString();
            // Register a code action that will invoke the fix.
            var action = new HideCodeAction(title,
                    c => Hide_with_MLHIDE_Async(context.Document, declaration,projectInfo.MlHideCommentString, c), title,
                    context.Document.Project.FilePath, context.Document.FilePath, declaration, OriginalText, AnalyzerEventType.Hide);

            context.RegisterCodeFix(action, diagnostic);

        }

        private async Task<Document> Hide_with_MLHIDE_Async(Document document, SyntaxNode declaration, string MlHideCommentString,
            System.Threading.CancellationToken c)
        {
            //First, identify the end of the line
            //We will then move up the chain of parents
            //To identify the EOL trivia on the declaration line

            //Identify the initial target EOL line
            SyntaxTree SyntaxTree = declaration.SyntaxTree;
            // The end line is used, so for a string spread over several lines the comment goes on
            // its last line.
            var EOLspan = SyntaxTree.GetLineSpan(declaration.Span);
            var linepos = EOLspan.EndLinePosition;
            int EOLLineTarget = linepos.Line;
            //Now, identify the Trivia responsible
            SyntaxNode LastNode = declaration;
            bool done = false;
            // Each pass widens the search to the next ancestor, since the end-of-line trivia often
            // belongs to a later token than the string's own parent holds.
            while (!done && LastNode.Parent != null)
            {
                LastNode = LastNode.Parent;
                // Passing true also yields trivia nested inside structured trivia.
                foreach (var t in LastNode.DescendantTrivia(null, true))
                {
                    if (t.Kind() == SyntaxKind.EndOfLineTrivia)
                    {
                        // The start position of the end-of-line trivia decides its line, so a
                        // match means the newline that ends the string's last line.
                        var span = SyntaxTree.GetLineSpan(t.Span);
                        linepos = span.StartLinePosition;
                        if (linepos.Line == EOLLineTarget)
                        {
                            // Only the token's parent is rewritten; that smaller node is then
                            // swapped into a fresh root of the document.
                            var eolNode = t.Token.Parent;
                            //Now, we replace
                            //This is the first EOL trivia after the string: //MLHIDE
                            MLHideRewriterCS2 rewriter = new MLHideRewriterCS2(SyntaxTree, MlHideCommentString, true, t);
                            var newnode = rewriter.Visit(eolNode);
                            var newroot = (await document.GetSyntaxRootAsync(c)).ReplaceNode(eolNode, newnode);
                            var newdocument = document.WithSyntaxRoot(newroot);
                            return newdocument;
                        }
                    }
                }
            }
            // Reached when no ancestor up to the root holds an end-of-line on the target line, as
            // when the string sits on a last line with no newline.
            return null;

        }
    }
}
