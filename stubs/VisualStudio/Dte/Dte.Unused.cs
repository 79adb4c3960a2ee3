// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    public sealed partial class Dte
    {
        /// <summary>
        /// Every Dte member in this part throws NotImplementedException, while Visual Studio's DTE
        /// answers them; for example Version gives the product version and Quit closes the
        /// environment.
        /// </summary>
        public string FileName { get => throw new NotImplementedException(); }
        public string Version { get => throw new NotImplementedException(); }
        public object CommandBars { get => throw new NotImplementedException(); }
        public EnvDTE.AddIns AddIns { get => throw new NotImplementedException(); }
        public EnvDTE.Window MainWindow { get => throw new NotImplementedException(); }
        public EnvDTE.vsDisplay DisplayMode { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.Commands Commands { get => throw new NotImplementedException(); }
        public EnvDTE.Properties get_Properties(string Category, string Page) => throw new NotImplementedException();
        public EnvDTE.SelectedItems SelectedItems { get => throw new NotImplementedException(); }
        public string CommandLineArguments { get => throw new NotImplementedException(); }
        public bool get_IsOpenFile(string ViewKind, string FileName) => throw new NotImplementedException();
        public int LocaleID { get => throw new NotImplementedException(); }
        public EnvDTE.WindowConfigurations WindowConfigurations { get => throw new NotImplementedException(); }
        public EnvDTE.Globals Globals { get => throw new NotImplementedException(); }
        public EnvDTE.StatusBar StatusBar { get => throw new NotImplementedException(); }
        public bool UserControl { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.ObjectExtenders ObjectExtenders { get => throw new NotImplementedException(); }
        public EnvDTE.Find Find { get => throw new NotImplementedException(); }
        public EnvDTE.ItemOperations ItemOperations { get => throw new NotImplementedException(); }
        public EnvDTE.UndoContext UndoContext { get => throw new NotImplementedException(); }
        public EnvDTE.Macros Macros { get => throw new NotImplementedException(); }
        public object ActiveSolutionProjects { get => throw new NotImplementedException(); }
        public EnvDTE.DTE MacrosIDE { get => throw new NotImplementedException(); }
        public string RegistryRoot { get => throw new NotImplementedException(); }
        public EnvDTE.DTE Application { get => throw new NotImplementedException(); }
        public EnvDTE.ContextAttributes ContextAttributes { get => throw new NotImplementedException(); }
        public bool SuppressUI { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.Debugger Debugger { get => throw new NotImplementedException(); }
        public string Edition { get => throw new NotImplementedException(); }
        public EnvDTE80.ToolWindows ToolWindows { get => throw new NotImplementedException(); }
        public void Quit() => throw new NotImplementedException();
        public object GetObject(string Name) => throw new NotImplementedException();
        public EnvDTE.wizardResult LaunchWizard(string VSZFile, ref object[] ContextParams) => throw new NotImplementedException();
        public string SatelliteDllPath(string Path, string Name) => throw new NotImplementedException();
        public uint GetThemeColor(EnvDTE80.vsThemeColors Element) => throw new NotImplementedException();
    }

    internal sealed partial class SourceControlImpl
    {
        /// <summary>
        /// Checking out and excluding items throws NotImplementedException here instead of acting
        /// through the source control provider as Visual Studio does.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.DTE Parent { get => throw new NotImplementedException(); }
        public bool CheckOutItems(ref object[] ItemNames) => throw new NotImplementedException();
        public void ExcludeItem(string ProjectFile, string ItemName) => throw new NotImplementedException();
        public void ExcludeItems(string ProjectFile, ref object[] ItemNames) => throw new NotImplementedException();
    }

    internal sealed partial class SolutionBuildImpl
    {
        /// <summary>
        /// Build, Clean, Deploy, Debug and Run throw NotImplementedException rather than acting on
        /// the solution as they do in Visual Studio.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.Solution Parent { get => throw new NotImplementedException(); }
        public EnvDTE.SolutionConfiguration ActiveConfiguration { get => throw new NotImplementedException(); }
        public EnvDTE.BuildDependencies BuildDependencies { get => throw new NotImplementedException(); }
        public int LastBuildInfo { get => throw new NotImplementedException(); }
        public object StartupProjects { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.SolutionConfigurations SolutionConfigurations { get => throw new NotImplementedException(); }
        public void Build(bool WaitForBuildToFinish) => throw new NotImplementedException();
        public void Debug() => throw new NotImplementedException();
        public void Deploy(bool WaitForDeployToFinish) => throw new NotImplementedException();
        public void Clean(bool WaitForCleanToFinish) => throw new NotImplementedException();
        public void Run() => throw new NotImplementedException();
        public void BuildProject(string SolutionConfiguration, string ProjectUniqueName, bool WaitForBuildToFinish) => throw new NotImplementedException();
    }
}

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class EventsImpl
    {
        object EnvDTE80.Events2.get_CommandBarEvents(object CommandBarControl) => get_CommandBarEvents(CommandBarControl);
        /// <summary>
        /// These event sources throw NotImplementedException, so handlers cannot be attached to
        /// them here as they can in Visual Studio.
        /// </summary>
        public EnvDTE.SelectionEvents SelectionEvents { get => throw new NotImplementedException(); }
        public EnvDTE.OutputWindowEvents get_OutputWindowEvents(string Pane = "") => throw new NotImplementedException();
        public EnvDTE.FindEvents FindEvents { get => throw new NotImplementedException(); }
        public EnvDTE.TaskListEvents get_TaskListEvents(string Filter = "") => throw new NotImplementedException();
        public EnvDTE.DTEEvents DTEEvents { get => throw new NotImplementedException(); }
        public EnvDTE.DocumentEvents get_DocumentEvents(EnvDTE.Document Document = null) => throw new NotImplementedException();
        public EnvDTE.ProjectItemsEvents SolutionItemsEvents { get => throw new NotImplementedException(); }
        public EnvDTE.ProjectItemsEvents MiscFilesEvents { get => throw new NotImplementedException(); }
        public EnvDTE.TextEditorEvents get_TextEditorEvents(EnvDTE.TextDocument TextDocumentFilter = null) => throw new NotImplementedException();
        public object GetObject(string Name) => throw new NotImplementedException();
        public EnvDTE.ProjectsEvents ProjectsEvents { get => throw new NotImplementedException(); }
        public EnvDTE80.PublishEvents PublishEvents { get => throw new NotImplementedException(); }
        public EnvDTE80.DebuggerProcessEvents DebuggerProcessEvents { get => throw new NotImplementedException(); }
        public EnvDTE80.DebuggerExpressionEvaluationEvents DebuggerExpressionEvaluationEvents { get => throw new NotImplementedException(); }
        public EnvDTE80.TextDocumentKeyPressEvents get_TextDocumentKeyPressEvents(EnvDTE.TextDocument TextDocument = null) => throw new NotImplementedException();
        public EnvDTE80.WindowVisibilityEvents get_WindowVisibilityEvents(EnvDTE.Window WindowFilter = null) => throw new NotImplementedException();
    }
}
