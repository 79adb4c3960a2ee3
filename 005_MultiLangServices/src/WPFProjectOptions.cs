using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using Microsoft.VisualStudio.Shell;

using MultiLang;

namespace MultiLangServices
{
	/// <summary>
	/// Options for Windows Presentation Foundation projects
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	public class WPFProjectOptions : DialogPage
	{
		/// <summary>
		/// Delegate type for Apply event
		/// </summary>
		public delegate void ApplyDelegate();

		/// <summary>
		/// Raised after base.OnApply, so handlers read the accepted WPF settings.
		/// </summary>
		public event ApplyDelegate Apply;

		/// <summary>
		/// Constructor
		/// </summary>
		public WPFProjectOptions()
		{
			// The default is set before storage loads, so a missing stored value leaves
			// WpfGenerateUid false.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			base.ResetSettings();
			// Reapplied after the base reset so the option returns to false.
			SetDefaultValues();
		}

		/// <summary>
		/// Set default values
		/// </summary>
		private void SetDefaultValues()
		{
			WpfGenerateUid = false;
		}

		/// <summary>
		/// Load a particular property from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			try
			{
				// A property that fails to load is ignored and keeps its default.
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
				// Any load failure leaves the constructor default in place.
				base.LoadSettingsFromStorage();
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Generate XML attribute x:Uid when a text element is selected
		/// </summary>
		[ml_Category(249, "WPF options")]
		[ml_DisplayName(250, "Generate x:Uid attribute")]
		[ml_Description(251, "Generate x:Uid attribute when a text is selected. (Always generated for Windows Store / UWP projects).")]
		[DefaultValue(false)]
		public bool WpfGenerateUid { get; set; }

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
