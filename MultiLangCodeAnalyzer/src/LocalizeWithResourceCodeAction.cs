/*
 * Wraps a document-changing function as a code action that also adds the localized resource. When
 * its operations are computed, it runs the function and returns an operation that applies the
 * changed solution, followed by an AddResourceOperation built from the values given to the
 * constructor. Those resource values are stored unchanged and passed straight through.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeActions;

namespace MultiLangCodeAnalyzer
{
    internal class LocalizeWithResourceCodeAction : CodeAction
    {
        private readonly Func<CancellationToken, Task<Document>> codeChangeOperation;
        private string _resourceName;
        private string _originalText;
        private string _resourceFile;
        private string _projectFile;
        private string _sourceFile;
        private SyntaxNode _syntaxNode;
        private MultiLangCommon.Ref<string> _newNodeString;
        private bool _isNewResource;

        public LocalizeWithResourceCodeAction(string title, Func<CancellationToken, Task<Document>> codeChangeOperation, string equivalenceKey, string resourceName, string originalText, string resourceFilePath, string projectFile, string sourceFile, SyntaxNode declaration, MultiLangCommon.Ref<string> newNodeString, bool isNewResource)
        {
            this.Title = title;
            this.codeChangeOperation = codeChangeOperation;
            this.EquivalenceKey = equivalenceKey;
            this._resourceName = resourceName;
            this._originalText = originalText;
            this._resourceFile = resourceFilePath;
            this._projectFile = projectFile;
            this._sourceFile = sourceFile;
            this._syntaxNode = declaration;
            this._newNodeString = newNodeString;
            this._isNewResource = isNewResource;
        }

        public override string Title { get; }

        /// <summary>
        /// Roslyn uses the equivalence key to treat this action as the same as other actions with a
        /// matching key.
        /// </summary>
        public override string EquivalenceKey { get; }

        /// <summary>
        /// Order matters: the edited solution is applied first and the resource operation runs
        /// after it; the function's result must not be null since its Project is read.
        /// </summary>
        protected override async Task<IEnumerable<CodeActionOperation>> ComputeOperationsAsync(CancellationToken cancellationToken)
        {
            List<CodeActionOperation> operations = new List<CodeActionOperation>();

            Document changedDocument = await this.codeChangeOperation(cancellationToken);
            operations.Add(new Microsoft.CodeAnalysis.CodeActions.ApplyChangesOperation(changedDocument.Project.Solution));

            operations.Add(new AddResourceOperation(this._resourceName, this._originalText, this._resourceFile, this._projectFile, this._sourceFile, this._syntaxNode, this._newNodeString, this._isNewResource));

            return operations;
        }
    }
}
