/*
 * Holds one shared instance of each options page, taken from the package, so other code can read
 * settings through static properties without reaching the package itself.
 */
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using System.Linq;

namespace MultiLangServices
{
    /// <summary>
    /// This is a container class for all Options classes. It can be accessed as a global service.
    /// </summary>
    public class SettingsService
    {
        /// <summary>
        /// Each property is null until InitOptionsPages has run, and the public setters let any
        /// caller replace a page.
        /// </summary>
        public static HiddenOptions HiddenSettings { get; set; }
        public static GeneralOptions GeneralSettings { get; set; }
        public static TranslationMemoryOptions TranslationMemorySettings { get; set; }
        public static WindowsFormsOptions WindowsFormsSettings{ get; set; }
        public static WebProjectOptions WebProjectSettings { get; set; }
        public static WPFProjectOptions WPFProjectSettings { get; set; }
        public static CppMfcOptions CppMfcSettings { get; set; }
        public static WindowsStoreOptions WindowsStoreSettings { get; set; }
        public static SmartDeviceOptions SmartDeviceSettings { get; set; }

        /// <summary>
        /// Gets the options class instances for each category from the package.
        /// </summary>
        /// <param name="p"></param>
        public static void InitOptionsPages(Package p)
        {
            // The as cast gives null instead of throwing if the returned page is not of the
            // requested type, so readers of these properties must allow for null.
            HiddenSettings = p.GetDialogPage(typeof(HiddenOptions)) as HiddenOptions;
            GeneralSettings = p.GetDialogPage(typeof(GeneralOptions)) as GeneralOptions;
            TranslationMemorySettings = p.GetDialogPage(typeof(TranslationMemoryOptions)) as TranslationMemoryOptions;
            WindowsFormsSettings = p.GetDialogPage(typeof(WindowsFormsOptions)) as WindowsFormsOptions;
            WebProjectSettings = p.GetDialogPage(typeof(WebProjectOptions)) as WebProjectOptions;
            WPFProjectSettings = p.GetDialogPage(typeof(WPFProjectOptions)) as WPFProjectOptions;
            CppMfcSettings = p.GetDialogPage(typeof(CppMfcOptions)) as CppMfcOptions;
            WindowsStoreSettings = p.GetDialogPage(typeof(WindowsStoreOptions)) as WindowsStoreOptions;
            SmartDeviceSettings = p.GetDialogPage(typeof(SmartDeviceOptions)) as SmartDeviceOptions;
        }
    }
}
