/*
 * Visual Basic version of the class scan. It builds a ClassInfo for each Class block in one
 * document and appends it to the caller's list. The UI kind comes from the base type chain, and
 * Winforms forms and controls stay so only when the block itself declares InitializeComponent.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using MultiLangCommon;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;


namespace MultiLangCodeParser
{
    public class FormsAndControlsVB
    {
        public async Task GetClassesAsync(Document RoslynDoc, SyntaxTree Tree, SyntaxNode Root, SemanticModel Model, List<ClassInfo> Infos)
        {
            await Task.FromResult(true);

            foreach (var node in Root.DescendantNodes().OfType<ClassBlockSyntax>())
            {
                // Descendants come in document order, so the first Class statement is the one
                // heading this block, not that of a nested class.
                var classSyntax = node.DescendantNodes().OfType<ClassStatementSyntax>().First();
                var Symbol = Model.GetDeclaredSymbol(classSyntax as TypeStatementSyntax);

                ClassInfo NewInfo = new ClassInfo();

                NewInfo.FullName = Symbol.ToString();
                NewInfo.ShortName = Symbol.Name;
                NewInfo.BaseClassFullName = Symbol.BaseType?.ToString();
                NewInfo.FileFullPath = RoslynDoc.FilePath;
                // In Visual Basic only one part of a partial class needs the Partial keyword, so a
                // part written without it reports false here.
                NewInfo.IsPartial = classSyntax.Modifiers.Any(SyntaxKind.PartialKeyword);
                NewInfo.focType = FormsAndControls.GetFocType(Symbol);
                if (NewInfo.focType == enumFormOrControl.Form || NewInfo.focType == enumFormOrControl.Control)
                {
                    // We have a Winforms form or control but we need to check if it has an InitializeComponent method
                    if (!node.DescendantNodes().OfType<MethodStatementSyntax>().Any(x => x.Identifier.ToString() == "InitializeComponent"))
                        NewInfo.focType = enumFormOrControl.NoneOfThem;
                }
                Infos.Add(NewInfo);
            }
        }
    }
}
