namespace MultiLangCommon
{
    /// <summary>
    /// Source kinds the tool handles. EscapeUtil has cases only for VB, C#, C++, RC and Excel
    /// export; the others pass through unchanged.
    /// </summary>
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
        clCsHtml, // c# embedded in a Razor cshtml file
        clVbHtml, // VB embedded in a VBRazor cshtml file
    }
}
