using MultiLang;
using MultiLangBase;
using MultiLangServices;
using System;
using System.Windows;
using System.Windows.Input;
using RelayCommand = MultiLangBase.RelayCommand;

namespace MultiLanguage2019
{
    class MultiLanguageViewModel : BindableBase
    {
        LoggingService _log;
        PopupService _popup;

        private string _ToolTipString = "Use F3 (or F12) for Translation Memory";
        private Visibility _ShowToolTipBar = Visibility.Collapsed;
        private Visibility _ShowProgressBar = Visibility.Collapsed;
        private Visibility _ShowProjectsBar;
        private string _IncrementalSearch;

        public MultiLanguageViewModel()
        {
            RegistrySettings.InitService();
            LicenseService.InitService(RegistrySettings.LicenseOwner, RegistrySettings.LicenseKey);
            _log = LoggingService.InitService();
            _popup = PopupService.InitService();
            LegacyModel = new ctlToolWindow();
            Progress = ProgressBarService.GetService();
            LegacyModel.ShowBar += ((b, t) => 
            {
                switch (b)
                {
                    case VisibleBar.ProjectsBar: ShowProjectsList(); break;
                    case VisibleBar.ProgressBar: ShowProgress(); break;
                    case VisibleBar.ToolTipBar: ShowTip(t); break;
                }
            });
            FullRescanAllProjectsCommand = new RelayCommand(Execute_FullRescanAllProjectsCommand);
            TraceBufferCommand = new RelayCommand(Execute_TraceBufferCommand);
        }
        private void Execute_FullRescanAllProjectsCommand()
        {
            LegacyModel.Command_full_rescan_all_projects.Execute(null);
        }
        private void Execute_TraceBufferCommand()
        {
            try
            {
                TraceBufferView view = new TraceBufferView() { Owner = Window.GetWindow(GlobalService.WPFToolWindow) };
                view.ShowDialog();
            }
            catch(Exception ex)
            {
                ErrorMessageService.ShowErrorDialogAsync(ex);
            }
        }
        public ctlToolWindow LegacyModel {get; private set;}
        public ProgressBarService Progress { get; private set; }
        public string ToolTipString {
            get => _ToolTipString;
            set => SetProperty(ref _ToolTipString, value);
        }
        public Visibility ShowToolTipBar
        {
            get => _ShowToolTipBar;
            set => SetProperty(ref _ShowToolTipBar, value);
        }
        public Visibility ShowProjectsBar
        {
            get => _ShowProjectsBar;
            set => SetProperty(ref _ShowProjectsBar, value);
        }
        public Visibility ShowProgressBar
        {
            get => _ShowProgressBar;
            set => SetProperty(ref _ShowProgressBar, value);
        }
        public ICommand FullRescanAllProjectsCommand { get; private set; }
        public ICommand TraceBufferCommand { get; private set; }
        public PopupService Popup => _popup;
        public GeneralOptions GeneralSettings => SettingsService.GeneralSettings;
        public string IncrementalSearch
        {
            get => _IncrementalSearch;
            set
            {
                SetProperty(ref _IncrementalSearch, value);
                _ = LegacyModel.IncrementalSearchAsync(value);
            }
        }
        public static Visibility IsDebug
        {
            get
            {
#if DEBUG
                return Visibility.Visible;
#else
                return Visibility.Collapsed;
#endif
            }
        }
        private void ShowProgress()
        {
            ShowToolTipBar = Visibility.Collapsed;
            ShowProgressBar = Visibility.Visible;
            ShowProjectsBar = Visibility.Collapsed;
        }
        private void ShowProjectsList()
        {
            ShowToolTipBar = Visibility.Collapsed;
            ShowProgressBar = Visibility.Collapsed;
            ShowProjectsBar = Visibility.Visible;
        }
        private void ShowTip(string Tip)
        {
            ToolTipString = Tip;
            ShowToolTipBar = Visibility.Visible;
            ShowProgressBar = Visibility.Collapsed;
            ShowProjectsBar = Visibility.Collapsed;
        }
    }
}
