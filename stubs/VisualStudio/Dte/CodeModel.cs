// Stand-in for Visual Studio: the code model of C# and VB files, read from Roslyn syntax trees of the file's text
// buffer; start and end points are points into that same buffer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;
using Microsoft.CodeAnalysis;
using CS = Microsoft.CodeAnalysis.CSharp.Syntax;
using VB = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace Microsoft.VisualStudio.StandIn
{
    internal static class CodeModelBuilder
    {
        /// <summary>The code model language of a file, null when it has none here.</summary>
        public static string LanguageOf(string path)
        {
            switch (Path.GetExtension(path).ToLowerInvariant())
            {
                case ".cs": return CodeModelLanguageConstants.vsCMLanguageCSharp;
                case ".vb": return CodeModelLanguageConstants.vsCMLanguageVB;
                default: return null;
            }
        }

        public static SyntaxTree Parse(string path, string text)
            => LanguageOf(path) == CodeModelLanguageConstants.vsCMLanguageVB
                ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(text, path: path)
                : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(text, path: path);

        /// <summary>The elements declared directly in a node (namespace, type, file).</summary>
        public static List<CodeElementImpl> ElementsOf(FileCodeModelImpl file, CodeElementImpl parent, SyntaxNode node)
        {
            var result = new List<CodeElementImpl>();
            foreach (var child in node.ChildNodes())
                Add(file, parent, child, result);
            return result;
        }

        private static void Add(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, List<CodeElementImpl> result)
        {
            switch (n)
            {
                // C#
                case CS.BaseNamespaceDeclarationSyntax ns:
                    result.Add(new CodeNamespaceImpl(f, parent, n, ns.Name.ToString()));
                    break;
                case CS.UsingDirectiveSyntax u:
                    result.Add(new CodeImportImpl(f, parent, n, u.Name?.ToString() ?? u.NamespaceOrType.ToString(), u.Alias?.Name.ToString()));
                    break;
                case CS.ClassDeclarationSyntax c:
                    result.Add(new CodeClassImpl(f, parent, n, c.Identifier.Text, vsCMElement.vsCMElementClass));
                    break;
                // Structures, interfaces, enums and delegates become plain CodeOtherImpl elements
                // here, which do not implement CodeStruct, CodeInterface, CodeEnum or
                // CodeDelegate, so a cast to those fails. Visual Studio's elements of these kinds
                // implement them.
                case CS.StructDeclarationSyntax s:
                    result.Add(new CodeOtherImpl(f, parent, n, s.Identifier.Text, vsCMElement.vsCMElementStruct));
                    break;
                case CS.InterfaceDeclarationSyntax i:
                    result.Add(new CodeOtherImpl(f, parent, n, i.Identifier.Text, vsCMElement.vsCMElementInterface));
                    break;
                case CS.EnumDeclarationSyntax e:
                    result.Add(new CodeOtherImpl(f, parent, n, e.Identifier.Text, vsCMElement.vsCMElementEnum));
                    break;
                case CS.DelegateDeclarationSyntax d:
                    result.Add(new CodeOtherImpl(f, parent, n, d.Identifier.Text, vsCMElement.vsCMElementDelegate));
                    break;
                case CS.MethodDeclarationSyntax m:
                    result.Add(new CodeFunctionImpl(f, parent, n, m.Identifier.Text));
                    break;
                case CS.ConstructorDeclarationSyntax c:
                    result.Add(new CodeFunctionImpl(f, parent, n, c.Identifier.Text));
                    break;
                case CS.DestructorDeclarationSyntax d:
                    result.Add(new CodeFunctionImpl(f, parent, n, "~" + d.Identifier.Text));
                    break;
                case CS.OperatorDeclarationSyntax o:
                    result.Add(new CodeFunctionImpl(f, parent, n, "operator " + o.OperatorToken.Text));
                    break;
                // Properties and events become plain elements here, not CodeProperty or CodeEvent
                // as in Visual Studio, so their accessors and types cannot be reached through
                // those interfaces.
                case CS.PropertyDeclarationSyntax p:
                    result.Add(new CodeOtherImpl(f, parent, n, p.Identifier.Text, vsCMElement.vsCMElementProperty));
                    break;
                case CS.EventDeclarationSyntax e:
                    result.Add(new CodeOtherImpl(f, parent, n, e.Identifier.Text, vsCMElement.vsCMElementEvent));
                    break;
                case CS.EventFieldDeclarationSyntax ef:
                    foreach (var v in ef.Declaration.Variables)
                        result.Add(new CodeOtherImpl(f, parent, v, v.Identifier.Text, vsCMElement.vsCMElementEvent));
                    break;
                case CS.FieldDeclarationSyntax fd:
                    // A field declaring one variable spans the whole declaration, modifiers and type included.
                    foreach (var v in fd.Declaration.Variables)
                        result.Add(new CodeVariableImpl(f, parent, fd.Declaration.Variables.Count == 1 ? fd : (SyntaxNode)v, v.Identifier.Text, fd.Declaration.Type.ToString(), fd));
                    break;
                case CS.EnumMemberDeclarationSyntax em:
                    result.Add(new CodeVariableImpl(f, parent, n, em.Identifier.Text, parent?.Name, n));
                    break;
                case CS.AttributeListSyntax al when al.Target != null && parent == null:
                    foreach (var a in al.Attributes)
                        result.Add(new CodeAttributeImpl(f, parent, a, a.Name.ToString()));
                    break;
                // VB
                case VB.NamespaceBlockSyntax ns:
                    result.Add(new CodeNamespaceImpl(f, parent, n, ns.NamespaceStatement.Name.ToString()));
                    break;
                case VB.ImportsStatementSyntax imports:
                    foreach (var clause in imports.ImportsClauses.OfType<VB.SimpleImportsClauseSyntax>())
                        result.Add(new CodeImportImpl(f, parent, imports, clause.Name.ToString(), clause.Alias?.Identifier.Text));
                    break;
                case VB.ClassBlockSyntax c:
                    result.Add(new CodeClassImpl(f, parent, n, c.ClassStatement.Identifier.Text, vsCMElement.vsCMElementClass));
                    break;
                case VB.ModuleBlockSyntax m:
                    result.Add(new CodeClassImpl(f, parent, n, m.ModuleStatement.Identifier.Text, vsCMElement.vsCMElementModule));
                    break;
                case VB.StructureBlockSyntax s:
                    result.Add(new CodeOtherImpl(f, parent, n, s.StructureStatement.Identifier.Text, vsCMElement.vsCMElementStruct));
                    break;
                case VB.InterfaceBlockSyntax i:
                    result.Add(new CodeOtherImpl(f, parent, n, i.InterfaceStatement.Identifier.Text, vsCMElement.vsCMElementInterface));
                    break;
                case VB.EnumBlockSyntax e:
                    result.Add(new CodeOtherImpl(f, parent, n, e.EnumStatement.Identifier.Text, vsCMElement.vsCMElementEnum));
                    break;
                case VB.DelegateStatementSyntax d:
                    result.Add(new CodeOtherImpl(f, parent, n, d.Identifier.Text, vsCMElement.vsCMElementDelegate));
                    break;
                case VB.MethodBlockSyntax m:
                    result.Add(new CodeFunctionImpl(f, parent, n, m.SubOrFunctionStatement.Identifier.Text));
                    break;
                case VB.ConstructorBlockSyntax _:
                    result.Add(new CodeFunctionImpl(f, parent, n, "New"));
                    break;
                case VB.OperatorBlockSyntax o:
                    result.Add(new CodeFunctionImpl(f, parent, n, o.OperatorStatement.OperatorToken.Text));
                    break;
                case VB.MethodStatementSyntax ms:
                    result.Add(new CodeFunctionImpl(f, parent, n, ms.Identifier.Text));
                    break;
                case VB.DeclareStatementSyntax ds:
                    result.Add(new CodeFunctionImpl(f, parent, n, ds.Identifier.Text));
                    break;
                case VB.PropertyBlockSyntax p:
                    result.Add(new CodeOtherImpl(f, parent, n, p.PropertyStatement.Identifier.Text, vsCMElement.vsCMElementProperty));
                    break;
                case VB.PropertyStatementSyntax ps:
                    result.Add(new CodeOtherImpl(f, parent, n, ps.Identifier.Text, vsCMElement.vsCMElementProperty));
                    break;
                case VB.EventBlockSyntax eb:
                    result.Add(new CodeOtherImpl(f, parent, n, eb.EventStatement.Identifier.Text, vsCMElement.vsCMElementEvent));
                    break;
                case VB.EventStatementSyntax es:
                    result.Add(new CodeOtherImpl(f, parent, n, es.Identifier.Text, vsCMElement.vsCMElementEvent));
                    break;
                case VB.FieldDeclarationSyntax fd:
                    foreach (var d in fd.Declarators)
                        foreach (var name in d.Names)
                            result.Add(new CodeVariableImpl(f, parent, fd.Declarators.Count == 1 && d.Names.Count == 1 ? fd : (SyntaxNode)name, name.Identifier.Text,
                                (d.AsClause as VB.SimpleAsClauseSyntax)?.Type.ToString() ?? (d.AsClause as VB.AsNewClauseSyntax)?.NewExpression.ToString().Substring(3).Trim() ?? "Object", fd));
                    break;
                case VB.EnumMemberDeclarationSyntax em:
                    result.Add(new CodeVariableImpl(f, parent, n, em.Identifier.Text, parent?.Name, n));
                    break;
                case VB.InheritsStatementSyntax inh:
                    result.Add(new CodeOtherImpl(f, parent, n, inh.Types.First().ToString(), vsCMElement.vsCMElementInheritsStmt));
                    break;
                case VB.ImplementsStatementSyntax imp:
                    result.Add(new CodeOtherImpl(f, parent, n, imp.Types.First().ToString(), vsCMElement.vsCMElementImplementsStmt));
                    break;
                case VB.AttributesStatementSyntax ats when parent == null:
                    foreach (var a in ats.AttributeLists.SelectMany(l => l.Attributes))
                        result.Add(new CodeAttributeImpl(f, parent, a, a.Name.ToString()));
                    break;
            }
        }

        /// <summary>The attributes written on a declaration.</summary>
        public static IEnumerable<SyntaxNode> AttributesOf(SyntaxNode n)
        {
            var target = n is VB.MethodBlockBaseSyntax mb ? mb.BlockStatement
                         : n is VB.TypeBlockSyntax tb ? tb.BlockStatement
                         : n is VB.PropertyBlockSyntax pb ? pb.PropertyStatement
                         : n is VB.EventBlockSyntax eb ? eb.EventStatement
                         : n is VB.ModifiedIdentifierSyntax mi ? mi.Parent?.Parent
                         : n is CS.VariableDeclaratorSyntax v ? v.Parent?.Parent
                         : n;
            return target.ChildNodes().Where(c => c is CS.AttributeListSyntax || c is VB.AttributeListSyntax)
                .SelectMany(l => l.ChildNodes().Where(a => a is CS.AttributeSyntax || a is VB.AttributeSyntax));
        }
    }

    internal sealed partial class FileCodeModelImpl : EnvDTE80.FileCodeModel2
    {
        private readonly ProjectItemImpl _item;
        private int _version = -1;
        private List<CodeElementImpl> _elements;

        public FileCodeModelImpl(ProjectItemImpl item)
        {
            _item = item;
        }

        internal TextBuffer Buffer => ((Dte)_item.DTE).BufferOf(_item.get_FileNames(0));
        internal ProjectItemImpl Item => _item;
        internal SyntaxNode Root { get; private set; }

        /// <summary>The top-level elements, read again when the buffer changed.</summary>
        internal List<CodeElementImpl> Elements
        {
            get
            {
                var buffer = Buffer;
                if (_elements == null || _version != buffer.Version || !ReferenceEquals(_bufferSeen, buffer))
                {
                    _bufferSeen = buffer;
                    _version = buffer.Version;
                    Root = CodeModelBuilder.Parse(buffer.Path, buffer.Text).GetRoot();
                    _elements = CodeModelBuilder.ElementsOf(this, null, Root);
                }
                return _elements;
            }
        }

        private TextBuffer _bufferSeen;

        public DTE DTE => _item.DTE;
        public ProjectItem Parent => _item;
        public string Language => CodeModelLanguageConstants.vsCMLanguageCSharp == CodeModelBuilder.LanguageOf(_item.get_FileNames(0))
            ? CodeModelLanguageConstants.vsCMLanguageCSharp : CodeModelLanguageConstants.vsCMLanguageVB;
        public CodeElements CodeElements => new CodeElementsImpl(Elements);

        /// <summary>The innermost element of the kind that holds the point.</summary>
        public CodeElement CodeElementFromPoint(TextPoint Point, vsCMElement Scope)
        {
            var offset = PointImpl.OffsetOf(Point);
            CodeElementImpl found = null;
            IEnumerable<CodeElementImpl> level = Elements;
            while (level != null)
            {
                var hit = level.FirstOrDefault(e => e.Node.SpanStart <= offset && offset <= e.Node.Span.End);
                if (hit == null)
                    break;
                if (hit.Kind == Scope)
                    found = hit;
                level = hit.ChildElements;
            }
            return found ?? throw new System.Runtime.InteropServices.COMException("No element of that kind at the point.", unchecked((int)0x80004005));
        }
    }

    /// <summary>The code model of a project: the top-level elements of all its C# or VB files, or of its C++ files.</summary>
    internal sealed partial class ProjectCodeModel : CodeModel
    {
        private readonly ProjectImpl _project;
        public ProjectCodeModel(ProjectImpl project) => _project = project;

        public DTE DTE => _project.DTE;
        public EnvDTE.Project Parent => _project;
        public string Language => _project.Language;

        internal IEnumerable<FileCodeModelImpl> Files
            => _project.AllItems().Where(i => i.Entry?.Type == "Compile").Select(i => i.FileCodeModel).OfType<FileCodeModelImpl>();

        public CodeElements CodeElements => new CodeElementsImpl(Files.SelectMany(f => f.Elements).Cast<CodeElement>()
            .Concat(_project.AllItems().Select(i => i.FileCodeModel).OfType<CppFileCodeModel>().SelectMany(f => f.Elements)));
    }

    internal sealed partial class CodeElementsImpl : CodeElements
    {
        private readonly IList<CodeElement> _list;
        public CodeElementsImpl(IEnumerable<CodeElement> list) => _list = list.ToList();

        public int Count => _list.Count;
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
        public CodeElement Item(object index)
            => index is string s ? _list.FirstOrDefault(e => e.Name == s) ?? throw new ArgumentException("No element " + s) : _list[Convert.ToInt32(index) - 1];
    }

    internal abstract partial class CodeElementImpl : CodeElement
    {
        private readonly PointImpl _start;
        private readonly PointImpl _end;
        private List<CodeElementImpl> _children;

        protected CodeElementImpl(FileCodeModelImpl file, CodeElementImpl parent, SyntaxNode node, string name, vsCMElement kind)
        {
            File = file;
            ParentElement = parent;
            Node = node;
            Name = name;
            Kind = kind;
            var attributeEnd = node.ChildNodes().Where(c => c is CS.AttributeListSyntax || c is VB.AttributeListSyntax).Select(c => c.Span.End).DefaultIfEmpty(-1).Max();
            var start = attributeEnd < 0 ? node.SpanStart : node.FindToken(attributeEnd).GetNextToken().SpanStart;
            if (node is VB.TypeBlockSyntax tb)
                start = StartAfterAttributes(tb.BlockStatement, node.SpanStart);
            else if (node is VB.MethodBlockBaseSyntax mb)
                start = StartAfterAttributes(mb.BlockStatement, node.SpanStart);
            else if (node is VB.PropertyBlockSyntax pb)
                start = StartAfterAttributes(pb.PropertyStatement, node.SpanStart);
            _start = new PointImpl(file.Buffer, start);
            _end = new PointImpl(file.Buffer, node.Span.End);
        }

        private static int StartAfterAttributes(SyntaxNode statement, int fallback)
        {
            var lists = statement.ChildNodes().OfType<VB.AttributeListSyntax>().ToList();
            return lists.Count == 0 ? fallback : lists.Last().GetLastToken().GetNextToken().SpanStart;
        }

        internal FileCodeModelImpl File { get; }
        internal CodeElementImpl ParentElement { get; }
        internal SyntaxNode Node { get; }
        internal TextBuffer Buffer => File.Buffer;
        internal bool IsVB => Node.Language == LanguageNames.VisualBasic;

        internal List<CodeElementImpl> ChildElements
            => _children ?? (_children = CodeModelBuilder.ElementsOf(File, this, Node)
                   .Concat(CodeModelBuilder.AttributesOf(Node).Select(a => (CodeElementImpl)new CodeAttributeImpl(File, this, a, NameOfAttribute(a)))).ToList());

        private static string NameOfAttribute(SyntaxNode a) => a is CS.AttributeSyntax c ? c.Name.ToString() : ((VB.AttributeSyntax)a).Name.ToString();

        public DTE DTE => File.DTE;
        /// <summary>
        /// Setting Name changes only this object, and the next parse of a changed buffer builds new
        /// elements with the name as written. In Visual Studio, setting a class's or function's
        /// Name renames it in the source.
        /// </summary>
        public string Name { get; set; }
        public vsCMElement Kind { get; }
        public ProjectItem ProjectItem => File.Item;
        /// <summary>
        /// This is always the project location here, even for a base type named from a referenced
        /// assembly. Visual Studio reports vsCMInfoLocationExternal for types that come from
        /// referenced assemblies.
        /// </summary>
        public vsCMInfoLocation InfoLocation => vsCMInfoLocation.vsCMInfoLocationProject;
        public string Language => File.Language;
        public bool IsCodeType => Kind == vsCMElement.vsCMElementClass || Kind == vsCMElement.vsCMElementModule || Kind == vsCMElement.vsCMElementStruct
                                  || Kind == vsCMElement.vsCMElementInterface || Kind == vsCMElement.vsCMElementEnum || Kind == vsCMElement.vsCMElementDelegate;
        public TextPoint StartPoint => _start;
        public TextPoint EndPoint => _end;
        public CodeElements Children => new CodeElementsImpl(ChildElements);
        public CodeElements Collection => new CodeElementsImpl(ParentElement?.ChildElements ?? File.Elements);

        /// <summary>Dotted name from the namespaces and types around it (VB adds the project's root namespace).</summary>
        public virtual string FullName
        {
            get
            {
                if (ParentElement != null)
                    return ParentElement.FullName + "." + Name;
                if (IsVB && (IsCodeType || Kind == vsCMElement.vsCMElementNamespace))
                {
                    var root = File.Item.ContainingProject.Properties.Item("RootNamespace").Value as string;
                    if (!string.IsNullOrEmpty(root) && !Name.StartsWith("Global.", StringComparison.OrdinalIgnoreCase))
                        return root + "." + Name;
                }
                return Name.StartsWith("Global.", StringComparison.OrdinalIgnoreCase) ? Name.Substring(7) : Name;
            }
        }

        public TextPoint GetStartPoint(vsCMPart Part = vsCMPart.vsCMPartWholeWithAttributes)
        {
            switch (Part)
            {
                case vsCMPart.vsCMPartWholeWithAttributes:
                case vsCMPart.vsCMPartAttributes:
                case vsCMPart.vsCMPartAttributesWithDelimiter:
                    return new PointImpl(Buffer, Node.SpanStart);
                case vsCMPart.vsCMPartBody:
                case vsCMPart.vsCMPartNavigate:
                    return new PointImpl(Buffer, BodyStart(false));
                case vsCMPart.vsCMPartBodyWithDelimiter:
                    return new PointImpl(Buffer, BodyStart(true));
                case vsCMPart.vsCMPartName:
                    return new PointImpl(Buffer, NameToken.SpanStart);
                default:
                    return new PointImpl(Buffer, _start.Offset);
            }
        }

        public TextPoint GetEndPoint(vsCMPart Part = vsCMPart.vsCMPartWholeWithAttributes)
        {
            switch (Part)
            {
                case vsCMPart.vsCMPartBody:
                    return new PointImpl(Buffer, BodyEnd(false));
                case vsCMPart.vsCMPartBodyWithDelimiter:
                    return new PointImpl(Buffer, BodyEnd(true));
                case vsCMPart.vsCMPartName:
                    return new PointImpl(Buffer, NameToken.Span.End);
                case vsCMPart.vsCMPartHeader:
                    return new PointImpl(Buffer, BodyStart(true));
                default:
                    return new PointImpl(Buffer, _end.Offset);
            }
        }

        private SyntaxToken NameToken
            => Node.DescendantTokens().FirstOrDefault(t => t.ValueText == Name.Split('.').Last() && (t.IsKind(Microsoft.CodeAnalysis.CSharp.SyntaxKind.IdentifierToken) || t.IsKind(Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.IdentifierToken)));

        /// <summary>The body's start: after the opening brace (C#) or the block's first statement (VB), at the start of the next line.</summary>
        private int BodyStart(bool withDelimiter)
        {
            int afterHeader;
            var open = Node.ChildTokens().FirstOrDefault(t => t.IsKind(Microsoft.CodeAnalysis.CSharp.SyntaxKind.OpenBraceToken));
            if (Node is CS.BaseMethodDeclarationSyntax m && m.Body != null)
                open = m.Body.OpenBraceToken;
            else if (Node is CS.AccessorDeclarationSyntax a && a.Body != null)
                open = a.Body.OpenBraceToken;
            if (open.RawKind != 0)
            {
                if (withDelimiter)
                    return open.SpanStart;
                afterHeader = open.Span.End;
            }
            else
            {
                var first = Node.ChildNodes().FirstOrDefault();
                if (Node is CS.FileScopedNamespaceDeclarationSyntax fs)
                    afterHeader = fs.SemicolonToken.Span.End;
                else if (IsVB && first != null)
                    afterHeader = first.Span.End;
                else
                    return _start.Offset;
                if (withDelimiter)
                    return afterHeader;
            }
            var line = Buffer.LineOf(afterHeader);
            return line + 1 < Buffer.LineCount ? Buffer.LineStart(line + 1) : afterHeader;
        }

        /// <summary>The body's end: the start of the line that holds the closing brace or End statement.</summary>
        private int BodyEnd(bool withDelimiter)
        {
            var last = Node.GetLastToken();
            int close;
            if (IsVB)
            {
                var endStatement = Node.ChildNodes().LastOrDefault();
                close = endStatement != null && endStatement != Node.ChildNodes().FirstOrDefault() ? endStatement.SpanStart : last.SpanStart;
            }
            else
            {
                var brace = last.IsKind(Microsoft.CodeAnalysis.CSharp.SyntaxKind.CloseBraceToken) ? last : last.GetPreviousToken();
                close = brace.SpanStart;
            }
            if (withDelimiter)
                return _end.Offset;
            var lineStart = Buffer.LineStart(Buffer.LineOf(close));
            return Buffer.Text.Substring(lineStart, close - lineStart).Trim().Length == 0 ? lineStart : close;
        }

        public object ExtenderNames => new string[0];
    }

    internal sealed partial class CodeNamespaceImpl : CodeElementImpl, CodeNamespace
    {
        public CodeNamespaceImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name)
            : base(f, parent, n, name, vsCMElement.vsCMElementNamespace) { }

        public CodeElements Members => new CodeElementsImpl(ChildElements.Where(e => !(e is CodeAttributeImpl)));
        public object Parent => (object)ParentElement ?? File;
    }

    internal sealed partial class CodeClassImpl : CodeElementImpl, CodeClass, EnvDTE80.CodeClass2
    {
        public CodeClassImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name, vsCMElement kind)
            : base(f, parent, n, name, kind) { }

        public CodeElements Members => new CodeElementsImpl(ChildElements.Where(e => !(e is CodeAttributeImpl) && e.Kind != vsCMElement.vsCMElementInheritsStmt && e.Kind != vsCMElement.vsCMElementImplementsStmt));
        public CodeElements Attributes => new CodeElementsImpl(ChildElements.OfType<CodeAttributeImpl>());
        public object Parent => (object)ParentElement ?? File;
        public CodeNamespace Namespace => ParentElement as CodeNamespace;

        /// <summary>Every declaration of this class in the project (partial classes).</summary>
        public CodeElements Parts
        {
            get
            {
                var fullName = FullName;
                var parts = new List<CodeElement>();
                void Walk(IEnumerable<CodeElementImpl> level)
                {
                    foreach (var e in level)
                    {
                        if (e is CodeClassImpl c && c.FullName == fullName)
                            parts.Add(c);
                        if (e is CodeNamespaceImpl || e is CodeClassImpl)
                            Walk(e.ChildElements);
                    }
                }
                if (File.Item.ContainingProject.CodeModel is ProjectCodeModel pcm)
                    foreach (var fcm in pcm.Files)
                        Walk(fcm.Elements);
                if (parts.Count == 0)
                    parts.Add(this);
                return new CodeElementsImpl(parts);
            }
        }

        /// <summary>
        /// Every type in the base list counts, interfaces included, so Bases here also lists
        /// implemented interfaces. Visual Studio's C# code model keeps the base class in Bases and
        /// the interfaces in ImplementedInterfaces.
        /// </summary>
        private IEnumerable<string> OwnBaseNames
        {
            get
            {
                if (Node is CS.TypeDeclarationSyntax t && t.BaseList != null)
                    return t.BaseList.Types.Select(b => b.Type.ToString());
                if (Node is VB.TypeBlockSyntax vb)
                    return vb.Inherits.SelectMany(i => i.Types).Select(x => x.ToString());
                return Enumerable.Empty<string>();
            }
        }

        /// <summary>The base types written on any part of the class.</summary>
        public CodeElements Bases
            => new CodeElementsImpl(Parts.OfType<CodeClassImpl>().SelectMany(p => p.OwnBaseNames).Distinct()
                .Select(b => (CodeElement)new CodeTypeNameImpl(File, this, b)));

        /// <summary>
        /// Only the base names written on the class's parts are compared, ignoring case and
        /// anything from the first parenthesis or angle bracket on. A written Bar also matches any
        /// full name ending in .Bar. Visual Studio resolves the types and also counts indirect
        /// bases, whereas a base of a base gives false here.
        /// </summary>
        public bool get_IsDerivedFrom(string FullName)
        {
            foreach (CodeElement b in Bases)
            {
                var name = b.FullName.Split('(', '<')[0];
                if (name.StartsWith("Global.", StringComparison.OrdinalIgnoreCase))
                    name = name.Substring(7);
                if (string.Equals(name, FullName, StringComparison.OrdinalIgnoreCase)
                    || FullName.EndsWith("." + name, StringComparison.OrdinalIgnoreCase))
                    return true;
            }
            return false;
        }
    }

    internal sealed partial class CodeFunctionImpl : CodeElementImpl, CodeFunction
    {
        public CodeFunctionImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name)
            : base(f, parent, n, name, vsCMElement.vsCMElementFunction) { }

        public object Parent => ParentElement;

        public bool IsShared
        {
            get => Node.DescendantTokens().TakeWhile(t => !t.IsKind(Microsoft.CodeAnalysis.CSharp.SyntaxKind.OpenParenToken) && !t.IsKind(Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.OpenParenToken))
                .Any(t => t.IsKind(Microsoft.CodeAnalysis.CSharp.SyntaxKind.StaticKeyword) || t.IsKind(Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.SharedKeyword))
                || ParentElement?.Kind == vsCMElement.vsCMElementModule;
            // Setting IsShared throws here; Visual Studio adds or removes the static or Shared
            // modifier in the source.
            set => throw new NotImplementedException();
        }

        public CodeElements Parameters
        {
            get
            {
                var list = Node.DescendantNodes().FirstOrDefault(x => x is CS.ParameterListSyntax || x is VB.ParameterListSyntax);
                var ps = list?.ChildNodes().Where(x => x is CS.ParameterSyntax || x is VB.ParameterSyntax)
                    .Select(x => (CodeElement)new CodeParameterImpl(File, this, x, x is CS.ParameterSyntax c ? c.Identifier.Text : ((VB.ParameterSyntax)x).Identifier.Identifier.Text))
                    ?? Enumerable.Empty<CodeElement>();
                return new CodeElementsImpl(ps);
            }
        }
    }

    internal sealed partial class CodeVariableImpl : CodeElementImpl, CodeVariable
    {
        private readonly string _type;
        private readonly SyntaxNode _declaration;

        public CodeVariableImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name, string type, SyntaxNode declaration)
            : base(f, parent, n, name, vsCMElement.vsCMElementVariable)
        {
            _type = type;
            _declaration = declaration;
        }

        public object Parent => ParentElement;
        /// <summary>
        /// The type is only the declared text (Object for a VB field without an As clause), and
        /// setting it throws. Visual Studio rewrites the declaration when Type is set.
        /// </summary>
        public CodeTypeRef Type { get => new CodeTypeRefImpl(_type); set => throw new NotImplementedException(); }
    }

    internal sealed partial class CodeParameterImpl : CodeElementImpl, CodeParameter
    {
        public CodeParameterImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name)
            : base(f, parent, n, name, vsCMElement.vsCMElementParameter) { }

        public CodeElement Parent => ParentElement;
        public CodeTypeRef Type
        {
            // Setting a parameter's Type throws here; Visual Studio rewrites it in the source.
            get => new CodeTypeRefImpl(Node is CS.ParameterSyntax c ? c.Type?.ToString() : ((Node as VB.ParameterSyntax)?.AsClause as VB.SimpleAsClauseSyntax)?.Type.ToString() ?? "Object");
            set => throw new NotImplementedException();
        }
    }

    internal sealed partial class CodeAttributeImpl : CodeElementImpl, CodeAttribute
    {
        public CodeAttributeImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name)
            : base(f, parent, n, name, vsCMElement.vsCMElementAttribute) { }

        public object Parent => (object)ParentElement ?? File;
        public override string FullName => Name;

        private IEnumerable<SyntaxNode> Arguments
            => Node.DescendantNodes().Where(x => x is CS.AttributeArgumentSyntax || (x is VB.ArgumentSyntax && x.Parent?.Parent == Node));

        public string Value
        {
            get => string.Join(", ", Arguments.Select(a => a.ToString()));
            // Setting Value throws here; Visual Studio rewrites the attribute's arguments in the
            // source.
            set => throw new NotImplementedException();
        }

        /// <summary>Children of an attribute are its arguments (Name, Value).</summary>
        public new CodeElements Children
            => new CodeElementsImpl(Arguments.Select(a => (CodeElement)new CodeAttributeArgumentImpl(File, this, a)));
    }

    internal sealed partial class CodeAttributeArgumentImpl : CodeElementImpl, EnvDTE80.CodeAttributeArgument
    {
        public CodeAttributeArgumentImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n)
            : base(f, parent, n, ArgumentName(n), vsCMElement.vsCMElementOther) { }

        private static string ArgumentName(SyntaxNode n)
            => n is CS.AttributeArgumentSyntax c ? (c.NameEquals?.Name.ToString() ?? c.NameColon?.Name.ToString() ?? "")
               : (n as VB.SimpleArgumentSyntax)?.NameColonEquals?.Name.ToString() ?? "";

        public string Value
        {
            get => Node is CS.AttributeArgumentSyntax c ? c.Expression.ToString() : ((VB.SimpleArgumentSyntax)Node).Expression.ToString();
            // Setting an argument's Value throws here; Visual Studio replaces the argument's
            // expression in the source.
            set => throw new NotImplementedException();
        }
    }

    internal sealed partial class CodeImportImpl : CodeElementImpl, EnvDTE80.CodeImport
    {
        public CodeImportImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string ns, string alias)
            : base(f, parent, n, ns, vsCMElement.vsCMElementImportStmt)
        {
            Namespace = ns;
            Alias = alias ?? "";
        }

        public object Parent => (object)ParentElement ?? File;
        public string Namespace { get; set; }
        public string Alias { get; set; }
    }

    /// <summary>Elements the code only looks at as CodeElement (structures, interfaces, enums, properties, events, Inherits).</summary>
    internal sealed partial class CodeOtherImpl : CodeElementImpl
    {
        public CodeOtherImpl(FileCodeModelImpl f, CodeElementImpl parent, SyntaxNode n, string name, vsCMElement kind)
            : base(f, parent, n, name, kind) { }
    }

    /// <summary>A base type named on a class.</summary>
    internal sealed partial class CodeTypeNameImpl : CodeElementImpl
    {
        /// <summary>
        /// The element reuses the owning class's syntax node, so its points and Children are those
        /// of that class, and its Kind is Class even for an interface. Visual Studio gives the base
        /// type's own element instead.
        /// </summary>
        public CodeTypeNameImpl(FileCodeModelImpl f, CodeElementImpl owner, string name)
            : base(f, null, owner.Node, name, vsCMElement.vsCMElementClass) { }

        public override string FullName => Name.StartsWith("Global.", StringComparison.OrdinalIgnoreCase) ? Name.Substring(7) : Name;
    }

    internal sealed partial class CodeTypeRefImpl : CodeTypeRef
    {
        public CodeTypeRefImpl(string type) => AsString = type ?? "";
        public string AsString { get; }
        /// <summary>
        /// AsFullName repeats the text as written, such as int. Visual Studio's C# code model gives
        /// the full type name there, such as System.Int32.
        /// </summary>
        public string AsFullName => AsString;
    }
}
