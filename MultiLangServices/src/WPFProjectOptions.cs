/*
 * Defines the Visual Studio options page for WPF and Silverlight projects, holding one x:Uid flag
 * and seven template file paths. The constructor and ResetSettings both call SetDefaultValues, so
 * a new page and a reset page hold the same values. Values loaded from storage then replace those
 * defaults, and any exception raised while loading is discarded. OnApply finishes the base apply
 * before raising the parameterless Apply event, so listeners read the updated properties straight
 * from the page.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using Microsoft.VisualStudio.Shell;

using MultiLang;
using MultiLangBase;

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
		/// Carries no arguments; a subscriber has to read whatever it needs from this page's
		/// properties, which are already updated when the event fires.
		/// </summary>
		public event ApplyDelegate Apply;

		/// <summary>
		/// Constructor
		/// </summary>
		public WPFProjectOptions()
		{
			// Defaults are set at construction, so any property that later finds no stored value
			// keeps them.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			// The base reset runs first and the defaults are reapplied after it, so the properties
			// end up with the same values as right after construction.
			base.ResetSettings();
			SetDefaultValues();
		}

		/// <summary>
		/// Set default values
		/// </summary>
		private void SetDefaultValues()
		{
			// Path.Combine does not expand the macro, so the stored value is the literal text
			// %MultiLangRoot%\Templates\WPF\SelectLanguage.xaml, and whatever reads the path has
			// to resolve the macro.
			this.WpfXamlLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml");
			this.WpfVbLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml.vb");
			this.WpfCsLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\SelectLanguage.xaml.cs");
			this.VBMLWpfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLWpf.vb");
			this.CSMLWpfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLWpf.cs");
			this.VBLangExtensionTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLExtension.vb");
			this.CSLangExtensionTemplate = Path.Combine("%MultiLangRoot%", @"Templates\WPF\MLExtension.cs");
			// Matches the DefaultValue(false) attribute on WpfGenerateUid.
			WpfGenerateUid = false;
		}

		/// <summary>
		/// Load a particular property from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			// An exception from loading this one property is discarded, so it does not abort the
			// caller that is loading the others.
			try
			{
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
		/// The template paths use the plain ComponentModel attributes rather than the numbered ml_
		/// attributes used above. They carry no DefaultValue attribute, so their only default is
		/// the one set in SetDefaultValues.
		/// </summary>
		[Category("WPF and Silverlight")]
		[DisplayName("Lang markup extension (VB.NET)")]
		[Description("Code file with markup extension Lang for WPF and Silverlight projects.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string VBLangExtensionTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Lang markup extension (C#)")]
		[Description("Code file with markup extension Lang for WPF and Silverlight projects.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CSLangExtensionTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Support code module (VB.NET)")]
		[Description("Code file with support code for WPF and Silverlight projects.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string VBMLWpfTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Support code module (C#)")]
		[Description("Code file with support code for WPF and Silverlight projects.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CSMLWpfTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Language selection template (.xaml)")]
		[Description("This is the template file for the language selection dialog (.xaml file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string WpfXamlLangSelectTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Language selection template (.vb)")]
		[Description("This is the template file for the language selection dialog (.vb file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string WpfVbLangSelectTemplate { get; set; }

		[Category("WPF and Silverlight")]
		[DisplayName("Language selection template (.cs)")]
		[Description("This is the template file for the language selection dialog (.cs file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string WpfCsLangSelectTemplate { get; set; }

		/// <summary>
		/// Apply button pressed
		/// </summary>
		protected override void OnApply(PageApplyEventArgs e)
		{
			// The base apply runs first, so Apply subscribers see the committed values.
			base.OnApply(e);
			Apply?.Invoke();
		}
	}
}
