/*
 * Offers a Visual Basic code fix for Localize_or_Mark_VB, but only in projects using ml_string
 * mode. It wraps the flagged string in a call ml_string(id, original). RegisterCodeFixesAsync
 * finds the literal or interpolated string, derives its text, and asks GetStringIDAsync for an ID.
 * That is either the ID already stored for the same text or one past the store's highest ID. It
 * then registers a LocalizeWithMLStringCodeAction with that ID, the workspace and a new-ID flag.
 * The action's delegate builds the call, swaps it into the tree and records the new text in a
 * Ref<string> that the action also holds.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using Microsoft.CodeAnalysis.CodeFixes;
using Microsoft.CodeAnalysis.CodeActions;
using System.Collections.Immutable;
using System.Composition;
using System.Threading;
using System.Threading.Tasks;
using System.Linq;
using MultiLangProject;
using MultiLangCommon;
using MultiLangCodeParser;

namespace MultiLangCodeAnalyzer
{
    /// <summary>
    /// Exported for VB documents and marked Shared, so one instance serves every request.
    /// </summary>
    [ExportCodeFixProvider("Visual Basic", Name = "Localize_with_ml_string_VB"), Shared]
    class Localize_with_ml_string_VB : CodeFixProvider
    {
        private const string title = "Localize with ml_string()";
        private RoslynUtil _RoslynUtil = null;

        public Localize_with_ml_string_VB()
        {
            _RoslynUtil = new RoslynUtil();

            AnalyzerGlobal.GlobalInit();
        }

        public sealed override ImmutableArray<string> FixableDiagnosticIds
        {
            get { return ImmutableArray.Create("Localize_or_Mark_VB"); }
        }

        public sealed override FixAllProvider GetFixAllProvider()
        {
            // See https://github.com/dotnet/roslyn/blob/master/docs/analyzers/FixAllProvider.md for more information on Fix All Providers
            // No Fix All: each fix's ID is new only until its own action stores it, and the batch fixer
            // keeps no action's store work, so all new strings would share one unstored ID.
            return null;
        }

        public sealed async override Task RegisterCodeFixesAsync(CodeFixContext context)
        {
            // No fix is registered until AnalyzerGlobal reports it is ready.
            if (!(AnalyzerGlobal.JT.IsCompleted && AnalyzerGlobal.Initialised))
            {
                return;
            }

            string projectFile = context.Document.Project.FilePath;

            ProjectInfoEx projectInfo = null;
            // A document with no project file path is matched to its project through its source
            // path.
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

            // This fix is offered only for projects in ml_string mode, the opposite of the resource
            // fixes, which skip exactly that mode.
            if (projectInfo.SourceCodeSupport != enumSourceCodeSupport.MLString)
            {
                return;
            }

            var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);
            var diagnostic = context.Diagnostics.First();
            var diagnosticSpan = diagnostic.Location.SourceSpan;

            // Climbs from the token at the diagnostic start, through structured trivia if needed,
            // to the nearest literal or interpolated string. It yields null, and then returns
            // below, when neither is found.
            ExpressionSyntax declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf(true).Where(x => x is LiteralExpressionSyntax || x is InterpolatedStringExpressionSyntax).FirstOrDefault() as ExpressionSyntax;

            string OriginalText;
            SyntaxToken token;

            if (declaration is Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax)
            {
                Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax literalExpression = declaration as Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax;
                token = literalExpression.Token;
                // ValueText is the unescaped value, and it is the text looked up in the
                // translation store.
                OriginalText = token.ValueText;
            }
            else if (declaration is Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax)
            {
                Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax interpolatedString = declaration as Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax;
                Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringTextSyntax interpolatedStringText = interpolatedString.Contents.OfType<Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringTextSyntax>().FirstOrDefault();
                // An interpolation without any text part has nothing to localize, so no fix is
                // offered.
                if (interpolatedStringText == null)
                {
                    return;
                }
                token = interpolatedStringText.TextToken;

                bool isInterpolated;
                // For an interpolation, the text looked up comes from NewFormatString with VB
                // syntax, not from the raw token.
                OriginalText = _RoslynUtil.NewFormatString("Visual Basic", declaration, out isInterpolated);
            }
            else
            {
                return;
            }           

            // Starts false. GetStringIDAsync sets it true only when it hands out a new ID.
            Ref<bool> IsNewStringID = new Ref<bool>(false);

            int StringID = await GetStringIDAsync(projectInfo, OriginalText, IsNewStringID);
            // GetStringIDAsync returns -1 when the project has no translation store, so no ID can
            // be assigned and no fix is offered.
            if (StringID == -1)
            {
                return;
            }

            Ref<string> NewNodeString = new Ref<string>();

            Microsoft.CodeAnalysis.CodeActions.CodeAction action = null;
            // The new-ID flag is passed by value, so the action sees its state at registration.
            action = new LocalizeWithMLStringCodeAction(title, _ => Localize_With_ml_string_Async(context.Document, declaration, StringID, NewNodeString, _), title, StringID, OriginalText, projectFile, context.Document.FilePath, declaration, NewNodeString, AnalyzerGlobal.VsWorkspace, IsNewStringID.Value);

            context.RegisterCodeFix(action, diagnostic);
        }

        private async Task<Document> Localize_With_ml_string_Async(Document document, ExpressionSyntax declaration, int StringID, Ref<string> NewNodeString, CancellationToken c)
        {
            var arguments = SyntaxFactory.SeparatedList<ArgumentSyntax>();

            // Arguments are the ID as a numeric literal, then the original expression stripped of
            // trivia. For example, ID 42 and "Hello" give ml_string(42, "Hello"). The trivia is
            // reattached to the whole result below.
            arguments = arguments.Add(
            SyntaxFactory.SimpleArgument(
            SyntaxFactory.LiteralExpression(Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.NumericLiteralExpression,
            Microsoft.CodeAnalysis.VisualBasic.SyntaxFactory.Literal(StringID)))
            ).Add(
            SyntaxFactory.SimpleArgument(          
            declaration.WithoutTrivia()));

            // ml_string is a bare identifier, so it must resolve from the scope of the edited
            // file.
            var newInvocationExpression = SyntaxFactory.InvocationExpression(
            SyntaxFactory.IdentifierName("ml_string"),
            SyntaxFactory.ArgumentList(arguments)
            );

            SyntaxNode NewSyntaxNode;
            if (declaration is Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax)
            {
                NewSyntaxNode = newInvocationExpression.WithTriviaFrom(declaration);
            }
            else if (declaration is Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax)
            {
                // For an interpolation, ConvertInterpolationPartTwo receives the original node and
                // the new call. Its result replaces the node.
                NewSyntaxNode = _RoslynUtil.VB.ConvertInterpolationPartTwo(declaration, newInvocationExpression).WithTriviaFrom(declaration);
            }
            else
            {
                return document;
            }

            // Recorded before the tree edit so the action can read the inserted text through the
            // shared Ref.
            NewNodeString.Value = NewSyntaxNode.ToString();

            SyntaxNode oldSyntaxRoot = await document.GetSyntaxRootAsync(c);

            // ReplaceNode finds declaration by identity within this document's root.
            var newRoot = oldSyntaxRoot.ReplaceNode(declaration, NewSyntaxNode);
            var newDocument = document.WithSyntaxRoot(newRoot);
            return newDocument;
        }

        /// <summary>
        /// Reuses the ID under which the text is already stored for the project's original
        /// language. Otherwise it takes MaxStringID plus one, so a maximum of 41 gives 42 and the
        /// flag is set. It returns -1 when there is no store.
        /// </summary>
        private async Task<int> GetStringIDAsync(ProjectInfoEx projectInfo, string OriginalText, Ref<bool> IsNewStringID)
        {
            int StringId = -1;

            // Reset first, so the caller reads false on both the existing-ID path and the no-store
            // path.
            IsNewStringID.Value = false;

            // Awaited before TranslationStore is read, so the lookup uses the initialised project
            // state.
            await projectInfo.InitInactive_Async();
            
            if (projectInfo.TranslationStore != null)
            {
                StringId = projectInfo.TranslationStore.FindExistingId(OriginalText, projectInfo.OriginalIetfTag);
                if (StringId == -1)
                {
                    StringId = projectInfo.TranslationStore.MaxStringID + 1;
                    IsNewStringID.Value = true;
                }
            }

            return StringId;
        }
    }
}
