using System;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using Microsoft.CodeAnalysis.Formatting;

namespace MultiLangCodeAnalyzer
{
    public class GetIndentTriviaRewriterVB : VisualBasicSyntaxRewriter
    {
        private SyntaxTree _tree;
        private int _lineNumber;
        private bool _eolDetected;
        private bool _done;
        public SyntaxTrivia IndentTrivia { get; private set; }

        /// <summary>
        /// Passing false to the base means trivia inside structured trivia is not visited;
        /// LineNumber is the zero-based Roslyn line index.
        /// </summary>
        public GetIndentTriviaRewriterVB(SyntaxTree Tree,  int LineNumber) : base(false)
        {
            _tree = Tree;
            _lineNumber = LineNumber;

        }
        public override SyntaxTrivia VisitTrivia(SyntaxTrivia trivia)
        {
            
            if (!_done)
            {
                if (trivia.Kind() == SyntaxKind.EndOfLineTrivia)
                {
                    _eolDetected = true;
                }
                else if (_eolDetected && trivia.Kind() == SyntaxKind.WhitespaceTrivia)
                {
                    _eolDetected = false;
                    var span = _tree.GetLineSpan(trivia.Span);
                    if (span.StartLinePosition.Line == _lineNumber && span.StartLinePosition.Character == 0)
                    {
                        IndentTrivia = trivia;
                        _done = true;
                    }

                }
            }

            return base.VisitTrivia(trivia);
        }
    }
}
