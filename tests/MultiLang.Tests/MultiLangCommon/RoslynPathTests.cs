using System.Linq;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using MultiLangCommon;
using Xunit;

namespace MultiLang.Tests.MultiLangCommon
{
    public class RoslynPathTests
    {
        private const string Code = "class A { void M() { var a = \"one\"; F(\"two\", 3); } int P => 4; }";

        private static SyntaxTree Parse(string code) => CSharpSyntaxTree.ParseText(code);

        private static T Find<T>(SyntaxTree tree, string text) where T : SyntaxNode
            => tree.GetRoot().DescendantNodes().OfType<T>().First(n => n.ToString() == text);

        [Fact]
        public void PathFindsTheSameNodeInAReparsedTree()
        {
            var path = RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(Parse(Code), "\"two\""));

            var again = path.NodeFromPath(Parse(Code));

            Assert.Equal("\"two\"", again.ToString());
            Assert.Equal(SyntaxKind.StringLiteralExpression, again.Kind());
            Assert.Equal(SyntaxKind.CompilationUnit, RoslynPath.PathFromNode(Parse(Code).GetRoot()).NodeFromPath(Parse(Code)).Kind());
        }

        [Fact]
        public void PathGivesNullWhenTheNodeThereIsOfAnotherKindOrMissing()
        {
            var path = RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(Parse(Code), "\"two\""));

            Assert.Null(path.NodeFromPath(Parse(Code.Replace("\"two\"", "x"))));
            Assert.Null(path.NodeFromPath(Parse("class A { }")));
        }

        [Fact]
        public void AppendedSubtreePathLeadsToTheLeaf()
        {
            var tree = Parse(Code);
            var method = Find<MethodDeclarationSyntax>(tree, "void M() { var a = \"one\"; F(\"two\", 3); }");
            var path = RoslynPath.PathFromNode(method);

            path.AppendPathInSubtree(method, Find<LiteralExpressionSyntax>(tree, "3"));

            Assert.Equal("3", path.NodeFromPath(Parse(Code)).ToString());
        }

        [Fact]
        public void PathsCompareByTheirSteps()
        {
            var tree = Parse(Code);
            var method = RoslynPath.PathFromNode(Find<MethodDeclarationSyntax>(tree, "void M() { var a = \"one\"; F(\"two\", 3); }"));
            var one = RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(tree, "\"one\""));
            var two = RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(tree, "\"two\""));
            var four = RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(tree, "4"));

            Assert.True(one.StartsWith(method));
            Assert.False(method.StartsWith(one));
            Assert.False(four.StartsWith(method));
            Assert.False(one.IsSameAs(two));
            Assert.True(two.IsSameAs(RoslynPath.PathFromNode(Find<LiteralExpressionSyntax>(Parse(Code), "\"two\""))));
        }

        [Fact]
        public void LeavesAreRemovedAndAddedWithTheirKind()
        {
            var tree = Parse(Code);
            var two = Find<LiteralExpressionSyntax>(tree, "\"two\"");
            var path = RoslynPath.PathFromNode(two);

            path.RemoveLeaf(2, (int)SyntaxKind.ArgumentList);
            Assert.Equal("(\"two\", 3)", path.NodeFromPath(tree).ToString());

            path.AddLeafWithIndex(1, (int)SyntaxKind.Argument);
            Assert.Equal("3", path.NodeFromPath(tree).ToString());
            path.AddLeafWithIndex(0, (int)SyntaxKind.StringLiteralExpression);
            Assert.Null(path.NodeFromPath(tree));
        }
    }
}
