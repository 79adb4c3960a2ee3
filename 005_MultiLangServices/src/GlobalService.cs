using EnvDTE;
using EnvDTE80;

namespace MultiLangServices
{
    public class GlobalService
    {
        public static DTE oDte { get; set; }

        public static DTE2 oDte2
        {
            // The value is null when oDte is null or does not implement DTE2.
            get { return oDte as DTE2; }
        }

        /// <summary>
        /// %MultiLangRoot% constant
        /// </summary>
        public static string MultiLangRoot { get; set; }

        /// <summary>
        /// This must be set before TranslationMemoryOptions loads its settings; otherwise the
        /// database copy fails and the failure is swallowed.
        /// </summary>
        public static string MultilangAppData { get; set; }

        public static string VersionString { get; set; }

        public static IGetService MLPackage { get; set; }
    }
}
