/*
 * Holds the C++/MFC settings of an options page: six template file paths, three defaults for MFC
 * satellite DLLs and the string table, and fifteen flags that select which resource types are
 * copied to all languages. The constructor and ResetSettings both fill every property through
 * SetDefaultValues, and values read from the settings store then overwrite those defaults. A load
 * that throws is swallowed, so anything it did not assign keeps its default. After the user
 * applies the page, the Apply event tells subscribers, who must read the new values from the
 * page's properties.
 */
using Microsoft.VisualStudio.Shell;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System;
using System.Drawing.Design;
using MultiLang;
using MultiLangBase;

namespace MultiLangServices
{
    /// <summary>
    /// AutoDual and ComVisible expose the page to COM automation, which lets the options be read
    /// through EnvDTE properties.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    public class CppMfcOptions : DialogPage
    {
        /// <summary>
        /// The delegate takes no arguments and returns nothing, so handlers learn nothing about
        /// what changed and must read this page's properties themselves.
        /// </summary>
        public delegate void ApplyDelegate();
        /// <summary>
        /// Only OnApply raises this event. It stays null while nobody has subscribed.
        /// </summary>
        public event ApplyDelegate Apply;

        /// <summary>
        /// Defaults are set in code because DefaultValue attributes only describe defaults to the
        /// grid and do not assign them.
        /// </summary>
        public CppMfcOptions()
        {
            // This runs before anything is read from storage. A property with no stored value, or
            // one that fails to load, therefore keeps the value assigned here.
            SetDefaultValues();
        }

        /// <summary>
        /// Base reset runs first so SetDefaultValues has the final say over the values it covers.
        /// </summary>
        public override void ResetSettings()
        {
            base.ResetSettings();

            // Reset and a freshly built page use the same method, so both start from the same
            // values.
            SetDefaultValues();
        }

        /// <summary>
        /// Must agree with the DefaultValue attributes below, or the grid shows values as changed
        /// right after a reset.
        /// </summary>
        void SetDefaultValues()
        {
            // Path.Combine does not expand environment variables, so the stored text keeps the
            // placeholder literally, e.g. "%MultiLangRoot%\Templates\Unmanaged\MlString.cpp".
            Unmanaged_MlString_cpp = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\MlString.cpp");
            // Each template default is built the same way, e.g.
            // "%MultiLangRoot%\Templates\Unmanaged\MlString.h". Only the satellite project
            // template lies in a different folder, Templates\MfcSatelliteDll.
            Unmanaged_MlString_h = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\MlString.h");
            Unmanaged_SatelliteDll_prj = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\MfcSatelliteDll\Satellite.vcxproj");
            Unmanaged_SelectTemplate_cpp = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.cpp");
            Unmanaged_SelectTemplate_h = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.h");
            Unmanaged_SelectTemplate_ini = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.ini");

            // Two of these three defaults are true and MfcAllStringsInStringTable is false, as in
            // their DefaultValue attributes.
            MfcSatelliteDllDefault = true;
            MfcAllStringsInStringTable = false;
            GenerateMfcSatelliteDllsDefault = true;

            // All fifteen resource-type flags default to true, matching each DefaultValue(true). A
            // new resource type needs a line here as well as its property.
            mLocalizedCopyOf_ACCELERATORS = true;
            mLocalizedCopyOf_BITMAP = true;
            mLocalizedCopyOf_CURSOR = true;
            mLocalizedCopyOf_FONT = true;
            mLocalizedCopyOf_HTML = true;
            mLocalizedCopyOf_ICON = true;
            mLocalizedCopyOf_MESSAGETABLE = true;
            mLocalizedCopyOf_RT_RIBBON_XML = true;
            mLocalizedCopyOf_CODE = true;
            mLocalizedCopyOf_TOOLBAR = true;
            mLocalizedCopyOf_TYPELIB = true;
            mLocalizedCopyOf_FILE = true;
            mLocalizedCopyOf_PNG = true;
            mLocalizedCopyOf_RCDATA = true;
            mLocalizedCopyOf_RT_MANIFEST = true;
        }

        /// <summary>
        /// Load errors for one setting are swallowed so that setting keeps the value already set by
        /// SetDefaultValues.
        /// </summary>
        protected override void LoadSettingFromStorage(PropertyDescriptor prop)
        {
            try
            {
                // The exception is caught for this one property, so a bad stored entry does not
                // undo values that were already assigned.
                base.LoadSettingFromStorage(prop);
            }
            catch (Exception)
            {
                //ignore错误，使用默认值
            }
        }

        /// <summary>
        /// Same for a whole load: a failure leaves every property at its default instead of
        /// stopping the page.
        /// </summary>
        public override void LoadSettingsFromStorage()
        {
            try
            {
                // If the bulk load throws partway through, properties assigned before the failure
                // keep their loaded values and the rest keep their defaults.
                base.LoadSettingsFromStorage();
            }
            catch (Exception)
            {
                //ignore错误，使用默认值
            }
        }

        /// <summary>
        /// In each flag below, the text in DisplayName repeats the suffix of the property name,
        /// e.g. BITMAP for mLocalizedCopyOf_BITMAP. Keep the name, the attribute and
        /// SetDefaultValues in step when editing one.
        /// </summary>
        [Category("Create Localized Resources"), DisplayName("BITMAP")]
        [ml_Description(31, "Copy BITMAP resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_BITMAP { get; set; }

        [Category("Create Localized Resources"), DisplayName("CURSOR")]
        [ml_Description(32, "Copy CURSOR resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_CURSOR { get; set; }

        [Category("Create Localized Resources"), DisplayName("FONT")]
        [ml_Description(33, "Copy FONT resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_FONT { get; set; }

        [Category("Create Localized Resources"), DisplayName("HTML")]
        [ml_Description(34, "Copy HTML resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_HTML { get; set; }


        [Category("Create Localized Resources"), DisplayName("ICON")]
        [ml_Description(35, "Copy ICON resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_ICON { get; set; }

        [Category("Create Localized Resources"), DisplayName("MESSAGETABLE")]
        [ml_Description(36, "Copy MESSAGETABLE resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_MESSAGETABLE { get; set; }


        [Category("Create Localized Resources"), DisplayName("RT_RIBBON_XML")]
        [ml_Description(37, "Copy RT_RIBBON_XML resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_RT_RIBBON_XML { get; set; }


        [Category("Create Localized Resources"), DisplayName("CODE")]
        [ml_Description(38, "Copy CODE resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_CODE { get; set; }

        [Category("Create Localized Resources"), DisplayName("TYPELIB")]
        [ml_Description(39, "Copy TYPELIB resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_TYPELIB { get; set; }

        [Category("Create Localized Resources"), DisplayName("FILE")]
        [ml_Description(40, "Copy FILE resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_FILE { get; set; }

        [Category("Create Localized Resources"), DisplayName("PNG")]
        [ml_Description(41, "Copy PNG resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_PNG { get; set; }

        [Category("Create Localized Resources"), DisplayName("RT_MANIFEST")]
        [ml_Description(42, "Copy RT_MANIFEST resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_RT_MANIFEST { get; set; }

        /// <summary>
        /// The order of the properties here differs from the order of assignments in
        /// SetDefaultValues. Neither order matters, since each flag is set independently.
        /// </summary>
        [Category("Create Localized Resources"), DisplayName("ACCELERATORS")]
        [ml_Description(43, "Copy ACCELERATORS resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_ACCELERATORS { get; set; }

        [Category("Create Localized Resources"), DisplayName("TOOLBAR")]
        [ml_Description(44, "Copy TOOLBAR resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_TOOLBAR { get; set; }

        [Category("Create Localized Resources"), DisplayName("RCDATA")]
        [ml_Description(45, "Copy RCDATA resources to all languages.")]
        [DefaultValue(true)]
        public bool mLocalizedCopyOf_RCDATA { get; set; }

        /// <summary>
        /// The template paths carry no DefaultValue attribute, so the grid has nothing to compare
        /// them against; their defaults exist only in SetDefaultValues.
        /// </summary>
        [Category("Unmanaged C++/MFC"),
        DisplayName("mlstring.cpp template file"),
        Description("This is the template file for the module mlstring.cpp."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_MlString_cpp
        { get; set; }

        /// <summary>
        /// Unlike the resource flags, these paths use plain DisplayName and Description attributes,
        /// so their labels carry no string ID and stay in the text written here.
        /// </summary>
        [Category("Unmanaged C++/MFC"),
        DisplayName("mlstring.h template file"),
        Description("This is the template file for the module mlstring.h."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_MlString_h
        { get; set; }

        /// <summary>
        /// The satellite template is a .vcxproj file but uses the same file-name editor as the
        /// source templates.
        /// </summary>
        [Category("Unmanaged C++/MFC"),
        DisplayName("Satellite DLL project template file"),
        Description("This is the template file for a satellite DLL project."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_SatelliteDll_prj
        { get; set; }

        [Category("Unmanaged C++/MFC"),
        DisplayName("Language selection template (.cpp)"),
        Description("This is the template file for the language selection dialog (.cpp file)."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_SelectTemplate_cpp
        { get; set; }

        [Category("Unmanaged C++/MFC"),
        DisplayName("Language selection template (.h)"),
        Description("This is the template file for the language selection dialog (.h file)."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_SelectTemplate_h
        { get; set; }

        [Category("Unmanaged C++/MFC"),
        DisplayName("Language selection resources (.ini)"),
        Description("This INI file contains the dialog resource and resource symbols for the language selection dialog."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_SelectTemplate_ini
        { get; set; }

        /// <summary>
        /// These three booleans use ml_DisplayName as well as ml_Description, so both label and
        /// description have string IDs, 58 to 63.
        /// </summary>
        [Category("Unmanaged C++/MFC"), ml_DisplayName(58, "MFC satellite DLLs (default)")]
        [ml_Description(59, "Default option for MFC satellite DLLs in new projects.")]
        [DefaultValue(true)]
        public bool MfcSatelliteDllDefault { get; set; }

        [Category("Unmanaged C++/MFC"), ml_DisplayName(60, "Generate MFC satellite DLLs automatically (default)")]
        [ml_Description(61, "Default value for the option to generate for MFC satellite DLLs automatically.")]
        [DefaultValue(true)]
        public bool GenerateMfcSatelliteDllsDefault { get; set; }

        /// <summary>
        /// This is the only boolean on the page whose default is false. A reset turns it off again
        /// even if the user had enabled it.
        /// </summary>
        [Category("Unmanaged C++/MFC"), ml_DisplayName(62, "Save all to STRINGTABLE")]
        [ml_Description(63, "Save all strings to the STRINGTABLE in the .rc file.")]
        [DefaultValue(false)]
        public bool MfcAllStringsInStringTable { get; set; }

        /// <summary>
        /// Listeners are told only after the base has applied and stored the new values.
        /// </summary>
        protected override void OnApply(DialogPage.PageApplyEventArgs e)
        {
            base.OnApply(e);
            // The null-conditional call skips the event when nobody has subscribed. Handlers run
            // synchronously, so OnApply returns only after every handler has finished.
            Apply?.Invoke();
        }

    }
}
