/*
 * Scans one syntax tree and caches the zero-based line numbers that its marker comments exclude
 * from the localization warning. The base class holds the tree and the result lists. The C# and VB
 * subclasses fill those lists in their constructors. They record whole-file, single-line and
 * on/off markers, pair the on/off markers into intervals, and block the lines of methods named
 * InitializeComponent or ml_UpdateControls. The VB subclass also extends single-line markers
 * backwards over line continuations. Every result is computed once at construction, so an instance
 * is valid only for the tree it was built from.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;

using MultiLangBase;
using MultiLangCommon;
using CSharpSyntaxKind = Microsoft.CodeAnalysis.CSharp.SyntaxKind;
using VisualBasicSyntaxKind = Microsoft.CodeAnalysis.VisualBasic.SyntaxKind;
using CSharpExtensions = Microsoft.CodeAnalysis.CSharp.CSharpExtensions;
using VisualBasicExtensions = Microsoft.CodeAnalysis.VisualBasic.VisualBasicExtensions;

namespace MultiLangCodeAnalyzer
{
  class CachedTreeInfo
  {
    public SyntaxTree Tree;
    public SyntaxNode Root;
    /// <summary>
    /// Zero-based lines that carry the single-line hide comment; for VB this also includes the
    /// earlier lines of the same continued statement.
    /// </summary>
    public List<Int32> MLHideList;
    public Boolean HideFile;
    /// <summary>
    /// Pairs of (MLHIDEON line, MLHIDEOFF line) built from MLHideOnOffList.
    /// </summary>
    public List<Tuple<Int32, Int32>> MLHiddenIntevalList;
    /// <summary>
    /// Start and end lines of the ignored methods.
    /// </summary>
    public List<Tuple<Int32, Int32>> BlockedIntervalList;
    /// <summary>
    /// Raw on/off markers in trivia order as (line, isOn); they are only read while the subclass
    /// constructors pair them into intervals.
    /// </summary>
    protected List<Tuple<int, bool>> MLHideOnOffList;


    public CachedTreeInfo(SyntaxTree new_tree)
    {
      Tree = new_tree;
      Root = Tree.GetRoot();
      MLHideList = new List<int>();
      HideFile = false;
      MLHideOnOffList = new List<Tuple<int, bool>>();
      MLHiddenIntevalList = new List<Tuple<int, int>>();
      BlockedIntervalList = new List<Tuple<int, int>>();
    }
  }


  class CachedTreeInfo_CS : CachedTreeInfo
  {
    public CachedTreeInfo_CS(SyntaxTree new_tree, string MlHideCommentString) : base(new_tree)
    {
      // Only single-line comments are examined. The tests run from the most specific marker to the
      // hide string, because a comment holding MLHIDEFILE or MLHIDEON also contains a shorter text
      // such as "MLHIDE" and would otherwise count as a single-line hide.
      foreach (var comment in Root.DescendantTrivia(descendIntoTrivia: true))
      {
        if (CSharpExtensions.Kind(comment) == CSharpSyntaxKind.SingleLineCommentTrivia)
        {
          if (comment.ToString().ContainsNoCase("MLHIDEFILE"))
          {
            HideFile = true;
          }
          else if (comment.ToString().ContainsNoCase("MLHIDEON"))
          {
            var span = Tree.GetLineSpan(comment.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideOnOffList.Add(new Tuple<Int32, Boolean>(startPositionLine.Line, true));
          }
          else if (comment.ToString().ContainsNoCase("MLHIDEOFF"))
          {
            var span = Tree.GetLineSpan(comment.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideOnOffList.Add(new Tuple<Int32, Boolean>(startPositionLine.Line, false));
          }
          else if (comment.ToString().ContainsNoCase(MlHideCommentString))
          {
            var span = Tree.GetLineSpan(comment.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideList.Add(startPositionLine.Line);
          }
        }
      }

      int MLHideOnLine = -1;
      // After sorting by line, the first ON opens an interval, any further ONs are ignored until
      // an OFF closes it, and OFFs with nothing open are dropped. For example, ON 3, ON 5, OFF 9,
      // OFF 12 gives only (3,9), and an ON without a later OFF gives no interval.
      foreach (var item in MLHideOnOffList.OrderBy((x) => x.Item1))
      {
        if (item.Item2) // MLHIDEON
        {
          if (MLHideOnLine < 0)
          {
            MLHideOnLine = item.Item1;
          }
        }
        else // MLHIDEOFF
        {
          if (MLHideOnLine >= 0)
          {
            var MLHideOffLine = item.Item1;
            MLHiddenIntevalList.Add(new Tuple<Int32, Int32>(MLHideOnLine, MLHideOffLine));
            MLHideOnLine = -1;
          }
        }
      }

      // The whole span of each matching method, from signature to closing brace, is added as a
      // blocked interval.
      List<string> sIgnoreMethodNameList = new List<string> { { "InitializeComponent" }, { "ml_UpdateControls" } };

      foreach (var method in Root.DescendantNodes().OfType<Microsoft.CodeAnalysis.CSharp.Syntax.MethodDeclarationSyntax>())
      {
        var methodName = method.Identifier.ToString();
        if (sIgnoreMethodNameList.ContainsCaseInsensitive(methodName))
        {
          var span = Tree.GetLineSpan(method.Span);
          BlockedIntervalList.Add(new Tuple<Int32, Int32>(span.StartLinePosition.Line, span.EndLinePosition.Line));
        }
      }
    }
  }

  class CachedTreeInfo_VB : CachedTreeInfo
  {
    /// <summary>
    /// Lines that end with a VB line-continuation, used to extend single-line hides to the earlier
    /// lines of a continued statement.
    /// </summary>
    public List<Int32> LineContinuationList;


    public CachedTreeInfo_VB(SyntaxTree new_tree, string MlHideCommentString) : base(new_tree)
    {
      LineContinuationList = new List<int>();

      foreach (var item in Root.DescendantTrivia(descendIntoTrivia: true))
      {
        if (VisualBasicExtensions.Kind(item) == VisualBasicSyntaxKind.CommentTrivia)
        {
          if (item.ToString().ContainsNoCase("MLHIDEFILE"))
          {
            HideFile = true;
          }
          else if (item.ToString().ContainsNoCase("MLHIDEON"))
          {
            var span = Tree.GetLineSpan(item.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideOnOffList.Add(new Tuple<Int32, Boolean>(startPositionLine.Line, true));
          }
          else if (item.ToString().ContainsNoCase("MLHIDEOFF"))
          {
            var span = Tree.GetLineSpan(item.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideOnOffList.Add(new Tuple<Int32, Boolean>(startPositionLine.Line, false));
          }
          else if (item.ToString().ContainsNoCase(MlHideCommentString))
          {
            var span = Tree.GetLineSpan(item.Span);
            var startPositionLine = span.StartLinePosition;
            MLHideList.Add(startPositionLine.Line);
          }
        }
        else if (VisualBasicExtensions.Kind(item) == VisualBasicSyntaxKind.LineContinuationTrivia)
        {
          var span = Tree.GetLineSpan(item.Span);
          var startPositionLine = span.StartLinePosition;
          LineContinuationList.Add(startPositionLine.Line);
        }
      }

      int MLHideOnLine = -1;
      foreach (var item in MLHideOnOffList.OrderBy((x) => x.Item1))
      {
        if (item.Item2) // MLHIDEON
        {
          if (MLHideOnLine < 0)
          {
            MLHideOnLine = item.Item1;
          }
        }
        else // MLHIDEOFF
        {
          if (MLHideOnLine >= 0)
          {
            var MLHideOffLine = item.Item1;
            MLHiddenIntevalList.Add(new Tuple<Int32, Int32>(MLHideOnLine, MLHideOffLine));
            MLHideOnLine = -1;
          }
        }
      }

      foreach (var item in MLHideList.OrderByDescending((x) => x))
      {
        int iLine = item - 1;

        while (LineContinuationList.Contains(iLine))
        {
          MLHideList.Add(iLine);
          iLine--;
        }
      }

      List<string> sIgnoreMethodNameList = new List<string> { { "InitializeComponent" }, { "ml_UpdateControls" } };

      foreach (var method in Root.DescendantNodes().OfType<Microsoft.CodeAnalysis.VisualBasic.Syntax.MethodBlockSyntax>())
      {
        // The name comes from the first MethodStatementSyntax inside the block, and blocks without
        // one are skipped.
        var methodStatement = method.DescendantNodes().OfType<Microsoft.CodeAnalysis.VisualBasic.Syntax.MethodStatementSyntax>().FirstOrDefault();
        if (methodStatement != null)
        {
          var methodName = methodStatement.Identifier.ToString();
          if (sIgnoreMethodNameList.ContainsCaseInsensitive(methodName))
          {
            var methodSpan = Tree.GetLineSpan(method.Span);
            BlockedIntervalList.Add(new Tuple<Int32, Int32>(methodSpan.StartLinePosition.Line, methodSpan.EndLinePosition.Line));
          }
        }
      }
    }
  }
}
