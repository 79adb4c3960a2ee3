// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class ProjectItemsImpl
    {
        /// <summary>
        /// Every member in this file throws NotImplementedException, while Visual Studio carries
        /// these operations out, such as adding a directory's files or saving an item under a new
        /// name.
        /// </summary>
        public EnvDTE.ProjectItem AddFromDirectory(string Directory) => throw new NotImplementedException();
        public EnvDTE.ProjectItem AddFromFileCopy(string FilePath) => throw new NotImplementedException();
    }

    internal sealed partial class ProjectItemImpl
    {
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public EnvDTE.ConfigurationManager ConfigurationManager { get => throw new NotImplementedException(); }
        public bool SaveAs(string NewFileName) => throw new NotImplementedException();
        public void ExpandView() => throw new NotImplementedException();
    }

    internal sealed partial class VSProjectItemImpl
    {

    }

    internal sealed partial class PropertiesImpl
    {
        public object Application { get => throw new NotImplementedException(); }
    }

    internal sealed partial class PropertyImpl
    {
        public object get_IndexedValue(object Index1, object Index2, object Index3, object Index4) => throw new NotImplementedException();
        public void set_IndexedValue(object Index1, object Index2, object Index3, object Index4, object value) => throw new NotImplementedException();
        public short NumIndices { get => throw new NotImplementedException(); }
        public object Application { get => throw new NotImplementedException(); }
        public void let_Value(object lppvReturn) => throw new NotImplementedException();
    }
}
