/*
 * Builds a ClassInfo for each C# class declaration in one document and appends it to the list the
 * caller passes in. The UI kind comes from walking the base type chain with
 * FormsAndControls.GetFocType. A Winforms form or control keeps that kind only when its own
 * declaration contains an InitializeComponent method.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using MultiLangCommon;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;



namespace MultiLangCodeParser
{
    public class FormsAndControlsCS
    {
        public async Task GetClassesAsync(Document RoslynDoc, SyntaxTree Tree, SyntaxNode Root, SemanticModel Model, List<ClassInfo> Infos)
        {
            // The method awaits nothing else, so this already-completed await only lets it keep
            // its async signature.
            await Task.FromResult(true);

            // Nested classes are descendants too, so each gets its own entry. A partial class with
            // several declarations in this file gets one entry per declaration.
            foreach (var node in Root.DescendantNodes().OfType<ClassDeclarationSyntax>())
            {
                var Symbol = Model.GetDeclaredSymbol(node);

                ClassInfo NewInfo = new ClassInfo();

                NewInfo.FullName = Symbol.ToString();
                NewInfo.ShortName = Symbol.Name;
                NewInfo.BaseClassFullName = Symbol.BaseType?.ToString();
                NewInfo.FileFullPath = RoslynDoc.FilePath;
                NewInfo.IsPartial = node.Modifiers.Any(SyntaxKind.PartialKeyword);
                NewInfo.focType = FormsAndControls.GetFocType(Symbol);
                // The InitializeComponent search only looks inside this declaration. Take a
                // partial form whose designer part is in another file: this part becomes
                // NoneOfThem, while the designer part keeps Form.
                if (NewInfo.focType == enumFormOrControl.Form || NewInfo.focType == enumFormOrControl.Control)
                {
                    // A Winforms form or control without an InitializeComponent method is not treated as a designer class
                    if (!node.DescendantNodes().OfType<MethodDeclarationSyntax>().Any(x => x.Identifier.ToString() == "InitializeComponent"))
                        NewInfo.focType = enumFormOrControl.NoneOfThem;
                }

                Infos.Add(NewInfo);
            }
        }
    }
}
