/*
 * Window that shows vmNewProjectUnmanaged as a modal dialog and ties the project's edit session to
 * the dialog's outcome. The static entry switches to the main thread, creates the window and runs
 * the dialog.
 */
using MultiLangBaseUI;
using MultiLangProject;
using MultiLangServices;
using System;
using System.Windows;
using System.Windows.Controls;

namespace MultiLangUI
{
    public partial class wndNewProjectUnmanaged : System.Windows.Window
    {
        private vmNewProjectUnmanaged _vm;
        private ProjectInfoEx _mlProject;

        public static async System.Threading.Tasks.Task<bool> SelectOrginalLanguageStaticAsync(vmNewProjectUnmanaged vm)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            wndNewProjectUnmanaged wnd = new wndNewProjectUnmanaged();
            return await wnd.SelectOrginalLanguageAsync(vm);
        }

        public wndNewProjectUnmanaged()
        {
            InitializeComponent();
        }

        private async System.Threading.Tasks.Task<bool> SelectOrginalLanguageAsync(vmNewProjectUnmanaged vm)
        {
            this._vm = vm;
            this._mlProject = vm.MLProject;
            // Wnd must be set before ShowDialog so the view model's OK and Cancel commands can set
            // DialogResult and close this window.
            vm.Wnd = this;
            this.DataContext = vm;

            // The edit opens before ShowDialog so that changes made by the OK command fall inside
            // it. A true result commits them with EndEditAsync, and any other result rolls them
            // back with CancelEdit.
            this._mlProject.BeginEdit();

            if (this.ShowDialog() == true)
            {
                await this._mlProject.EndEditAsync();

                return true;
            }

            this._mlProject.CancelEdit();

            return false;
        }
    }
}
