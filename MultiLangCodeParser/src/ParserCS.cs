/*
 * Collects string occurrences from one C# document into SourceStringInfo records for localization.
 * ParseAsync first marks hidden lines and ranges from comment markers and collects the line spans
 * of blocked methods. It then maps each class to its IStringLocalizer field and makes separate
 * passes over ml.ml_string and ml.GetString calls, string literals, interpolated strings and
 * string-typed member accesses that match a resource map. Every record gets 1-based positions,
 * hide flags, its containing method or property, and its class and controller flag from
 * GetContainingElement and GetIsController. Last, each record's statement range is widened,
 * records sharing a statement start are numbered by column, and StringInfos is sorted in place.
 */
using MultiLangCommon;
using MultiLangServices;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Text;
using MultiLangBase;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{
    /// <summary>
    /// Has no fields, so every call to ParseAsync works only on its arguments and its own locals.
    /// </summary>
    class ParserCS
    {
        /// <summary>
        /// Appends records to StringInfos and fills LocalizerMap, both in place.
        /// NamespaceResourceMap maps a type or namespace key to resource keys and their
        /// ResourceString. The ":strings" key serves ml.GetString, and NamespaceForNamedResources
        /// selects the map for ma_ attributes. MLHideString is the marker that hides a single line.
        /// BlockedFunctions names methods whose whole span is skipped. LocalizerMap must not
        /// already hold a class declared in this document, because Dictionary.Add throws on a
        /// duplicate key.
        /// </summary>
        public async Task ParseAsync(Document RoslynDoc, Dictionary<string, Dictionary<string, ResourceString>> NamespaceResourceMap, List<SourceStringInfo> StringInfos, string NamespaceForNamedResources, string MLHideString, Dictionary<string, string> LocalizerMap, List<string> BlockedFunctions)
        {
            SyntaxTree Tree;
            SyntaxNode RootNode;
            SemanticModel Model;

            // The tree, root and semantic model are fetched once and shared by every pass below.
            Tree = await RoslynDoc.GetSyntaxTreeAsync();
            RootNode = await Tree.GetRootAsync();
            // The model resolves the symbols this method needs: class names, field types,
            // attribute types and member symbols.
            Model = await RoslynDoc.GetSemanticModelAsync();
            // Only its full name is used later, to find the ValidationAttribute symbol in this
            // compilation.
            Type Type1 = typeof(ValidationAttribute);

            // find out where in the file the hide comments are
            List<int> HiddenLines = new List<int>();
            // Each entry is a 0-based line with true for an MLHIDEON comment or false for an
            // MLHIDEOFF comment. The entries are paired into HiddenRange below.
            List<Tuple<int, bool>> HiddenPairs = new List<Tuple<int, bool>>();

            // HiddenRange and HiddenLines only set flags on records. HiddenBlocks, in contrast,
            // stops any record from being made at all.
            List<Tuple<int, int>> HiddenRange = new List<Tuple<int, int>>();
            // Holds the line spans of blocked methods. A string whose checked line falls inside
            // one of them gets no record.
            List<Tuple<int, int>> HiddenBlocks = new List<Tuple<int, int>>();
            // Passing descendIntoTrivia: true also visits comments nested inside structured
            // trivia, such as directives.
            var TriviaList1 = RootNode
                .DescendantTrivia(descendIntoTrivia: true);

            foreach (SyntaxTrivia syntaxTrivia in TriviaList1)
            {
                if (syntaxTrivia.IsKind(SyntaxKind.SingleLineCommentTrivia))
                {
                    // check for mlhideon and mlhideoff

                    if (syntaxTrivia.ToString().IndexOf("MLHIDEON", 0, System.StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        // Roslyn line numbers are 0-based here. The string passes compare them
                        // against their own 0-based lines.
                        FileLinePositionSpan lp = Tree.GetLineSpan(syntaxTrivia.Span);

                        HiddenPairs.Add(new Tuple<int, bool>(lp.StartLinePosition.Line, true));
                    }
                    else
                    if (syntaxTrivia.ToString().IndexOf("MLHIDEOFF", 0, System.StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        FileLinePositionSpan lp = Tree.GetLineSpan(syntaxTrivia.Span);

                        HiddenPairs.Add(new Tuple<int, bool>(lp.StartLinePosition.Line, false));
                    }
                    else if (syntaxTrivia.ToString().IndexOf(MLHideString, 0, System.StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        FileLinePositionSpan lp = Tree.GetLineSpan(syntaxTrivia.Span);

                        // Hides only the line the comment starts on, which is the line of a
                        // trailing comment.
                        HiddenLines.Add(lp.StartLinePosition.Line);

                    }
                }
            }
            // iLineStart is -1 while no range is open. A second ON while a range is open is
            // ignored, an OFF with no open range is ignored, and a final unmatched ON is dropped.
            // Example: ON at 3, ON at 5, OFF at 9, OFF at 12 gives one range (3, 9).
            int iLineStart = -1;
            // Orders the markers by line, so pairing follows their order in the source.
            foreach (var pair in HiddenPairs.OrderBy(x => x.Item1))
            {
                if (pair.Item2 == true)
                {
                    if (iLineStart < 0)
                        iLineStart = pair.Item1;
                }
                else
                {
                    if (iLineStart >= 0)
                    {
                        int iLineEnd = pair.Item1;
                        HiddenRange.Add(new Tuple<int, int>(iLineStart, iLineEnd));
                        iLineStart = -1;
                    }
                }
            }

            // look for blocked function names 

            var Methods = RootNode.DescendantNodes()
                 .OfType<MethodDeclarationSyntax>();

            // The span of a MethodDeclarationSyntax includes its attribute lists. Attribute
            // strings on a blocked method are therefore skipped as well.
            foreach (var x in Methods)
            {
                string name1 = x.Identifier.ToString();
                if (BlockedFunctions.ContainsCaseInsensitive(name1))
                {
                    FileLinePositionSpan lp = Tree.GetLineSpan(x.Span);

                    // Stores the first and last line of the method, 0-based.
                    HiddenBlocks.Add(new Tuple<int, int>(lp.StartLinePosition.Line, lp.EndLinePosition.Line));
                }
            }

            // fill the LocalizerMap
            foreach(var ClassNode in RootNode.DescendantNodes().OfType<ClassDeclarationSyntax>())
            {
                // Gives the fully qualified class name. GetIsController builds ClassName from the
                // same symbol text, so the localizer lookup keys match.
                string fullClassName = Model.GetDeclaredSymbol(ClassNode).ToString();
                // ChildNodes returns only this class's own fields. A nested class is visited by
                // the outer loop in its own right.
                foreach(var FieldDeclaration in ClassNode.ChildNodes().OfType<FieldDeclarationSyntax>())
                {
                    VariableDeclarationSyntax VariableDeclaration = FieldDeclaration.Declaration;
                    // OriginalDefinition turns a constructed type such as
                    // IStringLocalizer<HomeController> into the generic definition, whose text is
                    // compared below.
                    string fullTypeName = Model.GetTypeInfo(VariableDeclaration.Type).Type.OriginalDefinition.ToString();
                    if (fullTypeName == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
                    {
                        // Only the first variable of the declaration is used. The break keeps only
                        // the first localizer field of each class.
                        string varname = VariableDeclaration.Variables[0].Identifier.ToString();
                        LocalizerMap.Add(fullClassName, varname);
                        break;
                    }
                }
            }

            // find ml.ml_string and ml.GetString
            var invocations1 = RootNode.DescendantNodes()
                 .OfType<InvocationExpressionSyntax>();
            // First pass. The call target's text must read exactly ml.ml_string or ml.GetString,
            // so another spelling or an alias does not match.
            foreach (var x in invocations1)
            {
                if (x.Expression.ToString() == "ml.ml_string")
                {
                    int iNameID = -1;
                    // ml.ml_string needs a numeric ID first and the text second.
                    if (x.ArgumentList.Arguments.Count >= 2)
                    {
                        // On a parse failure TryParse writes 0, so a non-numeric first argument
                        // such as a constant name gives ID 0 rather than -1.
                        int.TryParse(x.ArgumentList.Arguments[0].ToString(), out iNameID);
                        string stringRaw1 = x.ArgumentList.Arguments[1].ToString();

                        // Only a literal second argument is recorded. Concatenations, variables
                        // and interpolated strings are skipped here.
                        LiteralExpressionSyntax data1 = x.ArgumentList.Arguments[1].Expression as LiteralExpressionSyntax;
                        if (data1 != null)
                        {
                            SyntaxToken tk = data1.Token;


                            FileLinePositionSpan lp = Tree.GetLineSpan(x.Span);
                            FileLinePositionSpan lpinner = Tree.GetLineSpan(data1.Span);
                            FileLinePositionSpan lpstring = Tree.GetLineSpan(tk.Span);

                            // A leading '@' marks a verbatim literal. It moves the inner start one
                            // column further along.
                            bool HasPrefixChar = tk.Text[0] == '@';


                            // Hiding by blocked method is tested on the call's start line, not on
                            // the literal's line.
                            if (!HiddenBlocks.ContainsLine(lp.StartLinePosition.Line))
                            {
                                string containerName = "";
                                int containerLine = 0;
                                GetContainingElement(Tree, x, ref containerName, ref containerLine);
                                GetIsController(Model, x, out string ClassName, out bool IsController);

                                bool IsHiddenLine = HiddenLines.Contains(lp.StartLinePosition.Line);
                                bool IsHiddenBlock = HiddenRange.ContainsLine(lp.StartLinePosition.Line); ;

                                // Inner columns turn 0-based positions into 1-based ones and skip
                                // the opening quote, or the @ and the quote. Example: "Hi" at
                                // 0-based columns 10 to 14 gives start 12, the H, and end 14, the
                                // closing quote.
                                SourceStringInfo info = new SourceStringInfo(tk.ValueText, false, lpinner.StartLinePosition.Line + 1, lpinner.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lpinner.EndLinePosition.Line + 1, lpinner.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"') { StringID = iNameID };
                                // The outer span is the whole ml.ml_string(...) call and its text.
                                info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());

                                info.IsHiddenString = false;
                                info.IsHiddenLine = IsHiddenLine;
                                info.IsHiddenBlock = IsHiddenBlock;
                                info.LocalizerClass = ClassName;
                                info.IsController = IsController;
                                info.ContainingElement = containerName;
                                info.RelativeLine = info.OuterLine - containerLine;
                                info.RoslynSyntaxNode = x;
                                // Starts at 0. The grouping step at the end renumbers records that
                                // share a statement.
                                info.IndexOnLine = 0;
                                // These defaults hold unless the line-ending pass below finds an
                                // enclosing statement range.
                                info.StartOfStatement = info.OuterLine;
                                info.EndOfStatement = info.OuterEndLine;

                                StringInfos.Add(info);
                            }
                        }
                    }
                }
                else
                if (x.Expression.ToString() == "ml.GetString")
                {
                    if (x.ArgumentList.Arguments.Count >= 1)
                    {
                        ArgumentSyntax args1 = x.ArgumentList.Arguments[0];
                        string stringRaw1 = args1.ToString();

                        // The literal is a key, not the text. A record is made only when the key
                        // exists in the ":strings" resource map.
                        LiteralExpressionSyntax data1 = args1.Expression as LiteralExpressionSyntax;
                        if (data1 != null)
                        {
                            SyntaxToken tk = data1.Token;

                            FileLinePositionSpan lp = Tree.GetLineSpan(x.Span);
                            FileLinePositionSpan lpinner = Tree.GetLineSpan(data1.Span);
                            FileLinePositionSpan lpstring = Tree.GetLineSpan(tk.Span);

                            if (!HiddenBlocks.ContainsLine(lp.StartLinePosition.Line))
                            {
                                string ns1 = ":strings";
                                string key1 = tk.ValueText;
                                if (NamespaceResourceMap.ContainsKey(ns1))
                                {
                                    Dictionary<string, ResourceString> map1 = NamespaceResourceMap[ns1];
                                    if (map1.ContainsKey(key1))
                                    {
                                        ResourceString r1 = map1[key1];

                                        // Start and end are both the literal's start position,
                                        // without a quote offset. The text comes from the
                                        // resource, not from the source.
                                        SourceStringInfo info = new SourceStringInfo(r1.Text, false, lpinner.StartLinePosition.Line + 1, lpinner.StartLinePosition.Character + 1, lpinner.StartLinePosition.Line + 1, lpinner.StartLinePosition.Character + 1, enumProgrammingLanguage.clCSharp, false, '"');
                                        info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());

                                        bool IsHiddenLine = HiddenLines.Contains(lp.StartLinePosition.Line);
                                        bool IsHiddenBlock = HiddenRange.ContainsLine(lp.StartLinePosition.Line);

                                        // Links the record to the resource entry, so its text is
                                        // the resource text.
                                        info.IsNamedResource = true;
                                        info.NamedResource = r1;

                                        // add detail
                                        string containerName = "";
                                        int containerLine = 0;
                                        GetContainingElement(Tree, x, ref containerName, ref containerLine);
                                        GetIsController(Model, x, out string ClassName, out bool IsController);

                                        info.IsHiddenString = false;
                                        info.IsHiddenLine = IsHiddenLine;
                                        info.IsHiddenBlock = IsHiddenBlock;
                                        info.LocalizerClass = ClassName;
                                        info.IsController = IsController;
                                        info.ContainingElement = containerName;
                                        info.RelativeLine = info.OuterLine - containerLine;
                                        info.RoslynSyntaxNode = x;
                                        info.IndexOnLine = 0;
                                        info.StartOfStatement = info.OuterLine;
                                        info.EndOfStatement = info.OuterEndLine;

                                        StringInfos.Add(info);
                                    }
                                }
                            }
                        }
                    }
                }
            }



            // Third pass, over every string literal, including those already inside ml.ml_string
            // or ml.GetString calls. The parent checks below keep those calls from being recorded
            // twice.
            var literals1 = RootNode.DescendantNodes()
                .OfType<LiteralExpressionSyntax>();

            foreach (var x in literals1)
            {
                // The kind check drops numeric, character, boolean and null literals. The text
                // must also pass ContainsLetters.
                if (x != null && x.Kind() == SyntaxKind.StringLiteralExpression)
                {
                    // Token 
                    if (x.Token.ValueText.ContainsLetters())
                    {
                        SyntaxToken tk = x.Token;

                        // In this pass the hide checks use the literal token's own line, not the
                        // line of the call around it.
                        FileLinePositionSpan lp = Tree.GetLineSpan(tk.Span);
                        if (!HiddenBlocks.ContainsLine(lp.StartLinePosition.Line))
                        {
                            string tkstring = tk.ValueText;
                            bool HasPrefixChar = tk.Text[0] == '@';

                            // Stays null when a branch decides the literal is not recorded. Only a
                            // non-null info is added at the end.
                            SourceStringInfo info = null;

                            string containerName = "";
                            int containerLine = 0;
                            GetContainingElement(Tree, x, ref containerName, ref containerLine);
                            GetIsController(Model, x, out string ClassName, out bool IsController);

                            // Up to three levels of parents identify the context: a call argument,
                            // an attribute argument or an indexer argument.
                            var parent1 = x.Parent;
                            var parent2 = parent1?.Parent;
                            var parent3 = parent2?.Parent;

                            bool HiddenString = false;
                            FileLinePositionSpan lpCall = lp;
                            string stringCall = x.ToString();
                            // Wrapping a literal in two sets of parentheses marks it as hidden.
                            // The outer span then covers the outer parentheses. Example: var s =
                            // (("Hi")); gives an outer text of (("Hi")).
                            if (parent1.IsKind(SyntaxKind.ParenthesizedExpression) && parent2.IsKind(SyntaxKind.ParenthesizedExpression))
                            {
                                HiddenString = true;
                                lpCall = Tree.GetLineSpan(parent2.Span);
                                stringCall = parent2.ToString();
                                // Moves the parent chain past both parentheses, so the context
                                // checks below see the node that holds them.
                                parent1 = parent3;
                                parent2 = parent1?.Parent;
                                parent3 = parent2?.Parent;

                            }

                            // These flags only mark the record. Unlike HiddenBlocks, they never
                            // stop a record from being made.
                            bool IsHiddenLine = HiddenLines.Contains(lp.StartLinePosition.Line);
                            bool IsHiddenBlock = HiddenRange.ContainsLine(lp.StartLinePosition.Line);

                            // The literal is a direct argument of a call.
                            if ((parent1 is ArgumentSyntax) && (parent2 is ArgumentListSyntax) && (parent3 is InvocationExpressionSyntax))
                            {
                                InvocationExpressionSyntax invocation1 = parent3 as InvocationExpressionSyntax;
                                ArgumentListSyntax argumentlist1 = parent2 as ArgumentListSyntax;
                                // No record is made for literals inside ml.ml_string; the first
                                // pass records these calls. Literals passed to Debug.WriteLine and
                                // ml.GetString are also skipped.
                                if (invocation1.Expression.ToString() == "ml.ml_string")
                                {
                                    int iNameID;
                                    int.TryParse(argumentlist1.Arguments[0].ToString(), out iNameID);
                                }
                                else if (invocation1.Expression.ToString() == "Debug.WriteLine")
                                {
                                    // debug output is not translated
                                }
                                else if (invocation1.Expression.ToString() == "ml.GetString")
                                {
                                    // skip, we have this covered by the ml.GetString calls
                                }
                                else
                                {
                                    // Any other call argument gets a plain record. Its outer span
                                    // is the literal, or the double-parenthesised expression.
                                    info = BasicString(tk, x, lp.StartLinePosition, lp, lpCall, stringCall, StringInfos);
                                }


                            }
                            else
                            {
                                // The chain is AttributeArgument, then AttributeArgumentList, then
                                // Attribute.
                                if (parent1 is AttributeArgumentSyntax)
                                {
                                    AttributeSyntax attribute = parent3 as AttributeSyntax;
                                    AttributeArgumentListSyntax attributeargumentlist = parent2 as AttributeArgumentListSyntax;
                                    AttributeArgumentSyntax arg1 = parent1 as AttributeArgumentSyntax;

                                    // This is the name as written, so Display and DisplayAttribute
                                    // differ and a qualified name keeps its prefix.
                                    string name = attribute.Name.ToString();
                                    FileLinePositionSpan lpattr = Tree.GetLineSpan(attribute.Span);

                                    // Resolves the attribute node to its attribute class, used for
                                    // AttribFullName and for the base-type tests.
                                    TypeInfo typeInfo = Model.GetTypeInfo(attribute);
                                    string attributeraw = attribute.ToString();

                                    // An exception here is logged and parsing goes on. If it is
                                    // thrown after info was created, the partly filled record is
                                    // still added below.
                                    try
                                    {
                                        // ma_ attributes
                                        if (name.StartsWith("ma_"))
                                        {
                                            // ma_ attributes: the inner start always skips one
                                            // quote character. The literal text is then looked up
                                            // as a key in the map named by
                                            // NamespaceForNamedResources.
                                            info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, false, '"');

                                            info.IsAttribute = true;
                                            info.AttribPosLine = lpattr.StartLinePosition.Line + 1;
                                            info.AttribPosChar = lpattr.StartLinePosition.Character + 1;
                                            info.AttribName = name;
                                            info.AttribFullName = typeInfo.Type.ToString();

                                            // check if there is a corresponding named resource 
                                            if (NamespaceResourceMap.ContainsKey(NamespaceForNamedResources))
                                            {
                                                // A literal with no matching key still gets a
                                                // record, just without a named resource.
                                                Dictionary<string, ResourceString> map1 = NamespaceResourceMap[NamespaceForNamedResources];
                                                if (map1.ContainsKey(tkstring))
                                                {
                                                    ResourceString r1 = map1[tkstring];

                                                    info.IsNamedResource = true;
                                                    info.NamedResource = r1;
                                                }

                                            }

                                            // The outer span is just the literal.
                                            info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());
                                        }
                                        else if (name.StartsWith("ml_"))
                                        {
                                            // ml_ attributes: the first argument is the numeric
                                            // ID, and on a parse failure TryParse gives 0.
                                            AttributeArgumentSyntax arg2 = attributeargumentlist.Arguments[0];
                                            int.TryParse(arg2.ToString(), out var ID);

                                            info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"') { StringID = ID };
                                            info.IsAttribute = true;
                                            info.AttribPosLine = lpattr.StartLinePosition.Line + 1;
                                            info.AttribPosChar = lpattr.StartLinePosition.Character + 1;
                                            info.StringID = ID;
                                            info.AttribName = name;
                                            info.AttribFullName = typeInfo.Type.ToString();
                                            // replicate the previous stringcall code
                                            FileLinePositionSpan lpIdInText = Tree.GetLineSpan(arg2.Span);
                                            string s1 = attributeargumentlist.ToString();
                                            int i1 = s1.IndexOf(arg2.ToString());
                                            int i2 = s1.IndexOf(tk.Text);
                                            // The outer text runs from the ID argument through the
                                            // closing quote of the literal. Example: s1 = (5,
                                            // "Hi") gives i1 = 1 and i2 = 4, so Substring(1, 7) is
                                            // 5, "Hi".
                                            string s2 = s1.Substring(i1, i2 + tk.Text.Length - i1);

                                            info.SetOuterPosStartEnd2(lpIdInText.StartLinePosition.Line + 1, lpIdInText.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, s2);
                                        }
                                        else if (name == "Display" || name == "DisplayAttribute")
                                        {
                                            // Display attributes: a ResourceType = typeof(X)
                                            // argument selects the resource map. The key is X
                                            // exactly as written, so it must match the map key's
                                            // spelling.
                                            string namespace1 = null;
                                            Dictionary<string, ResourceString> map1 = null;
                                            AttributeArgumentSyntax resourcetype1 = attribute.ArgumentList.Arguments.FirstOrDefault(argument => argument.NameEquals?.Name?.ToString() == "ResourceType");
                                            if (resourcetype1 != null)
                                            {
                                                // A ResourceType value that is not a typeof
                                                // expression makes this throw. The catch below logs
                                                // it.
                                                namespace1 = (resourcetype1.Expression as TypeOfExpressionSyntax).Type.ToString();
                                                if (!string.IsNullOrWhiteSpace(namespace1))
                                                {
                                                    if (NamespaceResourceMap.ContainsKey(namespace1))
                                                    {
                                                        map1 = NamespaceResourceMap[namespace1];
                                                    }
                                                }
                                            }
                                            // Part1 is the named argument that holds this literal.
                                            // Only Name, ShortName, Prompt and Description are
                                            // recorded, and a positional argument gives null and
                                            // no record.
                                            string Part1 = arg1?.NameEquals?.Name?.ToString();
                                            if (Part1 == "Name" || Part1 == "ShortName" || Part1 == "Prompt" || Part1 == "Description")
                                            {
                                                // The inner columns use the same quote and @ offsets
                                                // as the first pass.
                                                info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"');
                                                info.StringID = -1;
                                                info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());
                                                info.IsAttribute = true;
                                                info.IsDisplayAttribute = true;
                                                info.AttribPosLine = lpattr.StartLinePosition.Line + 1;
                                                info.AttribPosChar = lpattr.StartLinePosition.Character + 1;
                                                info.AttribName = name;
                                                info.AttribFullName = typeInfo.Type.ToString();

                                                // The literal's value is the resource key in the
                                                // ResourceType map.
                                                if (map1 != null && map1.ContainsKey(tkstring))
                                                {
                                                    ResourceString r1 = map1[tkstring];
                                                    if (r1 != null)
                                                    {
                                                        info.IsNamedResource = true;
                                                        info.NamedResource = r1;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Looks up the
                                            // System.ComponentModel.DataAnnotations.ValidationAttribute
                                            // symbol in the current compilation.
                                            INamedTypeSymbol baseAttributeType = Model.Compilation.GetTypeByMetadataName(Type1.FullName);
                                            INamedTypeSymbol at1 = typeInfo.Type.BaseType;
                                            // Only the direct base type is compared. A class that
                                            // derives from a subclass of ValidationAttribute fails
                                            // this test and falls to the unsealed branch.
                                            if (at1 != null && at1.Equals(baseAttributeType))
                                            {
                                                // Is a ValidationAttribute

                                                if (arg1.NameEquals != null && arg1.NameEquals.Name.ToString() == "ErrorMessage")
                                                {

                                                    // Only a literal given as ErrorMessage = "..." is
                                                    // recorded for a validation attribute. Its other
                                                    // string arguments get no record.
                                                    info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"');
                                                    info.StringID = -1;
                                                    info.IsValidationAttribute = true;
                                                    info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());
                                                    info.IsAttribute = true;
                                                    info.AttribPosLine = lpattr.StartLinePosition.Line + 1;
                                                    info.AttribPosChar = lpattr.StartLinePosition.Character + 1;
                                                    info.AttribName = name;
                                                    info.AttribFullName = typeInfo.Type.ToString();

                                                    string resourcename1 = null;
                                                    string namespace1 = null;

                                                    // A named resource is linked only when both
                                                    // ErrorMessageResourceType and
                                                    // ErrorMessageResourceName are present and the key
                                                    // exists in that type's map.
                                                    AttributeArgumentSyntax arg3 = attribute.ArgumentList.Arguments.FirstOrDefault(argument => argument.NameEquals?.Name?.ToString() == "ErrorMessageResourceType");
                                                    if (arg3 != null)
                                                    {
                                                        namespace1 = (arg3.Expression as TypeOfExpressionSyntax).Type.ToString();
                                                    }
                                                    AttributeArgumentSyntax arg4 = attribute.ArgumentList.Arguments.FirstOrDefault(argument => argument.NameEquals?.Name?.ToString() == "ErrorMessageResourceName");
                                                    if (arg4 != null)
                                                    {
                                                        // A non-literal value, such as nameof(...), throws
                                                        // here. The record created above is then still
                                                        // added, without a named resource.
                                                        resourcename1 = (arg4.Expression as LiteralExpressionSyntax).Token.ValueText;
                                                    }

                                                    if (!string.IsNullOrWhiteSpace(namespace1) && !string.IsNullOrWhiteSpace(resourcename1))
                                                    {
                                                        if (NamespaceResourceMap.ContainsKey(namespace1))
                                                        {
                                                            Dictionary<string, ResourceString> map1 = NamespaceResourceMap[namespace1];
                                                            if (map1.ContainsKey(resourcename1))
                                                            {
                                                                ResourceString r1 = map1[resourcename1];

                                                                if (r1 != null)
                                                                {
                                                                    info.IsNamedResource = true;
                                                                    info.NamedResource = r1;
                                                                }
                                                            }
                                                        }

                                                    }
                                                }
                                            }
                                            else if (!typeInfo.Type.IsSealed) // skip things like Log() etc, which could also be named resources though...
                                            {
                                                // Has no base type of Validation Attribute...
                                                info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"');
                                                // Other attributes whose type is not sealed get a
                                                // plain attribute record for every string argument.
                                                // Sealed attribute types produce no record.
                                                info.StringID = -1;
                                                info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());
                                                info.IsAttribute = true;
                                                info.AttribPosLine = lpattr.StartLinePosition.Line + 1;
                                                info.AttribPosChar = lpattr.StartLinePosition.Character + 1;
                                                info.AttribName = name;
                                                info.AttribFullName = typeInfo.Type.ToString();
                                            }
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        // Errors are only logged. The file is still parsed to the
                                        // end.
                                        var log1 = LoggingService.InitService();
                                        log1.Log("Exception occured: {0}", ex.GetType().ToString());
                                        log1.Log("Description: {0}", ex.Message);
                                        log1.Log("Processing attribute: {0}", attributeraw);
                                    }

                                }
                                else if ((parent1 is ArgumentSyntax) && (parent2 is BracketedArgumentListSyntax ) && (parent3 is ElementAccessExpressionSyntax))
                                {

                                    // Language Localizer
                                    // check for localizer["string"]
                                    ElementAccessExpressionSyntax object1 = parent3 as ElementAccessExpressionSyntax;
                                    // Indexer access such as _localizer["Hello"] counts as a
                                    // localizer call only when the indexed expression's text
                                    // equals the field mapped for the enclosing class.
                                    // this._localizer, for example, does not match.
                                    bool IsLocalizer = false;

                                    // Compared by text, so the expression must be written as the
                                    // bare field name.
                                    string varname = object1.Expression.ToString();
                                    if(!string.IsNullOrEmpty(ClassName))
                                    {
                                        if (LocalizerMap.ContainsKey(ClassName))
                                        {
                                            if(LocalizerMap[ClassName] == varname)
                                            {
                                                IsLocalizer = true;
                                                info = new SourceStringInfo(tk.ValueText, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"');
                                                info.StringID = -1;
                                                info.IsLocalizer = true;
                                                info.LocalizerKey = tkstring;
                                                info.LocalizerVariable = varname;
                                                FileLinePositionSpan lpln = Tree.GetLineSpan(object1.Span);
                                                string objectstring = object1.ToString();
                                                // The outer span and text cover the whole indexer
                                                // expression, not just the key literal.
                                                info.SetOuterPosStartEnd2(lpln.StartLinePosition.Line + 1, lpln.StartLinePosition.Character + 1, lpln.EndLinePosition.Line + 1, lpln.EndLinePosition.Character + 1, objectstring);
                                                // Keeps the indexer node, so the statement search
                                                // below starts from it and the default at the end
                                                // does not overwrite it.
                                                info.RoslynSyntaxNode = parent3;
                                            }
                                        }
                                    }

                                    // Any other indexer argument, including one in a class with no
                                    // localizer field, gets a plain record.
                                    if(!IsLocalizer)
                                    {
                                        info = BasicString(tk, x, lp.StartLinePosition, lp, lpCall, stringCall, StringInfos);
                                    }
                                }
                                else
                                info = BasicString(tk, x, lp.StartLinePosition, lp, lpCall, stringCall, StringInfos);
                            }


                            // These fields are filled the same way in every branch of this pass.
                            if (info != null)
                            {
                                info.IsHiddenString = HiddenString;
                                info.IsHiddenLine = IsHiddenLine;
                                info.IsHiddenBlock = IsHiddenBlock;
                                info.LocalizerClass = ClassName;
                                info.IsController = IsController;
                                info.ContainingElement = containerName;
                                info.RelativeLine = info.OuterLine - containerLine;
                                // Only set here when no branch has already chosen a node, as the
                                // localizer branch does.
                                if (info.RoslynSyntaxNode == null)
                                    info.RoslynSyntaxNode = x;
                                info.IndexOnLine = 0;
                                info.StartOfStatement = info.OuterLine;
                                info.EndOfStatement = info.OuterEndLine;
                                StringInfos.Add(info);
            }

                        }


                    }
                }
            }


                    // interpolated strings
                    var interpolated1 = RootNode.DescendantNodes()
                        .OfType<InterpolatedStringExpressionSyntax>();

                    // Fourth pass, over interpolated strings. The text is the raw content, holes
                    // included. Example: $"Hi {name}" gives Hi {name}.
                    foreach (var x in interpolated1)
                    {
                        if (x != null && x.Kind() == SyntaxKind.InterpolatedStringExpression)
                        {
                            // Token 
                            if (x.Contents.ToString().ContainsLetters())
                            {
                                // Positions, hide checks and the blocked-method check all use the
                                // whole interpolated expression.
                                FileLinePositionSpan lp = Tree.GetLineSpan(x.Span);
                                LinePosition p = lp.StartLinePosition;
                                if (!HiddenBlocks.ContainsLine(lp.StartLinePosition.Line))
                                {
                                    string containerName = "";
                                    int containerLine = 0;
                                    GetContainingElement(Tree, x, ref containerName, ref containerLine);
                                    GetIsController(Model, x, out string ClassName, out bool IsController);

                                    var parent1 = x.Parent;
                                    var parent2 = parent1?.Parent;
                                    var parent3 = parent2?.Parent;

                                    bool HiddenString = false;
                                    FileLinePositionSpan lpcall = lp;
                                    string stringcall = x.ToString();
                                    // Double parentheses mark the string hidden as before. The
                                    // parents are not shifted because no context checks follow.
                                    if (parent1.IsKind(SyntaxKind.ParenthesizedExpression) && parent2.IsKind(SyntaxKind.ParenthesizedExpression))
                                    {
                                        HiddenString = true;
                                        lpcall = Tree.GetLineSpan(parent2.Span);
                                        stringcall = parent2.ToString();

                                    }

                                    bool IsHiddenLine = HiddenLines.Contains(lp.StartLinePosition.Line);
                                    bool IsHiddenBlock = HiddenRange.ContainsLine(lp.StartLinePosition.Line); ;

                                    // The start adds 2 to skip the $ and the opening quote, and
                                    // the end lands on the closing quote. The second argument true
                                    // marks the text as interpolated.
                                    SourceStringInfo info = new SourceStringInfo(x.Contents.ToString(), true, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (2), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, false, '"');

                                    info.StringID = -1;
                                    info.IsInterpolatedString = true;
                                    info.SetOuterPosStartEnd2(lpcall.StartLinePosition.Line + 1, lpcall.StartLinePosition.Character + 1, lpcall.EndLinePosition.Line + 1, lpcall.EndLinePosition.Character + 1, stringcall);
                                    info.IsHiddenString = HiddenString;
                                    info.IsHiddenLine = IsHiddenLine;
                                    info.IsHiddenBlock = IsHiddenBlock;
                                    info.LocalizerClass = ClassName;
                                    info.IsController = IsController;
                                    info.ContainingElement = containerName;
                                    info.RelativeLine = info.OuterLine - containerLine;
                                    info.RoslynSyntaxNode = x;
                                    info.IndexOnLine = 0;
                                    info.StartOfStatement = info.OuterLine;
                                    info.EndOfStatement = info.OuterEndLine;

                                    StringInfos.Add(info);
                                }
                            }
                        }
                    }


            // Get const strings that are declared as static const, and attempt to get their value
            // MemberAccessExpression
            var memberaccess1 = RootNode.DescendantNodes()
                    .OfType<MemberAccessExpressionSyntax>();

            // Fifth pass, over dotted member accesses of type string. The member's containing
            // symbol text is the map key, and the member name is the resource key. Example:
            // Resources.Strings.Welcome looks up "Welcome" in the map keyed by the full name of
            // Strings.
            foreach (var x in memberaccess1)
            {
                if (x != null && x.Kind() == SyntaxKind.SimpleMemberAccessExpression)
                {

                    // This position gives the record's location and the line for the hide checks.
                    FileLinePositionSpan lp = Tree.GetLineSpan(x.Span);
                    LinePosition p = lp.StartLinePosition;

                    // since we're looking for constants, we will just search for string types...
                    // if the symbol has a defined value, then it is a constant


                    TypeInfo typeInfo = Model.GetTypeInfo(x);
                    // A member that cannot be resolved gives a null Symbol and is skipped by the
                    // test below.
                    SymbolInfo symbolInfo = Model.GetSymbolInfo(x);

                    // The type must be exactly System.String, resolved in this compilation.
                    if (!HiddenBlocks.ContainsLine(lp.StartLinePosition.Line) && typeInfo.Type != null && symbolInfo.Symbol != null && typeInfo.Type.Equals(Model.Compilation.GetTypeByMetadataName(typeof(string).FullName)))
                    {
                        // ContainingSymbol text is fully qualified, so map keys must use the full
                        // type name.
                        string namespace1 = symbolInfo.Symbol.ContainingSymbol.ToString();
                        string member1 = symbolInfo.Symbol.Name;

                        if (NamespaceResourceMap.ContainsKey(namespace1))
                        {
                            Dictionary<string, ResourceString> map1 = NamespaceResourceMap[namespace1];
                            if (map1.ContainsKey(member1))
                            {
                                ResourceString r1 = map1[member1];

                                // True when the resource text holds a CR or LF. It is passed in
                                // the slot that the other passes use for the '@' prefix flag.
                                bool IsMultiLine = r1.Text.IndexOfAny(new[] { '\r', '\n' }) >= 0;

                                // The inner span has zero width at the member access's start,
                                // because the text comes from the resource.
                                SourceStringInfo info = new SourceStringInfo(r1.Text, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, enumProgrammingLanguage.clCSharp, IsMultiLine, '"');
                                info.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, x.ToString());

                                bool IsHiddenLine = HiddenLines.Contains(lp.StartLinePosition.Line);
                                bool IsHiddenBlock = HiddenRange.ContainsLine(lp.StartLinePosition.Line);

                                info.IsNamedResource = true;
                                info.NamedResource = r1;

                                // add detail
                                string containerName = "";
                                int containerLine = 0;
                                GetContainingElement(Tree, x, ref containerName, ref containerLine);
                                GetIsController(Model, x, out string ClassName, out bool IsController);

                                info.IsHiddenString = false;
                                info.IsHiddenLine = IsHiddenLine;
                                info.IsHiddenBlock = IsHiddenBlock;
                                info.LocalizerClass = ClassName;
                                info.IsController = IsController;
                                info.ContainingElement = containerName;
                                info.RelativeLine = info.OuterLine - containerLine;
                                info.RoslynSyntaxNode = x;
                                info.IndexOnLine = 0;
                                info.StartOfStatement = info.OuterLine;
                                info.EndOfStatement = info.OuterEndLine;
                                
                                StringInfos.Add(info);

                            }
                        }
                    }
                }
            }

            // now fix the line endings:
            // find the statement that ends on the line where the string starts and use its line range

            foreach (SourceStringInfo info in StringInfos)
            {
                // Every record has a node by now: the call, literal, interpolated string, member
                // access or indexer.
                SyntaxNode syntax1 = info.RoslynSyntaxNode;
                SyntaxNode parent1 = syntax1;
                bool found = false;
                // Only the node's 0-based start line is matched against line breaks.
                FileLinePositionSpan lp = Tree.GetLineSpan(syntax1.Span);
                LinePosition nodeStart = lp.StartLinePosition;
                // Searches the node and then each ancestor for an end-of-line trivia on the node's
                // start line. The first hit decides the range. The root is never scanned, and when
                // nothing is found the earlier defaults stay.
                while (!found && parent1?.Parent != null)
                {
                    var list = parent1.DescendantTrivia(
                        descendIntoTrivia: true);

                    foreach (SyntaxTrivia syntaxTrivia in list)
                    {
                        if (syntaxTrivia.IsKind(SyntaxKind.EndOfLineTrivia))
                        {
                            // Matches a line break that lies on the same line where the node
                            // starts.
                            if (Tree.GetLineSpan(syntaxTrivia.Span).StartLinePosition.Line == nodeStart.Line)
                            {
                                // The token that carries this line break gives, through its parent
                                // node, the statement range to use.
                                SyntaxNode comparenode = syntaxTrivia.Token.Parent;
                                var comparelinepos = Tree.GetLineSpan(comparenode.Span);
                                // Both values are 1-based, like the other line fields.
                                info.StartOfStatement = comparelinepos.StartLinePosition.Line + 1;
                                info.EndOfStatement = comparelinepos.EndLinePosition.Line + 1;
                                found = true;
                                break;
                            }
                        }
                    }
                    parent1 = parent1.Parent;
                }
            }



            // several strings may share one statement, so work out their relative position (by char) within it.
            var groupStatements = StringInfos.GroupBy(x => x.StartOfStatement)
                        .Where(x => x.Count() > 1)
                        ;

            // Groups records by the line their statement starts on. Records in a shared group get
            // IndexOnLine 0, 1, 2 and so on by OuterChar, and records alone keep 0. Example: outer
            // columns 30, 12 and 50 give 1, 0 and 2.
            foreach (var group1 in groupStatements)
            {
                int k = 0;
                // Orders by column only, so records on different lines of one multi-line statement
                // are numbered by column alone.
                foreach (var s in group1.OrderBy(x => x.OuterChar))
                {
                    s.IndexOnLine = k++;
                }
            }

            // Sorts by outer line, then by outer column. List.Sort is not stable, so records at
            // the same position may come out in any order.
            StringInfos.Sort((x, y) => x.OuterLine == y.OuterLine ? x.OuterChar - y.OuterChar : x.OuterLine - y.OuterLine);

        }
        /// <summary>
        /// Builds a plain literal record with ID -1. The inner span skips the quote or the @ and
        /// the quote, and the outer span and text come from lpOuter and OuterString. It returns the
        /// record without adding it, so the caller adds it after setting the shared fields.
        /// </summary>
        SourceStringInfo BasicString(SyntaxToken t, LiteralExpressionSyntax s, LinePosition sp, FileLinePositionSpan lp, FileLinePositionSpan lpOuter, string OuterString, List<SourceStringInfo> StringInfos)
        {
            string tkstring = t.ValueText;
            bool HasPrefixChar = t.Text[0] == '@';

            SourceStringInfo info = new SourceStringInfo(tkstring, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (HasPrefixChar ? 2 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clCSharp, HasPrefixChar, '"') { StringID = -1 };
            info.SetOuterPosStartEnd2(lpOuter.StartLinePosition.Line + 1, lpOuter.StartLinePosition.Character + 1, lpOuter.EndLinePosition.Line + 1, lpOuter.EndLinePosition.Character + 1, OuterString);
            return info;
        }

        /// <summary>
        /// Leaves the ref arguments unchanged when the expression is in neither a method nor a
        /// property, as in a constructor or a field initializer. The callers' defaults are "" and
        /// 0.
        /// </summary>
        void GetContainingElement(SyntaxTree Tree, ExpressionSyntax s, ref string containerName, ref int containerLine)
        {
            // Finds the nearest enclosing method. When both a method and a property enclose the
            // expression, the method wins.
            MethodDeclarationSyntax methodSyntax = s.Ancestors()
                .OfType<MethodDeclarationSyntax>()
                .FirstOrDefault();

            PropertyDeclarationSyntax propertySyntax = s.Ancestors()
                .OfType<PropertyDeclarationSyntax>()
                .FirstOrDefault();

            // The start line comes from the declaration's span, which begins at its first
            // attribute list if it has one.
            if (methodSyntax != null)
            {
                FileLinePositionSpan lp1 = Tree.GetLineSpan(methodSyntax.Span);
                containerName = methodSyntax.Identifier.ToString();
                containerLine = lp1.StartLinePosition.Line + 1;
            }
            else if (propertySyntax != null)
            {
                FileLinePositionSpan lp1 = Tree.GetLineSpan(propertySyntax.Span);
                containerName = propertySyntax.Identifier.ToString();
                containerLine = lp1.StartLinePosition.Line + 1;
            }
        }
        /// <summary>
        /// ClassName is the nearest enclosing class's fully qualified name, matching the
        /// LocalizerMap keys, or null outside any class. IsController is true when any base class
        /// is named Microsoft.AspNetCore.Mvc.Controller.
        /// </summary>
        void GetIsController(SemanticModel Model, ExpressionSyntax s, out string ClassName, out bool IsController)
        {
            ClassName = null;
            IsController = false;
            // Only ClassDeclarationSyntax is searched, so code inside a struct or a record gives a
            // null ClassName.
            ClassDeclarationSyntax classSyntax = s.Ancestors()
                .OfType<ClassDeclarationSyntax>()
                .FirstOrDefault();
            if (classSyntax != null)
            {
                INamedTypeSymbol at1 = Model.GetDeclaredSymbol(classSyntax);
                ClassName = at1?.ToString();
                INamedTypeSymbol base1 = at1?.BaseType;
                while (base1 != null)
                {
                    // Compared by full name through the whole base chain. A class derived only
                    // from ControllerBase is not counted.
                    if (base1.ToString() == "Microsoft.AspNetCore.Mvc.Controller")
                    {
                        IsController = true;
                        break;
                    }
                    base1 = base1.BaseType;
                }
            }

        }
    }
}
