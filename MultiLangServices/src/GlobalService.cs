/*
 * Holds Visual Studio services and extension-wide settings in static members that the rest of the
 * extension reads. InitializeServiceAsync must run before ServiceProvider, ComponentModel,
 * VSWorkspace, VSTextManager, VSEditorAdaptersFactoryService or MultilangAppData are used, since
 * each stays null until then. The DTE, root folder, option page, tool window, events and package
 * properties are plain setters filled in elsewhere. The TryApplyChangesAsync overloads push an
 * edited Roslyn solution back into the Visual Studio workspace on the UI thread.
 */
using EnvDTE;
using EnvDTE80;
using Microsoft;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using System;
using System.Diagnostics;
using System.Reflection;
using System.Threading.Tasks;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Host.Mef;

namespace MultiLangServices
{
    public class GlobalService
    {
        private static string _VersionString = null;

        private static System.IServiceProvider _serviceProvider = null;
        private static IComponentModel _componentModel = null;
        private static VisualStudioWorkspace _vsWorkspace = null;
        private static IVsTextManager _vsTextManager = null;
        private static IVsEditorAdaptersFactoryService _vsEditorAdaptersFactoryService = null;
        
        private static string _multilangAppData = null;

        public static DTE oDte { get; set; }
        /// <summary>
        /// Returns null when oDte is unset or is not a DTE2, because of the as cast.
        /// </summary>
        public static DTE2 oDte2 { get { return oDte as DTE2; } }
        public static string MultiLangRoot { get; set; }
        public static string MultilangAppData { get { return _multilangAppData; } }
        public static System.IServiceProvider ServiceProvider { get { return _serviceProvider; } }
        public static IComponentModel ComponentModel { get { return _componentModel; } }
        public static VisualStudioWorkspace VSWorkspace { get { return _vsWorkspace; } }
        public static IVsTextManager VSTextManager { get { return _vsTextManager; } }
        public static IVsEditorAdaptersFactoryService VSEditorAdaptersFactoryService
        {
            get
            {
                return _vsEditorAdaptersFactoryService;
            }
        }

        public static IShowOptionPage OptionPage { get; set; }
        public static System.Windows.DependencyObject WPFToolWindow { get; set;  }
        public static CodeAnalyzerEvents CAEvents { get; set; }

        public static IGetService MLPackage { get; set; }

        public static string VersionString
        {
            get
            {
                if (MultiLangBase.ExtensionMethodsBase.IsNullOrEmpty(_VersionString))
                {
                    FileVersionInfo fi = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location);
                    _VersionString = $"{fi.FileMajorPart}.{fi.FileMinorPart:00}.{fi.FilePrivatePart:0000}";
                }
                return _VersionString;
            }
        }

        // ref: https://docs.microsoft.com/en-us/visualstudio/extensibility/when-to-switch-to-the-ui-thread?view=vs-2015
        public static async Task InitializeServiceAsync(System.IServiceProvider serviceProvider)
        {
            // The service lookups below run on the UI thread, so the switch comes before any of
            // them.
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync(); 
            _serviceProvider = serviceProvider;
            _componentModel = ServiceProvider.GetService(typeof(SComponentModel)) as IComponentModel;
            // Assumes.Present throws when the service is missing, so initialization stops at the
            // first absent service and the fields after it stay null.
            Assumes.Present(_componentModel);

            _vsTextManager = ServiceProvider.GetService(typeof(SVsTextManager)) as IVsTextManager;
            Assumes.Present(_vsTextManager);

            _vsWorkspace = _componentModel.GetService<VisualStudioWorkspace>();
            Assumes.Present(_vsWorkspace);

            _vsEditorAdaptersFactoryService = _componentModel.GetService<IVsEditorAdaptersFactoryService>();
            Assumes.Present(_vsEditorAdaptersFactoryService);
            // The data folder "MultiLang.Net" sits under the user's local application data.
            // CreateDirectory does nothing when the folder already exists, so repeated
            // initialization is harmless.
            _multilangAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\\MultiLang.Net";
            System.IO.Directory.CreateDirectory(_multilangAppData);
        }
        
        

        /// <summary>
        /// Returns the workspace's answer; false means it did not apply the solution, and the
        /// caller must handle that.
        /// </summary>
        public static async Task<bool> TryApplyChangesAsync(Microsoft.CodeAnalysis.Solution roslynSolution)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            return VSWorkspace.TryApplyChanges(roslynSolution);
        }

        /// <summary>
        /// The whole solution that contains the project is applied, so every change in that
        /// solution snapshot is pushed, not only this project's.
        /// </summary>
        public static async Task<bool> TryApplyChangesAsync(Microsoft.CodeAnalysis.Project roslynProject)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            return VSWorkspace.TryApplyChanges(roslynProject.Solution);
        }

        /// <summary>
        /// The document is applied through its project's solution, so other edits made in the same
        /// snapshot are pushed along with it.
        /// </summary>
        public static async Task<bool> TryApplyChangesAsync(Microsoft.CodeAnalysis.Document roslynDocument)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            return VSWorkspace.TryApplyChanges(roslynDocument.Project.Solution);
        }
    }
}
