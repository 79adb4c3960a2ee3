// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class SolutionImpl
    {
        /// <summary>
        /// Every member in this file throws NotImplementedException, whereas the Visual Studio
        /// solution and projects objects return a value or carry out the action.
        /// </summary>
        public EnvDTE.Properties Properties { get => throw new NotImplementedException(); }
        public bool IsDirty { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string get_TemplatePath(string ProjectType) => throw new NotImplementedException();
        public EnvDTE.Globals Globals { get => throw new NotImplementedException(); }
        public EnvDTE.AddIns AddIns { get => throw new NotImplementedException(); }
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public void SaveAs(string FileName) => throw new NotImplementedException();
        public void Open(string FileName) => throw new NotImplementedException();
        public void Close(bool SaveFirst) => throw new NotImplementedException();
        public void Create(string Destination, string Name) => throw new NotImplementedException();
        public string ProjectItemsTemplatePath(string ProjectKind) => throw new NotImplementedException();
        public string GetProjectTemplate(string TemplateName, string Language) => throw new NotImplementedException();
        public string GetProjectItemTemplate(string TemplateName, string Language) => throw new NotImplementedException();
    }

    internal sealed partial class ProjectsImpl
    {
        public EnvDTE.Properties Properties { get => throw new NotImplementedException(); }
    }
}
