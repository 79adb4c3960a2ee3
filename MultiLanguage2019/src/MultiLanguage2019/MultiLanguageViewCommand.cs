/*
 * Registers a menu command that only shows the Multi-Language tool window, creating it on first
 * use. InitializeAsync switches to the UI thread to get the menu command service. The constructor
 * binds CommandSet and CommandId to Execute. Any failure while showing the window ends up in an
 * error dialog.
 */
using System;
using System.ComponentModel.Design;
using System.Threading.Tasks;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using MultiLangServices;
using Task = System.Threading.Tasks.Task;

namespace MultiLanguage2019
{
    internal sealed class MultiLanguageViewCommand
    {
        /// <summary>
        /// Together with CommandSet, this identifies the menu command that this handler is bound
        /// to.
        /// </summary>
        public const int CommandId = 0x0100;
        public static readonly Guid CommandSet = new Guid("b5d043c9-58d5-4871-ae9a-1453182403fd");
        public static MultiLanguageViewCommand Instance { get; private set; }
        private readonly AsyncPackage package;
        private IAsyncServiceProvider ServiceProvider => package;
        private MultiLanguageViewCommand(AsyncPackage package, OleMenuCommandService commandService)
        {
            this.package = package ?? throw new ArgumentNullException("package");
            commandService = commandService ?? throw new ArgumentNullException("commandService");
            var menuCommandID = new CommandID(CommandSet, CommandId);
            var menuItem = new MenuCommand(Execute, menuCommandID);
            commandService.AddCommand(menuItem);
        }
        public static async Task InitializeAsync(AsyncPackage package)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync(package.DisposalToken);
            // If the service is not an OleMenuCommandService, commandService is null and the
            // constructor throws ArgumentNullException.
            OleMenuCommandService commandService = await package.GetServiceAsync(typeof(IMenuCommandService)) as OleMenuCommandService;
            Instance = new MultiLanguageViewCommand(package, commandService);
        }
        private async void Execute(object sender, EventArgs e)
        {
            Exception capturedException = null;
            try
            {
                // Passing DisposalToken cancels the switch if the package is being disposed; the
                // resulting exception is caught below.
                await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync(package.DisposalToken);
                ToolWindowPane window = package.FindToolWindow(typeof(MultiLanguageView), 0, true);
                if ((null == window) || (null == window.Frame))
                {
                    throw new NotSupportedException("Cannot create tool window");
                }
                IVsWindowFrame windowFrame = (IVsWindowFrame)window.Frame;
                // ThrowOnFailure turns a failing HRESULT from Show into an exception, which then
                // reaches the error dialog through the catch block.
                ErrorHandler.ThrowOnFailure(windowFrame.Show());
            }
            catch(Exception ex)
            {
                capturedException = ex;
            }
            if(capturedException != null)
            {
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
            }
        }
    }
}
