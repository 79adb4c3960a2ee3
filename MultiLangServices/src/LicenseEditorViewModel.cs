/*
 * Backs the licence editor dialog: on construction it copies owner, key and count from the static
 * LicenseService state, and its Check command sends the typed owner and key back through
 * LicenseService for evaluation. A passing check saves them to the registry settings and, for a
 * non-company licence, starts UDPService to watch for concurrent users. A failing check uses up
 * one of the shared ChancesLeft attempts. Changes reach the view through OnPropertyChanged calls
 * made by hand after each check.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Forms;
using MultiLang;
using MultiLangBase;
using Microsoft.VisualStudio.Shell;

namespace MultiLangServices
{
    public class LicenseEditorViewModel : BindableBase
    {
        /// <summary>
        /// Bound to the dialog inputs; the typed values reach LicenseService only when Check runs.
        /// </summary>
        public string LicenseOwner { get; set; }
        public string LicenseKey { get; set; }
        public int LicenseCount { get; private set; }
        /// <summary>
        /// Holds the plain count for a personal licence, a sentence naming the developer count for
        /// a company licence, or the chances-left message after a failed check.
        /// </summary>
        public string LicenseText { get; private set; }
        public string CloseCaption { get; private set; }

        public ICommand HelpCommand { get; private set; }
        public ICommand UseTrialCommand { get; private set; }
        public ICommand CheckCommand { get; private set; }


        /// <summary>
        /// Reads LicenseService as it stands, so that service must be initialised before the dialog
        /// is built.
        /// </summary>
        public LicenseEditorViewModel()
        {
            LicenseOwner = LicenseService.LicenseOwner;
            LicenseKey = LicenseService.LicenseKey;
            LicenseCount = LicenseService.LicenseCount;
            if (LicenseService.IsCompanyLicense)
            {
                LicenseText = String.Format(ml.ml_string(262, "Company License on the basis of {0} developers"), LicenseCount);
            }
            else
            {
                LicenseText = LicenseCount.ToString();
            }

            // For an unlicensed copy the same button is the way into trial mode.
            if (LicenseService.IsLicensed)
            {
                CloseCaption = ml.ml_string(263, "Close");
            }
            else
            {
                CloseCaption = ml.ml_string(264, "Use Trial Version");
            }


            this.HelpCommand = new RelayCommand(this.Execute_HelpCommand);
            this.CheckCommand = new RelayCommand(this.Execute_CheckCommand, this.CanExecute_CheckCommand);
            // Closes whatever Window is passed as the command parameter; any other parameter
            // leaves the dialog open.
            this.UseTrialCommand = new RelayCommand<object>(win => (win as Window)?.Close());
        }

        private async void Execute_HelpCommand()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                var strHelpFile = SettingsService.GeneralSettings.HelpFileName.ExpandPathMacros();
                System.Windows.Forms.Help.ShowHelp(null, strHelpFile, @"The_License_Editor_Dialog.htm");
            }
            catch (Exception exc)
            {
                capturedException = exc;
            }

            if (capturedException != null)
            {
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
            }
        }

        /// <summary>
        /// Errors are caught and shown in a dialog, because an exception leaving an async void
        /// method has no caller to receive it.
        /// </summary>
        private async void Execute_CheckCommand()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                // ChancesLeft is static, so it carries over between dialogs: starting at 3, wrong
                // keys show 2, 1 and 0 chances left, and the fourth click only shows this message.
                if (LicenseService.ChancesLeft > 0)
                {
                    LicenseService.CalcLicenseCount(LicenseOwner, LicenseKey);
                    if (LicenseService.IsLicensed)
                    {
                        LicenseCount = LicenseService.LicenseCount;

                        // Only an owner and key that passed the check are written to the registry.
                        RegistrySettings.LicenseOwner = LicenseOwner;
                        RegistrySettings.LicenseKey = LicenseKey;
                        RegistrySettings.SaveToRegistry();

                        if (!LicenseService.IsCompanyLicense)
                        {
                            // start the UDP service to make sure the maximum number of licenses is watched
                            UDPService.InitializeAndLogOn(1261);
                        }
                        if (LicenseService.IsCompanyLicense)
                        {
                            LicenseText = String.Format(ml.ml_string(262, "Company License on the basis of {0} developers"), LicenseCount);
                        }
                        else
                        {
                            LicenseText = LicenseCount.ToString();
                        }
                        CloseCaption = ml.ml_string(263, "Close");
                    }
                    else
                    {
                        LicenseService.ChancesLeft--;
                        LicenseText = string.Format(ml.ml_string(266, "Invalid key. {0} chances left!"), LicenseService.ChancesLeft);
                        CloseCaption = ml.ml_string(264, "Use Trial Version");
                    }
                    // The private setters raise no notification, so the view sees the new values
                    // only through these calls.
                    OnPropertyChanged("CloseCaption");
                    OnPropertyChanged("LicenseText");
                    OnPropertyChanged("LicenseCount");
                }
                else
                {
                    await ErrorMessageService.ShowMessageAsync(ml.ml_string(265, "Only three chances allowed."), "Multi-Language", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1);
                }
            }
            catch (Exception exc)
            {
                capturedException = exc;
            }

            if (capturedException != null)
            {
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
            }
        }

        /// <summary>
        /// Check stays disabled until both owner and key have content.
        /// </summary>
        private bool CanExecute_CheckCommand()
        {
            return LicenseOwner.HasContent() && LicenseKey.HasContent();
        }
    }
}
