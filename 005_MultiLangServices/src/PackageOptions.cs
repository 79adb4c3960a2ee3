using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.IO;
using Microsoft.VisualStudio.Shell;

namespace MultiLangServices
{
    /// <summary>
    /// Options page for smart-device templates. AutoDual and ComVisible expose the page's public
    /// properties to COM automation clients as well as to the Options dialog's property grid.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class SmartDeviceOptions : DialogPage
    {
        /// <summary>
        /// Apply is raised after OnApply and passes no arguments, so subscribers must read the
        /// properties they need from the page itself.
        /// </summary>
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        /// <summary>
        /// Defaults are assigned here so the page has usable paths before any stored settings are
        /// loaded over them.
        /// </summary>
        public SmartDeviceOptions()
        {
            SetDefaultValues();
        }

        /// <summary>
        /// The paths are reassigned after the base reset, so a reset leaves the page with the same
        /// values the constructor gives it.
        /// </summary>
        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// Paths keep the literal %MultiLangRoot% token instead of an expanded folder;
        /// ExpandPathMacros resolves it when a real path is needed. Path.Combine("%MultiLangRoot%",
        /// @"Templates\SmartDevice\MlString.vb") gives
        /// "%MultiLangRoot%\Templates\SmartDevice\MlString.vb"; the backslash is inserted because
        /// the first part does not end with one.
        /// </summary>
        private void SetDefaultValues()
        {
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
        /// Category sets the heading this property appears under in the property grid, and the
        /// Editor attribute makes the grid open MLFileNameEditor to pick the file.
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
        /// base.OnApply runs before Apply is raised, so the base page has finished applying when
        /// subscribers read the values. Apply is raised on every call, whatever e.ApplyBehavior
        /// holds, and only when at least one handler is attached.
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
    /// Options page for the translation-memory database: the connection mode and where each
    /// database lives. Loading moves the SQL Server Compact and SQLite files to a per-user copy.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class TranslationMemoryOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        public TranslationMemoryOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// Only the two file-based databases get a %MultiLangRoot% default; the Access path and
        /// connection string start empty. The SQLite default is
        /// "%MultiLangRoot%\GlobalTranslations.sqlite" until LoadSettingsFromStorage redirects it.
        /// </summary>
        private void SetDefaultValues()
        {
            this.GlobalDBAlwaysScan = true;
            this.GlobalDBConnectionMode = enumGbdConnectionMode.SQLite;
            this.GlobalDBConnectString = String.Empty;
            this.GlobalDBAccessFileName = string.Empty;
            this.GlobalDBSQLCompactFileName = Path.Combine("%MultiLangRoot%", @"GlobalTranslations.sdf");
            this.GlobalDBSQLiteFileName = Path.Combine("%MultiLangRoot%", @"GlobalTranslations.sqlite");
            this.GlobalDBStoreAll = true;

        }

        [Category("Translation Memory")]
        [DisplayName("Always search")]
        [Description("Always search the global database for translations following a scan.")]
        [DefaultValue(true)]
        public bool GlobalDBAlwaysScan { get; set; }

        [Category("Translation Memory")]
        [DisplayName("Save all translations")]
        [Description("Save all translations to the global database.")]
        [DefaultValue(false)]
        public bool GlobalDBStoreAll { get; set; }

        /// <summary>
        /// According to the property descriptions, only the path or connection string that matches
        /// this mode applies; the other properties keep their values when the mode changes.
        /// </summary>
        [Category("Translation Memory")]
        [DisplayName("Database connection mode")]
        [Description("Database type: Access, SQL Server Compact or generic ADO Connection string.")]
        [DefaultValue(typeof(enumGbdConnectionMode), "SQLServerCompact")]
        public enumGbdConnectionMode GlobalDBConnectionMode { get; set; }

        [Category("Translation Memory")]
        [DisplayName("Access Database")]
        [Description("Path to global database in access format. Only relevant for connection mode = access")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string GlobalDBAccessFileName { get; set; }

        [Category("Translation Memory")]
        [DisplayName("Connection string")]
        [Description("Generic ADO Connection string to global database. Only relevant for connection mode = connection string")]
        [Editor(typeof(ConnectionStringEditor), typeof(UITypeEditor))]
        public string GlobalDBConnectString { get; set; }

        [Category("Translation Memory")]
        [DisplayName("SQL Server Compact Database")]
        [Description("Path to global database in SQL Server compact database format. Only relevant for connection mode = SQLCompact")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string GlobalDBSQLCompactFileName { get; set; }

        [Category("Translation Memory")]
        [DisplayName("SQLite Database")]
        [Description("Path to global database in SQLite database format. Only relevant for connection mode = SQLite")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string GlobalDBSQLiteFileName { get; set; }

        protected override void OnApply(PageApplyEventArgs e)
        {
            base.OnApply(e);
            //
            // Tell others that the values have been changed.
            //
            if (Apply != null)
                Apply();
        }

        /// <summary>
        /// Loads the specified settings.
        /// </summary>
        public override void LoadSettingsFromStorage()
        {
            // Stored values are loaded first because the checks below compare against what was
            // saved, not against the constructor defaults.
            base.LoadSettingsFromStorage();
            //
            // Fix path if needed
            //
            try
            {
                // The default is compared in its unexpanded form. A setting still equal to the
                // literal token string was never changed, so it is moved to the per-user copy even
                // when the installed file exists.
                string sDefault2 = Path.Combine("%MultiLangRoot%", @"GlobalTranslations.sdf");
                // sFixedDefault2 is the installed file that the per-user copy is made from.
                string sFixedDefault2 = sDefault2.ExpandPathMacros();
                string sExpanded2 = GlobalDBSQLCompactFileName.ExpandPathMacros();
                // A configured path whose expanded file does not exist is also redirected, so a
                // custom path that has gone missing falls back to the per-user copy. Any exception
                // in this block, for example a missing installed file or an unset
                // MultilangAppData, is caught and leaves the setting as loaded.
                if ((sDefault2 == GlobalDBSQLCompactFileName) || (!File.Exists(sExpanded2)))
                {
                    //
                    // Copy file from program files folder to MultilangAppData folder
                    //
                    string sNewName = Path.Combine(GlobalService.MultilangAppData, "GlobalTranslations.sdf");
                    // An existing per-user copy is never overwritten, so translations stored there
                    // survive later loads. Only the first relocation copies from the installed
                    // location.
                    if (!File.Exists(sNewName))
                        File.Copy(sFixedDefault2, sNewName);
                    //
                    // Set new path and save it
                    //
                    GlobalDBSQLCompactFileName = sNewName;
                    // Once the new path is saved, the next load finds a non-default path that
                    // exists and skips this block.
                    SaveSettingsToStorage();
                }
            }
            catch (Exception) { }
            //
            // Fix path for SQLite database
            //
            try
            {
                // The SQLite file goes through the same steps in its own try block, so a failure
                // with the SQL Server Compact file does not stop this one.
                string sDefault2 = Path.Combine("%MultiLangRoot%", @"GlobalTranslations.sqlite");
                string sFixedDefault2 = sDefault2.ExpandPathMacros();
                string sExpanded2 = GlobalDBSQLiteFileName.ExpandPathMacros();
                if ((sDefault2 == GlobalDBSQLiteFileName) || (!File.Exists(sExpanded2)))
                {
                    //
                    // Copy file from program files folder to MultilangAppData folder
                    //
                    string sNewName = Path.Combine(GlobalService.MultilangAppData, "GlobalTranslations.sqlite");
                    // As above, an existing per-user SQLite copy is kept as it is.
                    if (!File.Exists(sNewName))
                        File.Copy(sFixedDefault2, sNewName);
                    //
                    // Set new path and save it
                    //
                    GlobalDBSQLiteFileName = sNewName;
                    // Saving the per-user path stops this block from running again on later loads.
                    SaveSettingsToStorage();
                }
            }
            catch (Exception) { }
        }
    }

    /// <summary>
    /// Options page for web site and web application templates, plus two scanning switches.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WebProjectOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        public WebProjectOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// Web sites and web applications take their MLString templates from separate folders,
        /// WebProjects and WebApplications. Both kinds share one language selection template per
        /// language, an .ascx file from the WebProjects folder.
        /// </summary>
        private void SetDefaultValues()
        {
            this.Web_VBMlStringTemplate =
                Path.Combine("%MultiLangRoot%", @"Templates\WebProjects\VB\MlString.vb");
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
            // Both switches start off, matching their DefaultValue attributes, so the property
            // grid shows them as unchanged after a reset.
            this.WebShowAllProperties = false;
            this.WebScanCodeInAspFiles = false;
        }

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

        [Category("Web projects")]
        [DisplayName("Show all text properties")]
        [Description("Show all text properties and not only properties with the Localizable attribute.")]
        [DefaultValue(false)]
        public bool WebShowAllProperties { get; set; }

        [Category("Web projects")]
        [DisplayName("Scan code in ASP files")]
        [Description("Scan script code embedded in ASP files.")]
        [DefaultValue(false)]
        public bool WebScanCodeInAspFiles { get; set; }

        /// <summary>
        /// Same order as the other pages: the base applies first, then Apply is raised on every
        /// call.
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
    /// Options page for Windows Forms templates in VB.NET, C# and managed C++, including the
    /// MLRuntime project templates.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WindowsFormsOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        public WindowsFormsOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// Managed C++ needs five template files, where VB.NET and C# need one per item: .cpp and
        /// .h for MLString, and .cpp, .h and .ResX for the selection dialog.
        /// </summary>
        private void SetDefaultValues()
        {
            this.VBMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MlString.vb");
            this.VBLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.vb");
            this.CSMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MlString.cs");
            this.CSLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.cs");
            this.CPPMlStringTemplate_cpp = Path.Combine("%MultiLangRoot%", @"Templates\MlString.cpp");
            this.CPPMlStringTemplate_h = Path.Combine("%MultiLangRoot%", @"Templates\MlString.h");
            this.CPPLangSelectTemplate_cpp = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.cpp");
            this.CPPLangSelectTemplate_h = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.h");
            this.CPPLangSelectTemplate_resx = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.ResX");
            this.VBMLRuntimeTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MLRuntimeVB\MLRuntime.vbproj");
            this.CSMLRuntimeTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MLRuntimeCS\MLRuntime.csproj");
            this.RefreshLocalization = false;
        }

        [Category("VB.NET")]
        [DisplayName("MLString template file")]
        [Description("This is the template file for the module MLString.vb.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string VBMlStringTemplate { get; set; }

        [Category("VB.NET")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string VBLangSelectTemplate { get; set; }

        [Category("C#")]
        [DisplayName("MLString template file")]
        [Description("This is the template file for the module MLString.cs.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CSMlStringTemplate { get; set; }

        [Category("C#")]
        [DisplayName("Language selection template")]
        [Description("This is the template file for the language selection dialog.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CSLangSelectTemplate { get; set; }

        [Category("Managed C++")]
        [DisplayName("mlstring.cpp template file")]
        [Description("This is the template file for the module mlstring.cpp.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CPPMlStringTemplate_cpp { get; set; }

        [Category("Managed C++")]
        [DisplayName("mlstring.h template file")]
        [Description("This is the template file for the module mlstring.h.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CPPMlStringTemplate_h { get; set; }

        [Category("Managed C++")]
        [DisplayName("Language selection template (.cpp)")]
        [Description("This is the template file for the language selection dialog (.cpp file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CPPLangSelectTemplate_cpp { get; set; }

        [Category("Managed C++")]
        [DisplayName("Language selection template (.h)")]
        [Description("This is the template file for the language selection dialog (.h file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CPPLangSelectTemplate_h { get; set; }

        [Category("Managed C++")]
        [DisplayName("Language selection template (.resx)")]
        [Description("This is the template file for the language selection dialog (.resx file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CPPLangSelectTemplate_resx { get; set; }

        /// <summary>
        /// This property is declared after the C++ properties but appears under VB.NET, because the
        /// grid groups properties by Category, not by declaration order.
        /// </summary>
        [Category("VB.NET")]
        [DisplayName("MLRuntime project template")]
        [Description("This is the template file for the MLRuntime project.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string VBMLRuntimeTemplate { get; set; }

        [Category("C#")]
        [DisplayName("MLRuntime project template")]
        [Description("This is the template file for the MLRuntime project.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CSMLRuntimeTemplate { get; set; }

        [Category("General")]
        [DisplayName("Refresh the localization after scan")]
        [Description("Refresh the localization of Windows Forms components by setting and resetting the language after each scan")]
        [DefaultValue(false)]
        public bool RefreshLocalization { get; set; }

        /// <summary>
        /// Same order as the other pages: the base applies first, then Apply is raised on every
        /// call.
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
    /// Options page for Windows Store templates; every property sits under the single Windows Store
    /// category.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WindowsStoreOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        public WindowsStoreOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// The selection dialog is one shared .xaml file plus a code-behind file per language, for
        /// example "%MultiLangRoot%\Templates\WindowsStore\SelectLanguage.xaml.cs" for C#. The
        /// MLRuntime projects sit in the MLRuntimeVB and MLRuntimeCS subfolders.
        /// </summary>
        private void SetDefaultValues()
        {
            this.WinStore_VBMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WindowsStore\MlString.vb");
            this.WinStore_CSMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WindowsStore\MlString.cs");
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
        /// Same order as the other pages: the base applies first, then Apply is raised on every
        /// call.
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
    /// Options page for WPF and Silverlight templates: the Lang markup extension, the support code
    /// module and the selection dialog.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class WPFProjectOptions : DialogPage
    {
        public delegate void ApplyDelegate();

        public event ApplyDelegate Apply;

        public WPFProjectOptions()
        {
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            SetDefaultValues();
        }

        /// <summary>
        /// These paths use the same split as the Windows Store page: one .xaml dialog file shared
        /// by both languages, with separate .vb and .cs code-behind files, all under Templates\WPF.
        /// </summary>
        private void SetDefaultValues()
        {
            this.WpfXamlLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml");
            this.WpfVbLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml.vb");
            this.WpfCsLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml.cs");
            this.VBMLWpfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLWpf.vb");
            this.CSMLWpfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLWpf.cs");
            this.VBLangExtensionTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLExtension.vb");
            this.CSLangExtensionTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLExtension.cs");
        }

        [Category("WPF and Silverlight")]
        [DisplayName("Lang markup extension (VB.NET)")]
        [Description("Code file with markup extension Lang for WPF and Silverlight projects.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string VBLangExtensionTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Lang markup extension (C#)")]
        [Description("Code file with markup extension Lang for WPF and Silverlight projects.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CSLangExtensionTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Support code module (VB.NET)")]
        [Description("Code file with support code for WPF and Silverlight projects.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string VBMLWpfTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Support code module (C#)")]
        [Description("Code file with support code for WPF and Silverlight projects.")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string CSMLWpfTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Language selection template (.xaml)")]
        [Description("This is the template file for the language selection dialog (.xaml file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WpfXamlLangSelectTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Language selection template (.vb)")]
        [Description("This is the template file for the language selection dialog (.vb file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WpfVbLangSelectTemplate { get; set; }

        [Category("WPF and Silverlight")]
        [DisplayName("Language selection template (.cs)")]
        [Description("This is the template file for the language selection dialog (.cs file).")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string WpfCsLangSelectTemplate { get; set; }

        /// <summary>
        /// Same order as the other pages: the base applies first, then Apply is raised on every
        /// call.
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
