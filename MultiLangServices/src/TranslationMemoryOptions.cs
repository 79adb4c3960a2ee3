using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Runtime.InteropServices;
using System.Web.UI.Design;

using Microsoft.VisualStudio.Shell;

using MultiLang;
using MultiLangBase;

namespace MultiLangServices
{
	/// <summary>
	/// Translation memory options
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public class TranslationMemoryOptions : DialogPage
	{
		/// <summary>
		/// Delegate type for Apply event
		/// </summary>
		public delegate void ApplyDelegate();

		/// <summary>
		/// Raised after the base apply has run, so handlers read the values the user just accepted.
		/// </summary>
		public event ApplyDelegate Apply;

		/// <summary>
		/// Constructor
		/// </summary>
		public TranslationMemoryOptions()
		{
			// Defaults are applied before storage is loaded, so missing entries fall back to these
			// values.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			base.ResetSettings();
			SetDefaultValues();
		}

		/// <summary>
		/// Set default values
		/// </summary>
		private void SetDefaultValues()
		{
			GlobalDBAlwaysScan = true;
			GlobalDBConnectionMode = enumGbdConnectionMode.SQLite;
			GlobalDBConnectString = "";
			GlobalDBAccessFileName = "";
			// The path keeps the %MultiLangRoot% macro unexpanded. LoadSettingsFromStorage
			// compares it as this exact text to spot an untouched default.
			GlobalDBSQLCompactFileName = Path.Combine("%MultiLangRoot%", "GlobalTranslations.sdf");
			GlobalDBSQLiteFileName = Path.Combine("%MultiLangRoot%", "GlobalTranslations.sqlite");
			GlobalDBStoreAll = true;
		}

		/// <summary>
		/// Load settings from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			// Failures per property are ignored, so that property keeps its default.
			try
			{
				base.LoadSettingFromStorage(prop);
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Always search database for translations following a scan
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(205, "Always search")]
		[ml_Description(206, "Always search the global database for translations following a scan.")]
		[DefaultValue(true)]
		public bool GlobalDBAlwaysScan { get; set; }

		/// <summary>
		/// Store all newly created translations in the database
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(207, "Save all translations")]
		[ml_Description(208, "Save all translations to the global database.")]
		[DefaultValue(false)]
		public bool GlobalDBStoreAll { get; set; }

		/// <summary>
		/// Global database connection mode
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(209, "Database connection mode")]
		[ml_Description(210, "Database type: Access, SQL Server Compact or generic ADO Connection string.")]
		[DefaultValue(enumGbdConnectionMode.SQLServerCompact)]
		public enumGbdConnectionMode GlobalDBConnectionMode { get; set; }

		/// <summary>
		/// Path to Access database
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(15, "Access Database")]
		[ml_Description(211, "Path to global database in access format. Only relevant for connection mode = access")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string GlobalDBAccessFileName { get; set; }

		/// <summary>
		/// Generic ADO Connection string
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(16, "Connection string")]
		[ml_Description(212, "Generic ADO Connection string to global database. Only relevant for connection mode = connection string")]
		[Editor(typeof(ConnectionStringEditor), typeof(UITypeEditor))]
		public string GlobalDBConnectString { get; set; }

		/// <summary>
		/// Path to SQL Server Compact Edition database (sdf)
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(213, "SQL Server Compact Database")]
		[ml_Description(214, "Path to global database in SQL Server compact database format. Only relevant for connection mode = SQLCompact")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string GlobalDBSQLCompactFileName { get; set; }

		/// <summary>
		/// Path to SQLite database file
		/// </summary>
		[ml_Category(204, "Translation Memory")]
		[ml_DisplayName(215, "SQLite Database")]
		[ml_Description(216, "Path to global database in SQLite database format. Only relevant for connection mode = SQLite")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string GlobalDBSQLiteFileName { set; get; }

		/// <summary>
		/// Apply button pressed
		/// </summary>
		protected override void OnApply(PageApplyEventArgs e)
		{
			base.OnApply(e);
			// Invoked after base.OnApply so listeners see the applied settings. The null check
			// allows no subscribers.
			Apply?.Invoke();
		}

		/// <summary>
		/// Load settings from storage
		/// </summary>
		public override void LoadSettingsFromStorage()
		{
			try
			{
				// Stored values are loaded first so the path checks below look at the user's saved
				// file names.
				base.LoadSettingsFromStorage();
			}
			catch (System.Exception) { }

			//Set file name of SQLCompact translation memory database
			try
			{
				string sDefault = Path.Combine("%MultiLangRoot%", "GlobalTranslations.sdf");
				string sDefaultFull = sDefault.ExpandPathMacros();
				string sCurrentFull = GlobalDBSQLCompactFileName.ExpandPathMacros();
				// The setting moves to the per-user copy when it still holds the default text or
				// points to a missing file. Once moved, it is an existing user path, so later
				// loads leave it alone.
				if (sDefault == GlobalDBSQLCompactFileName || !File.Exists(sCurrentFull))
				{
					string sAppName = Path.Combine(GlobalService.MultilangAppData, "GlobalTranslations.sdf");
					// The shipped database is copied only when no per-user copy exists yet, so the
					// user's data is never overwritten.
					if (!File.Exists(sAppName))
						File.Copy(sDefaultFull, sAppName);
					GlobalDBSQLCompactFileName = sAppName;
					// The new path is saved straight away so the redirection is kept across
					// sessions.
					SaveSettingsToStorage();
				}
			}
			catch (System.Exception) { }

			//Set file name of SQLite translation memory database
			try
			{
				string sDefault = Path.Combine("%MultiLangRoot%", "GlobalTranslations.sqlite");
				string sDefaultFull = sDefault.ExpandPathMacros();
				string sCurrentFull = GlobalDBSQLiteFileName.ExpandPathMacros();
				// Same rule as for the SQL Server Compact file. The file name at the default
				// location is redirected to a per-user copy under MultilangAppData.
				if (sDefault == GlobalDBSQLiteFileName || !File.Exists(sCurrentFull))
				{
					string sAppName = Path.Combine(GlobalService.MultilangAppData, "GlobalTranslations.sqlite");
					if (!File.Exists(sAppName))
						File.Copy(sDefaultFull, sAppName);
					GlobalDBSQLiteFileName = sAppName;
					SaveSettingsToStorage();
				}
			}
			catch (System.Exception) { }
		}
	}
}
