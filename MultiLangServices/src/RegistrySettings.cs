/*
 * Holds the license key and owner in static properties and persists both as string values under
 * one fixed key in the current user's registry hive.
 */
using Microsoft.Win32;
using System.Linq;

namespace MultiLangServices
{
    public class RegistrySettings
    {
        private const string RegKeyCommon = @"Software\Solritec\MultiLang.NET";

        /// <summary>
        /// The license key
        /// </summary>
        public static string LicenseKey { get; set; }

        /// <summary>
        /// The license owner
        /// </summary>
        public static string LicenseOwner { get; set; }

        /// <summary>
        /// <para>Saves the data to the registry.</para>
        /// </summary>
        public static void SaveToRegistry()
        {
            // CreateSubKey opens the key if it exists and creates it otherwise, so saving also
            // works on first use.
            RegistryKey theRegKey = Registry.CurrentUser.CreateSubKey(RegKeyCommon);
            theRegKey.SetValue("LicenseKey", LicenseKey);
            theRegKey.SetValue("LicenseOwner", LicenseOwner);
        }

        /// <summary>
        /// <para>Loads the data from the registry.</para>
        /// </summary>
        public static void LoadFromRegistry()
        {
            RegistryKey theRegKey = Registry.CurrentUser.CreateSubKey(RegKeyCommon);
            // A missing value yields an empty string, while a value of a non-string type yields
            // null through the as cast.
            LicenseKey = theRegKey.GetValue("LicenseKey", "") as string;
            LicenseOwner = theRegKey.GetValue("LicenseOwner", "") as string;
        }

        /// <summary>
        /// InitService loads from the registry at most once per process; later calls keep any
        /// values set in memory since then.
        /// </summary>
        static bool _Initialized = false;
        public static void InitService()
        {
            if (!_Initialized)
            {
                LoadFromRegistry();
                _Initialized = true;
            }
        }
    }
}
