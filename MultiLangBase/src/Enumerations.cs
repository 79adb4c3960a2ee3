using System.ComponentModel;

namespace MultiLangBase
{
    /// <summary>
    /// How the grids show texts of C++ and C# code: formatted, or with escape sequences such as \n.
    /// </summary>
    public enum DisplayEscapeSequences
    {
        [Description("Formatted text")]
        FormattedText,
        [Description("Escape sequences")]
        Literal
    }

    /// <summary>
    /// Where an export or import dialog starts: the most recently used directory or the project's.
    /// </summary>
    public enum ExportPathMode
    {
        [Description("Use recent directory")]
        UseRecentDirectory,
        [Description("Use project directory")]
        UseProjectDirectory
    }
}
