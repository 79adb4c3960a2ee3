// Stand-in for Visual Studio: the C++ code model and web-site project item members the code uses.
using EnvDTE;

namespace Microsoft.VisualStudio.VCCodeModel
{
    public interface VCCodeClass
    {
        string Name { get; }
        CodeElements Members { get; }
        TextPoint StartPoint { get; }
        TextPoint EndPoint { get; }
    }

    public interface VCCodeNamespace
    {
        CodeElements Members { get; }
    }
}

namespace VsWebSite
{
    public interface VSWebProjectItem
    {
        void Load();
        void Unload();
    }
}
