/*
 * Code action that replaces a string in source and registers it under a numeric string ID in the
 * project's MultiLang resources. LocalizeWithMLStringCodeAction awaits the supplied edit delegate
 * and returns the changed solution followed by an AddStringIDOperation. On the UI thread, for a
 * new ID, that operation starts a background task that stores the ID and the original text in the
 * project's translation store. Then, if the Visual Studio project is found, it makes sure the
 * MLStrings module exists, adding it and setting its namespace in the Roslyn workspace when
 * needed. For a new ID it also writes the text to MultiLang.resx and may show the license screen,
 * and it raises the inserted event whether or not the ID is new.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CodeActions;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.VisualStudio.Shell;

using MultiLangBase;
using MultiLangCodeParser;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangProject;
using MultiLangProjectDatabase;
using MultiLangServices;

using VSLangProj;

using Task = System.Threading.Tasks.Task;

namespace MultiLangCodeAnalyzer
{
	internal class LocalizeWithMLStringCodeAction : CodeAction
	{
		private readonly	Func<CancellationToken, Task<Document>>	codeChangeOperation;
		private				int							_stringID;
		private				string						_originalText;
		private				string						_projectFile;
		private				string						_sourceFile;
		private				SyntaxNode					_syntaxNode;
		private				Ref<string>					_newNodeString;
		private				VisualStudioWorkspace		_vsWorkspace;
		/// <summary>
		/// Gates the translation-store registration, the resx entry and the license check in Apply;
		/// a reused ID skips all three.
		/// </summary>
		private				bool						_isNewStringID;

		public LocalizeWithMLStringCodeAction(string title, Func<CancellationToken, Task<Document>> codeChangeOperation, string equivalenceKey, int stringID, string originalText, string projectFile, string sourceFile, SyntaxNode declaration, Ref<string> newNodeString, VisualStudioWorkspace vsWorkspace, bool isNewStringID)
		{
			this.Title = title;
			this.codeChangeOperation = codeChangeOperation;
			this.EquivalenceKey = equivalenceKey;
			this._stringID = stringID;
			this._originalText = originalText;
			this._projectFile = projectFile;
			this._sourceFile = sourceFile;
			this._syntaxNode = declaration;
			this._newNodeString = newNodeString;
			this._vsWorkspace = vsWorkspace;
			this._isNewStringID = isNewStringID;
		}

		public override string Title { get; }

		public override string EquivalenceKey { get; }

		protected override async Task<IEnumerable<CodeActionOperation>> ComputeOperationsAsync(CancellationToken cancellationToken)
		{
			List<CodeActionOperation> operations = new List<CodeActionOperation>();

			var doc = await codeChangeOperation(cancellationToken);
			operations.Add(new ApplyChangesOperation(doc.Project.Solution));
			// Listed after the solution change, so the ID bookkeeping follows the source edit.
			operations.Add(new AddStringIDOperation(this._stringID, this._originalText, this._projectFile, this._sourceFile, this._syntaxNode, this._newNodeString, this._vsWorkspace, this._isNewStringID));

			return operations;
		}
	}

	// This does the work that doesn't go in the OperationsResult (new files, etc.)
	internal class AddStringIDOperation : CodeActionOperation
	{
		private int					_stringID;
		private string				_originalText;
		private string				_projectFile;
		private string				_sourceFile;
		private SyntaxNode			_syntaxNode;
		private Ref<string>			_newNodeString;
		VisualStudioWorkspace		_vsWorkspace;
		bool						_isNewStringID;

		public AddStringIDOperation(int stringID, string originalText, string projectFile, string sourceFile, SyntaxNode declaration, Ref<string> newNodeString, VisualStudioWorkspace vsWorkspace, bool isNewStringID)
		{
			this._stringID = stringID;
			this._originalText = originalText;
			this._projectFile = projectFile;
			this._sourceFile = sourceFile;
			this._syntaxNode = declaration;
			this._newNodeString = newNodeString;
			this._vsWorkspace = vsWorkspace;
			this._isNewStringID = isNewStringID;
		}

		// This is called to invoke the codefix (on the UI thread)
		public override void Apply(Workspace workspace, CancellationToken cancellationToken)
		{
			// The DTE project lookups, property writes and JoinableTaskFactory.Run calls below
			// need the UI thread, so this throws when Apply runs anywhere else.
			ThreadHelper.ThrowIfNotOnUIThread($"AddStringIDOperation.Apply");

			base.Apply(workspace, cancellationToken);

			// A null result here skips the module, resx and event steps; only the background store
			// task below can still run.
			EnvDTE.Project oProject = ProjectUtil.FindProjectInSolution(AnalyzerGlobal.Dte.Solution, _projectFile);

			ProjectInfoEx MLProject = ProjectService.GetProjectInfo(_projectFile);

			if (_isNewStringID)
			{
				// only works if there is an existing project with a MLStrings module
				_ = Task.Run(async () =>
				{
					await MLProject.TranslationStore.NewStringIDAsync(_stringID);

					// The original text is stored as a translation, with status tsOriginalText,
					// only when the project has an original-language tag.
					if (MLProject.OriginalIetfTag.HasRealContent())
					{
						Ref<string> OrigTranslation = new Ref<string>(string.Empty);
						Ref<ITranslationStore.AddTranslationStatus> AddTransStatus = new Ref<ITranslationStore.AddTranslationStatus>(ITranslationStore.AddTranslationStatus.Cancelled);
						Ref<ITranslation.enumTranslationStatus> enumTranslationStatus = new Ref<ITranslation.enumTranslationStatus>(ITranslation.enumTranslationStatus.tsUnknown);

						LoggingService.GetService().Log(string.Format("StoreOriginalText ID={0}, IetfTag={1}, Text = {2}", _stringID, MLProject.OriginalIetfTag, this._originalText));

						bool bStored = await MLProject.TranslationStore.AddTranslationAsync(_stringID, MLProject.OriginalIetfTag, this._originalText, ITranslation.enumTranslationStatus.tsOriginalText, OrigTranslation, AddTransStatus, enumTranslationStatus) != null;
					}
				});
			}

			if (oProject != null)
			{
				// find the MultiLangStrings module - add it if necessary
				EnvDTE.ProjectItem pit = ThreadHelper.JoinableTaskFactory.Run(async () =>
				{
					Ref<bool> bAdded = new Ref<bool>(false);
					return await MLProject.GetPitAsync(MLProject.MlStringModuleName());
				});

				// No module was found, so one is added and the Roslyn copy of it is then brought
				// in line with the project.
				if (pit == null)
				{
					pit = ThreadHelper.JoinableTaskFactory.Run(async () =>
					{
						Ref<bool> bAdded = new Ref<bool>(false);
						return await MLProject.AddMlStringModule_VB_CSAsync(bAdded);
					});

					// add the MLStringModule to the roslyn workspace
					if (_vsWorkspace != null)
					{
						string projectFilename = MLProject.Project.FileName;

						// find roslyn project
						Microsoft.CodeAnalysis.Project roslynProject = _vsWorkspace.CurrentSolution.Projects.FirstOrDefault(x =>
						{
							return x.FilePath != null && x.SupportsCompilation && x.FilePath.Equals(projectFilename, StringComparison.InvariantCultureIgnoreCase);
						});

						if (roslynProject != null)
						{
							string mlstringFileName = pit.FileNames[0];

							// find roslyn document for MLStrings.vb/.cs
							Microsoft.CodeAnalysis.Document roslynDoc = roslynProject.Documents.FirstOrDefault(x =>
							{
								return x.FilePath.Equals(mlstringFileName, StringComparison.InvariantCultureIgnoreCase);
							});

							if (roslynDoc != null)
							{
								// If reading the RootNamespace property throws, the exception is
								// swallowed and RootNamespace stays null.
								string RootNamespace = null;
								try
								{
									RootNamespace = MLProject.Project.Properties.Item("RootNamespace").Value as string;
								}
								catch (Exception)
								{
								}

								// set namespace
								if (RootNamespace.HasContent())
								{
									// Rewrites the namespace of the new module to the project's
									// root namespace and reformats only the nodes that carry
									// Formatter.Annotation before applying the document to the
									// workspace.
									RoslynUtil RoslynUtil = new RoslynUtil();

									Microsoft.CodeAnalysis.Document newDoc = ThreadHelper.JoinableTaskFactory.Run(async () =>
									{
										var Root = await (await roslynDoc.GetSyntaxTreeAsync()).GetRootAsync();
										var semanticModel = await roslynDoc.GetSemanticModelAsync();

										Root = await RoslynUtil.UpdateRootNamespaceAsync(semanticModel.Language, Root, RootNamespace);

										Root = Microsoft.CodeAnalysis.Formatting.Formatter.Format(Root, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation, _vsWorkspace, options: null);

										return roslynDoc.WithSyntaxRoot(Root);
									});

									this._vsWorkspace.TryApplyChanges(newDoc.Project.Solution);
								}
							}
						}
					}
				}

				if (this._isNewStringID)
				{

					// The resource name is the ID with a leading underscore, so ID 42 becomes
					// "_42".
					string resxPath = Path.Combine(MLProject.MultiLangResxDirectory, "MultiLang.resx");

					string resXname = $"_{this._stringID}";

					// add string ID/original ID to resx
					ResxUtil ResxUtil = new ResxUtil();

					int numResourcesAdded = ResxUtil.AddResourceString(resXname, this._originalText, resxPath, MLProject.TypeResolver);

					// now that we've added one, the multilang.resx file must exist - add it to project if necessary
					if (ProjectUtil.FindProjectItemRecursive(oProject.ProjectItems, "MultiLang.resx") == null)
					{
						// project file directory	
						string Dir = Path.GetDirectoryName(_projectFile);

						// add multilang.resx to project
						EnvDTE.ProjectItem MultiLangResx = ProjectUtil.AddProjectItem(oProject.ProjectItems, Dir, resxPath);

						// set properties
						MultiLangResx.Properties.Item("BuildAction").Value = prjBuildAction.prjBuildActionEmbeddedResource;
						// Together with the embedded-resource build action set just above,
						// clearing these properties means no custom tool runs on this resx.
						MultiLangResx.Properties.Item("CustomTool").Value = "";
						MultiLangResx.Properties.Item("CustomToolNamespace").Value = "";
					}

					// Shared counter of adds, read by the license check below.
					AnalyzerGlobal.ResourcesAdded++;

					// With this flag true, the thresholds below are 50 and 5; false would make
					// them 20 and 0. For example, when an unlicensed project's add returns 50 or
					// more, the nag screen appears only once ResourcesAdded exceeds 5, that is
					// from the sixth counted add on.
					bool CONFIG_StayQuietIfSmall = true;

					if (LicenseService.IsLicensed == false && numResourcesAdded >= (CONFIG_StayQuietIfSmall ? 50 : 20))
					{
						if (AnalyzerGlobal.ResourcesAdded > (CONFIG_StayQuietIfSmall ? 5 : 0))
						{
							LicenseService.ShowNagScreen();
						}
					}
				}

				// Carries the replacement text from the shared holder and is raised only when the
				// DTE project was found.
				GlobalService.CAEvents?.RaiseMlStringInsertedEvent(_projectFile, _sourceFile, _syntaxNode, _stringID, _newNodeString.Value);
			}
		}
	}
}
