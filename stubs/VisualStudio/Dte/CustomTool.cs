// Stand-in for Visual Studio: the resx custom tools (strongly typed resource classes), run by VSProjectItem.RunCustomTool.
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Resources.Tools;
using Microsoft.CSharp;
using Microsoft.VisualBasic;

namespace Microsoft.VisualStudio.StandIn
{
    internal static class CustomTool
    {
        public static void Run(ProjectItemImpl item)
        {
            var tool = item.Properties.Item("CustomTool").Value as string;
            if (string.IsNullOrEmpty(tool))
                return;
            // Only the ResX generators run here, and any other tool throws, unlike Visual Studio,
            // which runs any registered single-file generator.
            if (!tool.EndsWith("ResXFileCodeGenerator", StringComparison.OrdinalIgnoreCase))
                throw new NotImplementedException("Custom tool " + tool + " is not available.");
            var project = (ProjectImpl)item.ContainingProject;
            var resx = item.get_FileNames(0);
            var isVB = project.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB;
            CodeDomProvider provider = isVB ? (CodeDomProvider)new VBCodeProvider() : new CSharpCodeProvider();
            var ns = item.Properties.Item("CustomToolNamespace").Value as string;
            if (string.IsNullOrEmpty(ns))
                ns = tool.StartsWith("VbMyResources", StringComparison.OrdinalIgnoreCase) ? "My.Resources" : NamespaceOf(project, resx, isVB);
            var baseName = Path.GetFileNameWithoutExtension(resx);
            var isPublic = tool.StartsWith("Public", StringComparison.OrdinalIgnoreCase);
            var unit = StronglyTypedResourceBuilder.Create(resx, baseName, ns, provider, !isPublic, out _);
            var entry = item.Entry;
            var output = project.File.GetMetadata(entry, "LastGenOutput") ?? baseName + ".Designer." + provider.FileExtension;
            var path = Path.Combine(Path.GetDirectoryName(resx), output);
            using (var writer = new StreamWriter(path))
                provider.GenerateCodeFromCompileUnit(unit, writer, new CodeGeneratorOptions { BracingStyle = "C" });
            if (project.File.GetMetadata(entry, "LastGenOutput") == null)
                project.File.SetMetadata(entry, "LastGenOutput", output);
            ((Dte)item.DTE).FileWritten(path, File.ReadAllText(path));
            // The workspace follows the generated file, as Visual Studio's does.
            ((Dte)item.DTE).Workspace?.BufferChanged(path, File.ReadAllText(path));
            item.ProjectItems.AddFromFile(path);
        }

        /// <summary>The root namespace plus the folders (C#); VB's root namespace is added by the compiler.</summary>
        private static string NamespaceOf(ProjectImpl project, string file, bool isVB)
        {
            var root = project.Properties.Item("RootNamespace").Value as string ?? "";
            if (isVB)
                return "";
            var rel = Path.GetDirectoryName(project.File.ToInclude(file)) ?? "";
            return string.IsNullOrEmpty(rel) ? root : root + "." + rel.Replace('\\', '.').Replace(' ', '_');
        }
    }
}
