/*
 * Builds absolute paths to the template, help and project files that live under
 * GlobalService.MultiLangRoot. Each property is a getter with no backing field, so it calls
 * Path.Combine on every read and always reflects the root's value at that moment; the class holds
 * no state, so any instance gives the same results. The second argument of each combine is a
 * relative path with literal backslash separators, so the results are Windows-style paths. No
 * property checks that the file exists; callers that open the path see any missing-file error at
 * that point. Path.Combine throws ArgumentNullException if the root is null.
 */
using System.IO;
using MultiLang;

namespace MultiLangServices
{
    /// <summary>
    /// Stateless holder of template locations, grouped by the kind of project each template
    /// targets.
    /// </summary>
    public class TemplateFiles
    {
        public string VBMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MlString.vb"); } }
        public string VBLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SelectLanguage.vb"); } }

        /// <summary>
        /// The C# pair matches the VB pair above in file name and folder, differing only in
        /// extension.
        /// </summary>
        public string CSMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MlString.cs"); } }
        public string CSLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SelectLanguage.cs"); } }

        /// <summary>
        /// The C++ templates come as separate .cpp and .h properties, so a caller that needs a
        /// complete source pair must read both.
        /// </summary>
        public string CPPMlStringTemplate_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MlString.cpp"); } }
        public string CPPMlStringTemplate_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MlString.h"); } }

        public string CPPLangSelectTemplate_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SelectLanguage.cpp"); } }
        public string CPPLangSelectTemplate_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SelectLanguage.h"); } }
        /// <summary>
        /// Unlike the .cpp and .h pair above it, this template is a .ResX resource file.
        /// </summary>
        public string CPPLangSelectTemplate_resx { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SelectLanguage.ResX"); } }

        /// <summary>
        /// These point at project files inside their own subfolders, not at single source files, so
        /// any sibling files a caller needs must be found relative to the returned path.
        /// </summary>
        public string VBMLRuntimeTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MLRuntimeVB\MLRuntime.vbproj"); } }
        public string CSMLRuntimeTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MLRuntimeCS\MLRuntime.csproj"); } }

        /// <summary>
        /// The WPF select-language template is split into the XAML file and one code-behind per
        /// language; a caller picks the XAML path plus the VB or C# one.
        /// </summary>
        public string WpfXamlLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WPF\SelectLanguage.xaml"); } }
        public string WpfVbLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WPF\SelectLanguage.xaml.vb"); } }
        public string WpfCsLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WPF\SelectLanguage.xaml.cs"); } }

        /// <summary>
        /// Both extension templates sit in the WPF folder, next to the WPF select-language files.
        /// </summary>
        public string VBLangExtensionTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WPF\MLExtension.vb"); } }
        public string CSLangExtensionTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WPF\MLExtension.cs"); } }

        /// <summary>
        /// The help file sits directly under the root, not under the Templates folder like every
        /// other path here.
        /// </summary>
        public string HelpFileName { get { return Path.Combine(GlobalService.MultiLangRoot, "MLNET.chm"); } }

        public string PdbTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\ProjectTemplate.mdb"); } }
        public string SdfTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\ProjectTemplate.sdf"); } }
        public string ExcelTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\ExcelTemplate.xlsm"); } }

        /// <summary>
        /// Same file names as the VB and C# templates above, but under the SmartDevice subfolder.
        /// </summary>
        public string SD_VBMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SmartDevice\MlString.vb"); } }
        public string SD_VBLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SmartDevice\SelectLanguage.vb"); } }

        public string SD_CSMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SmartDevice\MlString.cs"); } }
        public string SD_CSLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\SmartDevice\SelectLanguage.cs"); } }

        /// <summary>
        /// Two variants of the same file pair sit side by side under MLString, one in an atl folder
        /// and one in a std folder; a caller chooses one folder and reads its .cpp and .h together.
        /// </summary>
        public string Unmanaged_atl_MlString_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\MLString\atl\MlString.cpp"); } }
        public string Unmanaged_atl_MlString_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\MLString\atl\MlString.h"); } }
        public string Unmanaged_std_MlString_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\MLString\std\MlString.cpp"); } }
        public string Unmanaged_std_MlString_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\MLString\std\MlString.h"); } }

        /// <summary>
        /// MfcSatelliteDll is a sibling of the Unmanaged folder under Templates, not nested inside
        /// it.
        /// </summary>
        public string Unmanaged_SatelliteDll_prj { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\MfcSatelliteDll\Satellite.vcxproj"); } }

        /// <summary>
        /// The mfc variant carries an .ini template in addition to the .cpp and .h pair.
        /// </summary>
        public string Unmanaged_SelectTemplate_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\SelectLanguage\mfc\SelectLanguage.cpp"); } }
        public string Unmanaged_SelectTemplate_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\SelectLanguage\mfc\SelectLanguage.h"); } }
        public string Unmanaged_SelectTemplate_ini { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\SelectLanguage\mfc\SelectLanguage.ini"); } }

        /// <summary>
        /// The win32 variant has only the .cpp and .h pair, with no .ini counterpart.
        /// </summary>
        public string Win32_SelectTemplate_cpp { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\SelectLanguage\win32\SelectLanguage.cpp"); } }
        public string Win32_SelectTemplate_h { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\Unmanaged\SelectLanguage\win32\SelectLanguage.h"); } }

        /// <summary>
        /// MlString templates exist under both WebProjects and WebApplications for each language,
        /// but the select-language .ascx templates exist only under WebProjects.
        /// </summary>
        public string Web_VBMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebProjects\VB\MlString.vb"); } }
        public string WebApp_VBMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebApplications\VB\MlString.vb"); } }
        public string Web_VBLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebProjects\VB\SelectLanguage.ascx"); } }
        public string Web_CSMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebProjects\CS\MlString.cs"); } }
        public string WebApp_CSMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebApplications\CS\MlString.cs"); } }
        public string Web_CSLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WebProjects\CS\SelectLanguage.ascx"); } }

        /// <summary>
        /// WindowsStore repeats the string, runtime-project and XAML select-language set in one
        /// folder, with the runtime projects in their own subfolders.
        /// </summary>
        public string WinStore_VBMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\MlString.vb"); } }
        public string WinStore_CSMlStringTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\MlString.cs"); } }
        public string WinStore_VBMLRuntimeTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\MLRuntimeVB\MLRuntime.vbproj"); } }
        public string WinStore_CSMLRuntimeTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\MLRuntimeCS\MLRuntime.csproj"); } }
        public string WinStore_XamlLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\SelectLanguage.xaml"); } }
        public string WinStore_VbLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\SelectLanguage.xaml.vb"); } }
        public string WinStore_CsLangSelectTemplate { get { return Path.Combine(GlobalService.MultiLangRoot, @"Templates\WindowsStore\SelectLanguage.xaml.cs"); } }
    }
}
