using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangProject;
using System.Windows;
using System.Windows.Controls;
using WpfWizard.Controls;

namespace MultiLangUI
{
    /// <summary>
    /// This dialog is displayed while MultiLang creates a new project.
    /// It walks the user through the setup of the new project.
    /// </summary>
    public partial class wndNewProjectWizard : Window
    {
        #region Private fields and constructor

        private MultiLangUI.vmNewProjectWizard _vm;

        private ProjectInfoEx _mlProject;

        /// <summary>
        /// The constructor changes the content
        /// of the window and configures the dialog for the wizard.
        /// </summary>
        public wndNewProjectWizard(vmNewProjectWizard vm)
        {
            InitializeComponent();
            _vm = vm;
            _mlProject = vm.MLProject;
            // The view model keeps a reference back to this window.
            vm.Wnd = this;
            this.DataContext = vm;
            // Remove all wizard steps that we do not need
            if (vm.MLProject.ManagedCode)
                wiz.Items.Remove(Step2Options);
            // A Windows Store app skips the source code step and is always given named resources,
            // whatever its programming language.
            if (vm.MLProject.WindowsStoreApp)
            {
                wiz.Items.Remove(Step3SourceCode);
                _mlProject.SourceCodeSupport = enumSourceCodeSupport.NamedResources;
            }
            else
            {
                switch (_mlProject.ProgrammingLanguage)
                {
                    // Preselects the code example tab matching the project's language, so the step
                    // opens on relevant examples.
                    case enumProgrammingLanguage.clVisualBasic: tabCodeExamples.SelectedItem = tabVisualBasic; break;
                    case enumProgrammingLanguage.clCSharp: tabCodeExamples.SelectedItem = tabCSharp; break;
                    // Only VB and C# projects keep the source code step; any other language drops
                    // it and gets no source code support.
                    default: wiz.Items.Remove(Step3SourceCode); _mlProject.SourceCodeSupport = enumSourceCodeSupport.None; break;
                }
            }
            // Steps are removed before the window is shown, so the wizard only ever navigates the
            // remaining ones.
            if (!_mlProject.CppCli)
                wiz.Items.Remove(Step4CppCLI);

            if (!_mlProject.WebProject)
                wiz.Items.Remove(Step5HTML);
        }

        #endregion Private fields and constructor
    }
}
