/*
 * Finds or adds a string localizer in a C# class through a Roslyn DocumentEditor.
 * CheckForLocalizerObjectAsync looks up the class by its symbol name and returns the first
 * IStringLocalizer<T> field declared in it. If there is none, it queues edits: a using directive,
 * a new field, and a constructor parameter assigned to that field. Helper calls on the
 * RoslynUtilCS instance build the syntax, and nodes marked with Formatter.Annotation are left for
 * the formatter to lay out. The two rewriter classes replace trivia lists by dictionary lookup,
 * one for C# trees and one for Visual Basic trees.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.CodeAnalysis.Text;
using Microsoft.CodeAnalysis.Formatting;
using Microsoft.VisualStudio.LanguageServices;


namespace MultiLangCodeParser
{
    /// <summary>
    /// Rewrites each trivia list that holds a key of the dictionary into a list holding only that
    /// key's replacement.
    /// </summary>
    internal class ReplaceTriviaInListRewriterCS : CSharpSyntaxRewriter
    {
        private Dictionary<SyntaxTrivia, SyntaxTrivia> _ReplacementList;

        /// <summary>
        /// Passing false keeps the rewriter out of structured trivia such as directives and
        /// documentation comments, so only plain trivia lists are matched.
        /// </summary>
        public ReplaceTriviaInListRewriterCS(Dictionary<SyntaxTrivia, SyntaxTrivia> replacementList) : base(visitIntoStructuredTrivia: false)
        {
            this._ReplacementList = replacementList;
        }

        public override SyntaxTriviaList VisitList(SyntaxTriviaList list)
        {
            // The first matching trivia decides the result, and the other trivia of the same list
            // are dropped. For example, indentation before a matched comment is lost.
            foreach (SyntaxTrivia st in list)
            {
                if (this._ReplacementList.ContainsKey(st))
                {
                    return new SyntaxTriviaList(this._ReplacementList[st]);
                }
            }
            // A list with no match goes through the base visit.
            return base.VisitList(list);
        }

    }

    /// <summary>
    /// Uses the same matching as the C# rewriter, applied to Visual Basic trees.
    /// </summary>
    internal class ReplaceTriviaInListRewriterVB : VisualBasicSyntaxRewriter
    {
        private Dictionary<SyntaxTrivia, SyntaxTrivia> _ReplacementList;

        public ReplaceTriviaInListRewriterVB(Dictionary<SyntaxTrivia, SyntaxTrivia> replacementList) : base(visitIntoStructuredTrivia: false)
        {
            this._ReplacementList = replacementList;
        }

        public override SyntaxTriviaList VisitList(SyntaxTriviaList list)
        {
            foreach (SyntaxTrivia st in list)
            {
                if (this._ReplacementList.ContainsKey(st))
                {
                    return new SyntaxTriviaList(this._ReplacementList[st]);
                }
            }
            return base.VisitList(list);
        }

    }

    public class RolynLocalizerUtilCS
    {
        private RoslynUtilCS _RoslynUtilCS = new RoslynUtilCS();

        /// <summary>
        /// The constructor with its expression body turned into a block: the statement first, then
        /// the expression.
        /// </summary>
        private static ConstructorDeclarationSyntax BlockBodyWith(ConstructorDeclarationSyntax Constructor, StatementSyntax FirstStatement)
        {
            // Clearing the expression body and the semicolon token leaves a well-formed block
            // body. The annotation asks the formatter to lay out the new block.
            return Constructor.WithBody(Microsoft.CodeAnalysis.CSharp.SyntaxFactory.Block(FirstStatement, Microsoft.CodeAnalysis.CSharp.SyntaxFactory.ExpressionStatement(Constructor.ExpressionBody.Expression)))
                              .WithExpressionBody(null).WithSemicolonToken(default(SyntaxToken)).WithAdditionalAnnotations(Formatter.Annotation);
        }

        /// <summary>
        /// Edits are only queued on RoslynEditor. RoslynDoc must be the document the editor was
        /// made from, because nodes from its tree are handed to the editor. RoslynWrokspace is not
        /// read.
        /// </summary>
        public async Task<string> CheckForLocalizerObjectAsync(string ClassName, Document RoslynDoc, DocumentEditor RoslynEditor, Workspace RoslynWrokspace)
        {
            string LocalizerName = null;

            var Root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

            var Model = await RoslynDoc.GetSemanticModelAsync();

            // The declared symbol's display string is compared, so ClassName is the qualified
            // name, e.g. "Shop.Controllers.HomeController". With no match, ClassNode is null and
            // the loop below throws NullReferenceException.
            var ClassNode = Root.DescendantNodes().OfType<ClassDeclarationSyntax>().Where(x => (Model.GetDeclaredSymbol(x)).ToString() == ClassName).FirstOrDefault();

            foreach (var FieldNode in ClassNode.ChildNodes().OfType<FieldDeclarationSyntax>())
            {
                var VarDec = FieldNode.Declaration;

                // Comparing the original definition matches IStringLocalizer with any type
                // argument. Only fields declared directly in the class are checked, and the answer
                // is the first variable of the first matching field.
                if (Model.GetTypeInfo(VarDec.Type).Type.OriginalDefinition.ToString() == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
                {
                    LocalizerName = VarDec.Variables[0].Identifier.ToString();
                    break;
                }
            }

            if (string.IsNullOrEmpty(LocalizerName))
            {
                // When the using check reports Failed, the directive is added through the callback
                // form of ReplaceNode, which receives the root as already changed by earlier
                // edits.
                if (await this._RoslynUtilCS.CheckForUsingNamespaceAsync("Microsoft.Extensions.Localization", RoslynDoc, RoslynEditor) == NamespaceUpdateStatus.Failed)
                    RoslynEditor.ReplaceNode(Root, (Node, Generator) => _RoslynUtilCS.AddFirstUsingNamespace("Microsoft.Extensions.Localization", Node));

                // Example: "Shop.Controllers.HomeController" gives "HomeController", which is
                // passed to the helpers that build the field, the constructor and the parameter.
                string Alias = ClassName.Split('.').Last();

                // The new field copies the first member's trivia to get its indentation, then ends
                // with two line feeds to leave a blank line. Members.First() throws on a class
                // with no members.
                var LocalizerVarNode = _RoslynUtilCS.LocalizerVariable(Alias)
                                                    .NormalizeWhitespace("    ", "\r\n", false) 
                                                    .WithTriviaFrom(ClassNode.Members.First())
                                                    .WithTrailingTrivia(new SyntaxTrivia[] { _RoslynUtilCS.LineFeedSyntax(), _RoslynUtilCS.LineFeedSyntax() });

                RoslynEditor.InsertBefore(ClassNode.Members.First(), LocalizerVarNode);

                // This is a fixed name, and the assignment search further down looks for the same
                // literal text.
                LocalizerName = "_localizer";

                // DescendantNodes also reaches constructors of nested classes, and the first one
                // in document order is taken.
                var  ConstructorNode = ClassNode.DescendantNodes().OfType<ConstructorDeclarationSyntax>().FirstOrDefault();

                if (ConstructorNode == null)
                {
                        // With no constructor, a whole new one built from the alias is inserted
                        // ahead of the first member, like the field.
                        ConstructorNode = _RoslynUtilCS.ControllerConstructor(Alias)
                                          .WithAdditionalAnnotations(Formatter.Annotation)
                                          .WithTrailingTrivia(new SyntaxTrivia[] { _RoslynUtilCS.LineFeedSyntax(), _RoslynUtilCS.LineFeedSyntax() });


                        RoslynEditor.InsertBefore(ClassNode.Members.First(), ConstructorNode);

                }
                else
                {

                    string ParName = null;

                    foreach (var  par in ConstructorNode.ParameterList.Parameters)
                    {
                        // Only a type written as a bare generic name matches, so a qualified form
                        // such as Microsoft.Extensions.Localization.IStringLocalizer<T> is
                        // skipped. The loop does not break, so the last matching parameter wins.
                        var GenericType  = par.Type as GenericNameSyntax;

                        if (GenericType != null && GenericType.Identifier.ToString() == "IStringLocalizer")                        {
                            ParName = par.Identifier.ToString();
                        }

                    }

                    if (string.IsNullOrEmpty(ParName))
                    {
                        var ParNode = _RoslynUtilCS.LocalizerParameter(Alias);

                        // The parameter is added only when no localizer parameter was found, so a
                        // second run does not add another one.
                        RoslynEditor.AddParameter(ConstructorNode, ParNode);

                        var StmtNode = _RoslynUtilCS.LocalizerAsignment().WithAdditionalAnnotations(Formatter.Annotation);

                        // An empty body is replaced by a new block, presumably because there is no
                        // statement to insert before. An expression body becomes a block holding the
                        // assignment followed by the original expression.
                        if (ConstructorNode.Body == null)
                        {
                            RoslynEditor.ReplaceNode(ConstructorNode, (n, g) => BlockBodyWith((ConstructorDeclarationSyntax)n, StmtNode));
                        }
                        else if (ConstructorNode.Body.Statements.Count() == 0)
                        {
                            var Blk = _RoslynUtilCS.PutItInABlock(StmtNode).WithAdditionalAnnotations(Formatter.Annotation);
                            RoslynEditor.ReplaceNode(ConstructorNode.Body, Blk);

                        }
                        else
                        {
                            // Inserting before the first statement makes the assignment run before
                            // any existing statement that may use the field.
                            RoslynEditor.InsertBefore(ConstructorNode.Body.Statements.First(), StmtNode);
                        }

                    }
                    else
                    {
                        // An assignment of the found parameter to _localizer counts as present.
                        var QueryAssignements = (from node in ConstructorNode.DescendantNodes().OfType<AssignmentExpressionSyntax>()
                                                 where node.Kind() == Microsoft.CodeAnalysis.CSharp.SyntaxKind.SimpleAssignmentExpression
                                                 where node.Left.ToString() == "_localizer"
                                                 where node.Right.ToString() == ParName
                                                 select node);

                        // Matching is on text, so "this._localizer = loc" has the left side
                        // "this._localizer" and does not count. A missing assignment is then added
                        // in the same three ways as in the branch above.
                        if (QueryAssignements.Count() == 0)
                        {
                            var StmtNode = _RoslynUtilCS.SimpleAsignment("_localizer", ParName).WithAdditionalAnnotations(Formatter.Annotation);

                            if (ConstructorNode.Body == null)
                            {
                                RoslynEditor.ReplaceNode(ConstructorNode, (n, g) => BlockBodyWith((ConstructorDeclarationSyntax)n, StmtNode));
                            }
                            else if (ConstructorNode.Body.Statements.Count() == 0)
                            {
                                var Blk = _RoslynUtilCS.PutItInABlock(StmtNode).WithAdditionalAnnotations(Formatter.Annotation);
                                RoslynEditor.ReplaceNode(ConstructorNode.Body, Blk);

                            }
                            else
                            {
                                RoslynEditor.InsertBefore(ConstructorNode.Body.Statements.First(), StmtNode);
                            }


                        }
                    }
                }
            }

            // Returns either the name of the existing field, or "_localizer" once the edits are
            // queued.
            return LocalizerName;
        }
    }
}
