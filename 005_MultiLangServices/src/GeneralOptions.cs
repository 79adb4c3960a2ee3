using System;
using System.Linq;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Globalization;
using System.Reflection;
using System.Drawing.Design;
using System.Threading;
using Microsoft.VisualStudio.Shell;
using Microsoft.Win32;
using MultiLangBase;
namespace MultiLangServices
{
   /// <summary>
   ///   Class for Multi-Language options.
   ///   This class is never instantiated by the code in MultiLang, only by Visual Studio automation (base class DialogPage).
   /// </summary>
   [ComVisible(true)]
   [ClassInterface(ClassInterfaceType.AutoDual)]
   public class GeneralOptions : DialogPage
   {
      //*******************************************************************************
      #region Nested delegate       -       Apply

      /// <summary>
      ///   Delegate to tell DSideOptionsPage, that its mSettings member has been updated to contain new option settings.
      /// </summary>
      public delegate void ApplyDelegate();
      /// <summary>
      ///   Implementation of ApplyDelegate.
      /// </summary>
      public event ApplyDelegate Apply;

      #endregion
      //*******************************************************************************
      #region Member variable declaration

      private CultureInfo mDefaultOriginalLanguage;
      /// <summary>
      /// This is the backing field for ColourConfig. Write it through the property so the read-only
      /// state of the colour properties stays in step with it.
      /// </summary>
      private enumColourConfig mColourConfiguration;
      /// <summary>
      /// This field is written directly by SetDefaultValues and by the ExcelRecentDirectory setter.
      /// It is read only through the ExcelRecentDirectory getter, which fills it in when it is
      /// empty.
      /// </summary>
      private string mExcelRecentDirectory;

      #endregion
      //*******************************************************************************
      #region Excel export Options

      /// <summary>Background Color for texts with status String.NoTranslation</summary>
      [Category("Excel"), DisplayName("Background for status: Unknown"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Unknown")]
      public Color ExcelBackground_Unknown { get; set; } = Color.White;

      /// <summary>Background Color for texts with status String:OriginalText</summary>
      [Category("Excel"), DisplayName("Background for status: OriginalText"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OriginalText")]
      public Color ExcelBackground_OriginalText { get; set; } = Color.FromArgb(255, 204, 255, 255);

      /// <summary>Background Color for texts with status String:Edited</summary>
      [Category("Excel"), DisplayName("Background for status: Edited"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Edited")]
      public Color ExcelBackground_Edited { get; set; } = Color.White;

      /// <summary>Background Color for texts with status String:GlobalDB</summary>
      [Category("Excel"), DisplayName("Background for status: GlobalDatabase"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: GlobalDatabase")]
      public Color ExcelBackground_GlobalDatabase { get; set; } = Color.FromArgb(255, 255, 204, 153);

      /// <summary>Background Color for texts with status String:ExcelImport</summary>
      [Category("Excel"), DisplayName("Background for status: ExcelImport"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ExcelImport")]
      public Color ExcelBackground_ExcelImport { get; set; } = Color.FromArgb(255, 204, 255, 204);

      /// <summary>Background Color for texts with status String:OnlineTranslation</summary>
      [Category("Excel"), DisplayName("Background for status: OnlineTranslation"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OnlineTranslation")]
      public Color ExcelBackground_OnlineTranslation { get; set; } = Color.FromArgb(255, 255, 153, 204);

      /// <summary>Background Color for texts with status String:ImportedLocalization</summary>
      [Category("Excel"), DisplayName("Background for status: ImportedLocalization"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ImportedLocalization")]
      public Color ExcelBackground_ImportedLocalization { get; set; } = Color.White;

      /// <summary>Background Color for texts with status String:OutOfDate</summary>
      [Category("Excel"), DisplayName("Background for status: OutOfDate"),
       Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OutOfDate")]
      public Color ExcelBackground_OutOfDate { get; set; } = Color.White;

      /// <summary>Foreground Color for texts with status String:NoTranslation</summary>
      [Category("Excel"), DisplayName("Foreground for status: Unknown"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Unknown")]
      public Color ExcelForeground_Unknown { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:OriginalText</summary>
      [Category("Excel"), DisplayName("Foreground for status: OriginalText"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OriginalText")]
      public Color ExcelForeground_OriginalText { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:Edited</summary>
      [Category("Excel"), DisplayName("Foreground for status: Edited"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Edited")]
      public Color ExcelForeground_Edited { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:GlobalDB</summary>
      [Category("Excel"), DisplayName("Foreground for status: GlobalDatabase"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: GlobalDatabase")]
      public Color ExcelForeground_GlobalDatabase { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:ExcelImport</summary>
      [Category("Excel"), DisplayName("Foreground for status: ExcelImport"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ExcelImport")]
      public Color ExcelForeground_ExcelImport { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:OnlineTranslation</summary>
      [Category("Excel"), DisplayName("Foreground for status: OnlineTranslation"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OnlineTranslation")]
      public Color ExcelForeground_OnlineTranslation { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:ImportedLocalization</summary>
      [Category("Excel"), DisplayName("Foreground for status: ImportedLocalization"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ImportedLocalization")]
      public Color ExcelForeground_ImportedLocalization { get; set; } = Color.Black;

      /// <summary>Foreground Color for texts with status String:OutOfDate</summary>
      [Category("Excel"), DisplayName("Foreground for status: OutOfDate"),
       Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OutOfDate")]
      public Color ExcelForeground_OutOfDate { get; set; } = Color.Red;

      #endregion
      //*******************************************************************************
      #region Constructor

      /// <summary>
      ///   Constructor and set default values for options.
      /// </summary>
      public GeneralOptions()
      {
         // Every option has a value as soon as the page exists, before any stored settings replace
         // them.
         SetDefaultValues();
      }

      /// <summary>
      ///   Sets these values to their defaults.
      /// </summary>
      public override void ResetSettings()
      {
         // The base reset runs first and the defaults are applied afterwards, so the values from
         // SetDefaultValues are the ones that remain.
         base.ResetSettings();

         // This reapplies every default, including both cultures, which are read again from the
         // current thread at the time of the reset.
         SetDefaultValues();
      }
      /// <summary>
      ///   Sets variables to their default values.
      /// </summary>
      private void SetDefaultValues()
      {
         // Sets every option back to its default. ColourConfig is assigned through its setter,
         // which also changes the read-only flag of the colour properties. mExcelRecentDirectory
         // and mDefaultOriginalLanguage are assigned directly and bypass their property logic.
         HideInSourceCode = enumHideInSourceCode.HideLineWithComment;
         // The %MultiLangRoot% token is stored literally. Path.Combine only joins the parts,
         // giving "%MultiLangRoot%\MLNET.chm", and nothing in this class expands the token.
         HelpFileName = Path.Combine("%MultiLangRoot%", "MLNET.chm");
         // This yields "%MultiLangRoot%\Templates\ProjectTemplate.mdb". The subfolder is written
         // with a backslash inside the second argument rather than passed as a separate part.
         PdbTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ProjectTemplate.mdb");
         SdfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ProjectTemplate.sdf");
         ExcelTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ExcelTemplate.xlsm");
         ExportWithResourceFallback = false;
         ImportSetStatusOfAllTexts = false;
         DefaultProjectStorage = enumProjectStorage.SingleXML;
         CacheAdditionalInformation = true;
         ShowSelectDialog = true;
         ShowRescanDialog = true;
         ShowReselectedDialog = true;
         ShowCommentColumn = true;
         CommentInLastColumn = LeftOrRight.Right;
         ShowDetailedProgress = false;
         ShowDebugMessages = false;
         IncrementalSearch = true;
         ShowEscapeSequences = DisplayEscapeSequences.FormattedText;
         TranslationStatusColours = true;
         TranslationStatusTooltips = false;
         ShowSelectedLine = true;
         ShowSelectedControl = true;
         ScanLocalResources = true;
         HideIgnoredModules = true;
         UseNamedResources = true;
         CppCliAsManagedCode = true;
         // This takes the UI culture of the thread running the constructor or reset. A later
         // change of the thread culture does not update this default.
         mDefaultOriginalLanguage = Thread.CurrentThread.CurrentUICulture;
         HtmlLocalization = PlainHtmlLocalization.UseAspLiteral;
         AspCoreLocalization = false;
         UseMicrosoftTranslator = true;
         UseGoogleTranslator = true;
         GoogleApiKey = string.Empty;
         ShowGoogleTranslatorInfo = true;
         ShowMLHideInfo = true;
         UpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal;
         // This goes through the property setter, so a reset also makes the colour properties
         // read-only again. It runs before the colour assignments below, and those still take
         // effect because the read-only flag does not block assignments from code.
         ColourConfig = enumColourConfig.UseDefaults;
         // These defaults follow the Windows system colours rather than fixed values, so the grid
         // matches the current desktop theme unless custom colours are chosen.
         PlainTextForeground = SystemColors.WindowText;
         PlainTextBackground = SystemColors.Window;
         SelectedTextForeground = SystemColors.HighlightText;
         SelectedTextBackground = SystemColors.Highlight;
         // The fallback and not-selected foregrounds both use DarkGray. Only the backgrounds tell
         // the two apart by default.
         FallbackForeground = Color.DarkGray;
         FallbackBackground = SystemColors.Window;
         NotSelectedForeground = Color.DarkGray;
         NotSelectedBackground = Color.LightGray;
         // The per-status switches below matter only when ExcelExportByStatus is true. By default
         // every status except ExcelImport is selected.
         ExcelExportByStatus = false;
         ExcelExportStatusMissing = true;
         ExcelExportStatusOriginal = true;
         ExcelExportStatusEdited = true;
         ExcelExportStatusGlobalDB = true;
         ExcelExportStatusExcelImp = false;
         ExcelExportStatusOnline = true;
         ExcelExportStatusImported = true;
         ExcelExportStatusOutOfDate = true;
         // This gives the same folder the ExcelRecentDirectory getter falls back to, so a reset
         // and an empty stored value end up at the same path.
         mExcelRecentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
         ExcelDirectoryMode = ExportPathMode.UseRecentDirectory;
         WrapText = true;
         ShowHiddenProperties = false;
         ShowCommentInMergeDialog = true;
         // Like the default original language, this is captured once from the current thread and
         // not tracked afterwards.
         UiCulture = Thread.CurrentThread.CurrentUICulture;
         UiLanguageMode = enumStartupMode.ShowDialog;
      }

      #endregion
      //*******************************************************************************
      #region Properties

      /// <summary>
      ///   Defines how strings are hidden in the source code
      /// </summary>
      [Category("Hiding strings"), DisplayName("Method for hiding strings in the source code"),
       Description("Hide strings in the source code by adding the comment MLHIDE at the end of the line, or by enclosing the string in double brackets."),
       DefaultValue(enumProjectStorage.SingleXML)]
      public enumHideInSourceCode HideInSourceCode { get; set; }
      /// <summary>
      ///   Name of the help file including a path for Multi-Language for Visual Studio.
      /// </summary>
      [Category("General"), DisplayName("Help file"),
       Description("This is the location of the help file for Multi-Language for Visual Studio"),
       Editor(typeof(MLFileNameEditor), typeof(UITypeEditor)), Browsable(false)]
      public string HelpFileName { get; private set; }
      /// <summary>
      ///   Path to the database template file for the multi-language project.
      /// </summary>
      [Category("Template files"), DisplayName("Access database template"),
       Description("This is the template file for the project database if the Access (MDB) format is used."),
       Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
      public string PdbTemplate { get; set; }
      /// <summary>
      ///   Path to the database template file for the multi-language project.
      /// </summary>
      [Category("Template files"), DisplayName("SQL Server Compact database template"),
       Description("This is the template file for the project database if the SQL Server Compact format is used."),
       Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
      public string SdfTemplate { get; set; }
      /// <summary>
      ///   Path to the structured export template file for the multi-language project.
      /// </summary>
      [Category("Excel"), DisplayName("Structured export template"),
       Description("This is the template file for the 3 worksheet structured Excel export format."),
       Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
      public string ExcelTemplate { get; set; }
      /// <summary>
      ///   If set to true, texts resulting from the resource fallback logic are exported to Excel.
      /// </summary>
      [Category("Excel"), DisplayName("Export with resource fallback"),
       Description("Export texts generated by resource fallback."),
       DefaultValue(false)]
      public bool ExportWithResourceFallback { get; set; }
      /// <summary>
      ///   If this options is false, only those texts, which are actually modified are updated with status EXCELIMPORT.
      ///   If the option is set to true, the status of all texts from a sheet is set to EXCELIMPORT, even if the content 
      ///   has not been changed.
      /// </summary>
      [Category("Excel"), DisplayName("Update status of all texts"),
       Description("On import, set the status of all texts to 'excel import', even if the text is not modified."),
       DefaultValue(false)]
      public bool ImportSetStatusOfAllTexts { get; set; }
      /// <summary>
      ///   Default project storage type.
      /// </summary>
      [Category("General"), DisplayName("Format for project database"),
       Description("Default format for the project database."),
       DefaultValue(enumProjectStorage.SingleXML)]
      public enumProjectStorage DefaultProjectStorage { get; set; }
      /// <summary>
      ///   Cache additional information in temporary files.  This information allows to restore the grids without 
      ///   rescanning the project.
      /// </summary>
      [Category("General"), DisplayName("Cache additional information"),
       Description("Store additional information in temporary files, which can be used to restore the grids without rescanning the project."),
       Browsable(true)]
      public bool CacheAdditionalInformation { get; set; }
      /// <summary>
      ///   If true, Multi-Language shows a project select dialog, if there is no current project and Multi-Language is 
      ///   started.
      /// </summary>
      [Category("General"), DisplayName("Show project select dialog"),
       Description("Show a project select dialog when Multi-Language is selected from the tools menu, if no project has been selected."),
       DefaultValue(true)]
      public bool ShowSelectDialog { get; set; }
      /// <summary>
      ///   If true, Multi-Language shows a rescan dialog, if Multi-Language is started and determines, that the project,
      ///   is already scanned.
      /// </summary>
      [Category("General"), DisplayName("Show rescan dialog"),
       Description("Show a rescan dialog when the Multi-Language is selected from the tools menu, if a project has been selected."),
       DefaultValue(true)]
      public bool ShowRescanDialog { get; set; }
      /// <summary>
      ///   Option to show an options dialog after selecting a project. This option is useful after selecting a project, 
      ///   which is scanned by an external program or which has been changed.
      /// </summary>
      [Category("General"), DisplayName("Show scan options dialog"),
       Description("Show an options dialog when a project is selected."),
       DefaultValue(true)]
      public bool ShowReselectedDialog { get; set; }
      /// <summary>
      ///   If true, a column for comments is generated in the core grids.
      /// </summary>
      [Category("Comments"), DisplayName("Show a comments column"),
       Description("Show a comments column in the grids."),
       DefaultValue(true)]
      public bool ShowCommentColumn { get; set; }
      /// <summary>
      ///   Determines the position of the comments columns, true if it is the last column (after the foreign text), 
      ///   false if it is the first column (before the default language).
      /// </summary>
      [Category("Comments"), DisplayName("Position of comment column"),
       Description("Select the position of the comments column."),
       DefaultValue(LeftOrRight.Right)]
      public LeftOrRight CommentInLastColumn { get; set; }
      /// <summary>
      ///   If true, messages shown in the progress bar are using a longer and more detailed format.
      /// </summary>
      [Category("General"), DisplayName("Detailed progress"),
       Description("Show detailed messages in the progress bar."),
       DefaultValue(false)]
      public bool ShowDetailedProgress { get; set; }
      /// <summary>
      ///   If true, log messages are shown in the output window as well as in the progress bar
      /// </summary>
      [Category("General"), DisplayName("Debug messages"),
       Description("Show all log messages in the output window."),
       DefaultValue(false)]
      public bool ShowDebugMessages { get; set; }
      /// <summary>
      ///   If true, appropriate key presses in the grid start a ' incremental search ' for the required work.
      /// </summary>
      [Category("General"), DisplayName("Incremental search"),
       Description("Search for texts by typing when Multi-Language has the focus"),
       DefaultValue(false)]
      public bool IncrementalSearch { get; set; }
      /// <summary>
      ///   If true, escape sequences like '\n' are shown, otherwise the formatted text is show in the grids (e.g. C++/C# code).
      /// </summary>
      [Category("Display"), DisplayName("Show escape sequences"),
       Description("Show escape sequences (e.g. \\n) or show the formatted text in the grids. C++ and C# only."),
       DefaultValue(DisplayEscapeSequences.FormattedText)]
      public DisplayEscapeSequences ShowEscapeSequences { get; set; }
      /// <summary>
      ///   Option to show translation status by text colour or to use traditional colours.
      /// </summary>
      [Category("Display"), DisplayName("Translation status colours"),
       Description("Show the translation status with the background colour."),
       DefaultValue(true)]
      public bool TranslationStatusColours { get; set; }
      /// <summary>
      ///   Option to show translation status as tooltip.
      /// </summary>
      [Category("Display"), DisplayName("Translation status tooltips"),
       Description("Show the translation status as a tooltip. Otherwise the full text is shown as a tooltip."),
       DefaultValue(false)]
      public bool TranslationStatusTooltips { get; set; }
      /// <summary>
      ///   If true, the actual source line of the current text is shown in an editor window.
      /// </summary>
      [Category("Display"), DisplayName("Show string in editor"),
       Description("Show source code strings in an editor window, when they are selected in the grid."),
       DefaultValue(true)]
      public bool ShowSelectedLine { get; set; }
      /// <summary>
      ///   If true, the control with the current property is selected in a designer window.
      /// </summary>
      [Category("Display"), DisplayName("Select control in designer"),
       Description("Select the applicable control in a designer window, when a property is selected in the grid."),
       DefaultValue(true)]
      public bool ShowSelectedControl { get; set; }
      /// <summary>
      ///   If true, resource files associated with individual components are scanned, in addition to the global 
      ///   resource files.
      /// </summary>
      [Category("Additional resources"), DisplayName("Scan local resource files"),
       Description("Scan not only global resource files, but also resource files associated with individual components."),
       DefaultValue(true)]
      public bool ScanLocalResources { get; set; }
      /// <summary>
      ///   If true, texts which are hidden are also hidden if they are from modules which are set to 'ignore'
      /// </summary>
      [Category("Display"), DisplayName("Hide ignored modules"),
       Description("When hidden texts are actually hidden, then ignored modules are also hidden."),
       DefaultValue(true)]
      public bool HideIgnoredModules { get; set; }
      /// <summary>
      ///   For new projects, set UseNamedResources to this value.
      /// </summary>
      [Category("Defaults for new projects"), DisplayName("Use named resources"),
       Description("Use named resources to translate texts in the source code. Default value for new projects."),
       DefaultValue(true)]
      public bool UseNamedResources { get; set; }
      /// <summary>
      ///   For new projects, scan C++/CLI as .NET or as native code.
      /// </summary>
      [Category("Defaults for new projects"), DisplayName("Handle C++/CLI as .NET code"),
       Description("Handle C++/CLI projects as .NET code (True) or native code (False)."),
       DefaultValue(true)]
      public bool CppCliAsManagedCode { get; set; }
      /// <summary>
      ///   Culture info of the original language of a new project.
      /// </summary>
      [Category("Defaults for new projects"), DisplayName("Default original language"),
       Description("Default value for the original project language."),
       TypeConverter(typeof(CultureDisplayNameConverter))]
      public CultureInfo DefaultOriginalLanguage
      {
         get
         {
            return mDefaultOriginalLanguage;
         }
         set
         {
            // A null value is ignored and the previous culture is kept. Since the default comes
            // from CurrentUICulture, this property never returns null.
            if (value != null)
            {
               mDefaultOriginalLanguage = value;
            }
         }
      }
      /// <summary>
      ///   Use the Asp Literal control to localise plain HTML texts.
      /// </summary>
      [Category("Defaults for new projects"), DisplayName("Use ASP Literal control"),
       Description("Use ASP Literal control to localize plain HTML texts. Default value for new projects."),
       DefaultValue(PlainHtmlLocalization.UseAspLiteral)]
      public PlainHtmlLocalization HtmlLocalization { get; set; }
      /// <summary>
      ///   Use the Asp Core Localization.
      /// </summary>
      [Category("Defaults for new projects"), DisplayName("Use ASP Core Localization"),
       Description("Use ASP Core Localization based on the IStringLocalizer class. Default value for new projects."),
       DefaultValue(false)]
      public bool AspCoreLocalization { get; set; }
      /// <summary>
      /// Enable Microsoft translator.
      /// </summary>
      [Category("Online Translation"), DisplayName("Enable Microsoft translator"),
       Description("Enable Microsoft translator for online translation."),
       DefaultValue(true)]
      public bool UseMicrosoftTranslator { get; set; }
      /// <summary>
      /// Enable Google translator.
      /// </summary>
      [Category("Online Translation"), DisplayName("Enable Google translator"),
       Description("Enable Google translator for online translation."),
       DefaultValue(true)]
      public bool UseGoogleTranslator { get; set; }
      /// <summary>
      /// Google API key for online translator API v2.
      /// </summary>
      [Category("Online Translation"), DisplayName("Google API key"),
       Description("API key for Google translator API v2.")]
      public string GoogleApiKey { get; set; }
      /// <summary>
      /// Show info about Google Translator.
      /// </summary>
      [Category("Online Translation"), DisplayName("Show Google translator info"),
       Description("Show an info message about the google translator, the first time that you use it in a session.")]
      public bool ShowGoogleTranslatorInfo { get; set; }
      /// <summary>
      /// Show info about new methods for hiding text.
      /// </summary>
      [Category("General"), DisplayName("Show info about hiding texts"),
       Description("Show an info message about new options for hiding text, the first time that you hide a text in a session.")]
      public bool ShowMLHideInfo { get; set; }
      /// <summary>
      /// Selects which code is generated in ml_UpdateControls
      /// </summary>
      [Category("General"), DisplayName("Update controls mode"),
       Description("Option for code generation in the function ml_UpdateControls."),
       DefaultValue(enumUpdateControlsMode.ExplicitGlobal)]
      public enumUpdateControlsMode UpdateControlsMode { get; set; }
      /// <summary>
      ///   Colour configuration options: Use editor colours, default colours or user defined colours.
      /// </summary>
      [Category("Colours"), DisplayName("Colour configuration"),
       Description("Colour configuration option, default/text editor/user defined."),
       Browsable(true), RefreshProperties(RefreshProperties.All), ReadOnly(false)]
      public enumColourConfig ColourConfig
      {
         get
         {
            return mColourConfiguration;
         }
         set
         {
            mColourConfiguration = value;
            // Every colour property becomes read-only unless the configuration is
            // UseCustomColours. The RefreshProperties(All) attribute on this property makes the
            // grid query the properties again after a change, so greying in or out shows at once.
            ReadOnlyColourProperties(Convert.ToBoolean(mColourConfiguration != enumColourConfig.UseCustomColours));
         }
      }
      /// <summary>
      ///   Foreground colour used to display strings which are handled by no other color logic.
      /// </summary>
      [Category("Colours"), DisplayName("Plain text foreground"),
       Description("Foreground colour for text, if no other colour logic applies"),
       Browsable(true), ReadOnly(true)]
      public Color PlainTextForeground { get; set; }
      /// <summary>
      ///   Background colour used to display strings which are handled by no other color logic.
      /// </summary>
      [Category("Colours"), DisplayName("Plain text background"),
       Description("Background colour for text, if no other colour logic applies"),
       Browsable(true), ReadOnly(true)]
      public Color PlainTextBackground { get; set; }
      /// <summary>
      ///   Foreground colour used to display strings which are selected in the grid.
      /// </summary>
      [Category("Colours"), DisplayName("Selected text colour"),
       Description("Colour for text selected in the grid"),
       Browsable(true), ReadOnly(true)]
      public Color SelectedTextForeground { get; set; }
      /// <summary>
      ///   Background colour used to display strings which are selected in the grid.
      /// </summary>
      [Category("Colours"), DisplayName("Selected text background"),
       Description("Background colour for selected text"),
       Browsable(true), ReadOnly(true)]
      public Color SelectedTextBackground { get; set; }
      /// <summary>
      ///   Foreground colour used to display strings which are handled by the resource fallback logic.
      /// </summary>
      [Category("Colours"), DisplayName("Fallback text colour"),
       Description("Colour for text generated by resource fallback logic"),
       Browsable(true), ReadOnly(true)]
      public Color FallbackForeground { get; set; }
      /// <summary>
      ///   Background colour used to display strings which are handled by the resource fallback logic.
      /// </summary>
      [Category("Colours"), DisplayName("Fallback text background"),
       Description("Background colour text generated by resource fallback logic"),
       Browsable(true), ReadOnly(true)]
      public Color FallbackBackground { get; set; }
      /// <summary>
      ///   Foreground colour used to display strings which have not been selected for translation.
      /// </summary>
      [Category("Colours"), DisplayName("Not-Translated Colour"),
       Description("Colour for text which has not been selected for translation"),
       Browsable(true), ReadOnly(true)]
      public Color NotSelectedForeground { get; set; }
      /// <summary>
      ///   Background colour used to display strings which have not been selected for translation.
      /// </summary>
      [Category("Colours"), DisplayName("Not-Translated background"),
       Description("Background colour for text which has not been selected for translation"),
       Browsable(true), ReadOnly(true)]
      public Color NotSelectedBackground { get; set; }
      /// <summary>
      ///   Option to control the Excel export by translation status.
      /// </summary>
      [Browsable(false), DefaultValue(false)]
      public bool ExcelExportByStatus { get; set; }
      /// <summary>
      ///   Option to include texts with status NOTRANSLATION in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusMissing { get; set; }
      /// <summary>
      ///   Option to include texts with status ORIGINAL in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusOriginal { get; set; }
      /// <summary>
      ///   Option to include texts with status EDITED in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusEdited { get; set; }
      /// <summary>
      ///   Option to include texts with status GLOBALDB in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusGlobalDB { get; set; }
      /// <summary>
      ///   Option to include texts with status EXCELIMPORT in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(false)]
      public bool ExcelExportStatusExcelImp { get; set; }
      /// <summary>
      ///   Option to include texts with status ONLINEIMPORT in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusOnline { get; set; }
      /// <summary>
      ///   Option to include texts with status IMPORT in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusImported { get; set; }
      /// <summary>
      ///   Option to include texts with status OUTOFDATE in the Excel export.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ExcelExportStatusOutOfDate { get; set; }
      /// <summary>
      ///   The most recently used Excel export location.
      /// </summary>
      [Browsable(false)]
      public string ExcelRecentDirectory
      {
         get
         {
            // A null or empty stored directory falls back to the user's Personal (My Documents)
            // folder on read. Callers therefore always get a non-empty path.
            if (string.IsNullOrEmpty(mExcelRecentDirectory))
            {
               mExcelRecentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            return mExcelRecentDirectory;
         }
         set
         {
            // The value is stored as given, including null or empty. The getter substitutes the
            // Personal folder on the next read.
            mExcelRecentDirectory = value;
         }
      }
      /// <summary>
      ///   Default export directory, use the project directory or most recently used directory
      /// </summary>
      [Category("Excel"), DisplayName("Default export directory"),
       Description("Initialise the export path using either the project directory or the most recently used directory."),
       DefaultValue(enumUpdateControlsMode.ExplicitGlobal)]
      public ExportPathMode ExcelDirectoryMode { get; set; }
      /// <summary>
      ///   Option for text wrap in all grids, not only the HTML tag grid.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool WrapText { get; set; }
      /// <summary>
      ///   Option to show hidden properties in the forms grid.
      /// </summary>
      [Browsable(false), DefaultValue(false)]
      public bool ShowHiddenProperties { get; set; }
      /// <summary>
      ///   User interface culture info.
      /// </summary>
      [Browsable(false)]
      public CultureInfo UiCulture { get; set; }
      /// <summary>
      ///   Startup mode for user interface language (i.e. when a new language starts in the initial project language).
      /// </summary>
      [Browsable(false)]
      public enumStartupMode UiLanguageMode { get; set; }
      /// <summary>
      ///   Show a comment column in the merge dialog.
      /// </summary>
      [Browsable(false), DefaultValue(true)]
      public bool ShowCommentInMergeDialog { get; set; }

      #endregion
      //*******************************************************************************
      #region Colour Properties


      /// <summary>
      ///   Make Colour properties grey out and read only by implementing reflection
      /// </summary>
      private void ReadOnlyColourProperties(bool value)
      {
         // The names must match the colour property names exactly. Each one is looked up by name
         // below, so renaming a colour property without updating this list makes the lookup return
         // null and the loop throw a NullReferenceException.
         string[] readOnlyProperties = new string[] { "PlainTextForeground", "PlainTextBackground",
            "SelectedTextForeground", "SelectedTextBackground", "FallbackForeground", "FallbackBackground",
            "NotSelectedForeground", "NotSelectedBackground"};
         // The descriptors come from the type, not from this instance, and TypeDescriptor caches
         // them per type. The read-only flag changed here therefore applies to every
         // GeneralOptions page, not just this one.
         PropertyDescriptorCollection props = TypeDescriptor.GetProperties(GetType());
         foreach (string item in readOnlyProperties)
         {
            // Each listed property declares its own ReadOnly(true) attribute. That declared
            // instance is the one found and changed here, so a listed property must keep that
            // attribute.
            ReadOnlyAttribute reAttrib = (ReadOnlyAttribute)props[item].Attributes[typeof(ReadOnlyAttribute)];
            // ReadOnlyAttribute exposes IsReadOnly only as a getter, so the private field is
            // written through reflection. GetField returns null if no field with this name exists,
            // and the SetValue call below then throws.
            FieldInfo field = reAttrib.GetType().GetField("isReadOnly", BindingFlags.Instance | BindingFlags.NonPublic);
            // Only the property grid reads this flag. Code can still assign the colour properties
            // whether the flag is true or false.
            field.SetValue(reAttrib, value);
         }
      }

      #endregion
      //*******************************************************************************
      #region Events

      /// <summary>
      ///   Called if OK or Apply is hit.
      /// </summary>
      protected override void OnApply(PageApplyEventArgs e)
      {
         // The base class handles the apply first, so listeners run only after that has finished.
         base.OnApply(e);
         // When nobody has subscribed, nothing is raised. Listeners are raised whenever this
         // method runs, whatever e contains.
         if (Apply != null)
         {
            // Handlers run synchronously on the calling thread. An exception from a handler
            // propagates out of OnApply.
            Apply();
         }
      }

      #endregion
   }
}
