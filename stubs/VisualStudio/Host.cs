// Stand-in for Visual Studio: what the IDE does around a package — opens a solution in the stand-in DTE, offers
// the services, loads a package and runs its commands.
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Design;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;

namespace Microsoft.VisualStudio.StandIn
{
    public sealed class VisualStudioHost
    {
        private VisualStudioHost(Dte dte, VisualStudioWorkspace workspace)
        {
            Dte = dte;
            Workspace = workspace;
        }

        public Dte Dte { get; }
        public VisualStudioWorkspace Workspace { get; }

        /// <summary>Opens the solution on the calling (UI) thread and offers the services of the IDE.</summary>
        public static VisualStudioHost Open(string solutionPath)
        {
            ThreadHelper.UseCurrentThreadAsUIThread();
            // Visual Studio gives MSBuild its SDK resolver: here the SDKs' props and targets beside the stand-in.
            if (Environment.GetEnvironmentVariable("MSBuildSDKsPath") == null)
                Environment.SetEnvironmentVariable("MSBuildSDKsPath", Path.Combine(Path.GetDirectoryName(typeof(VisualStudioHost).Assembly.Location), "Sdks"));
            var dte = new Dte(solutionPath);
            var workspace = new VisualStudioWorkspace();
            dte.Workspace = workspace;
            workspace.FileWritten = dte.FileWritten;
            workspace.DocumentOpening = path => dte.OpenDocumentFile(path, EnvDTE.Constants.vsViewKindTextView);
            workspace.Load(RoslynSolution.From(dte));
            var componentModel = new ComponentModel();
            componentModel.Add(workspace);
            componentModel.Add(new EditorAdaptersFactoryService());
            var services = ServiceProvider.GlobalProvider;
            services.AddService(typeof(DTE), dte);
            services.AddService(typeof(EnvDTE80.DTE2), dte);
            services.AddService(typeof(SVsSolution), new VsSolutionImpl(dte));
            services.AddService(typeof(SVsRunningDocumentTable), new RunningDocumentTableImpl(dte));
            services.AddService(typeof(SVsTextManager), new TextManagerImpl(dte));
            services.AddService(typeof(SComponentModel), componentModel);
            services.AddService(typeof(DynamicTypeService), new DynamicTypeService());
            return new VisualStudioHost(dte, workspace);
        }

        /// <summary>Initialises the package as Visual Studio does when it loads it.</summary>
        public Task LoadPackageAsync(AsyncPackage package) => package.LoadAsync();

        /// <summary>Runs a command the package registered; false when there is none (or it is disabled).</summary>
        public bool RunCommand(Package package, Guid commandSet, int commandId)
        {
            var service = (OleMenuCommandService)((IServiceProvider)package).GetService(typeof(IMenuCommandService));
            return service.GlobalInvoke(new CommandID(commandSet, commandId));
        }
    }

    /// <summary>The Roslyn solution of the C# and VB projects of the DTE's solution.</summary>
    internal static class RoslynSolution
    {
        public static SolutionInfo From(Dte dte)
        {
            var projects = dte.SolutionImpl.AllProjects.Where(p => p.File != null && p.Language != CodeModelLanguageConstants.vsCMLanguageVC).ToList();
            var ids = projects.ToDictionary(p => p, p => ProjectId.CreateNewId(p.Name));
            var infos = new List<ProjectInfo>();
            foreach (var p in projects)
            {
                var isVB = p.Language == CodeModelLanguageConstants.vsCMLanguageVB;
                var id = ids[p];
                var documents = p.AllItems().Where(i => i.Entry?.Type == "Compile" && File.Exists(i.FullPath))
                    .Select(i => DocumentInfo.Create(DocumentId.CreateNewId(id), Path.GetFileName(i.FullPath), filePath: i.FullPath,
                        loader: new WorkspaceFileTextLoaderNoEncoding(i.FullPath)))
                    .ToList();
                var vsProject = (VSLangProj.VSProject)p.Object;
                var references = new List<MetadataReference>();
                // Every project references the same framework assemblies, those this host itself
                // runs on, plus each reference file that exists; Visual Studio resolves each
                // project's own references through its build.
                var paths = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { typeof(object).Assembly.Location, typeof(Uri).Assembly.Location,
                    typeof(Enumerable).Assembly.Location, typeof(System.Windows.Forms.Form).Assembly.Location, typeof(System.Drawing.Point).Assembly.Location,
                    typeof(System.Xml.XmlDocument).Assembly.Location, typeof(System.Data.DataSet).Assembly.Location };
                if (isVB)
                    paths.Add(typeof(Microsoft.VisualBasic.Strings).Assembly.Location);
                var projectReferences = new List<ProjectReference>();
                foreach (VSLangProj.Reference r in vsProject.References)
                {
                    if (r.SourceProject is ProjectImpl source && ids.TryGetValue(source, out var sourceId))
                        projectReferences.Add(new ProjectReference(sourceId));
                    else if (!string.IsNullOrEmpty(r.Path) && File.Exists(r.Path))
                        paths.Add(r.Path);
                }
                references.AddRange(paths.Select(x => MetadataReference.CreateFromFile(x)));
                var assemblyName = (string)p.Properties.Item("AssemblyName").Value;
                CompilationOptions options;
                // Each project is compiled as a library with default options, whatever its output
                // type, defines or language version, whereas Visual Studio's workspace takes these
                // from the project.
                if (isVB)
                    options = new Microsoft.CodeAnalysis.VisualBasic.VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary,
                        rootNamespace: (string)p.Properties.Item("RootNamespace").Value,
                        globalImports: vsProject.Imports.Cast<string>().Select(Microsoft.CodeAnalysis.VisualBasic.GlobalImport.Parse));
                else
                    options = new Microsoft.CodeAnalysis.CSharp.CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary);
                infos.Add(ProjectInfo.Create(id, VersionStamp.Create(), p.Name, assemblyName, isVB ? LanguageNames.VisualBasic : LanguageNames.CSharp,
                    filePath: p.FullName, compilationOptions: options, documents: documents, projectReferences: projectReferences,
                    metadataReferences: references));
            }
            return SolutionInfo.Create(SolutionId.CreateNewId(), VersionStamp.Create(), dte.Solution.FullName, infos);
        }

        /// <summary>Reads a file's text as it is on disk.</summary>
        private sealed class WorkspaceFileTextLoaderNoEncoding : TextLoader
        {
            private readonly string _path;
            public WorkspaceFileTextLoaderNoEncoding(string path) => _path = path;

            public override Task<TextAndVersion> LoadTextAndVersionAsync(LoadTextOptions options, System.Threading.CancellationToken cancellationToken)
                => Task.FromResult(TextAndVersion.Create(Microsoft.CodeAnalysis.Text.SourceText.From(File.ReadAllText(_path), System.Text.Encoding.UTF8), VersionStamp.Create(), _path));
        }
    }
}
