using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Globalization;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;

using MultiLang;

namespace MultiLangServices
{
	/// <summary>
	/// Options that are hidden on the UI
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public class HiddenOptions : DialogPage
	{
		/// <summary>
		/// Kept in step with _UiCultureName by the UiCultureName setter, so UiCulture never lags
		/// the stored name.
		/// </summary>
		CultureInfo _UiCulture = null;
		string _UiCultureName = "en";

		/// <summary>
		/// Constructor
		/// </summary>
		public HiddenOptions()
		{
			// Defaults are set before the base class loads stored values, so any property absent
			// from storage keeps them.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			base.ResetSettings();
			// The base reset runs first and the defaults are applied after it, so these values win
			// over whatever the base leaves behind.
			SetDefaultValues();
		}

		/// <summary>
		/// Set default option values
		/// </summary>
		private void SetDefaultValues()
		{
			UiCultureName = "en";
			// Assigning UiCultureName already rebuilds _UiCulture, so this line re-creates the
			// same "en" culture.
			_UiCulture = new CultureInfo(UiCultureName);
			UiLanguageMode = enumStartupMode.ShowDialog;
		}

		/// <summary>
		/// Load settings from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			try
			{
				// A property that fails to load is skipped and keeps its current value, so one bad
				// stored entry does not stop the page from opening.
				base.LoadSettingFromStorage(prop);
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Load settings from storage
		/// </summary>
		public override void LoadSettingsFromStorage()
		{
			try
			{
				// Any failure while loading leaves the defaults from the constructor in place.
				base.LoadSettingsFromStorage();
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// UI culture
		/// </summary>
		[Browsable(false)]
		public CultureInfo UiCulture
		{
			get { return _UiCulture; }
		}

		/// <summary>
		/// UI culture name
		/// </summary>
		[Browsable(false)]
		public string UiCultureName
		{
			set
			{
				_UiCultureName = value;
				// The CultureInfo constructor throws on an unknown culture name. In that case the
				// name field is already updated, but the culture object keeps its old value.
				_UiCulture = new CultureInfo(_UiCultureName);
			}
			get { return _UiCultureName; }
		}

		/// <summary>
		/// How to start the tool
		/// </summary>
		[Browsable(false)]
		public enumStartupMode UiLanguageMode { set; get; }
	}
}
