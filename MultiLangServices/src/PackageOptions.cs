/*
 * Defines two Visual Studio options pages that store the paths of the template files used to
 * generate code for smart-device and Windows Store projects. DialogPage persists the public
 * properties and shows them in a property grid, grouped by Category and edited with
 * MLFileNameEditor. Each page sets its defaults in the constructor and again after ResetSettings.
 * Each default path starts with the literal "%MultiLangRoot%" placeholder, which this code leaves
 * unexpanded. OnApply raises the Apply event after the base class has handled the page, so
 * subscribers can reread the new values.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.IO;
using Microsoft.VisualStudio.Shell;
using MultiLangBase;

namespace MultiLangServices
{
    /// <summary>
    /// AutoDual and ComVisible expose the page's properties through COM, so they can also be read
    /// through Visual Studio automation.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class SmartDeviceOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        /// <summary>
        /// Raised with no arguments, so a subscriber reads the new values from the page itself.
        /// </summary>
        public event ApplyDelegate Apply;

        public SmartDeviceOptions()
        {
            SetDefaultValues();
        }

        /// <summary>
        /// The defaults are set after the base reset, so the properties end up holding the built-in
        /// template paths rather than whatever was loaded before.
        /// </summary>
        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        private void SetDefaultValues()
        {
            // Path.Combine only joins the pieces, so this stores
            // "%MultiLangRoot%\Templates\SmartDevice\MlString.vb" with the placeholder still in
            // it.
            this.SD_VBMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\SmartDevice\MlString.vb");
            this.SD_VBLangSelectTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\SmartDevice\SelectLanguage.vb");
            this.SD_CSMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\SmartDevice\MlString.cs");
            this.SD_CSLangSelectTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\SmartDevice\SelectLanguage.cs");
        }

        /// <summary>
        /// The two Smart device in VB entries cover the MLString module and the language selection
        /// dialog; the C# category below mirrors them.
        /// </summary>
        [Category("Smart device in VB")]
        [DisplayName("MLString template file")]
        [Description("This is the template file for the module MLString.vb.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string SD_VBMlStringTemplate { get; set; }

        [Category("Smart device in VB")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string SD_VBLangSelectTemplate { get; set; }

        [Category("Smart device in C#")]
        [DisplayName("MLString template file")]
        [Description("This is the template file for the module MLString.cs.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string SD_CSMlStringTemplate { get; set; }

        [Category("Smart device in C#")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string SD_CSLangSelectTemplate { get; set; }

        /// <summary>
        /// The base OnApply runs first, so the values are applied before Apply tells subscribers.
        /// When nothing has subscribed, the null check skips the call.
        /// </summary>
        protected override void OnApply(PageApplyEventArgs e)
        {
            base.OnApply(e);
            //
            // Tell others that the values have been changed.
            //
            if (Apply != null)
                Apply();
        }
    }

    /// <summary>
    /// Follows the same defaults, reset and Apply pattern as SmartDeviceOptions, for Windows Store
    /// templates.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WindowsStoreOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        /// <summary>
        /// Each page has its own delegate and event, so a subscriber to one page is not told about
        /// changes on the other.
        /// </summary>
        public event ApplyDelegate Apply;

        public WindowsStoreOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            // Restores the seven Windows Store template paths after the base reset, the same way
            // as the smart-device page.
            SetDefaultValues();
        }

        private void SetDefaultValues()
        {
            // Each language has an MLString file and an MLRuntime project template, and the
            // language selection page has a .xaml file plus one code-behind file per language.
            // Together they make seven defaults, all under
            // "%MultiLangRoot%\Templates\WindowsStore".
            this.WinStore_VBMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WindowsStore\MlString.vb");
            this.WinStore_CSMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WindowsStore\MlString.cs");
            // The MLRuntime defaults point at whole project files (.vbproj and .csproj) in
            // per-language subfolders, not at single source files.
            this.WinStore_VBMLRuntimeTemplate = Path.Combine("%MultiLangRoot%",
                    @"Templates\WindowsStore\MLRuntimeVB\MLRuntime.vbproj");
            this.WinStore_CSMLRuntimeTemplate = Path.Combine("%MultiLangRoot%",
                    @"Templates\WindowsStore\MLRuntimeCS\MLRuntime.csproj");
            this.WinStore_XamlLangSelectTemplate = Path.Combine("%MultiLangRoot%",
                @"Templates\WindowsStore\SelectLanguage.xaml");
            this.WinStore_VbLangSelectTemplate = Path.Combine("%MultiLangRoot%",
                @"Templates\WindowsStore\SelectLanguage.xaml.vb");
            this.WinStore_CsLangSelectTemplate = Path.Combine("%MultiLangRoot%",
                @"Templates\WindowsStore\SelectLanguage.xaml.cs");
        }

        [Category("Windows Store")]
        [DisplayName("C# MLString template for windows store projects")]
        [Description("This is the template file for the module MLString.cs.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_CSMlStringTemplate { get; set; }

        [Category("Windows Store")]
        [DisplayName("VB MLString template for windows store projects")]
        [Description("This is the template file for the module MLString.vb.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_VBMlStringTemplate { get; set; }

        [Category("Windows Store")]
        [DisplayName("C# MLRuntime project template for windows store projects")]
        [Description("This is the template file for the MLRuntime project.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_CSMLRuntimeTemplate { get; set; }

        [Category("Windows Store")]
        [DisplayName("VB MLRuntime project template for windows store projects")]
        [Description("This is the template file for the MLRuntime project.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_VBMLRuntimeTemplate { get; set; }

        /// <summary>
        /// The .xaml template is shared by both languages, while the code-behind templates below
        /// are split into .vb and .cs.
        /// </summary>
        [Category("Windows Store")]
        [DisplayName("Language selection template (.xaml)")]
        [Description("This is the template file for the language selection dialog (.xaml file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_XamlLangSelectTemplate { get; set; }

        [Category("Windows Store")]
        [DisplayName("Language selection template (.vb)")]
        [Description("This is the template file for the language selection dialog (.vb file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_VbLangSelectTemplate { get; set; }

        [Category("Windows Store")]
        [DisplayName("Language selection template (.cs)")]
        [Description("This is the template file for the language selection dialog (.cs file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WinStore_CsLangSelectTemplate { get; set; }

        /// <summary>
        /// Applies the values before raising Apply, the same order as SmartDeviceOptions.OnApply.
        /// </summary>
        protected override void OnApply(PageApplyEventArgs e)
        {
            base.OnApply(e);
            //
            // Tell others that the values have been changed.
            //
            if (Apply != null)
                Apply();
        }
    }

}
