// Stand-in for Visual Studio: the managed package classes (Package, AsyncPackage) and the service provider the host fills.
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.VisualStudio.Threading;

namespace Microsoft.VisualStudio.Shell
{
    public interface IAsyncServiceProvider
    {
        Task<object> GetServiceAsync(Type serviceType);
    }

    public class ServiceProgressData
    {
    }

    /// <summary>The services of the stand-in host; GlobalProvider is what a package sees of Visual Studio.</summary>
    public class ServiceProvider : IServiceProvider
    {
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();

        public static ServiceProvider GlobalProvider { get; } = new ServiceProvider();

        public object GetService(Type serviceType)
        {
            lock (_services)
                return serviceType != null && _services.TryGetValue(serviceType, out var s) ? s : null;
        }

        /// <summary>The host registers a service (DTE, SVsSolution, ...).</summary>
        public void AddService(Type serviceType, object service)
        {
            lock (_services)
                _services[serviceType] = service;
        }
    }

    public abstract class Package : IServiceProvider, IDisposable
    {
        private readonly Dictionary<Type, DialogPage> _pages = new Dictionary<Type, DialogPage>();
        private readonly Dictionary<Type, ToolWindowPane> _toolWindows = new Dictionary<Type, ToolWindowPane>();
        private readonly OleMenuCommandService _commands;

        protected Package()
        {
            _commands = new OleMenuCommandService(this);
        }

        protected virtual object GetService(Type serviceType)
        {
            if (serviceType == typeof(IMenuCommandService) || serviceType == typeof(OleMenuCommandService))
                return _commands;
            return ServiceProvider.GlobalProvider.GetService(serviceType);
        }

        object IServiceProvider.GetService(Type serviceType) => GetService(serviceType);

        /// <summary>The option page of that type, made once and loaded from its settings file.</summary>
        public DialogPage GetDialogPage(Type dialogPageType)
        {
            if (!_pages.TryGetValue(dialogPageType, out var page))
            {
                page = (DialogPage)Activator.CreateInstance(dialogPageType);
                page.LoadSettingsFromStorage();
                _pages[dialogPageType] = page;
            }
            return page;
        }

        /// <summary>Shows the option page in a property grid; OK applies and saves it.</summary>
        public void ShowOptionPage(Type optionsPageType)
        {
            var page = GetDialogPage(optionsPageType);
            // A plain form with a property grid stands in for the Tools Options dialog. Closing it
            // any way but OK raises Cancel, which does not save.
            using (var form = new Form { Text = "Options", Width = 600, Height = 500, StartPosition = FormStartPosition.CenterScreen })
            {
                var grid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = page };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                form.Controls.Add(grid);
                form.Controls.Add(ok);
                form.AcceptButton = ok;
                var result = form.ShowDialog();
                page.RaiseApply(result == DialogResult.OK ? DialogPage.ApplyKind.Apply : DialogPage.ApplyKind.Cancel);
            }
        }

        public ToolWindowPane FindToolWindow(Type toolWindowType, int id, bool create)
        {
            // Panes are kept per type and the id is ignored, unlike Visual Studio, which keeps a
            // separate pane for each id of a multi-instance window.
            if (!_toolWindows.TryGetValue(toolWindowType, out var pane) && create)
            {
                pane = (ToolWindowPane)Activator.CreateInstance(toolWindowType);
                pane.Frame = new WindowFrame(pane);
                _toolWindows[toolWindowType] = pane;
            }
            return pane;
        }

        public virtual void Dispose()
        {
        }
    }

    public abstract class AsyncPackage : Package, IAsyncServiceProvider
    {
        private readonly CancellationTokenSource _disposal = new CancellationTokenSource();

        public JoinableTaskFactory JoinableTaskFactory => ThreadHelper.JoinableTaskFactory;

        public CancellationToken DisposalToken => _disposal.Token;

        protected virtual Task InitializeAsync(CancellationToken cancellationToken, IProgress<ServiceProgressData> progress)
            => Task.CompletedTask;

        /// <summary>What Visual Studio does when it loads the package.</summary>
        internal Task LoadAsync() => InitializeAsync(DisposalToken, new Progress<ServiceProgressData>());

        /// <summary>
        /// Answers at once from the synchronous lookup, with no asynchronous service loading.
        /// </summary>
        public Task<object> GetServiceAsync(Type serviceType) => Task.FromResult(GetService(serviceType));

        public override void Dispose()
        {
            _disposal.Cancel();
            base.Dispose();
        }
    }
}
