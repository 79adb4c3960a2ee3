/*
 * Defines the Visual Studio options page for web site and web application projects, holding two
 * scanning flags and six template paths split by VB.NET and C#. SetDefaultValues is called from
 * both the constructor and ResetSettings, so the page starts from the same values either way.
 * Loading from storage then replaces those values, and any exception it throws is discarded.
 * OnApply runs the base apply and only then raises the Apply event, which carries no data.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Shell;

using MultiLang;
using MultiLangBase;

namespace MultiLangServices
{
    /// <summary>
    /// Web site project options
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WebProjectOptions : DialogPage
    {
        /// <summary>
        /// Delegate type for Apply event
        /// </summary>
        public delegate void ApplyDelegate();

        /// <summary>
        /// Listeners get no arguments and must read the changed settings from this page's
        /// properties after the event fires.
        /// </summary>
        public event ApplyDelegate Apply;

        /// <summary>
        /// Constructor
        /// </summary>
        public WebProjectOptions()
        {
            // Gives every property a value before anything is loaded; properties with nothing
            // stored keep these.
            SetDefaultValues();
        }

        /// <summary>
        /// Reset the settings
        /// </summary>
        public override void ResetSettings()
        {
            // The order matters: reapplying the defaults after the base reset leaves the page
            // matching a freshly constructed one.
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// Set all properties to default values
        /// </summary>
        void SetDefaultValues()
        {
            // Combines to the literal text %MultiLangRoot%\Templates\WebProjects\VB\MlString.vb;
            // the macro stays unexpanded in the stored setting.
            this.Web_VBMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebProjects\VB\MlString.vb");
            // Web applications get their own template folder (WebApplications), separate from the
            // web site folder (WebProjects) used above, even though the file name MlString.vb is
            // the same.
            this.WebApp_VBMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebApplications\VB\MlString.vb");
            this.Web_VBLangSelectTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebProjects\VB\SelectLanguage.ascx");
            this.Web_CSMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebProjects\CS\MlString.cs");
            this.WebApp_CSMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebApplications\CS\MlString.cs");
            this.Web_CSLangSelectTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebProjects\CS\SelectLanguage.ascx");
            // Both flags match their DefaultValue(false) attributes.
            WebShowAllProperties = false;
            WebScanCodeInAspFiles = false;
        }

        /// <summary>
        /// Load a particular property from storage
        /// </summary>
        /// <param name="prop"></param>
        protected override void LoadSettingFromStorage(PropertyDescriptor prop)
        {
            // A failure while loading this single property is swallowed, so the rest of the load
            // can continue.
            try
            {
                base.LoadSettingFromStorage(prop);
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Load data from registry
        /// </summary>
        public override void LoadSettingsFromStorage()
        {
            // Any exception from the bulk load is discarded, so a bad stored value does not stop
            // the page from opening with its in-memory values.
            try
            {
                base.LoadSettingsFromStorage();
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Show all text properties and not only localizable properties
        /// </summary>
        [ml_Category(221, "Web projects")]
        [ml_DisplayName(222, "Show all text properties")]
        [ml_Description(223, "Show all text properties and not only properties with the Localizable attribute.")]
        [DefaultValue(false)]
        public bool WebShowAllProperties { set; get; }

        /// <summary>
        /// Scan embedded code
        /// </summary>
        [ml_Category(221, "Web projects")]
        [ml_DisplayName(224, "Scan code in ASP files")]
        [ml_Description(225, "Scan script code embedded in ASP files.")]
        [DefaultValue(false)]
        public bool WebScanCodeInAspFiles { set; get; }

        /// <summary>
        /// The template paths use the plain ComponentModel attributes instead of the numbered ml_
        /// attributes, and they have no DefaultValue attribute. Their defaults come only from
        /// SetDefaultValues.
        /// </summary>
        [Category("Web projects VB.NET")]
        [DisplayName("MLString template for web sites")]
        [Description("This is the template file for the module MLString.vb.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Web_VBMlStringTemplate { get; set; }

        [Category("Web projects VB.NET")]
        [DisplayName("MLString template for web apps")]
        [Description("This is the template file for the module MLString.vb.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WebApp_VBMlStringTemplate { get; set; }

        [Category("Web projects VB.NET")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Web_VBLangSelectTemplate { get; set; }

        /// <summary>
        /// The C# templates mirror the VB.NET set in a separate "Web projects C#" category.
        /// </summary>
        [Category("Web projects C#")]
        [DisplayName("MLString template for web sites")]
        [Description("This is the template file for the module MLString.cs.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Web_CSMlStringTemplate { get; set; }

        [Category("Web projects C#")]
        [DisplayName("MLString template for web apps")]
        [Description("This is the template file for the module MLString.cs.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WebApp_CSMlStringTemplate { get; set; }

        [Category("Web projects C#")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Web_CSLangSelectTemplate { get; set; }

        /// <summary>
        /// Apply was pressed
        /// </summary>
        /// <param name="e"></param>
        protected override void OnApply(PageApplyEventArgs e)
        {
            // Applying in the base first means subscribers read the committed values.
            base.OnApply(e);
            Apply?.Invoke();
        }
    }
}
