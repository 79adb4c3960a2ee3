/*
 * Visual Basic version of the line-list MLHIDE rewriter. With Hide set, it appends an 'MLHIDE
 * comment before the line break of each listed zero-based line that has none yet. Without it, it
 * removes every comment containing MLHIDE.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Text;
using Microsoft.CodeAnalysis.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MultiLangCodeParser
{
    internal class MLHideRewriterVB : VisualBasicSyntaxRewriter
    {
        private SyntaxTree _tree;
        private bool _hide;
        private List<int> _lineNumbers;

        /// <summary>
        /// Lines already carrying an MLHIDE comment. It is filled as comments are visited, before
        /// the same line's end-of-line trivia.
        /// </summary>
        List<int> _mlhideDetected;

        public MLHideRewriterVB(SyntaxTree Tree, bool Hide, List<int> LineNumbers) : base(false)
        {
            _tree = Tree;
            _hide = Hide;
            _lineNumbers = LineNumbers;

            _mlhideDetected = new List<int>();
        }

        public override SyntaxTrivia VisitTrivia(SyntaxTrivia trivia)
        {
            // If we need to hide something
            if (_hide && trivia.IsKind(SyntaxKind.EndOfLineTrivia))
            {
                FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                if (_lineNumbers.Contains(LinePos.Line) && !_mlhideDetected.Contains(LinePos.Line))
                    return SyntaxFactory.EndOfLine("    'MLHIDE" + trivia.ToString());
            }

            // If we want to unhide something or if we want to hide something and there is no MLHide already in that line
            if (trivia.IsKind(SyntaxKind.CommentTrivia) && trivia.ToString().Contains("MLHIDE"))
            {
                FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                if (_hide)
                    _mlhideDetected.Add(LinePos.Line);
                else
                {
                    // if we want to remove the trivia
                    return new SyntaxTrivia();
                }
            }
            return base.VisitTrivia(trivia);
        }
    }
}
