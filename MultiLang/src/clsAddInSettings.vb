' Wraps the add-in's options in one object of properties, most of which hold no value of their own
' and read or write straight through to the shared GeneralSettings, TranslationMemorySettings,
' WindowsFormsSettings and WebProjectSettings objects. The license owner and key are the only
' values kept in this class. The constructor reads them from a per-user registry key, and
' SaveToRegistry writes them back before asking GeneralSettings to persist its own storage.
' Path-valued translation-memory settings pass through ExpandPathMacros when read and
' InsertPathMacros when written. Browsable and DefaultValue attributes control which properties a
' PropertyGrid shows and what it treats as their default.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports Microsoft.Win32


Public Class clsAddInSettings

    ''' <summary>
    ''' Registry path under HKEY_CURRENT_USER that holds the two license values; LoadFromRegistry
    ''' and SaveToRegistry both open it, and RegKeySettings exposes it read-only.
    ''' </summary>
    Private Const RegKeyCommon = "Software\Solritec\MultiLang.NET"

    Public Enum enumStartupMode
        UseDefaultCulture
        UseSavedCulture
        ShowDialog
    End Enum

    ''' <summary>
    ''' EnumDescConverter is attached as the type converter for this enum, and each member carries a
    ''' Description text alongside its identifier.
    ''' </summary>
    <TypeConverterAttribute(GetType(EnumDescConverter))>
    Public Enum ExportPathMode
        <Description("Use recent directory")> UseRecentDirectory
        <Description("Use project directory")> UseProjectDirectory
    End Enum

    ''' <summary>
    ''' These two fields are the only settings stored in this class itself; they start as Nothing
    ''' and are filled by LoadFromRegistry, which supplies an empty string for any value missing
    ''' from the registry.
    ''' </summary>
    Private mLicenseKey As String
    Private mLicenseOwner As String

    ''' <summary>
    ''' Plain auto-properties that default to True; unlike the rest, they are not routed to a shared
    ''' settings object, and SaveToRegistry does not write them.
    ''' </summary>
    Public Property DefaultSupportSourceCode As Boolean = True
    Public Property DefaultSupportControls As Boolean = True

    ''' <summary>
    ''' Loading in the constructor means LicenseKey and LicenseOwner are populated as soon as an
    ''' instance exists; a registry failure shows an error dialog rather than throwing, so
    ''' construction still completes with the fields left unset.
    ''' </summary>
    Public Sub New()
        LoadFromRegistry()
    End Sub

    ''' <summary>
    ''' Hidden from PropertyGrid; a new value lives only in memory until SaveToRegistry writes it
    ''' under the registry key.
    ''' </summary>
    <Browsable(False)>
    Public Property LicenseOwner As String
        Get
            Return mLicenseOwner
        End Get
        Set(value As String)
            mLicenseOwner = value
        End Set
    End Property

    <Browsable(False)>
    Public Property LicenseKey As String
        Get
            Return mLicenseKey
        End Get
        Set(value As String)
            mLicenseKey = value
        End Set
    End Property

    ''' <summary>
    ''' One of only two getters that check GeneralSettings for Nothing (DefaultProjectStorage is the
    ''' other): it returns an empty string in that case, otherwise the stored name after
    ''' ExpandPathMacros.
    ''' </summary>
    Public ReadOnly Property HelpFileName As String
        Get
            If GeneralSettings Is Nothing Then Return ""
            Return ExpandPathMacros(GeneralSettings.HelpFileName)
        End Get
    End Property

    ''' <summary>
    ''' Get and set go straight to GeneralSettings, so a change is seen at once by all code reading
    ''' that object and is persisted only when its SaveSettingsToStorage runs, for example from
    ''' SaveToRegistry.
    ''' </summary>
    Public Property ShowSelectDialog As Boolean
        Get
            Return GeneralSettings.ShowSelectDialog
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowSelectDialog = value
        End Set
    End Property

    Public Property ShowRescanDialog As Boolean
        Get
            Return GeneralSettings.ShowRescanDialog
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowRescanDialog = value
        End Set
    End Property


    Public Property ShowCommentColumn As Boolean
        Get
            Return GeneralSettings.ShowCommentColumn
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowCommentColumn = value
        End Set
    End Property

    ''' <summary>
    ''' The LeftOrRight type and its meaning come from MultiLangServices; this class only passes the
    ''' value through.
    ''' </summary>
    Public Property CommentInLastColumn As MultiLangServices.LeftOrRight
        Get
            Return GeneralSettings.CommentInLastColumn
        End Get
        Set(value As MultiLangServices.LeftOrRight)
            GeneralSettings.CommentInLastColumn = value
        End Set
    End Property

    Public Property ShowDetailedProgress As Boolean
        Get
            Return GeneralSettings.ShowDetailedProgress
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowDetailedProgress = value
        End Set
    End Property

    ''' <summary>
    ''' Routed to WindowsFormsSettings rather than GeneralSettings.
    ''' </summary>
    Public Property RefreshLocalization As Boolean
        Get
            Return WindowsFormsSettings.RefreshLocalization
        End Get
        Set(value As Boolean)
            WindowsFormsSettings.RefreshLocalization = value
        End Set
    End Property


    ''' <summary>
    ''' All six GlobalDB properties forward to TranslationMemorySettings, not GeneralSettings.
    ''' </summary>
    Public Property GlobalDBAlwaysScan As Boolean
        Get
            Return TranslationMemorySettings.GlobalDBAlwaysScan
        End Get
        Set(value As Boolean)
            TranslationMemorySettings.GlobalDBAlwaysScan = value
        End Set
    End Property
    Public Property GlobalDBStoreAll As Boolean
        Get
            Return TranslationMemorySettings.GlobalDBStoreAll
        End Get
        Set(value As Boolean)
            TranslationMemorySettings.GlobalDBStoreAll = value
        End Set
    End Property
    Public Property GlobalDBConnectionMode As MultiLangServices.enumGbdConnectionMode
        Get
            Return TranslationMemorySettings.GlobalDBConnectionMode
        End Get
        Set(value As MultiLangServices.enumGbdConnectionMode)
            TranslationMemorySettings.GlobalDBConnectionMode = value
        End Set
    End Property
    ''' <summary>
    ''' The value kept in TranslationMemorySettings is the InsertPathMacros form, and callers always
    ''' get the ExpandPathMacros form; the SQL Compact and SQLite file names below follow the same
    ''' pattern, while GlobalDBConnectString is passed through unchanged.
    ''' </summary>
    Public Property GlobalDBAccessFileName As String
        Get
            Return ExpandPathMacros(TranslationMemorySettings.GlobalDBAccessFileName)
        End Get
        Set(value As String)
            TranslationMemorySettings.GlobalDBAccessFileName = InsertPathMacros(value)
        End Set
    End Property
    Public Property GlobalDBConnectString As String
        Get
            Return TranslationMemorySettings.GlobalDBConnectString
        End Get
        Set(value As String)
            TranslationMemorySettings.GlobalDBConnectString = value
        End Set
    End Property
    Public Property GlobalDBSQLCompactFileName As String
        Get
            Return ExpandPathMacros(TranslationMemorySettings.GlobalDBSQLCompactFileName)
        End Get
        Set(value As String)
            TranslationMemorySettings.GlobalDBSQLCompactFileName = InsertPathMacros(value)
        End Set
    End Property
    Public Property GlobalDBSQLiteFileName As String
        Get
            Return ExpandPathMacros(TranslationMemorySettings.GlobalDBSQLiteFileName)
        End Get
        Set(value As String)
            TranslationMemorySettings.GlobalDBSQLiteFileName = InsertPathMacros(value)
        End Set
    End Property

    Public Property ExportWithResourceFallback As Boolean
        Get
            Return GeneralSettings.ExportWithResourceFallback
        End Get
        Set(value As Boolean)
            GeneralSettings.ExportWithResourceFallback = value
        End Set
    End Property

    Public Property ImportSetStatusOfAllTexts As Boolean
        Get
            Return GeneralSettings.ImportSetStatusOfAllTexts
        End Get
        Set(value As Boolean)
            GeneralSettings.ImportSetStatusOfAllTexts = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from PropertyGrid with a designer default of True; the setter saves GeneralSettings
    ''' to storage immediately, whereas most other setters here leave persisting to SaveToRegistry.
    ''' </summary>
    <Browsable(False), DefaultValue(True)>
    Public Property WrapText As Boolean
        Get
            Return GeneralSettings.WrapText
        End Get
        Set(value As Boolean)
            GeneralSettings.WrapText = value
            GeneralSettings.SaveSettingsToStorage()
        End Set
    End Property
    ''' <summary>
    ''' The DisplayEscapeSequences type comes from MultiLangBase, while the other enum-typed
    ''' settings use MultiLangServices types.
    ''' </summary>
    Public Property ShowEscapeSequences As MultiLangBase.DisplayEscapeSequences
        Get
            Return GeneralSettings.ShowEscapeSequences
        End Get
        Set(value As MultiLangBase.DisplayEscapeSequences)
            GeneralSettings.ShowEscapeSequences = value
        End Set
    End Property
    Public Property TranslationStatusColours As Boolean
        Get
            Return GeneralSettings.TranslationStatusColours
        End Get
        Set(value As Boolean)
            GeneralSettings.TranslationStatusColours = value
        End Set
    End Property


    Public Property TranslationStatusTooltips As Boolean
        Get
            Return GeneralSettings.TranslationStatusTooltips
        End Get
        Set(value As Boolean)
            GeneralSettings.TranslationStatusTooltips = value
        End Set
    End Property


    Public Property ShowSelectedLine As Boolean
        Get
            Return GeneralSettings.ShowSelectedLine
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowSelectedLine = value
        End Set
    End Property


    Public Property ShowSelectedControl As Boolean
        Get
            Return GeneralSettings.ShowSelectedControl
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowSelectedControl = value
        End Set
    End Property

    ''' <summary>
    ''' Both Web properties forward to WebProjectSettings.
    ''' </summary>
    Public Property WebShowAllProperties As Boolean
        Get
            Return WebProjectSettings.WebShowAllProperties
        End Get
        Set(value As Boolean)
            WebProjectSettings.WebShowAllProperties = value
        End Set
    End Property

    Public Property WebScanCodeInAspFiles As Boolean
        Get
            Return WebProjectSettings.WebScanCodeInAspFiles
        End Get
        Set(value As Boolean)
            WebProjectSettings.WebScanCodeInAspFiles = value
        End Set
    End Property


    Public Property ScanLocalResources As Boolean
        Get
            Return GeneralSettings.ScanLocalResources
        End Get
        Set(value As Boolean)
            GeneralSettings.ScanLocalResources = value
        End Set
    End Property


    Public Property HideIgnoredModules As Boolean
        Get
            Return GeneralSettings.HideIgnoredModules
        End Get
        Set(value As Boolean)
            GeneralSettings.HideIgnoredModules = value
        End Set
    End Property

    Public Property UseNamedResources As Boolean
        Get
            Return GeneralSettings.UseNamedResources
        End Get
        Set(value As Boolean)
            GeneralSettings.UseNamedResources = value
        End Set
    End Property

    Public Property CppCliAsManagedCode As Boolean
        Get
            Return GeneralSettings.CppCliAsManagedCode
        End Get
        Set(value As Boolean)
            GeneralSettings.CppCliAsManagedCode = value
        End Set
    End Property


    Public Property DefaultOriginalLanguage As Globalization.CultureInfo
        Get
            Return GeneralSettings.DefaultOriginalLanguage
        End Get
        Set(value As Globalization.CultureInfo)
            GeneralSettings.DefaultOriginalLanguage = value
        End Set
    End Property

    Public Property HtmlLocalization As MultiLangServices.PlainHtmlLocalization
        Get
            Return GeneralSettings.HtmlLocalization
        End Get
        Set(value As MultiLangServices.PlainHtmlLocalization)
            GeneralSettings.HtmlLocalization = value
        End Set
    End Property

    Public Property AspCoreLocalization As Boolean
        Get
            Return GeneralSettings.AspCoreLocalization
        End Get
        Set(value As Boolean)
            GeneralSettings.AspCoreLocalization = value
        End Set
    End Property
    Public Property UpdateControlsMode As MultiLangServices.enumUpdateControlsMode
        Get
            Return GeneralSettings.UpdateControlsMode
        End Get
        Set(value As MultiLangServices.enumUpdateControlsMode)
            GeneralSettings.UpdateControlsMode = value
        End Set
    End Property

    ''' <summary>
    ''' All the Excel export flags are hidden from PropertyGrid. Their DefaultValue attributes are
    ''' True except for ExcelExportByStatus and ExcelExportStatusExcelImp. These attributes only
    ''' tell designers what counts as the default; they do not set the value, which always comes
    ''' from GeneralSettings.
    ''' </summary>
    <Browsable(False), DefaultValue(False)>
    Public Property ExcelExportByStatus As Boolean
        Get
            Return GeneralSettings.ExcelExportByStatus
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportByStatus = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusMissing As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusMissing
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusMissing = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusOriginal As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusOriginal
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusOriginal = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusEdited As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusEdited
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusEdited = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusGlobalDB As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusGlobalDB
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusGlobalDB = value
        End Set
    End Property

    <Browsable(False), DefaultValue(False)>
    Public Property ExcelExportStatusExcelImp As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusExcelImp
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusExcelImp = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusOnline As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusOnline
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusOnline = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusImported As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusImported
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusImported = value
        End Set
    End Property

    <Browsable(False), DefaultValue(True)>
    Public Property ExcelExportStatusOutOfDate As Boolean
        Get
            Return GeneralSettings.ExcelExportStatusOutOfDate
        End Get
        Set(value As Boolean)
            GeneralSettings.ExcelExportStatusOutOfDate = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ExcelRecentDirectory As String
        Get
            Return GeneralSettings.ExcelRecentDirectory
        End Get
        Set(value As String)
            GeneralSettings.ExcelRecentDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Like WrapText, setting this saves GeneralSettings to storage straight away.
    ''' </summary>
    <Browsable(False), DefaultValue(False)>
    Public Property ShowHiddenProperties As Boolean
        Get
            Return GeneralSettings.ShowHiddenProperties
        End Get
        Set(value As Boolean)
            GeneralSettings.ShowHiddenProperties = value
            GeneralSettings.SaveSettingsToStorage()
        End Set
    End Property

    ''' <summary>
    ''' Returns SingleXML when GeneralSettings is Nothing, so callers get a usable storage mode in
    ''' that case instead of an exception.
    ''' </summary>
    Public Property DefaultProjectStorage As MultiLangServices.enumProjectStorage
        Get
            If GeneralSettings Is Nothing Then Return MultiLangServices.enumProjectStorage.SingleXML
            Return GeneralSettings.DefaultProjectStorage
        End Get
        Set(value As MultiLangServices.enumProjectStorage)
            GeneralSettings.DefaultProjectStorage = value
        End Set
    End Property

    Public Property CacheAdditionalInformation As Boolean
        Get
            Return GeneralSettings.CacheAdditionalInformation
        End Get
        Set(value As Boolean)
            GeneralSettings.CacheAdditionalInformation = value
        End Set
    End Property

    ''' <summary>
    ''' ColourConfig is the writable colour choice in this class; the eight colour properties that
    ''' follow are read-only and return whatever GeneralSettings currently yields.
    ''' </summary>
    Public Property ColourConfig As MultiLangServices.enumColourConfig
        Get
            Return GeneralSettings.ColourConfig
        End Get
        Set(value As MultiLangServices.enumColourConfig)
            GeneralSettings.ColourConfig = value
        End Set
    End Property

    Public ReadOnly Property PlainTextForeground() As Color
        Get
            Return GeneralSettings.PlainTextForeground
        End Get
    End Property

    Public ReadOnly Property PlainTextBackground() As Color
        Get
            Return GeneralSettings.PlainTextBackground
        End Get
    End Property

    Public ReadOnly Property SelectedTextForeground() As Color
        Get
            Return GeneralSettings.SelectedTextForeground
        End Get
    End Property

    Public ReadOnly Property SelectedTextBackground() As Color
        Get
            Return GeneralSettings.SelectedTextBackground
        End Get
    End Property

    Public ReadOnly Property FallbackForeground() As Color
        Get
            Return GeneralSettings.FallbackForeground
        End Get
    End Property

    Public ReadOnly Property FallbackBackground() As Color
        Get
            Return GeneralSettings.FallbackBackground
        End Get
    End Property

    Public ReadOnly Property NotSelectedForeground() As Color
        Get
            Return GeneralSettings.NotSelectedForeground
        End Get
    End Property

    Public ReadOnly Property NotSelectedBackground() As Color
        Get
            Return GeneralSettings.NotSelectedBackground
        End Get
    End Property


    ''' <summary>
    ''' Exposes the constant registry path and is hidden from PropertyGrid.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property RegKeySettings() As String
        Get
            Return RegKeyCommon
        End Get
    End Property


    Public Property HideInSourceCode As MultiLangServices.enumHideInSourceCode
        Get
            Return GeneralSettings.HideInSourceCode
        End Get
        Set(value As MultiLangServices.enumHideInSourceCode)
            GeneralSettings.HideInSourceCode = value
        End Set
    End Property

    ''' <summary>
    ''' Writes both license values under HKEY_CURRENT_USER, creating the key if absent, and then
    ''' persists GeneralSettings. Because all of this sits in one Try block, a failing registry
    ''' write shows the error dialog and SaveSettingsToStorage is skipped.
    ''' </summary>
    Public Sub SaveToRegistry()
        Try
            Dim mlKey As RegistryKey
            mlKey = Registry.CurrentUser.CreateSubKey(RegKeyCommon)
            mlKey.SetValue("LicenseKey", mLicenseKey)
            mlKey.SetValue("LicenseOwner", mLicenseOwner)
            GeneralSettings.SaveSettingsToStorage()
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Error storing Multi-Language settings to registry")
        End Try
    End Sub

    ''' <summary>
    ''' Only the license fields are reloaded here. CreateSubKey is used for reading as well, so the
    ''' key is created on first load, and the GetValue defaults give a fresh profile empty strings;
    ''' for example, with no LicenseOwner value, mLicenseOwner becomes "".
    ''' </summary>
    Public Sub LoadFromRegistry()
        Try
            Dim mlKey As RegistryKey
            mlKey = Registry.CurrentUser.CreateSubKey(RegKeyCommon)
            mLicenseKey = CStr(mlKey.GetValue("LicenseKey", ""))
            mLicenseOwner = CStr(mlKey.GetValue("LicenseOwner", ""))
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Error reading Multi-Language settings from registry")
        End Try
    End Sub

    '---------------------------------------------------------------
    'Dummy procedure to hold some strings for localization
    'that are not used in the MultiLang source.
    Private Sub Dummy_For_Localization()
        ml_string(1089, "Access Database")
        ml_string(1799, "Connection string")
        ml_string(3650, "SQLite Database")
        ml_string(2136, "EXPLICIT initialisation of all properties from GLOBAL resources")
        ml_string(2137, "EXPLICIT initialisation of all properties from LOCAL resources")
        ml_string(2138, "IMPLICIT initialisation of properties from LOCAL resources using the ApplyResources function")
        ml_string(1735, "Left hand side")
        ml_string(1736, "Right hand side")
        ml_string(1737, "Show escape sequences")
        ml_string(1425, "Show formatted text")
        ml_string(1882, "Use ASP Literal control with local resource string")
        ml_string(1881, "Use <%= %> with global resource string")
        ml_string(2141, "Use default colours")
        ml_string(2142, "Use visual studio text-editor colours")
        ml_string(2143, "Use custom colours")
    End Sub

End Class
