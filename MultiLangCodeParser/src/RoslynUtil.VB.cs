using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;

using MultiLangCommon;

namespace MultiLangCodeParser
{
    public partial class RoslynUtilVB
    {
    }
}
