/*
 * Finds or adds an IStringLocalizer field on a named class in a Roslyn document and returns the
 * name that code should use for it. The method first checks the class's fields by their resolved
 * type. If none matches, it queues edits on the supplied DocumentEditor: a using directive, a
 * field, and either a new constructor or a localizer parameter plus an assignment in the existing
 * one. All edits are only queued on the editor, so the caller must apply the editor's changed
 * document to see them.
 */
using System;
using System.Linq;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.CSharp;

using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Diagnostics;
using Microsoft.CodeAnalysis.FindSymbols;
using Microsoft.CodeAnalysis.Formatting;

namespace MultiLangCodeParser
{
    public class RolynLocalizerUtilCS
    {
        /// <summary>
        /// Helper that builds the syntax nodes this class inserts (field, constructor, parameter,
        /// assignments, blocks) and adds the using directive.
        /// </summary>
        RoslynUtilCS _RoslynUtilCS = new RoslynUtilCS();

        /// <summary>
        /// ClassName must be the fully qualified name of a class declared in RoslynDoc, because it
        /// is compared with the declared symbol's ToString and the code dereferences the match
        /// without a null check.
        /// </summary>
        public async Task<string> CheckForLocalizerObjectAsync(string ClassName, Document RoslynDoc, DocumentEditor RoslynEditor, Workspace RoslynWrokspace)
        {

            // Stays null until an existing localizer field is found or a new one is added.
            string LocalizerName = null;

            //Microsoft.CodeAnalysis.SyntaxTree
            SyntaxTree tree = await RoslynDoc.GetSyntaxTreeAsync();
            //Microsoft.CodeAnalysis.CSharp.CSharpSyntaxNode
            var Root = tree.GetRoot();
            SemanticModel model = await RoslynDoc.GetSemanticModelAsync();

            // The symbol's ToString yields the qualified name, e.g.
            // MultiLangDemo.Controllers.HomeController, which is why ClassName must be qualified
            // too.
            var ControllerClass = Root.DescendantNodes().OfType<ClassDeclarationSyntax>().FirstOrDefault(x => model.GetDeclaredSymbol(x).ToString() == ClassName);


            foreach (var item in ControllerClass.ChildNodes().OfType<FieldDeclarationSyntax>())
            {
                var decl = item.Declaration;
                // OriginalDefinition turns a constructed type such as IStringLocalizer<Invoice>
                // into its unbound definition, so any type argument matches this string.
                if (model.GetTypeInfo(decl.Type).ConvertedType.OriginalDefinition.ToString() == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
                { 
                    // Only the first declarator is taken, so for IStringLocalizer<X> _a, _b; the
                    // result is _a.
                    LocalizerName = decl.Variables[0].Identifier.ToString();
                    break;
                }
            }

            // Later steps derive the type argument from the last segment of ClassName, e.g.
            // MultiLangDemo.Controllers.HomeController gives HomeController.
            if (string.IsNullOrEmpty(LocalizerName))
            {
                //add using name spece
                //using Microsoft.Extensions.Localization;
                await _RoslynUtilCS.CheckForUsingNamespace("Microsoft.Extensions.Localization", RoslynDoc, RoslynEditor);
                

                //get table name from controller class name
                var tableName = ClassName.Split('.').Last();

                //add filed  
                // private readonly IStringLocalizer<SaleInvoice> _localizer;
                FieldDeclarationSyntax field = _RoslynUtilCS.LocalizerVariable(tableName).NormalizeWhitespace("    ", "\r\n")
                    .WithTriviaFrom(ControllerClass.Members.First()).WithTrailingTrivia(_RoslynUtilCS.LineFeedSyntax(), _RoslynUtilCS.LineFeedSyntax());
                // ControllerClass comes from the original tree, which is what DocumentEditor
                // expects. Members.First() needs the class to have at least one member.
                RoslynEditor.InsertBefore(ControllerClass.Members.First(), field);
                // The returned name is fixed here, so the field built by LocalizerVariable and the
                // assignments below all rely on the name _localizer.
                LocalizerName = "_localizer";

                //add Controller construct if not Exist
                ConstructorDeclarationSyntax controllerConstructor = ControllerClass.DescendantNodes().OfType<ConstructorDeclarationSyntax>().FirstOrDefault();
                // With no constructor, a helper-built constructor is inserted before the first
                // member, next to the new field.
                if (controllerConstructor == null)
                {
                    // public SaleInvoicesController(MultiLangDemo.Models.MultiLangDemoContext context, IStringLocalizer<SaleInvoice> localizer)
                    controllerConstructor = _RoslynUtilCS.ControllerConstructor(tableName).WithAdditionalAnnotations(Formatter.Annotation)
                        .WithTrailingTrivia(_RoslynUtilCS.LineFeedSyntax(), _RoslynUtilCS.LineFeedSyntax());
                    RoslynEditor.InsertBefore(ControllerClass.Members.First(), controllerConstructor);
                }
                else
                {
                    // Holds the name of an existing IStringLocalizer parameter. The loop does not
                    // break, so the last match wins.
                    string lcoalizerParameterName = null;
                    //find parameter if exist
                    foreach (ParameterSyntax par in controllerConstructor.ParameterList.Parameters)
                    {

                        // Only a parameter type written as a plain generic name matches. A
                        // qualified form such as
                        // Microsoft.Extensions.Localization.IStringLocalizer<T> is a
                        // QualifiedNameSyntax and is not found here.
                        if (par.Type is GenericNameSyntax genPar)
                        {
                            if (genPar.Identifier.ToString() == "IStringLocalizer")
                            {
                                lcoalizerParameterName = par.Identifier.ToString();
                            }
                        }
                    }

                    // No localizer parameter: one is added, then the field is assigned from it at
                    // the top of the constructor.
                    if (string.IsNullOrEmpty(lcoalizerParameterName))
                    {
                        //add  localizerParameter to constructor if not exist
                        // IStringLocalizer < SaleInvoice > localizer
                        ParameterSyntax locPar = _RoslynUtilCS.LocalizerParameter(tableName);
                        // add paramter to controller constructor
                        // (MultiLangDemo.Models.MultiLangDemoContext context, IStringLocalizer<SaleInvoice> localizer)
                        RoslynEditor.AddParameter(controllerConstructor, locPar);

                        // add statement _localizer = localizer
                        // _localizer = localizer
                        var assign = _RoslynUtilCS.LocalizerAsignment().WithAdditionalAnnotations(Formatter.Annotation);
                        //expression-bodied constructor: turn it into a block
                        if (controllerConstructor.Body == null)
                        {
                            // The lambda form of ReplaceNode receives the node with earlier queued
                            // edits applied, so the parameter added above is kept. The expression
                            // body becomes an expression statement after the assignment, and the
                            // semicolon token is cleared because a block body takes none.
                            RoslynEditor.ReplaceNode(controllerConstructor, (node, gen) => ((ConstructorDeclarationSyntax)node)
                                .WithBody(SyntaxFactory.Block(assign, SyntaxFactory.ExpressionStatement(((ConstructorDeclarationSyntax)node).ExpressionBody.Expression)))
                                .WithExpressionBody(null).WithSemicolonToken(default(SyntaxToken)).WithAdditionalAnnotations(Formatter.Annotation));
                        }
                        //check if there are any statement inside the body block
                        else if (controllerConstructor.Body.Statements.Count == 0)
                        {
                            //create new body if not exist
                            // {
                            //     _localizer = localizer;
                            // }

                            var block = _RoslynUtilCS.PutItInABlock(assign).WithAdditionalAnnotations(Formatter.Annotation);
                            // An empty body is replaced wholesale by a block holding only the
                            // assignment.
                            RoslynEditor.ReplaceNode(controllerConstructor.Body, block);
                        }
                        else
                        {
                            //insert before
                            RoslynEditor.InsertBefore(controllerConstructor.Body.Statements.First(), assign);
                        }
                    }
                    else
                    {
                        //check for the assignment in body
                        int numberOfLocalizerAssignInBlock = controllerConstructor.DescendantNodes().OfType<AssignmentExpressionSyntax>()
                            .Where(node => node.Kind() == SyntaxKind.SimpleAssignmentExpression)
                            .Where(node => (node.Left).ToString() == "_localizer")
                            .Where(node => (node.Right).ToString() == lcoalizerParameterName)
                            .Count();

                        //if does not exist
                        if (numberOfLocalizerAssignInBlock == 0)
                        {
                            // add statement _localizer = <found parameter name>
                            var assign = _RoslynUtilCS.SimpleAsignment("_localizer", lcoalizerParameterName).WithAdditionalAnnotations(Formatter.Annotation);
                            //expression-bodied constructor: turn it into a block
                            if (controllerConstructor.Body == null)
                            {
                                // Same conversion of an expression-bodied constructor as above,
                                // now assigning from the existing parameter.
                                RoslynEditor.ReplaceNode(controllerConstructor, (node, gen) => ((ConstructorDeclarationSyntax)node)
                                    .WithBody(SyntaxFactory.Block(assign, SyntaxFactory.ExpressionStatement(((ConstructorDeclarationSyntax)node).ExpressionBody.Expression)))
                                    .WithExpressionBody(null).WithSemicolonToken(default(SyntaxToken)).WithAdditionalAnnotations(Formatter.Annotation));
                            }
                            //check if there are any statement inside the body block
                            else if (controllerConstructor.Body.Statements.Count == 0)
                            {
                                //create new body if not exist
                                // {
                                //     _localizer = localizer;
                                // }
                                var block = _RoslynUtilCS.PutItInABlock(assign).WithAdditionalAnnotations(Formatter.Annotation);
                                // An empty body becomes a block holding only the assignment.
                                RoslynEditor.ReplaceNode(controllerConstructor.Body, block);
                            }
                            else
                            {
                                //insert before first statement
                                RoslynEditor.InsertBefore(controllerConstructor.Body.Statements.First(), assign);
                            }
                        }
                    }


                }

            }
            // Returns either the existing field's name or _localizer when the field was added by
            // this call.
            return LocalizerName;

        }


    }
}
