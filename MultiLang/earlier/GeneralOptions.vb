Option Explicit On
Option Strict On
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell
Imports System.Reflection
Imports System.Globalization

''' <summary>
''' AutoDual exposes the class to COM through a dual interface generated from its public members.
''' Adding, removing or reordering public members changes that interface for COM clients.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)> _
Public Class GeneralOptions
    Inherits Microsoft.VisualStudio.Shell.DialogPage


#Region "Constructor"

    ''' <summary>
    ''' Defaults are set in the constructor so that every field holds a value before anything reads
    ''' the page.
    ''' </summary>
    Public Sub New()
        ' Field initialisers have already run by the time this call executes, so SetDefaultValues
        ' overwrites the colour fields with the same values. Because it assigns ColourConfig
        ' through the property, constructing any instance also rewrites the ReadOnly attributes of
        ' the eight colour properties before the page is shown.
        SetDefaultValues()
    End Sub

    ''' <summary>
    ''' A reset therefore does three things in order: the base reset, the field defaults, and,
    ''' through the ColourConfig assignment inside SetDefaultValues, a return of the colour
    ''' properties to read-only. The Excel colour auto-properties are not part of this sequence.
    ''' </summary>
    Public Overrides Sub ResetSettings()
        ' Calling the base first means any state the base reset touches is settled before this
        ' class writes its own defaults on top of it.
        MyBase.ResetSettings()
        ' Runs after the base call so that the fields end up holding the defaults from this class.
        SetDefaultValues()
    End Sub

    ''' <summary>
    ''' Assigns every backing field its default. It runs from the constructor and again after a
    ''' reset, so a default that ResetSettings should restore has to be set here.
    ''' </summary>
    Private Sub SetDefaultValues()
        ' An enum-typed property is shown in the property grid as a drop-down of the enum's
        ' members. The grid compares the current value with the property's DefaultValue attribute
        ' to decide whether to show it in bold and whether Reset is offered. That attribute is
        ' kept separately from this assignment, so changing one default means changing the other
        ' too.
        mHideInSourceCode = enumHideInSourceCode.HideLineWithComment
        ' %MultiLangRoot% stays a literal token, because Path.Combine does not expand
        ' environment-style placeholders. For example, the Access template path below becomes
        ' "%MultiLangRoot%\Templates\ProjectTemplate.mdb".
        mHelpFileName = IO.Path.Combine("%MultiLangRoot%", "MLNET.chm")
        ' The second argument already contains a backslash. Path.Combine inserts a separator only
        ' between its two arguments and leaves the inner one as written, so the Templates
        ' subfolder survives on Windows paths.
        mPdbTemplate = IO.Path.Combine("%MultiLangRoot%", "Templates\ProjectTemplate.mdb")
        ' This is the same pattern as the Access template: the root token, then the Templates
        ' folder, then the file name. Any code that opens the file has to substitute the token
        ' before the path can be used.
        mSdfTemplate = IO.Path.Combine("%MultiLangRoot%", "Templates\ProjectTemplate.sdf")
        ' This default feeds the ExcelTemplate property in the Excel category. The grid edits it
        ' with MLFileNameEditor, so a user who picks a file there replaces this token-based path
        ' with whatever that editor returns.
        mExcelTemplate = IO.Path.Combine("%MultiLangRoot%", "Templates\ExcelTemplate.xlsm")
        ' This agrees with the DefaultValue(False) on ExportWithResourceFallback, so a freshly
        ' reset page shows the property in normal weight.
        mExportWithResourceFallback = False
        ' When this is off, only texts that an import actually changes are meant to be marked,
        ' according to the property's description. Turning it on marks every imported text.
        mImportSetStatusOfAllTexts = False
        ' This is the project database format offered for new projects. The PdbTemplate and
        ' SdfTemplate paths above apply when the Access or SQL Server Compact formats are chosen
        ' instead.
        mDefaultProjectStorage = enumProjectStorage.SingleXML
        ' The CacheAdditionalInformation property carries Browsable(True) but no DefaultValue
        ' attribute. The grid therefore has no default to compare it with, and this assignment is
        ' the only place its default is defined.
        mCacheAdditionalInformation = True
        ' This and the two lines below are the three dialog switches. All start True, matching the
        ' DefaultValue(True) on each property.
        mShowSelectDialog = True
        mShowRescanDialog = True
        mShowReselectedDialog = True
        ' The comments column is shown by default, and the next line places it on the right.
        ' CommentInLastColumn only matters while ShowCommentColumn is True.
        mShowCommentColumn = True
        mCommentInLastColumn = clsAddInSettings.LeftOrRight.Right
        ' Both diagnostic switches start off. ShowDebugMessages controls whether all log messages
        ' reach the output window, according to its description.
        mShowDetailedProgress = False
        mShowDebugMessages = False
        ' IncrementalSearch uses plain DisplayName and Description attributes instead of the ml_
        ' variants used by most neighbouring properties, so its grid text is the literal English
        ' given there.
        mIncrementalSearch = True
        ' FormattedText is the starting choice between showing escape sequences such as \n
        ' literally or showing the text they produce. The property description limits this to C++
        ' and C#.
        mShowEscapeSequences = clsAddInSettings.DisplayEscapeSequences.FormattedText
        ' With status colours on and status tooltips off, the grid colours cells by status and,
        ' per the tooltip property's description, shows the full text as the tooltip.
        mTranslationStatusColours = True
        mTranslationStatusTooltips = False
        ' These two drive editor synchronisation. Selecting a grid row shows the string in an
        ' editor window, and selecting a property selects its control in the designer.
        mShowSelectedLine = True
        mShowSelectedControl = True
        ' ScanLocalResources extends scanning from global resource files to the per-component
        ' ones. HideIgnoredModules applies only while hidden texts are actually hidden.
        mScanLocalResources = True
        mHideIgnoredModules = True
        ' This line and the next, together with the original language, HTML localisation and ASP
        ' Core settings, belong to the "Defaults for new projects" category. They seed a new
        ' project and do not change an existing one.
        mUseNamedResources = True
        mCppCliAsManagedCode = True
        ' Captured from the UI culture of the thread that constructs or resets the page. The
        ' default therefore depends on that thread's culture at that moment.
        mDefaultOriginalLanguage = System.Threading.Thread.CurrentThread.CurrentUICulture
        ' This is the default for how plain HTML texts are localised in new projects. The
        ' AspCoreLocalization switch on the next line starts False.
        mHtmlLocalization = clsAddInSettings.PlainHtmlLocalization.UseAspLiteral
        mAspCoreLocalization = False
        ' Both online translators start enabled. The Google API key starts empty on the line after
        ' next, so whatever performs Google translation receives an empty key until the user
        ' enters one.
        mUseMicrosoftTranslator = True
        mUseGoogleTranslator = True
        mGoogleApiKey = String.Empty
        ' These two info switches have no DefaultValue attribute on their properties, so this
        ' assignment alone defines their defaults.
        mShowGoogleTranslatorInfo = True
        mShowMLHideInfo = True
        ' ExplicitGlobal is the starting option for the code generated in ml_UpdateControls.
        mUpdateControlsMode = clsAddInSettings.enumUpdateControlsMode.ExplicitGlobal

        ' Assigned through the property, not the field, so that the setter also updates the
        ' read-only state of the colour properties. Assigning mColourConfiguration directly would
        ' leave that state at whatever it was last set to.
        ColourConfig = clsAddInSettings.enumColourConfig.UseDefaults
        ' ColourConfig was set on the line above, and its setter only changes attributes, not
        ' colour values. The order of that line and these eight assignments therefore does not
        ' affect the resulting colours.
        mPlainTextForeground = SystemColors.WindowText
        mPlainTextBackground = SystemColors.Window
        mSelectedTextForeground = SystemColors.HighlightText
        mSelectedTextBackground = SystemColors.Highlight
        ' Fallback text is grey on the normal window background, which sets it apart from plain
        ' text without changing the cell background.
        mFallbackForeground = Color.DarkGray
        mFallbackBackground = SystemColors.Window
        ' Text not selected for translation is the only one of the four colour pairs whose default
        ' background is not a system colour.
        mNotSelectedForeground = Color.DarkGray
        mNotSelectedBackground = Color.LightGray

        ' Filtering by status starts off. Every status flag except ExcelExportStatusExcelImp
        ' starts True.
        mExcelExportByStatus = False
        ' Because ExcelExportByStatus starts False, these flags are stored but do not restrict the
        ' first export until filtering is turned on.
        mExcelExportStatusMissing = True
        mExcelExportStatusOriginal = True
        mExcelExportStatusEdited = True
        mExcelExportStatusGlobalDB = True
        ' ExcelImp is the single status flag that starts False. This matches the
        ' DefaultValue(False) on ExcelExportStatusExcelImp.
        mExcelExportStatusExcelImp = False
        mExcelExportStatusOnline = True
        mExcelExportStatusImported = True
        mExcelExportStatusOutOfDate = True
        ' The ExcelRecentDirectory getter falls back to this same folder whenever the field is
        ' null or empty.
        mExcelRecentDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        ' UseRecentDirectory makes ExcelRecentDirectory the starting export folder. Since that
        ' getter never returns an empty value, the first export begins in My Documents.
        mExcelDirectoryMode = clsAddInSettings.ExportPathMode.UseRecentDirectory
        ' WrapText, ShowHiddenProperties and ShowCommentInMergeDialog are all hidden from the
        ' grid. Their values can change only through their property setters.
        mWrapText = True
        mShowHiddenProperties = False
        mShowCommentInMergeDialog = True
        ' This reads the same thread culture as DefaultOriginalLanguage, so both start equal.
        ' After that they are independent, and only DefaultOriginalLanguage refuses Nothing.
        mUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture
        ' ShowDialog is the starting mode for choosing the UI language. UiLanguageMode is not
        ' browsable, so only code can change it.
        mUiLanguageMode = clsAddInSettings.enumStartupMode.ShowDialog
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' This is the pattern followed by nearly every setting below: a private backing field that
    ''' SetDefaultValues fills, plus a public property whose getter and setter pass the value
    ''' through unchanged.
    ''' </summary>
    Private mHideInSourceCode As enumHideInSourceCode
    <ml_Category(3687, "Hiding strings"), _
        ml_DisplayName(3688, "Method for hiding strings in the source code"), _
        ml_Description(3689, "Hide strings in the source code by adding the comment MLHIDE at the end of the line, or by enclosing the string in double brackets."), _
        DefaultValue(1)> _
    Public Property HideInSourceCode() As enumHideInSourceCode
        Get
            Return mHideInSourceCode
        End Get
        Set(ByVal value As enumHideInSourceCode)
            ' No range check is made, so any integer cast to the enum type is stored as given.
            mHideInSourceCode = value
        End Set
    End Property

    ''' <summary>
    ''' HelpFileName has no setter, and this field is only assigned in SetDefaultValues. Its value
    ''' is therefore always the combined path set there, and Browsable(False) keeps it out of the
    ''' grid.
    ''' </summary>
    Private mHelpFileName As String
    <ml_Category(1738, "General"),
        ml_DisplayName(1739, "Help file"),
        ml_Description(1740, "This is the location of the help file for Multi-Language for Visual Studio"),
        Browsable(False),
        System.ComponentModel.Editor(GetType(MLFileNameEditor), GetType(UITypeEditor))>
    Public ReadOnly Property HelpFileName() As String
        Get
            ' The value still contains the %MultiLangRoot% token, so a caller must expand it
            ' before opening the help file.
            Return mHelpFileName
        End Get
    End Property

    Private mPdbTemplate As String
    <ml_Category(1741, "Template files"), _
        ml_DisplayName(1742, "Access database template"), _
        ml_Description(1743, "This is the template file for the project database if the Access (MDB) format is used."), _
        System.ComponentModel.Editor(GetType(MLFileNameEditor), GetType(UITypeEditor))> _
    Public Property PdbTemplate() As String
        Get
            Return mPdbTemplate
        End Get
        Set(ByVal value As String)
            ' The setter accepts any string, including Nothing or a path without the root token.
            ' The value is stored exactly as entered.
            mPdbTemplate = value
        End Set
    End Property

    Private mSdfTemplate As String
    <ml_Category(1741, "Template files"), _
        ml_DisplayName(1744, "SQL Server Compact database template"), _
        ml_Description(1745, "This is the template file for the project database if the SQL Server Compact format is used."), _
        System.ComponentModel.Editor(GetType(MLFileNameEditor), GetType(UITypeEditor))> _
    Public Property SdfTemplate() As String
        Get
            Return mSdfTemplate
        End Get
        Set(ByVal value As String)
            mSdfTemplate = value
        End Set
    End Property

    Private mExcelTemplate As String
    <ml_Category(1788, "Excel"), _
        ml_DisplayName(1789, "Structured export template"), _
        ml_Description(1790, "This is the template file for the 3 worksheet structured Excel export format."), _
        System.ComponentModel.Editor(GetType(MLFileNameEditor), GetType(UITypeEditor))> _
    Public Property ExcelTemplate() As String
        Get
            Return mExcelTemplate
        End Get
        Set(ByVal value As String)
            mExcelTemplate = value
        End Set
    End Property

    Private mExportWithResourceFallback As Boolean
    <ml_Category(1788, "Excel"), _
        ml_DisplayName(1805, "Export with resource fallback"), _
        ml_Description(1806, "Export texts generated by resource fallback."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property ExportWithResourceFallback() As Boolean
        Get
            Return mExportWithResourceFallback
        End Get
        Set(ByVal value As Boolean)
            mExportWithResourceFallback = value
        End Set
    End Property

    Private mImportSetStatusOfAllTexts As Boolean
    <ml_Category(1788, "Excel"), _
        ml_DisplayName(1807, "Update status of all texts"), _
        ml_Description(1808, "On import, set the status of all texts to 'excel import', even if the text is not modified."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property ImportSetStatusOfAllTexts() As Boolean
        Get
            Return mImportSetStatusOfAllTexts
        End Get
        Set(ByVal value As Boolean)
            mImportSetStatusOfAllTexts = value
        End Set
    End Property

    ''' <summary>
    ''' DefaultProjectStorage is a project default only. Changing it does not convert an existing
    ''' project database.
    ''' </summary>
    Private mDefaultProjectStorage As enumProjectStorage
    <ml_Category(1738, "General"),
        ml_DisplayName(1852, "Format for project database"),
        ml_Description(1853, "Default format for the project database."),
        DefaultValue(1)>
    Public Property DefaultProjectStorage() As enumProjectStorage
        Get
            Return mDefaultProjectStorage
        End Get
        Set(ByVal value As enumProjectStorage)
            mDefaultProjectStorage = value
        End Set
    End Property

    Private mCacheAdditionalInformation As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1675, "Cache additional information"), _
        ml_Description(1854, "Store additional information in temporary files, which can be used to restore the grids without rescanning the project."), _
      System.ComponentModel.Browsable(True)> _
    Public Property CacheAdditionalInformation() As Boolean
        Get
            Return mCacheAdditionalInformation
        End Get
        Set(ByVal value As Boolean)
            mCacheAdditionalInformation = value
        End Set
    End Property

    Private mShowSelectDialog As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1773, "Show project select dialog"), _
        ml_Description(1774, "Show a project select dialog when Multi-Language is selected from the tools menu, if no project has been selected."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowSelectDialog() As Boolean
        Get
            Return mShowSelectDialog
        End Get
        Set(ByVal value As Boolean)
            mShowSelectDialog = value
        End Set
    End Property

    Private mShowRescanDialog As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1855, "Show rescan dialog"), _
        ml_Description(1775, "Show a rescan dialog when the Multi-Language is selected from the tools menu, if a project has been selected."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowRescanDialog() As Boolean
        Get
            Return mShowRescanDialog
        End Get
        Set(ByVal value As Boolean)
            mShowRescanDialog = value
        End Set
    End Property

    Private mShowReselectedDialog As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1776, "Show scan options dialog"), _
        ml_Description(1777, "Show an options dialog when a project is selected."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowReselectedDialog() As Boolean
        Get
            Return mShowReselectedDialog
        End Get
        Set(ByVal value As Boolean)
            mShowReselectedDialog = value
        End Set
    End Property

    Private mShowCommentColumn As Boolean
    <ml_Category(1113, "Comments"), _
        ml_DisplayName(1778, "Show a comments column"), _
        ml_Description(1779, "Show a comments column in the grids."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowCommentColumn() As Boolean
        Get
            Return mShowCommentColumn
        End Get
        Set(ByVal value As Boolean)
            mShowCommentColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this field holds a LeftOrRight value, not a Boolean. Right is the default,
    ''' and it places the comments column after the others.
    ''' </summary>
    Private mCommentInLastColumn As clsAddInSettings.LeftOrRight
    <ml_Category(1113, "Comments"), _
        ml_DisplayName(1780, "Position of comment column"), _
        ml_Description(1781, "Select the position of the comments column."), _
        DefaultValue(1)> _
    Public Property CommentInLastColumn() As clsAddInSettings.LeftOrRight
        Get
            Return mCommentInLastColumn
        End Get
        Set(ByVal value As clsAddInSettings.LeftOrRight)
            mCommentInLastColumn = value
        End Set
    End Property

    Private mShowDetailedProgress As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1782, "Detailed progress"), _
        ml_Description(1783, "Show detailed messages in the progress bar."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property ShowDetailedProgress() As Boolean
        Get
            Return mShowDetailedProgress
        End Get
        Set(ByVal value As Boolean)
            mShowDetailedProgress = value
        End Set
    End Property

    Private mShowDebugMessages As Boolean
    <ml_Category(1738, "General"), _
        ml_DisplayName(1784, "Debug messages"), _
        ml_Description(1785, "Show all log messages in the output window."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property ShowDebugMessages() As Boolean
        Get
            Return mShowDebugMessages
        End Get
        Set(ByVal value As Boolean)
            mShowDebugMessages = value
        End Set
    End Property

    Private mIncrementalSearch As Boolean
    <ml_Category(1738, "General"), _
        DisplayName("Incremental search"), _
        Description("Search for texts by typing when Multi-Language has the focus"), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property IncrementalSearch() As Boolean
        Get
            Return mIncrementalSearch
        End Get
        Set(ByVal value As Boolean)
            mIncrementalSearch = value
        End Set
    End Property

    ''' <summary>
    ''' The enum is nested in clsAddInSettings, like most of the enum types used by this page, while
    ''' enumHideInSourceCode and enumProjectStorage are referenced without a containing type.
    ''' </summary>
    Private mShowEscapeSequences As clsAddInSettings.DisplayEscapeSequences
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1737, "Show escape sequences"), _
        ml_Description(1809, "Show escape sequences (e.g. \n) or show the formatted text in the grids. C++ and C# only."), _
        DefaultValue(1)> _
    Public Property ShowEscapeSequences() As clsAddInSettings.DisplayEscapeSequences
        Get
            Return mShowEscapeSequences
        End Get
        Set(ByVal value As clsAddInSettings.DisplayEscapeSequences)
            mShowEscapeSequences = value
        End Set
    End Property

    Private mTranslationStatusColours As Boolean
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1810, "Translation status colours"), _
        ml_Description(1811, "Show the translation status with the background colour."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property TranslationStatusColours() As Boolean
        Get
            Return mTranslationStatusColours
        End Get
        Set(ByVal value As Boolean)
            mTranslationStatusColours = value
        End Set
    End Property

    Private mTranslationStatusTooltips As Boolean
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1812, "Translation status tooltips"), _
        ml_Description(1813, "Show the translation status as a tooltip. Otherwise the full text is shown as a tooltip."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property TranslationStatusTooltips() As Boolean
        Get
            Return mTranslationStatusTooltips
        End Get
        Set(ByVal value As Boolean)
            mTranslationStatusTooltips = value
        End Set
    End Property

    Private mShowSelectedLine As Boolean
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1814, "Show string in editor"), _
        ml_Description(1815, "Show source code strings in an editor window, when they are selected in the grid."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowSelectedLine() As Boolean
        Get
            Return mShowSelectedLine
        End Get
        Set(ByVal value As Boolean)
            mShowSelectedLine = value
        End Set
    End Property

    Private mShowSelectedControl As Boolean
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1816, "Select control in designer"), _
        ml_Description(1817, "Select the applicable control in a designer window, when a property is selected in the grid."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowSelectedControl() As Boolean
        Get
            Return mShowSelectedControl
        End Get
        Set(ByVal value As Boolean)
            mShowSelectedControl = value
        End Set
    End Property

    Private mScanLocalResources As Boolean
    <ml_Category(1335, "Additional resources"), _
        ml_DisplayName(1822, "Scan local resource files"), _
        ml_Description(1823, "Scan not only global resource files, but also resource files associated with individual components."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ScanLocalResources() As Boolean
        Get
            Return mScanLocalResources
        End Get
        Set(ByVal value As Boolean)
            mScanLocalResources = value
        End Set
    End Property

    Private mHideIgnoredModules As Boolean
    <ml_Category(1423, "Display"), _
        ml_DisplayName(1476, "Hide ignored modules"), _
        ml_Description(1824, "When hidden texts are actually hidden, then ignored modules are also hidden."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property HideIgnoredModules() As Boolean
        Get
            Return mHideIgnoredModules
        End Get
        Set(ByVal value As Boolean)
            mHideIgnoredModules = value
        End Set
    End Property

    Private mUseNamedResources As Boolean
    <ml_Category(2150, "Defaults for new projects"), _
        ml_DisplayName(1732, "Use named resources"), _
        ml_Description(1825, "Use named resources to translate texts in the source code. Default value for new projects."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property UseNamedResources() As Boolean
        Get
            Return mUseNamedResources
        End Get
        Set(ByVal value As Boolean)
            mUseNamedResources = value
        End Set
    End Property

    Private mCppCliAsManagedCode As Boolean
    <ml_Category(2150, "Defaults for new projects"), _
        ml_DisplayName(2152, "Handle C++/CLI as .NET code"), _
        ml_Description(2151, "Handle C++/CLI projects as .NET code (True) or native code (False)."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property CppCliAsManagedCode() As Boolean
        Get
            Return mCppCliAsManagedCode
        End Get
        Set(ByVal value As Boolean)
            mCppCliAsManagedCode = value
        End Set
    End Property

    ''' <summary>
    ''' CultureDisplayNameConverter on the property controls how the culture is shown and parsed in
    ''' the grid, because a TypeConverter attribute replaces the type's default converter there.
    ''' </summary>
    Private mDefaultOriginalLanguage As System.Globalization.CultureInfo
    <ml_Category(2150, "Defaults for new projects"), _
        ml_DisplayName(2153, "Default original language"), _
        ml_Description(2154, "Default value for the original project language."),
        TypeConverter(GetType(CultureDisplayNameConverter))> _
    Public Property DefaultOriginalLanguage() As System.Globalization.CultureInfo
        Get
            Return mDefaultOriginalLanguage
        End Get
        Set(ByVal value As System.Globalization.CultureInfo)
            ' Assigning Nothing is ignored and the previous culture is kept. Once the defaults
            ' have been set, this property never returns Nothing.
            If value IsNot Nothing Then
                ' Example: if the property holds en-US and the grid or code assigns Nothing, the
                ' If test fails and en-US is still returned afterwards.
                mDefaultOriginalLanguage = value
            End If
        End Set
    End Property

    Private mHtmlLocalization As clsAddInSettings.PlainHtmlLocalization
    <ml_Category(2150, "Defaults for new projects"), _
        ml_DisplayName(2155, "Use ASP Literal control"), _
        ml_Description(2156, "Use ASP Literal control to localize plain HTML texts. Default value for new projects."), _
        System.ComponentModel.DefaultValue(0)> _
    Public Property HtmlLocalization() As clsAddInSettings.PlainHtmlLocalization
        Get
            Return mHtmlLocalization
        End Get
        Set(ByVal value As clsAddInSettings.PlainHtmlLocalization)
            mHtmlLocalization = value
        End Set
    End Property

    ''' <summary>
    ''' AspCoreLocalization is declared with the short Set(value As Boolean) form, which VB treats
    ''' exactly like the ByVal form used elsewhere.
    ''' </summary>
    Private mAspCoreLocalization As Boolean
    <ml_Category(2150, "Defaults for new projects"), _
        DisplayName("Use ASP Core Localization"), _
        Description("Use ASP Core Localization based on the IStringLocalizer class. Default value for new projects."), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property AspCoreLocalization As Boolean
        Get
            Return mAspCoreLocalization
        End Get
        Set(value As Boolean)
            mAspCoreLocalization = value
        End Set
    End Property

    Private mUseMicrosoftTranslator As Boolean
    <ml_Category(1259, "Online Translation"), _
        ml_DisplayName(1829, "Enable Microsoft translator"), _
        ml_Description(1830, "Enable Microsoft translator for online translation."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property UseMicrosoftTranslator() As Boolean
        Get
            Return mUseMicrosoftTranslator
        End Get
        Set(ByVal value As Boolean)
            mUseMicrosoftTranslator = value
        End Set
    End Property

    Private mUseGoogleTranslator As Boolean
    <ml_Category(1259, "Online Translation"), _
        ml_DisplayName(1831, "Enable Google translator"), _
        ml_Description(1832, "Enable Google translator for online translation."), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property UseGoogleTranslator() As Boolean
        Get
            Return mUseGoogleTranslator
        End Get
        Set(ByVal value As Boolean)
            mUseGoogleTranslator = value
        End Set
    End Property

    ''' <summary>
    ''' The key is held as a plain string, starts empty, and is returned unchanged by the getter.
    ''' </summary>
    Private mGoogleApiKey As String
    <ml_Category(1259, "Online Translation"), _
        ml_DisplayName(1833, "Google API key"), _
        ml_Description(1834, "API key for Google translator API v2.")> _
    Public Property GoogleApiKey() As String
        Get
            Return mGoogleApiKey
        End Get
        Set(ByVal value As String)
            ' No trimming or validation takes place, so surrounding spaces entered in the grid are
            ' kept in the stored key.
            mGoogleApiKey = value
        End Set
    End Property

    Private mShowGoogleTranslatorInfo As Boolean
    <ml_Category(1259, "Online Translation"), _
      DisplayName("Show Google translator info"), _
      Description("Show an info message about the google translator, the first time that you use it in a session.")> _
    Public Property ShowGoogleTranslatorInfo() As Boolean
        Get
            Return mShowGoogleTranslatorInfo
        End Get
        Set(ByVal value As Boolean)
            mShowGoogleTranslatorInfo = value
        End Set
    End Property

    Private mShowMLHideInfo As Boolean
    <ml_Category(1738, "General"),
      DisplayName("Show info about hiding texts"),
      Description("Show an info message about new options for hiding text, the first time that you hide a text in a session.")>
    Public Property ShowMLHideInfo() As Boolean
        Get
            Return mShowMLHideInfo
        End Get
        Set(ByVal value As Boolean)
            mShowMLHideInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours, the property description names the generated function,
    ''' ml_UpdateControls, whose code this mode controls.
    ''' </summary>
    Private mUpdateControlsMode As clsAddInSettings.enumUpdateControlsMode
    <ml_Category(1738, "General"), _
        ml_DisplayName(1844, "Update controls mode"), _
        ml_Description(1845, "Option for code generation in the function ml_UpdateControls."), _
        System.ComponentModel.DefaultValue(0)> _
    Public Property UpdateControlsMode() As clsAddInSettings.enumUpdateControlsMode
        Get
            Return mUpdateControlsMode
        End Get
        Set(ByVal value As clsAddInSettings.enumUpdateControlsMode)
            mUpdateControlsMode = value
        End Set
    End Property

    ''' <summary>
    ''' This field has no initialiser. Its first value comes from the ColourConfig assignment in
    ''' SetDefaultValues.
    ''' </summary>
    Private mColourConfiguration As clsAddInSettings.enumColourConfig
    ''' <summary>
    ''' RefreshProperties.All makes the property grid requery every property after this one changes.
    ''' That requery is what shows the changed read-only state of the colour properties without
    ''' reopening the page.
    ''' </summary>
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2161, "Colour configuration"), _
        ml_Description(2162, "Colour configuration option, default/text editor/user defined."), _
        Browsable(True), _
        RefreshProperties(RefreshProperties.All), _
        [ReadOnly](False)> _
    Public Property ColourConfig() As clsAddInSettings.enumColourConfig
        Get
            ' The getter returns the field directly. The read-only side effect happens only in the
            ' setter, so reading this property never changes attributes.
            Return mColourConfiguration
        End Get
        Set(ByVal value As clsAddInSettings.enumColourConfig)
            ' The field is stored before ReadOnlyColourProperties is called because the argument
            ' to that call is computed from the field, not from value.
            mColourConfiguration = value
            ' Runs on every assignment, including the one in SetDefaultValues, so the editability
            ' of the colour properties always follows the current configuration. For example,
            ' UseDefaults passes True and locks the colours, while UseCustomColours passes False
            ' and unlocks them.
            ReadOnlyColourProperties(Not (mColourConfiguration = clsAddInSettings.enumColourConfig.UseCustomColours))
        End Set
    End Property

    ''' <summary>
    ''' The initialiser runs before the constructor body, and SetDefaultValues then assigns the same
    ''' colour again. Change both together, and likewise for the other seven colour fields.
    ''' </summary>
    Private mPlainTextForeground As Color = SystemColors.WindowText
    ''' <summary>
    ''' ReadOnly(True) is only the starting state. ReadOnlyColourProperties rewrites it whenever
    ''' ColourConfig is assigned, and the same applies to the other seven colour properties below.
    ''' </summary>
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2163, "Plain text foreground"), _
        ml_Description(2164, "Foreground colour for text, if no other colour logic applies"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property PlainTextForeground() As Color
        Get
            Return mPlainTextForeground
        End Get
        Set(ByVal value As Color)
            mPlainTextForeground = value
        End Set
    End Property

    ''' <summary>
    ''' The initialiser and the SetDefaultValues assignment both use SystemColors.Window. Because
    ''' that value follows the system theme, it can differ between runs.
    ''' </summary>
    Private mPlainTextBackground As Color = SystemColors.Window
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2165, "Plain text background"), _
        ml_Description(2166, "Background colour for text, if no other colour logic applies"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property PlainTextBackground() As Color
        Get
            Return mPlainTextBackground
        End Get
        Set(ByVal value As Color)
            mPlainTextBackground = value
        End Set
    End Property

    ''' <summary>
    ''' SystemColors.HighlightText and Highlight follow the system selection colours, so the default
    ''' selected-text look matches other Windows lists.
    ''' </summary>
    Private mSelectedTextForeground As Color = SystemColors.HighlightText
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2167, "Selected text colour"), _
        ml_Description(2168, "Colour for text selected in the grid"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property SelectedTextForeground() As Color
        Get
            Return mSelectedTextForeground
        End Get
        Set(ByVal value As Color)
            mSelectedTextForeground = value
        End Set
    End Property

    Private mSelectedTextBackground As Color = SystemColors.Highlight
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2169, "Selected text background"), _
        ml_Description(2170, "Background colour for selected text"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property SelectedTextBackground() As Color
        Get
            Return mSelectedTextBackground
        End Get
        Set(ByVal value As Color)
            mSelectedTextBackground = value
        End Set
    End Property

    ''' <summary>
    ''' The fallback pair uses a fixed DarkGray foreground with a themed background, so the grey
    ''' text stays the same under any system theme.
    ''' </summary>
    Private mFallbackForeground As Color = Color.DarkGray
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2171, "Fallback text colour"), _
        ml_Description(2172, "Colour for text generated by resource fallback logic"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property FallbackForeground() As Color
        Get
            Return mFallbackForeground
        End Get
        Set(ByVal value As Color)
            mFallbackForeground = value
        End Set
    End Property

    Private mFallbackBackground As Color = SystemColors.Window
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2173, "Fallback text background"), _
        ml_Description(2174, "Background colour text generated by resource fallback logic"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property FallbackBackground() As Color
        Get
            Return mFallbackBackground
        End Get
        Set(ByVal value As Color)
            mFallbackBackground = value
        End Set
    End Property

    Private mNotSelectedForeground As Color = Color.DarkGray
    <ml_Category(2160, "Colours"), _
        ml_DisplayName(2175, "Not-Translated Colour"), _
        ml_Description(2176, "Colour for text which has not been selected for translation"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property NotSelectedForeground() As Color
        Get
            Return mNotSelectedForeground
        End Get
        Set(ByVal value As Color)
            mNotSelectedForeground = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last of the eight properties listed in ReadOnlyColourProperties. A ninth colour
    ''' property added here also needs its name added to that list.
    ''' </summary>
    Private mNotSelectedBackground As Color = Color.LightGray
    <ml_Category(2160, "Colours"), _
      ml_DisplayName(2177, "Not-Translated background"), _
      ml_Description(2178, "Background colour for text which has not been selected for translation"), _
          Browsable(True), _
          [ReadOnly](True)> _
    Public Property NotSelectedBackground() As Color
        Get
            Return mNotSelectedBackground
        End Get
        Set(ByVal value As Color)
            mNotSelectedBackground = value
        End Set
    End Property

    ''' <summary>
    ''' The Excel export flags are hidden from the grid by Browsable(False) but remain public
    ''' properties that other code can set.
    ''' </summary>
    Private mExcelExportByStatus As Boolean
    ''' <summary>
    ''' This group has no ml_Category, so it is not sorted into any category and, being
    ''' non-browsable, never appears in the grid.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property ExcelExportByStatus() As Boolean
        Get
            Return mExcelExportByStatus
        End Get
        Set(ByVal value As Boolean)
            mExcelExportByStatus = value
        End Set
    End Property

    Private mExcelExportStatusMissing As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusMissing() As Boolean
        Get
            Return mExcelExportStatusMissing
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusMissing = value
        End Set
    End Property

    Private mExcelExportStatusOriginal As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusOriginal() As Boolean
        Get
            Return mExcelExportStatusOriginal
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusOriginal = value
        End Set
    End Property

    Private mExcelExportStatusEdited As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusEdited() As Boolean
        Get
            Return mExcelExportStatusEdited
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusEdited = value
        End Set
    End Property

    Private mExcelExportStatusGlobalDB As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusGlobalDB() As Boolean
        Get
            Return mExcelExportStatusGlobalDB
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusGlobalDB = value
        End Set
    End Property

    Private mExcelExportStatusExcelImp As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property ExcelExportStatusExcelImp() As Boolean
        Get
            Return mExcelExportStatusExcelImp
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusExcelImp = value
        End Set
    End Property

    Private mExcelExportStatusOnline As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusOnline() As Boolean
        Get
            Return mExcelExportStatusOnline
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusOnline = value
        End Set
    End Property

    Private mExcelExportStatusImported As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusImported() As Boolean
        Get
            Return mExcelExportStatusImported
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusImported = value
        End Set
    End Property

    Private mExcelExportStatusOutOfDate As Boolean
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property ExcelExportStatusOutOfDate() As Boolean
        Get
            Return mExcelExportStatusOutOfDate
        End Get
        Set(ByVal value As Boolean)
            mExcelExportStatusOutOfDate = value
        End Set
    End Property

    Private mExcelRecentDirectory As String
    <System.ComponentModel.Browsable(False)> _
    Public Property ExcelRecentDirectory() As String
        Get
            ' A null or empty value, for example one loaded from storage, is replaced by the My
            ' Documents folder. The replacement is written back into the field, so this getter has
            ' a side effect and later reads see the folder path.
            If String.IsNullOrEmpty(mExcelRecentDirectory) Then
                ' Example: if a stored value arrives as an empty string, the first read replaces
                ' it with the My Documents path and returns that path, and every later read
                ' returns the stored path without calling GetFolderPath again.
                mExcelRecentDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
            ' A non-empty path is returned without any check that the folder still exists.
            Return mExcelRecentDirectory
        End Get
        Set(ByVal value As String)
            ' Storing Nothing or an empty string here is allowed, because the next read replaces
            ' it.
            mExcelRecentDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' ExcelDirectoryMode decides between the project directory and ExcelRecentDirectory as the
    ''' starting export path.
    ''' </summary>
    Private mExcelDirectoryMode As clsAddInSettings.ExportPathMode
    <ml_Category(1788, "Excel"),
      DisplayName("Default export directory"),
      Description("Initialise the export path using either the project directory or the most recently used directory."),
      DefaultValue(0)>
    Public Property ExcelDirectoryMode() As clsAddInSettings.ExportPathMode
        Get
            Return mExcelDirectoryMode
        End Get
        Set(ByVal value As clsAddInSettings.ExportPathMode)
            mExcelDirectoryMode = value
        End Set
    End Property

    Private mWrapText As Boolean
    <Browsable(False),
        DefaultValue(True)>
    Public Property WrapText() As Boolean
        Get
            Return mWrapText
        End Get
        Set(ByVal value As Boolean)
            mWrapText = value
        End Set
    End Property

    Private mShowHiddenProperties As Boolean
    <Browsable(False),
        DefaultValue(False)>
    Public Property ShowHiddenProperties() As Boolean
        Get
            Return mShowHiddenProperties
        End Get
        Set(ByVal value As Boolean)
            mShowHiddenProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Set from the current UI culture in SetDefaultValues. Unlike DefaultOriginalLanguage, the
    ''' setter stores the value as given, including Nothing.
    ''' </summary>
    Private mUiCulture As System.Globalization.CultureInfo
    ''' <summary>
    ''' With no TypeConverter attribute, the property relies on CultureInfo's own converter wherever
    ''' one is needed.
    ''' </summary>
    <Browsable(False)>
    Public Property UiCulture() As System.Globalization.CultureInfo
        Get
            Return mUiCulture
        End Get
        Set(ByVal value As System.Globalization.CultureInfo)
            ' Assigning Nothing is stored, so callers that read UiCulture need to allow for
            ' Nothing. DefaultOriginalLanguage behaves differently.
            mUiCulture = value
        End Set
    End Property

    Private mUiLanguageMode As clsAddInSettings.enumStartupMode
    <Browsable(False)>
    Public Property UiLanguageMode() As clsAddInSettings.enumStartupMode
        Get
            Return mUiLanguageMode
        End Get
        Set(ByVal value As clsAddInSettings.enumStartupMode)
            mUiLanguageMode = value
        End Set
    End Property

    ''' <summary>
    ''' This property is declared after UiLanguageMode but assigned before UiCulture in
    ''' SetDefaultValues. The order of assignments there does not matter, because each touches only
    ''' its own field.
    ''' </summary>
    Private mShowCommentInMergeDialog As Boolean
    <Browsable(False),
DefaultValue(True)>
    Public Property ShowCommentInMergeDialog() As Boolean
        Get
            Return mShowCommentInMergeDialog
        End Get
        Set(ByVal value As Boolean)
            mShowCommentInMergeDialog = value
        End Set
    End Property

#Region "Excel background colours"

    ''' <summary>
    ''' The Excel colour properties take their defaults only from their initialisers.
    ''' SetDefaultValues does not assign them, so they are not among the values it restores.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: Unknown"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Unknown")>
    Public Property ExcelBackground_Unknown As Color = Color.White

    ''' <summary>
    ''' Color.FromArgb takes alpha, red, green and blue in that order. An alpha of 255 keeps the
    ''' export colour fully opaque.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: OriginalText"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OriginalText")>
    Public Property ExcelBackground_OriginalText As Color = Color.FromArgb(255, 204, 255, 255)

    ''' <summary>
    ''' Edited texts keep a white background, like Unknown, ImportedLocalization and OutOfDate. Only
    ''' OriginalText, GlobalDatabase, ExcelImport and OnlineTranslation have tinted defaults.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: Edited"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: Edited")>
    Public Property ExcelBackground_Edited As Color = Color.White

    ''' <summary>
    ''' Read as alpha 255, red 255, green 204, blue 153: opaque, with a strong red component and
    ''' weaker green and blue.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: GlobalDatabase"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: GlobalDatabase")>
    Public Property ExcelBackground_GlobalDatabase As Color = Color.FromArgb(255, 255, 204, 153)

    ''' <summary>
    ''' Example: alpha 255, red 204, green 255, blue 204 gives an opaque colour whose green
    ''' component is the highest of the three.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: ExcelImport"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ExcelImport")>
    Public Property ExcelBackground_ExcelImport As Color = Color.FromArgb(255, 204, 255, 204)

    ''' <summary>
    ''' Alpha 255, red 255, green 153, blue 204: red is highest and green lowest, which
    ''' distinguishes it from the GlobalDatabase colour, where blue is lowest.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: OnlineTranslation"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OnlineTranslation")>
    Public Property ExcelBackground_OnlineTranslation As Color = Color.FromArgb(255, 255, 153, 204)

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: ImportedLocalization"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: ImportedLocalization")>
    Public Property ExcelBackground_ImportedLocalization As Color = Color.White

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Background for status: OutOfDate"),
        System.ComponentModel.Description("If the option to export texts with a background colour is selected, this colour will be used for texts with the status: OutOfDate")>
    Public Property ExcelBackground_OutOfDate As Color = Color.White

    ''' <summary>
    ''' None of the sixteen Excel colour auto-properties carries a DefaultValue attribute, so the
    ''' grid cannot offer Reset for them or mark a changed value in bold.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: Unknown"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Unknown")>
    Public Property ExcelForeground_Unknown As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: OriginalText"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OriginalText")>
    Public Property ExcelForeground_OriginalText As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: Edited"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: Edited")>
    Public Property ExcelForeground_Edited As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: GlobalDatabase"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: GlobalDatabase")>
    Public Property ExcelForeground_GlobalDatabase As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: ExcelImport"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ExcelImport")>
    Public Property ExcelForeground_ExcelImport As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: OnlineTranslation"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OnlineTranslation")>
    Public Property ExcelForeground_OnlineTranslation As Color = Color.Black

    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: ImportedLocalization"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: ImportedLocalization")>
    Public Property ExcelForeground_ImportedLocalization As Color = Color.Black

    ''' <summary>
    ''' OutOfDate is the only status whose foreground default is not Black, so out-of-date texts
    ''' stand out by text colour even on a white background.
    ''' </summary>
    <ml_Category(1788, "Excel"),
        System.ComponentModel.DisplayName("Foreground for status: OutOfDate"),
        System.ComponentModel.Description("If the option to export texts with a foreground colour is selected, this colour will be used for texts with the status: OutOfDate")>
    Public Property ExcelForeground_OutOfDate As Color = Color.Red

#End Region

    ''' <summary>
    ''' Switches the eight grid colour properties between read-only and editable at run time. Their
    ''' ReadOnly attribute is fixed to True in the declarations. The ColourConfig setter is the only
    ''' caller and passes True for every configuration except UseCustomColours.
    ''' </summary>
    Private Sub ReadOnlyColourProperties(value As Boolean)
        ' Keep this list in step with the colour properties marked [ReadOnly](True) in the Colours
        ' category. A colour property left out of the list stays read-only whatever ColourConfig
        ' holds.
        Dim dynamicProperties As String() = New String() {
          "PlainTextForeground", _
          "PlainTextBackground", _
          "SelectedTextForeground", _
          "SelectedTextBackground", _
          "FallbackForeground", _
          "FallbackBackground", _
          "NotSelectedForeground", _
          "NotSelectedBackground"}

        ' The descriptors are fetched for the type, not for this instance. The attribute objects
        ' changed below are therefore the ones the property grid reads for every instance of the
        ' page.
        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me.GetType())
        ' Each pass handles one of the eight names and sets its attribute to the same value. A
        ' failure partway leaves earlier properties changed and later ones unchanged.
        For Each propertyName In dynamicProperties
            ' Each name in the list must match a public property exactly. For a name with no
            ' property, props.Item returns Nothing and the chain on this line throws a
            ' NullReferenceException.
            Dim attr As ReadOnlyAttribute = DirectCast(props.Item(propertyName).Attributes(GetType(ReadOnlyAttribute)), ReadOnlyAttribute)
            ' ReadOnlyAttribute.IsReadOnly has no setter, so the value is written into the
            ' attribute's private backing field by reflection. The field name has to match the one
            ' inside the framework's ReadOnlyAttribute. If it does not, GetField returns Nothing
            ' and SetValue throws.
            attr.GetType().GetField("isReadOnly", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(attr, value)
        Next
    End Sub

#End Region

#Region "Event"

    ''' <summary>
    ''' Carries no arguments, so handlers read the applied values from the properties. With no
    ''' handler attached, RaiseEvent does nothing.
    ''' </summary>
    Public Event Apply()

    ''' <summary>
    ''' Apply is raised after the base handler has finished. It is raised on every call, whatever
    ''' e.ApplyBehavior holds.
    ''' </summary>
    Protected Overrides Sub OnApply(ByVal e As Microsoft.VisualStudio.Shell.DialogPage.PageApplyEventArgs)
        ' The base implementation receives the same event arguments first, so it can act on
        ' e.ApplyBehavior before any subscriber runs.
        MyBase.OnApply(e)
        ' Handlers run synchronously on the calling thread. An exception thrown by a handler
        ' propagates out of OnApply to its caller.
        RaiseEvent Apply()
    End Sub

#End Region
End Class
