using System.IO;
using System.Runtime.CompilerServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using MultiLangCommon;
using MultiLangDteUtil;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangDteUtil
{
    public class ProjectInfoBaseTests
    {
        static string SampleDir([CallerFilePath] string here = "")
            => Path.GetFullPath(Path.Combine(Path.GetDirectoryName(here), "..", "..", "data", "Sample"));

        static EnvDTE.Project Open(string relPath)
        {
            LoggingService.InitServiceForUnitTests();
            var host = VisualStudioHost.Open(Path.Combine(SampleDir(), "Sample.sln"));
            // CppApp sits in the solution folder "Native", so the search has to go into folders.
            return ProjectUtil.FindProjectInSolution(host.Dte.Solution, Path.Combine(SampleDir(), relPath));
        }

        [Theory]
        [InlineData("VbWinApp/VbWinApp.vbproj", enumProgrammingLanguage.clVisualBasic, "Windows Forms", "My Project", false)]
        [InlineData("CsLib/CsLib.csproj", enumProgrammingLanguage.clCSharp, "Windows Forms", "Properties", false)]
        [InlineData("CppApp/CppApp.vcxproj", enumProgrammingLanguage.clCpp, "MFC/Unmanaged C++", "", true)]
        public void ReportsKindOfSampleProjects(string relPath, enumProgrammingLanguage language, string type, string namedResx, bool mfc)
        {
            var info = new ProjectInfoBase(ServiceProvider.GlobalProvider, Open(relPath));

            Assert.Equal((language, type, namedResx, mfc), (info.ProgrammingLanguage, info.ProjectType, info.NamedResxDirectoryRel, info.CppMfcProject));
            Assert.Equal(Path.GetFileNameWithoutExtension(relPath), info.ProjectName);
            Assert.Equal("Resources.resx", info.FileForNamedResources);
        }

        [Fact]
        public void FindsNestedProjectItemByName()
        {
            var item = ProjectUtil.FindProjectItemRecursive(Open("VbWinApp/VbWinApp.vbproj").ProjectItems, "resources.resx");

            Assert.Equal(Path.Combine(SampleDir(), "VbWinApp", "My Project", "Resources.resx"), item.FileNames[0]);
        }
    }
}
