// Stand-in for Visual Studio: the automation object (DTE) over a solution on disk. It never builds, is always in
// design mode, has no source control and opens no designer.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using EnvDTE;
using EnvDTE80;

namespace Microsoft.VisualStudio.StandIn
{
    public sealed partial class Dte : DTE2
    {
        private readonly Dictionary<string, TextBuffer> _buffers = new Dictionary<string, TextBuffer>(StringComparer.OrdinalIgnoreCase);
        private readonly DocumentsImpl _documents;
        private readonly WindowsImpl _windows;

        public Dte(string solutionPath)
        {
            _documents = new DocumentsImpl(this);
            _windows = new WindowsImpl(this);
            SolutionImpl = new SolutionImpl(this, solutionPath);
        }

        internal SolutionImpl SolutionImpl { get; }
        internal DocumentsImpl DocumentList => _documents;
        internal LanguageServices.VisualStudioWorkspace Workspace { get; set; }

        public Solution Solution => SolutionImpl;
        public DTE DTE => this;
        public string FullName => typeof(Dte).Assembly.Location;
        public string Name => "Microsoft Visual Studio";
        public vsIDEMode Mode => vsIDEMode.vsIDEModeDesign;
        public Documents Documents => _documents;
        public Document ActiveDocument => _documents.Active;
        /// <summary>The active document's window; with none open, a tool window (the one the user works in).</summary>
        public Window ActiveWindow => _documents.Active?.ActiveWindow ?? (_toolWindow ?? (_toolWindow = new WindowImpl(this, null, "Solution Explorer", null, Constants.vsWindowKindSolutionExplorer)));
        private Window _toolWindow;
        public EnvDTE.Windows Windows => _windows;
        public SourceControl SourceControl { get; } = new SourceControlImpl();

        /// <summary>Opens files ("File.OpenFile"), saves all ("File.SaveAll"); view commands have nothing to show here.</summary>
        public void ExecuteCommand(string CommandName, string CommandArgs = "")
        {
            var m = Regex.Match(CommandName.Trim(), @"^(\S+)\s*(.*)$");
            var command = m.Groups[1].Value;
            var args = (m.Groups[2].Value + " " + (CommandArgs ?? "")).Trim().Trim('"');
            if (CommandIds.TryGetValue(command, out var id))
                _events.RunCommand(StandardCommandSet97, id, () => Execute(command, args));
            else
                Execute(command, args);
        }

        private void Execute(string command, string args)
        {
            switch (command)
            {
                case "File.OpenFile":
                    OpenDocumentFile(args, Constants.vsViewKindPrimary);
                    break;
                case "File.SaveAll":
                    foreach (var buffer in _buffers.Values.Where(b => !b.Saved).ToList())
                        buffer.Save();
                    break;
                case "View.ViewDesigner":
                case "View.ViewMarkup":
                case "View.ViewCode":
                    break;
                default:
                    throw new ArgumentException("Command \"" + command + "\" is not available.");
            }
        }

        public Window OpenFile(string ViewKind, string FileName) => OpenDocumentFile(FileName, ViewKind);

        /// <summary>The one text buffer of a file (read from disk on first use).</summary>
        internal TextBuffer BufferOf(string path)
        {
            path = Path.GetFullPath(path);
            if (!_buffers.TryGetValue(path, out var buffer))
                _buffers[path] = buffer = new TextBuffer(this, path);
            else
                buffer.ReloadIfChangedOnDisk();
            return buffer;
        }

        internal bool HasBuffer(string path, out TextBuffer buffer) => _buffers.TryGetValue(Path.GetFullPath(path), out buffer);

        /// <summary>A buffer not opened as a document is dropped so the next use reads the file again.</summary>
        internal void ForgetBuffer(TextBuffer buffer)
        {
            if (_documents.Find(buffer.Path) == null)
                _buffers.Remove(buffer.Path);
        }

        internal TextDocumentImpl TextDocumentOf(TextBuffer buffer) => buffer.Document ?? (buffer.Document = new TextDocumentImpl(this, buffer));

        internal Window OpenDocumentFile(string path, string viewKind, ProjectItemImpl item = null)
        {
            var doc = _documents.Find(path) ?? _documents.Open(BufferOf(path), item ?? SolutionImpl.FindItem(path));
            if (!string.Equals(viewKind, Constants.vsViewKindDesigner, StringComparison.OrdinalIgnoreCase))
                doc.Activate(); // the designer view is activated by ProjectItem.Open
            return doc.ActiveWindow;
        }

        /// <summary>The workspace wrote a file: an open buffer takes the new text, a closed one is read again later.</summary>
        internal void FileWritten(string path, string text)
        {
            if (HasBuffer(path, out var buffer))
            {
                if (_documents.Find(path) != null)
                    buffer.Reload(text);
                else
                    _buffers.Remove(buffer.Path);
            }
        }
    }

    internal sealed partial class SourceControlImpl : SourceControl
    {
        public bool IsItemUnderSCC(string ItemName) => false;
        public bool IsItemCheckedOut(string ItemName) => false;
        public bool CheckOutItem(string ItemName) => true;
    }

    internal sealed partial class SolutionBuildImpl : SolutionBuild
    {
        public vsBuildState BuildState => vsBuildState.vsBuildStateNotStarted;
    }
}

namespace Microsoft.VisualStudio.StandIn
{
    public sealed partial class Dte
    {
        /// <summary>Projects were added or removed: the workspace takes the new solution.</summary>
        internal void ProjectsChanged() => Workspace?.Load(RoslynSolution.From(this));
    }
}
