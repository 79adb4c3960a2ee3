// Stand-in for Visual Studio: the code model of C++ files (.cpp, .h, ...): namespaces, classes and structs,
// functions and variables declared at namespace or class level, read from the file's text buffer by a small
// declaration scanner (comments, literals and preprocessor lines skipped; no preprocessing). Start and end
// points are points into that same buffer.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;
using Microsoft.VisualStudio.VCCodeModel;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class CppFileCodeModel : FileCodeModel
    {
        private static readonly string[] Extensions = { ".cpp", ".cxx", ".cc", ".c", ".h", ".hpp", ".hxx", ".inl" };

        private readonly ProjectItemImpl _item;
        private int _version = -1;
        private TextBuffer _bufferSeen;
        private List<CppElement> _elements;

        public CppFileCodeModel(ProjectItemImpl item) => _item = item;

        public static bool IsCpp(string path) => Extensions.Contains(Path.GetExtension(path).ToLowerInvariant());

        internal TextBuffer Buffer => ((Dte)_item.DTE).BufferOf(_item.get_FileNames(0));
        internal ProjectItemImpl Item => _item;

        /// <summary>The top-level elements, read again when the buffer changed.</summary>
        internal List<CppElement> Elements
        {
            get
            {
                var buffer = Buffer;
                if (_elements == null || _version != buffer.Version || !ReferenceEquals(_bufferSeen, buffer))
                {
                    _bufferSeen = buffer;
                    _version = buffer.Version;
                    var tokens = CppTokens.Read(buffer.Text);
                    _elements = new CppScanner(this, tokens).Scope(0, tokens.Count, null);
                }
                return _elements;
            }
        }

        public DTE DTE => _item.DTE;
        public ProjectItem Parent => _item;
        public string Language => CodeModelLanguageConstants.vsCMLanguageVC;
        public CodeElements CodeElements => new CodeElementsImpl(Elements);
    }

    internal struct CppToken
    {
        public string Text;
        public int Start;
        public int End;
        public int Line;
        public bool IsName => char.IsLetter(Text[0]) || Text[0] == '_';
    }

    internal static class CppTokens
    {
        /// <summary>Names, numbers, literals (one token each) and punctuation ("::" and "->" as one token).</summary>
        public static List<CppToken> Read(string s)
        {
            var list = new List<CppToken>();
            int i = 0, line = 0;
            bool lineStart = true;
            while (i < s.Length)
            {
                var c = s[i];
                if (c == '\n') { line++; lineStart = true; i++; continue; }
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '/' && i + 1 < s.Length && s[i + 1] == '/') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < s.Length && s[i + 1] == '*')
                {
                    var end = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    var stop = end < 0 ? s.Length : end + 2;
                    line += s.Substring(i, stop - i).Count(ch => ch == '\n');
                    i = stop;
                    continue;
                }
                // A #include or #define line gives no element here, unlike Visual Studio's C++
                // code model, which lists include statements and macros among a file's code
                // elements.
                if (c == '#' && lineStart)
                {
                    // A preprocessor line, with its continuation lines.
                    while (i < s.Length && s[i] != '\n')
                    {
                        if (s[i] == '\\' && i + 1 < s.Length && s[i + 1] == '\n') { i++; line++; }
                        i++;
                    }
                    continue;
                }
                lineStart = false;
                var start = i;
                if (char.IsLetterOrDigit(c) || c == '_')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                    // A prefixed literal: L"..", u8"..", L'..'.
                    if (i < s.Length && (s[i] == '"' || s[i] == '\'') && (s.Substring(start, i - start) is var p) && (p == "L" || p == "u" || p == "U" || p == "u8"))
                        i = Literal(s, i);
                }
                else if (c == '"' || c == '\'')
                    i = Literal(s, i);
                else if ((c == ':' || c == '-') && i + 1 < s.Length && s[i + 1] == (c == ':' ? ':' : '>'))
                    i += 2;
                else
                    i++;
                list.Add(new CppToken { Text = s.Substring(start, i - start), Start = start, End = i, Line = line });
            }
            return list;
        }

        private static int Literal(string s, int i)
        {
            var quote = s[i++];
            while (i < s.Length && s[i] != quote && s[i] != '\n')
                i += s[i] == '\\' ? 2 : 1;
            return Math.Min(i + 1, s.Length);
        }
    }

    /// <summary>Reads the declarations of one scope (file, namespace body, class body).</summary>
    internal sealed class CppScanner
    {
        private static readonly HashSet<string> AfterParameters = new HashSet<string> { "const", "override", "final", "noexcept", "volatile", "throw", "try", "mutable", "->" };
        private readonly CppFileCodeModel _file;
        private readonly List<CppToken> _t;

        public CppScanner(CppFileCodeModel file, List<CppToken> tokens)
        {
            _file = file;
            _t = tokens;
        }

        private int Match(int open)
        {
            string o = _t[open].Text, c = o == "{" ? "}" : o == "(" ? ")" : o == "[" ? "]" : ">";
            var depth = 0;
            for (var i = open; i < _t.Count; i++)
            {
                if (_t[i].Text == o) depth++;
                else if (_t[i].Text == c && --depth == 0) return i;
            }
            return _t.Count - 1;
        }

        public List<CppElement> Scope(int i, int end, CppElement parent)
        {
            var result = new List<CppElement>();
            while (i < end)
            {
                var t = _t[i].Text;
                if (t == ";" || t == "}") { i++; continue; }
                if ((t == "public" || t == "private" || t == "protected") && i + 1 < end && _t[i + 1].Text == ":") { i += 2; continue; }
                if (t == "namespace")
                {
                    var open = i;
                    while (open < end && _t[open].Text != "{" && _t[open].Text != ";") open++;
                    if (open >= end || _t[open].Text == ";") { i = open + 1; continue; }   // namespace alias
                    var close = Match(open);
                    var name = string.Concat(_t.Skip(i + 1).Take(open - i - 1).Select(x => x.Text));
                    var ns = new CppNamespace(_file, parent, name, _t[i].Start, _t[close].End);
                    ns.ChildList = Scope(open + 1, close, ns);
                    result.Add(ns);
                    i = close + 1;
                    continue;
                }
                if (t == "extern" && i + 2 < end && _t[i + 1].Text.StartsWith("\"") && _t[i + 2].Text == "{")
                {
                    var close = Match(i + 2);
                    result.AddRange(Scope(i + 3, close, parent));
                    i = close + 1;
                    continue;
                }
                i = Declaration(i, end, parent, result);
            }
            return result;
        }

        /// <summary>One declaration from start: a class or struct (with its members), a function (definition or
        /// prototype) or variables. Returns the index after it.</summary>
        private int Declaration(int start, int end, CppElement parent, List<CppElement> result)
        {
            int classKey = -1, paren = -1, j = start;
            bool equals = false;
            if (_t[j].Text == "template" && j + 1 < end && _t[j + 1].Text == "<")
                j = Match(j + 1) + 1;
            for (; j < end; j++)
            {
                var t = _t[j].Text;
                if ((t == "class" || t == "struct" || t == "union" || t == "enum") && classKey < 0 && paren < 0 && !equals)
                    classKey = j;
                else if (t == "=")
                    equals = true;
                else if (t == "(" || t == "[")
                {
                    if (t == "(" && paren < 0 && !equals) paren = j;
                    j = Match(j);
                    // A macro call alone on its line (DECLARE_MESSAGE_MAP(), BEGIN_MESSAGE_MAP(..)) declares nothing here.
                    if (t == "(" && !equals && classKey < 0 && j + 1 < end && _t[j + 1].Line > _t[j].Line && _t[j + 1].IsName && !AfterParameters.Contains(_t[j + 1].Text))
                        return j + 1;
                }
                else if (t == "{")
                {
                    var close = Match(j);
                    if (classKey >= 0 && paren < 0 && !equals)
                    {
                        var kind = _t[classKey].Text == "class" ? vsCMElement.vsCMElementClass
                                 : _t[classKey].Text == "enum" ? vsCMElement.vsCMElementEnum
                                 : _t[classKey].Text == "union" ? vsCMElement.vsCMElementUnion : vsCMElement.vsCMElementStruct;
                        var head = _t.Skip(classKey + 1).Take(j - classKey - 1).TakeWhile(x => x.Text != ":").Where(x => x.IsName && x.Text != "class" && x.Text != "struct").ToList();
                        var endOfDecl = close;
                        while (endOfDecl + 1 < end && _t[endOfDecl].Text != ";") endOfDecl++;
                        // An enum or union becomes a plain CppElement here, not the CodeEnum or
                        // union object Visual Studio gives. An enum's enumerators are never read,
                        // so its Children stay empty, unlike Visual Studio, where the enumerators
                        // are its members.
                        var type = kind == vsCMElement.vsCMElementClass || kind == vsCMElement.vsCMElementStruct
                            ? new CppClass(_file, parent, head.Count > 0 ? head.Last().Text : "", kind, _t[start].Start, _t[endOfDecl].End)
                            : new CppElement(_file, parent, head.Count > 0 ? head.Last().Text : "", kind, _t[start].Start, _t[endOfDecl].End);
                        if (kind != vsCMElement.vsCMElementEnum)
                            type.ChildList = Scope(j + 1, close, type);
                        result.Add(type);
                        return endOfDecl + 1;
                    }
                    if (paren >= 0 && !equals)
                    {
                        result.Add(new CppFunction(_file, parent, NameBefore(start, paren), _t[start].Start, _t[close].End, IsStatic(start, paren)));
                        return close + 1;
                    }
                    j = close;   // a braced initializer
                }
                else if (t == ";")
                {
                    if (classKey >= 0)
                        return j + 1;   // forward declaration
                    if (paren >= 0)
                        result.Add(new CppFunction(_file, parent, NameBefore(start, paren), _t[start].Start, _t[j].End, IsStatic(start, paren)));
                    else
                        foreach (var name in VariableNames(start, j))
                            result.Add(new CppElement(_file, parent, name, vsCMElement.vsCMElementVariable, _t[start].Start, _t[j].End));
                    return j + 1;
                }
                else if (t == "}")
                    return j;
            }
            return end;
        }

        private bool IsStatic(int start, int paren) => _t.Skip(start).Take(paren - start).Any(x => x.Text == "static");

        /// <summary>The (last part of the) name in front of a parameter list; "operator+" for an operator.</summary>
        private string NameBefore(int start, int paren)
        {
            var k = paren - 1;
            while (k > start && !_t[k].IsName) k--;
            if (_t[k].Text == "operator")
                return "operator" + string.Concat(_t.Skip(k + 1).Take(paren - k - 1).Select(x => x.Text));
            return _t[k].Text;
        }

        /// <summary>Each declarator's name: the last name before its "=", "[", "{" or ":" (declarators split at top-level commas).</summary>
        private IEnumerable<string> VariableNames(int start, int semicolon)
        {
            string last = null;
            var done = false;
            for (var j = start; j < semicolon; j++)
            {
                var t = _t[j].Text;
                if (t == ",")
                {
                    if (!done && last != null) yield return last;
                    last = null;
                    done = false;
                }
                else if (t == "(" || t == "[" || t == "{" || t == "<")
                {
                    if (!done && last != null && t != "(" && t != "<") { done = true; yield return last; }
                    j = Match(j);
                }
                else if (!done && (t == "=" || t == ":"))
                {
                    done = true;
                    if (last != null) yield return last;
                }
                else if (!done && _t[j].IsName)
                    last = t;
            }
            if (!done && last != null)
                yield return last;
        }
    }

    internal partial class CppElement : CodeElement
    {
        private readonly PointImpl _start;
        private readonly PointImpl _end;

        public CppElement(CppFileCodeModel file, CppElement parent, string name, vsCMElement kind, int start, int end)
        {
            File = file;
            ParentElement = parent;
            Name = name;
            Kind = kind;
            _start = new PointImpl(file.Buffer, start);
            _end = new PointImpl(file.Buffer, end);
        }

        internal CppFileCodeModel File { get; }
        internal CppElement ParentElement { get; }
        internal List<CppElement> ChildList { get; set; } = new List<CppElement>();

        public DTE DTE => File.DTE;
        public string Name { get; set; }
        public vsCMElement Kind { get; }
        public string FullName => ParentElement == null ? Name : ParentElement.FullName + "::" + Name;
        public ProjectItem ProjectItem => File.Item;
        public vsCMInfoLocation InfoLocation => vsCMInfoLocation.vsCMInfoLocationProject;
        public string Language => CodeModelLanguageConstants.vsCMLanguageVC;
        public bool IsCodeType => Kind == vsCMElement.vsCMElementClass || Kind == vsCMElement.vsCMElementStruct || Kind == vsCMElement.vsCMElementEnum;
        public TextPoint StartPoint => _start;
        public TextPoint EndPoint => _end;
        public CodeElements Children => new CodeElementsImpl(ChildList);
        public CodeElements Collection => new CodeElementsImpl(ParentElement?.ChildList ?? File.Elements);

        /// <summary>A namespace's members (VCCodeNamespace).</summary>
        public CodeElements Members => Children;
    }

    internal sealed class CppNamespace : CppElement, VCCodeNamespace
    {
        public CppNamespace(CppFileCodeModel file, CppElement parent, string name, int start, int end)
            : base(file, parent, name, vsCMElement.vsCMElementNamespace, start, end) { }
    }

    /// <summary>A function (VCCodeFunction is also a CodeFunction); shared when declared static.</summary>
    internal sealed partial class CppFunction : CppElement, CodeFunction
    {
        public CppFunction(CppFileCodeModel file, CppElement parent, string name, int start, int end, bool isStatic)
            : base(file, parent, name, vsCMElement.vsCMElementFunction, start, end) => IsShared = isStatic;

        public bool IsShared { get; set; }
    }

    internal sealed class CppClass : CppElement, VCCodeClass
    {
        public CppClass(CppFileCodeModel file, CppElement parent, string name, vsCMElement kind, int start, int end)
            : base(file, parent, name, kind, start, end) { }
    }
}
