namespace MultiLangCommon
{
    /// <summary>
    /// Groups the form kinds by UI technology so callers can test for one with a single call. A
    /// kind outside these lists makes all three return false.
    /// </summary>
    public static class UITypeExtensionMethods
    {
        /// <summary>
        /// Four form kinds count as WinForms: forms, controls, property pages and dialog boxes.
        /// </summary>
        public static bool IsWinForms(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.clForm:
                case enumFormOrControl.clControl:
                case enumFormOrControl.clPropertyPage:
                case enumFormOrControl.clDialogBox:
                    return true;
                default:
                    return false;
            }
        }

        public static bool IsWpf(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.clWPFWindow:
                case enumFormOrControl.clWPFUserControl:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Web pages, web user controls and clAspNcPage all count as ASP.NET pages.
        /// </summary>
        public static bool IsAspx(this enumFormOrControl uitype)
        {
            switch (uitype)
            {
                case enumFormOrControl.clWebPage:
                case enumFormOrControl.clWebUserControl:
                case enumFormOrControl.clAspNcPage:
                    return true;
                default:
                    return false;
            }
        }
    }
}
