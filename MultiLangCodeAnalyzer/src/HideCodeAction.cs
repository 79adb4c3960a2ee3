/*
 * Code actions that commit the solution produced by a supplied edit delegate and then raise a
 * "string hidden" event through GlobalService.CAEvents. HideCodeAction awaits the delegate in
 * ComputeOperationsAsync and returns its solution together with a HideOperation. The HideOperation
 * carries the project file, source file, syntax node, shared string holder and event type. It
 * reads the string holder only when it is applied, not when it is created.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;

using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeActions;

using MultiLangBase;
using MultiLangCommon;
using MultiLangServices;

namespace MultiLangCodeAnalyzer
{
	internal class HideCodeAction : CodeAction
	{
		private readonly	Func<CancellationToken, Task<Document>>	codeChangeOperation;
		private				string				_projectFile;
		private				string				_sourceFile;
		private				SyntaxNode			_syntaxNode;
		/// <summary>
		/// This holder is shared with HideOperation, whose Apply reads its Value; whatever has been
		/// stored in it by then is what gets reported.
		/// </summary>
		private				Ref<string>			_newNodeString;

		private				AnalyzerEventType	_eventType;

		public HideCodeAction(string title, Func<CancellationToken, Task<Document>> codeChangeOperation, string equivalenceKey, string projectFile, string sourceFile, SyntaxNode declaration, Ref<string> newNodeString, AnalyzerEventType eventType)
		{
			this.Title = title;
			this.codeChangeOperation = codeChangeOperation;
			this.EquivalenceKey = equivalenceKey;
			this._projectFile = projectFile;
			this._sourceFile = sourceFile;
			this._syntaxNode = declaration;
			this._newNodeString = newNodeString;
			this._eventType = eventType;
		}

		public override string Title { get; }

		public override string EquivalenceKey { get; }

		protected override async Task<IEnumerable<CodeActionOperation>> ComputeOperationsAsync(CancellationToken cancellationToken)
		{
			List<CodeActionOperation> operations = new List<CodeActionOperation>();

			var doc = await codeChangeOperation(cancellationToken);
			// The solution edit comes first in the list, so the hide event follows the source
			// change in the operation sequence.
			operations.Add(new ApplyChangesOperation(doc.Project.Solution));
			operations.Add(new HideOperation(_projectFile, _sourceFile, _syntaxNode, _newNodeString, this._eventType));

			return operations;
		}
	}

	internal class HideOperation : CodeActionOperation
	{
		private string				_projectFile;
		private string				_sourceFile;
		private SyntaxNode			_syntaxNode;
		private Ref<string>			_newNodeString;
		private AnalyzerEventType	_eventType;

		public HideOperation(string projectFile, string sourceFile, SyntaxNode declaration, Ref<string> newNodeString, AnalyzerEventType eventType)
		{
			this._projectFile = projectFile;
			this._sourceFile = sourceFile;
			this._syntaxNode = declaration;
			this._newNodeString = newNodeString;
			this._eventType = eventType;
		}

		// This is called to invoke the codefix (on the UI thread)
		public override void Apply(Workspace workspace, CancellationToken cancellationToken)
		{
			// If CAEvents is null no event is raised; if the holder is null, a null string is
			// passed.
			GlobalService.CAEvents?.RaiseStringHiddenEvent(_projectFile, _sourceFile, _syntaxNode, _newNodeString?.Value, _eventType);
		}
	}
}
