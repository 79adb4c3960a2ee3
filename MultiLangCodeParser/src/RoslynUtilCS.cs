/*
 * Builds and edits C# syntax with Roslyn for a tool that rewrites string literals into localized
 * forms. Those forms are ml.ml_string(id, text) and ml.GetString(key) calls, indexer lookups on a
 * localizer field, resource-backed attribute arguments, and String.Format calls that replace
 * interpolated strings. Most methods are factories over SyntaxFactory that return new, detached
 * nodes, and several also pass back, through a ref or out parameter, the string literal node they
 * built so the caller can track the text. The methods that change an existing document do not edit
 * trees directly; they queue changes on a caller-supplied DocumentEditor, and the caller must take
 * the changed document from that editor afterward. The rest are lookups: walking ancestors to an
 * enclosing attribute, finding a class by name across a project, and parsing code snippets into
 * nodes.
 */
using System ;
using System.Collections.Generic ;
using System.Linq ;
using System.Text ;
using Microsoft.CodeAnalysis ;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax ;
using Microsoft.CodeAnalysis.Formatting ;
using MultiLangCommon ;
using MultiLangCodeParser ;
using Microsoft.CodeAnalysis.Editing ;
using CSharp = Microsoft.CodeAnalysis.CSharp ;

namespace MultiLangCodeParser
{

    public partial class RoslynUtilCS
    {

        /// <summary>
        /// Escapes the text for C# in regular or verbatim mode through EscapeUtil, then wraps it in
        /// "..." or @"..." quotes. For example, with IsVerbatim true and escaped text x, esc is
        /// @"x" including the quotes.
        /// </summary>
        public SyntaxToken LiteralStringToken ( string UnescapedText , bool IsVerbatim )
        {
            string escapedText = EscapeUtil.Escape ( UnescapedText , enumProgrammingLanguage.clCSharp , IsVerbatim ) ;
            string esc = IsVerbatim ? "@\"" + escapedText + "\"" : "\"" + escapedText + "\"" ;
            // The two-string Literal overload takes the printed source text and the value
            // separately. The token prints as esc, while its ValueText stays the unescaped input,
            // so later comparisons against ValueText see the original text.
            SyntaxToken u = CSharp.SyntaxFactory.Literal ( esc , UnescapedText ) ;
            return u ;
        }

        /// <summary>
        /// Wraps the token from LiteralStringToken in a string literal expression, so escaping and
        /// verbatim mode follow the same rules as the other builders here.
        /// </summary>
        public ExpressionSyntax LiteralStringNode ( string UnescapedText , bool IsVerbatim )
        {
            SyntaxToken u = LiteralStringToken ( UnescapedText , IsVerbatim ) ;
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , u ) ;
            return ees ;
        }

        /// <summary>
        /// Builds the call ml.ml_string(StringID, "text"). For example, StringID 42 and text Hello
        /// give ml.ml_string(42, "Hello"). NewMLNode is set to the string literal expression built
        /// for the text argument, not to the whole invocation.
        /// </summary>
        public ExpressionSyntax MlStringNode ( int StringID , string UnescapedText , bool IsVerbatim , ref SyntaxNode NewMLNode )
        {
            SyntaxToken u = LiteralStringToken ( UnescapedText , IsVerbatim ) ;
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , u ) ;
            // The int overload of Literal yields a numeric token, so the id prints as a bare
            // number such as 42 rather than as a string.
            Microsoft.CodeAnalysis.CSharp.Syntax.ArgumentSyntax asid = CSharp.SyntaxFactory.Argument ( CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.NumericLiteralExpression , CSharp.SyntaxFactory.Literal ( StringID ) ) ) ;
            Microsoft.CodeAnalysis.CSharp.Syntax.ArgumentSyntax asstr = CSharp.SyntaxFactory.Argument ( ees ) ;

            SeparatedSyntaxList<Microsoft.CodeAnalysis.CSharp.Syntax.ArgumentSyntax> argslist = CSharp.SyntaxFactory.SeparatedList<Microsoft.CodeAnalysis.CSharp.Syntax.ArgumentSyntax> ( ) ;
            // SeparatedSyntaxList is immutable, so each Add returns a new list that must be
            // reassigned. The id goes first and the text second, the order that ml.ml_string is
            // called with.
            argslist = argslist.Add ( asid ) .Add ( asstr ) ;

            Microsoft.CodeAnalysis.CSharp.Syntax.InvocationExpressionSyntax ies = CSharp.SyntaxFactory.InvocationExpression ( CSharp.SyntaxFactory.MemberAccessExpression ( SyntaxKind.SimpleMemberAccessExpression , CSharp.SyntaxFactory.IdentifierName ( "ml" ) , CSharp.SyntaxFactory.IdentifierName ( "ml_string" ) ) , CSharp.SyntaxFactory.ArgumentList ( argslist ) ) ;
            NewMLNode = ees ;

            return ies ;
        }

        /// <summary>
        /// Splits a dotted path and folds it left into member accesses. For example, "a.b.c" yields
        /// the name a, then a.b, then (a.b).c. A name with no dot yields a single IdentifierName.
        /// </summary>
        public ExpressionSyntax DottedExpression ( string Expression )
        {
            ExpressionSyntax u = null ;

            foreach ( string s in Expression.Split ( new char [] { '.' } ) )
            {
                // u is null only on the first segment, which becomes the leftmost name. Split
                // returns at least one element, so a non-null input always gives a non-null
                // result.
                if ( u == null )
                {
                    u = CSharp.SyntaxFactory.IdentifierName ( s ) ;
                }
                else
                {
                    u = CSharp.SyntaxFactory.MemberAccessExpression ( SyntaxKind.SimpleMemberAccessExpression , u , CSharp.SyntaxFactory.IdentifierName ( s ) ) ;
                }
            }

            return u ;
        }

        /// <summary>
        /// Builds ml.GetString("key") with every dot in the resource name turned into a slash. For
        /// example, "Page.Title" becomes ml.GetString("Page/Title").
        /// </summary>
        public ExpressionSyntax WinStoreResourceExpression ( string ResourceName )
        {
            string resourceKey = ResourceName.Replace ( '.' , '/' ) ;
            // The single-string Literal overload produces its own quoted and escaped token text
            // from the value.
            SyntaxToken esc = CSharp.SyntaxFactory.Literal ( resourceKey ) ;
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , esc ) ;
            ArgumentSyntax agcs = CSharp.SyntaxFactory.Argument ( ees ) ;
            SeparatedSyntaxList<ArgumentSyntax> ssl = CSharp.SyntaxFactory.SeparatedList<ArgumentSyntax> ( ) ;

            ssl = ssl.Add ( agcs ) ;

            InvocationExpressionSyntax ies = CSharp.SyntaxFactory.InvocationExpression ( CSharp.SyntaxFactory.MemberAccessExpression ( SyntaxKind.SimpleMemberAccessExpression , CSharp.SyntaxFactory.IdentifierName ( "ml" ) , CSharp.SyntaxFactory.IdentifierName ( "GetString" ) ) , CSharp.SyntaxFactory.ArgumentList ( ssl ) ) ;

            return ies ;
        }

        /// <summary>
        /// Builds an indexer lookup such as _localizer["Save"] from the variable name and the text.
        /// The text is quoted and escaped by Literal(string).
        /// </summary>
        public SyntaxNode LocalizerExpression ( string LocalizerVariableName , string Text )
        {
            return CSharp.SyntaxFactory.ElementAccessExpression ( CSharp.SyntaxFactory.IdentifierName ( LocalizerVariableName ) ,
                                                                  CSharp.SyntaxFactory.BracketedArgumentList ( CSharp.SyntaxFactory.SeparatedList<ArgumentSyntax> ( )
                                                                  .Add ( CSharp.SyntaxFactory.Argument ( CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression ,
                                                                                                                                                  CSharp.SyntaxFactory.Literal ( Text ) ) ) ) ) ) ;
        }

        /// <summary>
        /// Parses the namespace into a name, normalizes the directive with four-space indentation
        /// and CRLF, then sets its trailing trivia to a single line feed. That line feed ends the
        /// directive's own line when it is inserted before an existing using.
        /// </summary>
        public UsingDirectiveSyntax UsingStatement ( string namespaceName )
        {
            return CSharp.SyntaxFactory.UsingDirective ( CSharp.SyntaxFactory.ParseName ( namespaceName ) ).NormalizeWhitespace ( "    " , "\r\n" , false ).WithTrailingTrivia ( LineFeedSyntax ( ) ) ;

        }

        /// <summary>
        /// Builds the generic type IStringLocalizer&lt;className&gt;, which is shared by the field
        /// and constructor-parameter builders below.
        /// </summary>
        public TypeSyntax LocalizerType ( string className )
        {
            TypeSyntax u = CSharp.SyntaxFactory.IdentifierName ( CSharp.SyntaxFactory.Identifier ( className ) ) ;
            SeparatedSyntaxList<TypeSyntax> tlist = CSharp.SyntaxFactory.SeparatedList<TypeSyntax> ( ).Add ( u ) ;

            return CSharp.SyntaxFactory.GenericName ( CSharp.SyntaxFactory.Identifier ( "IStringLocalizer" ) ,
                                              CSharp.SyntaxFactory.TypeArgumentList ( tlist ) ) ;
        }

        /// <summary>
        /// Declares private readonly IStringLocalizer&lt;className&gt; _localizer; with a fixed
        /// field name. LocalizerAsignment assigns to that same name.
        /// </summary>
        public FieldDeclarationSyntax LocalizerVariable ( string className )
        {
            TypeSyntax genericName = LocalizerType ( className ) ;

            return CSharp.SyntaxFactory.FieldDeclaration ( CSharp.SyntaxFactory.VariableDeclaration ( genericName ).AddVariables ( CSharp.SyntaxFactory.VariableDeclarator ( "_localizer" ) ) )
                            .AddModifiers ( CSharp.SyntaxFactory.Token ( SyntaxKind.PrivateKeyword ) , CSharp.SyntaxFactory.Token ( SyntaxKind.ReadOnlyKeyword ) ) ;
        }

        /// <summary>
        /// Declares the parameter localizer with the IStringLocalizer&lt;className&gt; type. Its
        /// name matches the right-hand side used by LocalizerAsignment.
        /// </summary>
        public ParameterSyntax LocalizerParameter ( string className )
        {
            TypeSyntax genericName = LocalizerType ( className ) ;

            return CSharp.SyntaxFactory.Parameter ( CSharp.SyntaxFactory.Identifier ( "localizer" ) )
                            .WithType ( genericName ) ;
        }

        /// <summary>
        /// Both sides are single identifiers; neither text is split on dots the way
        /// DottedExpression splits its input.
        /// </summary>
        public ExpressionStatementSyntax SimpleAsignment ( string lhs , string rhs )
        {
            return CSharp.SyntaxFactory.ExpressionStatement ( CSharp.SyntaxFactory.AssignmentExpression ( SyntaxKind.SimpleAssignmentExpression ,
                                                                                                          CSharp.SyntaxFactory.IdentifierName ( lhs ) ,
                                                                                                          CSharp.SyntaxFactory.IdentifierName ( rhs ) ) ) ;
        }

        /// <summary>
        /// Pairs the field from LocalizerVariable with the parameter from LocalizerParameter,
        /// giving _localizer = localizer;.
        /// </summary>
        public ExpressionStatementSyntax LocalizerAsignment ( )
        {
            return SimpleAsignment ( "_localizer" , "localizer" ) ;
        }

        /// <summary>
        /// Wraps one statement in braces, for example to turn a lone statement into a method or
        /// constructor body.
        /// </summary>
        public BlockSyntax PutItInABlock ( StatementSyntax s )
        {
            return CSharp.SyntaxFactory.Block ( s ) ;
        }

        /// <summary>
        /// Returns a single "\n" whitespace trivia, which UsingStatement uses as the line end after
        /// a generated directive.
        /// </summary>
        public SyntaxTrivia LineFeedSyntax ( )
        {
            return CSharp.SyntaxFactory.Whitespace ( "\n" ) ;
        }

        /// <summary>
        /// className is used both as the constructor name and as the localizer's type argument, so
        /// it must equal the enclosing class name for the constructor to compile. The field it
        /// assigns comes from LocalizerVariable.
        /// </summary>
        public ConstructorDeclarationSyntax ControllerConstructor ( string className )
        {
            SeparatedSyntaxList<ParameterSyntax> pslist = CSharp.SyntaxFactory.SeparatedList<ParameterSyntax> ( ).Add ( LocalizerParameter ( className ) ) ;

            // Produces public className(IStringLocalizer<className> localizer) { _localizer = localizer;
            // }.
            return CSharp.SyntaxFactory.ConstructorDeclaration ( className ).AddModifiers ( CSharp.SyntaxFactory.Token ( SyntaxKind.PublicKeyword ) ).WithParameterList ( CSharp.SyntaxFactory.ParameterList ( pslist ) ).WithBody ( CSharp.SyntaxFactory.Block ( LocalizerAsignment ( ) ) ) ;
        }

        /// <summary>
        /// Returns NoneRequired when some using directive already names the namespace. Otherwise it
        /// queues a new directive before the first using and returns OK, or returns Failed when the
        /// compilation unit has no top-level using.
        /// </summary>
        public async System.Threading.Tasks.Task<NamespaceUpdateStatus> CheckForUsingNamespaceAsync ( string namespaceName , Microsoft.CodeAnalysis.Document RoslynDoc , DocumentEditor RoslynEditor )
        {
            SyntaxTree tree = await RoslynDoc.GetSyntaxTreeAsync ( ) ;
            SyntaxNode Root = tree.GetRoot ( ) ;
            SemanticModel semanticModel = await RoslynDoc.GetSemanticModelAsync ( ) ;
            bool found = false ;

            // Compares the directive's name as text, for example "System.Linq" or "MultiLang".
            foreach ( UsingDirectiveSyntax usingStatement in Root.DescendantNodes ( ) . OfType<UsingDirectiveSyntax> ( ) )
            {
                // DescendantNodes also reaches usings nested inside namespace blocks. For an alias
                // directive, using X = A.B;, the alias sits in NameEquals rather than in a
                // NameSyntax child, so it is the target A.B that gets compared.
                foreach ( NameSyntax aliasStatement in usingStatement.ChildNodes ( ) . OfType<NameSyntax> ( ) )
                {
                    if ( aliasStatement.ToString ( ) == namespaceName )
                    {
                        found = true ;
                        // The break only leaves the inner loop; the outer loop keeps going, but
                        // found stays true.
                        break ;
                    }
                }
            }

            if ( found ) return NamespaceUpdateStatus.NoneRequired ;

            UsingDirectiveSyntax ads = UsingStatement ( namespaceName ) ;
            CompilationUnitSyntax cu = Root as CompilationUnitSyntax ;
            // With no using directive there is no anchor, so Failed is returned;
            // AddFirstUsingNamespace handles that case.
            if ( cu.Usings.Count == 0 ) return NamespaceUpdateStatus.Failed ;
            // Only top-level usings are considered here. The new directive goes ahead of all of
            // them, so the list is not kept in sorted order. The insertion is only queued until
            // the editor's changed document is taken.
            RoslynEditor.InsertBefore ( cu.Usings.First ( ) , ads ) ;
            return NamespaceUpdateStatus.OK ;

        }

        //
        // look for attribute, attribute argument list, added functions
        // 

        public SyntaxNode ContainingAttributeNode ( SyntaxNode s )
        {
            // Ancestors(true) includes s itself, so passing an attribute node returns that node.
            // The result is null when s is not inside any attribute.
            return s.Ancestors ( true ) .OfType<AttributeSyntax> ( ) . FirstOrDefault ( ) ;
        }

        /// <summary>
        /// Works like ContainingAttributeNode but stops at the nearest bracketed attribute list,
        /// which may hold several attributes.
        /// </summary>
        public SyntaxNode ContainingAttributeListNode ( SyntaxNode s )
        {
            return s.Ancestors ( true ) .OfType<AttributeListSyntax> ( ) . FirstOrDefault ( ) ;

        }

        /// <summary>
        /// Returns the nearest parenthesized argument list of an attribute, or null. A node inside
        /// the attribute's name, outside the parentheses, gets null.
        /// </summary>
        public SyntaxNode ContainingAttributeArgumentListNode ( SyntaxNode s )
        {
            return s.Ancestors ( true ) .OfType<AttributeArgumentListSyntax> ( ) . FirstOrDefault ( ) ;

        }

        /// <summary>
        /// Builds the argument list (Name = "text"), as used by an attribute such as Display. The
        /// literal goes through LiteralStringToken so verbatim mode is kept, and NewMLNode receives
        /// that literal.
        /// </summary>
        public AttributeArgumentListSyntax DisplayAttributeArgumentList ( string DisplayName , bool IsVerbatim , ref SyntaxNode NewMLNode )
        {
            SyntaxToken esc = LiteralStringToken ( DisplayName , IsVerbatim ) ;
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , esc ) ;


            SeparatedSyntaxList<AttributeArgumentSyntax> aalist = CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ) ;
            // The arguments are the name-equals part, then a null name-colon part, then the value
            // expression.
            AttributeArgumentSyntax n = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.NameEquals ( CSharp.SyntaxFactory.IdentifierName ( "Name" ) ) , null , ees ) ;
            aalist = aalist.Add ( n ) ;

            AttributeArgumentListSyntax aals = CSharp.SyntaxFactory.AttributeArgumentList ( aalist ) ;
            NewMLNode = ees ;

            return aals ;
        }

        /// <summary>
        /// Builds (Name = "Key", ResourceType = typeof(T)), where T is NamespaceForNamedResources
        /// parsed as a type name. For example, "App.Resources" gives typeof(App.Resources). The
        /// resource name is a plain literal and does not pass through EscapeUtil.
        /// </summary>
        public AttributeArgumentListSyntax DisplayAttributeArgumentListWithResources ( string ResourceName , string NamespaceForNamedResources , ref SyntaxNode NewMLNode )
        {
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , CSharp.SyntaxFactory.Literal ( ResourceName ) ) ;
            AttributeArgumentSyntax n = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.NameEquals ( CSharp.SyntaxFactory.IdentifierName ( "Name" ) ) , null , ees ) ;
            AttributeArgumentSyntax r = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.NameEquals ( CSharp.SyntaxFactory.IdentifierName ( "ResourceType" ) ) , null , CSharp.SyntaxFactory.TypeOfExpression ( CSharp.SyntaxFactory.ParseTypeName ( NamespaceForNamedResources ) ) ) ;
            SeparatedSyntaxList<AttributeArgumentSyntax> aalist1 = CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ) ;
            aalist1 = aalist1.Add ( n ) ;

            AttributeArgumentListSyntax aals = CSharp.SyntaxFactory.AttributeArgumentList ( aalist1.Add ( r ) ) ;
            NewMLNode = ees ;
            return aals ;
        }

        /// <summary>
        /// Queues removal of the named arguments ErrorMessageResourceType and
        /// ErrorMessageResourceName when they are present and leaves every other argument as it
        /// was. ArgumentListNode must be an AttributeArgumentListSyntax; otherwise the cast yields
        /// null and the lookup throws.
        /// </summary>
        public void RemoveLocalizationFromValidationAttributeArgumentList ( SyntaxNode ArgumentListNode , DocumentEditor RoslynEditor )
        {
            AttributeArgumentListSyntax aals = ArgumentListNode as AttributeArgumentListSyntax ;

            // Arguments are matched by the text of their name-equals identifier. Positional
            // arguments have no NameEquals, so the null-conditional chain makes them compare as
            // null and they are skipped.
            AttributeArgumentSyntax r = ( ArgumentListNode as AttributeArgumentListSyntax ) .Arguments.FirstOrDefault ( ( AttributeArgumentSyntax x ) => x.NameEquals?.Name?.ToString ( ) == "ErrorMessageResourceType" ) ;

            if ( r != null )
            {
                RoslynEditor.RemoveNode ( r ) ;
            }

            AttributeArgumentSyntax n = aals.Arguments.FirstOrDefault ( ( AttributeArgumentSyntax x ) => x.NameEquals?.Name?.ToString ( ) == "ErrorMessageResourceName" ) ;

            if ( n != null )
            {
                RoslynEditor.RemoveNode ( n ) ;
            }
        }

        /// <summary>
        /// Makes both ErrorMessageResourceType and ErrorMessageResourceName present and holding the
        /// given values. Existing arguments whose values differ get their values replaced; missing
        /// ones are collected and appended. For example, (ErrorMessage = "x") with ResourceName
        /// "Req" and type R becomes (ErrorMessage = "x", ErrorMessageResourceType = typeof(R),
        /// ErrorMessageResourceName = "Req").
        /// </summary>
        public void AddLocalizationToValidationAttributeArgumentList ( string ResourceName , string NamespaceForNamedResources , SyntaxNode ArgumentListNode , DocumentEditor RoslynEditor )
        {
            AttributeArgumentListSyntax aals = ArgumentListNode as AttributeArgumentListSyntax ;
            List<AttributeArgumentSyntax> aaslist = new List<AttributeArgumentSyntax> ( ) ;

            AttributeArgumentSyntax r = ( aals.Arguments.FirstOrDefault ( ( AttributeArgumentSyntax x ) => x.NameEquals?.Name?.ToString ( ) == "ErrorMessageResourceType" ) ) ;

            if ( r == null )
            {
                // Formatter.Annotation marks the new argument so that a later Formatter pass over
                // annotated nodes lays out its spacing.
                AttributeArgumentSyntax rarg = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.NameEquals ( CSharp.SyntaxFactory.IdentifierName ( "ErrorMessageResourceType" ) ) , null , CSharp.SyntaxFactory.TypeOfExpression ( CSharp.SyntaxFactory.ParseTypeName ( NamespaceForNamedResources ) ) ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;
                aaslist.Add ( rarg ) ;
            }
            else
            {
                // An existing ErrorMessageResourceType value is expected to be a typeof
                // expression; any other form makes tofs null, and reading tofs.Type throws.
                TypeOfExpressionSyntax tofs = r.Expression as TypeOfExpressionSyntax ;
                // The type is compared as text, so a spelling such as global::R counts as
                // different from R and gets replaced.
                if ( tofs.Type.ToString ( ) != NamespaceForNamedResources )
                {
                    TypeOfExpressionSyntax newNode = CSharp.SyntaxFactory.TypeOfExpression ( CSharp.SyntaxFactory.ParseTypeName ( NamespaceForNamedResources ) ) ;
                    RoslynEditor.ReplaceNode ( tofs , newNode ) ;
                }

            }

            AttributeArgumentSyntax n = aals.Arguments.FirstOrDefault ( ( AttributeArgumentSyntax x ) => x.NameEquals?.Name?.ToString ( ) == "ErrorMessageResourceName" ) ;

            if ( n == null )
            {
                AttributeArgumentSyntax narg = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.NameEquals ( CSharp.SyntaxFactory.IdentifierName ( "ErrorMessageResourceName" ) ) , null , CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression ,
                                                                                            CSharp.SyntaxFactory.Literal ( ResourceName ) ) ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;
                aaslist.Add ( narg ) ;
            }
            else
            {
                // An existing ErrorMessageResourceName value is expected to be a literal.
                // Comparing ValueText ignores differences in escaping or verbatim form.
                LiteralExpressionSyntax les = n.Expression as LiteralExpressionSyntax ;

                if ( les.Token.ValueText != ResourceName )
                {
                    LiteralExpressionSyntax newRN = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression ,
                                                                                            CSharp.SyntaxFactory.Literal ( ResourceName ) ) ;
                    RoslynEditor.ReplaceNode ( les , newRN ) ;
                }
            }

            // The list itself is rewritten only when an argument was missing; value replacements
            // alone are already queued on the nodes inside it.
            if ( aaslist.Count > 0 )
            {
                // Starts an empty list that receives the current arguments first and then the new
                // ones, so the new arguments end up last.
                SeparatedSyntaxList<AttributeArgumentSyntax> aalist = CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ) ;

                // Rebuilt from the list's current form, so an argument replaced in place above keeps
                // its new value.
                RoslynEditor.ReplaceNode ( ArgumentListNode , ( current , generator ) => CSharp.SyntaxFactory.AttributeArgumentList ( aalist.AddRange ( ( ( AttributeArgumentListSyntax ) current ).Arguments ).AddRange ( aaslist ) ) ) ;
            }
        }

        //
        // attribute replacement scenario #1.  The original was one/two words long and therefore doesn't have attribute localization, but we
        // want to add it
        //
        public SyntaxNode Original_Attribute_Node ( string AttributeName , string Text , bool IsVerbatim , ref SyntaxNode NewMLNode )
        {
            // Builds AttributeName("Text") with one positional argument. For example, Description
            // with Hello gives Description("Hello"). The text is quoted by Literal(string), and
            // NewMLNode receives that literal.
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , CSharp.SyntaxFactory.Literal ( Text ) ) ;

            AttributeArgumentSyntax aas = CSharp.SyntaxFactory.AttributeArgument ( ees ) ;

            AttributeArgumentListSyntax aals = CSharp.SyntaxFactory.AttributeArgumentList ( CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ).Add ( aas ) ) ;

            AttributeSyntax atsn = CSharp.SyntaxFactory.Attribute ( CSharp.SyntaxFactory.IdentifierName ( AttributeName ) ,
                                                                    aals ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;
            NewMLNode = ees ;

            return atsn ;

        }

        //
        // attribute replacement scenario #2.  The original was longer than two words, and the code therefore added attribute localization with english text.   We want to 
        // change  it to use the ml_string to get the new version of the attribute text in the language of the user's choosing
        //

        public SyntaxNode ml_Attribute_Node ( string AttributeName , int StringID , string Text , bool IsVerbatim , ref SyntaxNode NewMLNode )
        {
            // Builds AttributeName(StringID, "Text"), such as MyDisplay(42, "Hello"). This matches
            // the (int, string) constructor of the class that Get_AttributeClass_MLStringAsync
            // generates. The text goes through Literal(string) rather than EscapeUtil.
            AttributeArgumentSyntax asid = CSharp.SyntaxFactory.AttributeArgument ( CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.NumericLiteralExpression , CSharp.SyntaxFactory.Literal ( StringID ) ) ) ;

            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , CSharp.SyntaxFactory.Literal ( Text ) ) ;
            AttributeArgumentSyntax asstr = CSharp.SyntaxFactory.AttributeArgument ( ees ) ;

            SeparatedSyntaxList<AttributeArgumentSyntax> aasyntax = CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ) ;
            aasyntax = aasyntax.Add ( asid ) ;
            aasyntax = aasyntax.Add ( asstr ) ;

            AttributeArgumentListSyntax aals = CSharp.SyntaxFactory.AttributeArgumentList ( aasyntax ) ;

            AttributeSyntax atsn = CSharp.SyntaxFactory.Attribute ( CSharp.SyntaxFactory.IdentifierName ( AttributeName ) ,
                                                                    aals ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;
            // NewMLNode receives the text literal, not the id literal or the attribute.
            NewMLNode = ees ;

            return atsn ;
        }
        //
        // Attribute Replacement Scenario #3.   The original attribute node has no localization, and we use a ma resource
        // for localization
        //
        public SyntaxNode ma_Attribute_Node ( string AttributeName , string ResourceName , ref SyntaxNode NewMLNode )
        {
            // Builds AttributeName("ResourceName") with a single string argument. This matches the
            // (string ResourceName) constructor of the class that Get_AttributeClass_ResourceAsync
            // generates.
            LiteralExpressionSyntax ees = CSharp.SyntaxFactory.LiteralExpression ( SyntaxKind.StringLiteralExpression , CSharp.SyntaxFactory.Literal ( ResourceName ) ) ;

            AttributeArgumentSyntax asresource = CSharp.SyntaxFactory.AttributeArgument ( ees ) ;

            AttributeArgumentListSyntax aals = CSharp.SyntaxFactory.AttributeArgumentList ( CSharp.SyntaxFactory.SeparatedList<AttributeArgumentSyntax> ( ).Add ( asresource ) ) ;

            AttributeSyntax atsn = CSharp.SyntaxFactory.Attribute ( CSharp.SyntaxFactory.IdentifierName ( AttributeName ) , aals ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;
            NewMLNode = ees ;
            return atsn ;
        }

        /// <summary>
        /// Rebuilds an attribute list, keeping the order of the attributes, with OldAttribute
        /// swapped for NewAttribute. The old list's leading and trailing trivia are copied over, so
        /// surrounding comments and indentation stay. If OldAttribute is not in the list, an
        /// equivalent list comes back unchanged.
        /// </summary>
        public SyntaxNode AttributeListWithReplace ( SyntaxNode AttributeListNode , SyntaxNode OldAttribute , SyntaxNode NewAttribute )
        {
            AttributeListSyntax aals = AttributeListNode as AttributeListSyntax ;
            AttributeSyntax als = OldAttribute as AttributeSyntax ;
            AttributeSyntax asnew = NewAttribute as AttributeSyntax ;

            SeparatedSyntaxList<AttributeSyntax> attlist = CSharp.SyntaxFactory.SeparatedList<AttributeSyntax> ( ) ;

            foreach ( AttributeSyntax atslist in aals.Attributes )
            {
                // == on syntax nodes compares references, so OldAttribute must be taken from the
                // same tree instance as AttributeListNode to match.
                if ( atslist == als )
                {
                    attlist = attlist.Add ( asnew ) ;
                }
                else
                {
                    attlist = attlist.Add ( atslist ) ;
                }
            }

            return CSharp.SyntaxFactory.AttributeList ( attlist ) . WithTriviaFrom ( aals ) . WithAdditionalAnnotations ( Formatter.Annotation ) ;

        }

        /// <summary>
        /// Parses a snippet as a compilation unit and returns its first expression in document
        /// order, or null if it has none. DescendantNodes walks pre-order, so for "a.b(1);" the
        /// outermost invocation a.b(1) comes before its parts.
        /// </summary>
        public SyntaxNode ParseAndGetRoot ( string NewStatement )
        {
            //
            // parse to create new node
            //
            SyntaxTree newtree = CSharp.CSharpSyntaxTree.ParseText ( NewStatement , ( CSharpParseOptions ) null , "" , null ) ;

            SyntaxNode newroot = newtree.GetRoot ( ) ;

            ExpressionSyntax newExpression = newroot.DescendantNodes ( ) . OfType<ExpressionSyntax> ( ) . FirstOrDefault ( ) ;

            SyntaxNode sn = newroot.DescendantNodes ( ) . FirstOrDefault ( ) ;

            return newExpression ;

        }

        /// <summary>
        /// Turns an interpolated string into String.Format(format, e1, e2, ...). The caller
        /// supplies the format string, and each hole's expression becomes an argument in order. For
        /// example, $"{a} of {b}" with "{0} of {1}" gives String.Format("{0} of {1}", a, b).
        /// FormatStringNode returns the format literal.
        /// </summary>
        public SyntaxNode ConvertInterpolation ( SyntaxNode InterpolationNode , string NewFormatString , out SyntaxNode FormatStringNode )
        {
            ExpressionSyntax fs = LiteralStringNode ( NewFormatString , false ) ;
            FormatStringNode = fs ;

            SeparatedSyntaxList<ArgumentSyntax> aslist = CSharp.SyntaxFactory.SeparatedList<ArgumentSyntax> ( ) ;

            aslist = aslist.Add ( CSharp.SyntaxFactory.Argument ( fs ) );

            foreach ( InterpolationSyntax ies in InterpolationNode.DescendantNodes ( ) . OfType<InterpolationSyntax> ( ) )
            {
                // Only the hole's Expression is carried over; any alignment or format clause such
                // as ,5:N2 has to be written into the new format string.
                ArgumentSyntax agies = CSharp.SyntaxFactory.Argument ( ies.Expression);
                aslist = aslist.Add ( agies );
            }

            return CSharp.SyntaxFactory.InvocationExpression(CSharp.SyntaxFactory.MemberAccessExpression ( SyntaxKind.SimpleMemberAccessExpression,
                                                                            CSharp.SyntaxFactory.IdentifierName("String"), CSharp.SyntaxFactory.IdentifierName ( "Format" ) ) , CSharp.SyntaxFactory.ArgumentList(aslist)) ;
        }

        /// <summary>
        /// Same conversion as ConvertInterpolation, except the first argument is a caller-built
        /// node such as an ml.ml_string call. It must be an ExpressionSyntax, or the as-cast passes
        /// null to Argument.
        /// </summary>
        public SyntaxNode ConvertInterpolationPartTwo ( SyntaxNode InterpolationNode , SyntaxNode NewFormatNode )
        {
            SeparatedSyntaxList<ArgumentSyntax> aslist = CSharp.SyntaxFactory.SeparatedList<ArgumentSyntax> ( ) ;

            aslist = aslist.Add ( CSharp.SyntaxFactory.Argument ( NewFormatNode as ExpressionSyntax ) );

            foreach ( InterpolationSyntax ies in InterpolationNode.DescendantNodes ( ) . OfType<InterpolationSyntax> ( ) )
            {
                ArgumentSyntax agies = CSharp.SyntaxFactory.Argument ( ies.Expression);
                aslist = aslist.Add ( agies );
            }

            return CSharp.SyntaxFactory.InvocationExpression ( CSharp.SyntaxFactory.MemberAccessExpression ( SyntaxKind.SimpleMemberAccessExpression ,
                                                                            CSharp.SyntaxFactory.IdentifierName ( "String" ) , CSharp.SyntaxFactory.IdentifierName ( "Format" ) ) , CSharp.SyntaxFactory.ArgumentList ( aslist ) ) ;
        }

        //
        // selection scope logic
        //
        public bool IsArgumentSyntax ( SyntaxNode node )
        {
            // Reports whether the node is an argument wrapper rather than the expression inside
            // it.
            return node is ArgumentSyntax ;
        }

        public bool IsLiteralExpressionSyntax ( SyntaxNode node )
        {
            // Reports whether the node is any literal expression, including numbers, true, false
            // and null as well as strings.
            return node is LiteralExpressionSyntax ;
        }

        public bool IsStringLiteralSyntax ( SyntaxNode node )
        {
            // The kind check narrows literals to string literals; interpolated strings are a
            // different node type and return false.
            return node is LiteralExpressionSyntax && node.IsKind ( SyntaxKind.StringLiteralExpression ) ;
        }

        public bool IsOnWhiteList ( SyntaxNode node )
        {
            // Accepts only four expression shapes: literals, indexer lookups, member accesses and
            // invocations. Any other node returns false.
            return node is LiteralExpressionSyntax ||
                    node is ElementAccessExpressionSyntax ||
                    node is MemberAccessExpressionSyntax ||
                    node is InvocationExpressionSyntax ;
        }

        /// <summary>
        /// Scans the project's documents in order and returns the first class declaration whose
        /// identifier matches exactly, case-sensitive, nested classes included. For a partial class
        /// only the first part found is returned. The result is null when no document declares the
        /// class.
        /// </summary>
        public async System.Threading.Tasks.Task<SyntaxNode> FindClassInProjectAsync ( Microsoft.CodeAnalysis.Project RoslynProject , string ClassName )
        {
            Microsoft.CodeAnalysis.CSharp.Syntax.ClassDeclarationSyntax cdn ;

            foreach ( var v in RoslynProject.Documents )
            {
                SyntaxTree rt = await v.GetSyntaxTreeAsync ( ) ;

                SyntaxNode sn = rt.GetRoot ( ) ;

                cdn = sn.DescendantNodes ( ) . OfType<Microsoft.CodeAnalysis.CSharp.Syntax.ClassDeclarationSyntax> ( ) . Where ( ( x ) => x.Identifier.ToString ( ) == ClassName ) . FirstOrDefault ( ) ;

                if ( ( cdn != null ) )
                {
                    return cdn ;
                }
            }

            return null ; // no joy
        }

        public async System.Threading.Tasks.Task InsertAtEndOfModuleAsync ( DocumentEditor RoslyinDocEditor , SyntaxNode NewNode )
        {
            // Reads the editor's original document, because DocumentEditor expects its queued
            // changes to target nodes of that original tree.
            SyntaxTree Tree = await RoslyinDocEditor.OriginalDocument.GetSyntaxTreeAsync ( ) ;
            SyntaxNode root = Tree.GetRoot ( ) ;

            // Uses the first namespace declaration only, block or file-scoped. The new node goes
            // after its last child, which is the last member, or the namespace name when the
            // namespace is empty. A file with no namespace gets it after its last top-level node,
            // as in Visual Basic.
            Microsoft.CodeAnalysis.CSharp.Syntax.BaseNamespaceDeclarationSyntax nds = root.DescendantNodes ( ) . OfType<Microsoft.CodeAnalysis.CSharp.Syntax.BaseNamespaceDeclarationSyntax> ( ) . FirstOrDefault ( ) ;

            // The root of an empty file has no child nodes, so Last() throws there.
            RoslyinDocEditor.InsertAfter ( ( nds ?? root ) . ChildNodes ( ) . Last ( ) , NewNode ) ;
        }

        /// <summary>
        /// Parses code as regular C# or, when asScript is true, as a script. It returns the
        /// compilation unit's first top-level member, or null when the code has none.
        /// </summary>
        public async System.Threading.Tasks.Task<SyntaxNode> ParseAndGetRootAsync ( string Code , bool asScript = false )
        {
            SyntaxTree rntree = CSharp.CSharpSyntaxTree.ParseText ( Code , asScript ? new CSharpParseOptions ( kind: SourceCodeKind.Script ) : null , "" , null ) ;

            SyntaxNode sn = ( await rntree.GetRootAsync ( ) ) as CompilationUnitSyntax ;

            return ( sn as CompilationUnitSyntax ) . Members.FirstOrDefault ( ) ;
        }


        /// <summary>
        /// Generates an internal class deriving from BaseName whose (int StringID, string Text)
        /// constructor passes ml.ml_string(StringID, Text) to the base constructor. For example,
        /// NewName MLDescription and BaseName DescriptionAttribute give an attribute that
        /// ml_Attribute_Node can target. Doubled braces in the interpolated verbatim string come
        /// out as single literal braces.
        /// </summary>
        public async System.Threading.Tasks.Task<SyntaxNode> Get_AttributeClass_MLStringAsync ( string NewName , string BaseName )
        {
            string code = $@"
internal class {NewName} : {BaseName}
{{
  public {NewName} ( int StringID, string Text )   
    : base ( ml.ml_string ( StringID, Text ) )          
  {{                                                     
  }}
}}
";
            return  await ParseAndGetRootAsync( code);

        }

        /// <summary>
        /// Generates an internal class deriving from BaseName whose (string ResourceName)
        /// constructor passes
        /// RootNamespace.Properties.Resources.ResourceManager.GetString(ResourceName) to the base
        /// constructor, matching ma_Attribute_Node. All three names are pasted in as raw text, so
        /// they must form valid C# or the parse yields error nodes.
        /// </summary>
        public async System.Threading.Tasks.Task<SyntaxNode> Get_AttributeClass_ResourceAsync ( string NewName , string BaseName , string RootNamespace )
        {
            string code = $@"
internal class {NewName} : {BaseName}
{{
  public {NewName} ( string ResourceName )
    : base ( {RootNamespace}.Properties.Resources.ResourceManager.GetString(ResourceName) )
  {{
  }}
}}
";
            return  await ParseAndGetRootAsync( code);
        }

    }

}
