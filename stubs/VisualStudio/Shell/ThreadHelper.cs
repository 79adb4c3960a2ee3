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

        private static JoinableTaskFactory _factory;

        public static JoinableTaskFactory JoinableTaskFactory
        {
            get
            {
                var context = JoinableTaskContext;
                return _factory?.Context == context ? _factory : (_factory = new PumpingJoinableTaskFactory(context));
            }
        }

        /// <summary>As in Visual Studio, a synchronous wait on the UI thread (JoinableTaskFactory.Run) keeps pumping messages.</summary>
        private sealed class PumpingJoinableTaskFactory : JoinableTaskFactory
        {
            public PumpingJoinableTaskFactory(JoinableTaskContext context) : base(context) { }

            protected override void WaitSynchronouslyCore(System.Threading.Tasks.Task task)
            {
                if (!Context.IsOnMainThread)
                {
                    base.WaitSynchronouslyCore(task);
                    return;
                }
                while (!task.Wait(5))
                    Application.DoEvents();
            }
        }

        /// <summary>Makes the calling thread the UI thread (the host calls this on its WinForms thread).</summary>
        public static void UseCurrentThreadAsUIThread()
        {
            // Mono's WindowsFormsSynchronizationContext posts to the first UI thread of the process, even from a later
            // one: this thread gets a context of its own, which creating forms does not replace.
            WindowsFormsSynchronizationContext.AutoInstall = false;
            var sc = new UIThreadSynchronizationContext();
            SynchronizationContext.SetSynchronizationContext(sc);
            _context = new JoinableTaskContext(Thread.CurrentThread, sc);
        }

        /// <summary>Runs posted work on the thread that made it, through a control's message queue.</summary>
        private sealed class UIThreadSynchronizationContext : SynchronizationContext
        {
            private readonly Control _control = new Control();

            public UIThreadSynchronizationContext() => _control.CreateControl();
            public override void Post(SendOrPostCallback d, object state) => _control.BeginInvoke(d, state);
            public override void Send(SendOrPostCallback d, object state) => _control.Invoke(d, state);
            public override SynchronizationContext CreateCopy() => this;
        }

        public static bool CheckAccess() => JoinableTaskContext.IsOnMainThread;

        public static void ThrowIfNotOnUIThread([CallerMemberName] string callerMemberName = "")
        {
            if (!CheckAccess())
                throw new COMException($"{callerMemberName} must be called on the UI thread.", VSConstants.RPC_E_WRONG_THREAD);
        }
    }
}
