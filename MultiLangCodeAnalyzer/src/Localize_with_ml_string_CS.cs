/*
 * Code fix for the C# Localize_or_Mark_CS diagnostic that wraps a flagged string in
 * ml.ml_string(id, string), offered only for projects in ml_string mode. Registration finds the
 * literal or interpolated string and works out the text to look up. It gets an ID from the
 * project's translation store, either the existing one for that text or one past the current
 * maximum. It then registers a LocalizeWithMLStringCodeAction carrying the ID, the text and
 * whether the ID is new. When run, Localize_With_ml_string_Async builds the call, replaces the
 * string with it and adds a using for MultiLang when the file lacks one.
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
using MultiLangCodeParser;
using MultiLangProject;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.CSharp;
using MultiLangCommon;
using MultiLangProjectDatabase;

using MultiLangServices;

namespace MultiLangCodeAnalyzer
{
        /// <summary>
        /// Exported for C# and shared; the helper and global setup are created once per instance in
        /// the constructor.
        /// </summary>
        [ExportCodeFixProvider("C#", Name = "Localize_with_ml_string_CS"), Shared]

        internal class Localize_with_ml_string_CS : CodeFixProvider
        {
       

        private const string title = "Localize with ml_string()";
        /// <summary>
        /// Used both to build the lookup text for interpolated strings and to convert them during
        /// the rewrite.
        /// </summary>
        RoslynUtil _RoslynUtil = null;

        public Localize_with_ml_string_CS()
        {
            _RoslynUtil = new RoslynUtil();
            AnalyzerGlobal.GlobalInit();
        }
        public sealed override ImmutableArray<string> FixableDiagnosticIds
        {
            get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
        }

        public sealed override FixAllProvider GetFixAllProvider()
        {
            // No Fix All: each fix's ID is new only until its own action stores it, and the batch fixer
            // keeps no action's store work, so all new strings would share one unstored ID.
            return null;
        }

        /// <summary>
        /// Returns without offering a fix at any gate: setup incomplete, project unknown, wrong
        /// mode, no usable string, or no ID available.
        /// </summary>
        public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
        {
            if (!AnalyzerGlobal.JT.IsCompleted)
            {
                return;
            }
            if (!AnalyzerGlobal.Initialised)
            {
                return;
            }
            string projectFile = context.Document.Project.FilePath;

            ProjectInfoEx projectInfo = null;
            

            // A project with no file path is resolved through the source file path instead.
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

            // The fix is offered only for projects in ml_string mode.
            if (projectInfo.SourceCodeSupport != enumSourceCodeSupport.MLString)
            {
                return;
            }
            


            var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

            // Only the first diagnostic is handled, from the token at its start.
            var diagnostic = context.Diagnostics.First();
            var diagnosticSpan = diagnostic.Location.SourceSpan;
            // Find the string expression identified by the diagnostic

            ExpressionSyntax declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().
    Where(x => (x is LiteralExpressionSyntax) || x is InterpolatedStringExpressionSyntax).
    FirstOrDefault() as ExpressionSyntax;
            SyntaxToken token;

            // If the ancestor search found nothing, both casts yield null and the method returns
            // below.
            LiteralExpressionSyntax literalExpressionSyntax = declaration as LiteralExpressionSyntax;

            string OriginalText;
            if (literalExpressionSyntax != null)
            {
                // For a plain literal the lookup text is the token's value, with quotes and
                // escapes already resolved.
                token = literalExpressionSyntax.Token;
                OriginalText = token.ValueText;
            }
            else
            {
                var interpolatedStringExpressionSyntax = declaration as InterpolatedStringExpressionSyntax;
                if (interpolatedStringExpressionSyntax != null)
                {
                    // An interpolated string with no literal text parts, such as one made only of
                    // holes, gets no fix.
                    var text = interpolatedStringExpressionSyntax.Contents.OfType<InterpolatedStringTextSyntax>().FirstOrDefault();
                    if (text == null)
                    {
                        return;
                    }
                    token = text.TextToken;
                    // For an interpolated string the lookup text is a format string built by the
                    // helper; its out value is not needed here.
                    OriginalText = _RoslynUtil.NewFormatString("C#", declaration, out _);
                }
                else
                {
                    return;
                }
            }

            // Set by GetStringIDAsync and read once when the action is built, so the action knows
            // whether the ID is new to the store.
            Ref<bool> IsNewStringID = new Ref<bool>(false);
            var StringID = await GetStringIDAsync(projectInfo, OriginalText, IsNewStringID);
            // -1 comes back only when the project has no translation store after opening.
            if (StringID == -1)
            {
                return;
            }

            // Empty until the fix is computed; the action gets the same Ref, which
            // Localize_With_ml_string_Async fills with the generated code's text.
            Ref<string> NewNodeString = new Ref<string>();

            CodeAction action = null;
            // Register a code action that will invoke the fix.
            action = new LocalizeWithMLStringCodeAction(title,
                        c => Localize_With_ml_string_Async(context.Document, declaration, StringID,NewNodeString, c), title,
                        StringID, OriginalText, projectFile, context.Document.FilePath, declaration, NewNodeString,
                        AnalyzerGlobal.VsWorkspace, IsNewStringID.Value);

            context.RegisterCodeFix(action, diagnostic);

        }

        private async Task<Document> Localize_With_ml_string_Async(Document document, ExpressionSyntax declaration,
            int StringID, Ref<string> NewNodeString, System.Threading.CancellationToken c)
        {
            //add ml_string() wrapping

            //The initial string can be either a literal expression or an interpolated string
            //There are different steps for each type to return the same output

            SeparatedSyntaxList<ArgumentSyntax> Arguments = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            // The ID goes first as a numeric literal and the untouched string second; with ID 42,
            // "Hello" becomes ml.ml_string(42, "Hello").
            Arguments = Arguments.Add(SyntaxFactory.Argument(
                            SyntaxFactory.LiteralExpression(
                                SyntaxKind.NumericLiteralExpression,
                                SyntaxFactory.Literal(StringID))));
            Arguments = Arguments.Add(SyntaxFactory.Argument(declaration));


            var inv = SyntaxFactory.InvocationExpression(
                SyntaxFactory.MemberAccessExpression(
                                SyntaxKind.SimpleMemberAccessExpression,
                                SyntaxFactory.IdentifierName("ml"),
                                SyntaxFactory.IdentifierName("ml_string")),
                SyntaxFactory.ArgumentList(Arguments));

            SyntaxNode NewSyntaxNode;


            if (declaration is LiteralExpressionSyntax)
            {
                // Taking the old node's trivia keeps surrounding spaces and comments in place.
                NewSyntaxNode = inv.WithTriviaFrom(declaration);
            }
            else if (declaration is InterpolatedStringExpressionSyntax)
            {
                // Interpolated strings pass through the helper with the built call before the
                // trivia is copied.
                NewSyntaxNode = _RoslynUtil.CS.ConvertInterpolationPartTwo(declaration, inv).WithTriviaFrom(declaration);
            }
            else
            {
                return document;
            }

            // Stores the new node's text in the shared Ref before the tree is changed.
            NewNodeString.Value = NewSyntaxNode.ToString();



            var oldRoot = await document.GetSyntaxRootAsync(c);
            // The declaration must belong to this document's current tree for the replacement to
            // find it.
            var newRoot = oldRoot.ReplaceNode(declaration, NewSyntaxNode);

            var SemanticModel = await document.GetSemanticModelAsync(default(System.Threading.CancellationToken));

            //Do we have a reference to ml?
            bool found = false;

            // A using counts when its name prints exactly as MultiLang; usings nested in
            // namespaces count too, since DescendantNodes searches the whole tree.
            foreach (UsingDirectiveSyntax x in newRoot.DescendantNodes().OfType<UsingDirectiveSyntax>())
            {
                if (x.ChildNodes().OfType<QualifiedNameSyntax>().Any())
                {
                    if (x.ChildNodes().OfType<QualifiedNameSyntax>().
                        Any(name => name.ToString() == "MultiLang"))
                    {
                        found = true;
                    }
                }
                else
                {
                    if (x.ChildNodes().OfType<IdentifierNameSyntax>().
                            Any(name => name.ToString() == "MultiLang"))
                    {
                        found = true;
                    }
                }
                if (found)
                {
                    break;
                }
            }

            if (!found)
            {
                // The cast needs the root to be a compilation unit, and the new using goes at file
                // level.
                var QualifiedNameUsingStatementSyntax = UsingStatement("MultiLang");
                CompilationUnitSyntax csNewRoot = newRoot as CompilationUnitSyntax;
                UsingDirectiveSyntax[] uStatements = { QualifiedNameUsingStatementSyntax };

                newRoot = csNewRoot.AddUsings(uStatements);
            }

            return document.WithSyntaxRoot(newRoot);
        }

        /// <summary>
        /// Opens the project from its inactive state, then asks the store for an ID already tied to
        /// this text under the original language tag.
        /// </summary>
        private async Task<int> GetStringIDAsync(ProjectInfoEx projectInfo, string OriginalText, Ref<bool> IsNewStringID)
        {
            int StringId = -1;
            IsNewStringID.Value = false;


            await projectInfo.OpenFromInactiveAsync();
            if (projectInfo.TranslationStore != null)
            {

                StringId = projectInfo.TranslationStore.FindExistingId(OriginalText, projectInfo.OriginalIetfTag);
                if (StringId == -1)
                {
                    // A new ID is one past the highest in use, so with a maximum of 120 it is 121;
                    // nothing is written to the store here.
                    StringId = projectInfo.TranslationStore.MaxStringID + 1;
                    IsNewStringID.Value = true;
                }
            }
            return StringId;
        }


        /// <summary>
        /// Builds a using directive indented with four spaces and ending in a CRLF, so code after
        /// it starts on its own line.
        /// </summary>
        private UsingDirectiveSyntax UsingStatement(string namespaceName)
        {
            return SyntaxFactory.UsingDirective(
                SyntaxFactory.ParseName(namespaceName)).NormalizeWhitespace("    ", "\r\n", false).
                WithTrailingTrivia(SyntaxFactory.CarriageReturnLineFeed);

        }
    }



}
