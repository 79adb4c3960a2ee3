using MultiLangBase;
using MultiLangCommon;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Diagnostics;
using System;
using System.Collections.Generic;
using System.Collections.Immutable;
using System.Linq;

namespace MultiLangCodeAnalyzer
{
  [DiagnosticAnalyzer(LanguageNames.CSharp)]
  public class Localize_or_Hide_CS_Analyzer : DiagnosticAnalyzer
  {
    /// <summary>
    /// Both analyzers share the same text but use distinct IDs per language.
    /// </summary>
    public const string DiagnosticId = "Localize_or_Mark_CS";
    private const string Title = "Strings should be localized or marked as not requiring localization";
    private const string MessageFormat = "The string \"{0}\" should be localized or marked as not requiring localization";
    private const string Description = "String is neither localized nor marked as not requiring localization";
    private const string Category = "Localization";
    private object _sync = new object();

    /// <summary>
    /// Keyed by file path; guarded by _sync because Roslyn may run node actions concurrently.
    /// </summary>
    private Dictionary<String, CachedTreeInfo_CS> _cachedTreeInfo = new Dictionary<string, CachedTreeInfo_CS>();

    private static DiagnosticDescriptor Rule = new DiagnosticDescriptor(DiagnosticId, Title, MessageFormat, Category, DiagnosticSeverity.Warning, isEnabledByDefault: true, description: Description);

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
        // Only the first literal text segment is tested and shown; an interpolated string with no
        // text part is never reported.
        var textContent = interpol.Contents.OfType<InterpolatedStringTextSyntax>().FirstOrDefault();
        if (textContent == null) return;
        token = textContent.TextToken;
      }
      else
      {
        return;
      }

      // Strings without letters, e.g. "123" or " - ", are never reported.
      if (!token.ValueText.ContainsLetters()) return;

      if (parent is AttributeArgumentSyntax) return;  // Rule 2: Check whether the string is an attribute argument

      if (syntaxTree.FilePath.ContainsNoCase(".designer.")) return;  // Rule 3: Check whether we have a quickinfo (hover) unterlay on a designer file

      if (syntaxTree.FilePath.EndsWith(".cshtml.g.cs", StringComparison.InvariantCultureIgnoreCase)) return;  // This is the view generated code for Razor views

      if (parent is ArgumentSyntax && parent2 is ArgumentListSyntax && parent3 is InvocationExpressionSyntax)
      {
        var invoc = parent3 as InvocationExpressionSyntax;

        if (invoc.Expression.ToString() == "ml.ml_string")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression.ToString() == "ml.GetString")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression.ToString() == "Debug.WriteLine")  // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }

        if (invoc.Expression.ToString() == "ResourceManager.GetString")   // Rule 4: Check whether the string is an string.GET parameter
        {
          return;
        }
      }

      // A literal wrapped in two sets of parentheses counts as marked.
      if (parent.Kind() == SyntaxKind.ParenthesizedExpression && parent2.Kind() == SyntaxKind.ParenthesizedExpression)  // Rule 5: Check whether the string is an string.SET parameter
      {
        return;
      }

      // Rule 6: Check whether the file was not opened with our localizer transformation process.
      string filePath = syntaxTree.FilePath;
      CachedTreeInfo_CS cachedTreeInfo = null;
      bool exists = false;

      lock (_sync)
      {
        exists = _cachedTreeInfo.TryGetValue(filePath, out cachedTreeInfo);
      }

      // A cached entry made from an older tree of the same file is rebuilt, so edits to hide
      // comments take effect.
      if (exists && cachedTreeInfo.Tree != syntaxTree)
      {
        // if tree if not tree we already know, the cached tree stuff is old
        cachedTreeInfo = null;
      }

      if (cachedTreeInfo == null)
      {
        // Built outside the lock; two threads may both build it and the last store wins, which
        // gives the same result for the same tree.
        cachedTreeInfo = new CachedTreeInfo_CS(syntaxTree, "MLHIDE");

        lock (_sync)
        {
          _cachedTreeInfo[filePath] = cachedTreeInfo;
        }
      }

      if (cachedTreeInfo.HideFile) // Rule 6: Check whether the file was not opened with our localizer transformation process
      {
        return;
      }

      // The end line is checked, so a hide comment after a multi-line string must be on its last
      // line.
      var lineSpan = syntaxTree.GetLineSpan(syntaxNode.Span);
      var endLinePosition = lineSpan.EndLinePosition;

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

      if (parent is ArgumentSyntax && parent2 is BracketedArgumentListSyntax && parent3 is ElementAccessExpressionSyntax)
      {
        ClassDeclarationSyntax classSyntax = syntaxNode.AncestorsAndSelf().OfType<ClassDeclarationSyntax>().FirstOrDefault();

        string sLocalizerFieldName = null;

        if (classSyntax != null)
        {
          foreach (var field in classSyntax.ChildNodes().OfType<FieldDeclarationSyntax>())
          {
            var declaration = field.Declaration;
            // Only the first IStringLocalizer<T> field of the enclosing class is recognised, and
            // only its first declared variable.
            if (context.SemanticModel.GetTypeInfo(declaration.Type).Type.OriginalDefinition.ToString() == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
            {
              sLocalizerFieldName = declaration.Variables[0].Identifier.ToString();
              break;
            }
          }
        }

        // Skips indexers on that field, e.g. _localizer["Title"].
        if (sLocalizerFieldName.HasContent() && (parent3 as ElementAccessExpressionSyntax).Expression.ToString() == sLocalizerFieldName)
        {
          return;   // This is already a localized string from IStringLocalizer
        }
      }

      // The reported text is the literal value, or for interpolated strings only the first text
      // segment.
      var diagnostic2 = Diagnostic.Create(Rule, syntaxNode.GetLocation(), token.ValueText);
      context.ReportDiagnostic(diagnostic2);
    }
  }
}
