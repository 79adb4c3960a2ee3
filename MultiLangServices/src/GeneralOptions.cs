/*
 * Holds the general settings for string hiding, project defaults, online translators, grid display
 * and colours, and Excel import and export as a Visual Studio options page built on DialogPage.
 * Each public property is one setting, and only the properties not marked Browsable(false) appear
 * in the options grid. SetDefaultValues assigns the starting values at construction and again
 * after ResetSettings; values then read from storage through the base class replace them, and any
 * exception during that load is swallowed so the current values stay. Assigning ColourConfig uses
 * reflection to switch the eight grid colour properties between read-only and editable. After the
 * page is applied, the Apply event lets subscribers pick up the new values.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualStudio.Shell;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.IO;
using System.Globalization;
using MultiLang;
using MultiLangBase;

namespace MultiLangServices
{
    /// <summary>
    /// AutoDual makes COM generate a dual class interface from the public members, so adding,
    /// removing or reordering public members changes the interface that COM clients see.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisible(true)]
    public class GeneralOptions : DialogPage
    {
        /// <summary>
        /// Backing field for DefaultOriginalLanguage. SetDefaultValues fills it with a culture, and
        /// the public setter ignores null, so it does not become null after construction.
        /// </summary>
        private System.Globalization.CultureInfo mDefaultOriginalLanguage;
        /// <summary>
        /// Backing field for ColourConfig. Only the property setter writes it, so the read-only
        /// state of the colour properties is updated every time it changes.
        /// </summary>
        private enumColourConfig mColourConfiguration;
        /// <summary>
        /// Backing field for ExcelRecentDirectory. A set may leave it null or empty; the getter
        /// then refills it with the documents folder on the next read.
        /// </summary>
        private string mExcelRecentDirectory;

        /// <summary>
        /// Gives every setting assigned in SetDefaultValues a value before any load from storage;
        /// values that a later load does not replace keep these defaults.
        /// </summary>
        public GeneralOptions()
        {
            SetDefaultValues();
        }

        /// <summary>
        /// The base reset runs first and SetDefaultValues second, so the in-memory values end as
        /// these defaults. The Excel colour properties that use initialisers are not assigned in
        /// SetDefaultValues, so this reset leaves them unchanged.
        /// </summary>
        public override void ResetSettings()
        {
            base.ResetSettings();

            SetDefaultValues();
        }

        /// <summary>
        /// Assigns the starting value of the settings, mostly through the public setters.
        /// ColourConfig is also assigned through its setter, and because UseDefaults is not
        /// UseCustomColours this makes the eight colour properties read-only in the grid.
        /// </summary>
        private void SetDefaultValues()
        {
            HideInSourceCode = enumHideInSourceCode.HideLineWithComment;
            // Path.Combine joins the token and the file name with the platform separator, which
            // gives "%MultiLangRoot%\MLNET.chm" on Windows. Nothing in this class expands the
            // token, so the stored value keeps it literally.
            HelpFileName = Path.Combine("%MultiLangRoot%", "MLNET.chm");
            // The backslash inside the second argument is kept as it is, so the result is
            // "%MultiLangRoot%\Templates\ProjectTemplate.mdb". The SDF and Excel template paths on
            // the next two lines are built the same way.
            PdbTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ProjectTemplate.mdb");
            SdfTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ProjectTemplate.sdf");
            ExcelTemplate = Path.Combine("%MultiLangRoot%", @"Templates\ExcelTemplate.xlsm");
            // These two Excel flags start false, and their DefaultValue attributes say the same.
            ExportWithResourceFallback = false;
            ImportSetStatusOfAllTexts = false;
            // DefaultValue attributes only tell the property grid which value counts as the
            // default; they assign nothing. The values that actually apply at start are the ones
            // set in this method.
            DefaultProjectStorage = enumProjectStorage.SingleXML;
            CacheAdditionalInformation = true;
            ShowSelectDialog = true;
            ShowRescanDialog = true;
            ShowReselectedDialog = true;
            ShowResourceNameColumn = true;
            ShowCommentColumn = true;
            // CommentInLastColumn holds a LeftOrRight value, not a bool, and starts at Right.
            CommentInLastColumn = LeftOrRight.Right;
            ShowDetailedProgress = false;
            ShowDebugMessages = false;
            // Search-as-you-type is on by default, and full namespaces in inserted resource names
            // are off.
            IncrementalSearch = true;
            FullResourceNames = false;
            ShowEscapeSequences = DisplayEscapeSequences.FormattedText;
            TranslationStatusColours = true;
            TranslationStatusTooltips = false;
            ShowSelectedLine = true;
            ShowSelectedControl = true;
            // Local resource scanning and the hiding of ignored modules both start enabled.
            ScanLocalResources = true;
            HideIgnoredModules = true;
            UseNamedResources = true;
            CppCliAsManagedCode = true;
            // Writes the field directly and skips the setter's null check; CurrentUICulture is
            // never null. The value is the UI culture of the thread that constructs or resets the
            // page.
            mDefaultOriginalLanguage = System.Threading.Thread.CurrentThread.CurrentUICulture;
            HtmlLocalization = PlainHtmlLocalization.UseAspLiteral;
            AspCoreLocalization = false;
            NewStringIdAtMax = true;
            UseMicrosoftTranslator = true;
            // The Azure key and region, the Google credentials file and API key, and the DeepL key
            // all start as empty strings, never null.
            AzureServicesKey = string.Empty;
            AzureServicesRegion = string.Empty;
            UseGoogleTranslator = true;
            GoogleCredentialsFile = string.Empty;
            GoogleApiKey = string.Empty;
            ShowGoogleTranslatorInfo = true;
            UseDeepLTranslator = true;
            DeepLAuthenticationKey = string.Empty;
            ShowMLHideInfo = true;

            // Options for code generation
            UpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal;

            // Colour options
            ColourConfig = enumColourConfig.UseDefaults;

            // The plain-text, selected-text and fallback-background defaults come from
            // SystemColors; the remaining defaults are fixed named colours. All eight stay
            // read-only in the grid until ColourConfig is UseCustomColours.
            PlainTextForeground = SystemColors.WindowText;
            PlainTextBackground = SystemColors.Window;
            SelectedTextForeground = SystemColors.HighlightText;
            SelectedTextBackground = SystemColors.Highlight;
            FallbackForeground = Color.DarkGray;
            FallbackBackground = SystemColors.Window;
            NotSelectedForeground = Color.DarkGray;
            NotSelectedBackground = Color.LightGray;

            // Excel import/export options
            ExcelExportByStatus = false;
            // Of the per-status export switches, every one starts true except
            // ExcelExportStatusExcelImp.
            ExcelExportStatusMissing = true;
            ExcelExportStatusOriginal = true;
            ExcelExportStatusEdited = true;
            ExcelExportStatusGlobalDB = true;
            ExcelExportStatusExcelImp = false;
            ExcelExportStatusOnline = true;
            ExcelExportStatusImported = true;
            ExcelExportStatusOutOfDate = true;
            // Starts at the user's documents folder (SpecialFolder.Personal). The
            // ExcelRecentDirectory getter falls back to the same folder if the value is later
            // cleared.
            mExcelRecentDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            // Export paths start from the most recently used directory rather than the project
            // directory.
            ExcelDirectoryMode = ExportPathMode.UseRecentDirectory;
            WrapText = true;

            // Options dialog
            ShowHiddenProperties = false;
            ShowCommentInMergeDialog = true;
            // Captures the calling thread's UI culture the same way DefaultOriginalLanguage does,
            // but through an auto-property that has no null check.
            UiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
            UiLanguageMode = enumStartupMode.ShowDialog;
        }

        /// <summary>
        /// Guards the load of a single setting. If reading it throws, that property keeps the value
        /// it already had, which is normally its default from SetDefaultValues.
        /// </summary>
        protected override void LoadSettingFromStorage(PropertyDescriptor prop)
        {
            try
            {
                base.LoadSettingFromStorage(prop);
            }
            catch (Exception)
            {
                // bad setting data in the registry
                // ignore
            }
        }

        /// <summary>
        /// Guards the whole load. Any exception is discarded, so settings read before the failure
        /// keep their loaded values, the rest keep their current values, and no error reaches the
        /// caller.
        /// </summary>
        public override void LoadSettingsFromStorage()
        {
            try
            {
                base.LoadSettingsFromStorage();
            }
            catch (Exception)
            {
                // bad setting data in the registry
                // ignore
            }
        }

        ///////////////////////////////////////////////////

        [ml_Category(64, "Hiding strings")]
        [ml_DisplayName(65, "Method for hiding strings in the source code")]
        [ml_Description(66, "Hide strings in the source code by adding the comment MLHIDE at the end of the line, or by enclosing the string in double brackets.")]
        [DefaultValue(enumProjectStorage.SingleXML)]
        public enumHideInSourceCode HideInSourceCode { get; set; }


        /// <summary>
        /// Hidden from the grid and given a private setter, so outside this class it can only be
        /// read. The file-name editor attribute has no visible effect while the property is not
        /// browsable.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(68, "Help file")]
        [ml_Description(69, "This is the location of the help file for Multi-Language for Visual Studio")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        [Browsable(false)]
        public string HelpFileName { get; private set; }


        /// <summary>
        /// Appears in the grid's Excel category next to the Excel colour settings further down.
        /// </summary>
        [ml_Category(75, "Excel")]
        [ml_DisplayName(78, "Export with resource fallback")]
        [ml_Description(79, "Export texts generated by resource fallback.")]
        [DefaultValue(false)]
        public bool ExportWithResourceFallback { get; set; }


        /// <summary>
        /// When true, an import marks every text with the Excel-import status, even a text that was
        /// not modified.
        /// </summary>
        [ml_Category(75, "Excel")]
        [ml_DisplayName(80, "Update status of all texts")]
        [ml_Description(81, "On import, set the status of all texts to 'excel import', even if the text is not modified.")]
        [DefaultValue(false)]
        public bool ImportSetStatusOfAllTexts { get; set; }


        /// <summary>
        /// Selects the storage format that new project databases use, starting with SingleXML.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(82, "Format for project database")]
        [ml_Description(83, "Default format for the project database.")]
        [DefaultValue(enumProjectStorage.SingleXML)]
        public enumProjectStorage DefaultProjectStorage { get; set; }


        /// <summary>
        /// Browsable(true) is already the default behaviour. With no DefaultValue attribute, the
        /// grid has no declared default to compare this value against.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(84, "Cache additional information")]
        [ml_Description(85, "Store additional information in temporary files, which can be used to restore the grids without rescanning the project.")]
        [Browsable(true)]
        public bool CacheAdditionalInformation { get; set; }


        /// <summary>
        /// This dialog and the rescan dialog below both start enabled.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(86, "Show project select dialog")]
        [ml_Description(87, "Show a project select dialog when Multi-Language is selected from the tools menu, if no project has been selected.")]
        [DefaultValue(true)]
        public bool ShowSelectDialog { get; set; }


        [ml_Category(67, "General")]
        [ml_DisplayName(88, "Show rescan dialog")]
        [ml_Description(89, "Show a rescan dialog when the Multi-Language is selected from the tools menu, if a project has been selected.")]
        [DefaultValue(true)]
        public bool ShowRescanDialog { get; set; }


        /// <summary>
        /// The resource name column and the comments column are both shown by default.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(276, "Show resource name column")]
        [ml_Description(277, "Show a column with the resource name in the source code and controls grids.")]
        [DefaultValue(true)]
        public bool ShowResourceNameColumn { get; set; }


        [ml_Category(92, "Comments")]
        [ml_DisplayName(93, "Show a comments column")]
        [ml_Description(94, "Show a comments column in the grids.")]
        [DefaultValue(true)]
        public bool ShowCommentColumn { get; set; }


        /// <summary>
        /// Chooses which side of the grids the comments column sits on.
        /// </summary>
        [ml_Category(92, "Comments")]
        [ml_DisplayName(95, "Position of comment column")]
        [ml_Description(96, "Select the position of the comments column.")]
        [DefaultValue(LeftOrRight.Right)]
        public LeftOrRight CommentInLastColumn { get; set; }


        /// <summary>
        /// Extra progress detail starts off.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(97, "Detailed progress")]
        [ml_Description(98, "Show detailed messages in the progress bar.")]
        [DefaultValue(false)]
        public bool ShowDetailedProgress { get; set; }


        [ml_Category(67, "General")]
        [ml_DisplayName(101, "Incremental search")]
        [ml_Description(102, "Search for texts by typing when Multi-Language has the focus")]
        [DefaultValue(true)]
        public bool IncrementalSearch { get; set; }


        /// <summary>
        /// When true, inserted resource names carry their full namespace.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(103, "Insert full resource name")]
        [ml_Description(104, "Insert resource names in the source code with the full namespace")]
        [DefaultValue(false)]
        public bool FullResourceNames { get; set; }


        [ml_Category(105, "Display")]
        [ml_DisplayName(22, "Show escape sequences")]
        [ml_Description(196, "Show escape sequences (e.g. \n) or show the formatted text in the grids. C++ and C# only.")]
        [DefaultValue(DisplayEscapeSequences.FormattedText)]
        public DisplayEscapeSequences ShowEscapeSequences { get; set; }


        /// <summary>
        /// The status colours and the status tooltips are independent switches; by default the
        /// colours are on and the tooltips are off.
        /// </summary>
        [ml_Category(105, "Display")]
        [ml_DisplayName(107, "Translation status colours")]
        [ml_Description(108, "Show the translation status with the background colour.")]
        [DefaultValue(true)]
        public bool TranslationStatusColours { get; set; }


        [ml_Category(105, "Display")]
        [ml_DisplayName(109, "Translation status tooltips")]
        [ml_Description(110, "Show the translation status as a tooltip. Otherwise the full text is shown as a tooltip.")]
        [DefaultValue(false)]
        public bool TranslationStatusTooltips { get; set; }


        /// <summary>
        /// Two synchronisation switches: the editor follows the selected string, and the designer
        /// follows the selected control property. Both start true.
        /// </summary>
        [ml_Category(105, "Display")]
        [ml_DisplayName(111, "Show string in editor")]
        [ml_Description(112, "Show source code strings in an editor window, when they are selected in the grid.")]
        [DefaultValue(true)]
        public bool ShowSelectedLine { get; set; }


        [ml_Category(105, "Display")]
        [ml_DisplayName(113, "Select control in designer")]
        [ml_Description(114, "Select the applicable control in a designer window, when a property is selected in the grid.")]
        [DefaultValue(true)]
        public bool ShowSelectedControl { get; set; }


        [ml_Category(115, "Additional resources")]
        [ml_DisplayName(116, "Scan local resource files")]
        [ml_Description(117, "Scan not only global resource files, but also resource files associated with individual components.")]
        [DefaultValue(true)]
        public bool ScanLocalResources { get; set; }


        [ml_Category(105, "Display")]
        [ml_DisplayName(118, "Hide ignored modules")]
        [ml_Description(119, "When hidden texts are actually hidden, then ignored modules are also hidden.")]
        [DefaultValue(true)]
        public bool HideIgnoredModules { get; set; }


        /// <summary>
        /// This setting and the ones after it in this category seed the settings of newly created
        /// projects.
        /// </summary>
        [ml_Category(120, "Defaults for new projects")]
        [ml_DisplayName(121, "Use named resources")]
        [ml_Description(122, "Use named resources to translate texts in the source code. Default value for new projects.")]
        [DefaultValue(true)]
        public bool UseNamedResources { get; set; }


        /// <summary>
        /// True treats C++/CLI projects as .NET code, and false treats them as native code.
        /// </summary>
        [ml_Category(120, "Defaults for new projects")]
        [ml_DisplayName(123, "Handle C++/CLI as .NET code")]
        [ml_Description(124, "Handle C++/CLI projects as .NET code (True) or native code (False).")]
        [DefaultValue(true)]
        public bool CppCliAsManagedCode { get; set; }


        /// <summary>
        /// The value is converted for the grid by CultureDisplayNameConverter, and the backing
        /// field keeps it non-null.
        /// </summary>
        [ml_Category(120, "Defaults for new projects")]
        [ml_DisplayName(125, "Default original language")]
        [ml_Description(126, "Default value for the original project language.")]
        [TypeConverter(typeof(CultureDisplayNameConverter))]
        public System.Globalization.CultureInfo DefaultOriginalLanguage
        {
            get { return mDefaultOriginalLanguage; }
            // A null assignment, whether from the grid or from code, is ignored and the previous
            // culture stays. Any non-null culture replaces it.
            set
            {
                if (value != null) { mDefaultOriginalLanguage = value; }
            }
        }



        /// <summary>
        /// Holds the plain-HTML localisation choice for new projects, starting with UseAspLiteral.
        /// </summary>
        [ml_Category(120, "Defaults for new projects")]
        [ml_DisplayName(127, "Use ASP Literal control")]
        [ml_Description(128, "Use ASP Literal control to localize plain HTML texts. Default value for new projects.")]
        [DefaultValue(PlainHtmlLocalization.UseAspLiteral)]
        public PlainHtmlLocalization HtmlLocalization { get; set; }


        [ml_Category(120, "Defaults for new projects")]
        [ml_DisplayName(129, "Use ASP Core Localization")]
        [ml_Description(130, "Use ASP Core Localization based on the IStringLocalizer class. Default value for new projects.")]
        [DefaultValue(false)]
        public bool AspCoreLocalization { get; set; }


        /// <summary>
        /// Each online translator has its own enable switch, and all three start enabled. The key
        /// fields that follow start empty.
        /// </summary>
        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(132, "Enable Microsoft translator")]
        [ml_Description(133, "Enable Microsoft translator for online translation.")]
        [DefaultValue(true)]
        public bool UseMicrosoftTranslator { get; set; }


        /// <summary>
        /// Used together with AzureServicesRegion below when an own Azure account is configured.
        /// </summary>
        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(281, "Azure services key")]
        [ml_Description(282, "Services key to use with the Microsoft Translation service.  This option allows you to use your own Microsoft Azure account for online translation.")]
        [DefaultValue("")]
        public string AzureServicesKey { get; set; }


        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(283, "Azure services region")]
        [ml_Description(284, "Region to be specified with the services key to use with the Microsoft Translation service")]
        [DefaultValue("")]
        public string AzureServicesRegion { get; set; }


        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(134, "Enable Google translator")]
        [ml_Description(135, "Enable Google translator for online translation.")]
        [DefaultValue(true)]
        public bool UseGoogleTranslator { get; set; }


        /// <summary>
        /// Has no DefaultValue attribute, so the grid cannot compare it with a declared default. It
        /// starts as an empty string from SetDefaultValues.
        /// </summary>
        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(136, "Google credentials file")]
        [ml_Description(137, "Path to google credentials file in json format to use your own google account for online translation")]
        [Editor(typeof(MLFileNameEditor), typeof(UITypeEditor))]
        public string GoogleCredentialsFile { get; set; }

        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(285, "Enable DeepL translator")]
        [ml_Description(286, "Enable DeepL translator for online translation.")]
        [DefaultValue(true)]
        public bool UseDeepLTranslator { get; set; }


        /// <summary>
        /// Stored as plain text in the same way as the other string settings in this page.
        /// </summary>
        [ml_Category(131, "Online Translation")]
        [ml_DisplayName(287, "DeepL authentication key")]
        [ml_Description(288, "Authentication key for the DeepL translator. This option allows you to use your own DeepL account for online translation.")]
        [DefaultValue("")]
        public string DeepLAuthenticationKey { get; set; }


        /// <summary>
        /// Has no DefaultValue attribute even though it starts true.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(138, "Show info about hiding texts")]
        [ml_Description(139, "Show an info message about new options for hiding text, the first time that you hide a text in a session.")]
        public bool ShowMLHideInfo { get; set; }


        /// <summary>
        /// Feeds code generation in ml_UpdateControls and starts at ExplicitGlobal.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(140, "Update controls mode")]
        [ml_Description(141, "Option for code generation in the function ml_UpdateControls.")]
        [DefaultValue(enumUpdateControlsMode.ExplicitGlobal)]
        public enumUpdateControlsMode UpdateControlsMode { get; set; }


        /// <summary>
        /// Chooses between numbering new string IDs after the highest existing ID and filling gaps
        /// in the numbering.
        /// </summary>
        [ml_Category(67, "General")]
        [ml_DisplayName(278, "New string IDs > existing IDs")]
        [ml_Description(279, "New string IDs are always greater than existing IDs (true). Otherwise gaps in the numbering will be filled (false).")]
        [DefaultValue(true)]
        public bool NewStringIdAtMax { get; set; }


        /// <summary>
        /// RefreshProperties.All makes the grid re-read every property after this one changes, so
        /// the new read-only state of the colour properties shows at once.
        /// </summary>
        [ml_Category(142, "Colours")]
        [ml_DisplayName(143, "Colour configuration")]
        [ml_Description(144, "Colour configuration option, default/text editor/user defined.")]
        [Browsable(true)]
        [RefreshProperties(RefreshProperties.All)]
        [ReadOnly(false)]
        public enumColourConfig ColourConfig
        {
            // Returns the backing field; the read-only switching happens only in the setter.
            get { return mColourConfiguration; }
            set
            {
                // The field is stored before the attributes are switched, so the getter already
                // returns the new value by the time the grid refreshes.
                mColourConfiguration = value;
                // Convert.ToBoolean on a bool returns it unchanged. Every configuration except
                // UseCustomColours passes true and locks the colours. For example, setting
                // UseCustomColours passes false and makes all eight editable.
                ReadOnlyColourProperties(Convert.ToBoolean(mColourConfiguration != enumColourConfig.UseCustomColours));
            }
        }

    
        /// <summary>
        /// ReadOnly(true) is only the starting state of this attribute instance.
        /// ReadOnlyColourProperties changes it whenever ColourConfig is set, and the constructor
        /// always sets it.
        /// </summary>
        [ml_Category(142, "Colours")]
        [ml_DisplayName(145, "Plain text foreground")]
        [ml_Description(146, "Foreground colour for text, if no other colour logic applies")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color PlainTextForeground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(147, "Plain text background")]
        [ml_Description(148, "Background colour for text, if no other colour logic applies")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color PlainTextBackground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(149, "Selected text colour")]
        [ml_Description(150, "Colour for text selected in the grid")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color SelectedTextForeground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(151, "Selected text background")]
        [ml_Description(152, "Background colour for selected text")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color SelectedTextBackground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(153, "Fallback text colour")]
        [ml_Description(154, "Colour for text generated by resource fallback logic")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color FallbackForeground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(155, "Fallback text background")]
        [ml_Description(156, "Background colour for text generated by resource fallback logic")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color FallbackBackground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(157, "Not-Translated Colour")]
        [ml_Description(158, "Colour for text which has not been selected for translation")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color NotSelectedForeground { get; set; }


        [ml_Category(142, "Colours")]
        [ml_DisplayName(159, "Not-Translated background")]
        [ml_Description(160, "Background colour for text which has not been selected for translation")]
        [Browsable(true)]
        [ReadOnly(true)]
        public Color NotSelectedBackground { get; set; }



        /// <summary>
        /// This switch and the per-status switches after it are hidden from the grid. Their start
        /// values come from SetDefaultValues.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(false)]
        public bool ExcelExportByStatus { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusMissing { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusOriginal { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusEdited { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusGlobalDB { get; set; }


        [Browsable(false)]
        [DefaultValue(false)]
        public bool ExcelExportStatusExcelImp { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusOnline { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusImported { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ExcelExportStatusOutOfDate { get; set; }


        /// <summary>
        /// Hidden from the grid. The getter never returns null or an empty string.
        /// </summary>
        [Browsable(false)]
        public string ExcelRecentDirectory
        {
            get
            {
                // Covers both a null and an empty value, whether it was set by a caller or loaded
                // from storage.
                if (string.IsNullOrEmpty(mExcelRecentDirectory))
                {
                    // Saves the fallback into the field, so later reads return the same folder
                    // without calling GetFolderPath again.
                    mExcelRecentDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                }

                return mExcelRecentDirectory;
            }
            set
            {
                // Stored as given, with no check; an empty value is replaced only on the next
                // read.
                mExcelRecentDirectory = value;
            }
        }


        /// <summary>
        /// Chooses whether the export path starts in the project directory or in
        /// ExcelRecentDirectory.
        /// </summary>
        [ml_Category(75, "Excel")]
        [ml_DisplayName(161, "Default export directory")]
        [ml_Description(162, "Initialise the export path using either the project directory or the most recently used directory.")]
        [DefaultValue(enumUpdateControlsMode.ExplicitGlobal)]
        public ExportPathMode ExcelDirectoryMode { get; set; }


        /// <summary>
        /// WrapText and the two dialog switches below are hidden from the grid and start as set in
        /// SetDefaultValues.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(true)]
        public bool WrapText { get; set; }



        [Browsable(false)]
        [DefaultValue(false)]
        public bool ShowHiddenProperties { get; set; }


        [Browsable(false)]
        [DefaultValue(true)]
        public bool ShowCommentInMergeDialog { get; set; }



        /// <summary>
        /// The Excel background and foreground colours get their start values from property
        /// initialisers, not from SetDefaultValues, so ResetSettings does not restore them.
        /// </summary>
        [ml_Category(75, "Excel")]
        [ml_DisplayName(163, "Background for status: Unknown")]
        [ml_Description(164, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Unknown")]
        public System.Drawing.Color ExcelBackground_Unknown { get; set; } = Color.White;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(165, "Background for status: OriginalText")]
        [ml_Description(166, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OriginalText")]
        public System.Drawing.Color ExcelBackground_OriginalText { get; set; } = Color.FromArgb(0xFF, 0xCC, 0xFF, 0xFF);


        [ml_Category(75, "Excel")]
        [ml_DisplayName(167, "Background for status: Edited")]
        [ml_Description(168, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Edited")]
        public System.Drawing.Color ExcelBackground_Edited { get; set; } = Color.White;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(169, "Background for status: GlobalDatabase")]
        [ml_Description(170, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: GlobalDatabase")]
        public System.Drawing.Color ExcelBackground_GlobalDatabase { get; set; } = Color.FromArgb(0xFF, 0xFF, 0xCC, 0x99);


        [ml_Category(75, "Excel")]
        [ml_DisplayName(171, "Background for status: ExcelImport")]
        [ml_Description(172, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ExcelImport")]
        public System.Drawing.Color ExcelBackground_ExcelImport { get; set; } = Color.FromArgb(0xFF, 0xCC, 0xFF, 0xCC);


        [ml_Category(75, "Excel")]
        [ml_DisplayName(173, "Background for status: OnlineTranslation")]
        [ml_Description(174, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OnlineTranslation")]
        public System.Drawing.Color ExcelBackground_OnlineTranslation { get; set; } = Color.FromArgb(0xFF, 0xFF, 0x99, 0xCC);


        [ml_Category(75, "Excel")]
        [ml_DisplayName(175, "Background for status: ImportedLocalization")]
        [ml_Description(176, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ImportedLocalization")]
        public System.Drawing.Color ExcelBackground_ImportedLocalization { get; set; } = Color.White;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(177, "Background for status: OutOfDate")]
        [ml_Description(178, "If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OutOfDate")]
        public System.Drawing.Color ExcelBackground_OutOfDate { get; set; } = Color.White;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(179, "Foreground for status: Unknown")]
        [ml_Description(180, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Unknown")]
        public System.Drawing.Color ExcelForeground_Unknown { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(181, "Foreground for status: OriginalText")]
        [ml_Description(182, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OriginalText")]
        public System.Drawing.Color ExcelForeground_OriginalText { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(183, "Foreground for status: Edited")]
        [ml_Description(184, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Edited")]
        public System.Drawing.Color ExcelForeground_Edited { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(185, "Foreground for status: GlobalDatabase")]
        [ml_Description(186, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: GlobalDatabase")]
        public System.Drawing.Color ExcelForeground_GlobalDatabase { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(187, "Foreground for status: ExcelImport")]
        [ml_Description(188, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ExcelImport")]
        public System.Drawing.Color ExcelForeground_ExcelImport { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(189, "Foreground for status: OnlineTranslation")]
        [ml_Description(190, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OnlineTranslation")]
        public System.Drawing.Color ExcelForeground_OnlineTranslation { get; set; } = Color.Black;


        [ml_Category(75, "Excel")]
        [ml_DisplayName(191, "Foreground for status: ImportedLocalization")]
        [ml_Description(192, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ImportedLocalization")]
        public System.Drawing.Color ExcelForeground_ImportedLocalization { get; set; } = Color.Black;


        /// <summary>
        /// OutOfDate is the only status whose default foreground is not black.
        /// </summary>
        [ml_Category(75, "Excel")]
        [ml_DisplayName(193, "Foreground for status: OutOfDate")]
        [ml_Description(194, "If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OutOfDate")]
        public System.Drawing.Color ExcelForeground_OutOfDate { get; set; } = Color.Red;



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
        ///   Option to show an options dialog after selecting a project. This option is useful after selecting a project, 
        ///   which is scanned by an external program or which has been changed.
        /// </summary>
        [Category("General"), DisplayName("Show scan options dialog"),
         Description("Show an options dialog when a project is selected."),
         DefaultValue(true)]
        public bool ShowReselectedDialog { get; set; }

        /// <summary>
        ///   If true, log messages are shown in the output window as well as in the progress bar
        /// </summary>
        [Category("General"), DisplayName("Debug messages"),
         Description("Show all log messages in the output window."),
         DefaultValue(false)]
        public bool ShowDebugMessages { get; set; }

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
        /// Makes each of the eight colour properties read-only when value is true and editable when
        /// it is false, by changing the ReadOnlyAttribute instance that TypeDescriptor reports for
        /// each one.
        /// </summary>
        private void ReadOnlyColourProperties(bool value)
        {
            // Each name must match a property name exactly. An unknown name makes the collection
            // lookup below return null, and the next line then throws, including when this runs
            // from the constructor.
            string[] myStrings = {   "PlainTextForeground",
                                     "PlainTextBackground",
                                     "SelectedTextForeground",
                                     "SelectedTextBackground",
                                     "FallbackForeground",
                                     "FallbackBackground",
                                     "NotSelectedForeground",
                                     "NotSelectedBackground" };

            // Takes the properties of the runtime type, so a subclass is handled too. The
            // descriptors come from TypeDescriptor's cache for that type, so the changed
            // attributes apply to every instance and not only this page.
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(GetType());

            foreach (var item in myStrings)
            {
                // The cast assumes each listed property carries a ReadOnlyAttribute; the colour
                // properties declare one explicitly.
                ReadOnlyAttribute attr = (ReadOnlyAttribute)pdc[item].Attributes[typeof(ReadOnlyAttribute)];
                // ReadOnlyAttribute has no public setter, so its private field is written by
                // reflection: "isReadOnly" in the .NET Framework, the property's backing field
                // under Mono.
                (attr.GetType().GetField("isReadOnly",
                    System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance) ??
                 attr.GetType().GetField("<IsReadOnly>k__BackingField",
                    System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)).
                    SetValue(attr, value);
            }
        }



        /// <summary>
        /// Takes no arguments: subscribers learn only that an apply happened and read the settings
        /// themselves.
        /// </summary>
        public delegate void ApplyDelegate();

        /// <summary>
        /// Raised from OnApply after the base class has handled the apply.
        /// </summary>
        public event ApplyDelegate Apply;

        /// <summary>
        /// Runs the base handling first and then notifies subscribers. The event fires whatever
        /// e.ApplyBehavior holds.
        /// </summary>
        protected override void OnApply(PageApplyEventArgs e)
        {
            base.OnApply(e);
            // The null check skips the call when there are no subscribers.
            if (Apply != null)
            {
                // Subscribers run synchronously on the thread that applies the page, in the order
                // they subscribed.
                Apply();
            }
        }
    }
}
