using EnvDTE;
using MultiLangServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using MultiLangBase;
using System.Globalization;

namespace MultiLangProject
{
    public class ProjectCache
    {
        IServiceProvider _serviceProvider;
        DTE _dte;
        SolutionEvents _solutionEv;

        #region Project cache event handlers
        public event ProcectInfoAdded ProjectAdded;
        public event ProcectInfoRemoved ProjectRemoved;
        public event ProcectInfoRenamed ProjectRenamed;
        public event ProcectCacheInitialised CacheCleared;
        public event ProcectCacheInitialised CacheInitialised;
        #endregion

        public Dictionary<string, ProjectInfoEx> ProjectMap { get; private set; }

        #region Protect ProjectMap against multi-threading issues
        SemaphoreSlim _asyncLock = new SemaphoreSlim(1, 1);
        #endregion

        #region Constructors and initialisation
        public ProjectCache(DTE dte, IServiceProvider serviceProvider)
        {
            // The semaphore starts with no free slot, so the cache stays locked until ProjectMap
            // exists. The Release at the end of the constructor opens it. This replaces the
            // instance from the field initialiser.
            _asyncLock = new SemaphoreSlim(0, 1);
            _serviceProvider = serviceProvider;
            _dte = dte;
            ProjectMap = new Dictionary<string, ProjectInfoEx>();
            _asyncLock.Release();
        }

        async public Task Initialize_Async()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            // The field keeps the DTE event object alive; the handlers keep ProjectMap in step
            // with the solution, which is read once here.
            _solutionEv = _dte.Events.SolutionEvents;
            _solutionEv.Opened += SolutionEv_Opened;
            _solutionEv.AfterClosing += SolutionEv_AfterClosing;
            _solutionEv.ProjectAdded += SolutionEv_ProjectAdded;
            _solutionEv.ProjectRemoved += SolutionEv_ProjectRemoved;
            _solutionEv.ProjectRenamed += SolutionEv_ProjectRenamed;
            await InitialzeProjectMap_Async();
        }
        #endregion

        #region Project collection event handlers
        /// <summary>
        /// An async void handler must not let exceptions escape. Each handler therefore captures
        /// the exception and shows it only after the lock is released, so an open error dialog
        /// never blocks other cache updates.
        /// </summary>
        async private void SolutionEv_ProjectAdded(Project p)
        {
            Exception capturedException = null;
            await _asyncLock.WaitAsync();
            try
            {
                LoggingService.GetService().Log("ProjectCache.SolutionEv_ProjectAdded calling AddProject_Async");
                await AddProject_Async(p);
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }
            finally
            {
                _asyncLock.Release();
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
        }

        async private void SolutionEv_ProjectRemoved(Project p)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                string Project_FullName = null;
                try
                {
                    // Reading FullName on a project that is being removed can throw. A null result
                    // falls through to the lookup by object reference below.
                    Project_FullName = p.FullName;
                }
                catch (Exception)
                {
                    Project_FullName = null;
                }
                // The project name is read before the lock is taken, so the COM call is not made
                // while holding the lock.
                await _asyncLock.WaitAsync();
                try
                {
                    if (string.IsNullOrEmpty(Project_FullName))
                    {
                        //  Project full name is not specified
                        //  Locate the project in the project map by project reference
                        foreach (var kvPair in ProjectMap)
                        {
                            // This compares object references. It only matches the same Project
                            // object that was stored when the project was added.
                            if (kvPair.Value.Project == p)
                            {
                                Project_FullName = kvPair.Key;
                                break;
                            }
                        }
                    }

                    // If neither the name nor the reference identifies a cached project, the
                    // removal is silently ignored.
                    if (Project_FullName.HasContent())
                    {
                        if (ProjectMap.ContainsKey(Project_FullName))
                        {
                            // The entry leaves the map before ProjectRemoved fires, so handlers
                            // already see the cache without it. It is disposed only after all
                            // handlers return, so they can still read it.
                            ProjectInfoEx projectToRemove = ProjectMap[Project_FullName];
                            ProjectMap.Remove(Project_FullName);
                            ProjectRemoved?.Invoke(projectToRemove);
                            projectToRemove.Dispose();
                        }
                    }
                }
                finally
                {
                    _asyncLock.Release();
                }
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
        }

        async private void SolutionEv_ProjectRenamed(Project p, string OldName)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            await _asyncLock.WaitAsync();
            try
            {
                if (ProjectMap.ContainsKey(OldName))
                {
                    var pieOld = ProjectMap[OldName];
                    // The entry keeps its object and only has its name refreshed. The key is then
                    // switched from the old full name to the new one, so listeners receive the
                    // same instance through ProjectRenamed.
                    pieOld.ReinitialiseProjectName();
                    ProjectMap.Remove(OldName);
                    ProjectMap.Add(p.FullName, pieOld);
                    ProjectRenamed?.Invoke(pieOld);
                }
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }
            finally
            {
                _asyncLock.Release();
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
        }

        async private void SolutionEv_Opened()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            await _asyncLock.WaitAsync();
            try
            {
                LoggingService.GetService().Log("ProjectCache.SolutionEv_Opened");

                // Old entries are dropped before the map is rebuilt from the opened solution.
                // CacheCleared fires before any ProjectAdded from the rebuild.
                ProjectMap.Clear();
                CacheCleared?.Invoke();
                await InitialzeProjectMap_Async();
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }
            finally
            {
                _asyncLock.Release();
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
        }

        async private void SolutionEv_AfterClosing()
        {
            Exception capturedException = null;
            await _asyncLock.WaitAsync();
            try
            {
                // The values are copied first so they can still be disposed after the map is
                // cleared and CacheCleared has fired.
                List<ProjectInfoEx> infoToRemove = ProjectMap.Values.ToList();
                ProjectMap.Clear();
                CacheCleared?.Invoke();
                foreach (ProjectInfoEx projInfo in infoToRemove)
                {
                    projInfo.Dispose();
                }
                infoToRemove.Clear();
                infoToRemove = null;
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }
            finally
            {
                _asyncLock.Release();
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
        }
        #endregion

        #region private methods
        async private Task InitialzeProjectMap_Async()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            LoggingService.GetService().Log("ProjectCache.InitialzeProjectMap_Async");

            // Top-level items may be projects or solution folders. Folders are expanded
            // recursively through AddProject_Async.
            foreach (var item in _dte.Solution.Projects)
            {
                var p = item as Project;
                if (p != null)
                {
                    // Each project waits a short time slice before it is processed, which spreads
                    // the work of a large solution over time instead of doing it in one burst.
                    await TimeSliceService.MediumWait_Async();
                    await AddProject_Async(p);
                }
            }
            // This fires once, after every top-level project and the contents of every folder have
            // been processed.
            CacheInitialised?.Invoke();
        }

        async private Task AddProject_Async(Project p)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                var ls = LoggingService.GetService();
                string name = null;
                // Name and FullName are read defensively because either property can throw for
                // some project kinds. A failure is logged and treated as a missing value.
                try
                {
                    name = p.Name;
                }
                catch (Exception e)
                {
                    name = null;
                    ls.Log("Exception " + e.GetType().ToString() + " from Name property!");
                }
                if (name.HasContent())
                {
                    ls.Log("AddProject_Async: " + name);
                }

                string FullName = null;
                try
                {
                    FullName = p.FullName;
                }
                catch (Exception e)
                {
                    FullName = null;
                    ls.Log("Exception " + e.GetType().ToString() + " from FullName property!");
                }
                if (FullName.HasContent())
                {
                    ls.Log("FullName: " + FullName);
                }

                // Kind is upper-cased with the invariant culture, so a GUID reported in lower case
                // still matches the upper-case case labels.
                switch (p.Kind.ToUpper(CultureInfo.InvariantCulture))
                {
                    // Only project kinds listed here are cached. Any other kind is logged and
                    // skipped.
                    case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}":
                    case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}":
                    case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}":
                    case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}":
                    case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}":
                    case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}":
                    case "{D954291E-2A0B-460D-934E-DC6B0785DB48}":
                    case "{8BB2217D-0F2D-49D1-97BC-3654ED321F3B}":
                    case "{9A19103F-16F7-4668-BE54-9A1E7A4F7556}":
                        {
                            if (FullName.HasContent())
                            {
                                // A project already cached under the same full name is skipped, so
                                // the first entry wins and adding it again is a no-op.
                                if (ProjectMap.ContainsKey(FullName) == false)
                                {
                                    ProjectInfoEx MLProject = new ProjectInfoEx(_serviceProvider, p);
                                    // Resource-only projects and the project named MLRuntime are
                                    // constructed but never stored or announced.
                                    if (MLProject.ResourceDll == false && MLProject.ProjectName.NotEqualsNoCase("MLRuntime"))
                                    {
                                        // The entry is initialised before it is added, so
                                        // ProjectAdded listeners never receive a half-built entry.
                                        await MLProject.InitInactive_Async();
                                        ProjectMap.Add(p.FullName, MLProject);
                                        ProjectAdded?.Invoke(MLProject);
                                    }
                                }
                            }
                            else
                            {
                                ls.Log("Supported project type " + p.Kind + " does not have a FullName property!");
                            }
                        }
                        break;

                    // A solution folder is not a project itself. Its nested projects are added one
                    // by one.
                    case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}":
                        ls.Log("Solution folder");
                        await AddProjectsInSolutionFolder_Async(p);
                        break;

                    default:
                        ls.Log("Unsupported project type: " + p.Kind);
                        break;
                }
            }
            catch (Exception e)
            {
                capturedException = e;
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Exception in ProjectCache.AddProject_Async");
        }

        async private Task AddProjectsInSolutionFolder_Async(Project Folder)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                foreach (var item in Folder.ProjectItems)
                {
                    var ptm = item as ProjectItem;
                    // Only folder items that wrap a sub-project are followed. Plain files inside a
                    // solution folder have no SubProject.
                    if (ptm.SubProject != null)
                    {
                        Project p = ptm.SubProject;
                        if (p != null)
                        {
                            await TimeSliceService.MediumWait_Async();
                            // This recurses through AddProject_Async, so folders nested inside
                            // folders are expanded as well.
                            await AddProject_Async(p);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                capturedException = ex;
            }

            // We catch all exceptions and show them to user so as NOT to rethrow the exception.
            // This addresses the VS issue that loading the package can fail without showing user what
            // the exception was that cause the error
            if (capturedException != null)
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Exception in ProjectCache.AddProjectsInSolutionFolder_Async");
        }
        #endregion
    }
}
