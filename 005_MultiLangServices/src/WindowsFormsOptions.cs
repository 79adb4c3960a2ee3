using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;

using MultiLang;

namespace MultiLangServices
{
	/// <summary>
	/// Options for Windows Forms projects
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public class WindowsFormsOptions : DialogPage
	{
		/// <summary>
		/// Delegate type for Apply event
		/// </summary>
		public delegate void ApplyDelegate();

		/// <summary>
		/// Raised after base.OnApply, so subscribers see the value the user accepted.
		/// </summary>
		public event ApplyDelegate Apply;

		/// <summary>
		/// Constructor
		/// </summary>
		public WindowsFormsOptions()
		{
			// The default is set before storage loads, so an absent stored value leaves
			// RefreshLocalization false.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			base.ResetSettings();
			// Defaults are reapplied after the base reset so the page ends in a known state.
			SetDefaultValues();
		}

		/// <summary>
		/// Set default values
		/// </summary>
		private void SetDefaultValues()
		{
			RefreshLocalization = false;
		}

		/// <summary>
		/// Load a particular property from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			try
			{
				// A failure for one property is ignored and it keeps its default.
				base.LoadSettingFromStorage(prop);
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Load data from registry
		/// </summary>
		public override void LoadSettingsFromStorage()
		{
			try
			{
				// Load errors are swallowed, so the constructor defaults remain.
				base.LoadSettingsFromStorage();
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Refresh the localization after scan 
		/// </summary>
		[ml_Category(67, "General")]
		[ml_DisplayName(230, "Refresh the localization after scan")]
		[ml_Description(231, "Refresh the localization of Windows Forms components by setting and resetting the language after each scan")]
		[DefaultValue(false)]
		public bool RefreshLocalization { set; get; }

		/// <summary>
		/// Apply button pressed
		/// </summary>
		protected override void OnApply(PageApplyEventArgs e)
		{
			base.OnApply(e);
			Apply?.Invoke();
		}
	}
}
