// Stand-in for Visual Studio: the C++ project object (read late-bound by the code) over the .vcxproj: its
// configurations and the compiler, linker and resource compiler settings.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.VisualStudio.StandIn
{
    public sealed class VCProjectObject
    {
        private readonly ProjectImpl _project;

        internal VCProjectObject(ProjectImpl project) => _project = project;

        public VCCollection Configurations
        {
            // Visual Studio evaluates this against property sheets and inherited defaults, but
            // this stub reads only the configuration items written in the .vcxproj, and when there
            // are none it reports a single "Debug|Win32".
            get
            {
                var names = _project.File.OtherItems("ProjectConfiguration").Select(e => (string)e.Attribute("Include")).ToList();
                if (names.Count == 0)
                    names.Add("Debug|Win32");
                return new VCCollection(names.Select(n => (object)new VCConfigurationObject(_project.File, n)).ToList());
            }
        }
    }

    public sealed class VCCollection : IEnumerable
    {
        private readonly List<object> _items;
        internal VCCollection(List<object> items) => _items = items;
        public int Count => _items.Count;
        /// <summary>By 1-based index or by name.</summary>
        public object Item(object index)
            => index is string s ? _items.OfType<VCConfigurationObject>().FirstOrDefault(c => c.Name == s) : _items[Convert.ToInt32(index) - 1];
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }

    public sealed class VCConfigurationObject
    {
        private readonly ProjectFile _file;

        internal VCConfigurationObject(ProjectFile file, string name)
        {
            _file = file;
            Name = name;
        }

        public string Name { get; }

        /// <summary>compileAsManagedOptions from CLRSupport.</summary>
        public int ManagedExtensions
        {
            get
            {
                switch ((_file.GetConfigurationProperty(Name, "CLRSupport") ?? "false").ToLowerInvariant())
                {
                    case "true": return 1;
                    case "pure": return 2;
                    case "safe": return 3;
                    case "oldsyntax": return 4;
                    default: return 0;
                }
            }
        }

        /// <summary>useOfMfc from UseOfMfc (standard windows libraries 0, static 1, dynamic 2).</summary>
        public int useOfMfc
        {
            get
            {
                switch ((_file.GetConfigurationProperty(Name, "UseOfMfc") ?? "").ToLowerInvariant())
                {
                    case "static": return 1;
                    case "dynamic": return 2;
                    default: return 0;
                }
            }
        }

        public VCTools Tools => new VCTools(_file, Name);

        /// <summary>The platform part of the name ("Win32" of "Debug|Win32").</summary>
        public VCPlatformObject Platform => new VCPlatformObject(Name.Substring(Name.IndexOf('|') + 1));

        /// <summary>OutDir of the configuration; Visual Studio's default when the file sets none.</summary>
        public string OutputDirectory
        {
            get => _file.GetConfigurationProperty(Name, "OutDir") ?? @"$(SolutionDir)$(Configuration)\";
            set => _file.SetConfigurationProperty(Name, "OutDir", value);
        }
    }

    public sealed class VCPlatformObject
    {
        internal VCPlatformObject(string name) => Name = name;
        public string Name { get; }
    }

    public sealed class VCTools
    {
        private readonly ProjectFile _file;
        private readonly string _configuration;

        internal VCTools(ProjectFile file, string configuration)
        {
            _file = file;
            _configuration = configuration;
        }

        public object Item(object index)
        {
            switch (Convert.ToString(index))
            {
                case "VCCLCompilerTool": return new VCToolObject(_file, _configuration, "ClCompile");
                case "VCLinkerTool": return new VCToolObject(_file, _configuration, "Link");
                case "VCResourceCompilerTool": return new VCToolObject(_file, _configuration, "ResourceCompile");
                default: return null;
            }
        }
    }

    /// <summary>One tool's settings (an element of the configuration's ItemDefinitionGroup).</summary>
    public sealed class VCToolObject
    {
        private readonly ProjectFile _file;
        private readonly string _configuration;
        private readonly string _tool;

        internal VCToolObject(ProjectFile file, string configuration, string tool)
        {
            _file = file;
            _configuration = configuration;
            _tool = tool;
        }

        /// <summary>
        /// Visual Studio applies property sheets, inherited defaults and macros when it evaluates a
        /// tool setting, but this stub reads only the element written in this configuration's
        /// ItemDefinitionGroup.
        /// </summary>
        private string Get(string name) => (string)_file.ToolSettings(_configuration, _tool, false)?.Element(_file.Name(name));

        private void Set(string name, string value)
        {
            var tool = _file.ToolSettings(_configuration, _tool, true);
            var e = tool.Element(_file.Name(name));
            if (e == null)
                _file.AddChild(tool, e = new XElement(_file.Name(name)));
            e.Value = value;
            // Each write saves the project file at once, whereas Visual Studio only marks the
            // project as changed until it is saved.
            _file.Save();
        }

        public bool ResourceOnlyDLL => string.Equals(Get("NoEntryPoint"), "true", StringComparison.OrdinalIgnoreCase);

        public string AdditionalIncludeDirectories => Get("AdditionalIncludeDirectories") ?? "";

        /// <summary>
        /// This stub gives just the additional include directories as written, while Visual
        /// Studio's full include path also holds the inherited and VC++ include directories, with
        /// macros evaluated.
        /// </summary>
        public string FullIncludePath => AdditionalIncludeDirectories;

        public string PreprocessorDefinitions
        {
            get => Get("PreprocessorDefinitions") ?? "";
            set => Set("PreprocessorDefinitions", value);
        }

        /// <summary>The resource language as an LCID.</summary>
        public int Culture
        {
            get => Get("Culture") is string c && c.StartsWith("0x") ? Convert.ToInt32(c.Substring(2), 16) : 0;
            set => Set("Culture", "0x" + value.ToString("x4"));
        }
    }
}
