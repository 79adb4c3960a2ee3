/*
 * Initialises the extension-wide Visual Studio context once per session and offers two helpers
 * that use it. GlobalInit starts InitializeAsync on the joinable task factory. InitializeAsync
 * moves to the UI thread and fetches the service provider, DTE and Roslyn workspace. It then
 * starts the registry, license, logging and project services in a set order and only then flags
 * the class as initialised. GetResources reads the named-resources .resx of a project into a
 * name-to-string map, and IsMLProjectDatabase recognises project database files by their file
 * suffix.
 */
using CodeParser = MultiLangCodeParser.Parser;
using MultiLangDb = MultiLangProjectDatabase.MdbTranslationStore;
using MultiLangBase;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangProject;
using MultiLangServices;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Threading;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;

namespace MultiLangCodeAnalyzer
{
  internal class AnalyzerGlobal
  {
    /// <summary>
    /// Set to true only as the last step of a successful InitializeAsync run, so a run that throws
    /// leaves it false and a later GlobalInit call starts a new run.
    /// </summary>
    public static Boolean Initialised { get; private set; } = false;
    /// <summary>
    /// Holds the task of the most recent run started by GlobalInit, whether it is still running or
    /// has finished.
    /// </summary>
    public static JoinableTask JT { get; private set; } = null;

    public static ServiceProvider ServiceProvider { get; private set; } = null;
    public static DTE Dte { get; private set; } = null;
    public static VisualStudioWorkspace VsWorkspace { get; private set; } = null;

    public static int ResourcesAdded { get; set; } = 0;

    public static void GlobalInit()
    {
      if (!Initialised)
      {
        // RunAsync starts InitializeAsync and returns at its first await, so GlobalInit itself
        // never waits for initialisation to complete.
        JT = ThreadHelper.JoinableTaskFactory.RunAsync(InitializeAsync);
      }
    }

    private static async Task InitializeAsync()
    {
      // The DTE and the service provider are UI-thread services, so every step after this runs on
      // the main thread.
      await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();

      Exception capturedException = null;

      try
      {
        if (!Initialised)
        {
          ServiceProvider = ServiceProvider.GlobalProvider;
          Dte = (DTE)ServiceProvider.GetService(typeof(DTE));

          // If the component model service is missing, cm is null and VsWorkspace stays null
          // rather than throwing.
          var cm = (IComponentModel)ServiceProvider.GetService(typeof(SComponentModel));
          VsWorkspace = cm?.GetService<VisualStudioWorkspace>();

          if (GlobalService.oDte == null)
          {
            GlobalService.oDte = Dte;
          }

          if (GlobalService.MultiLangRoot.IsNullOrWhiteSpace())
          {
            GlobalService.MultiLangRoot = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
          }

          // Registry settings must be loaded before the license service, which is given the owner
          // and key read from them.
          RegistrySettings.InitService();

          LicenseService.InitService(RegistrySettings.LicenseOwner, RegistrySettings.LicenseKey);

          LoggingService.InitService();
          LoggingService.GetService().Log("AnalyzerGlobal.InitializeAsync, calling ProjectService.InitializeService_Async");

          // Initialised is set only after this awaited project setup returns, so a failure here
          // leaves the class uninitialised.
          await ProjectService.InitializeService_Async(Dte, ServiceProvider);

          LoggingService.GetService().Log("AnalyzerGlobal.InitializeAsync, after ProjectService.InitializeService_Async");

          Initialised = true;
        }
      }
      catch (Exception exc)
      {
        capturedException = exc;
      }
      // Any exception from the steps above ends up here and is shown as a single error dialog once
      // the try/catch has finished.
      if (capturedException != null)
        await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Exception in AnalyzerGlobal.InitializeAsync()");
    }

    /// <summary>
    /// The resource path is BaseDirectory + NamedResxDirectoryRel + FileForNamedResources, and
    /// resourceFile always receives it, even when the file does not exist and the map comes back
    /// empty. Entries with non-string keys are skipped, and non-string values are stored as null.
    /// Any exception, such as a duplicate key thrown by Add, stops the reading and keeps the
    /// entries read so far.
    /// </summary>
    public static Dictionary<string, string> GetResources(ProjectInfoEx projectInfo, out String resourceFile)
    {
      Dictionary<string, string> result = new Dictionary<string, string>();
      string FileForNamedResources = Path.Combine(projectInfo.NamedResxDirectoryRel, projectInfo.FileForNamedResources);
      ITypeResolutionService typeRes = projectInfo.TypeResolver;

      resourceFile = Path.Combine(projectInfo.BaseDirectory, FileForNamedResources);

      if (File.Exists(resourceFile))
        {
        using (ResXResourceReader resourceReader = new ResXResourceReader(resourceFile, typeRes))
        {
          if (resourceReader != null)
          {
            try
            {
              foreach (DictionaryEntry item in resourceReader)
              {
                String name = item.Key as String;
                if (name != null)
                {
                  result.Add(name, item.Value as String);
                }
              }
            }
            catch (Exception)
            {
            }
          }
        }
      }

      return result;
    }

    public static bool IsMLProjectDatabase(AdditionalText file)
    {
      string FilePath = file.Path;
      // The suffix test ignores case, so "Proj_ML.XML" matches while "Proj.xml" does not.
      return FilePath.EndsWith("_ml.xml", StringComparison.OrdinalIgnoreCase)
          || FilePath.EndsWith("_ml.sdf", StringComparison.OrdinalIgnoreCase)
          || FilePath.EndsWith("_ml.mlsdf", StringComparison.OrdinalIgnoreCase)
          || FilePath.EndsWith("_ml.mlb", StringComparison.OrdinalIgnoreCase)
          || FilePath.EndsWith("_ml.mdp", StringComparison.OrdinalIgnoreCase)
          || FilePath.EndsWith("_ml.mlp", StringComparison.OrdinalIgnoreCase);
    }
  }
}
