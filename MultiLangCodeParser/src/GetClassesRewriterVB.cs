/*
 * Visual Basic version of the class collector. ClassNode holds the Class statement, not the whole
 * block. Tree must be set before visiting so that a semantic model exists for symbol lookup.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using System.Collections.Generic;

namespace MultiLangCodeParser
{
    internal class GetClassesRewriterVB : VisualBasicSyntaxRewriter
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
                _model = _compilation.GetSemanticModel(_tree, true);
            }
        }

        public GetClassesRewriterVB(Compilation compilation) : base(false)
        {
            _compilation = compilation;
            Classes = new List<FoundClassItem>();
        }

        public override SyntaxNode VisitClassStatement(ClassStatementSyntax node)
        {
            // The block visits its Class statement before its members, so an outer class is added
            // before any class nested inside it. Without changes, the node stays part of _tree.
            node = base.VisitClassStatement(node) as ClassStatementSyntax;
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
