using System;
using System.ComponentModel.Design;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Threading;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using MultiLanguage2019;
using MultiLangOnline;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLanguage2019
{
    [Collection("MultiLangServices")]   // sets the services' static state
    public class PackageTests
    {
        // Loads the package as VsHost does, on an STA (UI) thread over a copy of the sample solution. The
        // initialisation needs no WPF; the tool window it stops before does.
        [Fact]
        public void InitialisationSetsTheDteAndTheOptionPagesAndRegistersBothCommands()
        {
            Exception error = null;
            // Here returns this file's path, so two levels up from its folder leads to
            // tests/data/Sample.
            var sample = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here()), "..", "..", "data", "Sample"));
            var dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            var thread = new System.Threading.Thread(() =>
            {
                try
                {
                    foreach (var f in Directory.GetFiles(sample, "*", SearchOption.AllDirectories))
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(dir + f.Substring(sample.Length)));
                        // The path after the sample folder, with its leading separator, is
                        // appended to the temp folder.
                        File.Copy(f, dir + f.Substring(sample.Length));
                    }
                    LoggingService.InitServiceForUnitTests();
                    var host = VisualStudioHost.Open(Path.Combine(dir, "Sample.sln"));
                    var package = new MultiLanguagePackage();
                    // Run blocks the STA thread until the package has finished loading, so the
                    // checks below see the finished state.
                    ThreadHelper.JoinableTaskFactory.Run(() => host.LoadPackageAsync(package));

                    Assert.Same(host.Dte, GlobalService.oDte);
                    Assert.Same(package, GlobalService.OptionPage);
                    // Assert.Same requires the settings to be the very page objects the package
                    // returns, not copies.
                    Assert.Same(package.GetDialogPage(typeof(GeneralOptions)), SettingsService.GeneralSettings);
                    Assert.Same(package.GetDialogPage(typeof(TranslationMemoryOptions)), SettingsService.TranslationMemorySettings);
                    Assert.Same(package.GetDialogPage(typeof(CppMfcOptions)), SettingsService.CppMfcSettings);
                    Assert.NotNull(OnlineService.DLWrapper);
                    // The package is cast to IServiceProvider to reach its GetService, and the
                    // result to OleMenuCommandService, which has FindCommand.
                    var commands = (OleMenuCommandService)((IServiceProvider)package).GetService(typeof(IMenuCommandService));
                    Assert.NotNull(commands.FindCommand(new CommandID(new Guid("b5d043c9-58d5-4871-ae9a-1453182403fd"), 0x0100)));   // View
                    Assert.NotNull(commands.FindCommand(new CommandID(new Guid("ee5fc850-9b71-4ea3-b35c-393aee258648"), 0x0101)));   // Multi-Language
                }
                catch (Exception e) { error = e; }
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            Directory.Delete(dir, true);
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
        }

        /// <summary>
        /// The compiler fills path with this file's path at the call site.
        /// </summary>
        static string Here([CallerFilePath] string path = "") => path;
    }
}
