/*
 * Code fix for the Visual Basic Localize_or_Mark_VB diagnostic that appends a ' comment carrying
 * the project's hide text at the end of the statement holding a flagged string. Registration
 * follows the same gates as the C# fix: setup complete, project found, a literal or interpolated
 * string at the diagnostic. The rewrite searches the string's ancestors for the first end-of-line
 * trivia after the string that does not follow a line continuation. It then inserts the comment,
 * padded to column 70, just before that newline.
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
using MultiLangProject;
using MultiLangServices;
using Microsoft.CodeAnalysis.Formatting;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using MultiLangCommon;

namespace MultiLangCodeAnalyzer
{
    /// <summary>
    /// Exported for Visual Basic and shared across requests.
    /// </summary>
    [ExportCodeFixProvider("Visual Basic", Name = "Hide_with_MLHIDE_VB"), Shared]
    internal class Hide_with_MLHIDE_VB : CodeFixProvider
    {
        private const string title = "Disable localization with comment 'MLHIDE";

        public Hide_with_MLHIDE_VB()
        {
            AnalyzerGlobal.GlobalInit();
        }
        public sealed override ImmutableArray<string> FixableDiagnosticIds
        {
            get { return ImmutableArray.Create("Localize_or_Mark_VB"); }
        }

        public sealed override FixAllProvider GetFixAllProvider()
        {
            // See https://github.com/dotnet/roslyn/blob/master/docs/analyzers/FixAllProvider.md for more information on Fix All Providers
            return WellKnownFixAllProviders.BatchFixer;
        }

        public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
        {
            // No fix is registered until the shared JT task has completed and global setup
            // succeeded.
            if (!AnalyzerGlobal.JT.IsCompleted)
            {
                return;
            }
            if (!AnalyzerGlobal.Initialised)
            {
                return;
            }
            // Without a project file path, the project info is looked up by the document's own
            // path.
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

            // Only the first diagnostic is handled; the nearest literal or interpolated string
            // around its start token is the node to mark.
            var diagnostic = context.Diagnostics.First();
            var diagnosticSpan = diagnostic.Location.SourceSpan;
            // Find the string expression identified by the diagnostic
            SyntaxNode declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().
Where(x => (x is LiteralExpressionSyntax) || x is InterpolatedStringExpressionSyntax).
FirstOrDefault();
            if(declaration == null)
            {
                return;

            }
            // Holds the node's text before the edit, handed to the action together with the node
            // and the hide event kind.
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



            //Now, identify the Trivia responsible
            SyntaxNode LastNode = declaration;
            bool done = false;
            // Each pass looks at the next ancestor's trivia, widening the search until a usable
            // newline is found or the root is passed.
            while (!done && LastNode.Parent != null)
            {
                LastNode = LastNode.Parent;
                // Reset for every ancestor, since each pass rescans that ancestor's trivia from
                // its start.
                bool foundLineContinuation = false;
                foreach (var t in LastNode.DescendantTrivia(null, true))
                {
                    // Trivia that starts before the string is ignored, so newlines on earlier
                    // lines of a wider ancestor never match.
                    if (t.Span.Start > declaration.Span.Start)
                    {
                        // A line continuation means the statement goes on, so the newline right
                        // after it must not receive the comment.
                        if (t.Kind() == SyntaxKind.LineContinuationTrivia)
                        {
                            foundLineContinuation = true;
                        }
                        else if (t.Kind() == SyntaxKind.EndOfLineTrivia)
                        {
                            // Skips that one newline and clears the flag, so the next newline
                            // found is taken as the end of the statement.
                            if (foundLineContinuation)
                            {
                                foundLineContinuation = false;
                                continue;
                            }
                            else
                            {
                                var span = declaration.SyntaxTree.GetLineSpan(t.Span);
                                var linepos = span.StartLinePosition;

                                var eolNode = t.Token.Parent;

                                // Pads so the comment starts at column 70 where possible; a
                                // newline at character 45 gives 25 spaces, while one at character
                                // 69 gives 1, raised to the minimum of 2.
                                int SpacesToAdd = 70 - linepos.Character;
                                if (SpacesToAdd < 2)
                                {
                                    SpacesToAdd = 2;
                                }

                                // The ' starts a Visual Basic comment, followed straight by the
                                // project's hide text.
                                SyntaxTrivia CommentTrivia = SyntaxFactory.CommentTrivia(new String(' ', SpacesToAdd) + "'" + MlHideCommentString);
                                SyntaxTriviaList NewTriviaList = SyntaxFactory.TriviaList(CommentTrivia, t);

                                // The newline is replaced by the comment followed by the same
                                // newline, so the line break stays after the comment.
                                var newnode = eolNode.ReplaceTrivia(t, NewTriviaList);
                                var root = await document.GetSyntaxRootAsync(c);
                                // The rewritten token parent replaces the original node in the
                                // document's current root to build the new document.
                                var newroot = root.ReplaceNode(eolNode, newnode);
                                var newdocument = document.WithSyntaxRoot(newroot);
                                return newdocument;
                            }
                        }
                    }
                }
            }
            // Reached when no ancestor holds a qualifying newline after the string.
            return null;

        }
    }
}
