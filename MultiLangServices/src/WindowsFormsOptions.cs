/*
 * Defines the Visual Studio options page for Windows Forms projects. It holds one refresh flag and
 * eleven template paths covering VB.NET, C# and managed C++. The constructor and ResetSettings
 * both go through SetDefaultValues, so the two give identical starting values. Values loaded from
 * storage then overwrite those defaults, and any exception raised during loading is swallowed.
 * OnApply finishes the base apply and then raises the parameterless Apply event, so listeners read
 * the new values off the page itself.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;

using MultiLang;
using MultiLangBase;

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
		/// Raised after every apply with no data; subscribers query this page's properties for what
		/// changed.
		/// </summary>
		public event ApplyDelegate Apply;

		/// <summary>
		/// Constructor
		/// </summary>
		public WindowsFormsOptions()
		{
			// Sets every property before any stored value is loaded, so settings with nothing
			// stored keep these defaults.
			SetDefaultValues();
		}

		/// <summary>
		/// Reset the settings
		/// </summary>
		public override void ResetSettings()
		{
			// The base reset runs before the defaults are reapplied. Reversing the order would let
			// the base call have the last word on the property values.
			base.ResetSettings();
			SetDefaultValues();
		}

		/// <summary>
		/// Set default values
		/// </summary>
		private void SetDefaultValues()
		{
			// Yields the literal string %MultiLangRoot%\Templates\MlString.vb, because
			// Path.Combine does not expand the macro; the code reading the setting must resolve
			// it.
			this.VBMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MlString.vb");
			this.VBLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.vb");
			this.CSMlStringTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MlString.cs");
			this.CSLangSelectTemplate = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.cs");
			// Managed C++ needs separate .cpp and .h templates for each module, so it takes two
			// properties where VB.NET and C# take one.
			this.CPPMlStringTemplate_cpp = Path.Combine("%MultiLangRoot%", @"Templates\MlString.cpp");
			this.CPPMlStringTemplate_h = Path.Combine("%MultiLangRoot%", @"Templates\MlString.h");
			this.CPPLangSelectTemplate_cpp = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.cpp");
			this.CPPLangSelectTemplate_h = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.h");
			// The C++ language selection dialog also needs a .resx resource template, giving three
			// C++ paths for it.
			this.CPPLangSelectTemplate_resx = Path.Combine("%MultiLangRoot%", @"Templates\SelectLanguage.ResX");
			// These two defaults point to whole project files (.vbproj and .csproj) in their own
			// subfolders, not to single source files.
			this.VBMLRuntimeTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MLRuntimeVB\MLRuntime.vbproj");
			this.CSMLRuntimeTemplate = Path.Combine("%MultiLangRoot%", @"Templates\MLRuntimeCS\MLRuntime.csproj");
			// Matches the DefaultValue(false) attribute on RefreshLocalization.
			RefreshLocalization = false;
		}

		/// <summary>
		/// Load a particular property from storage
		/// </summary>
		/// <param name="prop">Property to load</param>
		protected override void LoadSettingFromStorage(PropertyDescriptor prop)
		{
			// An exception from loading one property is discarded, so the caller loading the other
			// properties is not interrupted.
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
			// Discarding exceptions here lets the page keep its in-memory values when the stored
			// settings cannot be read.
			try
			{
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
		/// The template paths use the plain ComponentModel attributes rather than the numbered ml_
		/// ones, and they have no DefaultValue attribute. Their default comes only from
		/// SetDefaultValues.
		/// </summary>
		[Category("VB.NET")]
		[DisplayName("MLString template file")]
		[Description("This is the template file for the module MLString.vb.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string VBMlStringTemplate { get; set; }

		[Category("VB.NET")]
		[DisplayName("Language selection template")]
		[Description("This is the template file for the language selection dialog.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string VBLangSelectTemplate { get; set; }

		[Category("C#")]
		[DisplayName("MLString template file")]
		[Description("This is the template file for the module MLString.cs.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CSMlStringTemplate { get; set; }

		[Category("C#")]
		[DisplayName("Language selection template")]
		[Description("This is the template file for the language selection dialog.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CSLangSelectTemplate { get; set; }

		[Category("Managed C++")]
		[DisplayName("mlstring.cpp template file")]
		[Description("This is the template file for the module mlstring.cpp.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CPPMlStringTemplate_cpp { get; set; }

		[Category("Managed C++")]
		[DisplayName("mlstring.h template file")]
		[Description("This is the template file for the module mlstring.h.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CPPMlStringTemplate_h { get; set; }

		[Category("Managed C++")]
		[DisplayName("Language selection template (.cpp)")]
		[Description("This is the template file for the language selection dialog (.cpp file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CPPLangSelectTemplate_cpp { get; set; }

		[Category("Managed C++")]
		[DisplayName("Language selection template (.h)")]
		[Description("This is the template file for the language selection dialog (.h file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CPPLangSelectTemplate_h { get; set; }

		[Category("Managed C++")]
		[DisplayName("Language selection template (.resx)")]
		[Description("This is the template file for the language selection dialog (.resx file).")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CPPLangSelectTemplate_resx { get; set; }

		/// <summary>
		/// Shares the "VB.NET" category with the entries above even though it is declared later, so
		/// a property grid grouping by category shows them together.
		/// </summary>
		[Category("VB.NET")]
		[DisplayName("MLRuntime project template")]
		[Description("This is the template file for the MLRuntime project.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string VBMLRuntimeTemplate { get; set; }

		[Category("C#")]
		[DisplayName("MLRuntime project template")]
		[Description("This is the template file for the MLRuntime project.")]
		[Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
		public string CSMLRuntimeTemplate { get; set; }

		/// <summary>
		/// Apply button pressed
		/// </summary>
		protected override void OnApply(PageApplyEventArgs e)
		{
			// The base apply runs first, so Apply handlers see the committed values.
			base.OnApply(e);
			Apply?.Invoke();
		}
	}
}
