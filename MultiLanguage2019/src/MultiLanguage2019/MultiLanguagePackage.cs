using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.VisualStudio.Shell;
using MultiLanguage2019;
using MultiLang;
using MultiLangServices;
using System.Reflection;
using System.Diagnostics.CodeAnalysis;
using MultiLangOnline;
using EnvDTE;
using System.IO;

namespace MultiLanguage2019
{
    /// <summary>
    /// Background loading is allowed, so InitializeAsync switches to the UI thread before it uses
    /// any services. Every option page listed below is registered under the "Multi-Language"
    /// category.
    /// </summary>
    [PackageRegistration(UseManagedResourcesOnly = true, AllowsBackgroundLoading = true)]
    [InstalledProductRegistration("#110", "#112", "7.02.0.0110", IconResourceID = 302)]
    [ProvideMenuResource("Menus.ctmenu", 1)]
    [ProvideToolWindow(typeof(MultiLanguageView))]
    [ProvideOptionPage(typeof(GeneralOptions), "Multi-Language", "General", 0, 0, true)]
    [ProvideOptionPage(typeof(TranslationMemoryOptions), "Multi-Language", "Translation Memory", 0, 0, true)]
    [ProvideOptionPage(typeof(WindowsFormsOptions), "Multi-Language", "Windows Forms", 0, 0, true)]
    [ProvideOptionPage(typeof(WebProjectOptions), "Multi-Language", "Web Projects", 0, 0, true)]
    [ProvideOptionPage(typeof(WPFProjectOptions), "Multi-Language", "WPF Projects", 0, 0, true)]
    [ProvideOptionPage(typeof(CppMfcOptions), "Multi-Language", "C++/MFC", 0, 0, true)]
    [Guid(MultiLanguagePackage.PackageGuidString)]
    [ProvideBindingPath]
    [ProvideMenuResource("Menus.ctmenu", 1)]
    public sealed class MultiLanguagePackage : AsyncPackage, IServiceProvider, IShowOptionPage
    {
        /// <summary>
        /// MultiLanguagePackage GUID string.
        /// </summary>
        public const string PackageGuidString = "8fa8895a-868f-4319-82fd-a4805d8953ce";

        #region Package Members
        /// <summary>
        /// Initialization of the package; this method is called right after the package is sited, so this is the place
        /// where you can put all the initialization code that rely on services provided by VisualStudio.
        /// </summary>
        protected override async Task InitializeAsync(CancellationToken cancellationToken, IProgress<ServiceProgressData> progress)
        {
            // Switches to the UI thread in order to consume some services used in command initialization
            await this.JoinableTaskFactory.SwitchToMainThreadAsync(cancellationToken);
            // The DTE is fetched here only if GlobalService initialisation did not already set it.
            await GlobalService.InitializeServiceAsync(this);
            if (GlobalService.oDte == null)
            {
                GlobalService.oDte = await GetServiceAsync(typeof(DTE)) as DTE;
            }
            // This is the directory of the extension assembly, used as the root for files shipped
            // with it.
            GlobalService.MultiLangRoot = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Lets other code open option pages through IShowOptionPage.
            GlobalService.OptionPage = this;
            // The log reads GeneralSettings, so the option pages come first.
            SettingsService.InitOptionsPages(this);
            LoggingService.InitService().Log("MultiLanguagePackage.OnAfterPackageLoadedAsync called");
            GlobalService.CAEvents = new CodeAnalyzerEvents();
            OnlineService.InitializeService();
            // The commands are registered last, so a menu click can arrive only after the services
            // above exist.
            await MultiLanguageCommand.InitializeAsync(this);
            await MultiLanguageViewCommand.InitializeAsync(this);
        }
        
        /// <summary>
        /// These explicit interface members forward to the package's own GetService and
        /// ShowOptionPage.
        /// </summary>
        object IServiceProvider.GetService(Type serviceType)
        {
            return GetService(serviceType);
        }
        void IShowOptionPage.ShowOptionPage(Type optionsPageType)
        {
            ShowOptionPage(optionsPageType);
        }
        #endregion
    }
}
