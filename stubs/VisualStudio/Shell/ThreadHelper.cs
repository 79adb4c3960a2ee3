// Stand-in for Visual Studio: the Shell's ThreadHelper over a JoinableTaskContext of the WinForms UI thread.
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualStudio.Threading;

namespace Microsoft.VisualStudio.Shell
{
    public static class ThreadHelper
    {
        private static JoinableTaskContext _context;

        /// <summary>The context of the UI thread; made on first use on the calling thread unless the host set it.</summary>
        public static JoinableTaskContext JoinableTaskContext
        {
            get
            {
                if (_context == null)
                    UseCurrentThreadAsUIThread();
                return _context;
            }
        }

        public static JoinableTaskFactory JoinableTaskFactory => JoinableTaskContext.Factory;

        /// <summary>Makes the calling thread the UI thread (the host calls this on its WinForms thread).</summary>
        public static void UseCurrentThreadAsUIThread()
        {
            var sc = SynchronizationContext.Current;
            if (sc == null)
            {
                sc = new WindowsFormsSynchronizationContext();
                SynchronizationContext.SetSynchronizationContext(sc);
            }
            _context = new JoinableTaskContext(Thread.CurrentThread, sc);
        }

        public static bool CheckAccess() => JoinableTaskContext.IsOnMainThread;

        public static void ThrowIfNotOnUIThread([CallerMemberName] string callerMemberName = "")
        {
            if (!CheckAccess())
                throw new COMException($"{callerMemberName} must be called on the UI thread.", VSConstants.RPC_E_WRONG_THREAD);
        }
    }
}
