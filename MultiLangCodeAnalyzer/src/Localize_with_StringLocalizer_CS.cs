/*
 * Roslyn code fix for C# that, in ASP.NET Core projects, replaces a flagged string literal with an
 * indexer call on an IStringLocalizer<T> field of the enclosing class. The constructor starts
 * InitializeAsync on the main thread to fill shared globals and to initialize the logging and
 * project services. RegisterCodeFixesAsync then relies on ProjectService to find the project. A
 * fix is offered only when the class declares such a field. The edit itself is built by
 * Localize_With_Localizer_Async through LocalizerExpression.
 */
using System;
using System.Collections.Immutable;
using System.Composition;
using System.Linq;
using System.Linq.Expressions;
using System.Threading;
using System.Threading.Tasks;

using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeActions;
using Microsoft.CodeAnalysis.CodeFixes;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Text;

using System.IO;

using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Threading;

using MultiLangCommon;
using MultiLangDteUtil;

using MultiLangServices;


using Microsoft.CodeAnalysis.Formatting;

using Microsoft.VisualStudio.LanguageServices;

using MultiLangProject;
using MultiLangCodeParser;
using MultiLangProjectDatabase;
using EnvDTE;
using MultiLangBase;
using VSLangProj;
using Microsoft.VisualStudio;

using Task = System.Threading.Tasks.Task;


namespace MultiLangCodeAnalyzer
{
	[Microsoft.CodeAnalysis.CodeFixes.ExportCodeFixProvider(LanguageNames.CSharp, Name = "Localize_with_StringLocalizer_CS"), Shared]
	public class Localize_with_StringLocalizer_CS : Microsoft.CodeAnalysis.CodeFixes.CodeFixProvider
	{
		private const string title = "Localize with StringLocalizer";
		internal ServiceProvider	ServiceProvider { get; private set; }
		internal DTE				_dte { get; set; }
		/// <summary>
		/// Holds the started initialization; nothing in this class awaits it.
		/// </summary>
		private JoinableTask		_jt;

		public Localize_with_StringLocalizer_CS()
		{
			_dte = null;
			_jt = ThreadHelper.JoinableTaskFactory.RunAsync(this.InitializeAsync);
		}
		private async Task InitializeAsync()
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			Exception capturedException = null;
			try
			{
				this.ServiceProvider = ServiceProvider.GlobalProvider;
				_dte = (EnvDTE.DTE)this.ServiceProvider.GetService(typeof(EnvDTE.DTE));

				// Shared globals are set only while still empty, so values that are already
				// present are kept.
				if(GlobalService.oDte == null)
				{
					GlobalService.oDte = _dte;
				}

				if(ExtensionMethodsBase.IsNullOrWhiteSpace(GlobalService.MultiLangRoot))
				{
					GlobalService.MultiLangRoot = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
				}

				LoggingService.InitService();
				LoggingService.GetService().Log(string.Format("Localize_with_StringLocalizer_CS.InitializeAsync, calling ProjectService.InitializeService_Async"));

				await ProjectService.InitializeService_Async(_dte, this.ServiceProvider);

				LoggingService.GetService().Log(string.Format("Localize_with_StringLocalizer_CS.InitializeAsync, after ProjectService.InitializeService_Async"));
			}
			catch (Exception exc)
			{
				capturedException = exc;
			}

			// The exception is captured inside the catch, and the dialog is awaited after the
			// try/catch has finished.
			if (capturedException != null)
			{
				await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Exception in Localize_with_StringLocalizer_CS.InitializeAsync()");
			}
		}

		public sealed override ImmutableArray<string> FixableDiagnosticIds
		{
			get { return ImmutableArray.Create(DiagnosticIDs.Localize_or_Mark_CS); }
		}

		public sealed override FixAllProvider GetFixAllProvider()
		{
			// See https://github.com/dotnet/roslyn/blob/master/docs/analyzers/FixAllProvider.md for more information on Fix All Providers
			return WellKnownFixAllProviders.BatchFixer;
		}

		public sealed override async Task RegisterCodeFixesAsync(CodeFixContext context)
		{
			string projectPath = context.Document.Project.FilePath;
			ProjectInfoEx projectInfo = null;

			// Documents whose Roslyn project has no file path are resolved through the source file
			// instead.
			if (projectPath == null)
			{
				projectInfo = ProjectService.GetProjectInfoForSourceFile(context.Document.FilePath);
			}
			else
			{
				projectInfo = ProjectService.GetProjectInfo(projectPath);
			}

			if (projectInfo == null)
			{
				return;
			}

			// Only ASP.NET Core projects get this fix; any other project returns without
			// registering one.
			if (!projectInfo.AspNetCore)
			{
				return;
			}

			var root = await context.Document.GetSyntaxRootAsync(context.CancellationToken).ConfigureAwait(false);

			// Only the first diagnostic in the context is used.
			var diagnostic = context.Diagnostics.First();
			var diagnosticSpan = diagnostic.Location.SourceSpan;

			var semanticModel = await context.Document.GetSemanticModelAsync();

			// get the <stringlit>.
			var token = root.FindToken(diagnosticSpan.Start, false);
			// If the token is not inside a string literal within a class, no fix is offered.
			LiteralExpressionSyntax stringNode = token.Parent.AncestorsAndSelf(true).OfType<LiteralExpressionSyntax>().FirstOrDefault();

			// Finds the innermost enclosing class; passing true makes the climb start even from a
			// token inside trivia.
			ClassDeclarationSyntax classNode = token.Parent.AncestorsAndSelf(true).OfType<ClassDeclarationSyntax>().FirstOrDefault();

			if (stringNode == null || classNode == null)
			{
				return;
			}

			// look for an IStringLocalizer<T> variable in the class we're contained in.
			string LocalizerName = null;
			// Only the direct field declarations of the innermost class are checked. The first
			// field whose type's generic definition is IStringLocalizer<T> wins, and its first
			// declared variable is used, so "private IStringLocalizer<HomeController> _loc,
			// _other;" yields "_loc".
			foreach(var item in classNode.ChildNodes().OfType<FieldDeclarationSyntax>())
			{
				var variable = item.Declaration;
				var typeInfo = semanticModel.GetTypeInfo(variable.Type);

				if (typeInfo.Type.OriginalDefinition.ToString() == "Microsoft.Extensions.Localization.IStringLocalizer<T>")
				{
					LocalizerName = variable.Variables[0].Identifier.ToString();
					break;
				}
			}

			// With no such field found, no fix is registered.
			if (LocalizerName.HasContent())
			{
				// The equivalence key is the same as the title, so the batch Fix All groups these
				// fixes together.
				var action = CodeAction.Create(title, c => Localize_With_Localizer_Async(context.Document, stringNode, LocalizerName, c), title);

				context.RegisterCodeFix(action, diagnostic);
			}
		}

		private async Task<Microsoft.CodeAnalysis.Document> Localize_With_Localizer_Async(Microsoft.CodeAnalysis.Document document, LiteralExpressionSyntax stringNode, string LocalizerName, CancellationToken c)
		{
			// ValueText is the unescaped value, and SyntaxFactory.Literal writes it back as a
			// regular escaped literal, so a verbatim @"C:\x" becomes "C:\\x".
			string LText = stringNode.Token.ValueText;

			var syntaxNode = LocalizerExpression(LocalizerName, LText);
			// Copying the trivia keeps the whitespace and comments around the original literal in
			// place.
			var NewSyntaxNode = syntaxNode.WithTriviaFrom(stringNode);

			var oldRoot = await document.GetSyntaxRootAsync(c);

			var newRoot = oldRoot.ReplaceNode(stringNode, NewSyntaxNode);

			return document.WithSyntaxRoot(newRoot);
		}

		// Localizer["Carpet1"]
		private SyntaxNode LocalizerExpression(string LocalizerVariableName, string Text)
		{
			// Builds name["text"]: "_loc" and "Carpet1" give _loc["Carpet1"]. The name is emitted
			// as a bare identifier, without a "this." qualifier.
			ExpressionSyntax localizerIdentifier = SyntaxFactory.IdentifierName(LocalizerVariableName);
			var argument = SyntaxFactory.Argument(SyntaxFactory.LiteralExpression(SyntaxKind.StringLiteralExpression, SyntaxFactory.Literal(Text)));
			var nodeList = SyntaxFactory.SeparatedList<ArgumentSyntax>().Add(argument);
			BracketedArgumentListSyntax elementAccessArgs = SyntaxFactory.BracketedArgumentList(nodeList);
			var node = SyntaxFactory.ElementAccessExpression(localizerIdentifier, elementAccessArgs);

			return node;
		}
	}
}
