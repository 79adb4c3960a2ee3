/*
 * Keeps one shared ProjectCache for the process and answers project lookups from it.
 * InitializeService_Async builds the cache once under an async lock. GetProjectInfo finds a
 * project by its project file, and GetProjectInfoForSourceFile finds one by source-file path
 * prefix. Before initialization succeeds, all lookups return null.
 */
using EnvDTE;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangServices;
using Project = EnvDTE.Project;
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using MultiLangBase;
using Microsoft.VisualStudio.Shell;

namespace MultiLangProject
{
    public static class ProjectService
    {
        #region private fields

        /// <summary>
        /// Assigned only after a full successful initialization.
        /// </summary>
        private static ProjectCache _projects = null;
        /// <summary>
        /// One permit, so only one initialization can run at a time.
        /// </summary>
        private static readonly SemaphoreSlim _asyncLock = new SemaphoreSlim(1, 1);
        #endregion private fields

        #region public methods

        public static async Task<ProjectCache> InitializeService_Async(DTE dte, IServiceProvider serviceProvider)
        {
            await _asyncLock.WaitAsync();
            Exception capturedException = null;
            try
            {
                // A caller that waited on the lock finds the cache already built and skips the
                // work.
                if (_projects == null)
                {
                    ProjectCache newProjectCache = new ProjectCache(dte, serviceProvider);
                    await newProjectCache.Initialize_Async();
                    // Assigned after Initialize_Async finishes, so a failed build leaves _projects
                    // null and a later call tries again.
                    _projects = newProjectCache;
                }
            }
            catch (Exception e)
            {
                // The error is held and shown only after Release, so the lock is not held while
                // the error dialog is open.
                capturedException = e;
            }
            finally
            {
                _asyncLock.Release();
            }
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Exception in ProjectService.InitializeService_Async");
            // Returns null when the first initialization failed.
            return _projects;
        }

        // Get Project Info for a given #CSPROJ File
        public static ProjectInfoEx GetProjectInfo(String ProjectFile)
        {
            ProjectInfoEx ml_project = null;
            // ml_project stays null when there is no cache or no entry for the key.
            _projects?.ProjectMap.TryGetValue(ProjectFile, out ml_project);
            return ml_project;
        }

        // Get Project Info for a given Source Code File
        public static ProjectInfoEx GetProjectInfoForSourceFile(string SourceFile)
        {
            // Reads the field once, so the null check and the search use the same cache.
            ProjectCache p = _projects;
            if (p == null)
                return null;

            // Look for a project file path that is a prefix of the given source code file path
            ProjectInfoEx result = p.ProjectMap.Values.FirstOrDefault(x => (SourceFile.StartsWith(x.BaseDirectory, StringComparison.InvariantCultureIgnoreCase)));
            return result;
        }

        public static ProjectCache GetCache()
        {
            return _projects;
        }
        #endregion public methods

    }
}
