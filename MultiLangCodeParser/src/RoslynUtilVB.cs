/*
 * Builds and edits Visual Basic syntax with Roslyn. It makes string literals, ml_string calls,
 * resource lookups, Imports, attributes, named attribute arguments, String.Format calls and
 * interpolated strings. It finds classes, methods, calls and LanguageChanged handlers, rewrites
 * the RootNamespace and SupportedCultures fields and a #Const directive, and adds MLHIDE markers
 * to lines or files. Methods taking a DocumentEditor queue changes against nodes of the original
 * tree, while methods taking and returning a SyntaxNode produce a new immutable tree the caller
 * must keep. Many builders also return the inner string literal through a ref or out parameter and
 * attach Formatter.Annotation for a later formatting pass.
 */
namespace MultiLangCodeParser
{
    using Microsoft.CodeAnalysis.Editing;
    using Microsoft.CodeAnalysis.Formatting;
    using Microsoft.CodeAnalysis.Text;
    using Microsoft.CodeAnalysis.VisualBasic;
    using Microsoft.VisualStudio.LanguageServices;
    using MultiLangCommon;
    using MultiLangBase;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Text.RegularExpressions;
    using System.Threading.Tasks;
    using Microsoft.CodeAnalysis;
    using Microsoft.CodeAnalysis.VisualBasic.Syntax;
    using VBKind = Microsoft.CodeAnalysis.VisualBasic.SyntaxKind;

    public partial class RoslynUtilVB
    {
        //   ***************************************************
        //   
        //   SyntaxToken LiteralStringToken
        //   
        //   ***************************************************        
        public SyntaxToken LiteralStringToken(string UnescapedText)
        {
            // Escapes with the Visual Basic rules; the raw text is also passed as the token value, so
            // ValueText holds the unescaped string.
            string Text     = EscapeUtil.Escape(UnescapedText, enumProgrammingLanguage.clVisualBasic, false);
            // The token text is the Escape result wrapped in double quotes. LiteralStringNode,
            // LiteralStringDoubleBracketsNode, DisplayAttributeArgumentList and
            // ConvertInterpolation all get their string tokens here, so they share the same
            // escaping.
            var    StrToken = SyntaxFactory.Literal("\"" + Text + "\"", UnescapedText);
            
            return StrToken;
        } // SyntaxToken LiteralStringToken
        
        //   ***************************************************
        //   
        //   ExpressionSyntax LiteralStringNode
        //   
        //   ***************************************************        
        public ExpressionSyntax LiteralStringNode(string UnescapedText)
        {
            // Reuses LiteralStringToken, so the escaping matches the other literals built from
            // unescaped text; the result is a plain "text" expression with no wrapping.
            var StrToken = LiteralStringToken(UnescapedText);
            
            var StrLiteralNode = 
                SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                StrToken
                                               );
            
            return StrLiteralNode;
        } // ExpressionSyntax LiteralStringNode

        
        //   ***************************************************
        //   
        //   ExpressionSyntax LiteralStringDoubleBracketsNode
        //   
        //   ***************************************************        
        public ExpressionSyntax LiteralStringDoubleBracketsNode(string UnescapedText)
        {
            var StrToken = LiteralStringToken(UnescapedText);
            
            // Wraps the literal in two nested parentheses, giving (("text")).
            // HideWithDoubleBrackets treats exactly this two-level shape around a node as the
            // hidden form, so a literal built here already counts as hidden there.
            var StrLiteralNode = 
                SyntaxFactory.ParenthesizedExpression(SyntaxFactory.ParenthesizedExpression
                                                          (SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,StrToken)
                                                          )
                                                     );
            
            return StrLiteralNode;
        } // ExpressionSyntax LiteralStringDoubleBracketsNode
        
        //   ***************************************************
        //   
        //   ExpressionSyntax MlStringNode
        //   
        //   ***************************************************
        public ExpressionSyntax MlStringNode(int    StringID, 
                                             string UnescapedText, 
                                             ref SyntaxNode NewStringNode
                                            )
        {
            // Repeats the escaping of LiteralStringToken inline. The token's value is the
            // unescaped text, so code that later reads ValueText sees the original string rather
            // than the escaped form.
            string Text     = EscapeUtil.Escape(UnescapedText, enumProgrammingLanguage.clVisualBasic, false);
            var    StrToken = SyntaxFactory.Literal("\"" + Text + "\"", UnescapedText);
            
            var StrLiteralNode = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,StrToken);
            var ArgList1   = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            // The arguments have a fixed order, with the numeric ID first and the literal second.
            // Example: StringID 12 and text Hello give ml_string(12, "Hello").
            var ArgList2   = ArgList1.Add (SyntaxFactory.SimpleArgument( SyntaxFactory.LiteralExpression(VBKind.NumericLiteralExpression,
                                                                                                      SyntaxFactory.Literal(StringID)
                                                                                                     )
                                                                        )
                                          )
                                     .Add   (SyntaxFactory.SimpleArgument(StrLiteralNode));
            var FuncCallExp = SyntaxFactory.InvocationExpression(SyntaxFactory.IdentifierName("ml_string"), 
                                                                 SyntaxFactory.ArgumentList(ArgList2)
                                                                );
            
            // The ref parameter receives the inner literal, not the call, so the caller can reach
            // the string node inside the returned invocation.
            NewStringNode = StrLiteralNode;
            
            return FuncCallExp;
        } // ExpressionSyntax MlStringNode
        
        //   ***************************************************
        //   
        //   SyntaxNode SimpleInvocationNode
        //   
        //   ***************************************************
        public SyntaxNode SimpleInvocationNode(string MethodName)
        {
            // MethodName is used as one identifier with no arguments, so a dotted name is not
            // split into member accesses here; DottedExpression does that splitting.
            var FuncCallExp = 
                SyntaxFactory.InvocationExpression(SyntaxFactory.IdentifierName(MethodName)
                                                  );

            // Wrapping the call in an ExpressionStatement lets it stand as a statement in a method
            // body. Formatter.Annotation marks it for a formatting pass that formats annotated
            // nodes.
            var ExpressionStatementNode =
                   SyntaxFactory.ExpressionStatement(FuncCallExp)
                                .WithAdditionalAnnotations(Formatter.Annotation);
            
            return ExpressionStatementNode;
        } // SyntaxNode SimpleInvocationNode
        
        //   ***************************************************
        //   
        //   void InsertCallAfterCall
        //   
        //   ***************************************************
        public void InsertCallAfterCall(DocumentEditor RoslynEditor, 
                                        SyntaxNode FunctionNode,
                                        string ExistingCall, 
                                        string NewCall
                                       )
        {
            // The whole insertion is skipped when FindMethodCallInFunctionNode finds a call whose
            // expression text equals NewCall anywhere in the function.
            var NewCallNode = FindMethodCallInFunctionNode(FunctionNode, NewCall);
            
            if ((NewCallNode is InvocationExpressionSyntax) == false)
            {
                // The statement to insert is a parameterless call statement built by
                // SimpleInvocationNode.
                var NewMethodCall = SimpleInvocationNode("ml_UpdateControls");

                // Finds the first call to ExistingCall by exact expression text, so Me.Foo and Foo
                // count as different names.
                var MethodCallNode = 
                    FindMethodCallInFunctionNode(FunctionNode, ExistingCall) as InvocationExpressionSyntax;                                  
                
                if (MethodCallNode != null)
                {
                    // This relies on the call being a statement of its own, whose parent is the
                    // ExpressionStatement. The new statement is then placed directly after that
                    // statement.
                    RoslynEditor.InsertAfter(MethodCallNode.Parent, 
                                             NewMethodCall
                                            );
                }
                else
                {
                    // Without the existing call, the new statement goes at the start of the body.
                    // An empty body has no first statement to anchor InsertBefore, so the whole
                    // block is replaced by a copy that holds just the new statement. FunctionNode
                    // must be a MethodBlockBaseSyntax for either path.
                    if ((FunctionNode as MethodBlockBaseSyntax).Statements.Count == 0)
                    {
                        var NewFBlock = (FunctionNode as MethodBlockBaseSyntax).WithStatements((FunctionNode as MethodBlockBaseSyntax).Statements.Add(NewMethodCall as StatementSyntax));

                        RoslynEditor.ReplaceNode(FunctionNode as MethodBlockBaseSyntax, NewFBlock);
                    }
                    else 
                        RoslynEditor.InsertBefore((FunctionNode as MethodBlockBaseSyntax).Statements.First(), 
                                                  NewMethodCall
                                                 );
                }
            }
        } // void InsertCallAfterCall
        
        //   ***************************************************
        //   
        //   ExpressionSyntax DottedExpression
        //   
        //   ***************************************************
        public ExpressionSyntax DottedExpression(string Expression)
        {
            // Builds a left-nested member access from a dotted string. Example: a.b.c becomes
            // ((a).b).c, with a as the innermost IdentifierName. A string without dots yields a
            // single IdentifierName.
            ExpressionSyntax   Result = null;
            string[]      ExpressionSplit = Expression.Split('.');
            // One dot token is created and reused for every member access in the chain.
            var                Separator = SyntaxFactory.Token(VBKind.DotToken, ".");
            
            foreach (var Segment in ExpressionSplit)
            {
                if (Result == null)
                {
                    Result = SyntaxFactory.IdentifierName(Segment);
                }
                else
                {
                    Result = SyntaxFactory.MemberAccessExpression(VBKind.SimpleMemberAccessExpression,
                                                                  Result, 
                                                                  Separator,
                                                                  SyntaxFactory.IdentifierName(Segment)
                                                                 );
                }
            }
            
            return Result;
        } // ExpressionSyntax DottedExpression
        
        //   ***************************************************
        //   
        //   ExpressionSyntax WinStoreResourceExpression
        //   
        //   ***************************************************
        public ExpressionSyntax WinStoreResourceExpression(string ResourceName) 
        {
            var StrToken = SyntaxFactory.Literal(ResourceName.Replace('.', '/')); // Replace used because Resources file uses '/' separator
            var StrLiteralNode = 
                SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                StrToken);
            var ArgList1   = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            var ArgList2   = ArgList1.Add(SyntaxFactory.SimpleArgument(StrLiteralNode));
            // Example: ResourceName Page1.Title becomes the call ml.GetString("Page1/Title"), with
            // the callee built by DottedExpression. Unlike the other string builders, this literal
            // comes from SyntaxFactory.Literal and not from EscapeUtil.
            var FuncCallExp = 
                SyntaxFactory.InvocationExpression(DottedExpression("ml.GetString"),
                                                   SyntaxFactory.ArgumentList(ArgList2)
                                                  );
            
            return FuncCallExp;
        } // ExpressionSyntax WinStoreResourceExpression

        //   ***************************************************
        //   
        //   SyntaxNode LocalizerExpression
        //   
        //   ***************************************************
        public SyntaxNode LocalizerExpression(string LocalizerVariableName, string Text)
        {
            return null;
        } // SyntaxNode LocalizerExpression
        
        /// <summary>
        ///   returns a Using statement for the namespace provided in the parameter
        /// </summary>
        /// <param name="namespaceName"></param>
        /// <returns>ImportsStatementSyntax</returns>
        public ImportsStatementSyntax UsingStatement(string namespaceName)
        {
            // ParseName reads from offset 0 with consumeFullText set, so the whole text is taken
            // as one name; System.Text.RegularExpressions becomes a qualified name.
            var NameClauseNode     = SyntaxFactory.ParseName(namespaceName, 0, true);
            var SimpleClauseNode   = SyntaxFactory.SimpleImportsClause(NameClauseNode);
            var ClausesListBuilder = SyntaxFactory.SeparatedList<ImportsClauseSyntax>();
            var ClausesListDone    = ClausesListBuilder.Add(SimpleClauseNode);
            // Factory-built nodes carry no whitespace, so NormalizeWhitespace supplies the normal
            // spacing. The CRLF added on return ends the line, so whatever follows the import
            // starts on its own line.
            var NewUsingStatement  = SyntaxFactory.ImportsStatement(ClausesListDone).NormalizeWhitespace("    ", "\r\n", false);
                                                    
            return NewUsingStatement.WithTrailingTrivia(SyntaxFactory.CarriageReturnLineFeed);;
        } // ImportsStatementSyntax UsingStatement
        
        /// <summary>
        /// If the document doesn't have a using statement importing the specified namespace
        /// generates and adds one at the top of the imports.  Returns NoneRequired if the
        /// namespace is already in the list of using statements.  Returns Failed if 
        /// there are no using statements at all.
        /// </summary>
        /// <param name="namespaceName"></param>
        /// <param name="RoslynDoc"></param>
        /// <param name="RoslynEditor"></param>
        /// <returns></returns>
        public async Task<NamespaceUpdateStatus> CheckForUsingNamespaceAsync(string namespaceName, 
                                                                             Document RoslynDoc,
                                                                             DocumentEditor RoslynEditor)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var semanticModel = await RoslynDoc.GetSemanticModelAsync();
            bool FoundNamespace = false;
            var Result = NamespaceUpdateStatus.Failed;

            // Checks every imports clause. A clause holding a qualified name such as System.Linq
            // is compared through its QualifiedNameSyntax children, and one holding a single
            // identifier such as System through its IdentifierNameSyntax children. Comparison is
            // exact text, and the loop stops at the first match.
            foreach (var Statement in root.DescendantNodes().OfType<ImportsClauseSyntax>())
            {
                if (Statement.ChildNodes().OfType<QualifiedNameSyntax>().Any())
                {
                    FoundNamespace = Statement.ChildNodes().OfType<QualifiedNameSyntax>().Any(x => x.ToString() == namespaceName);
                }
                else
                {
                    FoundNamespace = Statement.ChildNodes().OfType<IdentifierNameSyntax>().Any(x => x.ToString() == namespaceName);
                }
                if (FoundNamespace) break;
            }
            
            if (FoundNamespace) Result = NamespaceUpdateStatus.NoneRequired;
            else
            {
                var UsingNode = UsingStatement(namespaceName);              
              
                // InsertBefore needs an existing import as its anchor, which is why a file with an
                // empty Imports list cannot be handled through the editor here. Otherwise the new
                // import becomes the first one in the file.
                var FileBlock = root as CompilationUnitSyntax;
                
                if (FileBlock.Imports.Count == 0) Result = NamespaceUpdateStatus.Failed;
                else
                {
                    RoslynEditor.InsertBefore(FileBlock.Imports.First(), UsingNode);
                    Result = NamespaceUpdateStatus.OK;
                }
            }
            
            return Result;
        } // NamespaceUpdateStatus CheckForUsingNamespace
        
        /// <summary>
        /// Call *only* if there are no current imports at all.  Add's a new import statement for the namespace
        /// </summary>
        /// <param name="namespaceName"></param>
        /// <param name="Root"></param>
        /// <returns></returns>
        public SyntaxNode AddFirstUsingNamespace(string namespaceName, SyntaxNode Root)
        {
            var UsingNode = UsingStatement(namespaceName);                     
            var FileBlock = Root as CompilationUnitSyntax;
            // AddImports returns a new compilation unit rather than changing Root, so the caller
            // must keep the returned node.
            var NewFileNode = FileBlock.AddImports(UsingNode);
            
            return NewFileNode;
        } // SyntaxNode AddFirstUsingNamespace
        
        
        //   ***************************************************
        //   
        //   SyntaxNode ContainingAttributeNode
        //   
        //   ***************************************************
        public SyntaxNode ContainingAttributeNode(SyntaxNode s)
        {
            // Ancestors(true) starts at s itself, so an attribute passed in is returned as is.
            // Otherwise the result is the nearest enclosing attribute, or null when s is not
            // inside one.
            var StatementAttribute = s.Ancestors(true).OfType<AttributeSyntax>().FirstOrDefault();
                                      
            return StatementAttribute;
        } // SyntaxNode ContainingAttributeNode
        
        //   ***************************************************
        //   
        //   SyntaxNode ContainingAttributeListNode
        //   
        //   ***************************************************
        public SyntaxNode ContainingAttributeListNode(SyntaxNode s)
        {
            // Same search one level up: the nearest enclosing attribute list such as <A, B>,
            // including s itself, or null.
            var StatementAttribute = s.Ancestors(true).OfType<AttributeListSyntax>().FirstOrDefault();
                                      
            return StatementAttribute;
        } // SyntaxNode ContainingAttributeListNode
       
        //   ***************************************************
        //   
        //   SyntaxNode ContainingAttributeArgumentListNode
        //   
        //   ***************************************************
        public SyntaxNode ContainingAttributeArgumentListNode(SyntaxNode s)
        {
            // Returns the nearest ArgumentListSyntax at or above s. For a literal placed directly
            // among an attribute's arguments, that is the attribute's list. Any call nested within
            // those arguments has its own list, which would be nearer.
            var StatementAttributeArgumentList = 
                s.Ancestors(true).OfType<ArgumentListSyntax>().FirstOrDefault();
                                      
            return StatementAttributeArgumentList;
        } // SyntaxNode ContainingAttributeArgumentListNode
        
        //   ***************************************************
        //   
        //   ArgumentListSyntax DisplayAttributeArgumentList
        //   
        //   ***************************************************
        public ArgumentListSyntax DisplayAttributeArgumentList(string       DisplayName, 
                                                               ref SyntaxNode NewMLNode
                                                              )
        {
            // The display text is escaped through LiteralStringToken and passed as a named
            // argument with :=. Example: Save gives (Name:="Save").
            var StrToken = LiteralStringToken(DisplayName);
            
            var StrLiteralNode   = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                   StrToken
                                                                  );
            var FuncCallName     = SyntaxFactory.IdentifierName("Name");
            var NameColonEquals  = SyntaxFactory.NameColonEquals(FuncCallName);
            var    FuncCallNameArg1  = SyntaxFactory.SimpleArgument(NameColonEquals, StrLiteralNode);

            var    FuncCallNameArg2 =
                SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(FuncCallNameArg1));
            
            // The ref parameter gets the literal inside the list, so the caller can reach the
            // string node within the returned argument list.
            NewMLNode = StrLiteralNode;
            
            return FuncCallNameArg2;
        } // ArgumentListSyntax DisplayAttributeArgumentList
        
        //   ***************************************************
        //   
        //   ArgumentListSyntax DisplayAttributeArgumentListWithResources
        //   
        //   ***************************************************
        public ArgumentListSyntax DisplayAttributeArgumentListWithResources(string       ResourceName,
                                                                            string       NamespaceForNamedResources,
                                                                            ref SyntaxNode NewMLNode
                                                                           )
        {
            // Here the resource key goes in through SyntaxFactory.Literal without EscapeUtil, and
            // a second named argument names the resource class. Example: ResourceName Greeting
            // with NamespaceForNamedResources MyApp.Resources gives (Name:="Greeting",
            // ResourceType:=GetType(MyApp.Resources)).
            var StrLiteralNode   = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                   SyntaxFactory.Literal(ResourceName)
                                                                  );
            var FuncCallName     = SyntaxFactory.IdentifierName("Name");
            var NameColonEquals  = SyntaxFactory.NameColonEquals(FuncCallName);
            var    FuncCallNameArg1  = SyntaxFactory.SimpleArgument(NameColonEquals, StrLiteralNode);
            
            var FuncCallNameResource     = SyntaxFactory.IdentifierName("ResourceType");
            var NameColonEqualsResource  = SyntaxFactory.NameColonEquals(FuncCallNameResource);
            var TypeName                 = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
            var ResourceTypeLiteralNode  = SyntaxFactory.GetTypeExpression(TypeName);
            
            var    FuncCallNameArg2 = SyntaxFactory.SimpleArgument(NameColonEqualsResource, 
                                                                   ResourceTypeLiteralNode
                                                                  );

            var ArgumentListBuilder = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            
            ArgumentListBuilder = ArgumentListBuilder.Add(FuncCallNameArg1);
            
            // The order is fixed: Name first, then ResourceType. SeparatedList is immutable, so
            // each Add returns a new list that has to be reassigned or chained.
            var FuncCallNameArg3 =
                SyntaxFactory.ArgumentList(ArgumentListBuilder.Add(FuncCallNameArg2));
            
            NewMLNode = StrLiteralNode;
            
            return FuncCallNameArg3;
        } // ArgumentListSyntax DisplayAttributeArgumentListWithResources

        //   ***************************************************
        //   
        //   void RemoveLocalizationFromValidationAttributeArgumentList
        //   
        //   ***************************************************
        public void RemoveLocalizationFromValidationAttributeArgumentList (SyntaxNode ArgumentListNode, DocumentEditor RoslynEditor)
        {
            // Both named arguments are found by the text before :=. Positional arguments have no
            // NameColonEquals, so the null-conditional chain yields null for them and they never
            // match.
            var RequiredArgumentList = ArgumentListNode as ArgumentListSyntax;
            
            var ErrorMessageResourceType = 
                (ArgumentListNode as ArgumentListSyntax).Arguments.FirstOrDefault(x => 
                (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceType");
            
            // Either argument may be absent. Both are located in the same original list and
            // removed as separate editor operations, so removing one does not affect finding the
            // other.
            if (ErrorMessageResourceType != null)
            {
                RoslynEditor.RemoveNode(ErrorMessageResourceType);
            }
                
            var ErrorMessageResourceName = 
                RequiredArgumentList.Arguments.FirstOrDefault(x => 
                (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceName");
           
            if (ErrorMessageResourceName != null)
            {
                RoslynEditor.RemoveNode(ErrorMessageResourceName);
            }  
        } // void RemoveLocalizationFromValidationAttributeArgumentList

        //   ***************************************************
        //   
        //   void AddLocalizationToValidationAttributeArgumentList
        //   
        //   ***************************************************
        public void AddLocalizationToValidationAttributeArgumentList(string ResourceName,
                                                                     string NamespaceForNamedResources, 
                                                                     SyntaxNode ArgumentListNode, 
                                                                     DocumentEditor RoslynEditor)
        {
            // Aligns ErrorMessageResourceType and ErrorMessageResourceName with the given
            // resource. Missing arguments are collected for appending, and existing ones are
            // changed in place only when their value differs.
            var RequiredArgumentList = ArgumentListNode as ArgumentListSyntax;
            var NewArgumentList = new List<SimpleArgumentSyntax>();
            
            var ErrorMessageResourceType = 
                (ArgumentListNode as ArgumentListSyntax).Arguments.FirstOrDefault(x => 
                (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceType") as SimpleArgumentSyntax;                        
            
            // When absent, a new ErrorMessageResourceType:=GetType(...) argument is built from
            // NamespaceForNamedResources and held until both arguments have been checked.
            if (ErrorMessageResourceType == null)
            {           
                var ErrorMessageResourceTypeName = SyntaxFactory.IdentifierName("ErrorMessageResourceType");
                var NameColonEqualsRequired      = SyntaxFactory.NameColonEquals(ErrorMessageResourceTypeName);
                  
                var TypeName                      = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
                var TypeNameExpression           = SyntaxFactory.GetTypeExpression(TypeName);
                var NewResourceTypeArgument      = SyntaxFactory.SimpleArgument(NameColonEqualsRequired, TypeNameExpression)
                                                             .WithAdditionalAnnotations(Formatter.Annotation);
                
                NewArgumentList.Add(NewResourceTypeArgument);  
            }
            else 
            {
                // The existing value is compared by the text of its type. Only when that text
                // differs is the GetType(...) expression replaced; the argument name stays.
                var Original = ErrorMessageResourceType.Expression as GetTypeExpressionSyntax;
                
                if (Original.Type.ToString() != NamespaceForNamedResources)
                {
                    var TypeName                      = SyntaxFactory.ParseTypeName(NamespaceForNamedResources);
                    var TypeNameExpression           = SyntaxFactory.GetTypeExpression(TypeName);   
                    
                    RoslynEditor.ReplaceNode (Original, TypeNameExpression); 
                }
            }
            
            // The name argument goes through the same steps, comparing the literal's ValueText,
            // which is the unquoted string, with ResourceName.
            var ErrorMessageResourceName = 
                RequiredArgumentList.Arguments.FirstOrDefault(x => 
                (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceName") as SimpleArgumentSyntax;
            
            if (ErrorMessageResourceName == null)
            {         
                var ErrorMessageResourceNameName = SyntaxFactory.IdentifierName("ErrorMessageResourceName");
                var NameColonEqualsResourceName  = SyntaxFactory.NameColonEquals(ErrorMessageResourceNameName);             
                
                var ErrorMessageResourceNameLiteral = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression, 
                                                                                      SyntaxFactory.Literal(ResourceName));

                var NewResourceNameArgument  = SyntaxFactory.SimpleArgument(NameColonEqualsResourceName, ErrorMessageResourceNameLiteral)
                                                             .WithAdditionalAnnotations(Formatter.Annotation);
                
                NewArgumentList.Add(NewResourceNameArgument);   
            }
            else 
            {
                var Original = ErrorMessageResourceName.Expression as LiteralExpressionSyntax;
                
                // Example: an existing ErrorMessageResourceName:="OldKey" with ResourceName NewKey
                // has its literal replaced by "NewKey". With ResourceName OldKey, nothing changes.
                if (Original.Token.ValueText != ResourceName)
                {
                    var NewExpression = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression, 
                                                                                      SyntaxFactory.Literal(ResourceName));
                    
                    RoslynEditor.ReplaceNode (Original, NewExpression); 
                }
            }
            
            // Example: (ErrorMessage:="Required") with neither argument present becomes
            // (ErrorMessage:="Required", ErrorMessageResourceType:=GetType(NS),
            // ErrorMessageResourceName:="Key"). When nothing was missing, the list is touched only
            // by the in-place replacements above.
            if (NewArgumentList.Count > 0)
            {
                var ListBuilder = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            
                // Existing arguments keep their order and the new ones go at the end, type before
                // name. The list is rebuilt from its current form, so an argument replaced in place
                // above keeps its new value.
                RoslynEditor.ReplaceNode(ArgumentListNode, (CurrentNode, Generator) =>
                    SyntaxFactory.ArgumentList(ListBuilder.AddRange(((ArgumentListSyntax)CurrentNode).Arguments).AddRange(NewArgumentList)));
            }
        } // void AddLocalizationToValidationAttributeArgumentList

        //   ***************************************************
        //   
        //   SyntaxNode Original_Attribute_Node
        //   
        //   ***************************************************
        public SyntaxNode Original_Attribute_Node (string AttributeName, 
                                                    string Text,
                                                    ref SyntaxNode NewMLNode
                                                   )
        {
            // Builds an attribute with the text as its only positional argument. Example:
            // AttributeName Description with text Save file gives Description("Save file"). The
            // literal comes from SyntaxFactory.Literal, not EscapeUtil, and the ref parameter
            // returns it.
            var StrLiteralNode = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                 SyntaxFactory.Literal(Text));
            var FuncCallNameArg1 =
                SyntaxFactory.SimpleArgument(StrLiteralNode as ExpressionSyntax);


            var FuncCallNameArg2 =
                SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(FuncCallNameArg1));
            var InputAttributeFuncCall = 
                SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                             .WithArgumentList(FuncCallNameArg2)
                             .WithAdditionalAnnotations(Formatter.Annotation);
  
            NewMLNode = StrLiteralNode;

            return InputAttributeFuncCall; // SyntaxKind.Attribute
            
        }  // SyntaxNode Original_Attribute_Node
        
        //   ***************************************************
        //   
        //   SyntaxNode ml_Attribute_Node
        //   
        //   ***************************************************
        public SyntaxNode ml_Attribute_Node (string         AttributeName, 
                                             int            StringID,
                                             string         Text,
                                             ref SyntaxNode NewMLNode
                                            )
        {
            // Same attribute shape with two positional arguments, the numeric ID first and the
            // text second. Example: MyAttr, 7 and Save give MyAttr(7, "Save"). This fits the
            // constructor (StringID As Integer, text As String) that
            // Get_AttributeClass_MLStringAsync generates.
            var FuncCallNameStrID =
                SyntaxFactory.SimpleArgument( SyntaxFactory.LiteralExpression(VBKind.NumericLiteralExpression,
                                                                               SyntaxFactory.Literal(StringID)
                                                                              )
                                            );
            var StrLiteralNode    = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                    SyntaxFactory.Literal(Text));
            var FuncCallNameArg1 = SyntaxFactory.SimpleArgument(StrLiteralNode as ExpressionSyntax);
            var FuncCallNameArg2 = 
                SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>()
                                                        .Add(FuncCallNameStrID)
                                                        .Add(FuncCallNameArg1)
                                          );
            
            var InputAttributeFuncCall =
                SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                             .WithArgumentList(FuncCallNameArg2)
                             .WithAdditionalAnnotations(Formatter.Annotation);
 
            NewMLNode = StrLiteralNode;

            return InputAttributeFuncCall;
        } // SyntaxNode ml_Attribute_Node
        
        //   ***************************************************
        //   
        //   SyntaxNode ma_Attribute_Node
        //   
        //   ***************************************************
        public SyntaxNode ma_Attribute_Node (string         AttributeName, 
                                             string         ResourceName,
                                             ref SyntaxNode NewMLNode
                                            )
        {
            // Takes a resource name instead of display text. Example: MyAttr with SaveLabel gives
            // MyAttr("SaveLabel"), which fits the single ResourceName parameter of the class from
            // Get_AttributeClass_ResourceAsync.
            var StrLiteralNode    = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                    SyntaxFactory.Literal(ResourceName));
            var FuncCallNameArg1  = SyntaxFactory.SimpleArgument(StrLiteralNode as ExpressionSyntax);  
               
            var FuncCallNameArg2 =
                SyntaxFactory.ArgumentList(SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(FuncCallNameArg1));

            var InputAttributeFuncCall =
                SyntaxFactory.Attribute(SyntaxFactory.IdentifierName(AttributeName))
                             .WithArgumentList(FuncCallNameArg2)
                             .WithAdditionalAnnotations(Formatter.Annotation);
  
            NewMLNode = StrLiteralNode;

            return InputAttributeFuncCall;
        } // SyntaxNode ma_Attribute_Node
        
        //   ***************************************************
        //   
        //   SyntaxNode AttributeListWithReplace
        //   
        //   ***************************************************
        public SyntaxNode AttributeListWithReplace(SyntaxNode AttributeListNode, 
                                                   SyntaxNode OldAttribute, 
                                                   SyntaxNode NewAttribute
                                                  )
        {
            // Rebuilds the attribute list with one attribute swapped, keeping the order of the
            // others and the trivia of the original list.
            var OriginalList     = AttributeListNode as AttributeListSyntax;
            var OldAttributeNode = OldAttribute as AttributeSyntax;
            var NewAttributeNode = NewAttribute as AttributeSyntax;
            var AttributeBuilder = SyntaxFactory.SeparatedList<AttributeSyntax>();
                           
            foreach (var oAttribute in OriginalList.Attributes)
            {
                // SyntaxNode equality here is by reference, so OldAttribute must be the very node
                // taken from this AttributeListNode. An equal-looking attribute from another tree
                // matches nothing, and the list comes back with the same attributes.
                if (oAttribute == OldAttributeNode)
                {
                    AttributeBuilder = AttributeBuilder.Add(NewAttributeNode);               
                }
                else
                {
                    AttributeBuilder = AttributeBuilder.Add(oAttribute);    
                }
            }
            
            return SyntaxFactory.AttributeList(AttributeBuilder)
                                .WithTriviaFrom(OriginalList)
                                .WithAdditionalAnnotations(Formatter.Annotation);
        } // SyntaxNode AttributeListWithReplace
        
        /// <summary>
        /// Parses a string and returns the first expression in it
        /// </summary>
        /// <param name="NewStatement"></param>
        public SyntaxNode ParseAndGetRoot(string NewStatement)
        {
            // The text is parsed as a whole file and the nodes are walked in pre-order, so an
            // enclosing expression is returned before any expression inside it. The result is null
            // when the text contains no expression.
            var NewStatementExpression = 
                VisualBasicSyntaxTree.ParseText(NewStatement).GetRoot().DescendantNodes()
                                     .OfType<ExpressionSyntax>().FirstOrDefault();
            return NewStatementExpression;
        } // SyntaxNode ParseAndGetRoot
        
        //   ***************************************************
        //   
        //   SyntaxNode ConvertInterpolation
        //   
        //   ***************************************************
        public SyntaxNode ConvertInterpolation (SyntaxNode InterpolationNode, 
                                                string NewFormatString,
                                                out SyntaxNode FormatStringNode
                                               )
        {
            // The new format string is escaped through LiteralStringNode, and the out parameter
            // hands that literal back so the caller can track it inside the call.
            var FormatStringLiteralNode = LiteralStringNode(NewFormatString);
            FormatStringNode = FormatStringLiteralNode;
            
            var FormatArgList   = SyntaxFactory.SeparatedList<ArgumentSyntax>();
            var FormatArgList2  = FormatArgList.Add(SyntaxFactory.SimpleArgument(FormatStringLiteralNode));
            
            // Each interpolation hole adds its expression as the next argument, in document order.
            // Example: $"Hi {name}, you have {count}" with NewFormatString Hi {0}, you have {1}
            // gives String.Format("Hi {0}, you have {1}", name, count). Only a hole's expression
            // is passed, so any alignment or format part has to be written into NewFormatString.
            foreach (var InterpNode in InterpolationNode.DescendantNodes().OfType<InterpolationSyntax>()) 
            {
                FormatArgList2 = FormatArgList2.Add(SyntaxFactory.SimpleArgument(InterpNode.Expression));
            }
            var FuncCallExp = 
                SyntaxFactory.InvocationExpression(SyntaxFactory.MemberAccessExpression(VBKind.SimpleMemberAccessExpression,
                                                                                        SyntaxFactory.IdentifierName("String"),
                                                                                        SyntaxFactory.Token(VBKind.DotToken,"."),
                                                                                        SyntaxFactory.IdentifierName("Format")
                                                                                       ),
                                                                SyntaxFactory.ArgumentList(FormatArgList2)
                                                               );
            
            return FuncCallExp;
        } // SyntaxNode ConvertInterpolation
       
        //   ***************************************************
        //   
        //   SyntaxNode ConvertInterpolationPartTwo
        //   
        //   ***************************************************
        public SyntaxNode ConvertInterpolationPartTwo (SyntaxNode InterpolationNode, 
                                                       SyntaxNode NewFormatNode
                                                      )
        {
            // Same conversion as ConvertInterpolation, but the format node is already built. With
            // no holes there is nothing to pass to String.Format, so NewFormatNode is returned
            // unwrapped; $"Ready" just becomes the given node.
            if (InterpolationNode.DescendantNodes().OfType<InterpolationSyntax>().Any()) 
            {
                var FormatArgList  = SyntaxFactory.SeparatedList<ArgumentSyntax>();
                var FormatArgList2 = FormatArgList.Add(SyntaxFactory.SimpleArgument(NewFormatNode as ExpressionSyntax));
                        
                foreach (var InterpNode in InterpolationNode.DescendantNodes().OfType<InterpolationSyntax>()) 
                {
                    FormatArgList2 = FormatArgList2.Add(SyntaxFactory.SimpleArgument(InterpNode.Expression));
                }
                var FuncCallExp = 
                    SyntaxFactory.InvocationExpression(SyntaxFactory.MemberAccessExpression(VBKind.SimpleMemberAccessExpression,
                                                                                            SyntaxFactory.IdentifierName("String"),
                                                                                            SyntaxFactory.Token(VBKind.DotToken,"."),
                                                                                            SyntaxFactory.IdentifierName("Format")
                                                                                           ),
                                                                    SyntaxFactory.ArgumentList(FormatArgList2)
                                                                   );
                
                return FuncCallExp;
            }
            else
            {
                return NewFormatNode;
            }
        } // SyntaxNode ConvertInterpolationPartTwo
       
        //   ***************************************************
        //   
        //   SyntaxNode CheckForStringFormat
        //   
        //   ***************************************************        
        public SyntaxNode CheckForStringFormat (SyntaxNode s)
        {                                               
            // Three parents up from a string literal argument is the call: literal,
            // SimpleArgument, ArgumentList, then the invocation. So this detects a literal passed
            // directly as an argument of String.Format and returns that call, and returns null for
            // any other shape.
            var InvocationExpression = s.Parent?.Parent?.Parent; 
            
            // The callee text is compared ignoring case, so string.Format matches, but a longer
            // qualified form such as System.String.Format does not.
            if (InvocationExpression is InvocationExpressionSyntax && 
                (InvocationExpression as InvocationExpressionSyntax).Expression != null &&
                (InvocationExpression as InvocationExpressionSyntax).Expression.ToString().Equals("String.Format", StringComparison.InvariantCultureIgnoreCase)
                )
            {
                return InvocationExpression;
            }
            
            return null;
        }// SyntaxNode CheckForStringFormat        
        
        //   ***************************************************
        //   
        //   SyntaxNode ConvertToInterpolatedString
        //   
        //   ***************************************************
        public async Task<SyntaxNode> ConvertToInterpolatedStringAsync(Document RoslynDoc,
                                                                       SyntaxNode s, 
                                                                       string FormatString)
        {
            // s must be a String.Format invocation, such as one returned by CheckForStringFormat,
            // and FormatString is the text its placeholders are read from.
            var root          = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var semanticModel = await RoslynDoc.GetSemanticModelAsync();
                                                                           
            var            preExpNode = s as InvocationExpressionSyntax;
            var            Unparsed = preExpNode.ArgumentList.Arguments;
            
            var Arg1 = Unparsed[0];
            // The first argument's type decides where the values start. When it is a String, it is
            // the format and values begin at index 1. Otherwise the first two arguments are
            // skipped, as in a call whose format string comes second.
            var Arg1type = semanticModel.GetTypeInfo(Arg1.GetExpression());
            
            int          Before        = 1;
            
            if (Arg1type.Type.Name != "String")
            {
                Before = 2; 
            }
            
            // Parsed holds only the value arguments, so placeholder {0} maps to Parsed[0].
            var          Parsed        = new List<ArgumentSyntax>();
            
            for (int A = Before;A < Unparsed.Count ; A++)
            {
                Parsed.Add(Unparsed[A]);
            }
            
            // Matches a placeholder number followed by a closing brace, comma or colon, so {0},
            // {1,5} and {2:N2} all match, and only the digits are captured.
            var FindPId = new Regex(@"\{(?<param>[0-9]+)(\}|,|:)");
            
            var NewString = new StringBuilder(FormatString);
            
            var m = FindPId.Matches(FormatString);
            
            // first do the replacement from the last to first (hence go from the end to the beginning)
            for (int I = m.Count - 1; I >= 0; I--) 
            { 
                // Only the captured digits are swapped for the argument's source text; the braces
                // and any alignment or format part stay. Group positions refer to the unchanged
                // FormatString, and they stay valid only because later matches are edited before
                // earlier ones.
                var g = m[I].Groups["param"];
                int P = int.Parse(g.Value);
                // A placeholder number with no matching argument keeps its digits. Example: Total
                // {0} of {1} with arguments a and b becomes Total {a} of {b}, and the final text
                // $"Total {a} of {b}" is parsed into an interpolated string.
                if (P < Parsed.Count)
                {
                    var s1 = Parsed[P];
       
                    NewString.Remove(g.Index, g.Length);
                    NewString.Insert(g.Index, s1.ToString());
                }
            } 
            
            NewString.Insert(0,"$\"");
            NewString.Append("\"");
            
            // The result is parsed as a standalone expression and is not attached to the document.
            // FormatString is placed between the quotes as it is.
            return SyntaxFactory.ParseExpression(NewString.ToString()); 
        }// SyntaxNode ConvertToInterpolatedString
        
        //   ***************************************************
        //   
        //   bool IsArgumentSyntax
        //   
        //   ***************************************************        
        public bool IsArgumentSyntax (SyntaxNode node)
        {
            return node is ArgumentSyntax;
        } // bool IsArgumentSyntax
        
        //   ***************************************************
        //   
        //   bool IsLiteralExpressionSyntax     
        //   
        //   ***************************************************        
        public bool IsLiteralExpressionSyntax (SyntaxNode node)
        {
            return node is LiteralExpressionSyntax;
        } // bool IsLiteralExpressionSyntax
        
        //   ***************************************************
        //   
        //   bool IsStringLiteralSyntax
        //   
        //   ***************************************************
        public bool IsStringLiteralSyntax (SyntaxNode node)
        {
            // The kind check narrows literals to strings. Numeric, boolean and Nothing literals
            // are also LiteralExpressionSyntax but return false here.
            return node is LiteralExpressionSyntax && node.IsKind(VBKind.StringLiteralExpression);
        } // bool IsStringLiteralSyntax
        
        //   ***************************************************
        //   
        //   bool IsOnWhiteList
        //   
        //   ***************************************************        
        public bool IsOnWhiteList (SyntaxNode node)
        {
            // True for any literal, any member access such as A.B, or any call, whatever it
            // evaluates to.
            return node is LiteralExpressionSyntax ||
                   node is MemberAccessExpressionSyntax ||
                   node is InvocationExpressionSyntax;
        } // bool IsOnWhiteList
       
        //   ***************************************************
        //   
        //   SyntaxNode FindClassInProject
        //   
        //   ***************************************************
        public async Task<SyntaxNode> FindClassInProjectAsync(Project RoslynProject, string ClassName)
        {
            // Documents are searched in project order, and the first class header with exactly
            // this identifier text wins. The result is the ClassStatementSyntax header line, not
            // the ClassBlockSyntax, and partial parts in later documents are never reached.
            foreach (var ProjectDoc in RoslynProject.Documents)
            {   
                ClassStatementSyntax Found = 
                    (await (await ProjectDoc.GetSyntaxTreeAsync()).GetRootAsync()).DescendantNodes().OfType<ClassStatementSyntax>()
                                                           .Where(x => x.Identifier.ToString() == ClassName)
                                                           .FirstOrDefault();
                                            
                if (Found != null)
                {
                    return Found;
                }
            }
            
            return null;
        } // SyntaxNode FindClassInProject
        
        /// <summary>
        ///   returns the function statement for a function with the  specified name
        /// </summary>
        /// <param name="RoslynDoc"></param>
        /// <param name="FunctionName">name of the function to search for</param>
        public async Task<SyntaxNode> FindFunctionInFileAsync(Document RoslynDoc, string FunctionName)
        {             
            // Searches the whole document root, so the first matching method anywhere in the file
            // is returned, including one in a nested class.
            var Root = 
                await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

            return FindFunctionInSyntaxNode(Root, FunctionName);
        } // SyntaxNode FindFunctionInFile
        
        //   ***************************************************
        //   
        //   SyntaxNode FindFunctionInSyntaxNode
        //   
        //   ***************************************************
        public SyntaxNode FindFunctionInSyntaxNode(SyntaxNode ClassNode, 
                                           string     FunctionName, 
                                           Ref<bool>  IsEmpty = null)
        {
            // Only MethodBlockSyntax counts, meaning Sub and Function declarations that have a
            // body. Constructors, property accessors and bodiless declarations are not found.
            // Names are compared by exact text, and the first match in document order is returned.
            var FunctionStatement = 
                ClassNode.DescendantNodes().OfType<MethodBlockSyntax>()
                         .Where(x => x.SubOrFunctionStatement.Identifier.ToString() == FunctionName)
                         .FirstOrDefault();
            
            // IsEmpty is set to true both when nothing was found and when the method has no
            // statements, so a missing method reads the same as an empty one.
            if (IsEmpty != null)
            {
                if (FunctionStatement == null)
                {
                    IsEmpty.Value = true;
                }
                else
                {
                    IsEmpty.Value = FunctionStatement.Statements.Count == 0;
                }   
            }
            
           
            return FunctionStatement;
        } // SyntaxNode FindFunctionInSyntaxNode
        
        public SyntaxNode FindConstructor(SyntaxNode ClassNode, Ref<bool> IsEmpty = null)
        {
            // Uses ChildNodes rather than DescendantNodes, so only a Sub New declared directly in
            // ClassNode counts and a nested class's constructor is ignored. With several
            // overloads, the first one is returned.
            var Constructor = ClassNode.ChildNodes().OfType<ConstructorBlockSyntax>().FirstOrDefault();     
            
            if (IsEmpty != null)
            { 
                if (Constructor == null)
                {
                    IsEmpty.Value = true;    
                }
                else
                {
                    IsEmpty.Value = Constructor.Statements.Count == 0; 
                }
            }
            
            return Constructor;
        } // SyntaxNode FindConstructor

        //   ***************************************************
        //   
        //   SyntaxNode FindMethodCallInFunctionNode
        //   
        //   ***************************************************
        public SyntaxNode FindMethodCallInFunctionNode (SyntaxNode FunctionNode, string TargetName)
        {
            // Compares the callee text exactly, so TargetName Foo matches Foo() and Foo(1) but not
            // Me.Foo(). Matches come in pre-order, so an outer call is found before a call inside
            // its arguments.
            var TargetCall = 
                FunctionNode.DescendantNodes().OfType<InvocationExpressionSyntax>()
                            .Where(x => x.Expression?.ToString() == TargetName)
                            .FirstOrDefault();
                                            
            return TargetCall;
        } // SyntaxNode FindMethodCallInFunctionNode

        /// <summary>
        ///  Returns the root node of the class that inherits from UserControl or Form and is therefore the apparent subject of the form/control page.
        /// </summary>
        /// <param name="RoslynDoc"></param>
        /// <param name="ClassName">classname between class and inherits keyword</param>
        /// <param name="FullName">fully qualified class name</param>
        /// <returns>the root node or null - also sets ClassName, FullName and FocType when passing in the string and enumeration </returns>
        public async Task<SyntaxNode> FormControlPageClassAsync (Document RoslynDoc, 
                                                                  Ref<string> ClassName = null, 
                                                                  Ref<string> FullName = null, 
                                                                  Ref<enumFormOrControl> FocType = null)
        {
            // Classes are checked in document order, and the first one whose base chain reaches a
            // recognised base type is returned. The optional Ref outputs are filled only on that
            // match, so they keep their earlier values when null is returned.
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var semanticModel = await RoslynDoc.GetSemanticModelAsync();

            foreach (var ClassElement in root.DescendantNodes().OfType<ClassBlockSyntax>())
            {
                var FocT =  GetIsFormControlPage(semanticModel, ClassElement);

                if (FocT != enumFormOrControl.NoneOfThem)
                {
                    if (ClassName != null)
                    {
                        ClassName.Value = ClassElement.ClassStatement.Identifier.ToString();
                    }

                    if (FullName != null)
                    {
                        // The declared symbol's ToString gives the fully qualified name, such as
                        // MyApp.MainForm.
                        var symbol  = semanticModel.GetDeclaredSymbol(ClassElement);
                        FullName.Value = symbol.ToString();
                    }

                    if (FocType != null)
                    {
                        FocType.Value = FocT;
                    }

                    return ClassElement;
                }
             }

            return null;
        } // Task<SyntaxNode> FormControlPageClassAsync
        
        //   ***************************************************
        //   
        //   enumFormOrControl GetIsFormControlPage
        //   
        //   ***************************************************
        private enumFormOrControl GetIsFormControlPage (SemanticModel Model, ClassBlockSyntax ClassElement)
        {
            enumFormOrControl Result = enumFormOrControl.NoneOfThem;
            
            // Walks the base classes from the nearest one upward and stops when Result changes.
            // Example: MainForm inheriting BaseForm, which inherits System.Windows.Forms.Form,
            // finds no match at BaseForm and gets Form on the next step. The else branch keeps
            // Result at NoneOfThem for unmatched bases.
            var symbol  = Model.GetDeclaredSymbol(ClassElement);
            
            for (var b=symbol?.BaseType ; b != null && Result == enumFormOrControl.NoneOfThem; b = b.BaseType)
            {
                // Bases are compared by the symbol's full display string. Several types share a
                // category: three different base types map to Control, and three to Window.
                string st = b.ToString();
                
                if (st == "System.Windows.Forms.Form")
                {
                    Result = enumFormOrControl.Form;
                }
                else if (st == "System.Windows.Forms.UserControl")
                {
                    Result = enumFormOrControl.Control;
                }
                else if (st == "Microsoft.Office.Tools.Ribbon.OfficeRibbon")
                {
                    Result = enumFormOrControl.Control;
                }
                else if (st == "AddinExpress.MSO.ADXAddinModule")
                {
                    Result = enumFormOrControl.Control;
                }
                else if (st == "System.Web.UI.Page")
                {
                    Result = enumFormOrControl.WebPage;
                }
                else if (st == "System.Web.UI.UserControl")
                {
                    Result = enumFormOrControl.WebControl;
                }
                else if (st == "System.Web.UI.MasterPage")
                {
                    Result = enumFormOrControl.MasterPage;
                }
                else if (st == "System.Windows.Window")
                {
                    Result = enumFormOrControl.Window;
                }
                else if (st == "System.Windows.Controls.UserControl")
                {
                    Result = enumFormOrControl.WpfUserControl;
                }
                else if (st == "Windows.UI.Xaml.Controls.Page")
                {
                    Result = enumFormOrControl.Window;
                }
                else if (st == "Windows.UI.Xaml.Controls.UserControl")
                {
                    Result = enumFormOrControl.Window;
                }
                else
                {
                    Result = enumFormOrControl.NoneOfThem;
                }
            }

            return Result;
        } // enumFormOrControl GetIsFormControlPage       
        
        //   ***************************************************
        //   
        //   Task InsertAtEndOfModuleAsync
        //   
        //   ***************************************************
        public async Task InsertAtEndOfModuleAsync(DocumentEditor RoslyinDocEditor, 
                                                   SyntaxNode     NewNode)
        {
            // DocumentEditor addresses edits by nodes of the original tree, so the anchor is taken
            // from OriginalDocument even when edits are already queued. The new node goes after
            // the last child of the compilation unit, which must have at least one child node.
            var oRoot = await (await RoslyinDocEditor.OriginalDocument.GetSyntaxTreeAsync()).GetRootAsync();
            
            RoslyinDocEditor.InsertAfter(oRoot.ChildNodes().Last(), NewNode);
        } // Task InsertAtEndOfModuleAsync
        
        //   ***************************************************
        //   
        //   Task AddMLHideToLineAsync
        //   
        //   ***************************************************
        public async Task AddMLHideToLineAsync (SyntaxNode node, 
                                                Dictionary<SyntaxTrivia, SyntaxTrivia>  TriviaReplacementList,
                                                string MlHideCommentString,
                                                bool Hide)
        {
            await Task.CompletedTask;
            // Climbs one ancestor at a time until one contains an end-of-line trivia starting
            // after the node's start. The first such trivia in document order ends the node's
            // line. Nothing is recorded if no ancestor has one.
            SyntaxNode Parent = node;
            bool Finished = false;
            
            while(!Finished && Parent.Parent != null)
            {
                Parent = Parent.Parent;
                
                // Passing true for descendIntoTrivia also visits trivia inside structured trivia
                // such as directives.
                foreach ( var Trivia in Parent.DescendantTrivia(null, true) )
                {
                    if (Trivia.Span.Start > node.Span.Start && Trivia.IsKind(VBKind.EndOfLineTrivia)) 
                    {
                        if (Hide)
                        {               
                            var Position = node.SyntaxTree.GetLineSpan(Trivia.Span).StartLinePosition;
                            // Pads so the comment starts near column 70, with at least two spaces.
                            // Example: a line ending at column 50 gets 20 spaces, and one ending
                            // at column 69 or beyond gets 2.
                            var Spaces   = 70 - Position.Character;
                            if (Spaces < 2) Spaces = 2;
                            var SpaceString = new String(' ', Spaces);
                            
                            // The comment text is carried inside the end-of-line trivia itself:
                            // the padding, an apostrophe, MlHideCommentString, then a newline.
                            SyntaxTrivia newLine = SyntaxFactory.EndOfLine(SpaceString + "'" + MlHideCommentString + System.Environment.NewLine);
                            
                            // Replacements are only collected in TriviaReplacementList for the
                            // caller to apply. Dictionary.Add throws if the same trivia is already
                            // a key, so each line end can be recorded once.
                            TriviaReplacementList.Add(Trivia, newLine);
                        }
                        else
                        {
                            // Unhiding maps that line end to a bare CRLF.
                            var newLine = SyntaxFactory.CarriageReturnLineFeed;
                            
                            TriviaReplacementList.Add(Trivia, newLine);
                        }
                        // Only the first line end after the node is recorded, and setting Finished
                        // also ends the climb through ancestors.
                        Finished = true;
                        break;
                    }
                }
            }            
        } // Task AddMLHideToLineAsync
        
        //   ***************************************************
        //   
        //   SyntaxNode ParseAndGetRoot
        //   
        //   ***************************************************
        public async Task<SyntaxNode> ParseAndGetRootAsync(string Code, bool asScript = false)
        {
            // Parses the code as a whole file and returns its first top-level member, annotated
            // for formatting. Text with several members yields only the first.
            var g = await VisualBasicSyntaxTree.ParseText(Code).GetRootAsync() as CompilationUnitSyntax;
            var results = g.Members.FirstOrDefault();
            return results.WithAdditionalAnnotations(Formatter.Annotation);
        } // SyntaxNode ParseAndGetRoot
        
        //   ***************************************************
        //   
        //   SyntaxNode ParseStatement
        //   
        //   ***************************************************
        public SyntaxNode ParseStatement(string Code)
        {
            // ParseExecutableStatement reads a single executable statement, such as a call or an
            // assignment, rather than a declaration.
            var y =  SyntaxFactory.ParseExecutableStatement(Code); ;
            return y.WithAdditionalAnnotations(Formatter.Annotation); 
        } // SyntaxNode ParseStatement
        
        //   ***************************************************
        //   
        //   SyntaxNode Get_AttributeClass_MLString
        //   
        //   ***************************************************
        public
        async Task<SyntaxNode> Get_AttributeClass_MLStringAsync(string        NewName, 
                                                                string        BaseName
                                                                 )
        {
            
            // Example: NewName MyLabel and BaseName BaseLabel give a Friend class MyLabel
            // inheriting BaseLabel, whose Sub New(StringID, text) passes ml_string(StringID, text)
            // to the base constructor. ml_Attribute_Node builds attribute usages with this
            // argument shape.
            var Code = $"\r\n" + 
                
                $"Friend Class {NewName}\r\n " +
                $" Inherits {BaseName}\r\n" +
                
                $"  Sub New ( ByVal StringID As Integer, ByVal text As String )\r\n" +
                $"    MyBase.New ( ml_string ( StringID, text ) )\r\n" +
                $"  End Sub\r\n" +
                $"End Class\r\n" ;
                
            // ParseAndGetRootAsync returns the first member of the parsed text, which is this
            // class block; the leading line break becomes its leading trivia.
            return await ParseAndGetRootAsync(Code);
        } // SyntaxNode Get_AttributeClass_MLString
        
        //   ***************************************************
        //   
        //   SyntaxNode Get_AttributeClass_Resource
        //   
        //   ***************************************************
        public
        async Task<SyntaxNode> Get_AttributeClass_ResourceAsync(string        NewName, 
                                                                string        BaseName,
                                                                string        RootNamespace)
        {
            
            // Same class shape with a single ResourceName parameter. The base constructor receives
            // My.Resources.ResourceManager.GetString(ResourceName), so the text is looked up when
            // the attribute is constructed.
            var Code = $"\r\n" + 

                $"Friend Class {NewName}\r\n " +
                $" Inherits {BaseName}\r\n" +
                
                $"  Sub New ( ByVal ResourceName As String )\r\n" +
                $"    MyBase.New ( My.Resources.ResourceManager.GetString(ResourceName) )\r\n" +
                $"  End Sub\r\n" +
                $"End Class\r\n" ;
                
            return await ParseAndGetRootAsync(Code);
        } // SyntaxNode Get_AttributeClass_Resource     
        
        //   ***************************************************
        //   
        //   SyntaxNode HideWithDoubleBrackets
        //   
        //   ***************************************************
        public SyntaxNode HideWithDoubleBrackets(RoslynPath     OldRoslynPath, 
                                                 SyntaxNode     s, 
                                                 DocumentEditor RoslyinDocEditor, 
                                                 bool           Hide)
        {
            // Returns the new node, or null when nothing changed because the parenthesis state
            // already matched Hide.
            SyntaxNode NewDoubleBrack = null;
            SyntaxNode Ancestor = s?.Parent;
            SyntaxNode Gparent  = Ancestor?.Parent;
            
            if (Hide)
            {
                // Hiding applies unless both the parent and the grandparent are already
                // parenthesized expressions. A single pair does not count, so (x) becomes ((x)).
                if (!Ancestor.IsKind(VBKind.ParenthesizedExpression) || !Gparent.IsKind(VBKind.ParenthesizedExpression))
                { 

                    // The trivia moves from s onto the outer parenthesis so the surrounding
                    // spacing is kept, while the inner node is left bare.
                    var BareNode = s.WithoutTrivia(); 
                    NewDoubleBrack =  SyntaxFactory.ParenthesizedExpression(SyntaxFactory.ParenthesizedExpression((BareNode as ExpressionSyntax)));
                    NewDoubleBrack = NewDoubleBrack.WithTriviaFrom(s);

                    // AddLeafWithIndex is called once for each of the two parenthesis levels added
                    // around the node.
                    OldRoslynPath.AddLeafWithIndex(0, BareNode.RawKind);
                    OldRoslynPath.AddLeafWithIndex(0, BareNode.RawKind);

                    RoslyinDocEditor.ReplaceNode(s, NewDoubleBrack);
                }
            }
            else
            {
                // Unhiding removes both levels at once by putting s, with the grandparent's
                // trivia, in place of the outer parenthesis. RemoveLeaf is then told that two
                // levels went away.
                if (Ancestor.IsKind(VBKind.ParenthesizedExpression) && Gparent.IsKind(VBKind.ParenthesizedExpression))
                { 
                    NewDoubleBrack = s.WithTriviaFrom(Gparent);
                    RoslyinDocEditor.ReplaceNode(Gparent, NewDoubleBrack);
                    OldRoslynPath.RemoveLeaf(2, NewDoubleBrack.RawKind);
                }
            }
            
            return NewDoubleBrack;
        } // SyntaxNode HideWithDoubleBrackets
        
        //   ***************************************************
        //   
        //   SyntaxNode FindAddHandlerLanguageChanged
        //   
        //   ***************************************************
        public SyntaxNode FindAddHandlerLanguageChanged (SyntaxNode RoslynClass)
        {
            // Handler statements are matched by their whole text: any AddHandler statement with
            // LanguageChanged later in it, such as AddHandler Obj.LanguageChanged, AddressOf
            // OnLanguage. The regex is case-sensitive, and the first match in document order is
            // returned.
            var ReForm = new Regex("AddHandler.*LanguageChanged");
            
            foreach (var oAddRemove in RoslynClass.DescendantNodes().OfType<AddRemoveHandlerStatementSyntax>()) 
            {
                if (oAddRemove.Kind() == SyntaxKind.AddHandlerStatement)
                {
                    string ss = oAddRemove.ToString();
                    
                    if (ReForm.IsMatch(ss)) return oAddRemove;
                }                
            }
                
            return null;
        } // SyntaxNode FindAddHandlerLanguageChanged 
        
        //   ***************************************************
        //   
        //   SyntaxNode FindRemoveHandlerLanguageChanged
        //   
        //   ***************************************************
        public SyntaxNode FindRemoveHandlerLanguageChanged (SyntaxNode RoslynClass)
        {
            // Mirror of FindAddHandlerLanguageChanged for RemoveHandler. The kind check is needed
            // because AddHandler and RemoveHandler statements share one syntax type.
            var ReForm = new Regex("RemoveHandler.*LanguageChanged");
            
            foreach (var oAddRemove in RoslynClass.DescendantNodes().OfType<AddRemoveHandlerStatementSyntax>()) 
            {
                if (oAddRemove.Kind() == SyntaxKind.RemoveHandlerStatement)
                {
                    string ss = oAddRemove.ToString();
                    
                    if (ReForm.IsMatch(ss)) return oAddRemove;
                }                
            }
                
            return null;
        } // SyntaxNode FindRemoveHandlerLanguageChanged 
        
        //   ***************************************************
        //   
        //   void AddToEndOfMethod
        //   
        //   ***************************************************    
        public void AddToEndOfMethod(DocumentEditor RoslynDocEditor, 
                                     SyntaxNode MethodNode,
                                     SyntaxNode NewStatement)
        {
            // Inserts after the last statement of a Sub or Function body or of a constructor; any
            // other node kind is ignored. The body must hold at least one statement, since Last
            // has nothing to return otherwise.
            var asMethodBlock = MethodNode as MethodBlockSyntax;
            var asConstructorBlock = MethodNode as ConstructorBlockSyntax;
            
            if (asMethodBlock != null)
            {                                
                RoslynDocEditor.InsertAfter(asMethodBlock.Statements.Last(), NewStatement);
            }
            else if (asConstructorBlock != null)
            {               
                RoslynDocEditor.InsertAfter(asConstructorBlock.Statements.Last(), NewStatement);
            }
        } // void AddToEndOfMethod
         
        //   ***************************************************
        //   
        //   List<string> GetClassesInFile
        //   
        //   ***************************************************
       public List<string> GetClassesInFile(Document RoslynDoc, SyntaxNode Root, SemanticModel Model)
        {
            var Result = new List<string>();
            
            // Returns fully qualified class names in document order. A class split into several
            // Partial parts within the file appears once for each part.
            foreach (var ClassElement in Root.DescendantNodes().OfType<ClassStatementSyntax>())
            {                
                var ClassName = Model.GetDeclaredSymbol(ClassElement);
                
                Result.Add(ClassName.ToString());
            }
            
            return Result;
        } // List<string> GetClassesInFile
       
        //   ***************************************************
        //   
        //   Task UpdateRootNamespaceAsync
        //   
        //   ***************************************************
        public async Task UpdateRootNamespaceAsync(string             namespaceName, 
                                                   Document           RoslynDoc,
                                                   DocumentEditor     RoslynEditor)
        {
            // Finds the RootNamespace field by the first name of its first declarator and rewrites
            // it as Public Const RootNamespace As string = "value", keeping the old trivia.
            // Example: MyApp gives the initializer "MyApp". Only the first such field changes, and
            // nothing is added when none exists.
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            
            foreach (var oField in root.DescendantNodes().OfType<FieldDeclarationSyntax>())
            {
                if (oField.Declarators.First().Names.First().Identifier.ValueText == "RootNamespace")
                {
                    var IdentifierToken = SyntaxFactory.Identifier("RootNamespace");
                    var LiteralNode     = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                                    SyntaxFactory.Literal(namespaceName));
                    var TypeNameSyntax  = SyntaxFactory.ParseTypeName("string");
                    var AsClauseNode    = SyntaxFactory.SimpleAsClause(TypeNameSyntax);
                    
                    var EqValueNode     = SyntaxFactory.EqualsValue(LiteralNode);
                    var VarDecNode      = SyntaxFactory.VariableDeclarator(SyntaxFactory.ModifiedIdentifier(IdentifierToken))
                                            .WithAsClause(AsClauseNode).WithInitializer(EqValueNode);
                    // Factory-built nodes have no whitespace, so NormalizeWhitespace adds the
                    // spaces between keywords before the old field's trivia is copied on.
                    var FieldDecNode    = SyntaxFactory.FieldDeclaration(VarDecNode)
                                                       .AddModifiers(SyntaxFactory.Token(VBKind.PublicKeyword),
                                                                     SyntaxFactory.Token(VBKind.ConstKeyword))
                                                       .NormalizeWhitespace("    ", "\r\n", false);
                    
                    RoslynEditor.ReplaceNode(oField, FieldDecNode.WithTriviaFrom(oField));
                    return;
                }
            }
        } // Task UpdateRootNamespaceAsync
       
        //   ***************************************************
        //   
        //   Task UpdateSupportedCulturesAsync
        //   
        //   ***************************************************    
        public async Task UpdateSupportedCulturesAsync(string             SupportedCulturesDefinition, 
                                                       Document           RoslynDoc,
                                                       DocumentEditor     RoslynEditor)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            bool Found = false;
            // The definition text is parsed into its first top-level member. That member replaces
            // the SupportedCultures field or, when the field is missing, is appended after the
            // last member of the module named exactly MLString. With neither present, nothing is
            // queued.
            var ParsedSC = await ParseAndGetRootAsync(SupportedCulturesDefinition);
             
            foreach (var oField in root.DescendantNodes().OfType<FieldDeclarationSyntax>())
            {
                if (oField.Declarators.First().Names.First().Identifier.ValueText == "SupportedCultures")
                {
                    RoslynEditor.ReplaceNode(oField, ParsedSC.WithTriviaFrom(oField));
                    Found = true;
                    break;
                }
            }
            
            if (!Found)
            { 
                var MlString = root.DescendantNodes().OfType<ModuleBlockSyntax>()
                    .Where(x => x.ModuleStatement.Identifier.ToString() == "MLString").FirstOrDefault();
                
                if (MlString != null)
                {               
                    RoslynEditor.InsertAfter(MlString.Members.Last(), ParsedSC);
                }
            }
        } // Task UpdateSupportedCulturesAsync
        
        //   ***************************************************
        //   
        //   Task<SyntaxNode> UpdateRootNamespaceAsync
        //   
        //   ***************************************************      
        public async Task<SyntaxNode> UpdateRootNamespaceAsync(SyntaxNode         Root, 
                                                               string             namespaceName)
        {
            // Works on an immutable root instead of an editor and returns the changed tree, which
            // the caller must use. The field built here is Public RootNamespace As string, without
            // Const.
            bool Found = false;
            await Task.CompletedTask;
            var IdentifierToken = SyntaxFactory.Identifier("RootNamespace");
            var LiteralNode     = SyntaxFactory.LiteralExpression(VBKind.StringLiteralExpression,
                                                            SyntaxFactory.Literal(namespaceName));
            var TypeNameSyntax  = SyntaxFactory.ParseTypeName("string");
            var AsClauseNode    = SyntaxFactory.SimpleAsClause(TypeNameSyntax);
            
            var EqValueNode     = SyntaxFactory.EqualsValue(LiteralNode);
            var VarDecNode      = SyntaxFactory.VariableDeclarator(SyntaxFactory.ModifiedIdentifier(IdentifierToken))
                                    .WithAsClause(AsClauseNode).WithInitializer(EqValueNode);
            var FieldDecNode    = SyntaxFactory.FieldDeclaration(VarDecNode)
                                               .AddModifiers(SyntaxFactory.Token(VBKind.PublicKeyword))
                                               .NormalizeWhitespace("    ", "\r\n", false);
            
            // An existing RootNamespace field is replaced in place. ReplaceNode returns a new
            // root, and the loop breaks right away because the remaining nodes belong to the old
            // tree.
            foreach (var Node in Root.DescendantNodes().OfType<FieldDeclarationSyntax>())
            {
                if (Node.Declarators.First().Names.First().Identifier.ValueText == "RootNamespace")
                {
                    Root = Root.ReplaceNode(Node, FieldDecNode.WithTriviaFrom(Node));
                    Found = true;
                    break;
                }
            }
            
            // When the field is missing, it goes before the first member of the MLString module
            // with a trailing 'MLHIDE comment and CRLF. That module must exist and must already
            // have a member.
            if (!Found)
            {
                var oModule = Root.DescendantNodes().OfType<ModuleBlockSyntax>()
                        .Where(x => x.ModuleStatement.Identifier.ToString() == "MLString").FirstOrDefault();
                
                Root = Root.InsertNodesBefore (oModule.Members.First(), new FieldDeclarationSyntax[] {
                            FieldDecNode.WithTrailingTrivia(SyntaxFactory.CommentTrivia("  'MLHIDE"), SyntaxFactory.CarriageReturnLineFeed)
                                    .WithAdditionalAnnotations(Formatter.Annotation)});
            }
            
            return Root;
        } // Task<SyntaxNode> UpdateRootNamespaceAsync
        
        //   ***************************************************
        //   
        //   Task<SyntaxNode> UpdateSupportedCulturesAsync
        //   
        //   ***************************************************
        public async Task<SyntaxNode> UpdateSupportedCulturesAsync(SyntaxNode        Root, 
                                                                   string            SupportedCulturesDefinition)
        {
            bool Found = false;
            // Same steps as the root-based UpdateRootNamespaceAsync, and it returns the new root.
            // Unlike the editor overload, which appends after the module's last member, this one
            // inserts the parsed definition before the first member, tagged with 'MLHIDE.
            var ParsedSC = await ParseAndGetRootAsync(SupportedCulturesDefinition);
        
            foreach (var Node in Root.DescendantNodes().OfType<FieldDeclarationSyntax>())
            {
                if (Node.Declarators.First().Names.First().Identifier.ValueText == "SupportedCultures")
                {
                    Root = Root.ReplaceNode(Node, ParsedSC.WithTriviaFrom(Node));
                    Found = true;
                    break;
                }
            }
            
            if (!Found)
            {
                var oModule = Root.DescendantNodes().OfType<ModuleBlockSyntax>()
                        .Where(x => x.ModuleStatement.Identifier.ToString() == "MLString").FirstOrDefault();
                
                Root = Root.InsertNodesBefore (oModule.Members.First(), new SyntaxNode[] {
                            ParsedSC.WithTrailingTrivia(SyntaxFactory.CommentTrivia("  'MLHIDE"), SyntaxFactory.CarriageReturnLineFeed)
                                    .WithAdditionalAnnotations(Formatter.Annotation)});            
            }                
            
            return Root;
        } // Task<SyntaxNode> UpdateSupportedCulturesAsync
        
        //   ***************************************************
        //   
        //   Task UpdateUseMlRuntimeDirectiveAsync
        //   
        //   ***************************************************        
        public async Task UpdateUseMlRuntimeDirectiveAsync(bool           MlRuntimePresent,
                                                           Document       RoslynDoc,
                                                           DocumentEditor RoslynEditor)
        {
            // Directives are walked in file order, and only the first #Const USE_PROJECT_MLRUNTIME
            // is considered. When none exists, nothing is added.
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            ConstDirectiveTriviaSyntax PreviousSetting = null;
            DirectiveTriviaSyntax dt = root.GetFirstDirective();
            
            while (dt != null)
            {
                var ConstDir = dt as ConstDirectiveTriviaSyntax;
                
                if (ConstDir != null)
                {
                    if (ConstDir.Name.ValueText == "USE_PROJECT_MLRUNTIME")
                    {                        
                        PreviousSetting = ConstDir;
                        break;
                    }
                }
                
                dt=dt.GetNextDirective();
            }
            
            if (PreviousSetting != null)
            {
                if (MlRuntimePresent)
                {
                    // The current value is compared by its text without trivia. A value written as
                    // true in lower case is rewritten to True, while a value already spelled True
                    // or False is left alone.
                    if (PreviousSetting.Value.ToString() != "True")
                    {
                        // A True literal is obtained by parsing a small assignment and taking its
                        // literal. The directive is then rebuilt with the old directive's trivia,
                        // so it keeps its place and its line break.
                        var LiteralNode = VisualBasicSyntaxTree.ParseText("a = True").GetRoot().DescendantNodes().OfType<LiteralExpressionSyntax>().FirstOrDefault();
                        
                        var NewConstDir = SyntaxFactory.ConstDirectiveTrivia("USE_PROJECT_MLRUNTIME", LiteralNode)
                                                        .NormalizeWhitespace("    ", "\r\n", false)
                                                        .WithTriviaFrom(PreviousSetting)
                                                        .WithAdditionalAnnotations(Formatter.Annotation);                        
                        
                        RoslynEditor.ReplaceNode(PreviousSetting, NewConstDir);
                    }
                }
                else
                {
                    if (PreviousSetting.Value.ToString() != "False")
                    {
                        // Same rebuild with False when MlRuntimePresent is false.
                        var LiteralNode = VisualBasicSyntaxTree.ParseText("a = False").GetRoot().DescendantNodes().OfType<LiteralExpressionSyntax>().FirstOrDefault();
                        
                        var NewConstDir = SyntaxFactory.ConstDirectiveTrivia("USE_PROJECT_MLRUNTIME", LiteralNode)
                                                        .NormalizeWhitespace("    ", "\r\n", false)
                                                        .WithTriviaFrom(PreviousSetting)
                                                        .WithAdditionalAnnotations(Formatter.Annotation);        
                       
                        RoslynEditor.ReplaceNode(PreviousSetting, NewConstDir);
                    }
                }   
            }            
        } // Task UpdateUseMlRuntimeDirectiveAsync
        
        //   ***************************************************
        //   
        //   SyntaxNode ParseWholeFile
        //   
        //   *************************************************** 
        public SyntaxNode ParseWholeFile(string FileName)
        {
            // Reads the file text and parses it without a compilation, so the returned root has no
            // semantic model. Read errors surface from File.ReadAllText.
            var  tree   = VisualBasicSyntaxTree.ParseText(File.ReadAllText(FileName));
            var  Result = tree.GetCompilationUnitRoot();
          
          return Result;
        } // SyntaxNode ParseWholeFile
        
        //   ***************************************************
        //   
        //   SyntaxNode Insert_MLHIDEFILE
        //   
        //   ***************************************************
        public SyntaxNode Insert_MLHIDEFILE(SyntaxNode Root)
        {
            // Root.GetLeadingTrivia is the leading trivia of the first token, so the marker goes
            // before any existing leading comments at the very top. The marker is an end-of-line
            // trivia whose text is 'MLHIDEFILE plus a newline, and a new root is returned.
            var FileBlock = Root as CompilationUnitSyntax;
            var OldList   = Root.GetLeadingTrivia();
            var NewList   = OldList.Insert(0, SyntaxFactory.EndOfLine("'MLHIDEFILE" + System.Environment.NewLine));
            var NewFile   = FileBlock.WithLeadingTrivia(NewList);
            
            return NewFile;
        } // SyntaxNode Insert_MLHIDEFILE
        
        //   ***************************************************
        //   
        //   bool Locate_MLHIDEFILE
        //   
        //   ***************************************************        
        public bool Locate_MLHIDEFILE(SyntaxTree Tree, SyntaxNode Root) 
        {   
            // Scans every trivia, including trivia inside directives, and returns true at the
            // first CommentTrivia whose text passes ContainsNoCase for MLHIDEFILE. Only
            // CommentTrivia is tested, so marker text held in end-of-line trivia, as built by
            // Insert_MLHIDEFILE and AddMLHideToLineAsync, is found only after the text has been
            // parsed again.
            foreach (var Seg in Root.DescendantTrivia(null, true)) // bool descendIntoTrivia
            {
                if (Seg.IsKind(VBKind.CommentTrivia)) 
                { 
                    if (Seg.ToString().ContainsNoCase ("MLHIDEFILE")) return true;
                }
            }
            
            return false;
        } // bool Locate_MLHIDEFILE
    } // public class RoslynUtilVB 
} // namespace MultiLangCodeParser
