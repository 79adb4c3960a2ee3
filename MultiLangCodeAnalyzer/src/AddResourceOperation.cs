/*
 * Applies the resource side of a localize code action. When the resource is new, it writes the
 * string into a .resx file, makes sure that file is in the project as an embedded resource using
 * the ResXFileCodeGenerator tool, and reruns that tool. It then binds the resource name to a
 * string ID in the project database, on a background task that Apply starts but does not wait for.
 * That task reuses the ID already held for the original text, else the ID already bound to the
 * resource name, else a new one, and finally raises the resource-inserted event with that ID.
 */
using System;
using System.Threading;
using MultiLangProject;
using Microsoft.CodeAnalysis;
using EnvDTE;
using Microsoft.CodeAnalysis.CodeActions;
using System.ComponentModel.Design;
using Microsoft.VisualStudio.Shell;
using System.Resources;
using MultiLangDteUtil;
using VSLangProj;
using MultiLangServices;
using MultiLangBase;
using MultiLangCommon;
using MultiLangProjectDatabase;

namespace MultiLangCodeAnalyzer
{
    /// <summary>
    /// Carries the values gathered by the code action; every field is set once in the constructor
    /// and only read by Apply.
    /// </summary>
    internal class AddResourceOperation : CodeActionOperation
    {
        string _resourceName;
        string _originalText;
        string _resourceFile;
        string _projectFile;
        string _sourceFile;
        SyntaxNode _syntaxNode;
        /// <summary>
        /// A shared Ref holder whose Value is read only when the event is raised, so a value set on
        /// it after construction is the one passed on.
        /// </summary>
        Ref<string> _newNodeString;
        bool _isNewResource;

        public AddResourceOperation(string resourceName, string originalText, string resourceFilePath, string projectFile, string sourceFile, SyntaxNode declaration, Ref<string> newNodeString, bool isNewResource)
        {
            this._resourceName = resourceName;
            this._originalText = originalText;
            this._resourceFile = resourceFilePath;
            this._projectFile = projectFile;
            this._sourceFile = sourceFile;
            this._syntaxNode = declaration;
            this._newNodeString = newNodeString;
            this._isNewResource = isNewResource;
        }

        #pragma warning disable VSTHRD105
        public override void Apply(Workspace workspace, CancellationToken cancellationToken)
        {
            // -1 means no ID was found; these locals are captured by the background task below,
            // which is the only code that changes them.
            int StringId = -1;
            int StringIdFromText = -1;
            int StringIdFromResource = -1;
            // The DTE and project calls below need the UI thread, so Apply throws if it is called
            // on any other thread.
            ThreadHelper.ThrowIfNotOnUIThread("AddResourceOperation.Apply");

            base.Apply(workspace, cancellationToken);

            if (this._isNewResource)
            {
                // Add the resource
                // Find project in solution based on the projectFile
                EnvDTE.Project project = ProjectUtil.FindProjectInSolution(AnalyzerGlobal.Dte.Solution, _projectFile);

                // Stays null when the project is not found, and ResxUtil then reads the .resx
                // without a type resolver.
                ITypeResolutionService typeResolutionService = null;

                if (project != null)
                {
                    VisualStudioSdkUtil util = new VisualStudioSdkUtil(AnalyzerGlobal.ServiceProvider);
                    typeResolutionService = util.GetTypeResolver(project);
                }

                ResxUtil _EnumClasses = new ResxUtil();
                // The returned count covers only the string resources that were already in the
                // file, not the one just added.
                int numStringsInEnum = _EnumClasses.AddResourceString(this._resourceName, this._originalText, this._resourceFile, typeResolutionService);

                if (project != null)
                {
                    // Verify the resource file is part of the project.
                    ProjectItem resourceFileProjectItem = ProjectUtil.FindProjectItemRecursive(project.ProjectItems, System.IO.Path.GetFileName(_resourceFile));
                    if (resourceFileProjectItem == null)
                    {
                        // A .resx that is not yet in the project is added here, set to build as an
                        // embedded resource with generated code, and given an empty namespace
                        // override.
                        string prj_dir = System.IO.Path.GetDirectoryName(_projectFile);
                        resourceFileProjectItem = ProjectUtil.AddProjectItem(project.ProjectItems, prj_dir, _resourceFile);
                        resourceFileProjectItem.Properties.Item("BuildAction").Value = prjBuildAction.prjBuildActionEmbeddedResource;
                        resourceFileProjectItem.Properties.Item("CustomTool").Value = "ResXFileCodeGenerator";
                        resourceFileProjectItem.Properties.Item("CustomToolNamespace").Value = "";
                    }

                    VSProjectItem ref_resourcefile = resourceFileProjectItem.Object as VSProjectItem;
                    if (ref_resourcefile != null)
                    {
                        // Rerunning the custom tool regenerates the code behind the resx so the
                        // new resource name becomes available as a member.
                        ref_resourcefile.RunCustomTool();
                    }
                }

                AnalyzerGlobal.ResourcesAdded++;
                // ResourcesAdded counts new resources across operations; the nag screen appears
                // only when unlicensed, the file already held 50 or more strings and the count
                // passes 5, e.g. count 6 with 50 strings shows it while count 5 does not.
                if (!LicenseService.IsLicensed && numStringsInEnum >= 50 && AnalyzerGlobal.ResourcesAdded > 5)
                {
                    LicenseService.ShowNagScreen();
                }
            }

            // Runs the database work off the UI thread; Apply returns once the task is started, so
            // the ID may not be set nor the event raised when Apply ends.
            System.Threading.Tasks.Task.Run(async () =>
            {
                ProjectInfoEx MLProject = ProjectService.GetProjectInfo(_projectFile);

                // get control property for named resource
                IControlProperty cp = MLProject.ProjectInfo.FindProperty(MLProject.FileForNamedResources, this._resourceName);

                if (cp != null)
                {
                    StringIdFromResource = cp.StringID;
                }


                StringIdFromText = MLProject.TranslationStore.FindExistingId(this._originalText, MLProject.OriginalIetfTag);

                // The ID already used for identical original text wins over the ID bound to the
                // resource name, e.g. text ID 12 and resource ID 7 give 12 and the property is
                // rebound to 12; only when both are -1 is a new ID made.
                StringId = StringIdFromText;
                if (StringId == -1)
                {
                    StringId = StringIdFromResource;
                }

                if (StringId == -1)
                {
                    StringId = await MLProject.TranslationStore.NewStringIDAsync("");
                }

                if (cp == null)
                {
                    cp = await MLProject.ProjectInfo.AddPropertyAsync(MLProject.FileForNamedResources, this._resourceName, StringId, true, this._resourceName, false);
                }
                else if (StringIdFromResource != StringId)
                {
                    await MLProject.ProjectInfo.SetStringIDAsync(cp, StringId);
                }

                // The original text is stored only when no existing ID held it and the project's
                // original language tag has content; otherwise the text is already in the store
                // under StringId.
                if (StringIdFromText == -1 && MLProject.OriginalIetfTag.HasRealContent())
                {
                    Ref<string> rs = new Ref<string>(string.Empty);
                    Ref<MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus> UpdatedResultInfo = new Ref<MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus>(MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus.Cancelled);
                    Ref<MultiLangProjectDatabase.ITranslation.enumTranslationStatus> UpdatedTranslationStatus = new Ref<MultiLangProjectDatabase.ITranslation.enumTranslationStatus>(MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsUnknown);

                    LoggingService.GetService().Log($"StoreOriginalText ID={StringId}, IetfTag={MLProject.OriginalIetfTag}, Text = {this._originalText}");
                    await MLProject.TranslationStore.AddTranslationAsync(StringId, MLProject.OriginalIetfTag, this._originalText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText, rs, UpdatedResultInfo, UpdatedTranslationStatus);
                }

                // When CAEvents is null no event is raised.
                GlobalService.CAEvents?.RaiseResourceInsertedEvent(this._projectFile, this._sourceFile, this._syntaxNode, StringId, this._newNodeString.Value);
            });
        }
        #pragma warning restore VSTHRD105
    }
}
