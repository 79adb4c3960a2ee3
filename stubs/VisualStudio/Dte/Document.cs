// Stand-in for Visual Studio: open documents (text buffers), their selection and windows, and the output window.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class DocumentsImpl : Documents
    {
        private readonly Dte _dte;
        private readonly List<DocumentImpl> _open = new List<DocumentImpl>();

        public DocumentsImpl(Dte dte) => _dte = dte;

        internal IEnumerable<DocumentImpl> All => _open;
        internal DocumentImpl Active { get; set; }

        internal DocumentImpl Find(string path)
            => _open.FirstOrDefault(d => string.Equals(d.FullName, Path.GetFullPath(path), StringComparison.OrdinalIgnoreCase));

        internal DocumentImpl Open(TextBuffer buffer, ProjectItemImpl item)
        {
            var doc = new DocumentImpl(_dte, buffer, item);
            _open.Add(doc);
            return doc;
        }

        internal void Closed(DocumentImpl doc)
        {
            _open.Remove(doc);
            if (Active == doc)
                Active = _open.LastOrDefault();
        }

        public DTE DTE => _dte;
        public int Count => _open.Count;

        public Document Item(object index)
            => index is string name
                ? _open.FirstOrDefault(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)
                                            || string.Equals(d.FullName, name, StringComparison.OrdinalIgnoreCase))
                  ?? throw new ArgumentException("No open document " + name)
                : _open[Convert.ToInt32(index) - 1];

        public IEnumerator GetEnumerator() => _open.ToList().GetEnumerator();
    }

    internal sealed partial class DocumentImpl : Document
    {
        private readonly Dte _dte;
        private readonly WindowImpl _window;

        public DocumentImpl(Dte dte, TextBuffer buffer, ProjectItemImpl item)
        {
            _dte = dte;
            Buffer = buffer;
            ProjectItemImpl = item;
            _window = new WindowImpl(dte, this);
        }

        internal TextBuffer Buffer { get; }
        internal ProjectItemImpl ProjectItemImpl { get; }
        internal bool IsClosed { get; private set; }

        public DTE DTE => _dte;
        public Documents Collection => _dte.Documents;
        public string FullName => Buffer.Path;
        public string Name => System.IO.Path.GetFileName(Buffer.Path);
        public string Path => System.IO.Path.GetDirectoryName(Buffer.Path) + System.IO.Path.DirectorySeparatorChar;
        public string Kind => "{8E7B96A8-E33D-11D0-A6D5-00C04FB67F6A}";
        public ProjectItem ProjectItem => ProjectItemImpl;
        public Window ActiveWindow => IsClosed ? null : _window;
        public EnvDTE.Windows Windows => new WindowsImpl(_dte, IsClosed ? new Window[0] : Designer == null ? new Window[] { _window } : new Window[] { _window, Designer });
        /// <summary>
        /// Always reports false and ignores the value set, unlike Visual Studio, where this
        /// property reflects and changes the document's read-only state.
        /// </summary>
        public bool ReadOnly { get => false; set { } }

        /// <summary>Setting it only marks the document (as in Visual Studio); Save writes it.</summary>
        public bool Saved
        {
            get => Buffer.Saved;
            set => Buffer.Saved = value;
        }

        /// <summary>"TextDocument" or "" gives the text document.</summary>
        public object Object(string ModelKind = "") => _dte.TextDocumentOf(Buffer);

        public void Activate() => Activate(_window);

        /// <summary>Makes this the active document with that view of it (text or designer) in front.</summary>
        internal void Activate(WindowImpl window)
        {
            var before = _dte.DocumentList.Active;
            var lost = before?._front ?? before?._window;
            _dte.DocumentList.Active = this;
            _front = window;
            if (window != lost)
                _dte.EventsImpl.OnWindowActivated(window, lost);
        }

        private WindowImpl _front;

        /// <summary>The designer view, while the document is open.</summary>
        internal WindowImpl Designer { get; set; }

        /// <summary>
        /// Always returns vsSaveSucceeded, whereas Visual Studio can report a cancelled or failed
        /// save.
        /// </summary>
        public vsSaveStatus Save(string FileName = "")
        {
            Buffer.Save(string.IsNullOrEmpty(FileName) ? null : FileName);
            return vsSaveStatus.vsSaveSucceeded;
        }

        /// <summary>Prompt saves too (there is nobody to ask); No drops the changes.</summary>
        public void Close(vsSaveChanges Save = vsSaveChanges.vsSaveChangesPrompt)
        {
            if (IsClosed)
                return;
            if (Save != vsSaveChanges.vsSaveChangesNo && !Buffer.Saved)
                Buffer.Save();
            _dte.EventsImpl.OnWindowClosing(_window);
            IsClosed = true;
            _dte.DocumentList.Closed(this);
            _dte.ForgetBuffer(Buffer);
        }
    }

    internal sealed partial class TextDocumentImpl : TextDocument
    {
        private readonly Dte _dte;
        private TextSelectionImpl _selection;

        public TextDocumentImpl(Dte dte, TextBuffer buffer)
        {
            _dte = dte;
            Buffer = buffer;
        }

        internal TextBuffer Buffer { get; }

        public DTE DTE => _dte;
        public Document Parent => _dte.DocumentList.Find(Buffer.Path);
        public TextSelection Selection => _selection ?? (_selection = new TextSelectionImpl(this));
        public TextPoint StartPoint => new PointImpl(Buffer, 0);
        public TextPoint EndPoint => new PointImpl(Buffer, Buffer.Length);
        /// <summary>
        /// The setter ignores its value, so Language keeps the one derived from the file path; in
        /// Visual Studio setting it changes the document's language.
        /// </summary>
        public string Language { get => CodeModelBuilder.LanguageOf(Buffer.Path); set { } }

        public EditPoint CreateEditPoint(TextPoint TextPoint = null)
            => new PointImpl(Buffer, TextPoint == null ? 0 : PointImpl.OffsetOf(TextPoint));

        public bool ReplacePattern(string Pattern, string Replace, int vsFindOptionsValue, ref TextRanges Tags)
            => new PointImpl(Buffer, 0).ReplacePattern(EndPoint, Pattern, Replace, vsFindOptionsValue, ref Tags);
    }

    internal sealed partial class TextSelectionImpl : TextSelection
    {
        private readonly TextDocumentImpl _doc;
        private readonly PointImpl _anchor;
        private readonly PointImpl _active;

        public TextSelectionImpl(TextDocumentImpl doc)
        {
            _doc = doc;
            _anchor = new PointImpl(doc.Buffer, 0);
            _active = new PointImpl(doc.Buffer, 0);
        }

        public DTE DTE => _doc.DTE;
        public TextDocument Parent => _doc;
        public VirtualPoint ActivePoint => _active;
        public VirtualPoint AnchorPoint => _anchor;
        public VirtualPoint TopPoint => _active.Offset <= _anchor.Offset ? _active : _anchor;
        public VirtualPoint BottomPoint => _active.Offset <= _anchor.Offset ? _anchor : _active;
        public int CurrentLine => _active.Line;
        public int CurrentColumn => _active.LineCharOffset;
        public bool IsEmpty => _active.Offset == _anchor.Offset;

        private void Moved(bool extend)
        {
            if (!extend)
                _anchor.Offset = _active.Offset;
        }

        public void MoveToLineAndOffset(int Line, int Offset, bool Extend = false)
        {
            _active.MoveToLineAndOffset(Line, Offset);
            Moved(Extend);
        }

        public void MoveToAbsoluteOffset(int Offset, bool Extend = false)
        {
            _active.MoveToAbsoluteOffset(Offset);
            Moved(Extend);
        }

        public void MoveToPoint(TextPoint Point, bool Extend = false)
        {
            _active.MoveToPoint(Point);
            Moved(Extend);
        }

        public void CharRight(bool Extend = false, int Count = 1)
        {
            _active.CharRight(Count);
            Moved(Extend);
        }

        public void CharLeft(bool Extend = false, int Count = 1)
        {
            _active.CharLeft(Count);
            Moved(Extend);
        }

        /// <summary>The selected text; setting it replaces the selection.</summary>
        public string Text
        {
            get => _doc.Buffer.Get(_anchor.Offset, _active.Offset);
            set
            {
                var start = Math.Min(_anchor.Offset, _active.Offset);
                _doc.Buffer.Replace(start, Math.Max(_anchor.Offset, _active.Offset), value, _active);
                _anchor.Offset = start;
            }
        }
    }

    internal sealed partial class WindowImpl : Window
    {
        private readonly Dte _dte;
        private readonly DocumentImpl _doc;

        public WindowImpl(Dte dte, DocumentImpl doc, string caption = null, object content = null, string kind = null)
        {
            _dte = dte;
            _doc = doc;
            Caption = caption ?? doc?.Name;
            Object = content ?? (doc != null && kind == null ? new TextWindowImpl(this) : null);
            ObjectKind = kind ?? Constants.vsViewKindTextView;
        }

        public DTE DTE => _dte;
        public Document Document => _doc;
        public ProjectItem ProjectItem => _doc?.ProjectItem;
        public Project Project => _doc?.ProjectItem?.ContainingProject;
        /// <summary>A document's text view gives its TextWindow, the designer view its designer host.</summary>
        public object Object { get; }
        public string ObjectKind { get; }
        public string Kind => _doc != null ? "Document" : "Tool";
        public string Caption { get; set; }
        /// <summary>
        /// Setting Visible only stores the flag here, whereas a Visual Studio window is shown or
        /// hidden.
        /// </summary>
        public bool Visible { get; set; } = true;

        /// <summary>
        /// For the output window, which has no document, Activate and Close do nothing here, unlike
        /// Visual Studio, which brings that window forward or closes it.
        /// </summary>
        public void Activate() => _doc?.Activate(this);

        public void Close(vsSaveChanges SaveChanges = vsSaveChanges.vsSaveChangesNo) => _doc?.Close(SaveChanges);
    }

    /// <summary>The text view of a document window.</summary>
    internal sealed partial class TextWindowImpl : TextWindow
    {
        public TextWindowImpl(WindowImpl window) => Parent = window;

        public Window Parent { get; }
    }

    internal sealed partial class WindowsImpl : EnvDTE.Windows
    {
        private readonly Dte _dte;
        private readonly IList<Window> _fixed;
        private static Window _output;

        public WindowsImpl(Dte dte, IList<Window> windows = null)
        {
            _dte = dte;
            _fixed = windows;
        }

        private IList<Window> List => _fixed ?? _dte.DocumentList.All.Select(d => d.ActiveWindow).ToList();

        public DTE DTE => _dte;
        public int Count => List.Count;
        public IEnumerator GetEnumerator() => List.GetEnumerator();

        /// <summary>A window by index, caption or kind; the output window is always there.</summary>
        public Window Item(object index)
        {
            if (index is string s)
            {
                if (string.Equals(s, Constants.vsWindowKindOutput, StringComparison.OrdinalIgnoreCase))
                    return _output ?? (_output = new WindowImpl(_dte, null, "Output", new OutputWindowImpl(), Constants.vsWindowKindOutput));
                return List.FirstOrDefault(w => w.Caption == s) ?? throw new ArgumentException("No window " + s);
            }
            return List[Convert.ToInt32(index) - 1];
        }
    }

    /// <summary>The output window writes its panes' text to the standard output.</summary>
    internal sealed partial class OutputWindowImpl : OutputWindow
    {
        private readonly OutputWindowPanesImpl _panes = new OutputWindowPanesImpl();
        public OutputWindowPanes OutputWindowPanes => _panes;
    }

    internal sealed partial class OutputWindowPanesImpl : OutputWindowPanes
    {
        private readonly List<OutputWindowPaneImpl> _panes = new List<OutputWindowPaneImpl>();

        public int Count => _panes.Count;
        public OutputWindowPane Add(string Name)
        {
            var pane = new OutputWindowPaneImpl(Name);
            _panes.Add(pane);
            return pane;
        }

        public OutputWindowPane Item(object index)
            => index is string name ? _panes.FirstOrDefault(p => p.Name == name) ?? throw new ArgumentException("No pane " + name)
                                    : _panes[Convert.ToInt32(index) - 1];

        public IEnumerator GetEnumerator() => _panes.GetEnumerator();
    }

    internal sealed partial class OutputWindowPaneImpl : OutputWindowPane
    {
        public OutputWindowPaneImpl(string name) => Name = name;
        public string Name { get; }
        /// <summary>
        /// Activate and Clear are empty, so text already written to the standard output stays; in
        /// Visual Studio Clear empties the pane and Activate brings it forward.
        /// </summary>
        public void Activate() { }
        public void OutputString(string Text) => Console.Out.Write(Text);
        public void Clear() { }
    }
}
