/*
 * Logs an exception or a message-box prompt through LoggingService and then shows it to the user.
 * Both error-dialog entry points write the exception type, message, caller context and stack
 * trace, plus the fusion log for a missing file, before opening the exception window. The async
 * entry point switches to the main thread for the window; the synchronous one relies on its caller
 * already being there. The ShowMessage overloads fill in the "Multi-Language" caption, OK button,
 * no icon and first default button, and all of them reach the five-argument ShowMessage, which
 * logs the text and the user's answer. The async variants switch to the UI thread and then call
 * the synchronous ones.
 */
using System;
using System.Windows;
using Microsoft.VisualStudio.Shell;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace MultiLangServices
{
    public class ErrorMessageService
    {
        /// <summary>
        /// Logging runs on whatever thread called this method, and only the dialog step waits for
        /// the main thread, so a background caller records the error before any UI work.
        /// </summary>
        public static async Task ShowErrorDialogAsync(Exception ex, string AdditionalInfo = "Unhandled error")
        {
            LoggingService lgs = LoggingService.GetService();
            lgs.Log("Exception occured: {0}", ex.GetType().ToString());
            lgs.Log("Description: {0}", ex.Message);
            lgs.Log("Additional info: {0}", AdditionalInfo);
            lgs.Log("Stack trace:");
            lgs.Log(ex.StackTrace);
            // FusionLog holds the assembly binding log, which tells which dependency failed to
            // resolve when a load raised FileNotFoundException.
            if(ex is System.IO.FileNotFoundException)
            {
                lgs.Log("Fusion Log:");
                lgs.Log(((System.IO.FileNotFoundException)ex).FusionLog);
            }

            // The WPF window must be created on the UI thread, so the switch comes after logging
            // and before ShowExceptionWindow.
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            ShowExceptionWindow(ex, AdditionalInfo);
        }

        /// <summary>
        /// Shows the exception in its WPF window; where WPF can't load (Mono has none), in a message box.
        /// </summary>
        private static void ShowExceptionWindow(Exception ex, string AdditionalInfo)
        {
            try
            {
                ShowExceptionView(ex, AdditionalInfo);
            }
            catch (Exception wpfMissing) when (wpfMissing is System.IO.FileNotFoundException || wpfMissing is TypeLoadException)
            {
                // ex is concatenated through its ToString, so the fallback box shows
                // AdditionalInfo, then a new line, then the exception type, message and stack
                // trace. Exceptions other than the two in the filter still propagate.
                System.Windows.Forms.MessageBox.Show(AdditionalInfo + Environment.NewLine + ex, "Multi-Language");
            }
        }

        /// <summary>
        /// Keeping this method from being inlined means the WPF types it uses are resolved when it
        /// is compiled, which happens inside the try of ShowExceptionWindow, so a failed load
        /// reaches that catch.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void ShowExceptionView(Exception ex, string AdditionalInfo)
        {
            var vm = new ExceptionViewModel(ex, AdditionalInfo);
            var view = new ExceptionView();
            view.DataContext = vm;
            // When a tool window has been registered, the dialog is owned by the window that hosts
            // it and stays modal over it; otherwise it opens with no owner.
            if (GlobalService.WPFToolWindow != null)
            {
                view.Owner = Window.GetWindow(GlobalService.WPFToolWindow);
            }
            view.ShowDialog();
        }

        /// <summary>
        /// No thread switch happens here, so the caller must already be on the UI thread for the
        /// exception window to open.
        /// </summary>
        public static void ShowErrorDialog(Exception ex, string AdditionalInfo = "Unhandled error")
        {
            LoggingService lgs = LoggingService.GetService();
            lgs.Log("Exception occured: {0}", ex.GetType().ToString());
            lgs.Log("Description: {0}", ex.Message);
            lgs.Log("Additional info: {0}", AdditionalInfo);
            lgs.Log("Stack trace:");
            lgs.Log(ex.StackTrace);
            if (ex is System.IO.FileNotFoundException)
            {
                lgs.Log("Fusion Log:");
                lgs.Log(((System.IO.FileNotFoundException)ex).FusionLog);
            }

            ShowExceptionWindow(ex, AdditionalInfo);
        }

        public static System.Windows.Forms.DialogResult ShowMessage(string text,
            string caption = "Multi-Language",
            System.Windows.Forms.MessageBoxButtons buttons = System.Windows.Forms.MessageBoxButtons.OK,
            System.Windows.Forms.MessageBoxIcon icon = System.Windows.Forms.MessageBoxIcon.None,
            System.Windows.Forms.MessageBoxDefaultButton defButton = System.Windows.Forms.MessageBoxDefaultButton.Button1)
        {
            // Throws when called off the UI thread, before anything is logged or shown.
            ThreadHelper.ThrowIfNotOnUIThread("ErrorMessageService.ShowMessage");
            LoggingService lgs = LoggingService.GetService();
            lgs.Log("Message box");
            lgs.Log(text);
            var dr = System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defButton);
            // Records the button the user chose by its enum name, for example "Response = Yes".
            lgs.Log("Response = " + dr.ToString());
            return dr;
        }

        public static DialogResult ShowMessage(string text,
            System.Windows.Forms.MessageBoxButtons buttons = System.Windows.Forms.MessageBoxButtons.OK,
            System.Windows.Forms.MessageBoxIcon icon = System.Windows.Forms.MessageBoxIcon.None)
        {
            ThreadHelper.ThrowIfNotOnUIThread("ErrorMessageService.ShowMessage");
            // This call matches the five-argument overload, which does the logging and shows the
            // box.
            return ErrorMessageService.ShowMessage(text, "Multi-Language", buttons, icon, System.Windows.Forms.MessageBoxDefaultButton.Button1);
        }

        public static DialogResult ShowMessage(string text)
        {
            ThreadHelper.ThrowIfNotOnUIThread("ErrorMessageService.ShowMessage");
            return ErrorMessageService.ShowMessage(text, "Multi-Language", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None, System.Windows.Forms.MessageBoxDefaultButton.Button1);
        }

        public static async Task<DialogResult> ShowMessageAsync(string text,
            string caption = "Multi-Language",
            System.Windows.Forms.MessageBoxButtons buttons = System.Windows.Forms.MessageBoxButtons.OK,
            System.Windows.Forms.MessageBoxIcon icon = System.Windows.Forms.MessageBoxIcon.None,
            System.Windows.Forms.MessageBoxDefaultButton defButton = System.Windows.Forms.MessageBoxDefaultButton.Button1)
        {
            // After this await the code runs on the main thread, so the thread check inside
            // ShowMessage passes.
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            return ShowMessage(text, caption, buttons, icon, defButton);
        }

        public static Task<DialogResult> ShowMessageAsync(string text,
        System.Windows.Forms.MessageBoxButtons buttons = System.Windows.Forms.MessageBoxButtons.OK,
        System.Windows.Forms.MessageBoxIcon icon = System.Windows.Forms.MessageBoxIcon.None,
        System.Windows.Forms.MessageBoxDefaultButton defButton = System.Windows.Forms.MessageBoxDefaultButton.Button1)
        {
            return ShowMessageAsync(text, "Multi-Language", buttons, icon, defButton);
        }

        public static Task<DialogResult> ShowMessageAsync(string text)
        {
            return ShowMessageAsync(text, "Multi-Language", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None, System.Windows.Forms.MessageBoxDefaultButton.Button1);
        }
    }
}
