// Stand-in for Visual Studio: a project of the solution over its project file, its item tree, properties,
// references and imports, and the C++ project object that the code reads late-bound.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using EnvDTE;
using VSLangProj;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class ProjectImpl : Project
    {
        internal const string VBKind = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}";
        internal const string CSharpKind = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}";
        internal const string VCKind = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}";
        /// <summary>The SDK-style project types of the .sln, which the DTE reports as the language's kind (Visual Studio 15.8 on).</summary>
        private static readonly Dictionary<string, string> SdkKinds = new Dictionary<string, string>
        {
            ["{9A19103F-16F7-4668-BE54-9A1E7A4F7556}"] = CSharpKind, ["{778DAE3C-4631-46EA-AA77-85C1314464D9}"] = VBKind,
        };

        private readonly Dte _dte;
        private readonly string _typeGuid;
        private readonly Dictionary<string, ProjectItemImpl> _items = new Dictionary<string, ProjectItemImpl>(StringComparer.OrdinalIgnoreCase);
        private List<ProjectItemImpl> _roots = new List<ProjectItemImpl>();
        private int _builtVersion = -1;
        private int _builtChildren = -1;
        private object _object;

        public ProjectImpl(Dte dte, string name, string path, string typeGuid, string guid)
        {
            _dte = dte;
            Name = name;
            Guid = guid;
            _typeGuid = typeGuid;
            if (path != null && System.IO.File.Exists(path))
                File = new ProjectFile(path);
            FullName = path ?? "";
        }

        internal ProjectFile File { get; }
        /// <summary>The files of a solution folder.</summary>
        internal List<string> SolutionItems { get; } = new List<string>();
        internal string Guid { get; }
        internal ProjectImpl ParentFolder { get; set; }
        internal bool IsFolder => _typeGuid == SolutionImpl.SolutionFolderType;
        /// <summary>The project type GUIDs, the flavours of ProjectTypeGuids first, as the hierarchy gives them.</summary>
        internal string TypeGuids => File?.GetProperty("ProjectTypeGuids") is string g && g.Length > 0 ? g.ToUpperInvariant() : IsFolder ? Kind : _typeGuid;
        internal bool IsSdk => File?.IsSdk == true;
        internal string Language => _typeGuid == VBKind || FullName.EndsWith(".vbproj", StringComparison.OrdinalIgnoreCase)
            ? CodeModelLanguageConstants.vsCMLanguageVB
            : _typeGuid == VCKind ? CodeModelLanguageConstants.vsCMLanguageVC : CodeModelLanguageConstants.vsCMLanguageCSharp;

        public DTE DTE => _dte;
        public string Name { get; set; }
        public string FullName { get; }
        public string FileName => FullName;
        public string UniqueName => IsFolder ? Name : _dte.SolutionImpl.MakeRelative(FullName);
        public string Kind => IsFolder ? Constants.vsProjectKindSolutionItems : SdkKinds.TryGetValue(_typeGuid, out var kind) ? kind : _typeGuid;
        public bool Saved { get => true; set { } }
        public bool IsDirty { get => false; set { } }
        /// <summary>WPF projects (WPF flavour GUID or UseWPF) carry the WPF project extender.</summary>
        public object ExtenderNames
            => TypeGuids.Contains("{60DC8134-EBA5-43B8-BCC9-BB4BC16C2548}") || string.Equals(File?.GetProperty("UseWPF"), "true", StringComparison.OrdinalIgnoreCase)
                ? new[] { "WPFProjectExtender" } : new string[0];
        public Projects Collection => _dte.Solution.Projects;
        public ProjectItem ParentProjectItem => ParentFolder?.ProjectItemsOf(null).OfType<ProjectItemImpl>().FirstOrDefault(i => i.SubProject == this);
        public ProjectItems ProjectItems => new ProjectItemsImpl(this, null);
        public Properties Properties => new PropertiesImpl(this, ProjectProperties.Names, n => ProjectProperties.Get(this, n), (n, v) => ProjectProperties.Set(this, n, v));
        public ConfigurationManager ConfigurationManager => new ConfigurationManagerImpl(this);
        public CodeModel CodeModel => IsFolder ? null : new ProjectCodeModel(this);

        /// <summary>VSProject for C# and VB projects, a C++ project object for C++ projects.</summary>
        public object Object => _object ?? (_object = IsFolder || File == null ? null
                                                      : _typeGuid == VCKind ? new VCProjectObject(this) : (object)new VSProjectImpl(this));

        public void Save(string FileName = "") => File?.Save();

        internal IEnumerable<ProjectItemImpl> ProjectItemsOf(ProjectItemImpl parent)
        {
            Build();
            return parent == null ? _roots : parent.Children;
        }

        internal IEnumerable<ProjectItemImpl> AllItems()
        {
            Build();
            return _items.Values;
        }

        /// <summary>Lays out the item tree: folders from the paths (or Link), files under their DependentUpon file.</summary>
        private void Build()
        {
            var childrenVersion = IsFolder ? _dte.SolutionImpl.AllProjects.Count(p => p.ParentFolder == this) + SolutionItems.Count * 1000 : 0;
            if (File != null ? _builtVersion == File.Version : _builtChildren == childrenVersion)
                return;
            _builtVersion = File?.Version ?? 0;
            _builtChildren = childrenVersion;
            var roots = new List<ProjectItemImpl>();
            if (File == null)
            {
                foreach (var child in _dte.SolutionImpl.AllProjects.Where(p => p.ParentFolder == this))
                    roots.Add(Node(child.Guid, null, null, child));
                foreach (var file in SolutionItems)
                    roots.Add(Node(file, new ProjectItemEntry { Type = "None", FullPath = file }, null, null));
                _roots = roots;
                return;
            }
            var live = new HashSet<ProjectItemImpl>();
            foreach (var n in _items.Values)
                n.Children.Clear();
            ProjectItemImpl Folder(string rel)
            {
                if (string.IsNullOrEmpty(rel))
                    return null;
                var full = File.ToFull(rel);
                var node = Node(full, File.Items.FirstOrDefault(i => i.Type == "Folder" && string.Equals(i.FullPath, full, StringComparison.OrdinalIgnoreCase)), null, null);
                if (live.Add(node))
                {
                    var parent = Folder(Path.GetDirectoryName(rel.Replace('\\', Path.DirectorySeparatorChar))?.Replace(Path.DirectorySeparatorChar, '\\'));
                    (parent == null ? roots : parent.Children).Add(node);
                }
                return node;
            }
            foreach (var entry in File.Items.Where(i => i.Type == "Folder"))
                Folder(File.ToInclude(entry.FullPath));
            var files = File.Items.Where(i => i.Type != "Folder").ToList();
            foreach (var entry in files)
                live.Add(Node(entry.FullPath, entry, null, null));
            foreach (var entry in files)
            {
                var node = _items[entry.FullPath];
                var dependentUpon = File.GetMetadata(entry, "DependentUpon");
                ProjectItemImpl parent = null;
                if (!string.IsNullOrEmpty(dependentUpon))
                    _items.TryGetValue(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(entry.FullPath), dependentUpon.Replace('\\', Path.DirectorySeparatorChar))), out parent);
                if (parent != null && live.Contains(parent) && parent != node)
                {
                    parent.Children.Add(node);
                    continue;
                }
                var link = File.GetMetadata(entry, "Link");
                var rel = (link ?? File.ToInclude(entry.FullPath)).Replace('\\', Path.DirectorySeparatorChar);
                var folder = Path.IsPathRooted(rel) ? null : Folder(Path.GetDirectoryName(rel)?.Replace(Path.DirectorySeparatorChar, '\\'));
                (folder == null ? roots : folder.Children).Add(node);
            }
            foreach (var dead in _items.Values.Where(n => !live.Contains(n)).ToList())
                _items.Remove(dead.FullPath);
            _roots = roots;
        }

        private ProjectItemImpl Node(string fullPath, ProjectItemEntry entry, ProjectItemImpl parent, ProjectImpl subProject)
        {
            if (!_items.TryGetValue(fullPath, out var node))
                _items[fullPath] = node = new ProjectItemImpl(_dte, this, fullPath, subProject);
            node.Entry = entry;
            return node;
        }

        internal ProjectItemImpl ParentOf(ProjectItemImpl item)
        {
            Build();
            return _items.Values.FirstOrDefault(n => n.Children.Contains(item));
        }
    }

    /// <summary>The project properties the code reads and sets, over the project file.</summary>
    internal static class ProjectProperties
    {
        public static readonly string[] Names = { "FullPath", "FileName", "LocalPath", "RootNamespace", "DefaultNamespace", "AssemblyName",
            "OutputType", "StartupObject", "TargetFrameworkMoniker" };

        public static object Get(ProjectImpl p, string name)
        {
            var f = p.File;
            switch (name)
            {
                case "FullPath":
                case "LocalPath":
                    return f.Directory + "\\"; // as Visual Studio gives it, with a trailing backslash
                case "FileName":
                    return Path.GetFileName(f.FullPath);
                case "RootNamespace":
                case "DefaultNamespace":
                    return f.GetProperty("RootNamespace") ?? Path.GetFileNameWithoutExtension(f.FullPath);
                case "AssemblyName":
                    return f.GetProperty("AssemblyName") ?? Path.GetFileNameWithoutExtension(f.FullPath);
                case "OutputType":
                    switch ((f.GetProperty("OutputType") ?? "Library").ToLowerInvariant())
                    {
                        case "winexe": return (int)prjOutputType.prjOutputTypeWinExe;
                        case "exe": return (int)prjOutputType.prjOutputTypeExe;
                        case "appcontainerexe": return 3; // a Windows Store app (VSLangProj110 prjOutputTypeEx_AppContainerExe)
                        default: return (int)prjOutputType.prjOutputTypeLibrary;
                    }
                case "StartupObject":
                    return f.GetProperty("StartupObject") ?? "";
                case "TargetFrameworkMoniker":
                    return Moniker(f);
            }
            throw new ArgumentException("No property " + name);
        }

        private static string Moniker(ProjectFile f)
        {
            var version = f.GetProperty("TargetFrameworkVersion");
            if (version != null)
                return ".NETFramework,Version=" + version;
            var tf = (f.GetProperty("TargetFramework") ?? f.GetProperty("TargetFrameworks") ?? "").Split(';')[0].Split('-')[0];
            if (tf.StartsWith("net") && !tf.Contains("."))
                return ".NETFramework,Version=v" + string.Join(".", tf.Substring(3).Select(c => c.ToString()));
            if (tf.StartsWith("netstandard"))
                return ".NETStandard,Version=v" + tf.Substring(11);
            if (tf.StartsWith("netcoreapp"))
                return ".NETCoreApp,Version=v" + tf.Substring(10);
            return ".NETCoreApp,Version=v" + tf.Substring(3);
        }

        public static void Set(ProjectImpl p, string name, object value)
        {
            switch (name)
            {
                case "OutputType":
                    var t = (prjOutputType)Convert.ToInt32(value);
                    p.File.SetProperty(name, t == prjOutputType.prjOutputTypeWinExe ? "WinExe" : t == prjOutputType.prjOutputTypeExe ? "Exe" : "Library");
                    return;
                case "RootNamespace":
                case "DefaultNamespace":
                    p.File.SetProperty("RootNamespace", Convert.ToString(value));
                    return;
                case "AssemblyName":
                case "StartupObject":
                    p.File.SetProperty(name, Convert.ToString(value));
                    return;
            }
            throw new ArgumentException("Property " + name + " cannot be set.");
        }
    }

    internal sealed partial class ConfigurationManagerImpl : ConfigurationManager
    {
        private readonly ProjectImpl _project;
        public ConfigurationManagerImpl(ProjectImpl project) => _project = project;
        public Configuration ActiveConfiguration => new ConfigurationImpl(_project, "Debug");
    }

    internal sealed partial class ConfigurationImpl : Configuration
    {
        private readonly ProjectImpl _project;

        public ConfigurationImpl(ProjectImpl project, string name)
        {
            _project = project;
            ConfigurationName = name;
        }

        public string ConfigurationName { get; }

        public Properties Properties => new PropertiesImpl(_project, new[] { "OutputPath" },
            n => _project.File.GetConfigurationProperty(ConfigurationName, "OutputPath") ?? ("bin\\" + ConfigurationName + "\\"),
            (n, v) => throw new ArgumentException("Property " + n + " cannot be set."));
    }

    internal sealed partial class VSProjectImpl : VSProject, VSLangProj80.VSProject2
    {
        private readonly ProjectImpl _project;
        public VSProjectImpl(ProjectImpl project) => _project = project;

        public Project Project => _project;
        public DTE DTE => _project.DTE;
        public References References => new ReferencesImpl(_project);
        public Imports Imports => new ImportsImpl(_project);
    }

    internal sealed partial class ReferencesImpl : References
    {
        private readonly ProjectImpl _project;
        public ReferencesImpl(ProjectImpl project) => _project = project;

        private List<ReferenceImpl> List => _project.File.OtherItems("Reference").Concat(_project.File.OtherItems("ProjectReference"))
            .Concat(PlatformReferences()).Select(e => new ReferenceImpl(_project, e)).ToList();

        /// <summary>A Universal Windows (UAP) project references its platform: the metadata in UapPlatform; an ASP.NET Core
        /// project (the Web SDK) its shared framework: the reference assemblies of the .NET SDK's ASP.NET Core targeting pack.</summary>
        private IEnumerable<XElement> PlatformReferences()
        {
            var web = _project.File?.Sdk == "Microsoft.NET.Sdk.Web";
            var dir = web ? AspNetCoreReferences() : System.IO.Path.Combine(System.IO.Path.GetDirectoryName(typeof(ReferenceImpl).Assembly.Location), "UapPlatform");
            if (!web && _project.File?.GetProperty("TargetPlatformIdentifier") != "UAP" || dir == null || !Directory.Exists(dir))
                return Enumerable.Empty<XElement>();
            return Directory.GetFiles(dir, "*.dll").Select(f => new XElement("Reference", new XAttribute("Include", System.IO.Path.GetFileNameWithoutExtension(f)), new XElement("HintPath", f)));
        }

        /// <summary>The ref folder of the newest ASP.NET Core targeting pack in the packs of the .NET SDK that built the stand-in.</summary>
        private static string AspNetCoreReferences()
        {
            var packs = typeof(ReferenceImpl).Assembly.GetCustomAttributes(typeof(System.Reflection.AssemblyMetadataAttribute), false)
                .Cast<System.Reflection.AssemblyMetadataAttribute>().FirstOrDefault(a => a.Key == "NetCoreTargetingPackRoot")?.Value;
            var pack = System.IO.Path.Combine(packs ?? "", "Microsoft.AspNetCore.App.Ref");
            if (!Directory.Exists(pack))
                return null;
            var newest = Directory.GetDirectories(pack).OrderBy(d => Version.TryParse(System.IO.Path.GetFileName(d), out var v) ? v : new Version()).LastOrDefault();
            var refs = newest == null ? null : System.IO.Path.Combine(newest, "ref");
            return Directory.Exists(refs) ? Directory.GetDirectories(refs).FirstOrDefault() : null;
        }

        public int Count => List.Count;
        public Project ContainingProject => _project;
        public DTE DTE => _project.DTE;
        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public Reference Item(object index)
            => index is string s ? List.FirstOrDefault(r => string.Equals(r.Name, s, StringComparison.OrdinalIgnoreCase))
                                 : List[Convert.ToInt32(index) - 1];

        public Reference Find(string bstrIdentity) => List.FirstOrDefault(r => string.Equals(r.Name, bstrIdentity, StringComparison.OrdinalIgnoreCase));

        public Reference Add(string bstrPath)
        {
            var name = Path.GetFileNameWithoutExtension(bstrPath);
            if (Find(name) == null)
            {
                var hint = Path.IsPathRooted(bstrPath) ? new[] { new XElement("HintPath", _project.File.ToInclude(bstrPath)) } : new XElement[0];
                _project.File.AddOtherItem("Reference", name, hint);
            }
            return Find(name);
        }

        public Reference AddProject(Project pProject)
        {
            var existing = List.FirstOrDefault(r => r.SourceProject == pProject);
            if (existing != null)
                return existing;
            var rel = MakeRelative(_project.File.Directory, pProject.FullName);
            _project.File.AddOtherItem("ProjectReference", rel, new XElement("Project", ((ProjectImpl)pProject).Guid), new XElement("Name", pProject.Name));
            return List.First(r => r.SourceProject == pProject);
        }

        private static string MakeRelative(string fromDir, string path)
        {
            var from = new Uri(fromDir.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar);
            return Uri.UnescapeDataString(from.MakeRelativeUri(new Uri(path)).ToString()).Replace('/', '\\');
        }
    }

    internal sealed partial class ReferenceImpl : Reference
    {
        private readonly ProjectImpl _project;
        private readonly XElement _element;

        public ReferenceImpl(ProjectImpl project, XElement element)
        {
            _project = project;
            _element = element;
        }

        private string Include => (string)_element.Attribute("Include");
        private bool IsProjectReference => _element.Name.LocalName == "ProjectReference";

        public Project ContainingProject => _project;
        public DTE DTE => _project.DTE;

        public string Name => IsProjectReference
            ? (string)_element.Element(_element.Name.Namespace + "Name") ?? System.IO.Path.GetFileNameWithoutExtension(Include)
            : Include.Split(',')[0].Trim();

        public string Identity => Name;

        /// <summary>The assembly's path: the hint path, the referenced project's output, or the runtime's own assembly.</summary>
        public string Path
        {
            get
            {
                var hint = (string)_element.Element(_element.Name.Namespace + "HintPath");
                if (hint != null)
                    return _project.File.ToFull(hint);
                if (SourceProject is ProjectImpl p && p.File != null)
                    return System.IO.Path.Combine(p.File.Directory, ((string)p.ConfigurationManager.ActiveConfiguration.Properties.Item("OutputPath").Value).Replace('\\', System.IO.Path.DirectorySeparatorChar),
                        (string)p.Properties.Item("AssemblyName").Value + ((int)p.Properties.Item("OutputType").Value == (int)prjOutputType.prjOutputTypeLibrary ? ".dll" : ".exe"));
                var runtime = System.IO.Path.Combine(System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory(), Name + ".dll");
                if (System.IO.File.Exists(runtime))
                    return runtime;
                var version = _project.File?.GetProperty("TargetFrameworkVersion");
                var root = typeof(ReferenceImpl).Assembly.GetCustomAttributes(typeof(System.Reflection.AssemblyMetadataAttribute), false)
                    .Cast<System.Reflection.AssemblyMetadataAttribute>().FirstOrDefault(a => a.Key == "TargetFrameworkRootPath")?.Value;
                var reference = string.IsNullOrEmpty(version) || string.IsNullOrEmpty(root) ? "" : System.IO.Path.Combine(root, ".NETFramework", version, Name + ".dll");
                return System.IO.File.Exists(reference) ? reference : "";
            }
        }

        public Project SourceProject => IsProjectReference
            ? ((Dte)_project.DTE).SolutionImpl.AllProjects.FirstOrDefault(p => string.Equals(p.FullName, _project.File.ToFull(Include), StringComparison.OrdinalIgnoreCase))
            : null;

        public void Remove()
        {
            ProjectFile.RemoveElement(_element);
            _project.File.Save();
        }
    }

    internal sealed partial class ImportsImpl : Imports
    {
        private readonly ProjectImpl _project;
        public ImportsImpl(ProjectImpl project) => _project = project;

        private List<string> List => _project.File.OtherItems("Import").Select(e => (string)e.Attribute("Include")).ToList();

        public int Count => List.Count;
        public Project ContainingProject => _project;
        public DTE DTE => _project.DTE;
        public string Item(int lIndex) => List[lIndex - 1];
        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public void Add(string bstrImport)
        {
            if (!List.Contains(bstrImport))
                _project.File.AddOtherItem("Import", bstrImport);
        }

        public void Remove(object index)
        {
            var name = index is string s ? s : List[Convert.ToInt32(index) - 1];
            foreach (var e in _project.File.OtherItems("Import").Where(e => (string)e.Attribute("Include") == name).ToList())
                ProjectFile.RemoveElement(e);
            _project.File.Save();
        }
    }
}
