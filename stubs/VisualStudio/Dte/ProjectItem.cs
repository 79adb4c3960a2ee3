// Stand-in for Visual Studio: the items of a project (files, folders, projects of a solution folder), added,
// removed and deleted through the project file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;
using VSLangProj;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class ProjectItemsImpl : ProjectItems
    {
        private readonly ProjectImpl _project;
        private readonly ProjectItemImpl _parent;

        public ProjectItemsImpl(ProjectImpl project, ProjectItemImpl parent)
        {
            _project = project;
            _parent = parent;
        }

        private List<ProjectItemImpl> List => _project.ProjectItemsOf(_parent).ToList();

        public DTE DTE => _project.DTE;
        public object Parent => (object)_parent ?? _project;
        public Project ContainingProject => _project;
        public string Kind => Constants.vsProjectItemsKindMisc;
        public int Count => List.Count;
        public IEnumerator GetEnumerator() => List.GetEnumerator();

        /// <summary>By 1-based index or by name.</summary>
        public ProjectItem Item(object index)
            => index is string s ? List.FirstOrDefault(i => string.Equals(i.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("No item " + s)
                                 : List[Convert.ToInt32(index) - 1];

        /// <summary>Adds a file to the project; under a file it depends upon that file.</summary>
        public ProjectItem AddFromFile(string FileName)
        {
            if (_project.IsFolder)
            {
                var full = Path.GetFullPath(FileName);
                ((Dte)_project.DTE).SolutionImpl.AddSolutionItem(_project, full);
                return _project.AllItems().First(i => string.Equals(i.FullPath, full, StringComparison.OrdinalIgnoreCase));
            }
            var dependentUpon = _parent != null && !_parent.IsFolder ? Path.GetFileName(_parent.FullPath) : null;
            var entry = _project.File.AddFile(FileName, dependentUpon);
            return Added(_project.AllItems().First(i => i.Entry == entry));
        }

        /// <summary>Copies the template file here under the given name and adds it.</summary>
        public ProjectItem AddFromTemplate(string FileName, string Name)
        {
            var dir = _parent == null ? _project.File.Directory : _parent.IsFolder ? _parent.FullPath : Path.GetDirectoryName(_parent.FullPath);
            var target = Path.Combine(dir, Name);
            File.Copy(FileName, target, true);
            return AddFromFile(target);
        }

        /// <summary>
        /// The Kind argument is ignored and a physical folder is always added, whereas in Visual
        /// Studio it selects the kind of folder to create.
        /// </summary>
        public ProjectItem AddFolder(string Name, string Kind = Constants.vsProjectItemKindPhysicalFolder)
        {
            var dir = _parent == null ? _project.File.Directory : _parent.FullPath;
            var entry = _project.File.AddFolder(Path.Combine(dir, Name));
            return Added(_project.AllItems().First(i => i.Entry == entry));
        }

        private ProjectItem Added(ProjectItemImpl item)
        {
            if (item.Entry?.Type == "Compile")
                ((Dte)_project.DTE).Workspace?.FileAdded(_project.FullName, item.FullPath);
            ((Dte)_project.DTE).EventsImpl.ProjectItems.OnItemAdded(item);
            return item;
        }
    }

    internal sealed partial class ProjectItemImpl : ProjectItem
    {
        private readonly Dte _dte;
        private readonly ProjectImpl _project;
        private readonly ProjectImpl _subProject;
        private FileCodeModelImpl _codeModel;
        private CppFileCodeModel _cppCodeModel;

        public ProjectItemImpl(Dte dte, ProjectImpl project, string fullPath, ProjectImpl subProject)
        {
            _dte = dte;
            _project = project;
            FullPath = fullPath;
            _subProject = subProject;
        }

        internal string FullPath { get; }
        internal ProjectItemEntry Entry { get; set; }
        internal List<ProjectItemImpl> Children { get; } = new List<ProjectItemImpl>();
        internal bool IsFolder => _subProject == null && (Entry == null || Entry.Type == "Folder");

        public DTE DTE => _dte;
        public Project ContainingProject => _project;
        public Project SubProject => _subProject;
        /// <summary>
        /// Setting Name throws NotImplementedException here, whereas in Visual Studio assigning it
        /// renames the item.
        /// </summary>
        public string Name { get => _subProject?.Name ?? Path.GetFileName(FullPath); set => throw new NotImplementedException(); }
        public string Kind => _subProject != null ? Constants.vsProjectItemKindSubProject
                              : IsFolder ? Constants.vsProjectItemKindPhysicalFolder : Constants.vsProjectItemKindPhysicalFile;
        /// <summary>
        /// FileCount is fixed at 1 and get_FileNames ignores its index, always giving FullPath,
        /// while in Visual Studio an item can have several associated files.
        /// </summary>
        public short FileCount => 1;
        public string get_FileNames(short index) => FullPath;
        public ProjectItems ProjectItems => new ProjectItemsImpl(_project, this);
        public ProjectItems Collection => new ProjectItemsImpl(_project, _project.ParentOf(this));
        /// <summary>
        /// The setters of Saved and IsDirty have empty bodies, so assigning either changes nothing
        /// here, while Visual Studio records the new saved state of the item.
        /// </summary>
        public bool Saved { get => Document?.Saved ?? true; set { } }
        public bool IsDirty { get => !Saved; set { } }

        public Properties Properties => _subProject != null ? _subProject.Properties
            : new PropertiesImpl(this, ItemProperties.Names, n => ItemProperties.Get(this, n), (n, v) => ItemProperties.Set(this, n, v));

        /// <summary>VSProjectItem for files of C# and VB projects.</summary>
        public object Object => _subProject != null ? _subProject : IsFolder || _project.Object is VCProjectObject ? null : (object)new VSProjectItemImpl(this);

        internal DocumentImpl OpenDocument => _dte.DocumentList.Find(FullPath);
        public Document Document => OpenDocument;

        /// <summary>Open as text, or in the designer.</summary>
        public bool get_IsOpen(string ViewKind = Constants.vsViewKindAny)
            => OpenDocument != null && (!string.Equals(ViewKind, Constants.vsViewKindDesigner, StringComparison.OrdinalIgnoreCase) || OpenDocument.Designer != null);

        /// <summary>Opens the file as a text document; the designer view of a form or user control also loads its designer,
        /// once while the document is open.</summary>
        public Window Open(string ViewKind = Constants.vsViewKindPrimary)
        {
            var window = _dte.OpenDocumentFile(FullPath, ViewKind, this);
            if (!string.Equals(ViewKind, Constants.vsViewKindDesigner, StringComparison.OrdinalIgnoreCase))
                return window;
            var doc = (DocumentImpl)window.Document;
            if (doc.Designer == null && DesignerHostImpl.Load(this) is DesignerHostImpl host)
                doc.Designer = new WindowImpl(_dte, doc, null, host, Constants.vsViewKindDesigner);
            doc.Activate((WindowImpl)(doc.Designer ?? window));
            return doc.Designer ?? window;
        }

        /// <summary>The code model of a C# or VB file, from its Roslyn syntax tree; of a C++ file, from its declarations.</summary>
        public FileCodeModel FileCodeModel
        {
            get
            {
                if (!IsFolder && _subProject == null && CppFileCodeModel.IsCpp(FullPath))
                    return _cppCodeModel ?? (_cppCodeModel = new CppFileCodeModel(this));
                if (IsFolder || _subProject != null || CodeModelBuilder.LanguageOf(FullPath) == null)
                    return null;
                return _codeModel ?? (_codeModel = new FileCodeModelImpl(this));
            }
        }

        public void Save(string FileName = "") => OpenDocument?.Save(FileName);

        public void Remove()
        {
            OpenDocument?.Close(vsSaveChanges.vsSaveChangesNo);
            foreach (var child in Children.ToList())
                child.Remove();
            if (Entry != null)
                _project.File.RemoveItem(Entry);
            _dte.EventsImpl.ProjectItems.OnItemRemoved(this);
        }

        public void Delete()
        {
            Remove();
            if (IsFolder && Directory.Exists(FullPath))
                Directory.Delete(FullPath, true);
            else if (File.Exists(FullPath))
                File.Delete(FullPath);
        }
    }

    /// <summary>The item properties the code reads and sets, over the item's metadata.</summary>
    internal static class ItemProperties
    {
        /// <summary>
        /// Only these ten property names exist in this stub, and any other name throws
        /// ArgumentException, while Visual Studio project items expose many more properties.
        /// </summary>
        public static readonly string[] Names = { "FullPath", "FileName", "LocalPath", "CustomTool", "CustomToolNamespace", "BuildAction", "ItemType",
            "SubType", "DependentUpon", "IsDependentFile" };

        public static object Get(ProjectItemImpl item, string name)
        {
            var file = ((ProjectImpl)item.ContainingProject).File;
            switch (name)
            {
                case "FullPath":
                case "LocalPath":
                    return item.IsFolder ? item.FullPath + Path.DirectorySeparatorChar : item.FullPath;
                case "FileName":
                    return Path.GetFileName(item.FullPath);
                case "CustomTool":
                    return item.Entry == null ? "" : file.GetMetadata(item.Entry, "Generator") ?? "";
                case "CustomToolNamespace":
                case "SubType":
                case "DependentUpon":
                    return item.Entry == null ? "" : file.GetMetadata(item.Entry, name) ?? "";
                case "IsDependentFile":
                    return item.Entry != null && !string.IsNullOrEmpty(file.GetMetadata(item.Entry, "DependentUpon"));
                case "ItemType":
                    return item.Entry?.Type ?? "";
                case "BuildAction":
                    switch (item.Entry?.Type)
                    {
                        case "Compile": return (int)prjBuildAction.prjBuildActionCompile;
                        case "Content": return (int)prjBuildAction.prjBuildActionContent;
                        case "EmbeddedResource": return (int)prjBuildAction.prjBuildActionEmbeddedResource;
                        default: return (int)prjBuildAction.prjBuildActionNone;
                    }
            }
            throw new ArgumentException("No property " + name);
        }

        public static void Set(ProjectItemImpl item, string name, object value)
        {
            var file = ((ProjectImpl)item.ContainingProject).File;
            if (item.Entry == null)
                throw new InvalidOperationException(item.Name + " has no properties to set.");
            switch (name)
            {
                case "CustomTool":
                    file.SetMetadata(item.Entry, "Generator", Convert.ToString(value));
                    return;
                case "CustomToolNamespace":
                case "SubType":
                case "DependentUpon":
                    file.SetMetadata(item.Entry, name, Convert.ToString(value));
                    return;
                case "ItemType":
                    file.SetItemType(item.Entry, Convert.ToString(value));
                    return;
                case "BuildAction":
                    switch ((prjBuildAction)Convert.ToInt32(value))
                    {
                        case prjBuildAction.prjBuildActionCompile: file.SetItemType(item.Entry, "Compile"); return;
                        case prjBuildAction.prjBuildActionContent: file.SetItemType(item.Entry, "Content"); return;
                        case prjBuildAction.prjBuildActionEmbeddedResource: file.SetItemType(item.Entry, "EmbeddedResource"); return;
                        default: file.SetItemType(item.Entry, "None"); return;
                    }
            }
            throw new ArgumentException("Property " + name + " cannot be set.");
        }
    }

    internal sealed partial class VSProjectItemImpl : VSProjectItem
    {
        private readonly ProjectItemImpl _item;
        public VSProjectItemImpl(ProjectItemImpl item) => _item = item;

        public ProjectItem ProjectItem => _item;
        public Project ContainingProject => _item.ContainingProject;
        public DTE DTE => _item.DTE;

        /// <summary>Runs the item's generator: a strongly typed resource class for a .resx.</summary>
        public void RunCustomTool() => CustomTool.Run(_item);
    }

    internal sealed partial class PropertiesImpl : Properties
    {
        private readonly object _parent;
        private readonly string[] _names;
        private readonly Func<string, object> _get;
        private readonly Action<string, object> _set;

        public PropertiesImpl(object parent, string[] names, Func<string, object> get, Action<string, object> set)
        {
            _parent = parent;
            _names = names;
            _get = get;
            _set = set;
        }

        public object Parent => _parent;
        public int Count => _names.Length;
        public DTE DTE => (_parent as Project)?.DTE ?? (_parent as ProjectItem)?.DTE;

        public Property Item(object index)
        {
            var name = index is string s ? _names.FirstOrDefault(n => string.Equals(n, s, StringComparison.OrdinalIgnoreCase)) : _names[Convert.ToInt32(index) - 1];
            if (name == null)
                throw new ArgumentException("No property " + index);
            return new PropertyImpl(this, name, _get, _set);
        }

        public IEnumerator GetEnumerator() => _names.Select(n => new PropertyImpl(this, n, _get, _set)).GetEnumerator();
    }

    internal sealed partial class PropertyImpl : Property
    {
        private readonly Func<string, object> _get;
        private readonly Action<string, object> _set;

        public PropertyImpl(Properties parent, string name, Func<string, object> get, Action<string, object> set)
        {
            Parent = parent;
            Name = name;
            _get = get;
            _set = set;
        }

        public Properties Parent { get; }
        public Properties Collection => Parent;
        public string Name { get; }
        public DTE DTE => Parent.DTE;
        public object Value { get => _get(Name); set => _set(Name, value); }
        public object Object { get => Value; set => Value = value; }
    }
}
