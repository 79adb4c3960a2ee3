/*
 * View model for the add-language dialog. Besides the target language, it exposes whether the
 * global database and each of three online translators should be used. Each time the selection
 * changes, the setter recomputes an Available flag per translator from the general settings and
 * from the service's status and language support. The creator must fill OriginalLanguages before a
 * language is selected, or every flag stays false. OK and Cancel close the window in Wnd with
 * DialogResult true or false.
 */
using MultiLangBase;
using MultiLangBaseUI;
using MultiLangOnline;
using MultiLangServices;
using Microsoft.VisualStudio.Shell;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Input;

namespace MultiLangUI
{
    public delegate bool CultureInTM(CultureInfo lang);

    public class vmLanguageViewModel : BindableBase
    {
        public System.Windows.Window Wnd { get; set; }

        private CultureInfo _selectedLanguage = null;
        /// <summary>
        /// These are the source languages a translator must accept to count as available. While
        /// this is null or empty, every Available flag stays false.
        /// </summary>
        public HashSet<CultureInfo> OriginalLanguages;

        public CultureInfo SelectedLanguage
        {
            get
            {
                return _selectedLanguage;
            }
            set
            {
                // Any exception while computing availability is shown in an error dialog instead
                // of being thrown back to the binding that set the value.
                try
                {
                    SetProperty(ref _selectedLanguage, value);
                    OkEnabled = (_selectedLanguage != null);

                    // setup availability of Microsoft Translator, Google Translator and DeepL Translator:
                    bool availMs = false;
                    bool availGt = false;
                    bool availDl = false;

                    // Attention: OriginalLanguages.Count may be 0 while selected language ComboBox also may be
                    //            null, e.g. when we add a new language to the global database, while working
                    //            on the Original Language TM/translations
                    //            In this case, OnlineService.Available may be false, even if Online Translator
                    //            would generally be available;

                    if ((OriginalLanguages != null) && (OriginalLanguages.Count > 0) && (_selectedLanguage != null))
                    {
                        // A translator is only probed when it is enabled in the general settings.
                        // A disabled one stays unavailable whatever its status.
                        if (SettingsService.GeneralSettings.UseMicrosoftTranslator)
                            availMs = ServiceAvailable(OnlineService.MTWrapper);

                        if (SettingsService.GeneralSettings.UseGoogleTranslator)
                            availGt = ServiceAvailable(OnlineService.GTWrapper);

                        if (SettingsService.GeneralSettings.UseDeepLTranslator)
                            availDl = ServiceAvailable(OnlineService.DLWrapper);
                    }

                    // All three flags are assigned on every change, so a translator that was
                    // available for the previous language turns false when the new one is
                    // unsupported.
                    AvailableMicrosoftTranslator = availMs;
                    AvailableGoogleTranslator = availGt;
                    AvailableDeepLTranslator = availDl;
                }
                catch (Exception ex)
                {
                    ErrorMessageService.ShowErrorDialogAsync(ex, "Unhandled error");
                }
            }
        }

        private bool _okEnabled = false;

        public bool OkEnabled
        {
            get { return _okEnabled; }
            set { SetProperty(ref _okEnabled, value); }
        }

        // ------------

        private bool _UseGlobalDatabase;

        public bool UseGlobalDatabase
        {
            get { return _UseGlobalDatabase; }
            set { SetProperty(ref _UseGlobalDatabase, value); }
        }

        // ------------

        private bool _UseMicrosoftTranslator;

        public bool UseMicrosoftTranslator
        {
            get { return _UseMicrosoftTranslator; }
            set { SetProperty(ref _UseMicrosoftTranslator, value); }
        }

        // ------------

        private bool _UseGoogleTranslator;

        public bool UseGoogleTranslator
        {
            get { return _UseGoogleTranslator; }
            set { SetProperty(ref _UseGoogleTranslator, value); }
        }

        // ------------

        private bool _UseDeepLTranslator;
        public bool UseDeepLTranslator
        {
            get { return _UseDeepLTranslator; }
            set { SetProperty(ref _UseDeepLTranslator, value); }
        }

        // ------------

        private bool _availableMicrosoftTranslator;

        public bool AvailableMicrosoftTranslator
        {
            get { return _availableMicrosoftTranslator; }
            set { SetProperty(ref _availableMicrosoftTranslator, value); }
        }

        // ------------

        private bool _availableGoogleTranslator;

        public bool AvailableGoogleTranslator
        {
            get { return _availableGoogleTranslator; }
            set { SetProperty(ref _availableGoogleTranslator, value); }
        }

        // ------------

        private bool _availableDeepLTranslator;
        public bool AvailableDeepLTranslator
        {
            get { return _availableDeepLTranslator; }
            set { SetProperty(ref _availableDeepLTranslator, value); }
        }

        // ------------

        public System.Windows.Input.ICommand HelpCommand { get; private set; }
        public System.Windows.Input.ICommand OKCommand { get; private set; }
        public System.Windows.Input.ICommand CancelCommand { get; private set; }

        // ------------

        public vmLanguageViewModel()
        {
            // This runs before OriginalLanguages can be assigned, so the setter's guard leaves
            // every Available flag false and OK disabled.
            SelectedLanguage = null;
            // The global database option starts from the GlobalDBAlwaysScan setting, while each
            // translator option starts off.
            UseGlobalDatabase = SettingsService.TranslationMemorySettings.GlobalDBAlwaysScan;
            UseMicrosoftTranslator = false;
            UseGoogleTranslator = false;
            UseDeepLTranslator = false;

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
                MultiLangBaseUI.HelpProvider.ShowHelpTopic("The_Add_Language_Dialog.htm");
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

        private bool ServiceAvailable(ITranslatorService ts)
        {
            // Three conditions must hold: the status is tsServiceAvailable, at least one original
            // language is supported as a source, and the selection is supported as a target. For
            // example, with originals {en} and target fr, the service must accept en as a source
            // and fr as a target. An empty set makes Any false.
            if ((ts.Status == enumTranslatorStatus.tsServiceAvailable) && (OriginalLanguages.Any(x => ts.SupportedAsSource(x))) && (_selectedLanguage != null))
            {
                if (ts.SupportedAsTarget(_selectedLanguage))
                    return true;
            }
            return false;
        }
    }
}
