// Stand-in for Visual Studio: a point in a text buffer with Visual Studio's rules (1-based lines and columns,
// a line end counts as one character, the point moves with edits made before it).
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using EnvDTE;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class PointImpl : EditPoint, VirtualPoint
    {
        private readonly TextBuffer _buffer;
        private int _offset;

        public PointImpl(TextBuffer buffer, int offset)
        {
            _buffer = buffer;
            _offset = buffer.Clamp(offset);
            buffer.Track(this);
        }

        /// <summary>0-based offset in the buffer.</summary>
        internal int Offset { get => _offset; set => _offset = _buffer.Clamp(value); }
        internal TextBuffer Buffer => _buffer;

        private int Line0 => _buffer.LineOf(_offset);

        public DTE DTE => _buffer.Dte;
        public TextDocument Parent => _buffer.Dte.TextDocumentOf(_buffer);
        public int Line => Line0 + 1;
        public int LineCharOffset => _offset - _buffer.LineStart(Line0) + 1;
        public int AbsoluteCharOffset => _offset + 1;
        public int LineLength => _buffer.LineLength(Line0);
        public bool AtEndOfDocument => _offset == _buffer.Length;
        public bool AtStartOfDocument => _offset == 0;
        public bool AtEndOfLine => LineCharOffset == LineLength + 1;
        public bool AtStartOfLine => LineCharOffset == 1;

        internal static int OffsetOf(TextPoint point) => point is PointImpl p ? p._offset : point.AbsoluteCharOffset - 1;

        /// <summary>The end offset given by a TextPoint or a count of characters (negative: before the point).</summary>
        private int EndOf(object pointOrCount)
            => pointOrCount is TextPoint tp ? OffsetOf(tp) : _buffer.Clamp(_offset + Convert.ToInt32(pointOrCount));

        public bool EqualTo(TextPoint Point) => _offset == OffsetOf(Point);
        public bool LessThan(TextPoint Point) => _offset < OffsetOf(Point);
        public bool GreaterThan(TextPoint Point) => _offset > OffsetOf(Point);

        public EditPoint CreateEditPoint() => new PointImpl(_buffer, _offset);

        public void CharLeft(int Count = 1) => Offset = _offset - Count;
        public void CharRight(int Count = 1) => Offset = _offset + Count;
        public void StartOfLine() => _offset = _buffer.LineStart(Line0);
        public void EndOfLine() => _offset = _buffer.LineStart(Line0) + _buffer.LineLength(Line0);
        public void StartOfDocument() => _offset = 0;
        public void EndOfDocument() => _offset = _buffer.Length;
        public void LineUp(int Count = 1) => MoveToLine(Line0 - Count);
        public void LineDown(int Count = 1) => MoveToLine(Line0 + Count);

        private void MoveToLine(int line0)
        {
            var column = _offset - _buffer.LineStart(Line0);
            line0 = Math.Max(0, Math.Min(line0, _buffer.LineCount - 1));
            _offset = _buffer.LineStart(line0) + Math.Min(column, _buffer.LineLength(line0));
        }

        public void MoveToPoint(TextPoint Point) => Offset = OffsetOf(Point);

        public void MoveToLineAndOffset(int Line, int Offset)
        {
            if (Line < 1 || Offset < 1)
                throw new ArgumentException("Line and offset are 1-based.");
            var line0 = Math.Min(Line - 1, _buffer.LineCount - 1);
            _offset = _buffer.LineStart(line0) + Math.Min(Offset - 1, _buffer.LineLength(line0));
        }

        public void MoveToAbsoluteOffset(int Offset) => this.Offset = Offset - 1;

        public void Insert(string Text) => _buffer.Replace(_offset, _offset, Text, this);

        public string GetText(object PointOrCount) => _buffer.Get(_offset, EndOf(PointOrCount));

        /// <summary>Lines Start .. ExclusiveEnd - 1 (1-based), joined by line ends.</summary>
        public string GetLines(int Start, int ExclusiveEnd)
        {
            var lines = new List<string>();
            for (var l = Start - 1; l < ExclusiveEnd - 1 && l < _buffer.LineCount; l++)
                lines.Add(_buffer.Get(_buffer.LineStart(l), _buffer.LineStart(l) + _buffer.LineLength(l)));
            return string.Join(_buffer.Eol, lines);
        }

        public void Delete(object PointOrCount) => _buffer.Replace(_offset, EndOf(PointOrCount), "");

        /// <summary>
        /// Flags is ignored, so the text goes in exactly as given. Visual Studio reads Flags as
        /// vsEPReplaceTextOptions, for example to keep markers, normalize new lines, convert tabs
        /// or spaces, or format the new text.
        /// </summary>
        public void ReplaceText(object PointOrCount, string Text, int Flags)
        {
            var end = EndOf(PointOrCount);
            _buffer.Replace(Math.Min(_offset, end), Math.Max(_offset, end), Text);
        }

        private static Regex MakeRegex(string pattern, int options)
        {
            var o = (vsFindOptions)options;
            if ((o & vsFindOptions.vsFindOptionsRegularExpression) == 0)
                pattern = Regex.Escape(pattern);
            if ((o & vsFindOptions.vsFindOptionsMatchWholeWord) != 0)
                pattern = @"\b(?:" + pattern + @")\b";
            var ro = RegexOptions.Multiline;
            if ((o & vsFindOptions.vsFindOptionsMatchCase) == 0)
                ro |= RegexOptions.IgnoreCase;
            if ((o & vsFindOptions.vsFindOptionsBackwards) != 0)
                ro |= RegexOptions.RightToLeft;
            return new Regex(pattern, ro);
        }

        /// <summary>Searches from this point (or the document's start); on success the point goes to the match's start,
        /// EndPoint to its end and Tags holds the whole match and then each group.</summary>
        public bool FindPattern(string Pattern, int vsFindOptionsValue, ref EditPoint EndPoint, ref TextRanges Tags)
        {
            var o = (vsFindOptions)vsFindOptionsValue;
            var regex = MakeRegex(Pattern, vsFindOptionsValue);
            var text = _buffer.Text;
            Match m;
            if ((o & vsFindOptions.vsFindOptionsBackwards) != 0)
                m = regex.Match(text, 0, (o & vsFindOptions.vsFindOptionsFromStart) != 0 ? text.Length : _offset);
            else
                m = regex.Match(text, (o & vsFindOptions.vsFindOptionsFromStart) != 0 ? 0 : _offset);
            if (!m.Success)
                return false;
            _offset = m.Index;
            EndPoint = new PointImpl(_buffer, m.Index + m.Length);
            Tags = RangesOf(m);
            return true;
        }

        private TextRangesImpl RangesOf(Match m)
        {
            var ranges = new TextRangesImpl();
            foreach (Group g in m.Groups)
            {
                var start = g.Success ? g.Index : m.Index;
                ranges.Add(new TextRangeImpl(new PointImpl(_buffer, start), new PointImpl(_buffer, start + (g.Success ? g.Length : 0))));
            }
            return ranges;
        }

        /// <summary>Replaces every match between this point and Point; true when something was replaced.</summary>
        public bool ReplacePattern(TextPoint Point, string Pattern, string Replace, int vsFindOptionsValue, ref TextRanges Tags)
        {
            var start = Math.Min(_offset, OffsetOf(Point));
            var end = Math.Max(_offset, OffsetOf(Point));
            var regex = MakeRegex(Pattern, vsFindOptionsValue & ~(int)vsFindOptions.vsFindOptionsBackwards);
            var replacement = (vsFindOptionsValue & (int)vsFindOptions.vsFindOptionsRegularExpression) != 0 ? Replace : Replace.Replace("$", "$$");
            var section = _buffer.Text.Substring(start, end - start);
            var replaced = regex.Replace(section, replacement);
            if (replaced == section)
                return regex.IsMatch(section);
            _buffer.Replace(start, end, replaced);
            return true;
        }
    }

    internal sealed partial class TextRangeImpl : TextRange
    {
        public TextRangeImpl(EditPoint start, EditPoint end)
        {
            StartPoint = start;
            EndPoint = end;
        }

        public EditPoint StartPoint { get; }
        public EditPoint EndPoint { get; }
    }

    internal sealed partial class TextRangesImpl : TextRanges
    {
        private readonly List<TextRange> _ranges = new List<TextRange>();

        internal void Add(TextRange range) => _ranges.Add(range);
        public int Count => _ranges.Count;
        public TextRange Item(object Index) => _ranges[Convert.ToInt32(Index) - 1];
        public System.Collections.IEnumerator GetEnumerator() => _ranges.GetEnumerator();
    }
}
