using Microsoft.CodeAnalysis;
using Microsoft.VisualStudio.LanguageServices;
using MultiLangCommon;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{
    public class Parser
    {
        VisualStudioWorkspace wsp;

        public List<SourceStringInfo> StringInfos { get; private set; }

        public Dictionary<string, string> LocalizerMap { get; private set; }

        public void SetVisualStudioWorkspace(VisualStudioWorkspace VSWorkspace)
        {
            wsp = VSWorkspace;
        }

        public async Task Parse(Document RoslynDoc, string CodeLanguage, Dictionary<string, Dictionary<string, ResourceString>> NamespaceResourceMap, string NamespaceForNamedResources, string MLHideString, List<string> BlockedFunctions)
        {
            // Each call replaces the earlier results, so read StringInfos and LocalizerMap before
            // parsing the next document.
            StringInfos = new List<SourceStringInfo>();
            LocalizerMap = new Dictionary<string, string>();
            // The language name must match exactly and case-sensitively; any other value returns
            // with both collections empty.
            if (CodeLanguage == "C#")
            {
                // The language parser fills the collections passed in rather than returning its
                // own.
                ParserCS parser = new ParserCS();
                await parser.Parse(RoslynDoc, NamespaceResourceMap, StringInfos, NamespaceForNamedResources, MLHideString, LocalizerMap, BlockedFunctions);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                ParserVB parser = new ParserVB();
                await parser.Parse(RoslynDoc, NamespaceResourceMap, StringInfos, NamespaceForNamedResources, MLHideString, LocalizerMap, BlockedFunctions);
            }
        }
    }
}
