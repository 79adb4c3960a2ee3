// Stand-in for Visual Studio: the text of one file as the editor holds it. Line ends are kept as '\n' inside
// (so a line end counts as one character, as in Visual Studio's offsets) and written back in the file's own style.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed class TextBuffer
    {
        private readonly List<WeakReference<PointImpl>> _points = new List<WeakReference<PointImpl>>();
        private string _text;
        private int[] _lineStarts;
        private DateTime _diskTime;

        public TextBuffer(Dte dte, string path)
        {
            Dte = dte;
            Path = path;
            _diskTime = File.Exists(path) ? File.GetLastWriteTimeUtc(path) : DateTime.MinValue;
            var bytes = File.Exists(path) ? File.ReadAllBytes(path) : new byte[0];
            Encoding = DetectEncoding(bytes);
            var raw = Encoding.GetString(bytes);
            if (raw.Length > 0 && raw[0] == '\uFEFF')
                raw = raw.Substring(1);
            Eol = raw.Contains("\r\n") || !raw.Contains("\n") ? "\r\n" : "\n";
            _text = Normalize(raw);
        }

        public Dte Dte { get; }
        public string Path { get; }
        public Encoding Encoding { get; }
        public string Eol { get; }
        public bool Saved { get; set; } = true;
        /// <summary>Grows with every change (the code model reparses when it moved).</summary>
        public int Version { get; private set; }
        public string Text => _text;
        public int Length => _text.Length;
        internal TextDocumentImpl Document { get; set; }

        private static Encoding DetectEncoding(byte[] b)
        {
            if (b.Length >= 2 && b[0] == 0xFF && b[1] == 0xFE) return Encoding.Unicode;
            if (b.Length >= 2 && b[0] == 0xFE && b[1] == 0xFF) return Encoding.BigEndianUnicode;
            if (b.Length >= 3 && b[0] == 0xEF && b[1] == 0xBB && b[2] == 0xBF) return new UTF8Encoding(true);
            return new UTF8Encoding(false);
        }

        public static string Normalize(string s) => s.Replace("\r\n", "\n").Replace('\r', '\n');

        /// <summary>Text between two offsets, with the file's line ends.</summary>
        public string Get(int start, int end)
        {
            if (start > end) { var t = start; start = end; end = t; }
            start = Clamp(start); end = Clamp(end);
            return _text.Substring(start, end - start).Replace("\n", Eol);
        }

        public int Clamp(int offset) => offset < 0 ? 0 : offset > _text.Length ? _text.Length : offset;

        private int[] LineStarts
        {
            get
            {
                if (_lineStarts == null)
                {
                    var starts = new List<int> { 0 };
                    for (var i = 0; i < _text.Length; i++)
                        if (_text[i] == '\n')
                            starts.Add(i + 1);
                    _lineStarts = starts.ToArray();
                }
                return _lineStarts;
            }
        }

        public int LineCount => LineStarts.Length;

        /// <summary>0-based line of an offset.</summary>
        public int LineOf(int offset)
        {
            var i = Array.BinarySearch(LineStarts, Clamp(offset));
            return i >= 0 ? i : ~i - 1;
        }

        public int LineStart(int line) => LineStarts[Math.Max(0, Math.Min(line, LineCount - 1))];

        public int LineLength(int line)
        {
            line = Math.Max(0, Math.Min(line, LineCount - 1));
            var end = line + 1 < LineCount ? LineStarts[line + 1] - 1 : _text.Length;
            return end - LineStarts[line];
        }

        internal void Track(PointImpl point)
        {
            _points.Add(new WeakReference<PointImpl>(point));
            if (_points.Count % 256 == 0)
                _points.RemoveAll(w => !w.TryGetTarget(out _));
        }

        /// <summary>Replaces [start, end) by text; points after the change move with it, points inside go to its start,
        /// the mover goes to the end of the new text.</summary>
        public void Replace(int start, int end, string text, PointImpl mover = null)
        {
            if (start > end) { var t = start; start = end; end = t; }
            start = Clamp(start); end = Clamp(end);
            text = Normalize(text ?? "");
            _text = _text.Substring(0, start) + text + _text.Substring(end);
            _lineStarts = null;
            Version++;
            Saved = false;
            var delta = text.Length - (end - start);
            foreach (var w in _points)
            {
                if (!w.TryGetTarget(out var p) || p == mover) continue;
                if (p.Offset >= end && (end > start || p.Offset > start)) p.Offset += delta;
                else if (p.Offset > start) p.Offset = start;
            }
            if (mover != null) mover.Offset = start + text.Length;
            Dte.Workspace?.BufferChanged(Path, _text.Replace("\n", Eol));
        }

        /// <summary>Takes new text from outside (the workspace wrote the file); points keep their offsets, clamped.</summary>
        public void Reload(string text)
        {
            _text = Normalize(text);
            _lineStarts = null;
            Version++;
            foreach (var w in _points)
                if (w.TryGetTarget(out var p)) p.Offset = Clamp(p.Offset);
            Saved = true;
        }

        /// <summary>Unchanged here while the file changed on disk: takes the file's text (Visual Studio reloads such a file).</summary>
        public void ReloadIfChangedOnDisk()
        {
            if (!Saved || !File.Exists(Path) || File.GetLastWriteTimeUtc(Path) == _diskTime) return;
            _diskTime = File.GetLastWriteTimeUtc(Path);
            var bytes = File.ReadAllBytes(Path);
            var raw = DetectEncoding(bytes).GetString(bytes);
            Reload(raw.Length > 0 && raw[0] == '\uFEFF' ? raw.Substring(1) : raw);
        }

        public void Save(string path = null)
        {
            var content = _text.Replace("\n", Eol);
            var bom = Encoding.GetPreamble();
            using (var fs = File.Create(path ?? Path))
            {
                fs.Write(bom, 0, bom.Length);
                var bytes = Encoding.GetBytes(content);
                fs.Write(bytes, 0, bytes.Length);
            }
            if (path == null || string.Equals(path, Path, StringComparison.OrdinalIgnoreCase))
            {
                Saved = true;
                _diskTime = File.GetLastWriteTimeUtc(Path);
            }
        }
    }
}
