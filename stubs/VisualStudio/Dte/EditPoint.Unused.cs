// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class PointImpl
    {
        /// <summary>
        /// Each member here throws NotImplementedException, while Visual Studio implements them
        /// all: display columns, word moves, bookmarks, clipboard, indenting, case and whitespace
        /// changes.
        /// </summary>
        public int DisplayColumn { get => throw new NotImplementedException(); }
        public EnvDTE.CodeElement get_CodeElement(EnvDTE.vsCMElement Scope) => throw new NotImplementedException();
        public bool TryToShow(EnvDTE.vsPaneShowHow How, object PointOrCount) => throw new NotImplementedException();
        public void WordLeft(int Count) => throw new NotImplementedException();
        public void WordRight(int Count) => throw new NotImplementedException();
        public void SetBookmark() => throw new NotImplementedException();
        public void ClearBookmark() => throw new NotImplementedException();
        public bool NextBookmark() => throw new NotImplementedException();
        public bool PreviousBookmark() => throw new NotImplementedException();
        public void PadToColumn(int Column) => throw new NotImplementedException();
        public void InsertFromFile(string File) => throw new NotImplementedException();
        public void Copy(object PointOrCount, bool Append) => throw new NotImplementedException();
        public void Cut(object PointOrCount, bool Append) => throw new NotImplementedException();
        public void Paste() => throw new NotImplementedException();
        public bool ReadOnly(object PointOrCount) => throw new NotImplementedException();
        public void Indent(EnvDTE.TextPoint Point, int Count) => throw new NotImplementedException();
        public void Unindent(EnvDTE.TextPoint Point, int Count) => throw new NotImplementedException();
        public void SmartFormat(EnvDTE.TextPoint Point) => throw new NotImplementedException();
        public void OutlineSection(object PointOrCount) => throw new NotImplementedException();
        public void ChangeCase(object PointOrCount, EnvDTE.vsCaseOptions How) => throw new NotImplementedException();
        public void DeleteWhitespace(EnvDTE.vsWhitespaceOptions Direction) => throw new NotImplementedException();
        public int VirtualCharOffset { get => throw new NotImplementedException(); }
        public int VirtualDisplayColumn { get => throw new NotImplementedException(); }
    }

    internal sealed partial class TextRangeImpl
    {
        /// <summary>
        /// Throws here, while Visual Studio gives the DTE object and the TextRanges collection that
        /// holds this range.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.TextRanges Collection { get => throw new NotImplementedException(); }
    }

    internal sealed partial class TextRangesImpl
    {
        /// <summary>
        /// Throws here, while Visual Studio gives the DTE object and the TextDocument that the
        /// ranges belong to.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.TextDocument Parent { get => throw new NotImplementedException(); }
    }
}
