namespace MultiLangCommon
{
    /// <summary>
    /// Groups the form kinds by UI technology so callers can test for one with a single call. A
    /// kind outside these lists makes all three return false.
    /// </summary>
    public static class UITypeExtensionMethods
    {
        /// <summary>
        /// Four form kinds count as WinForms: forms and controls, plain or derived.
        /// </summary>
        public static bool IsWinForms(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.Form:
                case enumFormOrControl.DerivedForm:
                case enumFormOrControl.Control:
                case enumFormOrControl.DerivedControl:
                    return true;
                default:
                    return false;
            }
        }

        public static bool IsWpf(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.Window:
                case enumFormOrControl.WpfUserControl:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Web pages, web controls and master pages all count as ASP.NET pages.
        /// </summary>
        public static bool IsAspx(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.WebPage:
                case enumFormOrControl.WebControl:
                case enumFormOrControl.MasterPage:
                    return true;
                default:
                    return false;
            }
        }
    }
}
