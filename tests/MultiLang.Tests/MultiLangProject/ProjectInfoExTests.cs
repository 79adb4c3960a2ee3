using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangProject;
using MultiLangProjectDatabase;
using MultiLangServices;
using Xunit;
using Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus;

namespace MultiLang.Tests.MultiLangProject
{
    [Collection("MultiLangServices")]   // sets SettingsService.GeneralSettings and opens the stand-in
    public class ProjectInfoExTests
    {
        /// <summary>
        /// CallerFilePath gives this file's path at compile time, and two levels up from its folder
        /// leads to tests/data/Sample.
        /// </summary>
        static string SampleDir([CallerFilePath] string here = "")
            => Path.GetFullPath(Path.Combine(Path.GetDirectoryName(here), "..", "..", "data", "Sample"));

        // Copies the sample solution, opens it in the stand-in DTE on an STA thread (the UI thread) and runs body there.
        static void OnSample(Func<string, Task> body)
        {
            Exception error = null;
            var dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            var thread = new System.Threading.Thread(() =>
            {
                try
                {
                    foreach (var f in Directory.GetFiles(SampleDir(), "*", SearchOption.AllDirectories))
                    {
                        // The part of the path after the sample folder, starting with its
                        // separator, is appended to the temp folder to give the target.
                        var to = dir + f.Substring(SampleDir().Length);
                        Directory.CreateDirectory(Path.GetDirectoryName(to));
                        File.Copy(f, to);
                    }
                    LoggingService.InitServiceForUnitTests();
                    SettingsService.GeneralSettings = new GeneralOptions();
                    SettingsService.CppMfcSettings = new CppMfcOptions();
                    // The host is not kept, because Info later reaches the DTE through
                    // ServiceProvider.GlobalProvider.
                    VisualStudioHost.Open(Path.Combine(dir, "Sample.sln"));
                    ThreadHelper.JoinableTaskFactory.Run(() => body(dir));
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

        static ProjectInfoEx Info(string dir, string relPath)
        {
            var dte = (EnvDTE.DTE)ServiceProvider.GlobalProvider.GetService(typeof(EnvDTE.DTE));
            // The project is found by the full path of its project file inside the copied
            // solution.
            return new ProjectInfoEx(ServiceProvider.GlobalProvider, ProjectUtil.FindProjectInSolution(dte.Solution, Path.Combine(dir, relPath)));
        }

        [Theory]
        [InlineData("VbWinApp/VbWinApp.vbproj", enumProgrammingLanguage.clVisualBasic, "MlString.vb", true)]
        [InlineData("CsLib/CsLib.csproj", enumProgrammingLanguage.clCSharp, "MlString.cs", true)]
        [InlineData("CppApp/CppApp.vcxproj", enumProgrammingLanguage.clCpp, "MlString.cpp", false)]
        public void OpensSampleProjectWithNewStore(string relPath, enumProgrammingLanguage language, string module, bool managed) => OnSample(async dir =>
        {
            var info = Info(dir, relPath);

            // The copied sample has no store yet, so this opens a new one; the tuple compare shows
            // every mismatched value in one failure.
            Assert.Equal(DialogResult.OK, await info.OpenDataStoreAsync());
            Assert.Equal((language, module, managed, enumProjectStorage.SingleXML, ProjectInfoEx.ProjectInitialisationState.InitialisedActive),
                (info.ProgrammingLanguage, info.MlStringModuleName(), info.ManagedCode, info.ProjectStorage, info.ProjectInitState));
            // The new store is expected to be a project item named after the project with _ml.xml
            // appended, e.g. CsLib_ml.xml.
            var store = ProjectUtil.FindProjectItemEndsWithRecursive2(info.Project.ProjectItems, "_ml.xml");
            // Backslashes become slashes so GetFileName takes the last part whichever separator
            // the file name uses.
            Assert.Equal(info.ProjectName + "_ml.xml", Path.GetFileName(store.FileNames[0].Replace('\\', '/')));
            Assert.True(File.Exists(store.FileNames[0]));
            // MFC satellite DLLs are expected only for the unmanaged C++ project.
            Assert.Equal(!managed, info.MfcSatelliteDlls);
        });

        [Fact]
        public void SettingsAndTranslationsComeBackFromTheStore() => OnSample(async dir =>
        {
            var info = Info(dir, "CsLib/CsLib.csproj");
            await info.OpenDataStoreAsync();
            // The language is added as de-DE with LCID 1031, the same number later set as
            // OriginalLanguage, so the second instance can report de-DE as the original tag.
            await info.TranslationStore.AddLanguageAsync("de-DE", 1031, "German", 1);
            await info.TranslationStore.NewStringIDAsync(5);
            await info.TranslationStore.AddTranslationAsync(5, "de-DE", "Hallo", Status.tsEdited, new Ref<string>(null), new Ref<ITranslationStore.AddTranslationStatus>(default), new Ref<Status>(default));
            await info.ProjectInfo.SetIntegerAttributeAsync("OriginalLanguage", 1031);
            // Set outside any edit, and still expected to come back as false.
            info.SupportSourceCode = false;
            info.BeginEdit();
            info.SupportControls = false;
            // CancelEdit discards the change made since BeginEdit, so SupportControls stays true.
            info.CancelEdit();
            Assert.True(info.SupportControls);
            info.BeginEdit();
            info.UseNamedResources = true;
            info.HtmlTextUseGlobalResource = true;
            info.RuntimeSwitching = true;
            // EndEditAsync keeps the edit; UseNamedResources comes back as SourceCodeSupport
            // NamedResources and HtmlTextUseGlobalResource as HtmlLocalization UseGlobalResource.
            await info.EndEditAsync();
            // Disposed first, so the second instance reads what was saved and not this one's
            // memory.
            info.Dispose();

            var back = Info(dir, "CsLib/CsLib.csproj");
            // Inactive initialisation already reads the settings and the OriginalLanguageIetfTag
            // attribute without loading the translations.
            await back.InitInactive_Async();
            Assert.Equal(ProjectInfoEx.ProjectInitialisationState.InitialisedInactive, back.ProjectInitState);
            Assert.Equal((false, true, enumSourceCodeSupport.NamedResources, PlainHtmlLocalization.UseGlobalResource, true, "de-DE"),
                (back.SupportSourceCode, back.SupportControls, back.SourceCodeSupport, back.HtmlLocalization, back.RuntimeSwitching, back.OriginalIetfTag));
            Assert.Equal("de-DE", back.ProjectInfo.GetStringAttribute("OriginalLanguageIetfTag"));
            // Opening from inactive loads the translation store, which must hold only de-DE and
            // the edited text for ID 5.
            await back.OpenFromInactiveAsync();
            Assert.Equal(ProjectInfoEx.ProjectInitialisationState.InitialisedActive, back.ProjectInitState);
            Assert.Equal("de-DE", back.TranslationStore.ProjectLanguages.Single().IetfTag);
            var t = back.TranslationStore.TranslationForIDAndLang(5, "de-DE");
            Assert.Equal(("Hallo", Status.tsEdited), (t.Text, t.Status));
        });
    }
}
