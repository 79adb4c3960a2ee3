using Microsoft.VisualStudio.Shell;

namespace MultiLangServices
{
	public class SettingsService
	{
		public static GeneralOptions GeneralSettings { get; set; }

		public static TranslationMemoryOptions TranslationMemorySettings { get; set; }

		public static WindowsFormsOptions WindowsFormsSettings { get; set; }

		public static WebProjectOptions WebProjectSettings { get; set; }

		public static WindowsStoreOptions WindowsStoreSettings { get; set; }

		public static WPFProjectOptions WPFProjectSettings { get; set; }

		public static CppMfcOptions CppMfcSettings { get; set; }

		public static SmartDeviceOptions SmartDeviceSettings { get; set; }

		public static void InitOptionsPages(Package p)
		{
			GeneralSettings = p.GetDialogPage(typeof(GeneralOptions)) as GeneralOptions;
			TranslationMemorySettings = p.GetDialogPage(typeof(TranslationMemoryOptions)) as TranslationMemoryOptions;
			WindowsFormsSettings = p.GetDialogPage(typeof(WindowsFormsOptions)) as WindowsFormsOptions;
			WebProjectSettings = p.GetDialogPage(typeof(WebProjectOptions)) as WebProjectOptions;
			WindowsStoreSettings = p.GetDialogPage(typeof(WindowsStoreOptions)) as WindowsStoreOptions;
			WPFProjectSettings = p.GetDialogPage(typeof(WPFProjectOptions)) as WPFProjectOptions;
			CppMfcSettings = p.GetDialogPage(typeof(CppMfcOptions)) as CppMfcOptions;
			SmartDeviceSettings = p.GetDialogPage(typeof(SmartDeviceOptions)) as SmartDeviceOptions;
		}
	}
}
