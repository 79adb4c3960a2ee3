/*
 * View model for a one-step wizard that picks the original language of an unmanaged C++ project.
 * The candidate cultures come from the project's resource file and are passed to the constructor.
 * Choosing a culture enables Next, and OK writes fixed source code settings onto the given
 * ProjectInfoEx and closes the window in Wnd with DialogResult true. wndNewProjectUnmanaged opens
 * an edit session on that project, so these writes are committed or rolled back depending on the
 * dialog result.
 */
using MultiLangBase;
using MultiLangBaseUI;
using MultiLangCommon;
using MultiLangProject;
using MultiLangServices;
using Microsoft.VisualStudio.Shell;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Input;

namespace MultiLangUI
{
    public class vmNewProjectUnmanaged : BindableBase
    {
        private ProjectInfoEx _mlProject;
        private List<CultureInfo> _languages;
        private CultureInfo _selectedLanguage;
        private bool _step1nextEnabled;

        public System.Windows.Window Wnd { get; set; }
        public System.Windows.Input.ICommand HelpCommand { get; private set; }
        public System.Windows.Input.ICommand OKCommand { get; private set; }
        public System.Windows.Input.ICommand CancelCommand { get; private set; }

        public ProjectInfoEx MLProject
        {
            get
            {
                return _mlProject;
            }
        }

        public List<CultureInfo> Languages
        {
            get
            {
                return _languages;
            }
        }

        public bool Step1nextEnabled
        {
            get
            {
                return _step1nextEnabled;
            }
            set
            {
                SetProperty(ref _step1nextEnabled, value);
            }
        }

        public vmNewProjectUnmanaged(ProjectInfoEx mlProject, List<CultureInfo> languagesFromRcFile)
        {
            this._mlProject = mlProject;
            // The list reference is stored and exposed as Languages as it is, so the caller and
            // this view model share one list.
            this._languages = languagesFromRcFile;

            HelpCommand = new RelayCommand(Execute_HelpCommand);
            OKCommand = new RelayCommand(Execute_OKCommand);
            CancelCommand = new RelayCommand<object>(Execute_CancelCommand);
        }

        public CultureInfo SelectedLanguage
        {
            get
            {
                return _selectedLanguage;
            }
            set
            {
                SetProperty(ref _selectedLanguage, value);
                Step1nextEnabled = (_selectedLanguage != null);
            }
        }

        /// <summary>
        /// This is null while no language is chosen; otherwise it is the IETF tag, e.g. "en-US" for
        /// English (United States).
        /// </summary>
        public string SelectedSourceLanguageISO => SelectedLanguage?.IetfLanguageTag;

        private async void Execute_HelpCommand()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();

            Exception tmpEx = null;
            try
            {
                MultiLangBaseUI.HelpProvider.ShowHelpTopic("The_New_Project_Wizard_(Unmanaged_C++).htm");
            }
            catch (Exception ex)
            {
                tmpEx = ex;
            }
            if (tmpEx != null)
            {
                await ErrorMessageService.ShowErrorDialogAsync(tmpEx, "Unhandled error");
            }
        }

        public void Execute_OKCommand()
        {
            // Without a selection, OK neither changes the project nor closes the dialog.
            if (SelectedLanguage != null)
            {
                // This path always sets MLString with no multilingual resx generation. The managed
                // wizard instead derives GenerateMultilangResx from the chosen mode.
                _mlProject.SourceCodeSupport = enumSourceCodeSupport.MLString;
                _mlProject.GenerateMultilangResx = false;

                if (Wnd != null)
                {
                    Wnd.DialogResult = true;
                    Wnd.Close();
                }
            }
        }

        public void Execute_CancelCommand(object Context)
        {
            if (Wnd != null)
            {
                Wnd.DialogResult = false;
                Wnd.Close();
            }
        }
    }
}
