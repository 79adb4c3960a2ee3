/*
 * Dispatches Roslyn syntax work by language. Public methods take a language name, or read it from
 * a Document's semantic model, and forward to one of two helper instances, one for C# and one for
 * Visual Basic. For a language name other than "C#" or "Visual Basic", they return null, false,
 * NoneRequired or the unchanged root, or do nothing. Some work is language-neutral and done here:
 * turning interpolated strings into String.Format text or numbered format strings, mapping a node
 * into a new tree by its child-index path, and collecting class names across a project. Trivia
 * replacement, MLHIDE rewriting, class collection and MLHIDEFILE removal go through rewriter
 * classes instead of the helpers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.ComponentModel;
using System.Windows.Threading;
using System.Text.RegularExpressions;
using System.ComponentModel.DataAnnotations;
using System.Resources;
using System.Xml.Linq;
using System.Windows.Media;

using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;

using MultiLangCommon;

namespace MultiLangCodeParser
{
    /// <summary>
    /// Every language switch compares the name exactly and with case, so "c#" or "CSharp" falls
    /// through to the default result.
    /// </summary>
    public class RoslynUtil
    {
        /// <summary>
        /// Both helpers are created with this object and reused by every call; the CS and VB
        /// properties expose them for direct use.
        /// </summary>
        private RoslynUtilCS _RoslynUtilCS = new RoslynUtilCS();
        public RoslynUtilCS CS
        {
            get { return _RoslynUtilCS; }
        }

        private RoslynUtilVB _RoslynUtilVB = new RoslynUtilVB();
        public RoslynUtilVB VB
        {
            get { return _RoslynUtilVB; }
        }

        /// <summary>
        /// The Visual Basic call receives no IsVerbatim flag.
        /// </summary>
        public SyntaxNode LiteralStringNode(string CodeLanguage, string Text, bool IsVerbatim)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// For C#, the literal comes back wrapped as ((literal)), the form HideWithDoubleBrackets
        /// recognises as hidden.
        /// </summary>
        public SyntaxNode LiteralStringDoubleBracketsNode(string CodeLanguage, string Text, bool IsVerbatim)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.LiteralStringDoubleBracketsNode(Text, IsVerbatim);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.LiteralStringDoubleBracketsNode(Text);
            }

            return node;
        }

        /// <summary>
        /// Passes Expresion unchanged to the chosen helper and returns its node, or null for an
        /// unknown language.
        /// </summary>
        public SyntaxNode DottedExpression(string CodeLanguage, string Expresion)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// Same dispatch shape as DottedExpression, with null returned for an unknown language.
        /// </summary>
        public SyntaxNode WinStoreResourceExpression(string CodeLanguage, string Expresion)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// NewStringNode is passed by ref straight to the helper, so whatever the helper assigns
        /// reaches the caller. It stays untouched for an unknown language.
        /// </summary>
        public SyntaxNode MlStringExpression(string CodeLanguage, int StringID, string Text, bool IsVerbatim, ref SyntaxNode NewStringNode)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.MlStringNode(StringID, Text, IsVerbatim, ref NewStringNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.MlStringNode(StringID, Text, ref NewStringNode);
            }

            return node;
        }

        /// <summary>
        /// Returns null for an unknown language, so callers that cast the result must check it.
        /// </summary>
        public SyntaxNode SimpleInvocationNode(string CodeLanguage, string MethodName)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.SimpleInvocationNode(MethodName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.SimpleInvocationNode(MethodName);
            }
            return null;
        }

        /// <summary>
        /// Only queues an insertion on RoslynEditor. For an unknown language nothing is queued.
        /// </summary>
        public void InsertCallAfterCall(string CodeLanguage, DocumentEditor RoslynEditor, SyntaxNode FunctionNode, string ExistingCall,
                                             string NewCall)
        {
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.InsertCallAfterCall(RoslynEditor, FunctionNode, ExistingCall, NewCall);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.InsertCallAfterCall(RoslynEditor, FunctionNode, ExistingCall, NewCall);
            }
        }

        /// <summary>
        /// Same dispatch shape as DottedExpression, returning null for an unknown language.
        /// </summary>
        public SyntaxNode LocalizerExpression(string CodeLanguage, string LocalizerVariableName, string Text)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// Returns only the new using or Imports node; it is not added to any file here.
        /// </summary>
        public SyntaxNode UsingStatement(string CodeLanguage, string namespaceName)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// The language comes from the semantic model, which names Roslyn's built-in languages "C#"
        /// and "Visual Basic", so no language argument is needed. For any other language, no
        /// namespace update is reported.
        /// </summary>
        public async Task<NamespaceUpdateStatus> CheckForUsingNamespaceAsync(string namespaceName, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            SyntaxNode Root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            SemanticModel Model = await RoslynDoc.GetSemanticModelAsync();

            if (Model.Language == "C#")
            {
                return await _RoslynUtilCS.CheckForUsingNamespaceAsync(namespaceName, RoslynDoc, RoslynEditor);
            }
            if (Model.Language == "Visual Basic")
            {
                return await _RoslynUtilVB.CheckForUsingNamespaceAsync(namespaceName, RoslynDoc, RoslynEditor);
            }

            return NamespaceUpdateStatus.NoneRequired;
        }

        /// <summary>
        /// Returns the new root from the helper. For an unknown language, the root given is
        /// returned unchanged.
        /// </summary>
        public SyntaxNode AddFirstUsingNamespace(string CodeLanguage, string namespaceName, SyntaxNode Root)
        {
            if (CodeLanguage == "C#")
            {
                Root = _RoslynUtilCS.AddFirstUsingNamespace(namespaceName, Root);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                Root = _RoslynUtilVB.AddFirstUsingNamespace(namespaceName, Root);
            }

            return Root;
        }

        /// <summary>
        /// Only C# produces a node; the Visual Basic branch yields null as well.
        /// </summary>
        public SyntaxNode LocalizerVariable(string CodeLanguage, string className)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.LocalizerVariable(className);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = null;
            }

            return node;
        }

        /// <summary>
        /// Same dispatch shape as DottedExpression, taking a node instead of text.
        /// </summary>
        public SyntaxNode ContainingAttributeNode(string CodeLanguage, SyntaxNode s)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// NewMLNode is handed by ref to the helper. As with the other ref-taking dispatchers, only
        /// the C# helper receives IsVerbatim.
        /// </summary>
        public SyntaxNode DisplayAttributeArgumentList(string CodeLanguage, string DisplayName, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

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

        public SyntaxNode DisplayAttributeArgumentListWithResources(string CodeLanguage, string ResourceName, string NamespaceForNamedResources, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// Both this method and AddLocalizationToValidationAttributeArgumentList only queue edits
        /// on RoslynEditor.
        /// </summary>
        public void RemoveLocalizationFromValidationAttributeArgumentList(string CodeLanguage, SyntaxNode ArgumentListNode, DocumentEditor RoslynEditor)
        {
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.RemoveLocalizationFromValidationAttributeArgumentList(ArgumentListNode, RoslynEditor);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.RemoveLocalizationFromValidationAttributeArgumentList(ArgumentListNode, RoslynEditor);
            }
        }

        public void AddLocalizationToValidationAttributeArgumentList(string CodeLanguage, string ResourceName, string NamespaceForNamedResources, SyntaxNode ArgumentListNode, DocumentEditor RoslynEditor)
        {
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.AddLocalizationToValidationAttributeArgumentList(ResourceName, NamespaceForNamedResources, ArgumentListNode, RoslynEditor);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.AddLocalizationToValidationAttributeArgumentList(ResourceName, NamespaceForNamedResources, ArgumentListNode, RoslynEditor);
            }
        }

        /// <summary>
        /// Same ref-passing pattern as DisplayAttributeArgumentList; a null result means an unknown
        /// language.
        /// </summary>
        public SyntaxNode Original_Attribute_Node(string CodeLanguage, string AttributeName, string Text, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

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

        public SyntaxNode ml_Attribute_Node(string CodeLanguage, string AttributeName, int StringID, string Text, bool IsVerbatim, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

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

        public SyntaxNode ma_Attribute_Node(string CodeLanguage, string AttributeName, string ResourceName, ref SyntaxNode NewMLNode)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// Hands the three nodes to the helper and returns what it builds; for an unknown language
        /// the result is null.
        /// </summary>
        public SyntaxNode AttributeListWithReplace(string CodeLanguage, SyntaxNode AttributeListNode, SyntaxNode OldAttribute, SyntaxNode NewAttribute)
        {
            SyntaxNode node = null;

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

        /// <summary>
        /// The interpolated text is turned into String.Format source here, independent of language.
        /// Only the final parse uses the chosen helper.
        /// </summary>
        public SyntaxNode ConvertInterpolatedString(string CodeLanguage, String InterpolatedString)
        {
            SyntaxNode node = null;

            String NewString = ConvertInterpolatedString(InterpolatedString);

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ParseAndGetRoot(NewString);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ParseAndGetRoot(NewString);
            }

            return node;
        }

        /// <summary>
        /// An interpolation hole: "{" and its expression, up to the first "}", "," or ":" outside
        /// parentheses, so a call with several arguments stays whole; a nested brace still cuts it
        /// short. Used by ConvertInterpolatedString and NewFormatString.
        /// </summary>
        private static readonly Regex InterpolationHole = new Regex(@"\{(?<param>(?:[^(),:}\n]|\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\))*?)(\}|,|:)");

        /// <summary>
        /// Turns an interpolated string body into the text of a String.Format call. Each "{expr" up
        /// to the first "}", "," or ":" outside parentheses has its expression replaced by its index,
        /// and the expressions are appended in order as arguments. Example: "Hi {name}, {n:D2}" becomes
        /// String.Format ( "Hi {0}, {1:D2}", name, n ).
        /// </summary>
        private string ConvertInterpolatedString(string InterpolatedString)
        {
            // The builder is edited while the matches keep their positions in the untouched
            // original string.
            StringBuilder sb = new StringBuilder(InterpolatedString);

            MatchCollection matches = InterpolationHole.Matches(InterpolatedString);
            string ParamString = "";
            string NewString;

            // Working from the last hole backwards keeps the earlier match positions valid.
            // Prepending to ParamString still lists the arguments in forward order. Trace for "Hi
            // {name}, {n:D2}": i=1 gives ", n" and "{1:D2}"; i=0 gives ", name, n" and "{0}".
            for (int i = matches.Count - 1; i >= 0; i--)
            {
                Group g = matches[i].Groups["param"];
                string param = g.Value;
                ParamString = ", " + param + ParamString;

                sb.Remove(g.Index, g.Length);
                // Holes are numbered by their position in the string, so a repeated expression
                // becomes two separate arguments.
                sb.Insert(g.Index, string.Format("{0}", i));
            }

            NewString = sb.ToString();

            // The body goes inside the quotes without further escaping.
            return "String.Format ( \"" + NewString + "\"" + ParamString + " )";
        }

        public string NewFormatString(string CodeLanguage, SyntaxNode InterpolationNode, out bool NoParameters)
        {
            string InterpolatedString = InterpolationNode.ToString();

            // Drops the two leading characters and the final one. Example: $"Hi {name}" becomes Hi
            // {name}.
            InterpolatedString = InterpolatedString.Substring(2, InterpolatedString.Length - 3);

            if (CodeLanguage == "C#")
            {
                // Escapes are removed first, so holes are found in the plain text that a format
                // string will hold.
                InterpolatedString = EscapeUtil.UnEscape(InterpolatedString, enumProgrammingLanguage.clCSharp, false);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                InterpolatedString = EscapeUtil.UnEscape(InterpolatedString, enumProgrammingLanguage.clVisualBasic, false);
            }

            StringBuilder sb = new StringBuilder(InterpolatedString);

            MatchCollection matches = InterpolationHole.Matches(InterpolatedString);

            // Without any hole, the unescaped text is returned as is and NoParameters tells the
            // caller that no arguments are needed.
            if (matches.Count == 0)
            {
                NoParameters = true;
                return sb.ToString();
            }
            else
            {
                NoParameters = false;
            }

            // The same backwards numbering as ConvertInterpolatedString, but the expressions are
            // dropped. Example: Hi {name} becomes Hi {0}.
            for (int i = matches.Count - 1; i >= 0; i--)
            {
                Group g = matches[i].Groups["param"];
                string param = g.Value;

                sb.Remove(g.Index, g.Length);
                sb.Insert(g.Index, string.Format("{0}", i));
            }

            return sb.ToString();
        }

        /// <summary>
        /// Forwards both nodes to the chosen helper; for an unknown language the result is null.
        /// </summary>
        public SyntaxNode ConvertInterpolationPartTwo(string CodeLanguage, SyntaxNode InterpolationNode, SyntaxNode NewFormatNode)
        {
            SyntaxNode node = null;

            if (CodeLanguage == "C#")
            {
                node = _RoslynUtilCS.ConvertInterpolationPartTwo(InterpolationNode, NewFormatNode);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                node = _RoslynUtilVB.ConvertInterpolationPartTwo(InterpolationNode, NewFormatNode);
            }

            return node;
        }

        /// <summary>
        /// Returns the helper's node, which for C# is the enclosing String.Format call, or null.
        /// </summary>
        public SyntaxNode CheckForStringFormat(string CodeLanguage, SyntaxNode StringNode)
        {
            SyntaxNode Node = null;

            if (CodeLanguage == "C#")
            {
                Node = _RoslynUtilCS.CheckForStringFormat(StringNode);
            }
            if (CodeLanguage == "Visual Basic")
            {
                Node = _RoslynUtilVB.CheckForStringFormat(StringNode);
            }

            return Node;
        }

        /// <summary>
        /// Awaits the helper's conversion. For an unknown language no work is done and null is
        /// returned.
        /// </summary>
        public async Task<SyntaxNode> ConvertToInterpolatedStringAsync(string CodeLanguage, Document RoslynDoc, SyntaxNode s, string FormatString)
        {
            SyntaxNode Node = null;

            if (CodeLanguage == "C#")
            {
                Node = await _RoslynUtilCS.ConvertToInterpolatedStringAsync(RoslynDoc, s, FormatString);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                Node = await _RoslynUtilVB.ConvertToInterpolatedStringAsync(RoslynDoc, s, FormatString);
            }

            return Node;
        }

        /// <summary>
        /// Syntax trees are immutable: Root stays as it was and the returned root carries the
        /// change. OldNode must belong to Root.
        /// </summary>
        public SyntaxNode ReplaceNode(SyntaxNode Root, SyntaxNode OldNode, SyntaxNode NewNode)
        {
            return Root.ReplaceNode(OldNode, NewNode);
        }

        /// <summary>
        /// False for an unknown language, as in the other Is... checks below.
        /// </summary>
        public bool IsArgumentSyntax(string CodeLanguage, SyntaxNode node)
        {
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

        /// <summary>
        /// Forwards the node to the helper's whitelist check and returns false for an unknown
        /// language.
        /// </summary>
        public bool IsOnWhiteList(string CodeLanguage, SyntaxNode node)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.IsOnWhiteList(node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.IsOnWhiteList(node);
            }
            return false;
        }

        public async Task<SyntaxNode> FindClassInProjectAsync(string CodeLanguage, Project RoslynProject, string ClassName)
        {
            if (CodeLanguage == "C#")
            {
                return await _RoslynUtilCS.FindClassInProjectAsync(RoslynProject, ClassName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return await _RoslynUtilVB.FindClassInProjectAsync(RoslynProject, ClassName);
            }
            return null;
        }

        public async Task<SyntaxNode> FindFunctionInFileAsync(string CodeLanguage, Document RoslynDoc, string FunctionName)
        {
            if (CodeLanguage == "C#")
            {
                return await _RoslynUtilCS.FindFunctionInFileAsync(RoslynDoc, FunctionName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return await _RoslynUtilVB.FindFunctionInFileAsync(RoslynDoc, FunctionName);
            }
            return null;
        }

        /// <summary>
        /// IsEmpty goes to the helper unchanged and stays untouched for an unknown language.
        /// </summary>
        public SyntaxNode FindFunctionInSyntaxNode(string CodeLanguage, SyntaxNode ClassNode, string FunctionName, Ref<bool> IsEmpty = null)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.FindFunctionInSyntaxNode(ClassNode, FunctionName, IsEmpty);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.FindFunctionInSyntaxNode(ClassNode, FunctionName, IsEmpty);
            }
            return null;
        }

        /// <summary>
        /// Same dispatch as FindFunctionInSyntaxNode; for C#, only the class's own constructors are
        /// searched.
        /// </summary>
        public SyntaxNode FindConstructor(string CodeLanguage, SyntaxNode ClassNode, Ref<bool> IsEmpty = null)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.FindConstructor(ClassNode, IsEmpty);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.FindConstructor(ClassNode, IsEmpty);
            }
            return null;
        }

        public SyntaxNode FindMethodCallInFunctionNode(string CodeLanguage, SyntaxNode FunctionNode, string TargetName)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.FindMethodCallInFunctionNode(FunctionNode, TargetName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.FindMethodCallInFunctionNode(FunctionNode, TargetName);
            }
            return null;
        }

        /// <summary>
        /// The three Ref arguments are set only when a matching class is found.
        /// </summary>
        public async Task<SyntaxNode> FormControlPageClassAsync(string CodeLanguage, Document RoslynDoc, Ref<string> ClassName = null, Ref<string> FullName = null, Ref<enumFormOrControl> FocType = null)
        {
            if (CodeLanguage == "C#")
            {
                return await _RoslynUtilCS.FormControlPageClassAsync(RoslynDoc, ClassName, FullName, FocType);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return await _RoslynUtilVB.FormControlPageClassAsync(RoslynDoc, ClassName, FullName, FocType);
            }
            return null;
        }

        /// <summary>
        /// The change is recorded through the DocumentEditor.
        /// </summary>
        public async Task AddAttributeClass_MLStringAsync(string CodeLanguage, DocumentEditor RoslyinDocEditor, string NewName, string BaseName)
        {
            if (CodeLanguage == "C#")
            {
                SyntaxNode node = await _RoslynUtilCS.Get_AttributeClass_MLStringAsync(NewName, BaseName);

                await _RoslynUtilCS.InsertAtEndOfModuleAsync(RoslyinDocEditor, node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                SyntaxNode vbNode = await _RoslynUtilVB.Get_AttributeClass_MLStringAsync(NewName, BaseName);

                await _RoslynUtilVB.InsertAtEndOfModuleAsync(RoslyinDocEditor, vbNode);
            }
        }

        /// <summary>
        /// Builds the attribute class node first, then appends it through the editor; the two
        /// awaits run in that order.
        /// </summary>
        public async Task AddAttributeClass_ResourceAsync(string CodeLanguage, DocumentEditor RoslyinDocEditor, string NewName, string BaseName, string RootNamespace)
        {
            if (CodeLanguage == "C#")
            {
                SyntaxNode node = await _RoslynUtilCS.Get_AttributeClass_ResourceAsync(NewName, BaseName, RootNamespace);

                await _RoslynUtilCS.InsertAtEndOfModuleAsync(RoslyinDocEditor, node);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                SyntaxNode vbNode = await _RoslynUtilVB.Get_AttributeClass_ResourceAsync(NewName, BaseName, RootNamespace);

                await _RoslynUtilVB.InsertAtEndOfModuleAsync(RoslyinDocEditor, vbNode);
            }
        }

        /// <summary>
        /// Only fills TriviaReplacementList. The text changes once ProcessTriviaReplacementList is
        /// run on the collected entries.
        /// </summary>
        public async Task AddMLHideToLineAsync(string CodeLanguage, SyntaxNode NodeOnLine, Dictionary<SyntaxTrivia, SyntaxTrivia> TriviaReplacementList, string MlHideCommentString, bool Hide)
        {
            if (CodeLanguage == "C#")
            {
                await _RoslynUtilCS.AddMLHideToLineAsync(NodeOnLine, TriviaReplacementList, MlHideCommentString, Hide);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                await _RoslynUtilVB.AddMLHideToLineAsync(NodeOnLine, TriviaReplacementList, MlHideCommentString, Hide);
            }
        }

        /// <summary>
        /// All swaps collected by AddMLHideToLineAsync are applied in one rewriter pass over Root,
        /// which returns the new root. Trivia that is not a key in the dictionary is kept.
        /// </summary>
        public SyntaxNode ProcessTriviaReplacementList(string CodeLanguage, SyntaxNode Root, Dictionary<SyntaxTrivia, SyntaxTrivia> TriviaReplacementList)
        {
            if (CodeLanguage == "C#")
            {
                return new ReplaceTriviaInListRewriterCS(TriviaReplacementList).Visit(Root);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return new ReplaceTriviaInListRewriterVB(TriviaReplacementList).Visit(Root);
            }
            return Root;
        }

        /// <summary>
        /// Both helpers are called with false as the second argument. An unknown language returns
        /// null.
        /// </summary>
        public async Task<SyntaxNode> ParseAndGetRootAsync(string CodeLanguage, string Code)
        {
            if (CodeLanguage == "C#")
            {
                return await _RoslynUtilCS.ParseAndGetRootAsync(Code, false);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return await _RoslynUtilVB.ParseAndGetRootAsync(Code, false);
            }
            return null;
        }

        /// <summary>
        /// The new node takes the old node's leading and trailing trivia; both nodes stay
        /// unchanged.
        /// </summary>
        public SyntaxNode CopyTriviaFrom(SyntaxNode NewNode, SyntaxNode OldNode)
        {
            return NewNode.WithTriviaFrom(OldNode);
        }

        /// <summary>
        /// Finds the node in Tree at the same child-index path as OldNode. Example: OldNode is
        /// child 2 of child 0 of its root, so the result is child 2 of child 0 of Tree's root. The
        /// result is null when the path breaks, when a kind differs, or when the text differs.
        /// </summary>
        public SyntaxNode GetEquivalentNodeInNewTree(SyntaxTree Tree, SyntaxNode OldNode)
        {
            SyntaxNode EquivalentNode = GetEquivalentNodeCore(Tree, OldNode);

            // Discard the result if its text does not match OldNode.
            if (EquivalentNode != null && EquivalentNode.ToString() != OldNode.ToString())
            {
                // ToString leaves out the node's outer trivia, so whitespace or comment changes
                // around the node still match.
                EquivalentNode = null;
            }

            return EquivalentNode;
        }

        /// <summary>
        /// Recurses up to the root and maps each ancestor in turn. The roots match without any
        /// check.
        /// </summary>
        private SyntaxNode GetEquivalentNodeCore(SyntaxTree Tree, SyntaxNode OldNode)
        {
            if (OldNode.Parent == null)
            {
                return Tree.GetRoot();
            }

            var newParent = GetEquivalentNodeCore(Tree, OldNode.Parent);
            if (newParent == null)
            {
                return null;
            }

            // Counts the child nodes (tokens are not counted) before OldNode by reference. This
            // gives its position among its siblings.
            var nodeIndex = OldNode.Parent.ChildNodes().TakeWhile(x => x != OldNode).Count();
            // The new parent may have fewer children, for example after a statement was removed.
            if (nodeIndex >= newParent.ChildNodes().Count())
            {
                return null;
            }

            var newNode = newParent.ChildNodes().ElementAt(nodeIndex);
            // Kinds are compared at every level, so a mismatch anywhere on the path yields null.
            if (newNode.RawKind != OldNode.RawKind)
            {
                return null;
            }

            return newNode;
        }

        /// <summary>
        /// Rewrites the whole tree for the given line numbers. Unlike ProcessTriviaReplacementList,
        /// this returns null, not the root, for an unknown language.
        /// </summary>
        public SyntaxNode InsertRemoveMlHide(string CodeLanguage, SyntaxTree Tree, bool Hide, List<int> LineNumbers)
        {
            if (CodeLanguage == "C#")
            {
                return new MLHideRewriterCS(Tree, Hide, LineNumbers).Visit(Tree.GetRoot());
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return new MLHideRewriterVB(Tree, Hide, LineNumbers).Visit(Tree.GetRoot());
            }
            return null;
        }

        public SyntaxNode HideWithDoubleBrackets(string CodeLanguage, RoslynPath OldRoslynPath, SyntaxNode TextNode, DocumentEditor RoslyinDocEditor, bool Hide)
        {
            SyntaxNode NewTextNode = null;

            if (CodeLanguage == "C#")
            {
                NewTextNode = _RoslynUtilCS.HideWithDoubleBrackets(OldRoslynPath, TextNode, RoslyinDocEditor, Hide);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                NewTextNode = _RoslynUtilVB.HideWithDoubleBrackets(OldRoslynPath, TextNode, RoslyinDocEditor, Hide);
            }

            return NewTextNode;
        }

        /// <summary>
        /// True when a "+= ... LanguageChanged" statement is found in the class.
        /// </summary>
        public bool CheckForAddHandlerLanguageChanged(string CodeLanguage, SyntaxNode RoslynClass)
        {
            SyntaxNode RoslynAddHandlerLanguageChanged = FindAddHandlerLanguageChanged(CodeLanguage, RoslynClass);

            return (RoslynAddHandlerLanguageChanged != null);
        }

        /// <summary>
        /// True when a matching "-=" statement is found.
        /// </summary>
        public bool CheckForRemoveHandlerLanguageChanged(string CodeLanguage, SyntaxNode RoslynClass)
        {
            SyntaxNode RoslynRemoveHandlerLanguageChanged = FindRemoveHandlerLanguageChanged(CodeLanguage, RoslynClass);

            return (RoslynRemoveHandlerLanguageChanged != null);
        }

        public SyntaxNode FindAddHandlerLanguageChanged(string CodeLanguage, SyntaxNode RoslynClass)
        {
            SyntaxNode RoslynAddHandlerLanguageChanged = null;

            if (CodeLanguage == "C#")
            {
                RoslynAddHandlerLanguageChanged = _RoslynUtilCS.FindAddHandlerLanguageChanged(RoslynClass);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                RoslynAddHandlerLanguageChanged = _RoslynUtilVB.FindAddHandlerLanguageChanged(RoslynClass);
            }

            return RoslynAddHandlerLanguageChanged;
        }

        public SyntaxNode FindRemoveHandlerLanguageChanged(string CodeLanguage, SyntaxNode RoslynClass)
        {
            SyntaxNode RoslynRemoveHandlerLanguageChanged = null;

            if (CodeLanguage == "C#")
            {
                RoslynRemoveHandlerLanguageChanged = _RoslynUtilCS.FindRemoveHandlerLanguageChanged(RoslynClass);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                RoslynRemoveHandlerLanguageChanged = _RoslynUtilVB.FindRemoveHandlerLanguageChanged(RoslynClass);
            }

            return RoslynRemoveHandlerLanguageChanged;
        }

        /// <summary>
        /// Queues the insertion on the editor. For C#, the method body must hold at least one
        /// statement.
        /// </summary>
        public void AddToEndOfMethod(string CodeLanguage, DocumentEditor RoslynDocEditor, SyntaxNode MethodNode, SyntaxNode NewStatement)
        {
            if (CodeLanguage == "C#")
            {
                _RoslynUtilCS.AddToEndOfMethod(RoslynDocEditor, MethodNode, NewStatement);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                _RoslynUtilVB.AddToEndOfMethod(RoslynDocEditor, MethodNode, NewStatement);
            }
        }

        /// <summary>
        /// Returns the parsed statement with its format annotation, or null for an unknown
        /// language.
        /// </summary>
        public SyntaxNode ParseStatement(string CodeLanguage, string Code)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.ParseStatement(Code);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.ParseStatement(Code);
            }
            return null;
        }

        #region Classes in Project

        public FoundClassItem FindClassInProject(string CodeLanguage, Compilation compilation, string RootNamespace, string TargetClassName)
        {
            FoundClassItem FoundClass = null;

            // Example: RootNamespace "App" and TargetClassName "ml" give "App.ml". The comparison
            // below is exact and case-sensitive.
            string FullTargetName = RootNamespace + "." + TargetClassName;

            if (CodeLanguage == "C#")
            {
                // One rewriter visits every syntax tree in the compilation, and its Classes list
                // grows across all of them.
                var rewriter = new GetClassesRewriterCS(compilation);

                foreach (var SyntaxTree in compilation.SyntaxTrees)
                {
                    // Tree is set before each Visit so the rewriter works against the tree it is
                    // currently walking.
                    rewriter.Tree = SyntaxTree;

                    rewriter.Visit(SyntaxTree.GetRoot());
                }

                // With several classes of the same full name, the first one collected wins.
                FoundClass = rewriter.Classes.FirstOrDefault(x => x.FullName == FullTargetName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                var rewriter = new GetClassesRewriterVB(compilation);

                foreach (var SyntaxTree in compilation.SyntaxTrees)
                {
                    rewriter.Tree = SyntaxTree;

                    rewriter.Visit(SyntaxTree.GetRoot());
                }

                FoundClass = rewriter.Classes.FirstOrDefault(x => x.FullName == FullTargetName);
            }

            return FoundClass;
        }

        /// <summary>
        /// Returns null when the document has no syntax tree or its language is neither C# nor
        /// Visual Basic.
        /// </summary>
        public async Task<List<string>> GetClassesInFileAsync(Document RoslynDoc)
        {
            List<string> Results = null;

            if (RoslynDoc.SupportsSyntaxTree)
            {
                SyntaxNode Root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

                SemanticModel model = await RoslynDoc.GetSemanticModelAsync();

                if (model.Language == "C#")
                {
                    Results = _RoslynUtilCS.GetClassesInFile(RoslynDoc, Root, model);
                }
                else if (model.Language == "Visual Basic")
                {
                    Results = _RoslynUtilVB.GetClassesInFile(RoslynDoc, Root, model);
                }
            }

            return Results;
        }

        /// <summary>
        /// Results combines the classes of every document that has a syntax tree. The result is
        /// null when no document qualifies.
        /// </summary>
        public async Task<List<string>> GetClassesInProjectAsync(Project RoslynProject)
        {
            List<string> Results = null;

            foreach (Document RoslynDoc in RoslynProject.Documents)
            {
                if (RoslynDoc.SupportsSyntaxTree)
                {
                    SyntaxNode Root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

                    SemanticModel model = await RoslynDoc.GetSemanticModelAsync();

                    List<string> DocResults = null;

                    if (model.Language == "C#")
                    {
                        DocResults = _RoslynUtilCS.GetClassesInFile(RoslynDoc, Root, model);
                    }
                    else if (model.Language == "Visual Basic")
                    {
                        DocResults = _RoslynUtilVB.GetClassesInFile(RoslynDoc, Root, model);
                    }

                    // A document of an unknown language gives null and is skipped. A known one
                    // with no classes still creates Results, so an empty list differs from null.
                    if (DocResults != null)
                    {
                        if (Results == null)
                        {
                            Results = new List<string>();
                        }
                        Results.AddRange(DocResults);
                    }
                }
            }

            return Results;
        }

        #endregion
        #region UpdateProject

        /// <summary>
        /// The language is taken from the semantic model, and the edit is queued on RoslynEditor.
        /// </summary>
        public async Task UpdateRootNamespaceAsync(string namespaceName, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            SemanticModel Model = await RoslynDoc.GetSemanticModelAsync();

            if (Model.Language == "C#")
            {
                await _RoslynUtilCS.UpdateRootNamespaceAsync(namespaceName, RoslynDoc, RoslynEditor);
            }
            if (Model.Language == "Visual Basic")
            {
                await _RoslynUtilVB.UpdateRootNamespaceAsync(namespaceName, RoslynDoc, RoslynEditor);
            }
        }

        /// <summary>
        /// Language and effect as in UpdateRootNamespaceAsync above: the model's language picks the
        /// helper, and the edit is queued on RoslynEditor.
        /// </summary>
        public async Task UpdateSupportedCulturesAsync(string SupportedCulturesDefinition, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            SemanticModel Model = await RoslynDoc.GetSemanticModelAsync();

            if (Model.Language == "C#")
            {
                await _RoslynUtilCS.UpdateSupportedCulturesAsync(SupportedCulturesDefinition, RoslynDoc, RoslynEditor);
            }
            if (Model.Language == "Visual Basic")
            {
                await _RoslynUtilVB.UpdateSupportedCulturesAsync(SupportedCulturesDefinition, RoslynDoc, RoslynEditor);
            }
        }

        /// <summary>
        /// Returns a new root. For an unknown language, Root comes back unchanged.
        /// </summary>
        public async Task<SyntaxNode> UpdateRootNamespaceAsync(string CodeLanguage, SyntaxNode Root, string namespaceName)
        {
            if (CodeLanguage == "C#")
            {
                Root = await _RoslynUtilCS.UpdateRootNamespaceAsync(Root, namespaceName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                Root = await _RoslynUtilVB.UpdateRootNamespaceAsync(Root, namespaceName);
            }

            return Root;
        }

        public async Task<SyntaxNode> UpdateSupportedCulturesAsync(string CodeLanguage, SyntaxNode Root, string SupportedCulturesDefinition)
        {
            if (CodeLanguage == "C#")
            {
                Root = await _RoslynUtilCS.UpdateSupportedCulturesAsync(Root, SupportedCulturesDefinition);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                Root = await _RoslynUtilVB.UpdateSupportedCulturesAsync(Root, SupportedCulturesDefinition);
            }

            return Root;
        }

        /// <summary>
        /// Nothing is added when the file has no such directive. The language again comes from the
        /// semantic model.
        /// </summary>
        public async Task UpdateUseMlRuntimeDirectiveAsync(bool MlRuntimePresent, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            SemanticModel Model = await RoslynDoc.GetSemanticModelAsync();

            if (Model.Language == "C#")
            {
                await _RoslynUtilCS.UpdateUseMlRuntimeDirectiveAsync(MlRuntimePresent, RoslynDoc, RoslynEditor);
            }
            if (Model.Language == "Visual Basic")
            {
                await _RoslynUtilVB.UpdateUseMlRuntimeDirectiveAsync(MlRuntimePresent, RoslynDoc, RoslynEditor);
            }
        }

        #endregion
        #region MLHIDEFILE

        /// <summary>
        /// Parses the file from disk with the chosen language's parser; returns null for an unknown
        /// language.
        /// </summary>
        public SyntaxNode ParseWholeFile(string CodeLanguage, string FileName)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.ParseWholeFile(FileName);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.ParseWholeFile(FileName);
            }

            return null;
        }

        /// <summary>
        /// For an unknown language, Root comes back unchanged.
        /// </summary>
        public SyntaxNode Insert_MLHIDEFILE(string CodeLanguage, SyntaxNode Root)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.Insert_MLHIDEFILE(Root);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.Insert_MLHIDEFILE(Root);
            }

            return Root;
        }

        /// <summary>
        /// False for an unknown language, so such files are never seen as marked.
        /// </summary>
        public bool Locate_MLHIDEFILE(string CodeLanguage, SyntaxTree Tree, SyntaxNode Root)
        {
            if (CodeLanguage == "C#")
            {
                return _RoslynUtilCS.Locate_MLHIDEFILE(Tree, Root);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return _RoslynUtilVB.Locate_MLHIDEFILE(Tree, Root);
            }

            return false;
        }

        /// <summary>
        /// The rewriter receives the tree, visits Root and returns the rewritten root. For an
        /// unknown language, Root comes back unchanged.
        /// </summary>
        public SyntaxNode Remove_MLHIDEFILE(string CodeLanguage, SyntaxTree Tree, SyntaxNode Root)
        {
            if (CodeLanguage == "C#")
            {
                return new MLUnHideFileRewriterCS(Tree).Visit(Root);
            }
            else if (CodeLanguage == "Visual Basic")
            {
                return new MLUnHideFileRewriterVB(Tree).Visit(Root);
            }

            return Root;
        }

        #endregion
    }
}
