// Stand-in for Visual Studio: what the running-document table tells of one document.
using Microsoft.VisualStudio.Shell.Interop;

namespace Microsoft.VisualStudio.Shell
{
    public struct RunningDocumentInfo
    {
        public uint Flags;
        public uint ReadLocks;
        public uint EditLocks;
        public string Moniker;
        public IVsHierarchy Hierarchy;
        public uint ItemId;
        public object DocData;
    }
}
