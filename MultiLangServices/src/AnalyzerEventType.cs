namespace MultiLangServices
{
    /// <summary>
    /// What a code analyzer action did to a string, carried by AnalzerEventArgs.EventType.
    /// </summary>
    public enum AnalyzerEventType
    {
        New,
        Update,
        Replaced,
        MLStringInserted,
        ResourceInserted,
        Hide,
        Ignore,
        IgnoreModule,
        NoAdd,
        TooLong,
        CodeFixRegistrationForEachDiagnostic,
        InsertCommentAfterAllLocalizedStringDeclarations,
        InsertCommentsAroundLocalizedStringDeclaration
    }
}
