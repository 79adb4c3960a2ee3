// Stand-in for Visual Studio: the Roslyn workspace over the open solution; applied changes are written to disk.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Host.Mef;
using Microsoft.CodeAnalysis.Text;

namespace Microsoft.VisualStudio.LanguageServices
{
    public class VisualStudioWorkspace : Workspace
    {
        public VisualStudioWorkspace() : base(MefHostServices.DefaultHost, WorkspaceKind.Host)
        {
        }

        /// <summary>Called with a document's path and new text after a change was applied (the host updates open buffers).</summary>
        internal Action<string, string> FileWritten;

        /// <summary>Called when a document is to be opened in an editor.</summary>
        internal Action<string> DocumentOpening;

        /// <summary>Replaces the current solution (the host builds it from the solution on disk).</summary>
        internal void Load(SolutionInfo solution)
        {
            ClearSolution();
            OnSolutionAdded(solution);
        }

        /// <summary>An editor buffer changed: the documents of that file take its text, as Visual Studio's workspace follows open buffers.</summary>
        internal void BufferChanged(string path, string text)
        {
            foreach (var id in CurrentSolution.GetDocumentIdsWithFilePath(path))
                OnDocumentTextChanged(id, SourceText.From(text, Encoding.UTF8), PreservationMode.PreserveIdentity);
        }

        /// <summary>A code file joined a project: its document joins that project here too, as Visual Studio's workspace follows the project.</summary>
        internal void FileAdded(string projectPath, string path)
        {
            foreach (var project in CurrentSolution.Projects)
                if (string.Equals(project.FilePath, projectPath, StringComparison.OrdinalIgnoreCase) && !project.Documents.Any(d => string.Equals(d.FilePath, path, StringComparison.OrdinalIgnoreCase)))
                    OnDocumentAdded(DocumentInfo.Create(DocumentId.CreateNewId(project.Id), Path.GetFileName(path), filePath: path, loader: new FileTextLoader(path, Encoding.UTF8)));
        }

        public override bool CanApplyChange(ApplyChangesKind feature)
            => feature == ApplyChangesKind.ChangeDocument || feature == ApplyChangesKind.AddDocument;

        public override bool CanOpenDocuments => true;

        public override void OpenDocument(DocumentId documentId, bool activate = true)
        {
            var path = CurrentSolution.GetDocument(documentId)?.FilePath;
            if (path != null)
                DocumentOpening?.Invoke(path);
        }

        protected override void ApplyDocumentTextChanged(DocumentId id, SourceText text)
        {
            var document = CurrentSolution.GetDocument(id);
            WriteText(document.FilePath, text);
            OnDocumentTextChanged(id, text, PreservationMode.PreserveValue);
        }

        protected override void ApplyDocumentAdded(DocumentInfo info, SourceText text)
        {
            var path = info.FilePath ?? Path.Combine(Path.GetDirectoryName(CurrentSolution.GetProject(info.Id.ProjectId).FilePath),
                Path.Combine(new List<string>(info.Folders) { info.Name }.ToArray()));
            WriteText(path, text);
            OnDocumentAdded(info.WithFilePath(path).WithTextLoader(TextLoader.From(TextAndVersion.Create(text, VersionStamp.Create(), path))));
        }

        private void WriteText(string path, SourceText text)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, text.ToString(), text.Encoding ?? new UTF8Encoding(true));
            FileWritten?.Invoke(path, text.ToString());
        }
    }
}
