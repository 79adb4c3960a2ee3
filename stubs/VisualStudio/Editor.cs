// Stand-in for Visual Studio: the editor types the code uses, as plain interfaces (the real ones need WPF).
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.TextManager.Interop;

namespace Microsoft.VisualStudio.Text
{
    public interface ITextSnapshot
    {
        int Length { get; }
        string GetText();
    }

    public struct SnapshotPoint
    {
        /// <summary>
        /// This stub accepts any position and a null snapshot without checks, unlike Visual
        /// Studio's constructor, which throws for either.
        /// </summary>
        public SnapshotPoint(ITextSnapshot snapshot, int position)
        {
            Snapshot = snapshot;
            Position = position;
        }

        public ITextSnapshot Snapshot { get; }
        public int Position { get; }

        public static implicit operator int(SnapshotPoint point) => point.Position;
    }
}

namespace Microsoft.VisualStudio.Text.Editor
{
    public struct CaretPosition
    {
        public CaretPosition(SnapshotPoint bufferPosition)
        {
            BufferPosition = bufferPosition;
        }

        public SnapshotPoint BufferPosition { get; }
    }

    public interface ITextCaret
    {
        CaretPosition Position { get; }
    }

    public interface ITextView
    {
        ITextCaret Caret { get; }
    }

    public interface IWpfTextView : ITextView
    {
    }
}

namespace Microsoft.VisualStudio.Editor
{
    public interface IVsEditorAdaptersFactoryService
    {
        IWpfTextView GetWpfTextView(IVsTextView viewAdapter);
    }
}
