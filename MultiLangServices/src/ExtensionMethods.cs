using System;
using MultiLangBase;

namespace MultiLangServices
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Replace placeholder %MultiLangRoot% by the value in GlobalService.MultiLangRoot if found
        /// </summary>
        public static string ExpandPathMacros(this string originalString)
        {
            // The match ignores case under invariant rules. InsertPathMacros does the reverse:
            // with root "C:\ML", "c:\ml\x" becomes "%MultiLangRoot%\x".
            return originalString.ReplaceNoCase("%MultiLangRoot%", 
                                                GlobalService.MultiLangRoot, 
                                                StringComparison.InvariantCultureIgnoreCase);
        }
        /// <summary>
        /// Replace matched snippet in originalString by placeholder %MultiLangRoot%
        /// </summary>
        public static string InsertPathMacros(this string originalString)
        {
            return originalString.ReplaceNoCase(GlobalService.MultiLangRoot, "%MultiLangRoot%", StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
