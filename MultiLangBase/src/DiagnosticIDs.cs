namespace MultiLangBase
{
    /// <summary>
    /// Ids of the analyzers' diagnostics, shared by the analyzers and their code fixes.
    /// </summary>
    public static class DiagnosticIDs
    {
        public const string Localize_or_Mark_CS = "Localize_or_Mark_CS";
    }
}
