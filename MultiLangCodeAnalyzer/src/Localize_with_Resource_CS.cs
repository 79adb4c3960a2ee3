/*
 * Offers a C# code fix that swaps a string literal or interpolated string flagged as
 * Localize_or_Mark_CS for a Properties.Resources property reference. RegisterCodeFixesAsync checks
 * that global setup is ready and that the project is not in ml_string mode. It then finds the
 * string expression under the diagnostic and reuses a resource with exactly that value, or makes
 * up a unique new name. The registered LocalizeWithResourceCodeAction edits the syntax through
 * Localize_With_Resource_Async. That delegate and the action share one Ref<string>, and the
 * delegate fills it with the replacement text.
 */
using System;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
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
using System.Collections.Generic;

namespace MultiLangCodeAnalyzer
{
    /// <summary>
    /// Exported for C# documents and marked Shared, so one instance serves every request. Its only
    /// instance state is the helper created in the constructor.
    /// </summary>
    [ExportCodeFixProvider("C#", Name = "Localize_with_Resource_CS"), Shared]
    public class Localize_with_Resource_CS : CodeFixProvider
    {
        //https://github.com/dotnet/roslyn/blob/master/docs/analyzers/Walkthrough%20-%20Analyzer%20with%20code%20fix%20(C%20Sharp).md

        private const string title = "Localize with resource";
        private RoslynUtil _RoslynUtil = null;

        public Localize_with_Resource_CS()
        {
            _RoslynUtil = new RoslynUtil();

            // Global setup is requested on each construction. RegisterCodeFixesAsync still offers
            // nothing until AnalyzerGlobal reports that it is ready.
            AnalyzerGlobal.GlobalInit();
        }

        public sealed override ImmutableArray<string> FixableDiagnosticIds
        {
            get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
        }

        public sealed override FixAllProvider GetFixAllProvider()
        {
            // See https://github.com/dotnet/roslyn/blob/master/docs/analyzers/FixAllProvider.md for more information on Fix All Providers
            // No Fix All: each fix's resource is written to the resx only by its own action, and the batch
            // fixer keeps no action's store work, so the code would name resources the resx lacks.
            return null;
        }

        public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
        {
            // Returning here registers no fix, so this entry is simply absent from the list of
            // fixes until setup is done.
            if (!(AnalyzerGlobal.JT.IsCompleted && AnalyzerGlobal.Initialised))
            {
                return;
            }

            string projectFile = context.Document.Project.FilePath;

            ProjectInfoEx projectInfo = null;
            // A document with no project file path is matched to a project through its own source
            // path instead.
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

            // Projects in ml_string mode get the ml_string fix instead, so this fix skips them.
            if (projectInfo.SourceCodeSupport == enumSourceCodeSupport.MLString)
            {
                return;
            }

            var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);
            var diagnostic = context.Diagnostics.First();
            var diagnosticSpan = diagnostic.Location.SourceSpan;

            // Walks up from the token at the diagnostic start to the nearest literal or
            // interpolated string. The true argument also lets it climb out of structured trivia.
            // If no such node is found, the as-cast gives null and the code falls through to the
            // final else.
            ExpressionSyntax declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf(true).Where(x => x is LiteralExpressionSyntax || x is InterpolatedStringExpressionSyntax).FirstOrDefault() as ExpressionSyntax;

            string OriginalText;
            string target_id_prefix = null;
            SyntaxToken token;

            if (declaration is Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax)
            {
                Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax literalExpression = declaration as Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax;
                token = literalExpression.Token;
                // ValueText is the unescaped value, so a literal "a\tb" is matched against
                // resource values by its tab character, not by the backslash pair.
                OriginalText = token.ValueText;
            }
            else if (declaration is Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax)
            {
                Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax interpolatedString = declaration as Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax;
                Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringTextSyntax interpolatedStringText = interpolatedString.Contents.OfType<Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringTextSyntax>().FirstOrDefault();
                // An interpolation with no literal text part, such as $"{x}", has nothing to
                // localize, so no fix is offered.
                if (interpolatedStringText == null)
                {
                    return;
                }
                token = interpolatedStringText.TextToken;

                bool isInterpolated;
                // For an interpolation, the text looked up and stored is the format string
                // produced by NewFormatString, not the raw token text.
                OriginalText = _RoslynUtil.NewFormatString("C#", declaration, out isInterpolated);

                target_id_prefix = "IS_";
            }
            else
            {
                return;
            }

            string resourceFile;
            Dictionary<string, string> allResourcesMap = AnalyzerGlobal.GetResources(projectInfo, out resourceFile);

            Boolean IsNewResource = false;   

            // Exact ordinal comparison of values. If several resources hold the same text, the
            // first in dictionary enumeration order wins. With no match, FirstOrDefault yields a
            // default pair whose Key is null.
            string ResourceName = allResourcesMap.Where(x => x.Value == OriginalText).FirstOrDefault().Key;
            if (String.IsNullOrEmpty(ResourceName))
            {
                IsNewResource = true;
                ResourceName = ResourceNameUtil.FabricateNonUniqueResourceName(OriginalText, target_id_prefix);
                // The fabricated name is checked against every existing key, so a new resource
                // never takes a name already in the map.
                ResourceName = ResourceNameUtil.CheckUniqueResourceName(ResourceName, allResourcesMap.Keys);
            }
                string PropertyExpression = "Properties.Resources." + ResourceName;

            // Empty at registration. It is filled only when the action's delegate builds the new
            // document, and the action receives the same instance.
            Ref<string> NewNodeString = new Ref<string>();

            Microsoft.CodeAnalysis.CodeActions.CodeAction action = null;
            // The delegate captures this context's document and the node found in its root.
            // projectFile is passed as is, even when it is null for a project-less document.
            action = new LocalizeWithResourceCodeAction(title, _ => Localize_With_Resource_Async(context.Document, declaration, PropertyExpression, NewNodeString , _), title, ResourceName, OriginalText, resourceFile, projectFile, context.Document.FilePath, declaration, NewNodeString, IsNewResource);

            context.RegisterCodeFix(action, diagnostic);

        }

        private async Task<Document> Localize_With_Resource_Async(Document document, SyntaxNode declaration, string PropertyExpression, Ref<string> NewNodeString, CancellationToken c)
        {
            ExpressionSyntax NewSyntax = _RoslynUtil.CS.DottedExpression(PropertyExpression);

            SyntaxNode NewSyntaxNode;
            if (declaration is Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax)
            {
                // For a literal string, we can replace it with the new dotted expression.
                NewSyntaxNode = NewSyntax.WithTriviaFrom(declaration);
            }   
            else if (declaration is Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax)
            { 
                // For an interpolation, the original node and the resource expression are combined
                // by ConvertInterpolationPartTwo. WithTriviaFrom keeps the original surrounding
                // whitespace and comments.
                NewSyntaxNode = _RoslynUtil.CS.ConvertInterpolationPartTwo(declaration, NewSyntax).WithTriviaFrom(declaration);
            }
            else
            {
                return document;
            }

            // Set before the tree edit, so the action can read the inserted text through the
            // shared Ref once this delegate has run.
            NewNodeString.Value = NewSyntaxNode.ToString();

            SyntaxNode oldSyntaxRoot = await document.GetSyntaxRootAsync(c);

            // ReplaceNode looks for declaration by identity, so it must be a node from this
            // document's root, as it is when found at registration.
            var newRoot = oldSyntaxRoot.ReplaceNode(declaration, NewSyntaxNode);
            var newDocument = document.WithSyntaxRoot(newRoot);
            return newDocument;
        }
    }
}
