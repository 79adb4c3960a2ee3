/*
 * Removes from a C# tree every single-line comment that ContainsNoCase finds MLHIDEFILE in.
 * Whitespace directly before such a comment goes with it. When the comment stood alone on its
 * line, that line's break is removed as well. It works on whole trivia lists so neighbouring items
 * can be removed together.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Text;
using MultiLangBase;
using System;
using System.Collections.Generic;

namespace MultiLangCodeParser
{
    internal class MLUnHideFileRewriterCS : CSharpSyntaxRewriter
    {
        private SyntaxTree _tree;

        public MLUnHideFileRewriterCS(SyntaxTree Tree) : base(false)
        {
            _tree = Tree;
        }

        public override SyntaxTriviaList VisitList(SyntaxTriviaList list)
        {
            List<int> Indexes = new List<int>();
            for (int i = 0; i < list.Count; i++)
            {
                SyntaxTrivia trivia = list[i];
                if (trivia.IsKind(SyntaxKind.SingleLineCommentTrivia) && trivia.ToString().ContainsNoCase("MLHIDEFILE"))
                {
                    Indexes.Add(i);
                    if (i > 0 && list[i - 1].IsKind(SyntaxKind.WhitespaceTrivia))
                    {
                        // With the whitespace taken, its start rather than the comment's decides
                        // whether the comment began the line.
                        trivia = list[i - 1];
                        Indexes.Add(i - 1);
                    }
                    FileLinePositionSpan FileLinePosSpan = _tree.GetLineSpan(trivia.Span);
                    LinePosition LinePos = FileLinePosSpan.StartLinePosition;
                    // Column 0 means only indentation and the comment were on the line. The
                    // following break is then removed too, so an indented comment line vanishes
                    // completely.
                    if (LinePos.Character == 0 && i + 1 < list.Count && list[i + 1].IsKind(SyntaxKind.EndOfLineTrivia))
                    {
                        Indexes.Add(i + 1);
                    }
                }
            }

            if (Indexes.Count == 0)
                return list;

            // Sort the indexes in reverse order 
            Indexes.Sort((int a, int b) => b - a);

            // Remove the nodes from the collection
            foreach (int index in Indexes)
                list = list.RemoveAt(index);

            return list;
        }
    }
}
