using Microsoft.Win32;

namespace MultiLangServices
{
	public class RegistrySettings
	{
		private const string RegKeyCommon = "Software\\Solritec\\MultiLang.NET";

		public static string LicenseKey { get; set; }

		public static string LicenseOwner { get; set; }

		public static void SaveToRegistry()
		{
			RegistryKey registryKey = Registry.CurrentUser.CreateSubKey("Software\\Solritec\\MultiLang.NET");
			registryKey.SetValue("LicenseKey", LicenseKey);
			registryKey.SetValue("LicenseOwner", LicenseOwner);
		}

		public static void LoadFromRegistry()
		{
			RegistryKey registryKey = Registry.CurrentUser.CreateSubKey("Software\\Solritec\\MultiLang.NET");
			LicenseKey = registryKey.GetValue("LicenseKey", "") as string;
			LicenseOwner = registryKey.GetValue("LicenseOwner", "") as string;
		}
	}
}
