using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;

using MultiLangCommon;

namespace MultiLangCodeParser
{
    public partial class RoslynUtilCS
    {
    }
}
