// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.Shell
{
    internal sealed partial class WindowFrame
    {
        /// <summary>
        /// These frame methods throw NotImplementedException here, where a Visual Studio frame acts
        /// and returns an HRESULT.
        /// </summary>
        public int Hide() => throw new NotImplementedException();
        public int IsVisible() => throw new NotImplementedException();
        public int ShowNoActivate() => throw new NotImplementedException();
        public int CloseFrame(uint grfSaveOptions) => throw new NotImplementedException();
        public int SetFramePos(Microsoft.VisualStudio.Shell.Interop.VSSETFRAMEPOS dwSFP, ref System.Guid rguidRelativeTo, int x, int y, int cx, int cy) => throw new NotImplementedException();
        public int GetFramePos(Microsoft.VisualStudio.Shell.Interop.VSSETFRAMEPOS[] pdwSFP, out System.Guid pguidRelativeTo, out int px, out int py, out int pcx, out int pcy) => throw new NotImplementedException();
        public int GetProperty(int propid, out object pvar) => throw new NotImplementedException();
        public int SetProperty(int propid, object var) => throw new NotImplementedException();
        public int GetGuidProperty(int propid, out System.Guid pguid) => throw new NotImplementedException();
        public int SetGuidProperty(int propid, ref System.Guid rguid) => throw new NotImplementedException();
        public int QueryViewInterface(ref System.Guid riid, out System.IntPtr ppv) => throw new NotImplementedException();
        public int IsOnScreen(out int pfOnScreen) => throw new NotImplementedException();
    }
}
