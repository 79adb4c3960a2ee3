namespace MultiLang
{
    /// <summary>
    /// UI texts by string ID. This assembly carries no translated string table, so every ID gives
    /// the text written beside it in the original language.
    /// </summary>
    static class ml
    {
        public static string ml_string(int StringID, string Text)
        {
            return Text;
        }
    }
}
