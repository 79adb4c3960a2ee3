/*
 * Two rewriters that add or remove MLHIDE marker comments at the end of C# lines. MLHideRewriterCS
 * works on a list of zero-based line numbers. When hiding, it puts a marker before the line break
 * of each listed line that lacks one. When unhiding, it removes every single-line comment
 * containing MLHIDE. MLHideRewriterCS2 targets one end-of-line trivia with a caller-given comment
 * text. Hiding replaces that trivia with padding, the comment and a new line. Unhiding removes the
 * matching comment and the whitespace before it on that line.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Text;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.AccessControl;

namespace MultiLangCodeParser
{
    internal class MLHideRewriterCS : CSharpSyntaxRewriter
    {
        private SyntaxTree _tree;
        private bool _hide;
        private List<int> _lineNumbers;
        /// <summary>
        /// Lines where an MLHIDE comment was already seen during this visit. A comment precedes its
        /// line's end-of-line trivia, so the line is recorded before its break is reached and no
        /// second marker is added.
        /// </summary>
        List<int> _mlhideDetected;

        public MLHideRewriterCS(SyntaxTree Tree, bool Hide, List<int> LineNumbers) : base(false)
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
                // For an end-of-line trivia the start line is the line it ends, which is the line
                // the marker belongs to.
                FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                if (_lineNumbers.Contains(LinePos.Line) && !_mlhideDetected.Contains(LinePos.Line))
                    return SyntaxFactory.EndOfLine("    //MLHIDE" + trivia.ToString());
            }

            // If we want to unhide something or if we want to hide something and there is no MLHide already in that line
            if (trivia.IsKind(SyntaxKind.SingleLineCommentTrivia) && trivia.ToString().Contains("MLHIDE"))
            {
                FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                // Match is case-sensitive on the text MLHIDE. When unhiding only the comment goes;
                // the whitespace before it stays in place.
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

    public class MLHideRewriterCS2 : CSharpSyntaxRewriter
    {
        private SyntaxTree _tree;
        private bool _hide;
        /// <summary>
        /// The exact trivia to replace. It is matched by equality, so it must come from _tree.
        /// </summary>
        private SyntaxTrivia _EolTriviaToReplace;
        private int _line;
        private string _MlHideCommentString;

        public MLHideRewriterCS2(SyntaxTree Tree, string MlHideCommentString, bool Hide, SyntaxTrivia EolTriviaToReplace) : base(false)
        {
            _tree = Tree;
            _hide = Hide;
            _EolTriviaToReplace = EolTriviaToReplace;
            _MlHideCommentString = MlHideCommentString;

            FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(EolTriviaToReplace.Span);
            LinePosition LinePos = FileLinePosSpan.StartLinePosition;
            // Zero-based line of the target trivia. When unhiding, removal is limited to this
            // line.
            _line = LinePos.Line;

        }

        public override SyntaxTrivia VisitTrivia(SyntaxTrivia trivia)
        {
            // if we want to hide the eligible trivia
            if (_hide)
            {
                if (trivia == _EolTriviaToReplace)
                {
                    FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                    LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                    // Pads so the comment starts near column 70, with at least two spaces. A line
                    // ending at column 30 gets 40 spaces; one ending at column 75 gets 2.
                    int spacesNumber = 70 - LinePos.Character;
                    if (spacesNumber < 2)
                        spacesNumber = 2;
                    // The original break is replaced by Environment.NewLine, so the file's own
                    // line ending is not kept on this line.
                    return SyntaxFactory.EndOfLine(new string(' ', spacesNumber) + "//" + _MlHideCommentString + Environment.NewLine);
                }
            }
            else
            {
                FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                if (LinePos.Line == _line)
                {
                    // If we want to unhide an existing SingleLineComment
                    if (trivia.IsKind(SyntaxKind.SingleLineCommentTrivia))
                    {
                        // Any comment on the line that contains the given text is dropped, not
                        // only an exact copy of it.
                        if (trivia.ToString().Contains(_MlHideCommentString))
                            return new SyntaxTrivia();
                    }
                    else
                    // If we want to remove the whitespace in front of an existing comment
                    if (trivia.IsKind(SyntaxKind.WhitespaceTrivia))
                    {
                        // Whitespace goes only if it is the first trivia after its token and that
                        // token's trailing trivia holds the marker. That is the gap between the
                        // code and the comment.
                        if (trivia.Token.TrailingTrivia.ToString().Contains(_MlHideCommentString))
                            if (trivia.Token.TrailingTrivia.First() == trivia)
                                return new SyntaxTrivia();
                    }
                }
            }
            return base.VisitTrivia(trivia);
        }

    }
}
