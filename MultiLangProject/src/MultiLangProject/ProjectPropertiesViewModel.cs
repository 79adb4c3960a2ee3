/*
 * Backs the project properties dialog with bindable state for the project being edited. The
 * constructor copies the project's current storage into NewProjectStorage and picks the tab that
 * opens first from the project's flags. Four bool properties present that one storage value as a
 * radio-button group. The OK and Cancel commands set the window's DialogResult and close it, which
 * hands control to the window's OnClosed to commit or cancel the edit. The help command opens a
 * page of the configured help file.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Microsoft.VisualStudio.Shell;
using MultiLangBase;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangServices;

namespace MultiLangProject
{
    public class ProjectPropertiesViewModel : BindableBase
    {
        #region private fields
        /// <summary>
        /// Dialog window closed by the OK and Cancel commands.
        /// </summary>
        Window _wnd;

        /// <summary>
        /// Storage chosen in the dialog, kept apart from MLProject.ProjectStorage until the caller
        /// applies it.
        /// </summary>
        private enumProjectStorage _newProjectStorage;
        #endregion

        #region public properties

        public ProjectInfoEx MLProject { get; private set; }

        // Show help for the dialog box
        public ICommand HelpCommand { get; private set; }

        // Accept changes and close dialog box
        public ICommand OKCommand { get; private set; }

        // Reject changes and close dialog box
        public ICommand CancelCommand { get; private set; }

        // Tab page selection
        public bool TabSelected_WinForms { get; set; }

        public bool TabSelected_ASP { get; set; }

        public bool TabSelected_CPP { get; set; }

        public bool TabSelected_WPF { get; set; }

        public ProjectPropertiesViewModel(Window wnd, ProjectInfoEx ml_project)
        {
            _wnd = wnd;
            MLProject = ml_project;
            NewProjectStorage = MLProject.ProjectStorage;
            HelpCommand = new RelayCommand(Execute_HelpCommand);
            OKCommand = new RelayCommand(Execute_OKCommand);
            CancelCommand = new RelayCommand(Execute_CancelCommand);
            TabSelected_WinForms = false;
            TabSelected_ASP = false;
            TabSelected_CPP = false;
            TabSelected_WPF = false;
            // Checked in order, so a web project that also uses native code or C++/CLI opens on
            // the C++ tab, and a project with none of these flags opens on WinForms.
            if (MLProject.NativeCode || MLProject.CppCli)
                TabSelected_CPP = true;
            else if (MLProject.WebProject)
                TabSelected_ASP = true;
            else if (MLProject.WPFProject)
                TabSelected_WPF = true;
            else
                TabSelected_WinForms = true;
        }

        /// <summary>
        /// Leaves MLProject, the window and the commands unset, so members that read MLProject need
        /// the other constructor.
        /// </summary>
        public ProjectPropertiesViewModel()
        {
        }

        public string CommentPrefix
        {
            get
            {
                // Visual Basic is the only language given a single quote; C#, C++ and any other
                // value get "//".
                switch (MLProject.ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        return "'";
                    case enumProgrammingLanguage.clCSharp:
                        return "//";
                    case enumProgrammingLanguage.clCpp:
                        return "//";
                    default:
                        return "//";
                }
            }
        }

        // Dialog title of Project Settings dialog
        public string Title
        {
            get
            {
                // Joins the string from ml_string, " - " and the project name, e.g. "Project
                // Properties - MyApp" when the fallback text is used.
                return MultiLang.ml.ml_string(47, "Project Properties")
                    + " - "
                    + MLProject.ProjectName;
            }
        }

        // Do not forget to call EndEdit on Projectinfo when dialog is closed with OK
        public enumProjectStorage NewProjectStorage
        {
            get
            {
                return _newProjectStorage;
            }

            set
            {
                // The four bool properties are computed from this value, so each raises its own
                // change notification here. Choosing SingleXML, for example, also makes
                // AccessDatabase read false, and the bound radio button clears.
                SetProperty(ref _newProjectStorage, value, nameof(NewProjectStorage));
                OnPropertyChanged(nameof(AccessDatabase));
                OnPropertyChanged(nameof(SingleXML));
                OnPropertyChanged(nameof(SolutionLevelXML));
                OnPropertyChanged(nameof(SqlCompactDatabase));
            }
        }

        public bool AccessDatabase
        {
            get
            {
                return NewProjectStorage == enumProjectStorage.AccessDatabase;
            }

            set
            {
                // A false value is ignored: the button that goes unchecked changes nothing, and
                // the newly checked button's true value sets the storage.
                if (value)
                    NewProjectStorage = enumProjectStorage.AccessDatabase;
            }
        }

        public bool SingleXML
        {
            get
            {
                return NewProjectStorage == enumProjectStorage.SingleXML;
            }

            set
            {
                if (value)
                    NewProjectStorage = enumProjectStorage.SingleXML;
            }
        }

        public bool SolutionLevelXML
        {
            get
            {
                return NewProjectStorage == enumProjectStorage.SolutionLevelXML;
            }

            set
            {
                if (value)
                    NewProjectStorage = enumProjectStorage.SolutionLevelXML;
            }
        }

        public bool SqlCompactDatabase
        {
            get
            {
                return NewProjectStorage == enumProjectStorage.SqlCompactDatabase;
            }

            set
            {
                if (value)
                    NewProjectStorage = enumProjectStorage.SqlCompactDatabase;
            }
        }

        #endregion public properties

        #region private methods

        private void Execute_CancelCommand()
        {
            // DialogResult is set before Close so that OnClosed sees false and cancels the edit.
            _wnd.DialogResult = false;
            _wnd.Close();
        }

        private void Execute_OKCommand()
        {
            // OnClosed sees true here and awaits EndEditAsync on the project.
            _wnd.DialogResult = true;
            _wnd.Close();
        }

        private async void Execute_HelpCommand()
        {
            // Moves to the main thread before the settings are read and the help viewer opens.
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            try
            {
                // Macros in the configured help file path are expanded before the path is used.
                string chm_path = SettingsService.GeneralSettings.HelpFileName.ExpandPathMacros();
                System.Windows.Forms.Help.ShowHelp(null, chm_path, "The_Project_Properties_Dialog.htm");
            }
            catch (Exception e)
            {
                // Errors are reported in a dialog so they do not escape the async void handler.
                await ErrorMessageService.ShowErrorDialogAsync(e, "Unhandled error");
            }
        }
        #endregion Private methods

    }
}
