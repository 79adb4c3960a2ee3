using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.OLE.Interop;

namespace MultiLangServices
{
    /// <summary>
    /// AutoDual exposes the public members to COM through a generated dual interface, so adding,
    /// removing or reordering public members changes that interface for COM callers.
    /// </summary>
    [ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual)]
    public class CppMfcOptions : DialogPage
    {
        public CppMfcOptions() : base()
        {
            // Every property gets a value here, because the DefaultValue attributes only tell the
            // property grid what counts as default and never set anything.
            SetDefaultValues();
        }

        public override void ResetSettings()
        {
            base.ResetSettings();
            // Runs after the base reset so these values are the ones left in place.
            SetDefaultValues();
        }

        private void SetDefaultValues()
        {
            // Path.Combine does not expand environment variables, so the stored text keeps the
            // placeholder literally, e.g. "%MultiLangRoot%\Templates\Unmanaged\MlString.cpp".
            Unmanaged_MlString_cpp = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\MlString.cpp");
            Unmanaged_MlString_h = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\MlString.h");
            Unmanaged_SatelliteDll_prj = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\MfcSatelliteDll\Satellite.vcxproj");
            Unmanaged_SelectTemplate_cpp = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.cpp");
            Unmanaged_SelectTemplate_h = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.h");
            Unmanaged_SelectTemplate_ini = System.IO.Path.Combine("%MultiLangRoot%", @"Templates\Unmanaged\SelectLanguage.ini");

            // Keep these two values and the one below equal to the DefaultValue attributes on
            // their properties, or the grid shows them as changed right after a reset.
            MfcSatelliteDllDefault = true;
            MfcAllStringsInStringTable = false;


            GenerateMfcSatelliteDllsDefault = true;

            // All fifteen resource flags start true, matching their DefaultValue(true) attributes;
            // a new flag needs both an assignment here and a property below.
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
        /// Each flag's DisplayName is the resource type it controls.
        /// </summary>
        [Category("Create Localized Resources"),
        DisplayName("BITMAP"),
        Description("Copy BITMAP resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_BITMAP
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("CURSOR"),
        Description("Copy CURSOR resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_CURSOR
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("FONT"),
        Description("Copy FONT resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_FONT
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("HTML"),
        Description("Copy HTML resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_HTML
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("ICON"),
        Description("Copy ICON resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_ICON
        { get; set; }


        [Category("Create Localized Resources"),
        DisplayName("MESSAGETABLE"),
        Description("Copy MESSAGETABLE resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_MESSAGETABLE
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("RT_RIBBON_XML"),
        Description("Copy RT_RIBBON_XML resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_RT_RIBBON_XML
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("CODE"),
        Description("Copy CODE resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_CODE
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("TYPELIB"),
        Description("Copy TYPELIB resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_TYPELIB
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("FILE"),
        Description("Copy FILE resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_FILE
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("PNG"),
        Description("Copy PNG resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_PNG
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("RT_MANIFEST"),
        Description("Copy RT_MANIFEST resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_RT_MANIFEST
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("ACCELERATORS"),
        Description("Copy ACCELERATORS resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_ACCELERATORS
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("TOOLBAR"),
        Description("Copy TOOLBAR resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_TOOLBAR
        { get; set; }

        [Category("Create Localized Resources"),
        DisplayName("RCDATA"),
        Description("Copy RCDATA resources to all languages."),
        DefaultValue(true)]
        public bool mLocalizedCopyOf_RCDATA
        { get; set; }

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

        [Category("Unmanaged C++/MFC"),
        DisplayName("mlstring.h template file"),
        Description("This is the template file for the module mlstring.h."),
        Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string Unmanaged_MlString_h
        { get; set; }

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

        [Category("Unmanaged C++/MFC"),
        DisplayName("MFC satellite DLLs (default)"),
        Description("Default option for MFC satellite DLLs in new projects."),
        DefaultValue(true)]
        public bool MfcSatelliteDllDefault
        { get; set; }


        [Category("Unmanaged C++/MFC"),
        DisplayName("Generate MFC satellite DLLs automatically (default)"),
        Description("Default value for the option to generate for MFC satellite DLLs automatically."),
        DefaultValue(true)]
        public bool GenerateMfcSatelliteDllsDefault
        { get; set; }

        [Category("Unmanaged C++/MFC"),
        DisplayName("Save all to STRINGTABLE"),
        Description("Save all strings to the STRINGTABLE in the .rc file."),
        DefaultValue(false)]
        public bool MfcAllStringsInStringTable
        { get; set; }

        /// <summary>
        /// Carries no data; subscribers must read the applied values from this page's properties.
        /// </summary>
        public delegate void ApplyDelegate();
        public event ApplyDelegate Apply;
        /// <summary>
        /// Subscribers are notified after the base handling and whatever value e.ApplyBehavior
        /// holds.
        /// </summary>
        protected override void OnApply(DialogPage.PageApplyEventArgs e)
        {
            base.OnApply(e);
            // Notify event subscribers.
            if (Apply != null)
            {
                // Handlers run synchronously in subscription order; an exception from one leaves
                // OnApply and the remaining handlers are not called.
                Apply();
            }
        }
    }
}
