/*
 * Defines the enumerations shared across the services for storage, string hiding, colours, layout,
 * startup and database connection settings. Most are bound to EnumDescConverter through
 * TypeConverter and label each member with Description or ml_Description text. StringHideMode,
 * enumColumnMode, enumStartupMode and enumCultureMatch have neither attribute, so they expose only
 * their member names.
 */
using System;														//FormatException
using System.Collections;											//IEnumerator
using System.ComponentModel;										//Description
using System.IO;													//Path
using MultiLang;

 //Frequently used enumerations

namespace MultiLangServices
{
  /// <summary>
  /// Members take implicit values, so DoubleBrackets is 0 and MLHide is 1.
  /// </summary>
  public enum StringHideMode
  {
    DoubleBrackets,
    MLHide
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum UnmanagedCodeStringType
  {
    [Description("ATL::CString")]
    atl_CString,

    [Description("std::wstring")]
    std_wstring
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum enumProjectStorage
  {
    /// <summary>
    /// Explicit values pin each member's integer, so inserting or reordering members leaves the
    /// existing numbers unchanged.
    /// </summary>
    [Description("Access")]
    AccessDatabase = 0,

    [Description("XML")]
    SingleXML = 1,

    /// <summary>
    /// This member uses ml_Description with a number and text, while its neighbours use plain
    /// Description, so one enum mixes both attribute kinds.
    /// </summary>
    [ml_Description(14, "XML files at project and solution level")]
    SolutionLevelXML = 2,

    [Description("SQL Server Compact")]
    SqlCompactDatabase = 3
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum PlainHtmlLocalization
  {
    [ml_Description(24, "Use ASP Literal control with local resource string")]
    UseAspLiteral,
    [ml_Description(25, "Use <%= %> with global resource string")]
    UseGlobalResource
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum enumColourConfig
  {
    [ml_Description(26, "Use default colours")]
    UseDefaults,

    [ml_Description(27, "Use visual studio text-editor colours")]
    UseTextEditorColours,

    [ml_Description(28, "Use custom colours")]
    UseCustomColours,
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum LeftOrRight
  {
    /// <summary>
    /// Left is fixed at 0, so default(LeftOrRight) is Left.
    /// </summary>
    [ml_Description(20, "Left hand side")]
    Left = 0,
    [ml_Description(21, "Right hand side")]
    Right = 1,
  }

  public enum enumColumnMode
  {
    /// <summary>
    /// This enum has no converter or descriptions, so only its member names are available.
    /// </summary>
    FitToWindow = 0,
    ResizeAndScroll = 1,
    FreezeOriginalLanguage = 2,
  }

  [TypeConverter(typeof(EnumDescConverter))]
  public enum enumUpdateControlsMode
  {
    [ml_Description(17, "EXPLICIT initialisation of all properties from GLOBAL resources")]
    ExplicitGlobal,
    [ml_Description(18, "EXPLICIT initialisation of all properties from LOCAL resources")]
    ExplicitLocal,
    [ml_Description(19, "IMPLICIT initialisation of properties from LOCAL resources using the ApplyResources function")]
    ImplicitLocal
  }

  public enum enumStartupMode
  {
    UseDefaultCulture = 0,
    UseSavedCulture = 1,
    ShowDialog = 2
  }

  // Display modes
  [TypeConverter(typeof(EnumDescConverter))]
  public enum enumHideInSourceCode
  {
    [ml_Description(12, "Hide line with MLHIDE comment.")]
    HideLineWithComment = 0,
    /// <summary>
    /// The escaped quotes make the description read ((“do not translate”)) with literal quote
    /// characters.
    /// </summary>
    [ml_Description(13, "Hide string with double bracket syntax, e.g. ((\"do not translate\"))")]
    HideWithDoubleBrackets = 1
  }

  // Generic/Base database (gbd) connection mode
  [TypeConverter(typeof(EnumDescConverter))]
  public enum enumGbdConnectionMode
  {
    [Description("Access Database")]
    Access = 0,
    [Description("Connection string")]
    ConnectionString = 1,
    [Description("SQL Server Compact 3.5")]
    SQLServerCompact = 2,
    [Description("SQLite Database")]
    SQLite = 3,
    /// <summary>
    /// DefaultMode shares value 2 with SQLServerCompact, so it is an alias rather than a fifth
    /// mode. Browsable(false) keeps it from being listed as a separate entry.
    /// </summary>
    [Browsable(false)]
    DefaultMode = 2
  }

  enum enumCultureMatch
  {
    /// <summary>
    /// None is 0, so default(enumCultureMatch) is None. The enum has no modifier, so it is internal
    /// to this assembly.
    /// </summary>
    None = 0,
    Language = 1,
    Neutral = 2,
    Region = 3
  }

} // namespace
