/*
 * Registers a menu command that opens the Multi-Language tool window and then tells the legacy
 * model it was selected from the add-in menu. InitializeAsync has to run on the UI thread to fetch
 * the menu command service. The private constructor then adds a MenuCommand that binds CommandSet
 * and CommandId to Execute. Execute shows or creates the tool window, waits for its control to
 * finish initializing, and reports any exception in an error dialog.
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
    internal sealed class MultiLanguageCommand
    {
        public const int CommandId = 0x0101;
        public static readonly Guid CommandSet = new Guid("ee5fc850-9b71-4ea3-b35c-393aee258648");
        public static MultiLanguageCommand Instance { get; private set; }
        private readonly AsyncPackage package;
        private IAsyncServiceProvider ServiceProvider => package;
        private MultiLanguageCommand(AsyncPackage package, OleMenuCommandService commandService)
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
            // The "as" cast yields null if the service is not an OleMenuCommandService, and the
            // constructor then throws ArgumentNullException.
            OleMenuCommandService commandService = await package.GetServiceAsync(typeof(IMenuCommandService)) as OleMenuCommandService;
            Instance = new MultiLanguageCommand(package, commandService);
        }
        private async void Execute(object sender, EventArgs e)
        {
            // Execute is async void, so nothing awaits it; exceptions are caught here and reported
            // in a dialog after the try block.
            Exception capturedException = null;
            try
            {
                await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
                // With instance id 0 and create set to true, this returns the existing single
                // window or creates it.
                ToolWindowPane window = package.FindToolWindow(typeof(MultiLanguageView), 0, true);
                if ((null == window) || (null == window.Frame))
                {
                    throw new NotSupportedException("Cannot create tool window");
                }
                IVsWindowFrame windowFrame = (IVsWindowFrame)window.Frame;
                ErrorHandler.ThrowOnFailure(windowFrame.Show());
                // The model is only called when the content is the expected control with a
                // view-model DataContext; otherwise the window is just shown.
                if (window.Content is MultiLanguageViewControl wpfToolWindowView && wpfToolWindowView.DataContext is MultiLanguageViewModel mlvm)
                {
                    // This waits until the asynchronous initialization started in the control's
                    // constructor has finished, before the legacy model is asked to act.
                    await wpfToolWindowView.InitCompleted;
                    await mlvm.LegacyModel.SelectedViaAddInMenuAsync();
                }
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
