/*
 * View model for the new-project wizard. It holds the original language and the localization
 * options, seeds them from the general settings in the constructor, and copies them onto the given
 * ProjectInfoEx when OK runs. Several bool properties are views over one backing value: MLString,
 * NamedResources and StringLocalizer over SourceCodeSupport, UseAspLiteral and UseGlobalResource
 * over HtmlLocalization, and CppCliAsNativeCode over CppCliAsManagedCode. Their setters raise
 * notifications for all siblings so bound controls stay consistent. OK applies the options
 * according to the project's kind and closes Wnd with DialogResult true.
 */
using MultiLangBase;
using MultiLangBaseUI;
using MultiLangCommon;
using MultiLangProject;
using MultiLangServices;
using Microsoft.VisualStudio.Shell;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Input;
using MultiLangDteUtil;

namespace MultiLangUI
{
    public class vmNewProjectWizard : BindableBase
    {
        private ProjectInfoEx _mlProject;

        private CultureInfo _selectedLanguage;

        private bool _step1nextEnabled;

        private PlainHtmlLocalization _htmlLocalization;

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

        /// <summary>
        /// Maps the project's AspNetCore flag to a WPF visibility: Visible when true, Collapsed
        /// otherwise.
        /// </summary>
        public Visibility AspNetCoreVisibility
        {
            get
            {
                if (!_mlProject.AspNetCore)
                    return Visibility.Collapsed;
                else
                    return Visibility.Visible;
            }
        }

        private bool _supportSourceCode = true;

        public bool SupportSourceCode
        {
            get
            {
                return _supportSourceCode;
            }
            set
            {
                SetProperty(ref _supportSourceCode, value);
            }
        }

        private bool _supportControls = true;

        public bool SupportControls
        {
            get
            {
                return _supportControls;
            }
            set
            {
                SetProperty(ref _supportControls, value);
            }
        }

        private bool _cppCliAsManagedCode = true;

        public bool CppCliAsManagedCode
        {
            get
            {
                return _cppCliAsManagedCode;
            }
            set
            {
                SetProperty(ref _cppCliAsManagedCode, value);

                // CppCliAsNativeCode has no field of its own, so it needs its own notification.
                // For example, setting CppCliAsNativeCode to true stores false here, and both
                // bound values refresh.
                OnPropertyChanged(nameof(CppCliAsNativeCode));
            }
        }

        public bool CppCliAsNativeCode
        {
            get
            {
                return !CppCliAsManagedCode;
            }
            set
            {
                CppCliAsManagedCode = !value;
            }
        }

        /// <summary>
        /// This starts at NamedResources, and the setter skips equal values. So if the settings
        /// also choose NamedResources, the constructor raises no change.
        /// </summary>
        private enumSourceCodeSupport _sourceCodeSupport = enumSourceCodeSupport.NamedResources;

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

        public vmNewProjectWizard(ProjectInfoEx mlProject)
        {
            this._mlProject = mlProject;

            HelpCommand = new RelayCommand(Execute_HelpCommand);
            OKCommand = new RelayCommand(Execute_OKCommand);
            CancelCommand = new RelayCommand<object>(Execute_CancelCommand);

            CultureInfo lang = SettingsService.GeneralSettings.DefaultOriginalLanguage;
            if (lang != null)
            {
                // take a look at the parent language - if we are on a (rather unlikely realistic) sub-language
                if (!lang.IsNeutralCulture)
                    lang = lang.Parent;

                // For example, a default of de-DE is replaced by its neutral parent, de, before it
                // is selected. A null default leaves no selection, and Next stays disabled.
                SelectedLanguage = lang;
            }

            SupportSourceCode = true;
            SupportControls = true;

            // Order matters: the settings choice is made first, and StringLocalizer then overrides
            // it only for ASP.NET Core projects with AspCoreLocalization enabled.
            if (SettingsService.GeneralSettings.UseNamedResources)
                SourceCodeSupport = enumSourceCodeSupport.NamedResources;
            else            
                SourceCodeSupport = enumSourceCodeSupport.MLString;

            if (mlProject.AspNetCore && SettingsService.GeneralSettings.AspCoreLocalization)
                SourceCodeSupport = enumSourceCodeSupport.StringLocalizer;

            CppCliAsManagedCode = SettingsService.GeneralSettings.CppCliAsManagedCode;

            HtmlLocalization = SettingsService.GeneralSettings.HtmlLocalization;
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

        public bool MLString
        {
            get
            {
                return (SourceCodeSupport == enumSourceCodeSupport.MLString);
            }
            set
            {
                // A false value is ignored. Only a true assignment selects a mode, and turning one
                // option off never picks another.
                if (value)
                    SourceCodeSupport = enumSourceCodeSupport.MLString;
            }
        }

        public bool NamedResources
        {
            get
            {
                return (SourceCodeSupport == enumSourceCodeSupport.NamedResources);
            }
            set
            {
                if (value)
                    SourceCodeSupport = enumSourceCodeSupport.NamedResources;
            }
        }

        public bool StringLocalizer
        {
            get
            {
                return (SourceCodeSupport == enumSourceCodeSupport.StringLocalizer);
            }
            set
            {
                if (value)
                    SourceCodeSupport = enumSourceCodeSupport.StringLocalizer;
            }
        }

        public enumSourceCodeSupport SourceCodeSupport
        {
            get
            {
                return _sourceCodeSupport;
            }
            set
            {
                // The equality check keeps repeated assignments from raising the three sibling
                // notifications.
                if (_sourceCodeSupport != value)
                {
                    SetProperty(ref _sourceCodeSupport, value);
                    OnPropertyChanged(nameof(this.MLString));
                    OnPropertyChanged(nameof(this.NamedResources));
                    OnPropertyChanged(nameof(this.StringLocalizer));
                }
            }
        }

        public bool UseAspLiteral
        {
            get
            {
                return (this.HtmlLocalization == PlainHtmlLocalization.UseAspLiteral);
            }
            set
            {
                if (value)
                    HtmlLocalization = PlainHtmlLocalization.UseAspLiteral;
            }
        }

        public bool UseGlobalResource
        {
            get
            {
                return (this.HtmlLocalization == PlainHtmlLocalization.UseGlobalResource);
            }
            set
            {
                if (value)
                    HtmlLocalization = PlainHtmlLocalization.UseGlobalResource;
            }
        }

        public PlainHtmlLocalization HtmlLocalization
        {
            get
            {
                return _htmlLocalization;
            }
            set
            {
                // As with SourceCodeSupport, an unchanged value raises no notifications for the
                // two sibling properties.
                if (_htmlLocalization != value)
                {
                    SetProperty(ref _htmlLocalization, value);
                    OnPropertyChanged(nameof(this.UseAspLiteral));
                    OnPropertyChanged(nameof(this.UseGlobalResource));
                }
            }
        }

        private async void Execute_HelpCommand()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();

            Exception tmpEx = null;
            try
            {
                MultiLangBaseUI.HelpProvider.ShowHelpTopic("The_New_Project_Wizard.htm");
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
            // Without a selected language, OK leaves the project unchanged and the dialog open.
            if (SelectedLanguage != null)
            {
                // Managed projects always get both source code and control support. The two user
                // options only apply to other projects.
                if (_mlProject.ManagedCode)
                {
                    _mlProject.SupportSourceCode = true;
                    _mlProject.SupportControls = true;
                }
                else
                {
                    _mlProject.SupportSourceCode = SupportSourceCode;
                    _mlProject.SupportControls = SupportControls;
                }

                // Only C# and Visual Basic keep the chosen source code mode; every other language
                // is forced to MLString.
                switch (_mlProject.ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clCSharp:
                    case enumProgrammingLanguage.clVisualBasic:
                        _mlProject.SourceCodeSupport = SourceCodeSupport;
                        break;
                    default:
                        _mlProject.SourceCodeSupport = enumSourceCodeSupport.MLString;
                        break;
                }
                
                // This is derived after the switch. For example, a C++ project (forced to
                // MLString) gets true, while a C# project with NamedResources gets false.
                _mlProject.GenerateMultilangResx = (_mlProject.SourceCodeSupport == enumSourceCodeSupport.MLString);
                
                // For C++/CLI projects the managed/native choice overwrites ManagedCode. This runs
                // after the support flags above were decided from the earlier ManagedCode value.
                if (_mlProject.CppCli)
                    _mlProject.ManagedCode = CppCliAsManagedCode;
                
                // HTML localization is copied only for web projects; other projects keep their
                // current value.
                if (_mlProject.WebProject)
                    _mlProject.HtmlLocalization = this.HtmlLocalization;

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
