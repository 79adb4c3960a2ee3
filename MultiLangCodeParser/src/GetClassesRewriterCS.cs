/*
 * Collects every C# class declaration in a syntax tree as a FoundClassItem, holding the node, its
 * tree, and its full and short names. The rewriter changes nothing. Callers set Tree, which also
 * builds a semantic model, and then visit that tree's root. Classes keeps growing across trees
 * until it is replaced.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using System.Collections.Generic;

namespace MultiLangCodeParser
{
    public class FoundClassItem
    {
        public SyntaxNode ClassNode { get; set; }
        public SyntaxTree ClassTree { get; set; }
        public string FullName { get; set; }
        public string ShortName { get; set; }
    }
    
    internal class GetClassesRewriterCS : CSharpSyntaxRewriter
    {
        private SyntaxTree _tree;
        private SemanticModel _model;
        private Compilation _compilation;
        public List<FoundClassItem> Classes { get; set; }
        public SyntaxTree Tree
        {
            get
            {
                return _tree;
            }
            set
            {
                _tree = value;
                // The semantic model is rebuilt on each assignment, so Tree must be set before
                // visiting. The tree must belong to the compilation given to the constructor. The
                // true argument asks for a model that ignores accessibility.
                _model = _compilation.GetSemanticModel(_tree, true);
            }
        }

        public GetClassesRewriterCS(Compilation compilation) : base(false)
        {
            _compilation = compilation;
            Classes = new List<FoundClassItem>();
        }

        public override SyntaxNode VisitClassDeclaration(ClassDeclarationSyntax node)
        {
            // Children are visited first, so a nested class is added before the class that
            // contains it. Since nothing below is rewritten, the returned node is still the one in
            // _tree, which GetDeclaredSymbol needs.
            node = base.VisitClassDeclaration(node) as ClassDeclarationSyntax;
            string fullname = _model.GetDeclaredSymbol(node).ToString();
            Classes.Add(new FoundClassItem()
            {
                ClassNode = node,
                ClassTree = _tree,
                FullName = fullname,
                ShortName = node.Identifier.ValueText
            });
            return node;
        }
    }
}
