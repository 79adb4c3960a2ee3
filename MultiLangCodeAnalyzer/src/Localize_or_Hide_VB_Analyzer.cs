using MultiLangBase;
using MultiLangCommon;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Diagnostics;
using Microsoft.CodeAnalysis.VisualBasic;
using Microsoft.CodeAnalysis.VisualBasic.Syntax;
using System;
using System.Collections.Generic;
using System.Collections.Immutable;
using System.Linq;

namespace MultiLangCodeAnalyzer
{
  [DiagnosticAnalyzer(LanguageNames.VisualBasic)]
  public class Localize_or_Hide_VB_Analyzer : DiagnosticAnalyzer
  {
    public const string DiagnosticId = "Localize_or_Mark_VB";
    private const string Title = "Strings should be localized or marked as not requiring localization";
    private const string MessageFormat = "The string \"{0}\" should be localized or marked as not requiring localization";
    private const string Description = "String is neither localized nor marked as not requiring localization";
    private const string Category = "Localization";
    private object _sync = new object();

    private Dictionary<String, CachedTreeInfo_VB> _cachedTreeInfo = new Dictionary<string, CachedTreeInfo_VB>();

    internal static DiagnosticDescriptor Rule = new DiagnosticDescriptor(DiagnosticId, Title, MessageFormat, Category, DiagnosticSeverity.Warning, isEnabledByDefault: true, description: Description);

    public override ImmutableArray<DiagnosticDescriptor> SupportedDiagnostics { get { return ImmutableArray.Create(Rule); } }

    public override void Initialize(AnalysisContext context)
    {
      context.RegisterCompilationStartAction(
      compilationContext =>
      {
        // Handle string literals
        compilationContext.RegisterSyntaxNodeAction(
            (nodeContext) =>
            {
              AnalyzeString(nodeContext);
            },
            SyntaxKind.InterpolatedStringExpression,
            SyntaxKind.StringLiteralExpression);
      });
    }

    private void AnalyzeString(SyntaxNodeAnalysisContext context)
    {
      // Rule 1: Check if string text had any letters (A-z,a-z,case-independent)
      // Rule 2: Check whether the string is an attribute argument
      // Rule 3: Check whether we have a quickinfo (hover) unterlay on a designer file
      // Rule 4: Check whether the string is an string.GET parameter
      // Rule 5: Check whether the string is an string.SET parameter
      // Rule 6: Check whether the file was not opened with our localizer transformation process
      // Rule 11: Check whether the file is concerned
      // Rule 12: Check whether the line is concerned

      SyntaxNode syntaxNode = context.Node;
      var syntaxTree = syntaxNode.SyntaxTree;
      var parent = syntaxNode.Parent;
      var parent2 = parent?.Parent;
      var parent3 = parent2?.Parent;

      SyntaxToken token;

      if (syntaxNode is LiteralExpressionSyntax literal) // Rule 1 is part of rule 2
      {
        token = literal.Token;
      }
      else if (syntaxNode is InterpolatedStringExpressionSyntax interpol)
      {
        var textContent = interpol.Contents.OfType<InterpolatedStringTextSyntax>().FirstOrDefault();
        if (textContent == null) return;
        token = textContent.TextToken;
      }
      else
      {
        return;
      }

      if (!token.ValueText.ContainsLetters()) return;

      // Unlike the C# analyzer, this matches only simple arguments directly inside an attribute's
      // argument list.
      if (parent is SimpleArgumentSyntax && parent2 is ArgumentListSyntax && parent3 is AttributeSyntax) return;  // Rule 2: Check whether the string is an attribute argument

      if (syntaxTree.FilePath.ContainsNoCase(".designer.")) return;

      if (syntaxTree.FilePath.EndsWith(".vbhtml.g.vb", StringComparison.InvariantCultureIgnoreCase)) return;   // This is the view generated code for Razor views

      if (parent is SimpleArgumentSyntax && parent2 is ArgumentListSyntax && parent3 is InvocationExpressionSyntax)
      {
        var invoc = parent3 as InvocationExpressionSyntax;

        // VB calls the tool's function without the "ml." qualifier, unlike the C# check.
        if (invoc.Expression?.ToString() == "ml_string")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression?.ToString() == "ml.GetString")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression?.ToString() == "Debug.WriteLine")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression?.ToString() == "ResourceManager.GetString")   // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }
      }

      if (parent.Kind() == SyntaxKind.ParenthesizedExpression && parent2.Kind() == SyntaxKind.ParenthesizedExpression)  // Rule 5: Check whether the string is an string.SET parameter
      {
        return;
      }

      // Rule 6: Check whether the file was not opened with our localizer transformation process.
      string filePath = syntaxTree.FilePath;
      CachedTreeInfo_VB cachedTreeInfo = null;
      bool exists = false;

      lock (_sync)
      {
        exists = _cachedTreeInfo.TryGetValue(filePath, out cachedTreeInfo);
      }

      if (exists && cachedTreeInfo.Tree != syntaxTree)
      {
        // if tree if not tree we already know, the cached tree stuff is old
        cachedTreeInfo = null;
      }

      if (cachedTreeInfo == null)
      {
        // Built outside the lock; concurrent builds for the same tree give equal results, and the
        // last store wins.
        cachedTreeInfo = new CachedTreeInfo_VB(syntaxTree, "MLHIDE");

        lock (_sync)
        {
          _cachedTreeInfo[filePath] = cachedTreeInfo;
        }
      }

      if (cachedTreeInfo.HideFile) // Rule 6: Check whether the file was not concerned
      {
        return;
      }

      var lineSpan = syntaxTree.GetLineSpan(syntaxNode.Span);
      var endLinePosition = lineSpan.EndLinePosition;

      // The end line is used, so together with the continuation expansion a hide comment on the
      // final line covers the whole continued statement.
      if (cachedTreeInfo.MLHideList.Contains(endLinePosition.Line))
      {
        return;
      }

      if (cachedTreeInfo.MLHiddenIntevalList.ContainsLine(endLinePosition.Line))   // Rule 11: Check whether the file is concerned
      {
        return;
      }

      if (cachedTreeInfo.BlockedIntervalList.ContainsLine(endLinePosition.Line))   // Rule 12: Check whether the line is concerned
      {
        return;
      }

      var diagnostic2 = Diagnostic.Create(Localize_or_Hide_VB_Analyzer.Rule, syntaxNode.GetLocation(), token.ValueText);
      context.ReportDiagnostic(diagnostic2);
    }
  }
}
