// Stand-in for Visual Studio: opens a solution in the stand-in DTE and lists its projects and their items.
using System;
using EnvDTE;
using Microsoft.VisualStudio.StandIn;

namespace VsHost
{
    internal static class Program
    {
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
