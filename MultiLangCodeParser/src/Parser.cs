/*
 * Scans one document for strings. ParseAsync picks the C# or Visual Basic parser from the language
 * name, and that parser fills StringInfos and LocalizerMap. It then records, for each found string
 * that has a syntax node, a path to the node and the node's text. Both collections are replaced on
 * every call, so results from an earlier document are kept only if the caller copied them first.
 */
using Microsoft.CodeAnalysis;
using Microsoft.VisualStudio.LanguageServices;
using MultiLangBase;
using MultiLangCommon;
using MultiLangServices;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{
    public class Parser
    {
        private VisualStudioWorkspace wsp;
        public List<SourceStringInfo> StringInfos { get; private set; }
        public Dictionary<string, string> LocalizerMap { get; private set; }
        public void SetVisualStudioWorkspace(VisualStudioWorkspace VSWorkspace)
        {
            wsp = VSWorkspace;
        }

        public async Task ParseAsync(Document RoslynDoc, string CodeLanguage, 
            Dictionary<string, Dictionary<string, ResourceString>> NamespaceResourceMap, 
            string NamespaceForNamedResources, string MLHideString, List<string> BlockedFunctions)
        {
            // New collections are created each call, and callers read the results through these
            // properties after the await.
            StringInfos = new List<SourceStringInfo>();
            LocalizerMap = new Dictionary<string, string>();
            // Any other language name leaves both collections empty, and the loop below does
            // nothing.
            if (CodeLanguage == "C#")
            {
                ParserCS aux = new ParserCS();
                await aux.ParseAsync(RoslynDoc, NamespaceResourceMap, StringInfos, 
                    NamespaceForNamedResources, MLHideString, LocalizerMap, BlockedFunctions);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                ParserVB aux = new ParserVB();
                await aux.ParseAsync(RoslynDoc, NamespaceResourceMap, StringInfos, 
                    NamespaceForNamedResources, MLHideString, LocalizerMap, BlockedFunctions);
            }

            foreach (var strInfo in StringInfos)
            {
                SyntaxNode node = strInfo.RoslynSyntaxNode;
                // Entries without a syntax node keep whatever path and text the language parser
                // gave them.
                if (node != null)
                {
                    // Path and text are taken here, after parsing, in the same way for both
                    // languages.
                    strInfo.RoslynNodePath = RoslynPath.PathFromNode(node);
                    strInfo.RoslynNodeText = node.ToString();
                }
            }
        }
    }
}
