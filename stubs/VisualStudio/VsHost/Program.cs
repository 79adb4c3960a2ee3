// Stand-in for Visual Studio: opens a solution in the stand-in DTE, loads MultiLanguagePackage as Visual Studio does
// and runs its View command.
using System;
using EnvDTE;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.StandIn;
using MultiLanguage2019;
using MultiLangServices;

namespace VsHost
{
    internal static class Program
    {
        /// <summary>MultiLanguageViewCommand's command: show the Multi-Language tool window.</summary>
        private static readonly Guid ViewCommandSet = new Guid("b5d043c9-58d5-4871-ae9a-1453182403fd");
        private const int ViewCommandId = 0x0100;

        [STAThread]
        private static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.Error.WriteLine("usage: VsHost <solution.sln>");
                return 2;
            }
            var host = VisualStudioHost.Open(args[0]);
            Console.WriteLine("Solution " + host.Dte.Solution.FullName);
            foreach (Project p in host.Dte.Solution.Projects)
                Print(p, "  ");

            var package = new MultiLanguagePackage();
            // Visual Studio creates and loads packages itself when needed. Here the package is
            // made directly and loaded under Run, which keeps pumping messages while it waits if
            // this is the UI thread.
            ThreadHelper.JoinableTaskFactory.Run(() => host.LoadPackageAsync(package));
            Console.WriteLine("MultiLanguagePackage initialised: DTE " + (GlobalService.oDte != null ? "set" : "missing")
                + ", option pages " + (SettingsService.GeneralSettings != null ? "loaded" : "missing")
                + ", online translators " + (MultiLangOnline.OnlineService.MTWrapper != null ? "created" : "missing"));

            Console.WriteLine("Running the View command");
            // Checked before the command runs: without WPF its handler reports the failure in a message box nobody can close.
            if (Type.GetType("System.Windows.Window, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") == null)
            {
                Console.WriteLine("The tool window's content (MultiLanguageViewControl) is WPF, and WPF is not available here: the window cannot show. End.");
                return 0;
            }
            if (!host.RunCommand(package, ViewCommandSet, ViewCommandId))
            {
                Console.WriteLine("The package registered no View command.");
                return 1;
            }
            Console.WriteLine("Tool window " + (package.FindToolWindow(typeof(MultiLanguageView), 0, false)?.Caption ?? "not created") + ". End.");
            return 0;
        }

        private static void Print(Project p, string indent)
        {
            Console.WriteLine($"{indent}Project {p.Name} {p.Kind} {p.UniqueName}");
            Print(p.ProjectItems, indent + "  ");
        }

        private static void Print(ProjectItems items, string indent)
        {
            foreach (ProjectItem item in items)
            {
                if (item.SubProject != null)
                {
                    Print(item.SubProject, indent);
                    continue;
                }
                Console.WriteLine(indent + item.Name);
                Print(item.ProjectItems, indent + "  ");
            }
        }
    }
}
