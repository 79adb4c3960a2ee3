' Offers one helper that returns a new syntax tree root with one node replaced.
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Host
Imports Microsoft.CodeAnalysis.Host.Mef
Imports Microsoft.CodeAnalysis.VisualBasic.Syntax
Imports Microsoft.VisualStudio.ComponentModelHost


Module modRoslyn
    ''' <summary>
    ''' Roslyn syntax trees are immutable, so Root itself stays unchanged; OldNode must lie within
    ''' Root's tree.
    ''' </summary>
    Friend Function ReplaceNode(Root As SyntaxNode, OldNode As SyntaxNode, NewNode As SyntaxNode) As SyntaxNode
        Return Root.ReplaceNode(OldNode, NewNode)
    End Function

End Module
