/*
 * View model for a modal WPF dialog where the user picks a language. It holds the current and the
 * selected culture as bindable properties, and OkEnabled follows whether a culture is selected.
 * The owning window must be put in Wnd before OK or Cancel can close it; they set DialogResult to
 * true or false so the caller learns the outcome. The help command opens a fixed help topic on the
 * main thread.
 */
using MultiLangBase;
using MultiLangBaseUI;
using MultiLangOnline;
using MultiLangServices;
using Microsoft.VisualStudio.Shell;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Input;

namespace MultiLangUI
{
    public class vmChangeLanguage : BindableBase
    {
        /// <summary>
        /// CurrentLanguage is only stored and exposed for binding; no command in this class reads
        /// it.
        /// </summary>
        private CultureInfo _currentLanguage;
        public System.Windows.Window Wnd { get; set; }

        public CultureInfo CurrentLanguage
        {
            get
            {
                return _currentLanguage;
            }
            set
            {
                SetProperty(ref _currentLanguage, value);
            }
        }

        private CultureInfo _selectedLanguage = null;
        public CultureInfo SelectedLanguage
        {
            get
            {
                return _selectedLanguage;
            }
            set
            {
                SetProperty(ref _selectedLanguage, value);
                // OkEnabled is recomputed on every assignment, so the null selection set by the
                // constructor leaves OK disabled.
                OkEnabled = (_selectedLanguage != null);
            }
        }

        private bool _okEnabled = false;

        public bool OkEnabled
        {
            get { return _okEnabled; }
            set { SetProperty(ref _okEnabled, value); }
        }

        // ------------

        public System.Windows.Input.ICommand HelpCommand { get; private set; }
        public System.Windows.Input.ICommand OKCommand { get; private set; }
        public System.Windows.Input.ICommand CancelCommand { get; private set; }

        public vmChangeLanguage()
        {
            CurrentLanguage = null;
            SelectedLanguage = null;

            HelpCommand = new RelayCommand(Execute_HelpCommand);
            OKCommand = new RelayCommand(Execute_OKCommand);
            CancelCommand = new RelayCommand(Execute_CancelCommand);
        }

        private async void Execute_HelpCommand()
        {
            // The help topic is opened on the main thread. Any exception is kept and then reported
            // through the error dialog, so it does not propagate out of the command.
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();

            Exception tmpEx = null;
            try
            {
                MultiLangBaseUI.HelpProvider.ShowHelpTopic("The_Change_Language_Dialog.htm");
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
            // Without a Wnd the command does nothing, so the caller must set it before the dialog
            // is shown.
            if (Wnd != null)
            {
                Wnd.DialogResult = true;
                Wnd.Close();
            }
        }

        public void Execute_CancelCommand()
        {
            if (Wnd != null)
            {
                Wnd.DialogResult = false;
                Wnd.Close();
            }
        }
    }
}
