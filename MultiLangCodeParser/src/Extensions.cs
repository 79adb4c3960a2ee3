/*
 * Small helpers for the parser. There is a test for whether a line falls in any closed interval, a
 * case-insensitive lookup in a list of names, and a node replacement for a DocumentEditor. That
 * replacement refuses to swap nodes of different syntax kinds: it logs the mismatch and throws.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.CodeAnalysis.Text;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using Microsoft.VisualStudio.LanguageServices;
using MultiLangCommon;
using MultiLangServices;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MultiLangCodeParser
{
    public static class Extensions
    {
        /// <summary>
        /// Both ends of each interval count, so (3,5) contains 3, 4 and 5. An empty list always
        /// gives false.
        /// </summary>
        internal static bool ContainsLine(this List<Tuple<int,int>> ClosedIntervals, int lineNumber)
        {
            return ClosedIntervals.Any(x => lineNumber >= x.Item1 && lineNumber <= x.Item2);
        }
        internal static bool ContainsCaseInsensitive(this List<string> NameList, string Name)
        {
            return NameList.Any(x => x.Equals(Name, StringComparison.InvariantCultureIgnoreCase));
        }

        public static void ReplaceNodeWithCheck(this DocumentEditor DocEditor, SyntaxNode node, SyntaxNode newNode)
        {
            // RawKind is the exact syntax kind, so a node can only be replaced by one of the same
            // kind. On a mismatch the message is logged before the exception is thrown, so it is
            // recorded even if the caller swallows the exception.
            if (node.RawKind == newNode.RawKind)
            {
                DocEditor.ReplaceNode(node, newNode);
            }
            else
            {
                LoggingService log = LoggingService.InitService();
                string msg = $"ReplaceNodeWithCheck caled with node type {node.GetType().Name} (RawKind={node.RawKind}) and newNode type {newNode.GetType().Name} (RawKind={newNode.RawKind})";
                log.Log(msg);
                throw new Exception(msg);
            }
        }
    }
}
