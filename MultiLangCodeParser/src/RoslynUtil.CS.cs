/*
 * Builds and edits C# syntax for the localization tool. It creates literal, invocation and
 * statement nodes, finds methods, constructors, calls, event subscriptions and fields, switches a
 * preprocessor symbol, and rewrites String.Format calls as interpolated strings. Some methods
 * queue their edits on a caller's DocumentEditor, which applies them only when the caller takes
 * its changed document: InsertCallAfterCall, HideWithDoubleBrackets, the editor overloads of
 * UpdateRootNamespaceAsync and UpdateSupportedCulturesAsync, and UpdateUseMlRuntimeDirectiveAsync.
 * Others return a new immutable root: AddFirstUsingNamespace, ReplaceOrInsertInMl,
 * Insert_MLHIDEFILE. AddMLHideToLineAsync only records trivia swaps in a dictionary that the
 * caller applies later in one pass.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.CodeAnalysis.Formatting;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

using MultiLangBase;
using MultiLangCommon;

namespace MultiLangCodeParser
{
    /// <summary>
    /// The C# counterparts of the Visual Basic helper's members that RoslynUtil calls.
    /// </summary>
    public partial class RoslynUtilCS
    {
        /// <summary>
        /// The result is a literal whose parent and grandparent are both ParenthesizedExpression
        /// nodes. HideWithDoubleBrackets tests for exactly that shape, so a node built here already
        /// counts as hidden.
        /// </summary>
        public ExpressionSyntax LiteralStringDoubleBracketsNode(string UnescapedText, bool IsVerbatim)
        {
            return SyntaxFactory.ParenthesizedExpression(SyntaxFactory.ParenthesizedExpression(LiteralStringNode(UnescapedText, IsVerbatim)));
        }

        /// <summary>
        /// Builds the statement "MethodName();" with no arguments. The Formatter annotation lets a
        /// later format pass lay it out. InsertCallAfterCall casts the result to StatementSyntax.
        /// </summary>
        public SyntaxNode SimpleInvocationNode(string MethodName)
        {
            return SyntaxFactory.ExpressionStatement(SyntaxFactory.InvocationExpression(SyntaxFactory.IdentifierName(MethodName)))
                                .WithAdditionalAnnotations(Formatter.Annotation);
        }

        /// <summary>
        /// Adds a call to NewCall after the statement calling ExistingCall, or at the top of the
        /// method when there is no such call. Nothing is added when NewCall is already called.
        /// </summary>
        public void InsertCallAfterCall(DocumentEditor RoslynEditor, SyntaxNode FunctionNode, string ExistingCall, string NewCall)
        {
            // NewCall is checked first, so running this again on the same method adds no second
            // call.
            if (FindMethodCallInFunctionNode(FunctionNode, NewCall) != null) return;

            var NewMethodCall = SimpleInvocationNode(NewCall) as StatementSyntax;
            var MethodCallNode = FindMethodCallInFunctionNode(FunctionNode, ExistingCall);
            // FunctionNode must be a BaseMethodDeclarationSyntax. Body is read only when
            // ExistingCall is not found, so a block body is needed in that case.
            var Body = (FunctionNode as BaseMethodDeclarationSyntax).Body;

            // When the call is written as its own statement, Parent is that ExpressionStatement,
            // so the new call goes after the whole statement. Example: ExistingCall
            // "InitializeComponent" and NewCall "Setup" turn "InitializeComponent();" into
            // "InitializeComponent(); Setup();".
            if (MethodCallNode != null)
                RoslynEditor.InsertAfter(MethodCallNode.Parent, NewMethodCall);
            else if (Body.Statements.Count == 0)
                RoslynEditor.ReplaceNode(Body, Body.AddStatements(NewMethodCall));
            else
                RoslynEditor.InsertBefore(Body.Statements.First(), NewMethodCall);
        }

        /// <summary>
        /// Call only when the file has no using directive at all.
        /// </summary>
        public SyntaxNode AddFirstUsingNamespace(string namespaceName, SyntaxNode Root)
        {
            // AddUsings appends to the compilation unit's using list. The cast requires Root to be
            // a CompilationUnitSyntax.
            return (Root as CompilationUnitSyntax).AddUsings(UsingStatement(namespaceName));
        }

        /// <summary>
        /// Returns the String.Format call when the literal is one of its direct arguments.
        /// </summary>
        public SyntaxNode CheckForStringFormat(SyntaxNode s)
        {
            // For a direct argument, the literal's parent is an ArgumentSyntax, its grandparent
            // the ArgumentListSyntax and its great-grandparent the invocation. A literal nested
            // deeper, for example inside a concatenation, does not reach the call.
            var Invocation = s.Parent?.Parent?.Parent as InvocationExpressionSyntax;

            // The expression text is compared ignoring case, so "string.Format" matches too.
            // "System.String.Format" does not, because its text differs.
            if (Invocation != null && Invocation.Expression.ToString().Equals("String.Format", StringComparison.InvariantCultureIgnoreCase))
            {
                return Invocation;
            }

            return null;
        }

        /// <summary>
        /// Builds $"..." from a String.Format call: each numbered placeholder of FormatString gets
        /// the source text of its argument. A first argument that is not a string is taken as a
        /// format provider.
        /// </summary>
        public async Task<SyntaxNode> ConvertToInterpolatedStringAsync(Document RoslynDoc, SyntaxNode s, string FormatString)
        {
            var semanticModel = await RoslynDoc.GetSemanticModelAsync();
            var Unparsed = (s as InvocationExpressionSyntax).ArgumentList.Arguments;

            // When the first argument is not a String, it is a provider, and the format string is
            // the second argument, so two arguments are skipped. Otherwise only the format string
            // is skipped. Parsed[P] then fills placeholder {P}. Example: String.Format(culture,
            // "{0} of {1}", a, b) gives Before = 2 and Parsed = [a, b].
            int Before = semanticModel.GetTypeInfo(Unparsed[0].Expression).Type.Name != "String" ? 2 : 1;
            var Parsed = Unparsed.Skip(Before).ToList();

            // Only the digits are captured, so alignment and format parts survive. Example:
            // "{1:D2}" with Parsed[1] = n becomes "{n:D2}".
            var FindPId = new Regex(@"\{(?<param>[0-9]+)(\}|,|:)");
            var NewString = new StringBuilder(FormatString);
            var m = FindPId.Matches(FormatString);

            // Replacing from the last match backwards keeps the Index values of earlier matches
            // valid, even when the lengths change.
            for (int I = m.Count - 1; I >= 0; I--)
            {
                var g = m[I].Groups["param"];
                int P = int.Parse(g.Value);
                // A placeholder number beyond the argument count is left as written.
                if (P < Parsed.Count)
                {
                    NewString.Remove(g.Index, g.Length);
                    NewString.Insert(g.Index, Parsed[P].ToString());
                }
            }

            // FormatString goes between the quotes unchanged. Any escaping the interpolated
            // literal needs must already be in it.
            NewString.Insert(0, "$\"");
            NewString.Append("\"");

            return SyntaxFactory.ParseExpression(NewString.ToString());
        }

        public async Task<SyntaxNode> FindFunctionInFileAsync(Document RoslynDoc, string FunctionName)
        {
            // The whole file is searched, including nested and partial classes declared in it.
            var Root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

            return FindFunctionInSyntaxNode(Root, FunctionName);
        }

        /// <summary>
        /// IsEmpty is true when the method is missing or its body has no statements.
        /// </summary>
        public SyntaxNode FindFunctionInSyntaxNode(SyntaxNode ClassNode, string FunctionName, Ref<bool> IsEmpty = null)
        {
            // Only ordinary methods are considered, not constructors. With overloads, the first in
            // document order wins, and methods of nested classes are searched as well.
            var Function = ClassNode.DescendantNodes().OfType<MethodDeclarationSyntax>()
                                    .FirstOrDefault(x => x.Identifier.ToString() == FunctionName);

            if (IsEmpty != null)
            {
                // A method without a block body, such as an expression-bodied one, has Body ==
                // null and is reported as not empty.
                IsEmpty.Value = Function == null || (Function.Body != null && Function.Body.Statements.Count == 0);
            }

            return Function;
        }

        public SyntaxNode FindConstructor(SyntaxNode ClassNode, Ref<bool> IsEmpty = null)
        {
            // Only direct members of ClassNode are searched, so constructors of nested classes are
            // skipped. With several constructors, the first declared is returned.
            var Constructor = ClassNode.ChildNodes().OfType<ConstructorDeclarationSyntax>().FirstOrDefault();

            if (IsEmpty != null)
            {
                IsEmpty.Value = Constructor == null || (Constructor.Body != null && Constructor.Body.Statements.Count == 0);
            }

            return Constructor;
        }

        /// <summary>
        /// Compares the call target's text exactly, so "this.Foo" does not match "Foo".
        /// </summary>
        public SyntaxNode FindMethodCallInFunctionNode(SyntaxNode FunctionNode, string TargetName)
        {
            // The search covers everything inside the method, lambdas included. The first call in
            // document order is returned, or null when none matches.
            return FunctionNode.DescendantNodes().OfType<InvocationExpressionSyntax>()
                               .FirstOrDefault(x => x.Expression?.ToString() == TargetName);
        }

        /// <summary>
        /// Returns the first class whose base chain includes a known form, control or page type,
        /// and sets ClassName, FullName and FocType when they are passed.
        /// </summary>
        public async Task<SyntaxNode> FormControlPageClassAsync(Document RoslynDoc, Ref<string> ClassName = null, Ref<string> FullName = null, Ref<enumFormOrControl> FocType = null)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var semanticModel = await RoslynDoc.GetSemanticModelAsync();

            foreach (var ClassElement in root.DescendantNodes().OfType<ClassDeclarationSyntax>())
            {
                // BaseType starts at the direct base class, and the loop climbs until UiType maps
                // a base's display name to a value other than NoneOfThem, or the chain ends.
                var symbol = semanticModel.GetDeclaredSymbol(ClassElement);
                var FocT = enumFormOrControl.NoneOfThem;

                for (var b = symbol?.BaseType; b != null && FocT == enumFormOrControl.NoneOfThem; b = b.BaseType)
                {
                    FocT = FormsAndControls.UiType(b.ToString());
                }

                if (FocT != enumFormOrControl.NoneOfThem)
                {
                    if (ClassName != null) ClassName.Value = ClassElement.Identifier.ToString();
                    // symbol.ToString() gives the namespace-qualified display name, while
                    // ClassName holds only the identifier.
                    if (FullName != null) FullName.Value = symbol.ToString();
                    if (FocType != null) FocType.Value = FocT;

                    // Only the first matching class in document order is reported. Any later form
                    // or control class in the same file is ignored.
                    return ClassElement;
                }
            }

            return null;
        }

        /// <summary>
        /// Queues the replacement of the trailing trivia of the node's line: with Hide a comment
        /// holding MlHideCommentString (padded to column 70) and the line break, otherwise a bare
        /// line break, which drops an existing comment.
        /// </summary>
        public async Task AddMLHideToLineAsync(SyntaxNode node, Dictionary<SyntaxTrivia, SyntaxTrivia> TriviaReplacementList, string MlHideCommentString, bool Hide)
        {
            // Nothing here awaits real work; this line only gives the async method an await.
            await Task.CompletedTask;
            SyntaxNode Parent = node;
            bool Finished = false;

            // Each step widens the search to the next ancestor until one contains a line break
            // after the node's start. That break ends the line on which the node begins.
            while (!Finished && Parent.Parent != null)
            {
                Parent = Parent.Parent;

                foreach (var Trivia in Parent.DescendantTrivia(null, true))
                {
                    // Trivia is enumerated in document order, so the first end-of-line found after
                    // the node's start is the nearest one.
                    if (Trivia.Span.Start > node.Span.Start && Trivia.IsKind(SyntaxKind.EndOfLineTrivia))
                    {
                        if (Hide)
                        {
                            var Position = node.SyntaxTree.GetLineSpan(Trivia.Span).StartLinePosition;
                            // The padding puts "//" at column 70 when the line break sits at
                            // column 30 (40 spaces). From column 68 on, it falls back to 2 spaces.
                            var Spaces = Math.Max(2, 70 - Position.Character);

                            // The comment text is stored inside the end-of-line trivia itself.
                            // Dictionary.Add throws if this line break is already a key, so two
                            // nodes on one line cannot both be queued.
                            TriviaReplacementList.Add(Trivia, SyntaxFactory.EndOfLine(new String(' ', Spaces) + "//" + MlHideCommentString + Environment.NewLine));
                        }
                        else
                        {
                            // The bare replacement is always CRLF, unlike the hide branch, which
                            // uses Environment.NewLine.
                            TriviaReplacementList.Add(Trivia, SyntaxFactory.CarriageReturnLineFeed);
                        }
                        Finished = true;
                        break;
                    }
                }
            }
        }

        public SyntaxNode ParseStatement(string Code)
        {
            // Parses a single statement from Code. The annotation lets a format pass adjust its
            // layout once it has been inserted.
            return SyntaxFactory.ParseStatement(Code).WithAdditionalAnnotations(Formatter.Annotation);
        }

        /// <summary>
        /// Hide wraps the expression in two pairs of parentheses (unless it already is); unhide
        /// takes them off. OldRoslynPath follows the node's new depth.
        /// </summary>
        public SyntaxNode HideWithDoubleBrackets(RoslynPath OldRoslynPath, SyntaxNode s, DocumentEditor RoslyinDocEditor, bool Hide)
        {
            SyntaxNode NewDoubleBrack = null;
            SyntaxNode Ancestor = s?.Parent;
            SyntaxNode Gparent = Ancestor?.Parent;

            if (Hide)
            {
                // Hiding is skipped when both the parent and the grandparent are already
                // parentheses, so a second hide adds no further layers.
                if (!Ancestor.IsKind(SyntaxKind.ParenthesizedExpression) || !Gparent.IsKind(SyntaxKind.ParenthesizedExpression))
                {
                    // The literal's trivia is moved onto the outer parentheses, so surrounding
                    // spaces and comments stay outside them. Example: x = "a"; becomes x =
                    // (("a"));.
                    var BareNode = s.WithoutTrivia();
                    NewDoubleBrack = SyntaxFactory.ParenthesizedExpression(SyntaxFactory.ParenthesizedExpression(BareNode as ExpressionSyntax))
                                                  .WithTriviaFrom(s);

                    // One call for each of the two new parenthesis levels.
                    OldRoslynPath.AddLeafWithIndex(0, BareNode.RawKind);
                    OldRoslynPath.AddLeafWithIndex(0, BareNode.RawKind);

                    RoslyinDocEditor.ReplaceNode(s, NewDoubleBrack);
                }
            }
            else
            {
                if (Ancestor.IsKind(SyntaxKind.ParenthesizedExpression) && Gparent.IsKind(SyntaxKind.ParenthesizedExpression))
                {
                    // Unhiding swaps the outer parentheses for the bare node, which takes over
                    // their trivia. A single pair of parentheses is left alone.
                    NewDoubleBrack = s.WithTriviaFrom(Gparent);
                    RoslyinDocEditor.ReplaceNode(Gparent, NewDoubleBrack);
                    // The 2 matches the two parenthesis levels removed above.
                    OldRoslynPath.RemoveLeaf(2, NewDoubleBrack.RawKind);
                }
            }

            // Returns null when nothing was changed.
            return NewDoubleBrack;
        }

        /// <summary>
        /// Finds the statement subscribing to LanguageChanged ("... LanguageChanged += ...").
        /// </summary>
        public SyntaxNode FindAddHandlerLanguageChanged(SyntaxNode RoslynClass)
        {
            return FindHandlerStatement(RoslynClass, SyntaxKind.AddAssignmentExpression);
        }

        /// <summary>
        /// The counterpart of FindAddHandlerLanguageChanged, matching "-=" instead of "+=".
        /// </summary>
        public SyntaxNode FindRemoveHandlerLanguageChanged(SyntaxNode RoslynClass)
        {
            return FindHandlerStatement(RoslynClass, SyntaxKind.SubtractAssignmentExpression);
        }

        /// <summary>
        /// The left side matches by suffix, so "ml.LanguageChanged" and "this.LanguageChanged" both
        /// count. Parent is the node holding the assignment, which is its ExpressionStatement when
        /// it stands alone.
        /// </summary>
        private SyntaxNode FindHandlerStatement(SyntaxNode RoslynClass, SyntaxKind Kind)
        {
            return RoslynClass.DescendantNodes().OfType<AssignmentExpressionSyntax>()
                              .FirstOrDefault(x => x.IsKind(Kind) && x.Left.ToString().EndsWith("LanguageChanged"))?.Parent;
        }

        /// <summary>
        /// MethodNode needs a block body with at least one statement, because Last() throws on an
        /// empty list. Any other node type is ignored.
        /// </summary>
        public void AddToEndOfMethod(DocumentEditor RoslynDocEditor, SyntaxNode MethodNode, SyntaxNode NewStatement)
        {
            var Method = MethodNode as BaseMethodDeclarationSyntax;

            if (Method != null)
            {
                RoslynDocEditor.InsertAfter(Method.Body.Statements.Last(), NewStatement);
            }
        }

        public List<string> GetClassesInFile(Document RoslynDoc, SyntaxNode Root, SemanticModel Model)
        {
            // Each class yields its symbol's display name, which is namespace-qualified and
            // includes nested classes.
            return Root.DescendantNodes().OfType<ClassDeclarationSyntax>().Select(x => Model.GetDeclaredSymbol(x).ToString()).ToList();
        }

        /// <summary>
        /// Only the first variable of each declaration is compared, so "string a, RootNamespace;"
        /// is not found. The first match anywhere in Root wins.
        /// </summary>
        private static FieldDeclarationSyntax FindField(SyntaxNode Root, string Name)
        {
            return Root.DescendantNodes().OfType<FieldDeclarationSyntax>()
                       .FirstOrDefault(x => x.Declaration.Variables.First().Identifier.ValueText == Name);
        }

        private static ClassDeclarationSyntax FindMlClass(SyntaxNode Root)
        {
            // The class name must be exactly "ml", case-sensitive, and the first such class in the
            // tree is used.
            return Root.DescendantNodes().OfType<ClassDeclarationSyntax>().FirstOrDefault(x => x.Identifier.ValueText == "ml");
        }

        private MemberDeclarationSyntax RootNamespaceField(string namespaceName, string Modifiers)
        {
            // Literal() quotes and escapes the name. Example: ("My.App", "public const") gives
            // public const string RootNamespace = "My.App";.
            return SyntaxFactory.ParseMemberDeclaration($"{Modifiers} string RootNamespace = {SyntaxFactory.Literal(namespaceName)};");
        }

        /// <summary>
        /// Rewrites the RootNamespace field as a public const string; nothing happens when the
        /// file has none.
        /// </summary>
        public async Task UpdateRootNamespaceAsync(string namespaceName, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var oField = FindField(root, "RootNamespace");

            if (oField != null)
            {
                // WithTriviaFrom keeps the old field's indentation, leading comments and trailing
                // comment.
                RoslynEditor.ReplaceNode(oField, RootNamespaceField(namespaceName, "public const").WithTriviaFrom(oField));
            }
        }

        /// <summary>
        /// Replaces the SupportedCultures field, or adds the definition after the last member of
        /// class ml.
        /// </summary>
        public async Task UpdateSupportedCulturesAsync(string SupportedCulturesDefinition, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
            var ParsedSC = SyntaxFactory.ParseMemberDeclaration(SupportedCulturesDefinition);
            var oField = FindField(root, "SupportedCultures");

            if (oField != null)
            {
                RoslynEditor.ReplaceNode(oField, ParsedSC.WithTriviaFrom(oField));
            }
            else
            {
                var MlClass = FindMlClass(root);

                if (MlClass != null)
                {
                    // The new definition goes after the last member of ml, which must have at
                    // least one member. When there is neither a field nor a class ml, nothing
                    // changes.
                    RoslynEditor.InsertAfter(MlClass.Members.Last(), ParsedSC);
                }
            }
        }

        /// <summary>
        /// Replaces the RootNamespace field, or adds it, marked MLHIDE, at the top of class ml.
        /// </summary>
        public async Task<SyntaxNode> UpdateRootNamespaceAsync(SyntaxNode Root, string namespaceName)
        {
            await Task.CompletedTask;
            // This overload writes "public static", not "public const", and returns a new root
            // instead of queuing an edit.
            return ReplaceOrInsertInMl(Root, "RootNamespace", RootNamespaceField(namespaceName, "public static"));
        }

        public async Task<SyntaxNode> UpdateSupportedCulturesAsync(SyntaxNode Root, string SupportedCulturesDefinition)
        {
            await Task.CompletedTask;
            return ReplaceOrInsertInMl(Root, "SupportedCultures", SyntaxFactory.ParseMemberDeclaration(SupportedCulturesDefinition));
        }

        private SyntaxNode ReplaceOrInsertInMl(SyntaxNode Root, string FieldName, MemberDeclarationSyntax NewField)
        {
            var Node = FindField(Root, FieldName);

            if (Node != null)
            {
                // The old field's trivia, such as an existing MLHIDE comment, is kept.
                return Root.ReplaceNode(Node, NewField.WithTriviaFrom(Node));
            }

            // When the field is missing, class ml must exist and have at least one member. The new
            // field goes before that first member and ends with "  //MLHIDE" and a CRLF.
            return Root.InsertNodesBefore(FindMlClass(Root).Members.First(), new SyntaxNode[] {
                        NewField.WithTrailingTrivia(SyntaxFactory.Comment("  //MLHIDE"), SyntaxFactory.CarriageReturnLineFeed)
                                .WithAdditionalAnnotations(Formatter.Annotation)});
        }

        /// <summary>
        /// Switches the first "#define USE_PROJECT_MLRUNTIME" / "#undef USE_PROJECT_MLRUNTIME" to
        /// the wanted one; nothing is added when the file has neither.
        /// </summary>
        public async Task UpdateUseMlRuntimeDirectiveAsync(bool MlRuntimePresent, Document RoslynDoc, DocumentEditor RoslynEditor)
        {
            var root = await (await RoslynDoc.GetSyntaxTreeAsync()).GetRootAsync();

            // Every directive is visited in order. The loop stops at the first #define or #undef
            // of the symbol, and any later ones stay as they are.
            for (var dt = root.GetFirstDirective(); dt != null; dt = dt.GetNextDirective())
            {
                var Name = (dt as DefineDirectiveTriviaSyntax)?.Name ?? (dt as UndefDirectiveTriviaSyntax)?.Name;

                if (Name?.ValueText == "USE_PROJECT_MLRUNTIME")
                {
                    // The directive is replaced only when its kind differs from the one wanted.
                    // Example: MlRuntimePresent true and "#undef USE_PROJECT_MLRUNTIME" leads to a
                    // "#define".
                    if (MlRuntimePresent != dt.IsKind(SyntaxKind.DefineDirectiveTrivia))
                    {
                        DirectiveTriviaSyntax NewDirective = MlRuntimePresent
                            ? (DirectiveTriviaSyntax)SyntaxFactory.DefineDirectiveTrivia("USE_PROJECT_MLRUNTIME", true)
                            : SyntaxFactory.UndefDirectiveTrivia("USE_PROJECT_MLRUNTIME", true);

                        // NormalizeWhitespace sets the spacing inside the directive and uses CRLF
                        // line ends. WithTriviaFrom then restores the trivia that surrounded the
                        // old directive.
                        RoslynEditor.ReplaceNode(dt, NewDirective.NormalizeWhitespace("    ", "\r\n", false).WithTriviaFrom(dt));
                    }
                    break;
                }
            }
        }

        public SyntaxNode ParseWholeFile(string FileName)
        {
            // Reads the file from disk and parses it as C# with default options. No semantic model
            // is built.
            return CSharpSyntaxTree.ParseText(File.ReadAllText(FileName)).GetCompilationUnitRoot();
        }

        /// <summary>
        /// Puts a //MLHIDEFILE line in front of the file.
        /// </summary>
        public SyntaxNode Insert_MLHIDEFILE(SyntaxNode Root)
        {
            // The comment and line break are placed ahead of the root's existing leading trivia,
            // so "//MLHIDEFILE" becomes the file's first line.
            var NewList = Root.GetLeadingTrivia().InsertRange(0, new[] { SyntaxFactory.Comment("//MLHIDEFILE"), SyntaxFactory.EndOfLine(Environment.NewLine) });

            return Root.WithLeadingTrivia(NewList);
        }

        /// <summary>
        /// Any comment in the file containing MLHIDEFILE, in any case, counts.
        /// </summary>
        public bool Locate_MLHIDEFILE(SyntaxTree Tree, SyntaxNode Root)
        {
            return Root.DescendantTrivia(null, true)
                       .Any(x => x.IsKind(SyntaxKind.SingleLineCommentTrivia) && x.ToString().ContainsNoCase("MLHIDEFILE"));
        }
    }
}
