// Stand-in for Visual Studio: an option page whose public properties are kept in a settings file
// (one XML file per page type under the user's application data).
using System;
using System.ComponentModel;
using System.IO;
using System.Xml.Linq;

namespace Microsoft.VisualStudio.Shell
{
    public class DialogPage : Component
    {
        public enum ApplyKind { Apply, Cancel, CancelNoNavigate }

        public class PageApplyEventArgs : EventArgs
        {
            public ApplyKind ApplyBehavior { get; set; } = ApplyKind.Apply;
        }

        /// <summary>
        /// Settings live in an XML file per page type under the user's application data. Visual
        /// Studio's DialogPage keeps them in its own settings store under the user's registry root
        /// instead.
        /// </summary>
        private string SettingsFile => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
            "VisualStudioStandIn", "DialogPage", GetType().FullName + ".xml");

        private XElement _stored;

        private PropertyDescriptorCollection StoredProperties()
        {
            var result = new PropertyDescriptorCollection(null);
            foreach (PropertyDescriptor p in TypeDescriptor.GetProperties(this, new Attribute[] { DesignerSerializationVisibilityAttribute.Visible }))
                if (!p.IsReadOnly && p.Converter != null && p.Converter.CanConvertFrom(typeof(string)))
                    result.Add(p);
            return result;
        }

        public virtual void LoadSettingsFromStorage()
        {
            _stored = File.Exists(SettingsFile) ? XElement.Load(SettingsFile) : new XElement("Settings");
            foreach (PropertyDescriptor p in StoredProperties())
                LoadSettingFromStorage(p);
        }

        protected virtual void LoadSettingFromStorage(PropertyDescriptor prop)
        {
            var value = _stored?.Element(prop.Name);
            if (value != null)
                prop.SetValue(this, prop.Converter.ConvertFromInvariantString(value.Value));
        }

        public virtual void SaveSettingsToStorage()
        {
            var root = new XElement("Settings");
            foreach (PropertyDescriptor p in StoredProperties())
            {
                var value = p.GetValue(this);
                if (value != null)
                    root.Add(new XElement(p.Name, p.Converter.ConvertToInvariantString(value)));
            }
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile));
            root.Save(SettingsFile);
            _stored = root;
        }

        /// <summary>Forgets the stored values.</summary>
        public virtual void ResetSettings()
        {
            if (File.Exists(SettingsFile))
                File.Delete(SettingsFile);
            _stored = new XElement("Settings");
        }

        protected virtual void OnApply(PageApplyEventArgs e)
        {
            if (e.ApplyBehavior == ApplyKind.Apply)
                SaveSettingsToStorage();
        }

        internal void RaiseApply(ApplyKind kind) => OnApply(new PageApplyEventArgs { ApplyBehavior = kind });
    }
}
