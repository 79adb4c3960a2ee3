/*
 * Holds what was found about one class declaration: its names, base class, source file, whether it
 * is partial, and its UI kind.
 */
using MultiLangCommon;



namespace MultiLangCodeParser
{
    public class ClassInfo
    {
        public string FullName;
        public string ShortName;
        public string BaseClassFullName;
        public string FileFullPath;
        public bool IsPartial;
        public enumFormOrControl focType;
    }
}
