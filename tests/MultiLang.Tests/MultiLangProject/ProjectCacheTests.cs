using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Threading.Tasks;
using EnvDTE;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using MultiLangProject;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangProject
{
    [Collection("MultiLangServices")]   // sets SettingsService.GeneralSettings and opens the stand-in
    public class ProjectCacheTests
    {
        // Opens a copy of the sample solution on an STA (UI) thread and runs body there with its DTE.
        static void OnSample(Func<DTE, Task> body, [CallerFilePath] string here = "")
        {
            Exception error = null;
            // here is this file's path, filled in at compile time, so two levels up from its
            // folder is tests and the path ends at tests/data/Sample.
            var sample = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(here), "..", "..", "data", "Sample"));
            var dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            var thread = new System.Threading.Thread(() =>
            {
                try
                {
                    foreach (var f in Directory.GetFiles(sample, "*", SearchOption.AllDirectories))
                    {
                        // sample is a full path without a trailing separator, so the remainder
                        // keeps its leading one: sample\CsLib\a.cs becomes dir\CsLib\a.cs.
                        Directory.CreateDirectory(Path.GetDirectoryName(dir + f.Substring(sample.Length)));
                        File.Copy(f, dir + f.Substring(sample.Length));
                    }
                    LoggingService.InitServiceForUnitTests();
                    SettingsService.GeneralSettings = new GeneralOptions();
                    SettingsService.CppMfcSettings = new CppMfcOptions();
                    var host = VisualStudioHost.Open(Path.Combine(dir, "Sample.sln"));
                    // Run blocks the STA thread until the body's task finishes, so the body's
                    // awaits resume on this thread and the Join below waits for the whole test.
                    ThreadHelper.JoinableTaskFactory.Run(() => body(host.Dte));
                }
                catch (Exception e) { error = e; }
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            // The copy is deleted even when the body failed; Capture then rethrows the original
            // exception with its own stack trace.
            Directory.Delete(dir, true);
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
        }

        [Fact]
        public void CacheHoldsTheSolutionsProjectsAndDropsARemovedOne() => OnSample(async dte =>
        {
            var cache = new ProjectCache(dte, ServiceProvider.GlobalProvider);
            await cache.Initialize_Async();
            Assert.Equal(new[] { "CppApp", "CsLib", "VbWinApp" }, cache.ProjectMap.Values.Select(p => p.ProjectName).OrderBy(n => n));

            var removed = new TaskCompletionSource<ProjectInfoEx>();
            // TrySetResult rather than SetResult, so a second event does not throw inside the
            // cache's handler.
            cache.ProjectRemoved += p => removed.TrySetResult(p);
            dte.Solution.Remove(dte.Solution.Projects.Cast<Project>().First(p => p.Name == "CsLib"));
            // The 5 second delay makes the test fail instead of hang if ProjectRemoved never
            // fires.
            Assert.Same(removed.Task, await Task.WhenAny(removed.Task, Task.Delay(5000)));
            Assert.Equal("CsLib", removed.Task.Result.ProjectName);
            Assert.Equal(new[] { "CppApp", "VbWinApp" }, cache.ProjectMap.Values.Select(p => p.ProjectName).OrderBy(n => n));
        });
    }
}
