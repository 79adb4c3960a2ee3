// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class DocumentsImpl
    {
        /// <summary>
        /// Every member in this part throws NotImplementedException, whereas in Visual Studio
        /// Documents.Open opens a file in an editor, SaveAll saves each open document and CloseAll
        /// closes them.
        /// </summary>
        public EnvDTE.DTE Parent { get => throw new NotImplementedException(); }
        public EnvDTE.Document Add(string Kind) => throw new NotImplementedException();
        public void CloseAll(EnvDTE.vsSaveChanges Save) => throw new NotImplementedException();
        public void SaveAll() => throw new NotImplementedException();
        public EnvDTE.Document Open(string PathName, string Kind, bool ReadOnly) => throw new NotImplementedException();
    }

    internal sealed partial class DocumentImpl
    {
        /// <summary>
        /// Each of these throws NotImplementedException, while in Visual Studio Undo and Redo step
        /// through the document's edit history and ReplaceText replaces the matches in it.
        /// </summary>
        public object Selection { get => throw new NotImplementedException(); }
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public int IndentSize { get => throw new NotImplementedException(); }
        public string Language { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public int TabSize { get => throw new NotImplementedException(); }
        public string Type { get => throw new NotImplementedException(); }
        public EnvDTE.Window NewWindow() => throw new NotImplementedException();
        public bool Redo() => throw new NotImplementedException();
        public bool Undo() => throw new NotImplementedException();
        public void PrintOut() => throw new NotImplementedException();
        public void ClearBookmarks() => throw new NotImplementedException();
        public bool MarkText(string Pattern, int Flags) => throw new NotImplementedException();
        public bool ReplaceText(string FindText, string ReplaceText, int Flags) => throw new NotImplementedException();
    }

    internal sealed partial class TextDocumentImpl
    {
        /// <summary>
        /// These throw NotImplementedException, while a Visual Studio TextDocument reports its
        /// indent and tab sizes and can mark or replace the text it finds.
        /// </summary>
        public string Type { get => throw new NotImplementedException(); }
        public int IndentSize { get => throw new NotImplementedException(); }
        public int TabSize { get => throw new NotImplementedException(); }
        public void ClearBookmarks() => throw new NotImplementedException();
        public bool MarkText(string Pattern, int vsFindOptionsValue) => throw new NotImplementedException();
        public bool ReplaceText(string FindText, string ReplaceText, int vsFindOptionsValue) => throw new NotImplementedException();
        public void PrintOut() => throw new NotImplementedException();
    }

    internal sealed partial class TextSelectionImpl
    {
        /// <summary>
        /// Only the members in the other part of this class move or edit the selection; each one
        /// here throws NotImplementedException, though in Visual Studio Delete removes characters,
        /// SelectAll selects the whole document and the line and word moves shift the active point.
        /// </summary>
        public int AnchorColumn { get => throw new NotImplementedException(); }
        public int BottomLine { get => throw new NotImplementedException(); }
        public bool IsActiveEndGreater { get => throw new NotImplementedException(); }
        public int TopLine { get => throw new NotImplementedException(); }
        public EnvDTE.TextPane TextPane { get => throw new NotImplementedException(); }
        public EnvDTE.vsSelectionMode Mode { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.TextRanges TextRanges { get => throw new NotImplementedException(); }
        public void ChangeCase(EnvDTE.vsCaseOptions How) => throw new NotImplementedException();
        public void ClearBookmark() => throw new NotImplementedException();
        public void Collapse() => throw new NotImplementedException();
        public void OutlineSection() => throw new NotImplementedException();
        public void Copy() => throw new NotImplementedException();
        public void Cut() => throw new NotImplementedException();
        public void Paste() => throw new NotImplementedException();
        public void Delete(int Count) => throw new NotImplementedException();
        public void DeleteLeft(int Count) => throw new NotImplementedException();
        public void DeleteWhitespace(EnvDTE.vsWhitespaceOptions Direction) => throw new NotImplementedException();
        public void EndOfLine(bool Extend) => throw new NotImplementedException();
        public void StartOfLine(EnvDTE.vsStartOfLineOptions Where, bool Extend) => throw new NotImplementedException();
        public void EndOfDocument(bool Extend) => throw new NotImplementedException();
        public void StartOfDocument(bool Extend) => throw new NotImplementedException();
        public bool FindPattern(string Pattern, int vsFindOptionsValue, ref EnvDTE.TextRanges Tags) => throw new NotImplementedException();
        public bool ReplacePattern(string Pattern, string Replace, int vsFindOptionsValue, ref EnvDTE.TextRanges Tags) => throw new NotImplementedException();
        public bool FindText(string Pattern, int vsFindOptionsValue) => throw new NotImplementedException();
        public bool ReplaceText(string Pattern, string Replace, int vsFindOptionsValue) => throw new NotImplementedException();
        public void GotoLine(int Line, bool Select) => throw new NotImplementedException();
        public void Indent(int Count) => throw new NotImplementedException();
        public void Unindent(int Count) => throw new NotImplementedException();
        public void Insert(string Text, int vsInsertFlagsCollapseToEndValue) => throw new NotImplementedException();
        public void InsertFromFile(string File) => throw new NotImplementedException();
        public void LineDown(bool Extend, int Count) => throw new NotImplementedException();
        public void LineUp(bool Extend, int Count) => throw new NotImplementedException();
        public void NewLine(int Count) => throw new NotImplementedException();
        public void SetBookmark() => throw new NotImplementedException();
        public bool NextBookmark() => throw new NotImplementedException();
        public bool PreviousBookmark() => throw new NotImplementedException();
        public void PadToColumn(int Column) => throw new NotImplementedException();
        public void SmartFormat() => throw new NotImplementedException();
        public void SelectAll() => throw new NotImplementedException();
        public void SelectLine() => throw new NotImplementedException();
        public void SwapAnchor() => throw new NotImplementedException();
        public void Tabify() => throw new NotImplementedException();
        public void Untabify() => throw new NotImplementedException();
        public void WordLeft(bool Extend, int Count) => throw new NotImplementedException();
        public void WordRight(bool Extend, int Count) => throw new NotImplementedException();
        public void Backspace(int Count) => throw new NotImplementedException();
        public void Cancel() => throw new NotImplementedException();
        public void DestructiveInsert(string Text) => throw new NotImplementedException();
        public void MoveTo(int Line, int Column, bool Extend) => throw new NotImplementedException();
        public void MoveToDisplayColumn(int Line, int Column, bool Extend) => throw new NotImplementedException();
        public void PageUp(bool Extend, int Count) => throw new NotImplementedException();
        public void PageDown(bool Extend, int Count) => throw new NotImplementedException();
    }

    internal sealed partial class WindowImpl
    {
        /// <summary>
        /// Position, size, state and focus members throw NotImplementedException here, where a
        /// Visual Studio window reports and changes them.
        /// </summary>
        public EnvDTE.Windows Collection { get => throw new NotImplementedException(); }
        public int Left { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public int Top { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public int Width { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public int Height { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.vsWindowState WindowState { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.vsWindowType Type { get => throw new NotImplementedException(); }
        public EnvDTE.LinkedWindows LinkedWindows { get => throw new NotImplementedException(); }
        public EnvDTE.Window LinkedWindowFrame { get => throw new NotImplementedException(); }
        public System.IntPtr HWnd { get => throw new NotImplementedException(); }
        public object get_DocumentData(string bstrWhichData) => throw new NotImplementedException();
        public object Selection { get => throw new NotImplementedException(); }
        public bool Linkable { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsFloating { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool AutoHides { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.ContextAttributes ContextAttributes { get => throw new NotImplementedException(); }
        public void SetFocus() => throw new NotImplementedException();
        public void SetKind(EnvDTE.vsWindowType eKind) => throw new NotImplementedException();
        public void Detach() => throw new NotImplementedException();
        public void Attach(System.IntPtr lWindowHandle) => throw new NotImplementedException();
        public void SetSelectionContainer(ref object[] Objects) => throw new NotImplementedException();
        public void SetTabPicture(object Picture) => throw new NotImplementedException();
    }

    internal sealed partial class TextWindowImpl
    {
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.TextSelection Selection { get => throw new NotImplementedException(); }
        public EnvDTE.TextPane ActivePane { get => throw new NotImplementedException(); }
        public EnvDTE.TextPanes Panes { get => throw new NotImplementedException(); }
    }

    internal sealed partial class WindowsImpl
    {
        public EnvDTE.DTE Parent { get => throw new NotImplementedException(); }
        public EnvDTE.Window CreateToolWindow(EnvDTE.AddIn AddInInst, string ProgID, string Caption, string GuidPosition, ref object DocObj) => throw new NotImplementedException();
        public EnvDTE.Window CreateLinkedWindowFrame(EnvDTE.Window Window1, EnvDTE.Window Window2, EnvDTE.vsLinkedWindowType Link) => throw new NotImplementedException();
    }

    internal sealed partial class OutputWindowImpl
    {
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.Window Parent { get => throw new NotImplementedException(); }
        public EnvDTE.OutputWindowPane ActivePane { get => throw new NotImplementedException(); }
    }

    internal sealed partial class OutputWindowPanesImpl
    {
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.OutputWindow Parent { get => throw new NotImplementedException(); }
    }

    internal sealed partial class OutputWindowPaneImpl
    {
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.OutputWindowPanes Collection { get => throw new NotImplementedException(); }
        public string Guid { get => throw new NotImplementedException(); }
        public EnvDTE.TextDocument TextDocument { get => throw new NotImplementedException(); }
        /// <summary>
        /// OutputTaskItemString throws NotImplementedException here, while Visual Studio writes the
        /// text to the pane and adds an item to the Task List.
        /// </summary>
        public void ForceItemsToTaskList() => throw new NotImplementedException();
        public void OutputTaskItemString(string Text, EnvDTE.vsTaskPriority Priority, string SubCategory, EnvDTE.vsTaskIcon Icon, string FileName, int Line, string Description, bool Force) => throw new NotImplementedException();
    }
}
