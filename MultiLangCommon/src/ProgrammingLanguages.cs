/*
 * Declares four enumerations of named choices: source-code support modes, kinds of form, control,
 * page or resource file, programming languages and export formats, and scan or restore actions. No
 * behaviour is attached to them here.
 */
namespace MultiLangCommon
{
    public enum enumSourceCodeSupport
    {
        MLString,
        NamedResources,
        StringLocalizer,
        None
    }

    public enum enumFormOrControl
    {
        Form,
        DerivedForm,
        Control,
        DerivedControl,
        WebPage,
        WebControl,
        MasterPage,
        Window,
        WpfUserControl,
        GlobalResourceFile,
        AspCoreResourceFile,
        NoneOfThem
    }

    public enum enumProgrammingLanguage
    {
        clVisualBasic,
        clCSharp,
        clCpp,
        clVisualJSharp,
        clJavascript,
        clVBScript,
        clRCFile,
        clExcelExport,
        clCsHtml,
        clVbHtml
    }

    public enum enumScanRestore
    {
        Rescan,
        Restore,
        NoAction
    }
}
