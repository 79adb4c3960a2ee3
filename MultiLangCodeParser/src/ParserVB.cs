/*
 * Extracts localizable strings from one Visual Basic document through Roslyn and appends a
 * SourceStringInfo for each to the caller's list. ParseAsync first reads comment and
 * line-continuation trivia to build zero-based line sets: single hidden lines, matched hidden
 * on/off blocks and continued statements. It also collects the line ranges of method blocks whose
 * names are in BlockedFunctions. It then makes four tree passes: ml_string calls, string literals
 * (including attribute arguments), interpolated strings, and member accesses that resolve to
 * entries of the resource map. Each entry gets hidden flags, its enclosing method or property from
 * GetContainingElement, and its class and controller status from GetIsController. Last,
 * continued-statement ranges are applied, entries that share a statement start are numbered, and
 * the whole list is sorted by outer position.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using MultiLangCommon; 

namespace MultiLangCodeParser
{
    /// <summary>
    /// Declares no fields, so everything ParseAsync builds lives in its locals and nothing carries
    /// over between calls on the same instance.
    /// </summary>
    internal class ParserVB
    {
        /// <summary>
        /// NamespaceResourceMap is read as two levels, an outer key naming a type or namespace and
        /// an inner key naming a resource or member; it is searched with NamespaceForNamedResources
        /// for ma_ attributes, with the GetType name written in Display and validation attributes,
        /// and with the containing symbol of member accesses. StringInfos is both output and input:
        /// entries are appended, and the closing steps set statement limits, IndexOnLine and order
        /// on every entry in it, including any the caller added before. BlockedFunctions is matched
        /// against method names through ContainsCaseInsensitive.
        /// </summary>
        public async Task ParseAsync(Document RoslynDoc, Dictionary<string, Dictionary<string, ResourceString>> NamespaceResourceMap, List<SourceStringInfo> StringInfos, string NamespaceForNamedResources, string MLHideString, Dictionary<string, string> LocalizerMap, List<string> BlockedFunctions)
        {
            var Tree = await RoslynDoc.GetSyntaxTreeAsync();
            var Root = Tree.GetRoot();

            // The semantic model is needed for attribute types, for the symbols behind member
            // accesses and for the base-class walk in GetIsController.
            var Model = await RoslynDoc.GetSemanticModelAsync();

            // Only FullName is taken from this type, so that the attribute branch can look up the
            // same type as a symbol inside the document's own compilation and compare it by
            // symbol, not by name.
            var typeAttrib = typeof(System.ComponentModel.DataAnnotations.ValidationAttribute);

            //Build list of lines that require hidden strings
            List<int> LinesHidden = new List<int>();
            // Zero-based lines holding a line-continuation marker, meaning the statement on that
            // line goes on to the next line; both the MLHIDE extension and the statement ranges
            // depend on this list.
            List<int> LinesContinued = new List<int>();

            // Each record is a zero-based comment line with true for MLHIDEON and false for
            // MLHIDEOFF, in trivia order until it is sorted below.
            List<Tuple<int, bool>> LinesCommandsOnOff = new List<Tuple<int, bool>>();
            // Matched (start, end) zero-based line pairs produced from the on/off markers; a
            // string whose start line falls in one of them is flagged IsHiddenBlock.
            List<Tuple<int, int>> LinesCommandsOnOffMatched = new List<Tuple<int, int>>();

            // First and last zero-based line of each method block named in BlockedFunctions;
            // strings starting inside are left out of every pass.
            List<Tuple<int, int>> LinesBlockedFunctions = new List<Tuple<int, int>>();

            // The second argument makes the walk also enter structured trivia, so comments nested
            // there are seen too; all lines taken from GetLineSpan here are zero-based.
            foreach (var comment in Root.DescendantTrivia(null, true))
            {
                if (comment.Kind() == SyntaxKind.CommentTrivia)
                {
                    // The two block markers are tested before MLHideString, and the branches are
                    // exclusive, so a comment holding a marker is recorded only as that marker
                    // even if it also contains MLHideString, and each comment yields at most one
                    // record.
                    if (comment.ToString().IndexOf("MLHIDEON", 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        var commentPos = Tree.GetLineSpan(comment.Span);
                        var commentLine = commentPos.StartLinePosition;
                        LinesCommandsOnOff.Add(new Tuple<int, bool>(commentLine.Line, true));
                    }
                    else if (comment.ToString().IndexOf("MLHIDEOFF", 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        var commentPos = Tree.GetLineSpan(comment.Span);
                        var commentLine = commentPos.StartLinePosition;
                        LinesCommandsOnOff.Add(new Tuple<int, bool>(commentLine.Line, false));
                    }
                    else if (comment.ToString().IndexOf(MLHideString, 0, StringComparison.InvariantCultureIgnoreCase) != -1)
                    {
                        var commentPos = Tree.GetLineSpan(comment.Span);
                        var commentLine = commentPos.StartLinePosition;
                        LinesHidden.Add(commentLine.Line);
                    }
                }
                else if (comment.Kind() == SyntaxKind.LineContinuationTrivia)
                {
                    var commentPos = Tree.GetLineSpan(comment.Span);
                    var commentLine = commentPos.StartLinePosition;
                    LinesContinued.Add(commentLine.Line);
                }
            }

            //Build matched list of lines that cover hidden strings
            int curLine = -1;

            // Pairs markers in line order: an ON opens a block only when none is open and an OFF
            // closes it only when one is open. For ON at 5, ON at 8, OFF at 12, OFF at 15 the
            // result is the single pair (5, 12); the second ON and second OFF are ignored, and an
            // ON never followed by an OFF adds nothing.
            foreach (Tuple<int, bool> curRecord in LinesCommandsOnOff.OrderBy(x => x.Item1))
            {
                if (curRecord.Item2 == true)
                {
                    if (curLine < 0)
                    {
                        curLine = curRecord.Item1;
                    }
                }
                else
                {
                    if (curLine >= 0)
                    {
                        var endLine = curRecord.Item1;
                        LinesCommandsOnOffMatched.Add(new Tuple<int, int>(curLine, endLine));
                        curLine = -1;
                    }
                }
            }

            //Extend the MLHIDE
            foreach (var curLine2 in LinesHidden.OrderByDescending(x => x))
            {
                int curExtended = curLine2 - 1;

                while (LinesContinued.Contains(curExtended))
                {
                    LinesHidden.Add(curExtended);
                    curExtended--;
                }

            }


            //Find blocked functions
            Dictionary<int, Tuple<int,int>> mapLinesStatementRange = new Dictionary<int, Tuple<int,int>>();

            // Groups the sorted continuation lines into statement ranges: each run of consecutive
            // marked lines covers itself plus the one line after it, where the statement ends.
            var arrContinuedLines = LinesContinued.OrderBy(x => x).ToArray();
            int ilineIndex = 0;

            while (ilineIndex < arrContinuedLines.Length)
            {
                int beginLine = arrContinuedLines[ilineIndex];
                int endLine = beginLine + 1;

                ilineIndex++;

                while ( (ilineIndex < arrContinuedLines.Length) && (arrContinuedLines[ilineIndex] == endLine) )
                {
                    endLine++;
                    ilineIndex++;
                }

                Tuple<int, int> statementLineRange = new Tuple<int, int>(beginLine, endLine);

                // Every line in the range, including the final unmarked one, is mapped to the
                // shared range so that any string inside the statement can find its bounds by its
                // own line.
                for(int curStatementLine = beginLine; curStatementLine <= endLine; curStatementLine++)
                {
                    mapLinesStatementRange.Add(curStatementLine, statementLineRange);
                }
            }

            // MethodBlockSyntax covers Sub and Function blocks; constructor, operator and property
            // accessor blocks are other node types and are never checked against BlockedFunctions.
            foreach (MethodBlockSyntax function in Root.DescendantNodes().OfType<MethodBlockSyntax>())
            {
                // The first MethodStatementSyntax below the block is its own header, since the
                // header is the block's first child.
                var methodStatement = function.DescendantNodes().OfType<MethodStatementSyntax>().FirstOrDefault();
                
                if(methodStatement != null)
                {
                    var funcName = methodStatement.Identifier.ToString();

                    if (BlockedFunctions.ContainsCaseInsensitive(funcName))
                    {
                        // The recorded range spans the whole block from its header line to its End
                        // line, so strings anywhere in the body are excluded.
                        var funcPos = Tree.GetLineSpan(function.Span);
                        LinesBlockedFunctions.Add(new Tuple<int, int>(funcPos.StartLinePosition.Line, funcPos.EndLinePosition.Line));
                    }
                }
            }

            //Walk the tree looking for strings
            foreach(InvocationExpressionSyntax curInvoke in Root.DescendantNodes().OfType<InvocationExpressionSyntax>())
            {
                // The callee text must be exactly ml_string, letter case included; a qualified or
                // differently cased call is not taken by this pass.
                if (curInvoke.Expression.ToString() == "ml_string")
                {
                    int curStringID = -1;

                    // Calls with fewer than two arguments are skipped entirely, so no entry is
                    // made for them.
                    if (curInvoke.ArgumentList.Arguments.Count >= 2)
                    {
                        // When the first argument's text is not an integer, TryParse sets
                        // curStringID to 0, replacing the -1 set above.
                        int.TryParse(curInvoke.ArgumentList.Arguments[0].ToString(), out curStringID);

                        // The second argument must be a plain literal; a named or omitted
                        // argument, or any other expression, makes the cast yield null and the
                        // call adds no entry.
                        var curStringDefault2 = (curInvoke.ArgumentList.Arguments[1] as SimpleArgumentSyntax)?.Expression as LiteralExpressionSyntax;

                        if (curStringDefault2 != null)
                        {
                            var theToken = curStringDefault2.Token;
                            var outerInvocationPosition = Tree.GetLineSpan(curInvoke.Span);
                            var curStringPosition = Tree.GetLineSpan(curStringDefault2.Span);
                            var interiorStringPosition = Tree.GetLineSpan(theToken.Span);

                            // Blocked-function and hidden-line checks all use the start line of
                            // the whole call, not of the literal inside it.
                            var linePos = outerInvocationPosition.StartLinePosition;

                            //check if this call starts on a line that has a function we're supposed to exclude
                            if (!LinesBlockedFunctions.ContainsLine(linePos.Line))
                            {

                                var curParentStatement = curInvoke.Ancestors(true).OfType<StatementSyntax>().FirstOrDefault();
                                var curParentStatementSpan = Tree.GetLineSpan(curParentStatement.Span);


                                string containingElement = "";
                                int containingElementLine = 0;
                                // containingElement stays empty and containingElementLine stays 0
                                // when the call is in no method or property block.
                                GetContainingElement(Tree, curInvoke, ref containingElement, ref containingElementLine);

                                string localizer;
                                bool isCtrl;
                                GetIsController(Model, curInvoke, out localizer, out isCtrl);

                                // Unlike the other passes, no double-parenthesis check is made
                                // here, so IsHiddenString is always false for ml_string entries.
                                bool isHiddenLine = LinesHidden.Contains(linePos.Line);
                                bool isHiddenBlock = LinesCommandsOnOffMatched.ContainsLine(linePos.Line);

                                // Positions are converted to one-based, with the start moved past
                                // the opening quote and the end set to the closing quote. For a
                                // literal spanning zero-based columns 10 to 15 ("abc" with
                                // quotes), start is 10+1+1 = 12, the one-based column of a, and
                                // end is 15+1-1 = 15, the closing quote just after c.
                                var _stringInfo = new SourceStringInfo(theToken.ValueText, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                _stringInfo.StringID = curStringID;
                                _stringInfo.IsVerbatim = false;
                                // The outer position is the span and source text of the whole
                                // ml_string(...) call, so a consumer can replace the full call.
                                _stringInfo.SetOuterPosStartEnd2(outerInvocationPosition.StartLinePosition.Line + 1, outerInvocationPosition.StartLinePosition.Character + 1, outerInvocationPosition.EndLinePosition.Line + 1, outerInvocationPosition.EndLinePosition.Character + 1, curInvoke.ToString());

                                _stringInfo.IsHiddenString = false;
                                _stringInfo.IsHiddenLine = isHiddenLine;
                                _stringInfo.IsHiddenBlock = isHiddenBlock;
                                _stringInfo.LocalizerClass = localizer;
                                _stringInfo.IsController = isCtrl;
                                _stringInfo.ContainingElement = containingElement;
                                _stringInfo.RelativeLine = _stringInfo.OuterLine - containingElementLine;
                                _stringInfo.RoslynSyntaxNode = curInvoke; //Non-serializable
                                _stringInfo.IndexOnLine = 0;
                                // These defaults are replaced at the end when the outer line lies
                                // inside a continued statement.
                                _stringInfo.StartOfStatement = _stringInfo.OuterLine;
                                _stringInfo.EndOfStatement = _stringInfo.OuterEndLine;

                                StringInfos.Add(_stringInfo);
                            }
                        }
                    }

                }
            }

            //Walk the tree looking for regular strings
            foreach (LiteralExpressionSyntax curLiteralExpr in Root.DescendantNodes().OfType<LiteralExpressionSyntax>())
            {
                if (curLiteralExpr != null)
                {
                    // Only string literals go on; numeric, Boolean, date and Nothing literals are
                    // ignored.
                    if (curLiteralExpr.Kind() == SyntaxKind.StringLiteralExpression)
                    {
                        // ValueText is the literal's value with the quotes removed and doubled
                        // quotes collapsed, so an empty or whitespace-only literal adds no entry.
                        if (!string.IsNullOrWhiteSpace(curLiteralExpr.Token.ValueText))
                        {
                            var theToken = curLiteralExpr.Token;
                            var curStringPosition = Tree.GetLineSpan(theToken.Span);
                            var linePos = curStringPosition.StartLinePosition;

                            // The blocked check uses the literal's own start line, so a literal on
                            // any line of a blocked method is dropped.
                            if (!LinesBlockedFunctions.ContainsLine(linePos.Line))
                            {
                                SourceStringInfo curStringInfo = null;


                                var curParentStatement = curLiteralExpr.Ancestors(true).OfType<StatementSyntax>().FirstOrDefault();
                                var curParentStatementSpan = Tree.GetLineSpan(curParentStatement.Span);


                                string containingElement = "";
                                int containingElementLine = 0;
                                GetContainingElement(Tree, curLiteralExpr, ref containingElement, ref containingElementLine);

                                string localizer;
                                bool isCtrl;
                                GetIsController(Model, curLiteralExpr, out localizer, out isCtrl);

                                //At this point if we want to, an improvement of this would be to get the highest non-literal expression syntax and render this to the outer string -- eg both A and B in "A"+"B"

                                //Detect hidden strings wrapped in double parentheses
                                var literalParent = curLiteralExpr.Parent;
                                var literalParentParent = literalParent?.Parent;
                                var literalParentParentParent = literalParentParent?.Parent;
                                bool isHiddenString = false;
                                var outerStringPosition = curStringPosition;
                                var curStringText = curLiteralExpr.ToString();

                                // A literal wrapped in two parentheses is treated as a hidden
                                // string. For Foo(("Text")) the literal's parent and grandparent
                                // are both parenthesized, so the outer position and text become
                                // those of (("Text")), and the three parent references move up so
                                // the classification below sees the node around the outer
                                // parentheses.
                                if (literalParent.Kind() == SyntaxKind.ParenthesizedExpression
                                    && literalParentParent.Kind() == SyntaxKind.ParenthesizedExpression)
                                {
                                    isHiddenString = true;

                                    var extOuter = Tree.GetLineSpan(literalParentParent.Span);

                                    outerStringPosition = extOuter;
                                    curStringText = literalParentParent.ToString();

                                    literalParent = literalParentParentParent;
                                    literalParentParent = literalParent?.Parent;
                                    literalParentParentParent = literalParentParent?.Parent;
                                }

                                //Process a hiddenlinecheck
                                bool isHiddenLine = LinesHidden.Contains(linePos.Line);
                                bool isHiddenBlock = LinesCommandsOnOffMatched.ContainsLine(linePos.Line);

                                // The branches below are chosen by the shape of the three parents:
                                // a literal directly as an argument of a call, or directly as an
                                // argument of an attribute. A literal nested deeper, for example
                                // in a concatenation passed to a call, falls to the last branch
                                // and is still recorded through BasicString.
                                if (literalParent is SimpleArgumentSyntax && literalParentParent is ArgumentListSyntax
                                    && literalParentParentParent is InvocationExpressionSyntax)
                                {
                                    InvocationExpressionSyntax curInvoke = (literalParentParentParent as InvocationExpressionSyntax);
                                    ArgumentListSyntax curArgumentList = (literalParentParent as ArgumentListSyntax);

                                    //detect string identifier

                                    string curFunctionName = curInvoke.Expression.ToString();
                                    // Any literal directly in an ml_string argument list gets no
                                    // entry in this pass, since the first pass records ml_string
                                    // calls; the parsed ID here is not used.
                                    if (curFunctionName == "ml_string")
                                    {
                                        int curStringID;
                                        int.TryParse(curArgumentList.Arguments[0].ToString(), out curStringID);
                                    }
                                    else if (curInvoke.Expression.ToString() == "Debug.WriteLine")
                                    {
                                        //don't flag as string
                                    }
                                    else
                                    {
                                        // Every other call takes this branch; the Debug.WriteLine
                                        // exclusion above is an exact text match, so a qualified
                                        // spelling such as System.Diagnostics.Debug.WriteLine is
                                        // recorded like any other call.
                                        curStringInfo = BasicString(theToken, curLiteralExpr, linePos, curStringPosition, outerStringPosition, curStringText, StringInfos);
                                    }
                                }
                                else if (literalParent is SimpleArgumentSyntax && literalParentParent is ArgumentListSyntax && literalParentParentParent is AttributeSyntax)
                                {
                                    AttributeSyntax curInvoke = (literalParentParentParent as AttributeSyntax);
                                    ArgumentListSyntax curArgumentList = (literalParentParent as ArgumentListSyntax);
                                    SimpleArgumentSyntax curExpression = literalParent as SimpleArgumentSyntax;

                                    // The attribute name is taken as written in source, so a
                                    // qualified name such as X.ma_Label does not start with ma_
                                    // and is classified by the later branches.
                                    string curAttribMethod = curInvoke.Name.ToString();

                                    var curParentStatementSpan2 = Tree.GetLineSpan(curInvoke.Span);


                                    // GetTypeInfo on an attribute gives the attribute class; its
                                    // Type supplies AttribFullName in every branch and the
                                    // base-type and sealed checks in the last one.
                                    var curTypeInfo = Model.GetTypeInfo(curInvoke);

                                    // An attribute whose name starts with ma_ records every
                                    // literal argument, with no ID; the literal text itself is the
                                    // key for a named-resource lookup.
                                    if (curAttribMethod.StartsWith("ma_"))
                                    {
                                        string curStringDefault = theToken.ValueText;

                                        curStringInfo = new SourceStringInfo(curStringDefault, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                        curStringInfo.IsAttribute = true;
                                        curStringInfo.AttribPosLine = curParentStatementSpan2.StartLinePosition.Line + 1;
                                        curStringInfo.AttribPosChar = curParentStatementSpan2.StartLinePosition.Character + 1;
                                        curStringInfo.AttribName = curAttribMethod;
                                        curStringInfo.AttribFullName = curTypeInfo.Type.ToString();

                                        // The lookup is two levels: NamespaceForNamedResources
                                        // selects the inner map and the literal's value selects
                                        // the resource; IsNamedResource is set only when both keys
                                        // are present.
                                        if (NamespaceResourceMap.ContainsKey(NamespaceForNamedResources))
                                        {
                                            var curNamespaceResourceMap = NamespaceResourceMap[NamespaceForNamedResources];
                                            if (curNamespaceResourceMap.ContainsKey(curStringDefault))
                                            {
                                                var resourceStr = curNamespaceResourceMap[curStringDefault];
                                                curStringInfo.IsNamedResource = true;
                                                curStringInfo.NamedResource = resourceStr;
                                            }
                                        }

                                        // For attribute strings the outer position is the literal
                                        // itself, quotes included, and the outer text is its
                                        // source text.
                                        curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curLiteralExpr.ToString());
                                    }
                                    else if (curAttribMethod.StartsWith("ml_"))
                                    {
                                        // The ID always comes from the first argument, whichever
                                        // argument holds the literal, so every literal argument of
                                        // one ml_ attribute gets the same ID, and 0 when that
                                        // first argument is not an integer.
                                        int curStringID;
                                        int.TryParse(curArgumentList.Arguments[0].ToString(), out curStringID);
                                        string curStringDefault = theToken.ValueText;
                                        char curCtrlChar = curStringDefault[0];

                                        curStringInfo = new SourceStringInfo(curStringDefault, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                        curStringInfo.IsAttribute = true;
                                        curStringInfo.AttribPosLine = curParentStatementSpan2.StartLinePosition.Line + 1;
                                        curStringInfo.AttribPosChar = curParentStatementSpan2.StartLinePosition.Character + 1;
                                        curStringInfo.StringID = curStringID;
                                        curStringInfo.AttribName = curAttribMethod;
                                        curStringInfo.AttribFullName = curTypeInfo.Type.ToString();
                                        curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curLiteralExpr.ToString());
                                    }
                                    else if (curAttribMethod == "Display" || curAttribMethod == "DisplayAttribute")
                                    {
                                        // Display attributes may point to a resource class;
                                        // resourceTypeName and curNamespaceResourceMap stay null
                                        // when there is no ResourceType argument or no map under
                                        // its name.
                                        string resourceTypeName = null;
                                        Dictionary<string, ResourceString> curNamespaceResourceMap = null;

                                        //resource type
                                        var maybeResourceType = curInvoke.ArgumentList.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ResourceType") as SimpleArgumentSyntax;
                                        if (maybeResourceType != null)
                                        {
                               
                                            // The key is the type name as written inside GetType,
                                            // not a resolved symbol name, so
                                            // ResourceType:=GetType(Res) looks up Res and a
                                            // qualified spelling needs its own key in the map.
                                            resourceTypeName = (maybeResourceType.Expression as GetTypeExpressionSyntax).Type.ToString();

                                            if (!string.IsNullOrWhiteSpace(resourceTypeName))
                                            {
                                                if (NamespaceResourceMap.ContainsKey(resourceTypeName))
                                                {
                                                    curNamespaceResourceMap = NamespaceResourceMap[resourceTypeName];
                                                }
                                            }
                                        }

                                        // Only the named arguments Name, ShortName, Prompt and
                                        // Description produce entries; any other named property
                                        // falls to default and adds nothing.
                                        string propMethod = curExpression.NameColonEquals.Name.ToString();
                                        switch (propMethod)
                                        {
                                            case "Name":
                                            case "ShortName":
                                            case "Prompt":
                                            case "Description":
                                                {
                                                    string curStringDefault = theToken.ValueText;
                                                    // theToken.Text is the raw source text with its
                                                    // quotes, so its first character decides whether the
                                                    // start column skips two characters instead of one.
                                                    char curCtrlChar = theToken.Text[0];
                                                    bool isVerbatim = curCtrlChar == '@';

                                                    // Start and end columns follow the same one-based
                                                    // conversion as in the first pass, with one extra
                                                    // column skipped when the text begins with @.
                                                    curStringInfo = new SourceStringInfo(curStringDefault, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + (isVerbatim ? 1 + 1 : 1), curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                                    curStringInfo.StringID = -1;
                                                    curStringInfo.IsVerbatim = isVerbatim;
                                                    curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curLiteralExpr.ToString());

                                                    curStringInfo.IsAttribute = true;
                                                    curStringInfo.IsDisplayAttribute = true;
                                                    curStringInfo.AttribPosLine = curParentStatementSpan2.StartLinePosition.Line + 1;
                                                    curStringInfo.AttribPosChar = curParentStatementSpan2.StartLinePosition.Character + 1;
                                                    curStringInfo.AttribName = curAttribMethod;
                                                    curStringInfo.AttribFullName = curTypeInfo.Type.ToString();

                                                    // With a resource class known, the literal's value
                                                    // is used as the resource name; a missing key or a
                                                    // null entry leaves the string unmarked.
                                                    if (curNamespaceResourceMap != null)
                                                    {
                                                        if (curNamespaceResourceMap.ContainsKey(curStringDefault))
                                                        {
                                                            var resourceStr = curNamespaceResourceMap[curStringDefault];

                                                            if (resourceStr != null)
                                                            {
                                                                curStringInfo.IsNamedResource = true;
                                                                curStringInfo.NamedResource = resourceStr;
                                                            }
                                                        }
                                                    }
                                                }
                                                break;

                                            default:
                                                break;
                                        }

                                    }
                                    else
                                    {
                                        // Reached for every attribute that is neither ma_, ml_ nor
                                        // Display; the attribute's direct base class is compared
                                        // with ValidationAttribute resolved in this compilation.
                                        var curTypeSymbol = Model.Compilation.GetTypeByMetadataName(typeAttrib.FullName);
                                        // Only a direct subclass of ValidationAttribute takes this
                                        // branch; one derived through an intermediate class is
                                        // handled by the unsealed check below instead.
                                        if (curTypeInfo.Type.BaseType.Equals((ISymbol)curTypeSymbol))
                                        {
                                            // For a direct validation attribute only the
                                            // ErrorMessage named argument is recorded; any other
                                            // literal argument of it adds no entry.
                                            if(((curExpression.NameColonEquals?.Name.ToString()) == "ErrorMessage"))
                                            {
                                                string curStr = theToken.ValueText;
                                                char curCtrlChar = theToken.Text[0];
                                                bool isVerbatim = curCtrlChar == '@';

                                                curStringInfo = new SourceStringInfo(curStr, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + (isVerbatim ? 1 + 1 : 1), curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');
                                                curStringInfo.StringID = -1;
                                                curStringInfo.IsVerbatim = isVerbatim;
                                                curStringInfo.IsValidationAttribute = true;

                                                curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curLiteralExpr.ToString());

                                                curStringInfo.IsAttribute = true;
                                                curStringInfo.AttribPosLine = curParentStatementSpan2.StartLinePosition.Line + 1;
                                                curStringInfo.AttribPosChar = curParentStatementSpan2.StartLinePosition.Character + 1;
                                                curStringInfo.AttribName = curAttribMethod;
                                                curStringInfo.AttribFullName = curTypeInfo.Type.ToString();

                                                // A validation error message counts as a named
                                                // resource only when both ErrorMessageResourceType
                                                // and ErrorMessageResourceName are given and the map
                                                // holds that type and name.
                                                string resourceTypeName = null;
                                                string resourceStrName = null;

                                                //resource type
                                                var maybeResourceType = curInvoke.ArgumentList.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceType") as SimpleArgumentSyntax;
                                                if (maybeResourceType != null)
                                                {
                                                    // As in the Display branch, the type key is the name
                                                    // written inside GetType.
                                                    resourceTypeName = (maybeResourceType.Expression as GetTypeExpressionSyntax).Type.ToString();
                                                }

                                                //resource string name
                                                var maybeResourceStrName = curInvoke.ArgumentList.Arguments.FirstOrDefault(x => (x as SimpleArgumentSyntax)?.NameColonEquals?.Name?.ToString() == "ErrorMessageResourceName") as SimpleArgumentSyntax;
                                                if (maybeResourceStrName != null)
                                                {
                                                    // The resource name is read from the literal's
                                                    // value, so ErrorMessageResourceName:="Required"
                                                    // looks up Required.
                                                    resourceStrName = (maybeResourceStrName.Expression as LiteralExpressionSyntax).Token.ValueText;
                                                }

                                                if (!string.IsNullOrWhiteSpace(resourceTypeName))
                                                {
                                                    if (!string.IsNullOrWhiteSpace(resourceStrName))
                                                    {
                                                        if (NamespaceResourceMap.ContainsKey(resourceTypeName))
                                                        {
                                                            var curNamespaceResourceMap = NamespaceResourceMap[resourceTypeName];
                                                            if (curNamespaceResourceMap.ContainsKey(resourceStrName))
                                                            {
                                                                var resourceStr = curNamespaceResourceMap[resourceStrName];
                                                                if (resourceStr != null)
                                                                {
                                                                    curStringInfo.IsNamedResource = true;
                                                                    curStringInfo.NamedResource = resourceStr;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        else if (!curTypeInfo.Type.IsSealed)
                                        {
                                            //anything else
                                            var curStr = theToken.Text;
                                            char curCtrlChar = curStr[0];
                                            bool isVerbatim = curCtrlChar == '@';
                                            
                                            // Any literal argument of an unsealed attribute not
                                            // matched above is recorded as an attribute string
                                            // with StringID -1 and no resource lookup; literals in
                                            // sealed attributes outside the earlier branches add
                                            // no entry.
                                            curStringInfo = new SourceStringInfo(theToken.ValueText, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + (isVerbatim ? 1 + 1 : 1), curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                            curStringInfo.StringID = -1;
                                            curStringInfo.IsVerbatim = isVerbatim;
                                            curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curLiteralExpr.ToString());
                                            curStringInfo.IsAttribute = true;
                                            curStringInfo.AttribPosLine = curParentStatementSpan2.StartLinePosition.Line + 1;
                                            curStringInfo.AttribPosChar = curParentStatementSpan2.StartLinePosition.Character + 1;
                                            curStringInfo.AttribName = curAttribMethod;
                                            curStringInfo.AttribFullName = curTypeInfo.Type.ToString();
                                        }

                                    }
                                }
                                else
                                {
                                    // Literals that are not direct arguments, such as assignments,
                                    // returns or concatenation parts, are recorded with the
                                    // double-parenthesis span as their outer position when that
                                    // wrapper is present.
                                    curStringInfo = BasicString(theToken, curLiteralExpr, linePos, curStringPosition, outerStringPosition, curStringText, StringInfos);
                                }

                                // curStringInfo stays null for ml_string and Debug.WriteLine
                                // arguments and for attribute cases that matched no branch, so
                                // those literals are skipped.
                                if (curStringInfo != null)
                                {
                                    // These fields are set the same way for every literal entry,
                                    // whichever branch built it, and match what the ml_string pass
                                    // sets.
                                    curStringInfo.IsHiddenString = isHiddenString;
                                    curStringInfo.IsHiddenLine = isHiddenLine;
                                    curStringInfo.IsHiddenBlock = isHiddenBlock;
                                    curStringInfo.LocalizerClass = localizer;
                                    curStringInfo.IsController = isCtrl;
                                    curStringInfo.ContainingElement = containingElement;
                                    curStringInfo.RelativeLine = curStringInfo.OuterLine - containingElementLine;
                                    curStringInfo.RoslynSyntaxNode = curLiteralExpr; //Non-serializable
                                    curStringInfo.IndexOnLine = 0;
                                    curStringInfo.StartOfStatement = curStringInfo.OuterLine;
                                    curStringInfo.EndOfStatement = curStringInfo.OuterEndLine;
                                    StringInfos.Add(curStringInfo);
                                }
                            }
                        }
                    }
                }
            }

            //Walk the tree looking for Interpolated Strings
            foreach (InterpolatedStringExpressionSyntax curInterpolated in Root.DescendantNodes().OfType<InterpolatedStringExpressionSyntax>())
            {
                if (curInterpolated != null)
                {
                    if (curInterpolated.Kind() == SyntaxKind.InterpolatedStringExpression)
                    {
                        // Contents.ToString() is the source text between the delimiters, holes and
                        // format text included; an interpolated string whose contents are empty or
                        // only whitespace adds no entry.
                        if (!string.IsNullOrWhiteSpace(curInterpolated.Contents.ToString()))
                        {
                            var curStringPosition = Tree.GetLineSpan(curInterpolated.Span);
                            var linePos = curStringPosition.StartLinePosition;

                            if (!LinesBlockedFunctions.ContainsLine(linePos.Line))
                            {
                                var curParentStatement = curInterpolated.Ancestors(true).OfType<StatementSyntax>().FirstOrDefault();
                                var curParentStatementSpan = Tree.GetLineSpan(curParentStatement.Span);


                                string containingElement = "";
                                int containingElementLine = 0;
                                GetContainingElement(Tree, curInterpolated, ref containingElement, ref containingElementLine);

                                string localizer;
                                bool isCtrl;
                                GetIsController(Model, curInterpolated, out localizer, out isCtrl);

                                //At this point if we want to, an improvement of this would be to get the highest non-literal expression syntax and render this to the outer string -- eg both A and B in "A"+"B"

                                //Detect hidden strings wrapped in double parentheses
                                var literalParent = curInterpolated.Parent;
                                var literalParentParent = literalParent?.Parent;
                                var literalParentParentParent = literalParentParent?.Parent;
                                bool isHiddenString = false;
                                var outerStringPosition = curStringPosition;
                                var curStringText = curInterpolated.ToString();

                                //Process a hiddenlinecheck
                                bool isHiddenLine = LinesHidden.Contains(linePos.Line);
                                bool isHiddenBlock = LinesCommandsOnOffMatched.ContainsLine(linePos.Line);

                                // The double-parenthesis check only sets the hidden flag and outer
                                // span here; no parent classification follows, so every
                                // interpolated string outside blocked methods gets an entry,
                                // whatever call it sits in.
                                if (literalParent.Kind() == SyntaxKind.ParenthesizedExpression
                                    && literalParentParent.Kind() == SyntaxKind.ParenthesizedExpression)
                                {
                                    isHiddenString = true;

                                    var extOuter = Tree.GetLineSpan(literalParentParent.Span);

                                    outerStringPosition = extOuter;
                                    curStringText = literalParentParent.ToString();
                                }

                                SourceStringInfo curStringInfo = null;
                                // The start column skips the two-character prefix: for $"Hi
                                // {name}" at zero-based column 10, the start is 10+1+2 = 13, the
                                // one-based column of H; the end follows the same one-based
                                // conversion as plain literals.
                                curStringInfo = new SourceStringInfo(curInterpolated.Contents.ToString(), curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1 + 2, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, '\"');

                                curStringInfo.StringID = -1;
                                curStringInfo.IsVerbatim = false;
                                curStringInfo.IsInterpolatedString = true;
                                // The outer position is the interpolated string itself, or the
                                // double-parenthesis span and text when it is wrapped that way.
                                curStringInfo.SetOuterPosStartEnd2(outerStringPosition.StartLinePosition.Line + 1, outerStringPosition.StartLinePosition.Character + 1, outerStringPosition.EndLinePosition.Line + 1, outerStringPosition.EndLinePosition.Character + 1, curStringText);

                                curStringInfo.IsHiddenString = isHiddenString;
                                curStringInfo.IsHiddenLine = isHiddenLine;
                                curStringInfo.IsHiddenBlock = isHiddenBlock;
                                curStringInfo.LocalizerClass = localizer;
                                curStringInfo.IsController = isCtrl;
                                curStringInfo.ContainingElement = containingElement;
                                curStringInfo.RelativeLine = curStringInfo.OuterLine - containingElementLine;
                                curStringInfo.RoslynSyntaxNode = curInterpolated; //Non-serializable
                                curStringInfo.IndexOnLine = 0;
                                curStringInfo.StartOfStatement = curStringInfo.OuterLine;
                                curStringInfo.EndOfStatement = curStringInfo.OuterEndLine;
                                StringInfos.Add(curStringInfo);
                            }
                        }
                    }
                }
            }

            //Walk the tree looking for constants that reference resources
            foreach (MemberAccessExpressionSyntax curMemberAccess in Root.DescendantNodes().OfType<MemberAccessExpressionSyntax>())
            {
                if (curMemberAccess != null)
                {
                    // Only simple dotted accesses such as Resources.Title are examined; for
                    // chained accesses each level is checked on its own.
                    if (curMemberAccess.Kind() == SyntaxKind.SimpleMemberAccessExpression)
                    {
                        var curStringPosition = Tree.GetLineSpan(curMemberAccess.Span);
                        var linePos = curStringPosition.StartLinePosition;

                        // ConvertedType is the type after any implicit conversion at that spot, so
                        // the match below depends on how the expression is used as well as on its
                        // declared type.
                        var curOrigType = Model.GetTypeInfo(curMemberAccess);

                        var curOrigSymInfo = Model.GetSymbolInfo(curMemberAccess);

                        if (!LinesBlockedFunctions.ContainsLine(linePos.Line))
                        {
                            if (curOrigType.ConvertedType != null)
                            {
                                // Accesses whose symbol cannot be resolved are skipped, since the
                                // map lookup needs the member's containing symbol and name.
                                if (curOrigSymInfo.Symbol != null)
                                {
                                    // The string type is resolved from this document's compilation
                                    // so the comparison is by symbol.
                                    if (curOrigType.ConvertedType.Equals((ISymbol)Model.Compilation.GetTypeByMetadataName(typeof(string).FullName)))
                                    {
                                        // The map is keyed by the containing type of the
                                        // referenced member, then by the member's name.
                                        var fieldNamespace = curOrigSymInfo.Symbol.ContainingSymbol.ToString();
                                        var fieldName = curOrigSymInfo.Symbol.Name;

                                        if (NamespaceResourceMap.ContainsKey(fieldNamespace))
                                        {
                                            var searchNamespaceMap = NamespaceResourceMap[fieldNamespace];
                                            if (searchNamespaceMap.ContainsKey(fieldName))
                                            {
                                                var resourceStr = searchNamespaceMap[fieldName];

                                                // The text comes from the resource entry, not the
                                                // source, and start and end are both the start of
                                                // the member access, giving a zero-width inner
                                                // position; the source range is held only in the
                                                // outer position.
                                                var curStringInfo = new SourceStringInfo(resourceStr.Text, false, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

                                                // The outer position covers the full member access,
                                                // so replacing it replaces the whole reference.
                                                curStringInfo.SetOuterPosStartEnd2(curStringPosition.StartLinePosition.Line + 1, curStringPosition.StartLinePosition.Character + 1, curStringPosition.EndLinePosition.Line + 1, curStringPosition.EndLinePosition.Character + 1, curMemberAccess.ToString());


                                                bool isHiddenLine = LinesHidden.Contains(linePos.Line);
                                                bool isHiddenBlock = LinesCommandsOnOffMatched.ContainsLine(linePos.Line);

                                                curStringInfo.IsNamedResource = true;
                                                curStringInfo.NamedResource = resourceStr;

                                                var curParentStatement = curMemberAccess.Ancestors(true).OfType<StatementSyntax>().FirstOrDefault();
                                                var curParentStatementSpan = Tree.GetLineSpan(curParentStatement.Span);



                                                string containingElement = "";
                                                int containingElementLine = 0;
                                                GetContainingElement(Tree, curMemberAccess, ref containingElement, ref containingElementLine);

                                                string localizer;
                                                bool isCtrl;
                                                GetIsController(Model, curMemberAccess, out localizer, out isCtrl);

                                                curStringInfo.IsHiddenString = false;
                                                curStringInfo.IsHiddenLine = isHiddenLine;
                                                curStringInfo.IsHiddenBlock = isHiddenBlock;
                                                curStringInfo.LocalizerClass = localizer;
                                                curStringInfo.IsController = isCtrl;
                                                curStringInfo.ContainingElement = containingElement;
                                                curStringInfo.RelativeLine = curStringInfo.OuterLine - containingElementLine;
                                                curStringInfo.RoslynSyntaxNode = curMemberAccess; //Non-serializable
                                                curStringInfo.IndexOnLine = 0;
                                                curStringInfo.StartOfStatement = curStringInfo.OuterLine;
                                                curStringInfo.EndOfStatement = curStringInfo.OuterEndLine;

                                                StringInfos.Add(curStringInfo);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            //Finish up -- apply all dynamic statement spans

            //Run through all strings and calculate dynamic statement limits
            foreach (var curStr in StringInfos)
            {
                if (mapLinesStatementRange.ContainsKey(curStr.OuterLine - 1))
                {
                    var curStatement = mapLinesStatementRange[curStr.OuterLine - 1];
                    curStr.StartOfStatement = curStatement.Item1 + 1;
                    curStr.EndOfStatement = curStatement.Item2 + 1;
                }
            }

            //Run through all strings again to look for overlaps - duplicate starting lines within the same Start/End Statement, push IndexOnLine where needed

            var groupStr = StringInfos.GroupBy(x => x.StartOfStatement);
            // Only statement starts shared by two or more entries are renumbered; an entry alone
            // in its statement keeps the IndexOnLine of 0 set during the passes.
            var groupCounts = StringInfos.GroupBy(x => x.StartOfStatement).Where(x => x.Count() > 1);

            foreach (var curGrp in groupCounts)
            {
                int curIndexOnLine = 0;
                // Within a group the order is by OuterChar alone, so in a statement spanning
                // several lines the numbering follows the column even when the entries are on
                // different lines.
                foreach (var curStr in curGrp.OrderBy(x => x.OuterChar))
                {
                    curStr.IndexOnLine = curIndexOnLine++;
                }
            }

            // Final order is by outer line, then by outer column, so entries appear in source
            // order however the passes found them.
            StringInfos.Sort(delegate (SourceStringInfo x, SourceStringInfo y) { return (x.OuterLine == y.OuterLine) ? (x.OuterChar - y.OuterChar) : (x.OuterLine - y.OuterLine); });

            return;
        }

        /// <summary>
        /// Builds the entry for a plain literal from its token, its own span and the outer span;
        /// the caller sets hidden flags, container and statement fields afterwards.
        /// </summary>
        private SourceStringInfo BasicString(SyntaxToken t, LiteralExpressionSyntax s, Microsoft.CodeAnalysis.Text.LinePosition sp, Microsoft.CodeAnalysis.FileLinePositionSpan lp, Microsoft.CodeAnalysis.FileLinePositionSpan lpOuter, string OuterString, List<SourceStringInfo> StringInfos)
        {
            var theToken = t;
            var curStr = theToken.ValueText;
            // Text is the raw token text with quotes, while ValueText is the decoded value; the
            // first character of Text decides whether the start skips an extra column.
            bool isVerbatim = theToken.Text[0] == '@';

            // Same one-based conversion as elsewhere: start past the opening quote, with one more
            // column when the text begins with @, and end at the closing quote.
            var _stringInfo = new SourceStringInfo(curStr, false, lp.StartLinePosition.Line + 1, lp.StartLinePosition.Character + 1 + (isVerbatim ? 1 + 1 : 1), lp.EndLinePosition.Line + 1, lp.EndLinePosition.Character + 1 - 1, enumProgrammingLanguage.clVisualBasic, false, '\"');

            _stringInfo.StringID = -1;
            _stringInfo.IsVerbatim = isVerbatim;

            // lpOuter and OuterString are the literal's own span and text, or those of the
            // double-parenthesis wrapper when the caller found one.
            _stringInfo.SetOuterPosStartEnd2(lpOuter.StartLinePosition.Line + 1, lpOuter.StartLinePosition.Character + 1, lpOuter.EndLinePosition.Line + 1, lpOuter.EndLinePosition.Character + 1, OuterString);

            return _stringInfo;
        }

        /// <summary>
        /// Reports the name and one-based header line of the nearest enclosing method block, or
        /// else of the nearest property block; when neither is found both ref values keep what the
        /// caller passed in.
        /// </summary>
        private void GetContainingElement(SyntaxTree Tree, ExpressionSyntax s, ref string containerName, ref int containerLine)
        {
            var parentBlockM = s.Ancestors(true).OfType<MethodBlockSyntax>().FirstOrDefault();
            var parentBlockP = s.Ancestors(true).OfType<PropertyBlockSyntax>().FirstOrDefault();

            // A method block takes precedence over a property block, and the method case returns
            // as soon as its header is read.
            if (parentBlockM != null)
            {
                var functionStatement = parentBlockM.DescendantNodes().OfType<MethodStatementSyntax>().FirstOrDefault();

                if (functionStatement != null)
                {
                    var funcSpan = Tree.GetLineSpan(functionStatement.Span);
                    containerName = functionStatement.Identifier.ToString();
                    // The header line is made one-based so it can be subtracted from the one-based
                    // outer lines to give RelativeLine.
                    containerLine = funcSpan.StartLinePosition.Line + 1;
                    return; 
                }
            }
            else if(parentBlockP != null)
            {
                // The first PropertyStatementSyntax below the block is the property's own header;
                // auto-properties without a block have no PropertyBlockSyntax, so they give no
                // container.
                var functionStatement = parentBlockP.DescendantNodes().OfType<PropertyStatementSyntax>().FirstOrDefault();

                if (functionStatement != null)
                {
                    var funcSpan = Tree.GetLineSpan(functionStatement.Span);
                    containerName = functionStatement.Identifier.ToString();
                    containerLine = funcSpan.StartLinePosition.Line + 1;
                }
            }
        }

        /// <summary>
        /// Sets ClassName to the symbol of the nearest enclosing class and IsController to whether
        /// any base class in its chain is named Microsoft.AspNetCore.Mvc.Controller; outside any
        /// class, as in a module or structure, the outputs stay null and false.
        /// </summary>
        private void GetIsController(SemanticModel Model, ExpressionSyntax s, out string ClassName, out bool IsController)
        {
            ClassName = null;
            IsController = false;

            // Ancestors(true) starts at the expression itself and moves outward, so the first
            // ClassBlockSyntax is the innermost class around it.
            var parentClassBlock = s.Ancestors(true).OfType<ClassBlockSyntax>().FirstOrDefault();

            if (parentClassBlock != null)
            {
                var parentClassStatement = parentClassBlock.DescendantNodes().OfType<ClassStatementSyntax>().FirstOrDefault();

                if (parentClassStatement != null)
                {
                    // GetDeclaredSymbol gives the class symbol, whose text is its qualified name;
                    // that text becomes LocalizerClass on every entry in the class.
                    var curTypeClass = Model.GetDeclaredSymbol(parentClassStatement);

                    ClassName = curTypeClass?.ToString();
                    var curBaseClass = curTypeClass?.BaseType;

                    // Walks the base-type chain until it ends; for a class deriving from HomeBase,
                    // which derives from Controller, the second step matches and the loop stops.
                    // Only that exact name counts, so a class reaching only ControllerBase stays
                    // false.
                    while (curBaseClass != null)
                    {
                        if (curBaseClass.ToString() == "Microsoft.AspNetCore.Mvc.Controller")
                        {
                            IsController = true;
                            break;
                        }

                        curBaseClass = curBaseClass.BaseType;
                    }
                }

            }
        }
    }
}
