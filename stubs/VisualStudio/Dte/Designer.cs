// Stand-in for Visual Studio's Windows Forms designer: the designer view of a form or user control loads its
// InitializeComponent (VB or C#, as the designer writes it) into components sited in a container, with the
// properties the code sets and those its .resx applies.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class DesignerHostImpl : Container, IDesignerHost, IExtenderListService
    {
        private static readonly Regex NewComponent = new Regex(@"^(?:Me|this)\.(\w+)\s*=\s*new\s+([\w.]+)\s*\(\s*\)", RegexOptions.IgnoreCase);
        private static readonly Regex ApplyResources = new Regex(@"\.ApplyResources\(\s*(?:Me|this)(?:\.(\w+))?\s*,\s*""([^""]+)""");
        private static readonly Regex SetText = new Regex(@"^(?:Me|this)\.(?:(\w+)\.)?(\w+)\s*=\s*""((?:[^""]|"""")*)""");
        private static readonly Regex AddControl = new Regex(@"^(?:Me|this)\.(?:(\w+)\.)?Controls\.Add\(\s*(?:Me|this)\.(\w+)\s*\)");

        public IComponent RootComponent { get; private set; }
        public string RootComponentClassName { get; private set; }
        public IContainer Container => this;
        /// <summary>
        /// Always false, even while Load runs, unlike Visual Studio's host, which reports true
        /// during loading.
        /// </summary>
        public bool Loading => false;
        /// <summary>Raised when the designer has loaded again (after a change of its language).</summary>
        public event EventHandler LoadComplete;

        public DesignerHostImpl() => _localization = new LocalizationProvider(this);

        /// <summary>The designer of a Form or UserControl item (SubType), or null for other items.</summary>
        internal static DesignerHostImpl Load(ProjectItemImpl item)
        {
            var subType = item.Entry == null ? null : ((ProjectImpl)item.ContainingProject).File.GetMetadata(item.Entry, "SubType");
            var rootType = subType == "Form" ? typeof(Form) : subType == "UserControl" ? typeof(UserControl) : null;
            var designerFile = Path.ChangeExtension(item.FullPath, ".Designer" + Path.GetExtension(item.FullPath));
            if (rootType == null || !File.Exists(designerFile))
                return null;
            var host = new DesignerHostImpl
            {
                RootComponentClassName = Path.GetFileNameWithoutExtension(item.FullPath),
                _resx = Path.ChangeExtension(item.FullPath, ".resx"),
                _lines = File.ReadAllLines(designerFile).Select(l => l.Trim()).ToArray()
            };
            host.RootComponent = (IComponent)Activator.CreateInstance(rootType);
            host.Add(host.RootComponent, host.RootComponentClassName);
            var resources = host.Resources(CultureInfo.InvariantCulture);
            foreach (var line in host._lines)
                host.Run(line, resources);
            return host;
        }

        private string _resx;
        private string[] _lines;

        /// <summary>The .resx values in that language: the default file's, overlaid by those of the language's files
        /// (neutral, then specific), as the designer loads a form in a language.</summary>
        private Dictionary<string, object> Resources(CultureInfo language)
        {
            var cultures = new List<CultureInfo>();
            for (var c = language; !c.Equals(CultureInfo.InvariantCulture); c = c.Parent)
                cultures.Insert(0, c);
            var resources = new Dictionary<string, object>();
            foreach (var file in new[] { _resx }.Concat(cultures.Select(c => Path.ChangeExtension(_resx, c.Name + ".resx"))).Where(File.Exists))
                using (var reader = new ResXResourceReader(file) { BasePath = Path.GetDirectoryName(file) })
                {
                    foreach (DictionaryEntry e in reader)
                        resources[(string)e.Key] = e.Value;
                    var metadata = reader.GetMetadataEnumerator();
                    while (metadata.MoveNext())
                        if ((string)metadata.Key == "$this.Localizable" && metadata.Value is bool localizable)
                            _localization.Localizable = localizable;
                }
            return resources;
        }

        /// <summary>Loads the form again in that language: its resources applied anew.</summary>
        private void Reload(CultureInfo language)
        {
            var resources = Resources(language);
            // Only the ApplyResources statements run again, on the components already made,
            // whereas Visual Studio reloads the whole form.
            foreach (var line in _lines.Where(l => ApplyResources.IsMatch(l)))
                Run(line, resources);
            LoadComplete?.Invoke(this, EventArgs.Empty);
        }

        private object Component(string name) => name == null ? RootComponent : Components[name];

        /// <summary>One statement of InitializeComponent.</summary>
        private void Run(string line, Dictionary<string, object> resources)
        {
            // Only four statement shapes are run, one trimmed line each: component creation,
            // ApplyResources, Controls.Add and string assignments. Any other statement, such as a
            // number, size or event hookup, or one spanning lines, is ignored, unlike Visual
            // Studio's designer, which deserializes all of InitializeComponent.
            Match m;
            if ((m = NewComponent.Match(line)).Success)
            {
                // Types are looked up only in the Windows Forms assembly and by Type.GetType, so a
                // component from another referenced assembly is skipped, where Visual Studio
                // resolves it through the project's references.
                var type = typeof(Form).Assembly.GetType(m.Groups[2].Value) ?? typeof(Form).Assembly.GetType("System.Windows.Forms." + m.Groups[2].Value)
                           ?? Type.GetType(m.Groups[2].Value);
                if (type != null && typeof(IComponent).IsAssignableFrom(type))
                    Add((IComponent)Activator.CreateInstance(type), m.Groups[1].Value);
            }
            else if ((m = ApplyResources.Match(line)).Success && Component(m.Groups[1].Success ? m.Groups[1].Value : null) is object target)
            {
                foreach (var r in resources.Where(r => r.Key.StartsWith(m.Groups[2].Value + ".") && r.Key.IndexOf('.', m.Groups[2].Value.Length + 1) < 0))
                    SetProperty(target, r.Key.Substring(m.Groups[2].Value.Length + 1), r.Value);
            }
            else if ((m = AddControl.Match(line)).Success)
            {
                if (Component(m.Groups[1].Success ? m.Groups[1].Value : null) is Control parent && Components[m.Groups[2].Value] is Control child)
                    parent.Controls.Add(child);
            }
            else if ((m = SetText.Match(line)).Success && Component(m.Groups[1].Success ? m.Groups[1].Value : null) is object target2)
                SetProperty(target2, m.Groups[2].Value, m.Groups[3].Value.Replace("\"\"", "\""));
        }

        private static void SetProperty(object target, string name, object value)
        {
            var property = TypeDescriptor.GetProperties(target)[name];
            if (property != null && !property.IsReadOnly && (value == null || property.PropertyType.IsInstanceOfType(value)))
                property.SetValue(target, value);
        }

        /// <summary>Also what the components' sites answer, so TypeDescriptor finds the root's extender properties.</summary>
        protected override object GetService(Type serviceType)
            => serviceType == typeof(IDesignerHost) || serviceType == typeof(IContainer) || serviceType == typeof(IExtenderListService) ? this
             : serviceType == typeof(ISelectionService) ? _selection : serviceType == typeof(IComponentChangeService) ? _changes : (object)null;
        object IServiceProvider.GetService(Type serviceType) => GetService(serviceType);

        private readonly SelectionServiceImpl _selection = new SelectionServiceImpl();
        private readonly ComponentChangeServiceImpl _changes = new ComponentChangeServiceImpl();
        private readonly LocalizationProvider _localization;
        public IExtenderProvider[] GetExtenderProviders() => new IExtenderProvider[] { _localization };

        /// <summary>The root's Localizable and Language (the designer's language; the default language is the invariant culture).</summary>
        [ProvideProperty("Localizable", typeof(IComponent)), ProvideProperty("Language", typeof(IComponent))]
        private sealed class LocalizationProvider : IExtenderProvider
        {
            internal bool Localizable;
            private CultureInfo _language = CultureInfo.InvariantCulture;
            private readonly DesignerHostImpl _host;

            public LocalizationProvider(DesignerHostImpl host) => _host = host;

            public bool CanExtend(object extendee) => extendee is IComponent c && c.Site?.Container is DesignerHostImpl host && host.RootComponent == c;
            public bool GetLocalizable(IComponent component) => Localizable;
            public void SetLocalizable(IComponent component, bool value) => Localizable = value;
            public CultureInfo GetLanguage(IComponent component) => _language;
            public void SetLanguage(IComponent component, CultureInfo value)
            {
                _language = value ?? CultureInfo.InvariantCulture;
                _host.Reload(_language);
            }
        }
    }

    /// <summary>The components selected in the designer.</summary>
    internal sealed partial class SelectionServiceImpl : ISelectionService
    {
        private ICollection _selected = new object[0];

        public bool GetComponentSelected(object component) => _selected.Cast<object>().Contains(component);
        /// <summary>
        /// Replaces the selection without raising SelectionChanging or SelectionChanged, which
        /// Visual Studio's selection service raises.
        /// </summary>
        public void SetSelectedComponents(ICollection components) => _selected = components ?? new object[0];
    }

    /// <summary>Tells of changes made to the designer's components (property descriptors of sited components call it).</summary>
    internal sealed partial class ComponentChangeServiceImpl : IComponentChangeService
    {
        public event ComponentChangingEventHandler ComponentChanging;
        public event ComponentChangedEventHandler ComponentChanged;

        public void OnComponentChanging(object component, MemberDescriptor member)
            => ComponentChanging?.Invoke(this, new ComponentChangingEventArgs(component, member));

        public void OnComponentChanged(object component, MemberDescriptor member, object oldValue, object newValue)
            => ComponentChanged?.Invoke(this, new ComponentChangedEventArgs(component, member, oldValue, newValue));
    }
}
