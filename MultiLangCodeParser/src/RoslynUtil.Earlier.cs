/*
 * Hides whether code is C# or Visual Basic by sending each syntax-building, querying or editing
 * request to a C# helper or a VB helper. The helper is chosen by an exact, case-sensitive match of
 * the CodeLanguage string against "C#" or "Visual Basic". Any other value gives null, false or no
 * action. Both helpers are created once per instance and shared by every call. Beyond dispatch,
 * the class rewrites interpolated-string text into String.Format call text by numbering the
 * embedded expressions with a regex. It also maps a node from one syntax tree to the node in the
 * same position in another tree by walking child indices.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.Simplification;
using Microsoft.CodeAnalysis.Text;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.Immutable;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{
    /// <summary>
    /// RoslynUtil
    /// Utility class that hides if code is CS or VB, making it easier to write syntax analysis code. 
    /// </summary>
    public class RoslynUtil
    {
        ///////////////////////////////////////////////////////////////// Declarations

        RoslynUtilCS _RoslynUtilCS = new RoslynUtilCS();
        /// <summary>
        /// The VB helper. Like the C# one, it is created once and used by every Visual Basic
        /// branch.
        /// </summary>
        RoslynUtilVB _RoslynUtilVB = new RoslynUtilVB();

        /////////////////////////////////////////////////////////////////// LiteralStringNode

        public SyntaxNode LiteralStringNode(string CodeLanguage, string Text, bool IsVerbatim)
        {
            SyntaxNode node = null;

            // IsVerbatim reaches only the C# helper; the VB helper gets just the text. A language
            // other than the two names leaves node null, so callers must handle a null result.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.LiteralStringNode(Text, IsVerbatim);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.LiteralStringNode(Text);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// DottedExpression

        public SyntaxNode DottedExpression(string CodeLanguage, string Expresion)
        {
            SyntaxNode node = null;

            // The expression text goes to the chosen helper unchanged; nothing is parsed or
            // checked here.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.DottedExpression(Expresion);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.DottedExpression(Expresion);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// WinStoreResourceExpression

        public SyntaxNode WinStoreResourceExpression(string CodeLanguage, string Expresion)
        {
            SyntaxNode node = null;

            // Same dispatch pattern: the helper for the language builds the node, and an unknown
            // language returns null.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.WinStoreResourceExpression(Expresion);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.WinStoreResourceExpression(Expresion);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// MlStringExpression

        public SyntaxNode MlStringExpression(string CodeLanguage, int StringID, string Text, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // NewMLNode is passed by reference to the helper, which may set it. This wrapper
            // neither reads it nor changes it, so for an unknown language the caller's value stays
            // as it was. The VB call gets no IsVerbatim.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.MlStringNode(StringID, Text, IsVerbatim, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.MlStringNode(StringID, Text, ref NewMLNode);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// LocalizerExpression

        public SyntaxNode LocalizerExpression(string CodeLanguage, string LocalizerVariableName, string Text)
        {
            SyntaxNode node = null;

            // Both languages get the variable name and the text. The result is whatever node the
            // helper builds, or null for an unknown language.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.LocalizerExpression(LocalizerVariableName, Text);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.LocalizerExpression(LocalizerVariableName, Text);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// UsingStatement

        public SyntaxNode UsingStatement(string CodeLanguage, string namespaceName)
        {
            SyntaxNode node = null;

            // The namespace name goes straight to the helper; no check for an existing import is
            // made here.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.UsingStatement(namespaceName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.UsingStatement(namespaceName);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// LocalizerVariable

        public SyntaxNode LocalizerVariable(string CodeLanguage, string className)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.LocalizerVariable(className);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                // Visual Basic explicitly gets no node here, so callers get null for VB as well as
                // for unknown languages and must test for it.
                node = null;
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ContainingAttributeNode

        public SyntaxNode ContainingAttributeNode(string CodeLanguage, SyntaxNode s)
        {
            SyntaxNode node = null;

            // This wrapper and the two that follow pass s straight to the helper, which looks for
            // the enclosing attribute-related node. Each returns null for an unknown language.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ContainingAttributeNode(s);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ContainingAttributeNode(s);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ContainingAttributeListNode

        public SyntaxNode ContainingAttributeListNode(string CodeLanguage, SyntaxNode s)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ContainingAttributeListNode(s);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ContainingAttributeListNode(s);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ContainingAttributeArgumentListNode

        public SyntaxNode ContainingAttributeArgumentListNode(string CodeLanguage, SyntaxNode s)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ContainingAttributeArgumentListNode(s);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ContainingAttributeArgumentListNode(s);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// DisplayAttributeArgumentList

        public SyntaxNode DisplayAttributeArgumentList(string CodeLanguage, string DisplayName, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // As with the other text-based builders, IsVerbatim is dropped for VB, and NewMLNode
            // is only forwarded by reference.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.DisplayAttributeArgumentList(DisplayName, IsVerbatim, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.DisplayAttributeArgumentList(DisplayName, ref NewMLNode);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// DisplayAttributeArgumentListWithResources

        public SyntaxNode DisplayAttributeArgumentListWithResources(string CodeLanguage, string ResourceName, string NamespaceForNamedResources, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // Takes a resource name and a namespace instead of display text. The result and
            // NewMLNode come entirely from the helper.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.DisplayAttributeArgumentListWithResources(ResourceName, NamespaceForNamedResources, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.DisplayAttributeArgumentListWithResources(ResourceName, NamespaceForNamedResources, ref NewMLNode);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// RemoveLocalizationFromValidationAttributeArgumentList

        public void RemoveLocalizationFromValidationAttributeArgumentList(string CodeLanguage, SyntaxNode ArgumentListNode, DocumentEditor RoslynEditor)
        {
            // Nothing is returned: changes are made through RoslynEditor, so the caller sees them
            // only in the editor's document. An unknown language leaves the document untouched.
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.RemoveLocalizationFromValidationAttributeArgumentList(ArgumentListNode, RoslynEditor);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.RemoveLocalizationFromValidationAttributeArgumentList(ArgumentListNode, RoslynEditor);
            }
        }

        /////////////////////////////////////////////////////////////////// AddLocalizationToValidationAttributeArgumentList

        public void AddLocalizationToValidationAttributeArgumentList(string CodeLanguage, string ResourceName, string NamespaceForNamedResources, SyntaxNode ArgumentListNode, DocumentEditor RoslynEditor)
        {
            // The reverse of the method above. The resource name and namespace are passed along so
            // the helper can add resource-based arguments through the editor.
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.AddLocalizationToValidationAttributeArgumentList(ResourceName, NamespaceForNamedResources, ArgumentListNode, RoslynEditor);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.AddLocalizationToValidationAttributeArgumentList(ResourceName, NamespaceForNamedResources, ArgumentListNode, RoslynEditor);
            }
        }
        
        /////////////////////////////////////////////////////////////////// Original_Attribute_Node
        
        public SyntaxNode Original_Attribute_Node(string CodeLanguage, string AttributeName, string Text, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // Same ref pattern as MlStringExpression. The helper builds the attribute node and may
            // set NewMLNode; VB gets no IsVerbatim.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.Original_Attribute_Node(AttributeName, Text, IsVerbatim, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.Original_Attribute_Node(AttributeName, Text, ref NewMLNode);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ml_Attribute_Node

        public SyntaxNode ml_Attribute_Node(string CodeLanguage, string AttributeName, int StringID, string Text, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // Like Original_Attribute_Node, but it also passes StringID to the helper.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ml_Attribute_Node(AttributeName, StringID, Text, IsVerbatim, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ml_Attribute_Node(AttributeName, StringID, Text, ref NewMLNode);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ma_Attribute_Node

        public SyntaxNode ma_Attribute_Node(string CodeLanguage, string AttributeName, string ResourceName, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

            // Resource-name variant. It has no IsVerbatim, so both languages get the same
            // arguments.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ma_Attribute_Node(AttributeName, ResourceName, ref NewMLNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ma_Attribute_Node(AttributeName, ResourceName, ref NewMLNode);
            }

            return node;
        }
        
        /////////////////////////////////////////////////////////////////// AttributeListWithReplace

        public SyntaxNode AttributeListWithReplace(string CodeLanguage, SyntaxNode AttributeListNode, SyntaxNode OldAttribute, SyntaxNode NewAttribute)
        {
            SyntaxNode node = null;

            // The helper builds a new attribute list in which OldAttribute is swapped for
            // NewAttribute. AttributeListNode itself is not changed by this wrapper.
            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.AttributeListWithReplace(AttributeListNode, OldAttribute, NewAttribute);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.AttributeListWithReplace(AttributeListNode, OldAttribute, NewAttribute);
            }

            return node;
        }

        /////////////////////////////////////////////////////////////////// ConvertInterpolatedString

        public SyntaxNode ConvertInterpolatedString(string CodeLanguage, string InterpolatedString)
        {
            SyntaxNode node = null;
            // The String.Format text is built before the language check, so the rewrite runs for
            // any language, even one that then yields a null node.
            string Formatter = ConvertInterpolatedString(InterpolatedString);

            if (CodeLanguage == "C#")
            {
                // The generated call text is parsed by the parser for the chosen language, so the
                // same text serves both C# and VB.
                node = _RoslynUtilCS.ParseAndGetRoot(Formatter);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ParseAndGetRoot(Formatter);
            }

            return node;
        }

        /// <summary>
        /// ConvertInterpolatedString
        /// Convert interpolated string (one with embedded expressionSyntax  into 
        /// a Format statement that will return the same result.
        ///
        /// String.Format ( "This is {0}.", some_string )
        /// </summary>
        /// <param name="InterpolatedString"></param>
        private string ConvertInterpolatedString(string InterpolatedString)
        {
            // The pattern captures everything after an opening brace up to the first closing
            // brace, comma or colon outside parentheses, so in "{x,5}" or "{d:N2}" only the
            // expression part ("x", "d") is captured and the alignment or format suffix stays in the text.
            Regex UsesFind_Args = new Regex(@"\{(?<param>(?:[^(),:}\n]|\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\))*?)(\}|,|:)");
            StringBuilder sb = new StringBuilder(InterpolatedString);


            // Parentheses are paired with the balancing group d, so commas and colons inside a
            // call stay in the captured expression. For example, in {Max(a, b)} the capture is
            // "Max(a, b)". Outside parentheses, a newline stops a candidate capture.
            MatchCollection mc = UsesFind_Args.Matches(InterpolatedString);

            // Arguments are prepended while walking backwards, so they end up in left-to-right
            // order, each preceded by ", ".
            string get_args = "";

            // Go backwards through the string so we don't mess up the indices.
            for (int i = mc.Count - 1; i >= 0; i--)
            {
                Group group = mc[i].Groups["param"];
                string str = group.Value;
                get_args = ", " + str + get_args;

                // Each captured expression is replaced by its match index. Trace for "Hi {name},
                // age {age,3}": at i=1, "age" becomes "1" and get_args is ", age"; at i=0, "name"
                // becomes "0" and get_args is ", name, age".
                sb.Remove(group.Index, group.Length);
                sb.Insert(group.Index, String.Format("{0}", i));
            }

            string new_format_string = sb.ToString();

            // Continuing the trace, this yields String.Format ( "Hi {0}, age {1,3}", name, age ).
            // The alignment ",3" is kept because the regex stops at the comma.
            return "String.Format ( \"" + new_format_string + "\"" + get_args + " )";
        }

        ///////////////////////////////////////////////////////////////// NewFormatString

        public string NewFormatString(SyntaxNode InterpolationNode)
        {
            // The node's full text is taken and its first two characters and its last character
            // are dropped. For example, $"Hi {x}" becomes Hi {x}. Text shorter than three
            // characters makes Substring throw.
            string String = InterpolationNode.ToString();
            String = String.Substring(2, String.Length - 3);

            // Same pattern as in ConvertInterpolatedString, so both methods number the expressions
            // identically.
            Regex UsesFind_Args = new Regex(@"\{(?<param>(?:[^(),:}\n]|\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\))*?)(\}|,|:)");
            StringBuilder sb = new StringBuilder(String);

            MatchCollection mc = UsesFind_Args.Matches(String);

            // Go backwards through the string so we don't mess up the indices.
            for (int i = mc.Count - 1; i >= 0; i--)
            {
                Group group = mc[i].Groups["param"];
                string str = group.Value;

                // Replacing from the last match backwards keeps the earlier Index values valid. Hi
                // {x} becomes Hi {0}.
                sb.Remove(group.Index, group.Length);
                sb.Insert(group.Index, String.Format("{0}", i));
            }

            // Unlike ConvertInterpolatedString, no argument list is collected here; only the
            // renumbered format text is returned, with no surrounding quotes or call.
            return sb.ToString();
        }

        ///////////////////////////////////////////////////////////////// ConvertInterpolationPartTwo

        public SyntaxNode ConvertInterpolationPartTwo(string CodeLanguage, SyntaxNode InterpolationNode, SyntaxNode NewFormatNode)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                // Both the original interpolation node and a new format node go to the helper,
                // which builds the replacement. An unknown language gives null.
                node = _RoslynUtilCS.ConvertInterpolationPartTwo(InterpolationNode, NewFormatNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ConvertInterpolationPartTwo(InterpolationNode, NewFormatNode);
            }

            return node;
        }
      
        ///////////////////////////////////////////////////////////////// ReplaceNode

        public SyntaxNode ReplaceNode(SyntaxNode Root, SyntaxNode OldNode, SyntaxNode NewNode)
        {
            // Roslyn trees are immutable, so this returns a new root and leaves Root as it was.
            // OldNode must belong to Root's tree for the replacement to take effect.
            return Root.ReplaceNode(OldNode, NewNode);
        }

        ///////////////////////////////////////////////////////////////// IsArgumentSyntax

        public bool IsArgumentSyntax(string CodeLanguage, SyntaxNode node)
        {
            // This predicate and those that follow return false for an unknown language, so such a
            // language looks the same as a node that does not match.
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.IsArgumentSyntax(node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.IsArgumentSyntax(node);
            }
            return false;
        }

        ///////////////////////////////////////////////////////////////// IsLiteralExpressionSyntax

        public bool IsLiteralExpressionSyntax(string CodeLanguage, SyntaxNode node)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.IsLiteralExpressionSyntax(node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.IsLiteralExpressionSyntax(node);
            }
            return false;
        }

        ///////////////////////////////////////////////////////////////// IsStringLiteralSyntax

        public bool IsStringLiteralSyntax(string CodeLanguage, SyntaxNode node)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.IsStringLiteralSyntax(node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.IsStringLiteralSyntax(node);
            }
            return false;
        }


        ///////////////////////////////////////////////////////////////// IsOnWhiteList

        public bool IsOnWhiteList(string CodeLanguage, SyntaxNode node)
        {
            if (CodeLanguage == "C#")
            {
                // The decision about what counts as on the list is made entirely by the language
                // helper.
                return _RoslynUtilCS.IsOnWhiteList(node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.IsOnWhiteList(node);
            }
            return false;
        }

        ///////////////////////////////////////////////////////////////// FindClassInProject

        public async Task<SyntaxNode> FindClassInProject(string CodeLanguage, Project RoslynProject, string ClassName)
        {
            // For an unknown language this returns null at once, without searching the project.
            if (CodeLanguage == "C#")
            {
                return await _RoslynUtilCS.FindClassInProject(RoslynProject, ClassName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return await _RoslynUtilVB.FindClassInProject(RoslynProject, ClassName);
            }
            return null;
        }

        ///////////////////////////////////////////////////////////////// AddAttributeClass_MLString

        public async Task AddAttributeClass_MLString(string CodeLanguage, DocumentEditor RoslyinDocEditor, string NewName, string BaseName)
        {
            if (CodeLanguage == "C#")
            {
                // The class node must be built before it is inserted. Insertion goes through the
                // editor, so the change appears in the editor's document rather than in a returned
                // value.
                SyntaxNode node = await _RoslynUtilCS.Get_AttributeClass_MLString(NewName, BaseName);
                await _RoslynUtilCS.InsertAtEndOfModule(RoslyinDocEditor, node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                SyntaxNode node = await _RoslynUtilVB.Get_AttributeClass_MLString(NewName, BaseName);
                await _RoslynUtilVB.InsertAtEndOfModule(RoslyinDocEditor, node);
            }
        }

        ///////////////////////////////////////////////////////////////// AddAttributeClass_Resource

        public async Task AddAttributeClass_Resource(string CodeLanguage, DocumentEditor RoslyinDocEditor, string NewName, string BaseName, string RootNamespace)
        {
                 if (CodeLanguage == "C#")
                {
                    // Same build-then-insert order as AddAttributeClass_MLString, with
                    // RootNamespace also passed to the builder.
                    SyntaxNode node = await _RoslynUtilCS.Get_AttributeClass_Resource(NewName, BaseName, RootNamespace);
                    await _RoslynUtilCS.InsertAtEndOfModule(RoslyinDocEditor, node);
                }
                else if (CodeLanguage == "Visual Basic")
                {
                    SyntaxNode node = await _RoslynUtilVB.Get_AttributeClass_Resource(NewName, BaseName, RootNamespace);
                    await _RoslynUtilVB.InsertAtEndOfModule(RoslyinDocEditor, node);
                }
        }

        ///////////////////////////////////////////////////////////////// CopyTriviaFrom

        public SyntaxNode CopyTriviaFrom(SyntaxNode NewNode, SyntaxNode OldNode)
        {
            // WithTriviaFrom copies OldNode's leading and trailing trivia, such as whitespace and
            // comments, onto NewNode. A node used to replace OldNode therefore keeps the layout
            // around it.
            return NewNode.WithTriviaFrom(OldNode);
        }

        ///////////////////////////////////////////////////////////////// GetEquivalentNodeInNewTree

        public SyntaxNode GetEquivalentNodeInNewTree(SyntaxTree Tree, SyntaxNode OldNode)
        {
            // The structural match from GetEquivalentNodeCore is accepted only if its text equals
            // the old node's text. A node whose position and kind match but whose content differs
            // is rejected as null.
            SyntaxNode new_node = GetEquivalentNodeCore(Tree, OldNode);
            if (new_node != null && new_node.ToString() != OldNode.ToString())
            {
                new_node = null;
            }
            return new_node;
        }

        private SyntaxNode GetEquivalentNodeCore(SyntaxTree Tree, SyntaxNode OldNode)
        {
            SyntaxNode new_node;

            // A node without a parent is taken as the root and mapped to the new tree's root with
            // no kind or text check; the text check in the caller still applies.
            if (OldNode.Parent == null)
            {
                return Tree.GetRoot();
            }

            // Maps the parent first, recursing up to the root, so the path is rebuilt from the top
            // down. Recursion depth equals the node's depth in the tree.
            new_node = GetEquivalentNodeCore(Tree, OldNode.Parent);

            if (new_node == null)
            {
                return null;
            }

            // The position is counted among child nodes only, excluding tokens, by reference
            // identity. For example, if OldNode is the third child node of its parent, index is 2.
            int index = OldNode.Parent.ChildNodes().TakeWhile(x => x != OldNode).Count();

            // If the mapped parent has fewer child nodes, the trees differ in shape and there is
            // no equivalent node.
            if (index >= new_node.ChildNodes().Count())
            {
                return null;
            }

            SyntaxNode new_child = new_node.ChildNodes().ElementAt(index);


            // The child at the same index must also have the same syntax kind; otherwise the
            // mapping fails with null.
            if (new_child.RawKind == OldNode.RawKind)
            {
                return new_child;
            }
            else
            {
                return null;
            }
        }        
    }
}
