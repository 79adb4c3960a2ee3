/*
 * View model for a dialog that adds a language to the global translations database. Its creator
 * passes a CultureInGDB callback, and OK asks that callback, with the selected culture's IETF tag,
 * whether the language is already there. A duplicate shows a warning and keeps the dialog open.
 * Otherwise the window in Wnd closes with DialogResult true, and Cancel closes it with false.
 */
using MultiLangBase;
using MultiLangBaseUI;
using MultiLangOnline;
using MultiLangServices;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Input;
using Microsoft.VisualStudio.Shell;

namespace MultiLangUI
{
    /// <summary>
    /// Answers whether the language with the given IETF tag already exists. Execute_OKCommand calls
    /// it without a null check, so it must be supplied to the constructor.
    /// </summary>
    public delegate bool CultureInGDB(string IETFLanguageTag);

    public class vmGlobalAddLanguage : BindableBase
    {
        public System.Windows.Window Wnd { get; set; }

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

        private CultureInGDB _existsCallback;

        public vmGlobalAddLanguage(CultureInGDB existsInGdb)
        {
            SelectedLanguage = null;
            _existsCallback = existsInGdb;

            HelpCommand = new RelayCommand(Execute_HelpCommand);
            OKCommand = new RelayCommand(Execute_OKCommand);
            CancelCommand = new RelayCommand(Execute_CancelCommand);
        }

        private async void Execute_HelpCommand()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();

            Exception tmpEx = null;
            try
            {
                MultiLangBaseUI.HelpProvider.ShowHelpTopic("Add_a_Language_to_the_Global_Database.htm");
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

        public async void Execute_OKCommand()
        {
            // With no selection OK does nothing, and the dialog stays open.
            if (SelectedLanguage != null)
            {
                // For example, if German (Germany) is picked, the callback gets "de-DE". A true
                // result shows the warning and returns before DialogResult is set, so the user can
                // choose another language.
                if (_existsCallback(SelectedLanguage.IetfLanguageTag))
                {
                    await ErrorMessageService.ShowMessageAsync(
                        $"{SelectedLanguage.DisplayName} ({SelectedLanguage.Name}) is already present in the global translations database.",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
                if (Wnd != null)
                {
                    Wnd.DialogResult = true;
                    Wnd.Close();
                }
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
