/*
 * Supplies Roslyn code fixes, each in a C# and a Visual Basic form, that answer the
 * Localize_or_Mark diagnostics by marking a string so it is not localized. One pair wraps the
 * string expression in two pairs of parentheses. Another pair inserts an MLHIDEFILE comment
 * through RoslynUtilCS or RoslynUtilVB, and a third surrounds the string's lines with MLHIDEON and
 * MLHIDEOFF comments. Each fix registers a HideCodeAction carrying the project and file paths, the
 * string node (or null) and a Ref<string> holder for node text. The comment-based fixes call
 * AnalyzerGlobal.GlobalInit when constructed and offer nothing until AnalyzerGlobal reports ready.
 * The MLHIDEONOFF fixes run two syntax rewriters in order: one finds the indentation and the other
 * adds the comments.
 */
using System;
using System.Collections.Immutable;
using System.Composition;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeFixes;
using Microsoft.CodeAnalysis.CodeActions;
using MultiLangProjectDatabase;
using MultiLangServices;
using MultiLangCodeParser;
using MultiLangProject;
using MultiLangCommon;

namespace MultiLangCodeAnalyzer
{
	//*** C# CODE ***

	[ExportCodeFixProvider(LanguageNames.CSharp, Name = nameof(Hide_with_double_brackets_CS)), Shared]
	public class Hide_with_double_brackets_CS : CodeFixProvider
	{
		private const string title = "Disable localization with double brackets";

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			// Offered only for the C# localization diagnostic; the VB class below mirrors this one
			// for Localize_or_Mark_VB.
			get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			// BatchFixer lets Fix All compute this fix for every reported diagnostic and merge the
			// resulting edits in one pass.
			return WellKnownFixAllProviders.BatchFixer;
		}

		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

			// Only the first diagnostic of the context is handled; the start of its span is the
			// anchor for finding the string.
			var diagnostic = context.Diagnostics.First();
			var diagnosticSpan = diagnostic.Location.SourceSpan;

			// Walks up from the token at the diagnostic start and keeps the innermost literal or
			// interpolated string expression, so a span starting inside a string still resolves to
			// a whole string node.
			var declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().Where(x => x is Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax || x is Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax).FirstOrDefault();

			if (declaration == null)
			{
				// No string expression encloses the span, so no fix is offered.
				return;
			}

			// Empty holder shared by the action and the fix method; it receives its text only when
			// the fix method actually runs.
			Ref<string> NewNodeString = new Ref<string>();
			// The lambda captures the document and node, so the edit is computed lazily, when the
			// action is previewed or applied.
			var action = new HideCodeAction(title, c => Hide_with_double_brackets_Async(context.Document, declaration, NewNodeString, c), title, context.Document.Project.FilePath, context.Document.FilePath, declaration, NewNodeString, AnalyzerEventType.CodeFixRegistrationForEachDiagnostic);
			context.RegisterCodeFix(action, diagnostic);
		}

		/// <summary>
		/// Returns a copy of the document in which the string expression is wrapped in two
		/// parenthesized expressions, and records the new node's text in NewNodeString.
		/// </summary>
		private async Task<Document> Hide_with_double_brackets_Async(Document document, SyntaxNode declaration, Ref<string> NewNodeString, CancellationToken c)
		{
			// Trivia is stripped before wrapping and copied back afterwards, so surrounding spaces
			// and comments stay outside the parentheses: "Hi" preceded by a space becomes (("Hi"))
			// still preceded by that space.
			var ParenthesizedSyntaxNodeWithoutTrivia = declaration.WithoutTrivia();
			// The as-cast does not yield null here, because both node kinds accepted in
			// RegisterCodeFixesAsync derive from ExpressionSyntax.
			var c1 = ParenthesizedSyntaxNodeWithoutTrivia as Microsoft.CodeAnalysis.CSharp.Syntax.ExpressionSyntax;
			var NewSyntaxNode = Microsoft.CodeAnalysis.CSharp.SyntaxFactory.ParenthesizedExpression(
						Microsoft.CodeAnalysis.CSharp.SyntaxFactory.ParenthesizedExpression(
							c1
						)
					).WithTriviaFrom(declaration);

			// Set from the finished node, so the holder carries exactly the text that replaces the
			// string.
			NewNodeString.Value = NewSyntaxNode.ToString();

			var oldRoot = await document.GetSyntaxRootAsync(c);
			// Only this one node is swapped; the rest of the tree is reused unchanged.
			var newRoot = oldRoot.ReplaceNode(declaration, NewSyntaxNode);

			return document.WithSyntaxRoot(newRoot);
		}
	}

	//*** VB CODE ***

	[ExportCodeFixProvider(LanguageNames.VisualBasic, Name = nameof(Hide_with_double_brackets_VB)), Shared]
	public class Hide_with_double_brackets_VB : CodeFixProvider
	{

		private const string title = "Disable localization with double brackets";

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create("Localize_or_Mark_VB"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			return WellKnownFixAllProviders.BatchFixer;
		}

		/// <summary>
		/// Same flow as the C# fix, using Visual Basic syntax types so VB literals and interpolated
		/// strings are found and wrapped.
		/// </summary>
		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

			var diagnostic = context.Diagnostics.First();
			var diagnosticSpan = diagnostic.Location.SourceSpan;

			var declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().Where(x => x is Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax || x is Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax).FirstOrDefault();

			if (declaration == null)
			{
				return;
			}

			Ref<string> NewNodeString = new Ref<string>();
			var action = new HideCodeAction(title, c => Hide_with_double_brackets_Async(context.Document, declaration, NewNodeString, c), title, context.Document.Project.FilePath, context.Document.FilePath, declaration, NewNodeString, AnalyzerEventType.CodeFixRegistrationForEachDiagnostic);
			context.RegisterCodeFix(action, diagnostic);
		}

		private async Task<Document> Hide_with_double_brackets_Async(Document document, SyntaxNode declaration, Ref<string> NewNodeString, CancellationToken c)
		{
			var ParenthesizedSyntaxNodeWithoutTrivia = declaration.WithoutTrivia();
			var c1 = ParenthesizedSyntaxNodeWithoutTrivia as Microsoft.CodeAnalysis.VisualBasic.Syntax.ExpressionSyntax;
			var NewSyntaxNode = Microsoft.CodeAnalysis.VisualBasic.SyntaxFactory.ParenthesizedExpression(
						Microsoft.CodeAnalysis.VisualBasic.SyntaxFactory.ParenthesizedExpression(
							c1
						)
					).WithTriviaFrom(declaration);

			NewNodeString.Value = NewSyntaxNode.ToString();

			var oldRoot = await document.GetSyntaxRootAsync(c);
			var newRoot = oldRoot.ReplaceNode(declaration, NewSyntaxNode);

			return document.WithSyntaxRoot(newRoot);
		}
	}

	//*** C# CODE ***

	[ExportCodeFixProvider(LanguageNames.CSharp, Name = nameof(Hide_with_MLHIDEFILE_CS)), Shared]
	public class Hide_with_MLHIDEFILE_CS : CodeFixProvider
	{
		private const string title = "Disable localization in this file with comment //MLHIDEFILE";

		/// <summary>
		/// Helper that performs the actual comment insertion on C# roots.
		/// </summary>
		RoslynUtilCS _RoslynUtilCS;

		public Hide_with_MLHIDEFILE_CS()
		{
			_RoslynUtilCS = new RoslynUtilCS();

			// Called when the provider is created, ahead of any RegisterCodeFixesAsync call that
			// checks AnalyzerGlobal.Initialised.
			AnalyzerGlobal.GlobalInit();
		}

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			return WellKnownFixAllProviders.BatchFixer;
		}

		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			// The only await, and it completes at once; the rest of the method runs synchronously.
			await Task.CompletedTask;

			// Until AnalyzerGlobal.JT reports IsCompleted and Initialised is set, the fix is not
			// offered.
			if ( !AnalyzerGlobal.JT.IsCompleted || !AnalyzerGlobal.Initialised)
			{
				return;
			}

			string ProjectPath = context.Document.Project.FilePath;
			MultiLangProject.ProjectInfoEx Rec = null;
			// A document whose project has no file path is looked up by its own source file path
			// instead.
			if (ProjectPath == null)
			{
				Rec = ProjectService.GetProjectInfoForSourceFile(context.Document.FilePath);
			}
			else
			{
				Rec = ProjectService.GetProjectInfo(ProjectPath);
			}

			// Only files for which ProjectService returns project information get this fix.
			if (Rec == null)
			{
				return;
			}

			var diagnostic = context.Diagnostics.First();
			Ref<string> NewNodeString = new Ref<string>();
			// No node is passed because the edit concerns the whole file; this class never fills
			// NewNodeString.
			var action = new HideCodeAction(title, c => Hide_with_MLHIDEFILE_Async(context.Document, c), title, context.Document.Project.FilePath, context.Document.FilePath, null, NewNodeString, AnalyzerEventType.InsertCommentAfterAllLocalizedStringDeclarations);
			context.RegisterCodeFix(action, diagnostic);
		}

		private async Task<Document> Hide_with_MLHIDEFILE_Async(Document document, CancellationToken c)
		{
			var root = await document.GetSyntaxRootAsync(c);
			// Insertion is delegated to the helper; this method only swaps in the root it returns.
			var newRoot = _RoslynUtilCS.Insert_MLHIDEFILE(root);
			return document.WithSyntaxRoot(newRoot);
		}
	}

	//*** VB CODE ***

	[ExportCodeFixProvider(LanguageNames.VisualBasic, Name = nameof(Hide_with_MLHIDEFILE_VB)), Shared]
	public class Hide_with_MLHIDEFILE_VB : CodeFixProvider
	{
		private const string title = "Disable localization in this file with comment 'MLHIDEFILE";

		/// <summary>
		/// VB counterpart of the C# helper, used for the apostrophe comment form.
		/// </summary>
		RoslynUtilVB _RoslynUtilVB;

		public Hide_with_MLHIDEFILE_VB()
		{
			_RoslynUtilVB = new RoslynUtilVB();

			AnalyzerGlobal.GlobalInit();
		}

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create("Localize_or_Mark_VB"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			return WellKnownFixAllProviders.BatchFixer;
		}

		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			await Task.CompletedTask;

			// Same readiness gate as the C# version.
			if ( !AnalyzerGlobal.JT.IsCompleted || !AnalyzerGlobal.Initialised)
			{
				return;
			}

			string ProjectPath = context.Document.Project.FilePath;
			MultiLangProject.ProjectInfoEx Rec = null;
			if (ProjectPath == null)
			{
				Rec = ProjectService.GetProjectInfoForSourceFile(context.Document.FilePath);
			}
			else
			{
				Rec = ProjectService.GetProjectInfo(ProjectPath);
			}

			if (Rec == null)
			{
				return;
			}

			var diagnostic = context.Diagnostics.First();
			Ref<string> NewNodeString = new Ref<string>();
			// Whole-file edit again, so the node argument is null.
			var action = new HideCodeAction(title, c => Hide_with_MLHIDEFILE_Async(context.Document, c), title, context.Document.Project.FilePath, context.Document.FilePath, null, NewNodeString, AnalyzerEventType.InsertCommentAfterAllLocalizedStringDeclarations);
			context.RegisterCodeFix(action, diagnostic);
		}

		private async Task<Document> Hide_with_MLHIDEFILE_Async(Document document, CancellationToken c)
		{
			var root = await document.GetSyntaxRootAsync(c);
			var newRoot = _RoslynUtilVB.Insert_MLHIDEFILE(root);
			return document.WithSyntaxRoot(newRoot);
		}
	}

	//*** C# CODE ***

	[ExportCodeFixProvider(LanguageNames.CSharp, Name = nameof(Hide_with_MLHIDEONOFF_CS)), Shared]
	public class Hide_with_MLHIDEONOFF_CS : CodeFixProvider
	{
		private const string title = "Disable localization with comments //MLHIDEON and //MLHIDEOFF";

		public Hide_with_MLHIDEONOFF_CS()
		{
			AnalyzerGlobal.GlobalInit();
		}

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create("Localize_or_Mark_CS"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			return WellKnownFixAllProviders.BatchFixer;
		}

		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			// Checked before any syntax work, so nothing is computed while the shared state is not
			// ready.
			if ( !AnalyzerGlobal.JT.IsCompleted || !AnalyzerGlobal.Initialised)
			{
				return;
			}

			var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

			var diagnostic = context.Diagnostics.First();
			var diagnosticSpan = diagnostic.Location.SourceSpan;

			var declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().Where(x => x is Microsoft.CodeAnalysis.CSharp.Syntax.LiteralExpressionSyntax || x is Microsoft.CodeAnalysis.CSharp.Syntax.InterpolatedStringExpressionSyntax).FirstOrDefault();

			if (declaration == null)
			{
				return;
			}

			Ref<string> NewNodeString = new Ref<string>();
			// Unlike the bracket fix, the node itself is not changed, so its current text is
			// stored at registration time.
			NewNodeString.Value = declaration.ToString();
			var action = new HideCodeAction(title, c => Hide_with_MLHIDEONOFF_Async(context.Document, declaration, c), title, context.Document.Project.FilePath, context.Document.FilePath, declaration, NewNodeString, AnalyzerEventType.InsertCommentsAroundLocalizedStringDeclaration);
			context.RegisterCodeFix(action, diagnostic);
		}

		/// <summary>
		/// Adds a comment line above the first line of the string and one below its last line, both
		/// indented like the first line, and returns the rewritten document.
		/// </summary>
		private async Task<Document> Hide_with_MLHIDEONOFF_Async(Document document, SyntaxNode declaration, CancellationToken c)
		{
			SyntaxTree Tree = declaration.SyntaxTree;
			FileLinePositionSpan Span = Tree.GetLineSpan(declaration.Span);
			// Line numbers are zero-based; a string spanning the 13th to 15th lines gives 12 and
			// 14, and a one-line string gives the same value for both.
			int startLineNumber = Span.StartLinePosition.Line;
			int endLineNumber = Span.EndLinePosition.Line;

			var root = await document.GetSyntaxRootAsync(c);

			// This first pass only reads: the tree it returns is discarded and just IndentTrivia
			// is used.
			GetIndentTriviaRewriterCS IndentTriviaVisitor = new GetIndentTriviaRewriterCS(Tree, startLineNumber);
			IndentTriviaVisitor.Visit(root);

			// Second pass, which depends on the indent found above; if none was found IndentTrivia
			// is default trivia and the comments get no indentation.
			MLHideOnOffRewriterCS rewriter = new MLHideOnOffRewriterCS(Tree, startLineNumber, endLineNumber, IndentTriviaVisitor.IndentTrivia);
			var newRoot = rewriter.Visit(root);
			return document.WithSyntaxRoot(newRoot);
		}
	}

	/// <summary>
	/// Rewriter that adds the MLHIDEON marker after the line break ending the line before
	/// _startLine, and the MLHIDEOFF marker before the line break ending _endLine.
	/// </summary>
	public class MLHideOnOffRewriterCS : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxRewriter
	{
		private SyntaxTree _tree;
		int _startLine;
		int _endLine;
		SyntaxTrivia _indentTrivia;

		public MLHideOnOffRewriterCS(SyntaxTree Tree, int StartLine, int EndLine, SyntaxTrivia indentTrivia)
		{
			_tree = Tree;
			_startLine = StartLine;
			_endLine = EndLine;
			_indentTrivia = indentTrivia;
		}

		/// <summary>
		/// Works per trivia list and stops at the first matching end-of-line trivia, returning the
		/// changed list without visiting its items; lists without a match go through the default
		/// visit.
		/// </summary>
		public override SyntaxTriviaList VisitList(SyntaxTriviaList list)
		{
			foreach (var item in list)
			{
				if (Microsoft.CodeAnalysis.CSharp.CSharpExtensions.Kind(item) == Microsoft.CodeAnalysis.CSharp.SyntaxKind.EndOfLineTrivia)
				{
					FileLinePositionSpan Span = _tree.GetLineSpan(item.Span);
					var Start = Span.StartLinePosition;
					if (Start.Line == (_startLine - 1))
					{
						// The marker is built as end-of-line trivia whose text holds the indent,
						// the comment and its own newline, appended at the end of the list so it
						// forms a whole new line before the string's line.
						return list.Add(Microsoft.CodeAnalysis.CSharp.SyntaxFactory.EndOfLine(_indentTrivia.ToString() + "//MLHIDEON" + Environment.NewLine));
					}
					if (Start.Line == _endLine)
					{
						// Inserted in front of the matching break: the leading newline ends the
						// string's last line, the comment fills the next line, and the original
						// break then ends that comment line.
						return list.Insert(list.IndexOf(item), Microsoft.CodeAnalysis.CSharp.SyntaxFactory.EndOfLine(Environment.NewLine + _indentTrivia.ToString() + "//MLHIDEOFF"));
					}
				}
			}

			return base.VisitList(list);
		}
	}

	/// <summary>
	/// Pass that finds the whitespace indenting a given line; it returns every trivia unchanged, so
	/// the tree it produces matches the input.
	/// </summary>
	public class GetIndentTriviaRewriterCS : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxRewriter
	{
		private SyntaxTree _tree;
		int _lineNumber;
		/// <summary>
		/// True once a line break has been seen and no whitespace trivia has followed it yet.
		/// </summary>
		bool _eolDetected;
		/// <summary>
		/// Set once the indent is found, so all later trivia are ignored.
		/// </summary>
		bool _done;

		public SyntaxTrivia IndentTrivia { get; private set; }

		public GetIndentTriviaRewriterCS(SyntaxTree Tree, int LineNumber)
		{
			_tree = Tree;
			_lineNumber = LineNumber;
		}

		/// <summary>
		/// Receives trivia in document order; indentation is recognised as the first whitespace
		/// trivia after a line break that starts at column 0 of _lineNumber.
		/// </summary>
		public override SyntaxTrivia VisitTrivia(SyntaxTrivia trivia)
		{
			if (!_done)
			{
				if (Microsoft.CodeAnalysis.CSharp.CSharpExtensions.Kind(trivia) == Microsoft.CodeAnalysis.CSharp.SyntaxKind.EndOfLineTrivia)
				{
					_eolDetected = true;
				}
				else if (_eolDetected && Microsoft.CodeAnalysis.CSharp.CSharpExtensions.Kind(trivia) == Microsoft.CodeAnalysis.CSharp.SyntaxKind.WhitespaceTrivia)
				{
					// Any whitespace after a break clears the flag, so only whitespace at the
					// start of a line is considered.
					_eolDetected = false;
					FileLinePositionSpan Span = _tree.GetLineSpan(trivia.Span);
					var Start = Span.StartLinePosition;
					if (Start.Line == _lineNumber && Start.Character == 0)
					{
						IndentTrivia = trivia;
						_done = true;
					}
				}
			}
			return base.VisitTrivia(trivia);
		}
	}

	//*** VB CODE ***

	[ExportCodeFixProvider(LanguageNames.VisualBasic, Name = nameof(Hide_with_MLHIDEONOFF_VB)), Shared]
	public class Hide_with_MLHIDEONOFF_VB : CodeFixProvider
	{
		private const string title = "Disable localization with comments 'MLHIDEON and 'MLHIDEOFF";

		public Hide_with_MLHIDEONOFF_VB()
		{
			AnalyzerGlobal.GlobalInit();
		}

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create("Localize_or_Mark_VB"); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			return WellKnownFixAllProviders.BatchFixer;
		}

		/// <summary>
		/// Same flow as the C# version, with VB syntax types and the VB indent rewriter.
		/// </summary>
		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			if ( !AnalyzerGlobal.JT.IsCompleted || !AnalyzerGlobal.Initialised)
			{
				return;
			}

			var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

			var diagnostic = context.Diagnostics.First();
			var diagnosticSpan = diagnostic.Location.SourceSpan;

			var declaration = root.FindToken(diagnosticSpan.Start).Parent.AncestorsAndSelf().Where(x => x is Microsoft.CodeAnalysis.VisualBasic.Syntax.LiteralExpressionSyntax || x is Microsoft.CodeAnalysis.VisualBasic.Syntax.InterpolatedStringExpressionSyntax).FirstOrDefault();

			if (declaration == null)
			{
				return;
			}

			Ref<string> NewNodeString = new Ref<string>();
			// Stored at registration because the string node itself is not changed by this fix.
			NewNodeString.Value = declaration.ToString();
			var action = new HideCodeAction(title, c => Hide_with_MLHIDEONOFF_Async(context.Document, declaration, c), title, context.Document.Project.FilePath, context.Document.FilePath, declaration, NewNodeString, AnalyzerEventType.InsertCommentsAroundLocalizedStringDeclaration);
			context.RegisterCodeFix(action, diagnostic);
		}

		private async Task<Document> Hide_with_MLHIDEONOFF_Async(Document document, SyntaxNode declaration, CancellationToken c)
		{
			SyntaxTree Tree = declaration.SyntaxTree;
			FileLinePositionSpan Span = Tree.GetLineSpan(declaration.Span);
			int startLineNumber = Span.StartLinePosition.Line;
			int endLineNumber = Span.EndLinePosition.Line;

			var root = await document.GetSyntaxRootAsync(c);

			GetIndentTriviaRewriterVB IndentTriviaVisitor = new GetIndentTriviaRewriterVB(Tree, startLineNumber);
			IndentTriviaVisitor.Visit(root);

			MLHideOnOffRewriterVB rewriter = new MLHideOnOffRewriterVB(Tree, startLineNumber, endLineNumber, IndentTriviaVisitor.IndentTrivia);
			var newRoot = rewriter.Visit(root);
			return document.WithSyntaxRoot(newRoot);
		}
	}

	/// <summary>
	/// VB counterpart of MLHideOnOffRewriterCS; the same line matching applies, with apostrophe
	/// comments as markers.
	/// </summary>
	public class MLHideOnOffRewriterVB : Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxRewriter
	{
		private SyntaxTree _tree;
		int _startLine;
		int _endLine;
		SyntaxTrivia _indentTrivia;

		public MLHideOnOffRewriterVB(SyntaxTree Tree, int StartLine, int EndLine, SyntaxTrivia indentTrivia)
		{
			_tree = Tree;
			_startLine = StartLine;
			_endLine = EndLine;
			_indentTrivia = indentTrivia;
		}

		public override SyntaxTriviaList VisitList(SyntaxTriviaList list)
		{
			foreach (var item in list)
			{
				if (Microsoft.CodeAnalysis.VisualBasic.VisualBasicExtensions.Kind(item) == Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.EndOfLineTrivia)
				{
					FileLinePositionSpan Span = _tree.GetLineSpan(item.Span);
					var Start = Span.StartLinePosition;
					if (Start.Line == (_startLine - 1))
					{
						// Appended after the break ending the line above the string, giving a
						// whole marker line before it.
						return list.Add(Microsoft.CodeAnalysis.VisualBasic.SyntaxFactory.EndOfLine(_indentTrivia.ToString() + "'MLHIDEON" + Environment.NewLine));
					}
					if (Start.Line == _endLine)
					{
						// Inserted before the break ending the string's last line, so the marker
						// lands on its own line after the string.
						return list.Insert(list.IndexOf(item), Microsoft.CodeAnalysis.VisualBasic.SyntaxFactory.EndOfLine(Environment.NewLine + _indentTrivia.ToString() + "'MLHIDEOFF"));
					}
				}
			}

			return base.VisitList(list);
		}
	}

}
