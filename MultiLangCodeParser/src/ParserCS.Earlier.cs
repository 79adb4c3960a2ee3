/*
 * Parses one C# document with Roslyn and appends a SourceStringInfo to the caller's list for each
 * string it treats as translatable. Several setup passes run first. A scan of single-line comments
 * collects hidden lines and MLHIDEON/MLHIDEOFF blocks, methods named in BlockedFunctions become
 * excluded line ranges, and each class's IStringLocalizer<T> field is recorded in LocalizerMap.
 * Four collection passes follow: ml.ml_string calls, string literals (classified by the syntax
 * around them), interpolated strings, and member accesses that resolve to known resource strings.
 * LocalizerMap must be filled before the literal pass, because that pass reads it for indexer
 * checks. A final step numbers entries that share a line and sorts the whole list, including any
 * entries the caller had already put in it.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Text;
using MultiLangCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace MultiLangCodeParser
{
    /// <summary>
    /// Collects every translatable string of one C# document into the caller's list, each with
    /// inner and outer positions, hide flags, container and localizer details. The list is then
    /// given per-line indexes and sorted.
    /// </summary>
    class ParserCS
    {
        /// <summary>
        /// Parse a C# file using the Roslyn library
        /// </summary>
        public async Task Parse(Document RoslynDoc,
            Dictionary<string, Dictionary<string, ResourceString>> NamespaceResourceMap,
            List<SourceStringInfo> StringInfos,
            string NamespaceForNamedResources,
            string MLHideString,
            Dictionary<string, string> LocalizerMap,
            List<string> BlockedFunctions
            )
        {
            // The tree and the semantic model come from the same document, so spans taken from
            // Tree match the nodes passed to Model in every pass below.
            SyntaxTree Tree = await RoslynDoc.GetSyntaxTreeAsync();
            // The tree is already loaded at this point, so the root is read synchronously.
            SyntaxNode Root = Tree.GetRoot();
            // Model is used later for class symbols, field types, attribute types and
            // member-access resolution.
            var Model = await RoslynDoc.GetSemanticModelAsync();
            // The runtime type is resolved by full name inside the parsed compilation, because a
            // reflection Type cannot be compared with Roslyn symbols.
            Type FrameworkValidationBaseType = typeof(System.ComponentModel.DataAnnotations.ValidationAttribute);
            // Holds the 0-based lines on which a single-line hide comment starts; membership is
            // tested with Contains against each string's 0-based start line.
            List<int> HiddenLines = new List<int>();
            // Each pair is a 0-based comment line and true for MLHIDEON or false for MLHIDEOFF.
            // Pairs are collected in trivia order and sorted by line before they are paired into
            // blocks.
            List<Tuple<int, bool>> HiddenMarksOnOff = new List<Tuple<int, bool>>();
            // Pairs of 0-based start and end lines built from matched ON/OFF markers; strings are
            // tested against them with ContainsLine.
            List<Tuple<int, int>> HiddenBlocks = new List<Tuple<int, int>>();
            // Pairs of 0-based start and end lines of methods whose names are in BlockedFunctions.
            // Every pass tests a string's start line against these ranges and skips it on a hit.
            List<Tuple<int, int>> BlockedFunctionsRangeList = new List<Tuple<int, int>>();
            //find hidden lines
            foreach (SyntaxTrivia t in Root.DescendantTrivia(null, true))
            {
                // Descending into trivia is enabled, so comments inside structured trivia are
                // visited as well, but only the single-line kind is acted on.
                if (t.Kind() == SyntaxKind.SingleLineCommentTrivia)
                {
                    // The three markers are tested in this order, so a comment holding both
                    // MLHIDEON and the configured hide text counts only as a block start. Matching
                    // is case-insensitive and can hit anywhere in the comment. Only single-line
                    // comments are looked at.
                    if (t.ToString().IndexOf("MLHIDEON", 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        // The recorded line is the comment's 0-based start line, the same basis
                        // that string positions are tested on later.
                        FileLinePositionSpan s2= Tree.GetLineSpan(t.Span);
                        LinePosition linePos2 = s2.StartLinePosition;
                        // True opens a block when the markers are paired below.
                        HiddenMarksOnOff.Add(new Tuple<int, bool>(linePos2.Line, true));
                    }
                    else if (t.ToString().IndexOf("MLHIDEOFF", 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        FileLinePositionSpan s2 = Tree.GetLineSpan(t.Span);
                        LinePosition linePos2 = s2.StartLinePosition;
                        // False closes the block that is open at that point.
                        HiddenMarksOnOff.Add(new Tuple<int, bool>(linePos2.Line, false));
                    }
                    else if (t.ToString().IndexOf(MLHideString, 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        // Only the line is kept; the comment's column plays no part, so every
                        // string starting on that line is marked hidden.
                        FileLinePositionSpan s2 = Tree.GetLineSpan(t.Span);
                        LinePosition linePos2 = s2.StartLinePosition;
                        // The marker hides only the line the comment starts on. A trailing comment
                        // hides strings on its own line, while a comment on a line by itself hides
                        // nothing else.
                        HiddenLines.Add(linePos2.Line);
                    }
                }
            }
            // A value of -1 means no block is open; any value of 0 or more is the 0-based line of
            // the ON marker that opened the current block.
            int currHiddenBlockStartLine=-1;
            // Markers are paired in line order. For example, ON at 10, ON at 12, OFF at 20 and OFF
            // at 25 give the single block (10, 20). The second ON and the second OFF are dropped,
            // and an ON with no later OFF produces no block at all.
            foreach (var hl in HiddenMarksOnOff.OrderBy(x => x.Item1))
            {
                bool on = hl.Item2;
                if (on )
                {
                    // A second ON while a block is open is ignored, so blocks never nest and the
                    // earliest ON line is kept.
                    if (currHiddenBlockStartLine < 0)
                        currHiddenBlockStartLine = hl.Item1;
                }
                else
                {
                    // An OFF with no open block is ignored.
                    if (currHiddenBlockStartLine >= 0)
                    {
                        int endLine = hl.Item1;
                        // The block's ends are the lines of the ON and OFF comments themselves,
                        // after which the state returns to closed.
                        HiddenBlocks.Add(new Tuple<int,int>(currHiddenBlockStartLine,endLine));
                        currHiddenBlockStartLine = -1;
                    }
                }
            }
            
            // Methods are matched by bare identifier, so every overload with a listed name is
            // excluded. The span starts at the method's attributes, so attribute strings on it are
            // skipped too.
            var blocks = Root.DescendantNodes().OfType<MethodDeclarationSyntax>();
            foreach (var  b in blocks)
            {
                // Only the bare method name is compared, with no class or parameters, so
                // same-named methods in any class of this file are all blocked.
                string path = b.Identifier.ToString();
                bool found = BlockedFunctions.ContainsCaseInsensitive(path) ;
                if (found)
                {
                    // The method's Span starts at its attributes and ends at its closing brace;
                    // leading comments are not part of it.
                    FileLinePositionSpan s = Tree.GetLineSpan(b.Span);
                    // The range holds 0-based lines, the same basis as the linePos.Line values
                    // tested against it.
                    BlockedFunctionsRangeList.Add(new Tuple<int, int>(s.StartLinePosition.Line, s.EndLinePosition.Line));
                }
            }
            

            //GET CLASS FIELDS
            {
                // DescendantNodes also yields nested classes, and each one gets its own entry
                // keyed by its own display string.
                var classes = Root.DescendantNodes().OfType<ClassDeclarationSyntax>();
                foreach (var c in classes)
                {
                    // The key is the symbol's display string, the same form GetIsController
                    // returns as ClassName. This keeps lookups at the localizer indexer
                    // consistent.
                    string shortname = Model.GetDeclaredSymbol(c).ToString();
                    // Only fields declared directly in this class are checked, so a localizer
                    // inherited from a base class is not recorded.
                    var fields = c.ChildNodes().OfType<FieldDeclarationSyntax>();
                    foreach (var f in fields)
                    {
                        var decl = f.Declaration;
                        // OriginalDefinition turns IStringLocalizer<HomeController> into the
                        // generic definition, so one string compare matches every type argument.
                        var typeInfo = Model.GetTypeInfo(decl.Type).ConvertedType.OriginalDefinition;
                        if (typeInfo.ToString() == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
                        {
                            // Only the first variable of the first IStringLocalizer field per
                            // class is kept. Dictionary.Add throws ArgumentException if the class
                            // name is already a key, for example a class name already present in
                            // LocalizerMap when this method is called.
                            string name =decl.Variables[0].Identifier.ToString();
                            
                            // The value is the field's identifier, compared later as text against
                            // the expression in front of an indexer.
                            LocalizerMap.Add(shortname, name);
                            // Leaves the field loop for this class once its first localizer field
                            // is recorded.
                            break;
                        }
                    }
                }

            }
            // first find string expressions which all all formatted in a specific way, with ID on line
            {
                // Every invocation in the file is visited, including calls nested inside other
                // expressions.
                var invocations = Root.DescendantNodes().OfType<InvocationExpressionSyntax>();
                foreach (var x in invocations)
                {
                    // Textual match of the call target, so only calls written exactly as
                    // ml.ml_string are picked up.
                    if (x.Expression.ToString() == "ml.ml_string")
                    {
                        // The -1 only survives when the call has fewer than two arguments, and
                        // such calls produce no entry.
                        int stringID = -1;
                        if (x.ArgumentList.Arguments.Count >= 2)
                        {
                            // TryParse sets stringID to 0 on failure, so a non-numeric first
                            // argument yields 0, not the initial -1.
                            int.TryParse(x.ArgumentList.Arguments[0].ToString(), out stringID);
                            string s2 = x.ArgumentList.Arguments[1].ToString();
                            // Only a literal second argument is recorded. Interpolated or computed
                            // text in that position produces no entry from this pass.
                            var xx = x.ArgumentList.Arguments[1].Expression as LiteralExpressionSyntax;
                            if( xx!=null)
                            { 
                                SyntaxToken t = xx.Token;

                                // s covers the whole call and becomes the outer span; s1 covers
                                // the literal and becomes the inner span.
                                FileLinePositionSpan s = Tree.GetLineSpan(x.Span);
                                FileLinePositionSpan s1 = Tree.GetLineSpan(xx.Span);
                                FileLinePositionSpan linePosSpan = Tree.GetLineSpan(t.Span);

                                // Token.Text is the raw source text of the literal, so a leading
                                // '@' marks a verbatim literal whose content starts one column
                                // later.
                                bool isVerbatim = t.Text[0] == '@';

                                // The blocked-method, hidden-line and hidden-block tests all use
                                // the start line of the call, not of the literal.
                                LinePosition linePos = s.StartLinePosition;
                                if (!BlockedFunctionsRangeList.ContainsLine(linePos.Line))
                                {
                                    // name2 stays empty and line2 stays 0 when no method or
                                    // property encloses the call, so RelativeLine then equals the
                                    // outer line.
                                    string name2 = "";
                                    int line2 = 0;
                                    GetContainingElement(Tree, x, ref name2, ref line2);
                                    // controllerClassName is null when the call is outside any
                                    // class.
                                    GetIsController(Model, x, out string controllerClassName, out bool isController);
                                    bool IsLineHidden = HiddenLines.Contains(linePos.Line);
                                    bool IsBlockHidden = HiddenBlocks.ContainsLine(linePos.Line);
                                    // Columns are converted from 0-based to 1-based and then moved
                                    // past the opening quote. For "Hi" starting at 0-based column
                                    // 10, char is 10+1+1 = 12, the 1-based column of H. EndChar is
                                    // 14, the 1-based column of the closing quote, so the inner
                                    // span ends just past the last content character.
                                    SourceStringInfo o = new SourceStringInfo(
                                        t.ValueText,//text
                                        s1.StartLinePosition.Line + 1,//line
                                        s1.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                                        s1.EndLinePosition.Line + 1,//endline
                                        s1.EndLinePosition.Character + 1 - 1, //EndChar
                                        enumProgrammingLanguage.CS, '"')
                                    {
                                        StringID = stringID,
                                        IsVerbatim = isVerbatim
                                    };
                                    // The outer span and text cover the whole ml.ml_string call,
                                    // not just the literal.
                                    o.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());
                                    // ml.ml_string entries are never flagged as hidden strings;
                                    // only the line and block flags apply to them.
                                    o.IsHiddenString = false;
                                    o.IsHiddenLine = IsLineHidden;
                                    o.IsHiddenBlock = IsBlockHidden;
                                    o.LocalizerClass = controllerClassName;
                                    o.IsController = isController;
                                    o.ContainingElement = name2;
                                    o.RelativeLine = o.OuterLine - line2;
                                    // The whole invocation is stored as the node, not the literal
                                    // inside it.
                                    o.RoslynSyntaxNode = x;
                                    // Reset here; the grouping at the end sets the real index when
                                    // several entries share a line.
                                    o.IndexOnLine = 0;
                                    o.StartOfStatement = o.OuterLine;
                                    o.EndOfStatement = o.OuterEndLine;
                                    
                                    
                                    {
                                        // Entries are appended without checking for duplicates.
                                        StringInfos.Add(o);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            {
                // This pass sees every literal in the file, including those inside ml.ml_string
                // calls and attributes; the parent checks below decide which ones become entries.
                var literalExpressions = Root.DescendantNodes().OfType<LiteralExpressionSyntax>();
                foreach (var x in literalExpressions)
                {
                    if (x != null)
                    {
                        // Character, numeric and other literal kinds are ignored.
                        if (x.Kind() == SyntaxKind.StringLiteralExpression)
                        {
                            // Empty and whitespace-only literals are skipped.
                            if (!string.IsNullOrWhiteSpace(x.Token.ValueText))
                            {
                                var t = x.Token;
                                // s covers only the literal token, and its start line is used for
                                // the blocked, hidden-line and hidden-block tests.
                                FileLinePositionSpan s = Tree.GetLineSpan(t.Span);
                                LinePosition linePos = s.StartLinePosition;
                                // A blocked method excludes a literal by the line the literal
                                // starts on.
                                if (!BlockedFunctionsRangeList.ContainsLine(linePos.Line))
                                {
                                    SourceStringInfo sourceString = null;
                                    string name2 = "";
                                    int line2 = 0;
                                    GetContainingElement(Tree, x, ref name2, ref line2);
                                    GetIsController(Model, x, out string controllerClassName, out bool isController);
                                    // p, p1 and p2 are the literal's parent, grandparent and
                                    // great-grandparent. They decide whether the literal is an
                                    // invocation argument, an attribute argument, an indexer
                                    // argument or something else.
                                    var p = x.Parent;
                                    var p1 = p?.Parent;
                                    var p2 = p1?.Parent;

                                    //only valid for literals
                                    bool IsHiddenString = false;
                                    // By default the outer span and outer text are the literal
                                    // itself.
                                    FileLinePositionSpan parent_lineSpan_plus_parameter_list = s;
                                    string parentText = x.ToString();
                                    // A literal wrapped in exactly two parentheses, as in
                                    // (("text")), is flagged as a hidden string. The outer span
                                    // and text widen to the outer parentheses, and the parent walk
                                    // restarts above them, so the argument and attribute checks
                                    // below see the real surrounding syntax.
                                    if (p.Kind() == SyntaxKind.ParenthesizedExpression && p1.Kind() == SyntaxKind.ParenthesizedExpression)
                                    {
                                        IsHiddenString = true;
                                        parent_lineSpan_plus_parameter_list = Tree.GetLineSpan(p1.Span);
                                        parentText = p1.ToString();//get the full outer parenthesized expression
                                        p = p2;
                                        p1 = p?.Parent;
                                        p2 = p1?.Parent;
                                    }
                                    // The hide flags use the literal's own start line, even when
                                    // the outer span was widened to the parentheses.
                                    bool IsLineHidden = HiddenLines.Contains(linePos.Line);
                                    bool IsBlockHidden = HiddenBlocks.ContainsLine(linePos.Line);

                                    // Matches a literal that is directly an argument of a call,
                                    // such as F("text"); a literal nested deeper in the argument
                                    // expression falls to the final else.
                                    if (p is ArgumentSyntax && p1 is ArgumentListSyntax && p2 is InvocationExpressionSyntax)
                                    {
                                        var invocation = p2 as InvocationExpressionSyntax;
                                        var arglist = p1 as ArgumentListSyntax;
                                        // No entry is made here for any literal argument of
                                        // ml.ml_string, so sourceString stays null. The
                                        // second-argument literal is already recorded by the
                                        // ml.ml_string pass above.
                                        if (invocation.Expression.ToString() == "ml.ml_string")
                                        {
                                            int.TryParse(arglist.Arguments[0].ToString(), out int stringId2);
                                        }
                                        else if (invocation.Expression.ToString() == "Debug.WriteLine")
                                        {

                                        }
                                        else
                                        {
                                            // Any other call gets a plain entry, using the outer
                                            // span chosen above.
                                            sourceString = BasicString(t, x, linePos, s, parent_lineSpan_plus_parameter_list, parentText, StringInfos);
                                            //literal is one of the params in T value = "text", etc.
                                        }

                                    }
                                    else if (p is AttributeArgumentSyntax)
                                    {
                                        // m_on_m is the whole attribute, te its argument list, and
                                        // onmm the argument that holds this literal.
                                        var m_on_m = p2 as AttributeSyntax;
                                        var te = p1 as AttributeArgumentListSyntax;
                                        var onmm = p as AttributeArgumentSyntax;
                                        
                                        {
                                            // The attribute name as written, for example Display
                                            // rather than its full type name.
                                            string name = m_on_m.Name.ToString();
                                            {
                                                // The attribute's span gives AttribPosLine and
                                                // AttribPosChar, the 1-based start of the attribute
                                                // name.
                                                FileLinePositionSpan spanOfInvocation = Tree.GetLineSpan(m_on_m.Span);
                                                // nn.Type is the attribute class as the model
                                                // resolves it; its display string becomes
                                                // AttribFullName, and its base type and sealed flag
                                                // select the later branches.
                                                var nn = Model.GetTypeInfo(m_on_m);
                                                // Prefix tests use the attribute name as written, so
                                                // an alias or qualified name changes which branch
                                                // applies.
                                                if (name.StartsWith("ma_"))
                                                {
                                                    // The inner column skips exactly one character past
                                                    // the literal's start, whatever the literal's
                                                    // prefix.
                                                    string s2 = t.ValueText;
                                                    sourceString = new SourceStringInfo(
                                                        s2,//text
                                                        s.StartLinePosition.Line + 1,//line
                                                        s.StartLinePosition.Character + 1 + 1,//char
                                                        s.EndLinePosition.Line + 1,//endline
                                                        s.EndLinePosition.Character + 1 - 1, //EndChar
                                                        enumProgrammingLanguage.CS, '"');
                                                    sourceString.IsAttribute = true;
                                                    sourceString.AttribPosLine = spanOfInvocation.StartLinePosition.Line + 1;
                                                    sourceString.AttribPosChar = spanOfInvocation.StartLinePosition.Character + 1;
                                                    sourceString.AttribName = name;
                                                    sourceString.AttribFullName = nn.Type.ToString();
                                                    

                                                    // For ma_ attributes the literal text itself is the
                                                    // resource key, looked up in the
                                                    // NamespaceForNamedResources map.
                                                    if (NamespaceResourceMap.ContainsKey(NamespaceForNamedResources))
                                                    {
                                                        var resourceMapForCurrentNamespace = NamespaceResourceMap[NamespaceForNamedResources];
                                                        if (resourceMapForCurrentNamespace.ContainsKey(s2))
                                                        {
                                                            ResourceString val = resourceMapForCurrentNamespace[s2];
                                                            sourceString.IsNamedResource = true;
                                                            sourceString.NamedResource = val;
                                                        }

                                                    }
                                                    // The outer span is the literal alone, not the whole
                                                    // attribute.
                                                    sourceString.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());
                                                }
                                                else if (name.StartsWith("ml_"))
                                                {
                                                    // For ml_ attributes the first attribute argument is
                                                    // taken as the numeric ID, and a non-number gives 0.
                                                    var firstArgument = te.Arguments[0];
                                                    // TryParse on the argument's source text, so an
                                                    // argument such as a constant name gives 0.
                                                    int.TryParse(firstArgument.ToString(), out int stringId2);
                                                    string s2 = t.ValueText;
                                                    bool isVerbatim = s2[0] == '@';
                                                    sourceString = new SourceStringInfo(
                                                        s2,//text
                                                        s.StartLinePosition.Line + 1,//line
                                                        s.StartLinePosition.Character + 1 + 1,//char
                                                        s.EndLinePosition.Line + 1,//endline
                                                        s.EndLinePosition.Character + 1 - 1, //EndChar
                                                        enumProgrammingLanguage.CS, '"');
                                                    sourceString.IsAttribute = true;
                                                    sourceString.AttribPosLine = spanOfInvocation.StartLinePosition.Line + 1;
                                                    sourceString.AttribPosChar = spanOfInvocation.StartLinePosition.Character + 1;
                                                    sourceString.StringID = stringId2;
                                                    sourceString.IsVerbatim = isVerbatim;
                                                    sourceString.AttribName = name;
                                                    sourceString.AttribFullName = nn.Type.ToString();
                                                    

                                                    // s1 is the first argument's span; the outer span
                                                    // runs from its start to the end of the literal.
                                                    FileLinePositionSpan s1 = Tree.GetLineSpan(firstArgument.Span);
                                                    string part = m_on_m.ArgumentList.ToString();//use the argument list from the first argument up to the string
                                                    int sp = part.IndexOf(firstArgument.ToString());
                                                    int ep = part.IndexOf(t.Text);
                                                    // [ml_text(12, "Hello")] gives part (12, "Hello"),
                                                    // sp 1 and ep 5. The length is 5 + 7 - 1 = 11,
                                                    // so useHalf is 12, "Hello": from the ID through the
                                                    // closing quote.
                                                    string useHalf = part.Substring(sp, ep + t.Text.Length - sp);

                                                    // The outer span starts at the ID argument rather
                                                    // than the literal, so the ID and the text are
                                                    // covered together.
                                                    sourceString.SetOuterPosStartEnd2(s1.StartLinePosition.Line + 1, s1.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, useHalf);

                                                }
                                                else if (name == "Display" || name == "DisplayAttribute")
                                                {
                                                    // Both stay null when there is no ResourceType
                                                    // argument or its type name is not a key of
                                                    // NamespaceResourceMap; the entry is then made
                                                    // without a named resource.
                                                    string resourceTypeID = null;
                                                    Dictionary<string, ResourceString> resourceDict = null;

                                                    // ResourceType must be a typeof expression. Its type
                                                    // name, as written, is the key into
                                                    // NamespaceResourceMap.
                                                    var attr = m_on_m.ArgumentList.Arguments.FirstOrDefault(arg => arg.NameEquals?.Name?.ToString() == "ResourceType");
                                                    if (attr != null)
                                                    {
                                                        resourceTypeID = (attr.Expression as TypeOfExpressionSyntax).Type.ToString();
                                                        if (!string.IsNullOrWhiteSpace(resourceTypeID) && NamespaceResourceMap.ContainsKey(resourceTypeID))
                                                        {
                                                            resourceDict = NamespaceResourceMap[resourceTypeID];
                                                        }
                                                    }

                                                    // The argument holding this literal is read by its
                                                    // name= part, which decides whether it is one of the
                                                    // translatable Display properties.
                                                    var name1 = onmm.NameEquals.Name.ToString();
                                                    // Only these four named arguments become entries,
                                                    // with the literal text used as the resource key.
                                                    // Other Display arguments, such as GroupName,
                                                    // produce none.
                                                    if( name1 == "Name" || name1 == "ShortName" || name1 == "Prompt" || name1 == "Description")                                                     
                                                    {
                                                        var token = t;
                                                        string s2 = token.ValueText;
                                                        bool isVerbatim = token.Text[0] == '@';
                                                        sourceString = new SourceStringInfo(
                                                            s2,//text
                                                            s.StartLinePosition.Line + 1,//line
                                                            s.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                                                            s.EndLinePosition.Line + 1,//endline
                                                            s.EndLinePosition.Character + 1 - 1, //EndChar
                                                            enumProgrammingLanguage.CS, '"');
                                                        // -1 marks an entry that has no string ID.
                                                        sourceString.StringID = -1;
                                                        sourceString.IsVerbatim = isVerbatim;
                                                        sourceString.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());
                                                        sourceString.IsAttribute = true;
                                                        sourceString.IsDisplayAttribute = true;
                                                        sourceString.AttribPosLine = spanOfInvocation.StartLinePosition.Line + 1;
                                                        sourceString.AttribPosChar = spanOfInvocation.StartLinePosition.Character + 1;
                                                        sourceString.AttribName = name;
                                                        sourceString.AttribFullName = nn.Type.ToString();

                                                        // The literal is looked up as a key in the
                                                        // ResourceType's dictionary; a missing key or a null
                                                        // value leaves the entry as a plain attribute
                                                        // string.
                                                        if (resourceDict != null && resourceDict.ContainsKey(s2))
                                                        {
                                                            ResourceString val = resourceDict[s2];
                                                            if (val != null)
                                                            {
                                                                sourceString.IsNamedResource = true;
                                                                sourceString.NamedResource = val;
                                                            }
                                                        }

                                                    }

                                                }
                                                else if (nn.Type.BaseType.Equals(Model.Compilation.GetTypeByMetadataName(FrameworkValidationBaseType.FullName)))
                                                {
                                                    {
                                                        // Only a literal given as ErrorMessage becomes an
                                                        // entry in this branch; other arguments of a
                                                        // validation attribute produce none.
                                                        if (onmm.NameEquals?.Name.ToString() == "ErrorMessage")
                                                        {
                                                            var token = t;
                                                            bool isVerbatim = token.Text[0] == '@';
                                                            sourceString = new SourceStringInfo(
                                                            token.ValueText,//text
                                                            s.StartLinePosition.Line + 1,//line
                                                            s.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                                                            s.EndLinePosition.Line + 1,//endline
                                                            s.EndLinePosition.Character + 1 - 1, //EndChar
                                                            enumProgrammingLanguage.CS, '"');
                                                            sourceString.StringID = -1;
                                                            sourceString.IsVerbatim = isVerbatim;
                                                            sourceString.IsValidationAttribute = true;
                                                            sourceString.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());
                                                            sourceString.IsAttribute = true;
                                                            sourceString.AttribPosLine = spanOfInvocation.StartLinePosition.Line + 1;
                                                            sourceString.AttribPosChar = spanOfInvocation.StartLinePosition.Character + 1;
                                                            sourceString.AttribName = name;
                                                            sourceString.AttribFullName = nn.Type.ToString();

                                                            //name="ErrorMessageResourceType"
                                                            string errorResourceType=null;
                                                            string errorResourceName=null;
                                                            // The resource type and name are looked up among all
                                                            // of the attribute's arguments, not just the one
                                                            // holding this literal.
                                                            var errorMessageResourceType = m_on_m.ArgumentList.Arguments.FirstOrDefault(arg => arg.NameEquals?.Name?.ToString() == "ErrorMessageResourceType");
                                                            if (errorMessageResourceType != null)
                                                            {
                                                                // The type name is taken as written inside typeof
                                                                // and is used directly as a NamespaceResourceMap
                                                                // key.
                                                                errorResourceType = (errorMessageResourceType.Expression as TypeOfExpressionSyntax).Type.ToString();
                                                            }
                                                            var errorMessageResourceName = m_on_m.ArgumentList.Arguments.FirstOrDefault(arg => arg.NameEquals?.Name?.ToString() == "ErrorMessageResourceName");
                                                            if (errorMessageResourceName != null)
                                                            {
                                                                // ValueText of the literal is used as the key within
                                                                // that type's dictionary.
                                                                errorResourceName = (errorMessageResourceName.Expression as LiteralExpressionSyntax).Token.ValueText;
                                                            }



                                                            // Both ErrorMessageResourceType and
                                                            // ErrorMessageResourceName are needed before a named
                                                            // resource is attached.
                                                            if (!string.IsNullOrWhiteSpace(errorResourceType) && !string.IsNullOrWhiteSpace(errorResourceName))
                                                            {
                                                                // An unknown type name or resource name leaves the
                                                                // entry in place without a named resource.
                                                                if (NamespaceResourceMap.ContainsKey(errorResourceType))
                                                                {
                                                                    var resourceMap = NamespaceResourceMap[errorResourceType];
                                                                    if (resourceMap.ContainsKey(errorResourceName))
                                                                    {
                                                                        ResourceString val = resourceMap[errorResourceName];
                                                                        if(val!=null)
                                                                        { 
                                                                            sourceString.IsNamedResource = true;
                                                                            sourceString.NamedResource = val;
                                                                        }
                                                                    }
                                                                }
                                                            }

                                                        }
                                                    }
                                                }
                                                else if (!nn.Type.IsSealed)
                                                {
                                                    string s2 = t.ValueText;
                                                    bool isVerbatim = t.Text[0] == '@';
                                                    sourceString = new SourceStringInfo(
                                                        s2,//text
                                                        s.StartLinePosition.Line + 1,//line
                                                        s.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                                                        s.EndLinePosition.Line + 1,//endline
                                                        s.EndLinePosition.Character + 1 - 1, //EndChar
                                                        enumProgrammingLanguage.CS, '"');
                                                    sourceString.StringID = -1;
                                                    sourceString.IsVerbatim = isVerbatim;
                                                    sourceString.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());
                                                    sourceString.IsAttribute = true;
                                                    sourceString.AttribPosLine = spanOfInvocation.StartLinePosition.Line + 1;
                                                    sourceString.AttribPosChar = spanOfInvocation.StartLinePosition.Character + 1;
                                                    sourceString.AttribName = name;
                                                    sourceString.AttribFullName = nn.Type.ToString();
                                                }

                                            }
                                        }
                                    }
                                    else if (p is ArgumentSyntax && p1 is BracketedArgumentListSyntax && p2 is ElementAccessExpressionSyntax)
                                    {
                                        //index
                                        var ea = p2 as ElementAccessExpressionSyntax;

                                        bool found = false;
                                        // The indexed expression as source text, compared with the
                                        // field name recorded for the enclosing class.
                                        var llv = ea.Expression.ToString();
                                        // The indexed expression text must equal the recorded
                                        // field name exactly. _localizer["Hi"] matches a field
                                        // _localizer, but this._localizer["Hi"] does not and falls
                                        // to BasicString.
                                        if (!string.IsNullOrEmpty(controllerClassName) && LocalizerMap.ContainsKey(controllerClassName) && LocalizerMap[controllerClassName] == llv)
                                        {
                                            found = true;
                                            string s2 = t.ValueText;
                                            bool isVerbatim = t.Text[0] == '@';
                                            sourceString = new SourceStringInfo(
                                                s2,//text
                                                s.StartLinePosition.Line + 1,//line
                                                s.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                                                s.EndLinePosition.Line + 1,//endline
                                                s.EndLinePosition.Character + 1 - 1, //EndChar
                                                enumProgrammingLanguage.CS, '"');
                                            sourceString.StringID = -1;
                                            sourceString.IsVerbatim = isVerbatim;
                                            sourceString.IsLocalizer = true;
                                            // The literal text is kept both as the display text
                                            // and as the localizer key.
                                            sourceString.LocalizerKey = s2;
                                            sourceString.LocalizerVariable = llv;

                                            // The outer span and text cover the whole element
                                            // access, for example _localizer["Hi"], not only the
                                            // literal.
                                            FileLinePositionSpan lp = Tree.GetLineSpan(ea.Span);
                                            string ts = ea.ToString();
                                            sourceString.SetOuterPosStartEnd2(lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1, lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1, ts);
                                            // This records the whole indexer access as the node.
                                            // The null check further down leaves it unchanged.
                                            sourceString.RoslynSyntaxNode = p2;
                                        }
                                        // An indexer on anything other than the class's localizer
                                        // field is treated as a plain string.
                                        if (!found)
                                            sourceString = BasicString(t, x, linePos, s, parent_lineSpan_plus_parameter_list, parentText, StringInfos);
                                    }
                                    else
                                    {
                                        // Literals in every other position, such as assignments,
                                        // initializers, returns and operands, get a plain entry.
                                        sourceString = BasicString(t, x, linePos, s, parent_lineSpan_plus_parameter_list, parentText, StringInfos);
                                    }





                                    // sourceString is null for ml.ml_string and Debug.WriteLine
                                    // arguments and for attribute literals that no branch
                                    // accepted; those add nothing.
                                    if (sourceString != null)
                                    {
                                        sourceString.IsHiddenString = IsHiddenString;
                                        sourceString.IsHiddenLine = IsLineHidden;
                                        sourceString.IsHiddenBlock = IsBlockHidden;
                                        sourceString.LocalizerClass = controllerClassName;
                                        sourceString.IsController = isController;
                                        sourceString.ContainingElement = name2;
                                        // Relative to the start line of the enclosing method or
                                        // property; with no container it equals OuterLine, because
                                        // line2 stays 0.
                                        sourceString.RelativeLine = sourceString.OuterLine - line2;
                                        // A localizer entry already holds the element access, so
                                        // only the other entries get the literal as their node.
                                        if (sourceString.RoslynSyntaxNode == null)
                                            sourceString.RoslynSyntaxNode = x;
                                        sourceString.IndexOnLine = 0;
                                        // StartOfStatement is the outer line of the string itself,
                                        // not the start of the enclosing statement. The grouping
                                        // at the end relies on this.
                                        sourceString.StartOfStatement = sourceString.OuterLine;
                                        sourceString.EndOfStatement = sourceString.OuterEndLine;
                                        // This is the only place the literal pass adds to the
                                        // list.
                                        StringInfos.Add(sourceString);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            {
                
                // Unlike the literal pass, this pass makes no parent-based choice, so an
                // interpolated string anywhere outside a blocked method becomes an entry,
                // including inside ml.ml_string calls and attributes.
                var ss = Root.DescendantNodes().OfType<InterpolatedStringExpressionSyntax>();
                foreach(var x in ss)
                {
                    if (x != null)
                    {
                        if (x.Kind() == SyntaxKind.InterpolatedStringExpression)
                        {
                            // Contents.ToString() is the raw source text between the quotes, so
                            // the recorded text keeps the {…} holes and escape sequences exactly
                            // as written.
                            if (!string.IsNullOrWhiteSpace(x.Contents.ToString()))
                            {
                                // s spans the whole $"..." expression, including the $ and both
                                // quotes.
                                FileLinePositionSpan s = Tree.GetLineSpan(x.Span);
                                LinePosition linePos = s.StartLinePosition;
                                if (!BlockedFunctionsRangeList.ContainsLine(linePos.Line))
                                {
                                    var parentStatement = x.Ancestors(true).OfType<StatementSyntax>().FirstOrDefault();
                                    FileLinePositionSpan parentStatementPos = Tree.GetLineSpan((parentStatement ?? (SyntaxNode)x).Span);
                                    string name2 = "";
                                    int line2 = 0;
                                    GetContainingElement(Tree, x, ref name2, ref line2);
                                    GetIsController(Model, x, out string controllerClassName, out bool isController);
                                    var p = x.Parent;
                                    var p1 = p?.Parent;
                                    var p2 = p1?.Parent;
                                    bool IsHiddenString = false;
                                    FileLinePositionSpan parent_lineSpan_plus_parameter_list = s;
                                    string parentText = x.ToString();
                                    // The double-parenthesis test marks the string hidden and
                                    // widens the outer span, but p, p1 and p2 are not moved up,
                                    // because no parent checks follow in this pass.
                                    if (p.Kind() == SyntaxKind.ParenthesizedExpression && p1.Kind() == SyntaxKind.ParenthesizedExpression)
                                    {
                                        IsHiddenString = true;
                                        parent_lineSpan_plus_parameter_list = Tree.GetLineSpan(p1.Span);
                                        parentText = p1.ToString();
                                    }
                                    bool IsLineHidden = HiddenLines.Contains(linePos.Line);
                                    bool IsBlockHidden = HiddenBlocks.ContainsLine(linePos.Line);
                                    // The inner column skips the $ and the opening quote. For $"Hi
                                    // {n}" with the $ at 0-based column 8, char is 8+1+2 = 11, the
                                    // 1-based column of H. IsVerbatim is always false in this
                                    // pass.
                                    SourceStringInfo o = new SourceStringInfo(
                                        x.Contents.ToString(),//text
                                        s.StartLinePosition.Line + 1,//line
                                        s.StartLinePosition.Character + 1 + 2,//char
                                        s.EndLinePosition.Line + 1,//endline
                                        s.EndLinePosition.Character + 1 - 1, //EndChar
                                        enumProgrammingLanguage.CS,'"')
                                    {
                                        StringID = -1,
                                        IsVerbatim = false,
                                        IsInterpolatedString = true
                                    };
                                    // The outer span is the interpolated string itself or, when it
                                    // is double-parenthesised, the outer parentheses.
                                    o.SetOuterPosStartEnd2(parent_lineSpan_plus_parameter_list.StartLinePosition.Line + 1, parent_lineSpan_plus_parameter_list.StartLinePosition.Character + 1, parent_lineSpan_plus_parameter_list.EndLinePosition.Line + 1, parent_lineSpan_plus_parameter_list.EndLinePosition.Character + 1, parentText);
                                    o.IsHiddenString = IsHiddenString;
                                    o.IsHiddenLine = IsLineHidden;
                                    o.IsHiddenBlock = IsBlockHidden;
                                    o.LocalizerClass = controllerClassName;
                                    o.IsController = isController;
                                    o.ContainingElement = name2;
                                    o.RelativeLine = o.OuterLine - line2;
                                    o.RoslynSyntaxNode = x;
                                    o.IndexOnLine = 0;
                                    o.StartOfStatement = o.OuterLine;
                                    o.EndOfStatement = o.OuterEndLine;
                                    // Every interpolated string that passes the checks is added,
                                    // with no lookup in the resource maps.
                                    StringInfos.Add(o);
                                }



                            }
                        }
                    }
                }
            }
            {
                // Reports any simple member access of converted type string whose containing
                // symbol's display name is a key of NamespaceResourceMap and whose member name is
                // in that inner map. An example is Resources.Greeting when "Resources" maps to a
                // dictionary holding "Greeting".
                var se = Root.DescendantNodes().OfType<MemberAccessExpressionSyntax>();
                // Every member access in the file is visited, and each visit makes two
                // semantic-model queries.
                foreach (var x in se)
                {
                    if (x != null)
                    {
                        // Only the plain a.b form is handled; conditional access such as a?.b is a
                        // different node type and is not visited.
                        if (x.Kind() == SyntaxKind.SimpleMemberAccessExpression)
                        {
                            FileLinePositionSpan s = Tree.GetLineSpan(x.Span);
                            LinePosition linePos = s.StartLinePosition;
                            // The converted type, the type after any implicit conversion, must be
                            // string for the access to count.
                            var ti = Model.GetTypeInfo(x);
                            var si = Model.GetSymbolInfo(x);
                            if (!(BlockedFunctionsRangeList.ContainsLine(linePos.Line)))
                            {
                                // Accesses that do not bind to a symbol, or have no type, are
                                // skipped.
                                if (ti.ConvertedType != null && si.Symbol != null)
                                {
                                    // Same resolution by full name for System.String inside the
                                    // parsed compilation.
                                    if (ti.ConvertedType.Equals(Model.Compilation.GetTypeByMetadataName(typeof(String).FullName)))
                                    {
                                        // The containing symbol's display string, for a named type
                                        // normally its fully qualified name, must match a
                                        // NamespaceResourceMap key exactly.
                                        var mm = si.Symbol.ContainingSymbol.ToString();
                                        // The member name is the key within that type's
                                        // dictionary.
                                        var name = si.Symbol.Name;
                                        if (NamespaceResourceMap.ContainsKey(mm))
                                        {
                                            var resourceMap = NamespaceResourceMap[mm];
                                            if (resourceMap.ContainsKey(name))
                                            {
                                                ResourceString val = resourceMap[name];

                                                // The text comes from the resource, not the source.
                                                // The inner start and end are therefore the same
                                                // point, the access's start, and the real extent
                                                // lives in the outer span.
                                                SourceStringInfo o = new SourceStringInfo(
                                                    val.Text,//text
                                                    s.StartLinePosition.Line + 1,//line
                                                    s.StartLinePosition.Character + 1,//char
                                                    s.StartLinePosition.Line + 1,//endline
                                                    s.StartLinePosition.Character + 1, //EndChar
                                                    enumProgrammingLanguage.CS, '"');
                                                // The outer span and text are the whole access
                                                // expression, so a replacement would cover the full
                                                // a.b text.
                                                o.SetOuterPosStartEnd2(s.StartLinePosition.Line + 1, s.StartLinePosition.Character + 1, s.EndLinePosition.Line + 1, s.EndLinePosition.Character + 1, x.ToString());

                                                // The hide flags use the start line of the access
                                                // expression.
                                                bool IsLineHidden = HiddenLines.Contains(linePos.Line);
                                                bool IsBlockHidden = HiddenBlocks.ContainsLine(linePos.Line);
                                                o.IsNamedResource = true;
                                                o.NamedResource = val;
                                                string name2 = "";
                                                int line2 = 0;
                                                GetContainingElement(Tree, x, ref name2, ref line2);
                                                GetIsController(Model, x, out string controllerClassName, out bool isController);
                                                // A resource access is never flagged as a hidden
                                                // string.
                                                o.IsHiddenString = false;
                                                o.IsHiddenLine = IsLineHidden;
                                                o.IsHiddenBlock = IsBlockHidden;
                                                o.LocalizerClass = controllerClassName;
                                                o.IsController = isController;
                                                o.ContainingElement = name2;
                                                o.RelativeLine = o.OuterLine - line2;
                                                o.RoslynSyntaxNode = x;
                                                o.IndexOnLine = 0;
                                                o.StartOfStatement = o.OuterLine;
                                                o.EndOfStatement = o.OuterEndLine;
                                                // The entry is marked as a named resource and stores
                                                // the found ResourceString itself.
                                                StringInfos.Add(o);
                                            }
                                        }
                                    }
                                }
                            }


                        }
                    }
                }
            }
            {

                // Every entry made by this method sets StartOfStatement to its OuterLine, so this
                // groups by outer start line. Entries that were already in the list are grouped by
                // whatever StartOfStatement they carry.
                var grouped = StringInfos.GroupBy(x => x.StartOfStatement);
                // Entries that are alone on their line keep the IndexOnLine of 0 set when they
                // were made.
                var g1 = grouped.Where(x => x.Count() > 1);
                foreach (var g in g1)
                {
                    //duplicate, use index
                    int i = 0;
                    foreach(var u in g.OrderBy(x => x.OuterChar))
                    {
                        u.IndexOnLine = i++;
                    }
                }
                //sort list
                StringInfos.Sort((x, y) => x.OuterLine == y.OuterLine ? x.OuterChar - y.OuterChar : x.OuterLine - y.OuterLine);

            }
        }
        /// <summary>
        /// Builds an entry whose inner span is the literal content and whose outer span is the
        /// caller's span. That outer span is the literal or, for hidden strings, the surrounding
        /// double parentheses.
        /// </summary>
        private SourceStringInfo BasicString(
            SyntaxToken t, LiteralExpressionSyntax s, LinePosition linePos, FileLinePositionSpan lp, FileLinePositionSpan lpOuter, string OuterString, List<SourceStringInfo> StringInfos)
        {
            // ValueText is the literal's value with escapes resolved, while Text below is the raw
            // source text.
            var v = t.ValueText;
            // A raw text starting with '@' is verbatim, so the content begins one column further
            // in.
            bool isVerbatim = t.Text[0] == '@';

            // The inner span comes from lp, the literal token. Char is moved past the opening
            // quote, or past @" for verbatim literals, and EndChar is the 1-based column of the
            // closing quote.
            var sourceString = new SourceStringInfo(
                v,//text
                lp.StartLinePosition.Line + 1,//line
                lp.StartLinePosition.Character + 1 + (isVerbatim ? 2 : 1),//char
                lp.EndLinePosition.Line + 1,//endline
                lp.EndLinePosition.Character + 1 - 1, //EndChar
                enumProgrammingLanguage.CS,'"')
           {
                StringID = -1,
                IsVerbatim = isVerbatim
            };
            // The outer span comes from lpOuter, which differs from lp only when the literal sits
            // inside double parentheses.
            sourceString.SetOuterPosStartEnd2(lpOuter.StartLinePosition.Line + 1, lpOuter.StartLinePosition.Character + 1, lpOuter.EndLinePosition.Line + 1, lpOuter.EndLinePosition.Character + 1, OuterString);

            return sourceString;
        }
    
        /// <summary>
        /// Get the name and start line of the method or property containing an expression
        /// </summary>
        private void GetContainingElement(SyntaxTree Tree, ExpressionSyntax s, ref string containerName, ref int containerLine)
        {
            {
                // Constructors, accessors outside properties, and field initializers are not
                // MethodDeclarationSyntax. Strings there get a property or no container. When both
                // a method and a property enclose the expression, the method wins.
                var parentMethod = s.Ancestors(true).OfType<MethodDeclarationSyntax>().FirstOrDefault();
                // Both ancestors are found independently; the property is used only when no method
                // encloses the expression.
                var parentProperty = s.Ancestors(true).OfType<PropertyDeclarationSyntax>().FirstOrDefault();
                // When neither a method nor a property encloses the expression, both ref values
                // stay as the caller passed them.
                if (parentMethod != null)
                {
                    FileLinePositionSpan parentLine = Tree.GetLineSpan(parentMethod.Span);
                    containerName = parentMethod.Identifier.ToString();
                    // A 1-based start line, taken from the method's span, which begins at its
                    // attributes rather than at any leading comments.
                    containerLine = parentLine.StartLinePosition.Line + 1;
                }
                else if (parentProperty != null)
                {
                    FileLinePositionSpan propertyLine = Tree.GetLineSpan(parentProperty.Span);
                    containerName = parentProperty.Identifier.ToString();
                    // The property's 1-based start line, on the same basis as the method case.
                    containerLine = propertyLine.StartLinePosition.Line + 1;
                }
            }
        }

        /// <summary>
        /// Get if current expression is in controller or not
        /// </summary>
        private  void GetIsController(SemanticModel Model , ExpressionSyntax s, out string ClassName, out bool IsController)
        {
            // These defaults are returned when the expression is not inside any class.
            ClassName = null;
            IsController = false;
            {
                // The nearest enclosing class is used, so a string in a nested class reports the
                // inner class name.
                var parentClass = s.Ancestors(true).OfType<ClassDeclarationSyntax>().FirstOrDefault();
                if (parentClass != null)
                {
                    // The declared symbol of the class, whose base-type chain is walked below.
                    var sy = Model.GetDeclaredSymbol(parentClass);
                    // The same display-string form that keys LocalizerMap, so the indexer check in
                    // the literal pass can match the two.
                    ClassName = sy?.ToString();
                    //can also walk down base class chain
                    var baseClass = sy?.BaseType;
                    // Walks the whole base chain, so indirect subclasses of Controller count. A
                    // class deriving only from ControllerBase does not.
                    while (baseClass != null)
                    {
                        // The base type is matched by its display string, so only a type with
                        // exactly this full name counts.
                        if (baseClass.ToString() == "Microsoft.AspNetCore.Mvc.Controller")
                        {
                            IsController = true;
                            break;
                        }
                        // The walk ends when BaseType is null, that is, after object, if no match
                        // was found.
                        baseClass = baseClass.BaseType;
                    }
                }
            }
        }
    }
}
