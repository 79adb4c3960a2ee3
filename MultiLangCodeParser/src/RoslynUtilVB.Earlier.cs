/*
 * Builds and edits Visual Basic syntax with Roslyn's VisualBasic SyntaxFactory and a
 * DocumentEditor, so that string literals and attribute arguments can be rewritten into localized
 * forms. Factory methods create new nodes: ml_string calls, ml.GetString resource lookups, Imports
 * statements, Display and validation attribute argument lists, String.Format calls built from
 * interpolated strings, and Friend attribute subclasses parsed from templates. Many builders also
 * hand back, through a ref or out parameter, the string literal they placed, so the caller can
 * locate the text that will be localized. The editor-based methods record removals, replacements
 * and insertions on a DocumentEditor and change nothing until the caller applies its changes.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.CodeAnalysis.Formatting;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using Microsoft.VisualStudio.LanguageServices;
using MultiLangCommon;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{

    public class RoslynUtilVB
    {
        /// <summary>
        /// Builds a VB string token whose source text doubles each embedded quote, as VB escaping
        /// requires, while its value stays unescaped; He said "hi" gives the text "He said ""hi"""
        /// and the value He said "hi".
        /// </summary>
        public SyntaxToken LiteralStringToken(string UnescapedText )
        {
            string EscapeText = UnescapedText.Replace("\"", "\"\"");

            return SyntaxFactory.Literal("\"" + EscapeText + "\"", UnescapedText);
        }
        /// <summary>
        /// Wraps the escaped token from LiteralStringToken in a string literal expression.
        /// </summary>
        public ExpressionSyntax LiteralStringNode(string UnescapedText)
        {
            SyntaxToken literalStringToken = LiteralStringToken(UnescapedText);
            return SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, literalStringToken);
        }
        /// <summary>
        /// Produces ml_string(StringID, "text"); for 7 and Save it yields ml_string(7, "Save").
        /// NewMLNode receives the literal expression that was passed as the second argument, so the
        /// caller can track the text part.
        /// </summary>
        public ExpressionSyntax MlStringNode( int StringID , string UnescapedText , ref SyntaxNode NewMLNode )
        {
            string EscapeText = UnescapedText.Replace("\"", "\"\"");
            SyntaxToken literalStringToken =  SyntaxFactory.Literal("\"" + EscapeText + "\"", UnescapedText);
            var MLStringNode = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, literalStringToken);

            var arguments = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            // The ID goes first and the text second, matching the ml_string(StringID, text) call
            // made by the class from Get_AttributeClass_MLString.
            arguments =  arguments.Add(SyntaxFactory.SimpleArgument(SyntaxFactory.LiteralExpression(SyntaxKind.NumericLiteralExpression, SyntaxFactory.Literal(StringID))))
                                 .Add(SyntaxFactory.SimpleArgument(MLStringNode));
    
            var NewInvocation = SyntaxFactory.InvocationExpression(SyntaxFactory.IdentifierName("ml_string"),
                      SyntaxFactory.ArgumentList(arguments));
  
            NewMLNode = MLStringNode;

            return NewInvocation;
        }
        /// <summary>
        /// Turns a dotted name into left-nested member accesses: "a.b.c" becomes (a.b).c. Text
        /// without dots yields a single IdentifierName, and an empty string yields one
        /// IdentifierName with empty text.
        /// </summary>
        public ExpressionSyntax DottedExpression( string Expression )
        {
            ExpressionSyntax Result = null;
            var DottedParts = Expression.Split('.');
            // One dot token is reused for every member access; tokens are immutable, so sharing it
            // is allowed.
            SyntaxToken Dot = SyntaxFactory.Token(SyntaxKind.DotToken);
            foreach (var part in DottedParts)
            {
                if (Result == null)
                {
                    Result = SyntaxFactory.IdentifierName(part);
                }
                else
                {
                    Result = SyntaxFactory.MemberAccessExpression(SyntaxKind.SimpleMemberAccessExpression, Result, Dot, SyntaxFactory.IdentifierName(part));
                }
            }
            return Result;
        }
        /// <summary>
        /// Emits ml.GetString("path") with each dot of the resource name turned into a slash, so
        /// Main.Title is looked up as Main/Title.
        /// </summary>
        public ExpressionSyntax WinStoreResourceExpression(string ResourceName)
        {
            var ResStringToken = SyntaxFactory.Literal(ResourceName.Replace('.', '/'));

            var MyResourcesArgs = SyntaxFactory.SeparatedList<ArgumentSyntax>()
                                                .Add(SyntaxFactory.SimpleArgument(
                                                        SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, ResStringToken)));

            return SyntaxFactory.InvocationExpression(DottedExpression("ml.GetString"), SyntaxFactory.ArgumentList(MyResourcesArgs));
        }
        public SyntaxNode LocalizerExpression(string LocalizerVariableName, string Text)
        {
            return null;

        }
        /// <summary>
        /// Builds a VB Imports statement holding one clause; ParseName turns a dotted namespace
        /// such as System.Text into a qualified name.
        /// </summary>
        public ImportsStatementSyntax UsingStatement(string namespaceName)
        {
            var DottedNamespaceName = SyntaxFactory.ParseName(namespaceName);

            var ImportClause = SyntaxFactory.SimpleImportsClause(DottedNamespaceName);
            var ClauseSeperated = SyntaxFactory.SeparatedList<ImportsClauseSyntax>();
            ClauseSeperated = ClauseSeperated.Add(ImportClause);

            return SyntaxFactory.ImportsStatement(ClauseSeperated);
        }
        /// <summary>
        /// Ancestors starts at the parent, so a node that is itself an attribute is not returned;
        /// the result is null when no attribute encloses the node.
        /// </summary>
        public SyntaxNode ContainingAttributeNode(SyntaxNode s)
        {
            return s.Ancestors().OfType<AttributeSyntax>().FirstOrDefault();
        }
        public SyntaxNode ContainingAttributeListNode(SyntaxNode s)
        {
            return s.Ancestors().OfType<AttributeListSyntax>().FirstOrDefault();
        }
        /// <summary>
        /// Returns the nearest enclosing ArgumentListSyntax of any kind, so for a literal inside an
        /// invocation nested in an attribute it is the invocation's list, not the attribute's.
        /// </summary>
        public SyntaxNode ContainingAttributeArgumentListNode(SyntaxNode s)
        {
            return s.Ancestors().OfType<ArgumentListSyntax>().FirstOrDefault();
        }
        /// <summary>
        /// Builds the argument list (Name:="text") for a Display-style attribute, escaping quotes
        /// through LiteralStringToken; NewMLNode receives the Name value literal.
        /// </summary>
        public ArgumentListSyntax DisplayAttributeArgumentList( string DisplayName , ref SyntaxNode NewMLNode )
        {
            var SimpleToken = LiteralStringToken(DisplayName);

            var NameNode = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, SimpleToken);


            var NewArg = SyntaxFactory.SimpleArgument(SyntaxFactory.NameColonEquals(SyntaxFactory.IdentifierName("Name")), NameNode);


            var LitteralArgs = SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>()
                                            .Add(NewArg));

            NewMLNode = NameNode;

            return LitteralArgs;
        }
        /// <summary>
        /// Builds (Name:="ResourceName", ResourceType:=GetType(Namespace)), with Name first;
        /// NewMLNode receives the Name literal so the caller can find the resource key.
        /// </summary>
        public ArgumentListSyntax DisplayAttributeArgumentListWithResources( string ResourceName , string NamespaceForNamedResources , ref SyntaxNode NewMLNode )
        {
            var ResStringToken = SyntaxFactory.Literal(ResourceName);

            var ResNode1str = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, ResStringToken);

            var ResNode1 = SyntaxFactory.SimpleArgument(SyntaxFactory.NameColonEquals(SyntaxFactory.IdentifierName("Name")), ResNode1str);

            // ParseTypeName accepts a qualified type name, so the namespace text must be valid VB
            // type syntax for GetType to wrap.
            var T5 = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
            var T7 = SyntaxFactory.GetTypeExpression(T5);
            var ResNode2 = SyntaxFactory.SimpleArgument(SyntaxFactory.NameColonEquals(SyntaxFactory.IdentifierName("ResourceType")), T7);

            var ResParts = SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(ResNode1);
            var MyResourcesArgs = SyntaxFactory.ArgumentList(ResParts.Add(ResNode2));

            NewMLNode = ResNode1str;

            return MyResourcesArgs;
        }
        /// <summary>
        /// Records removal of the ErrorMessageResourceType and ErrorMessageResourceName named
        /// arguments; either one may be absent, and all other arguments stay.
        /// </summary>
        public void RemoveLocalizationFromValidationAttributeArgumentList(SyntaxNode ArgumentListNode ,
                                                                        DocumentEditor RoslynEditor)
        {
            var ListNode = ArgumentListNode as ArgumentListSyntax;

            // Arguments are matched by the text of their Name:= part; positional arguments have no
            // NameColonEquals and never match.
            var NameArg = (ArgumentListNode as ArgumentListSyntax)
                                            .Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceType");
            if( NameArg != null )
            {
                RoslynEditor.RemoveNode(NameArg);
            }
            // This lookup runs on the unedited list, which works because the editor tracks nodes
            // of the original tree until changes are applied.
            var RNameArg = ListNode.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceName");
            if (RNameArg != null)
            {
                RoslynEditor.RemoveNode(RNameArg);
            }
        }
        /// <summary>
        /// Makes a validation attribute point at a resource: an existing ErrorMessageResourceType
        /// or ErrorMessageResourceName value is replaced when it differs, and a missing one is
        /// queued in NewArgs and appended at the end.
        /// </summary>
        public void AddLocalizationToValidationAttributeArgumentList( string ResourceName ,
                                                                    string NamespaceForNamedResources,
                                                                    SyntaxNode ArgumentListNode,
                                                                   DocumentEditor RoslynEditor)
        {
            var ListNode = ArgumentListNode as ArgumentListSyntax;

            var NewArgs = new List<SimpleArgumentSyntax>();

            // The match is cast to SimpleArgumentSyntax so its Expression can be read below.
            var NameArg = ListNode.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceType") as SimpleArgumentSyntax;

            if ( NameArg == null)
            {
                var T5 = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
                var T7 = SyntaxFactory.GetTypeExpression(T5);

                var ErrorMessageResourceType = SyntaxFactory.SimpleArgument(SyntaxFactory.NameColonEquals(SyntaxFactory.IdentifierName("ErrorMessageResourceType")), T7)
                                                            .WithAdditionalAnnotations(Formatter.Annotation);

                NewArgs.Add(ErrorMessageResourceType);
            }
            else
            {
                // An existing ResourceType argument is expected to hold a GetType expression; only
                // that expression is replaced, so the argument name and its trivia stay.
                var TE = NameArg.Expression as GetTypeExpressionSyntax;

                // The comparison is on source text, so My.Resources.Strings and Resources.Strings
                // count as different and trigger a replacement.
                if (TE.Type.ToString() != NamespaceForNamedResources )
                {
                    var T5 = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
                    var NewTypeExpression = SyntaxFactory.GetTypeExpression(T5);

                    RoslynEditor.ReplaceNode(TE,NewTypeExpression);
                }
            }

            var ResNameArg = ListNode.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceName") as SimpleArgumentSyntax;

            if (ResNameArg == null)
            {
                var ErrorMessageResourceName = SyntaxFactory.SimpleArgument(SyntaxFactory.NameColonEquals(SyntaxFactory.IdentifierName("ErrorMessageResourceName")),
                                                                     SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression,
                                                                                                    SyntaxFactory.Literal(ResourceName)))
                                                                     .WithAdditionalAnnotations(Formatter.Annotation);

                NewArgs.Add(ErrorMessageResourceName);
            }
            else
            {
                var LE = ResNameArg.Expression as LiteralExpressionSyntax;

                // ValueText is the unquoted value, so "Title" in source matches a ResourceName of
                // Title and leaves the node unchanged.
                if( LE.Token.ValueText != ResourceName )
                {
                    var RSLiteralToken = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression,SyntaxFactory.Literal(ResourceName));

                    RoslynEditor.ReplaceNode(LE,RSLiteralToken);
                }

            }
            // Appending uses the callback form of ReplaceNode so that CurrentNode already holds
            // the replacements recorded above; rebuilding from the original list would discard
            // them.
            if( NewArgs.Count > 0 )
            {
                var ArgsSep = SyntaxFactory.SeparatedList<ArgumentSyntax>();

                // Existing arguments keep their order, followed by the new ones, with
                // ErrorMessageResourceType before ErrorMessageResourceName when both are added.
                RoslynEditor.ReplaceNode(ArgumentListNode, (CurrentNode, Generator) =>
                    SyntaxFactory.ArgumentList(ArgsSep.AddRange(((ArgumentListSyntax)CurrentNode).Arguments).AddRange(NewArgs)));
            }
        }

        /// <summary>
        /// Creates AttributeName("Text") with one positional string argument; NewMLNode is that
        /// literal. The Formatter annotation marks the attribute for layout when the document is
        /// formatted.
        /// </summary>
        public SyntaxNode  Original_Attribute_Node(string AttributeName, string Text , ref SyntaxNode NewMLNode  )
        {
            var StringLiteral = SyntaxFactory.LiteralExpression( SyntaxKind.StringLiteralExpression, SyntaxFactory.Literal(Text));
            var Arg = SyntaxFactory.SimpleArgument(StringLiteral);
            var ArgList = SyntaxFactory.ArgumentList( SyntaxFactory.SeparatedList<ArgumentSyntax>().Add( Arg ));
            var Attribute = SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                                         .WithArgumentList( ArgList )
                                         .WithAdditionalAnnotations(Formatter.Annotation);

            NewMLNode = StringLiteral;

            return Attribute;
        }
        /// <summary>
        /// Creates AttributeName(StringID, "Text"), whose argument order matches the (Integer,
        /// String) constructor generated by Get_AttributeClass_MLString.
        /// </summary>
        public SyntaxNode ml_Attribute_Node(string AttributeName, int StringID , string Text , ref SyntaxNode NewMLNode   )
        {
            var StrIDLiteral = SyntaxFactory.SimpleArgument(SyntaxFactory.LiteralExpression(SyntaxKind.NumericLiteralExpression, SyntaxFactory.Literal(StringID)));

            var StringLiteral = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, SyntaxFactory.Literal(Text));

            var Arg = SyntaxFactory.SimpleArgument(StringLiteral);

            var Args = SyntaxFactory.SeparatedList<ArgumentSyntax>();

            var ArgList = SyntaxFactory.ArgumentList(Args.Add(StrIDLiteral).Add(Arg));

            var Attribute = SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                                         .WithArgumentList(ArgList)
                                         .WithAdditionalAnnotations(Formatter.Annotation);
            NewMLNode = StringLiteral;

            return Attribute;
        }
        /// <summary>
        /// Creates AttributeName("ResourceName"), matching the single String constructor generated
        /// by Get_AttributeClass_Resource.
        /// </summary>
        public SyntaxNode ma_Attribute_Node(string AttributeName, string ResourceName , ref SyntaxNode NewMLNode  )
        {
            var NewResourceName = SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, SyntaxFactory.Literal(ResourceName));

            var Arg = SyntaxFactory.SimpleArgument(NewResourceName);

            var ArgList = SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(Arg));

            var Attribute = SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                                         .WithArgumentList(ArgList)
                                         .WithAdditionalAnnotations(Formatter.Annotation);

            NewMLNode = NewResourceName;

            return Attribute;
        }
        /// <summary>
        /// Rebuilds an attribute list with one attribute swapped for another while keeping the old
        /// list's trivia.
        /// </summary>
        public SyntaxNode AttributeListWithReplace( SyntaxNode AttributeListNode , SyntaxNode OldAttribute , SyntaxNode NewAttribute)
        {
            var OldAttList = AttributeListNode as AttributeListSyntax;

            var OldAttributeV = OldAttribute as AttributeSyntax;
            var NewAttributeV = NewAttribute as AttributeSyntax;

            var NewAttList = SyntaxFactory.SeparatedList<AttributeSyntax>();

            foreach (var item in OldAttList.Attributes)
            {
                // Matching is by reference, so OldAttribute must be a node taken from this same
                // list; otherwise every attribute is copied unchanged.
                if ( item == OldAttributeV )
                {
                    NewAttList = NewAttList.Add(NewAttributeV);
                }
                else
                {
                    NewAttList = NewAttList.Add(item);
                }
            }
            var NewList = SyntaxFactory.AttributeList(NewAttList).WithTriviaFrom(OldAttList).WithAdditionalAnnotations(Formatter.Annotation); 

            return NewList;
        }
        /// <summary>
        /// Parses the text as a VB compilation unit and returns the first expression in document
        /// order, which is the outermost one; the result is null when the text contains no
        /// expression.
        /// </summary>
        public SyntaxNode ParseAndGetRoot(string NewStatement)
        {
            var ParseTree = VisualBasicSyntaxTree.ParseText(NewStatement);

            return ParseTree.GetRoot().DescendantNodes().OfType<ExpressionSyntax>().FirstOrDefault();
        }
        /// <summary>
        /// Rewrites an interpolated string as String.Format(newFormat, expr1, expr2, ...); $"Hi
        /// {name}, {n:N2}" gives String.Format(NewFormatString, name, n). Alignment and format
        /// clauses are not carried over, so NewFormatString must hold its own {0}, {1}
        /// placeholders. FormatStringNode receives the new format literal.
        /// </summary>
        public SyntaxNode ConvertInterpolation( SyntaxNode InterpolationNode , string NewFormatString , out SyntaxNode FormatStringNode )
        {
            ExpressionSyntax MlStringNode = LiteralStringNode(NewFormatString);

            FormatStringNode = MlStringNode;

            var Args = SyntaxFactory.SeparatedList<ArgumentSyntax>();

            Args = Args.Add(SyntaxFactory.SimpleArgument (MlStringNode) );

            // DescendantNodes yields every interpolation below the node in document order, so the
            // argument order matches the placeholder numbering.
            foreach (var item in InterpolationNode.DescendantNodes().OfType<InterpolationSyntax>() )
            {
                Args = Args.Add( SyntaxFactory.SimpleArgument( item.Expression ));
            }
            var B1 = SyntaxFactory.ArgumentList(Args);

            var _StaticFormat = SyntaxFactory.MemberAccessExpression(SyntaxKind.SimpleMemberAccessExpression, SyntaxFactory.IdentifierName("String"), SyntaxFactory.Token(SyntaxKind.DotToken), SyntaxFactory.IdentifierName("Format"));

            var _FormatInvocCS = SyntaxFactory.InvocationExpression(_StaticFormat, B1);

            return _FormatInvocCS;
        }
        /// <summary>
        /// Same rewrite as ConvertInterpolation, but it takes a format expression that is already
        /// built, such as an ml_string call; a node that is not an ExpressionSyntax becomes a null
        /// argument expression.
        /// </summary>
        public SyntaxNode ConvertInterpolationPartTwo(SyntaxNode InterpolationNode , SyntaxNode NewFormatNode)
        {
            var Args = SyntaxFactory.SeparatedList<ArgumentSyntax>();

            Args = Args.Add(SyntaxFactory.SimpleArgument(NewFormatNode as ExpressionSyntax));

            foreach (var item in InterpolationNode.DescendantNodes().OfType<InterpolationSyntax>())
            {
                Args = Args.Add(SyntaxFactory.SimpleArgument(item.Expression));
            }
            var B1 = SyntaxFactory.ArgumentList(Args);

            var _StaticFormat = SyntaxFactory.MemberAccessExpression(SyntaxKind.SimpleMemberAccessExpression, SyntaxFactory.IdentifierName("String"), SyntaxFactory.Token(SyntaxKind.DotToken), SyntaxFactory.IdentifierName("Format"));

            var _FormatInvocCS = SyntaxFactory.InvocationExpression(_StaticFormat, B1);

            return _FormatInvocCS;
        }

        public bool IsArgumentSyntax(SyntaxNode node)
        {
            return (node as ArgumentSyntax != null);
        }
        public bool IsLiteralExpressionSyntax(SyntaxNode node)
        {
            return (node as LiteralExpressionSyntax != null);
        }
        public bool IsStringLiteralSyntax(SyntaxNode node)
        {
            // Both the node's type and its kind are checked, so numeric, boolean or Nothing
            // literals return false.
            return (node as LiteralExpressionSyntax != null) && node.IsKind(SyntaxKind.StringLiteralExpression);
        }
        /// <summary>
        /// Accepts literals, member accesses and invocations, and nothing else.
        /// </summary>
        public bool IsOnWhiteList(SyntaxNode node)
        {
            return (node as LiteralExpressionSyntax != null) ||
                   (node as MemberAccessExpressionSyntax != null) ||
                   (node as InvocationExpressionSyntax != null);
        }
        /// <summary>
        /// Searches the project's documents in order and returns the first class statement (the
        /// Class Name line, not the whole block) whose identifier equals ClassName; C# string
        /// equality is case-sensitive here, and the result is null when no document matches.
        /// </summary>
        public async Task<SyntaxNode> FindClassInProject(Microsoft.CodeAnalysis.Project RoslynProject , string ClassName )
        {
            var docs = RoslynProject.Documents;

            foreach (var doc in docs)
            {
                var DocNode = await doc.GetSyntaxTreeAsync();
                var RootNode = DocNode.GetRoot();

                var ClassStatementNode = RootNode.DescendantNodes().OfType<ClassStatementSyntax>().Where(x => x.Identifier.ToString() == ClassName).FirstOrDefault();

                if( ClassStatementNode != null )
                {
                    return ClassStatementNode;
                }
            }
            return null;
        }
        /// <summary>
        /// Inserts NewNode after the last top-level node of the editor's original document; Last
        /// throws when the root has no child nodes.
        /// </summary>
        public async Task InsertAtEndOfModule(Microsoft.CodeAnalysis.Editing.DocumentEditor RoslyinDocEditor, Microsoft.CodeAnalysis.SyntaxNode NewNode)
        {
            // The tree comes from OriginalDocument because the editor accepts only nodes from the
            // tree it was created for.
            var ParentTree = await RoslyinDocEditor.OriginalDocument.GetSyntaxTreeAsync();

            var ParentRoot = ParentTree.GetRoot();

            RoslyinDocEditor.InsertAfter(ParentRoot.ChildNodes().Last(), NewNode);
        }
        /// <summary>
        /// Returns the first top-level member of the parsed compilation unit, which is the class
        /// block for the templates below, or null when the code declares none.
        /// </summary>
        public async Task<SyntaxNode> ParseAndGetRootAsync(string Code)
        {
            var ParseTree = VisualBasicSyntaxTree.ParseText(Code);

            var Root = await ParseTree.GetRootAsync() as CompilationUnitSyntax;

            return Root.Members.FirstOrDefault();
        }
        /// <summary>
        /// Generates a Friend attribute subclass whose constructor takes (StringID, text) and
        /// passes ml_string(StringID, text) to the base constructor; NewName and BaseName are
        /// inserted as raw text, so both must be valid VB names.
        /// </summary>
        public async Task<SyntaxNode> Get_AttributeClass_MLString(string NewName, string BaseName)
        {
            var AttributeClass = @"
Friend Class " + NewName + @"
  Inherits " + BaseName + @"
  Sub New ( ByVal StringID As Integer, ByVal text As String )
    MyBase.New ( ml_string ( StringID, text ) )
  End Sub
End Class
";
            return await ParseAndGetRootAsync(AttributeClass);
        }
        /// <summary>
        /// Generates a Friend attribute subclass whose constructor takes a resource name and passes
        /// the string loaded from My.Resources.ResourceManager to the base constructor.
        /// </summary>
        public async Task<SyntaxNode> Get_AttributeClass_Resource(string NewName, string BaseName, string RootNamespace)
        {
            var ResClass = @"
Friend Class " + NewName + @"
  Inherits " + BaseName + @"
  Sub New ( ByVal ResourceName As String )
    MyBase.New ( My.Resources.ResourceManager.GetString(ResourceName) )
  End Sub
End Class
";
            return await ParseAndGetRootAsync(ResClass);
        }

    }

}
