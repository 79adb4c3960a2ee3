// Stand-in for Visual Studio: the solution read from its .sln file (projects, solution folders), written back when
// projects are added or removed.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using EnvDTE;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class SolutionImpl : Solution, EnvDTE80.Solution2
    {
        internal const string SolutionFolderType = "{2150E333-8FDC-42A3-9474-1A3956D46DE8}";
        private static readonly Regex ProjectLine = new Regex(
            @"^Project\(""(?<type>\{[^}]+\})""\)\s*=\s*""(?<name>[^""]*)"",\s*""(?<path>[^""]*)"",\s*""(?<guid>\{[^}]+\})""", RegexOptions.Multiline);

        private readonly Dte _dte;
        private readonly List<ProjectImpl> _all = new List<ProjectImpl>();

        public SolutionImpl(Dte dte, string path)
        {
            _dte = dte;
            FullName = Path.GetFullPath(path);
            var text = File.ReadAllText(FullName);
            foreach (Match m in ProjectLine.Matches(text))
            {
                var type = m.Groups["type"].Value.ToUpperInvariant();
                var projectPath = type == SolutionFolderType ? null : ToFull(m.Groups["path"].Value);
                var project = new ProjectImpl(dte, m.Groups["name"].Value, projectPath, type, m.Groups["guid"].Value.ToUpperInvariant());
                var block = text.Substring(m.Index, Regex.Match(text.Substring(m.Index), @"^EndProject\r?$", RegexOptions.Multiline).Index);
                var items = Regex.Match(block, @"ProjectSection\(SolutionItems\)[^\n]*\n(?<body>.*?)EndProjectSection", RegexOptions.Singleline);
                foreach (Match item in Regex.Matches(items.Groups["body"].Value, @"^\s*(?<path>[^=\r\n]+?)\s*=", RegexOptions.Multiline))
                    project.SolutionItems.Add(ToFull(item.Groups["path"].Value));
                _all.Add(project);
            }
            var nested = Regex.Match(text, @"GlobalSection\(NestedProjects\)[^\n]*\n(?<body>.*?)EndGlobalSection", RegexOptions.Singleline);
            foreach (Match n in Regex.Matches(nested.Groups["body"].Value, @"(?<child>\{[^}]+\})\s*=\s*(?<parent>\{[^}]+\})"))
            {
                var child = ByGuid(n.Groups["child"].Value);
                var parent = ByGuid(n.Groups["parent"].Value);
                if (child != null && parent != null)
                    child.ParentFolder = parent;
            }
        }

        private string ToFull(string relative) => Path.GetFullPath(Path.Combine(Directory, relative.Replace('\\', Path.DirectorySeparatorChar)));

        private ProjectImpl ByGuid(string guid) => _all.FirstOrDefault(p => string.Equals(p.Guid, guid, StringComparison.OrdinalIgnoreCase));

        internal string Directory => Path.GetDirectoryName(FullName);
        /// <summary>Every project, also those in solution folders.</summary>
        internal IEnumerable<ProjectImpl> AllProjects => _all;
        internal IEnumerable<ProjectImpl> TopProjects => _all.Where(p => p.ParentFolder == null);

        public DTE DTE => _dte;
        public DTE Parent => _dte;
        public string FullName { get; }
        public string FileName => FullName;
        /// <summary>
        /// The solution always reports itself open here, while Visual Studio gives false when no
        /// solution is open.
        /// </summary>
        public bool IsOpen => true;
        /// <summary>
        /// Saved always reads true and setting it is ignored, while in Visual Studio it tracks
        /// unsaved changes to the solution.
        /// </summary>
        public bool Saved { get => true; set { } }
        public Projects Projects => new ProjectsImpl(_dte, TopProjects);
        public SolutionBuild SolutionBuild { get; } = new SolutionBuildImpl();
        public int Count => TopProjects.Count();
        public Project Item(object index) => ((ProjectsImpl)Projects).Item(index);
        public IEnumerator GetEnumerator() => TopProjects.ToList().GetEnumerator();

        /// <summary>The project item of a file, in whatever project holds it.</summary>
        public ProjectItem FindProjectItem(string FileName) => FindItem(FileName);

        internal ProjectItemImpl FindItem(string fileName)
        {
            var full = Path.GetFullPath(fileName);
            foreach (var p in _all.Where(p => p.File != null))
                foreach (var item in p.AllItems())
                    if (string.Equals(item.FullPath, full, StringComparison.OrdinalIgnoreCase))
                        return item;
            return null;
        }

        /// <summary>
        /// Exclusive is ignored in this stub, whereas Visual Studio closes the current solution and
        /// opens the project in a new one when it is true.
        /// </summary>
        public Project AddFromFile(string FileName, bool Exclusive = false)
        {
            var full = Path.GetFullPath(FileName);
            var existing = _all.FirstOrDefault(p => string.Equals(p.FullName, full, StringComparison.OrdinalIgnoreCase));
            if (existing != null)
                return existing;
            var type = TypeOfExtension(Path.GetExtension(full));
            var project = new ProjectImpl(_dte, Path.GetFileNameWithoutExtension(full), full, type, "{" + System.Guid.NewGuid().ToString().ToUpperInvariant() + "}");
            _all.Add(project);
            var rel = MakeRelative(full).Replace(Path.DirectorySeparatorChar, '\\');
            var line = $"Project(\"{type}\") = \"{project.Name}\", \"{rel}\", \"{project.Guid}\"\r\nEndProject\r\n";
            var text = File.ReadAllText(FullName);
            var at = text.IndexOf("Global", StringComparison.Ordinal);
            File.WriteAllText(FullName, at < 0 ? text + line : text.Insert(at, line));
            _dte.ProjectsChanged();
            _dte.SolutionEvents.OnProjectAdded(project);
            return project;
        }

        /// <summary>Adds a solution folder.</summary>
        internal ProjectImpl AddSolutionFolder(string name)
        {
            var folder = new ProjectImpl(_dte, name, null, SolutionFolderType, "{" + System.Guid.NewGuid().ToString().ToUpperInvariant() + "}");
            _all.Add(folder);
            var line = $"Project(\"{SolutionFolderType}\") = \"{name}\", \"{name}\", \"{folder.Guid}\"\r\nEndProject\r\n";
            var text = File.ReadAllText(FullName);
            var at = text.IndexOf("Global", StringComparison.Ordinal);
            File.WriteAllText(FullName, at < 0 ? text + line : text.Insert(at, line));
            return folder;
        }

        Project EnvDTE80.Solution2.AddSolutionFolder(string Name) => AddSolutionFolder(Name);

        /// <summary>Puts a file into a solution folder (its SolutionItems section).</summary>
        internal void AddSolutionItem(ProjectImpl folder, string fullPath)
        {
            if (folder.SolutionItems.Contains(fullPath, StringComparer.OrdinalIgnoreCase))
                return;
            folder.SolutionItems.Add(fullPath);
            var rel = MakeRelative(fullPath).Replace(Path.DirectorySeparatorChar, '\\');
            var text = File.ReadAllText(FullName);
            var header = text.IndexOf(folder.Guid + "\"", StringComparison.OrdinalIgnoreCase);
            var end = header + Regex.Match(text.Substring(header), @"^EndProject\r?$", RegexOptions.Multiline).Index;
            var section = text.IndexOf("EndProjectSection", header, StringComparison.Ordinal);
            text = section >= 0 && section <= end
                ? text.Insert(section, $"\t{rel} = {rel}\r\n\t")
                : text.Insert(end, $"\tProjectSection(SolutionItems) = preProject\r\n\t\t{rel} = {rel}\r\n\tEndProjectSection\r\n");
            File.WriteAllText(FullName, text);
        }

        /// <summary>Copies a project file template's folder to Destination, the project file as ProjectName (with its extension), and adds it.</summary>
        public Project AddFromTemplate(string FileName, string Destination, string ProjectName, bool Exclusive = false)
        {
            System.IO.Directory.CreateDirectory(Destination);
            foreach (var file in System.IO.Directory.GetFiles(Path.GetDirectoryName(Path.GetFullPath(FileName))))
                File.Copy(file, Path.Combine(Destination, Path.GetFileName(file)), true);
            var target = Path.Combine(Destination, ProjectName);
            File.Copy(FileName, target, true);
            return AddFromFile(target);
        }

        public void Remove(Project proj)
        {
            var p = (ProjectImpl)proj;
            _all.Remove(p);
            var lines = File.ReadAllText(FullName);
            lines = Regex.Replace(lines, @"Project\(""[^""]*""\)[^\n]*""" + Regex.Escape(p.Guid) + @"""[^\n]*\n(.*?\n)*?EndProject\r?\n", "", RegexOptions.IgnoreCase);
            lines = Regex.Replace(lines, @"[^\n]*" + Regex.Escape(p.Guid) + @"[^\n]*\n", "", RegexOptions.IgnoreCase);
            File.WriteAllText(FullName, lines);
            _dte.ProjectsChanged();
            _dte.SolutionEvents.OnProjectRemoved(p);
        }

        internal string MakeRelative(string full)
        {
            var dir = Directory.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return full.StartsWith(dir, StringComparison.OrdinalIgnoreCase) ? full.Substring(dir.Length) : full;
        }

        internal static string TypeOfExtension(string ext)
        {
            switch (ext.ToLowerInvariant())
            {
                case ".vbproj": return ProjectImpl.VBKind;
                case ".vcxproj": return ProjectImpl.VCKind;
                default: return ProjectImpl.CSharpKind;
            }
        }
    }

    internal sealed partial class ProjectsImpl : Projects
    {
        private readonly Dte _dte;
        private readonly List<ProjectImpl> _projects;

        public ProjectsImpl(Dte dte, IEnumerable<ProjectImpl> projects)
        {
            _dte = dte;
            _projects = projects.ToList();
        }

        public DTE DTE => _dte;
        public DTE Parent => _dte;
        public int Count => _projects.Count;
        public string Kind => "{96410B9F-3542-4A14-877F-BC7227B51D3B}";

        /// <summary>By 1-based index, by name or by unique name.</summary>
        public Project Item(object index)
        {
            if (index is string s)
                return _projects.FirstOrDefault(p => p.Name == s || string.Equals(p.UniqueName, s, StringComparison.OrdinalIgnoreCase))
                       ?? throw new ArgumentException("No project " + s);
            return _projects[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator() => _projects.GetEnumerator();
    }
}
