// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class ProjectImpl
    {
        /// <summary>
        /// Each member here throws NotImplementedException. In Visual Studio, Project gives its
        /// extenders and Globals, saves itself under a new name with SaveAs, and is removed from
        /// the solution by Delete.
        /// </summary>
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public EnvDTE.Globals Globals { get => throw new NotImplementedException(); }
        public void SaveAs(string NewFileName) => throw new NotImplementedException();
        public void Delete() => throw new NotImplementedException();
    }

    internal sealed partial class ConfigurationManagerImpl
    {
        /// <summary>
        /// Throws here, while Visual Studio's ConfigurationManager lists, adds and deletes the
        /// project's configuration rows and platforms.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public object Parent { get => throw new NotImplementedException(); }
        public int Count { get => throw new NotImplementedException(); }
        public object ConfigurationRowNames { get => throw new NotImplementedException(); }
        public object PlatformNames { get => throw new NotImplementedException(); }
        public object SupportedPlatforms { get => throw new NotImplementedException(); }
        public System.Collections.IEnumerator GetEnumerator() => throw new NotImplementedException();
        public EnvDTE.Configuration Item(object index, string Platform) => throw new NotImplementedException();
        public EnvDTE.Configurations ConfigurationRow(string Name) => throw new NotImplementedException();
        public EnvDTE.Configurations AddConfigurationRow(string NewName, string ExistingName, bool Propagate) => throw new NotImplementedException();
        public void DeleteConfigurationRow(string Name) => throw new NotImplementedException();
        public EnvDTE.Configurations Platform(string Name) => throw new NotImplementedException();
        public EnvDTE.Configurations AddPlatform(string NewName, string ExistingName, bool Propagate) => throw new NotImplementedException();
        public void DeletePlatform(string Name) => throw new NotImplementedException();
    }

    internal sealed partial class ConfigurationImpl
    {
        /// <summary>
        /// Throws here, while Visual Studio's Configuration reports its platform, type, owner,
        /// output groups and whether it can be built, run or deployed.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public EnvDTE.ConfigurationManager Collection { get => throw new NotImplementedException(); }
        public string PlatformName { get => throw new NotImplementedException(); }
        public EnvDTE.vsConfigurationType Type { get => throw new NotImplementedException(); }
        public object Owner { get => throw new NotImplementedException(); }
        public bool IsBuildable { get => throw new NotImplementedException(); }
        public bool IsRunable { get => throw new NotImplementedException(); }
        public bool IsDeployable { get => throw new NotImplementedException(); }
        public object Object { get => throw new NotImplementedException(); }
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public EnvDTE.OutputGroups OutputGroups { get => throw new NotImplementedException(); }
    }

    internal sealed partial class VSProjectImpl
    {
        /// <summary>
        /// Throws here, while Visual Studio's VSProject gives the build manager, web references,
        /// project events and copy and key-generation services.
        /// </summary>
        public VSLangProj.BuildManager BuildManager { get => throw new NotImplementedException(); }
        public EnvDTE.ProjectItem WebReferencesFolder { get => throw new NotImplementedException(); }
        public string TemplatePath { get => throw new NotImplementedException(); }
        public bool WorkOffline { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public VSLangProj.VSProjectEvents Events { get => throw new NotImplementedException(); }
        public EnvDTE.ProjectItem CreateWebReferencesFolder() => throw new NotImplementedException();
        public EnvDTE.ProjectItem AddWebReference(string bstrUrl) => throw new NotImplementedException();
        public void Refresh() => throw new NotImplementedException();
        public void CopyProject(string bstrDestFolder, string bstrDestUNCPath, VSLangProj.prjCopyProjectOption copyProjectOption, string bstrUsername, string bstrPassword) => throw new NotImplementedException();
        public void Exec(VSLangProj.prjExecCommand command, int bSuppressUI, object varIn, out object pVarOut) => throw new NotImplementedException();
        public void GenerateKeyPairFiles(string strPublicPrivateFile, string strPublicOnlyFile) => throw new NotImplementedException();
        public string GetUniqueFilename(object pDispatch, string bstrRoot, string bstrDesiredExt) => throw new NotImplementedException();
        public object PublishManager { get => throw new NotImplementedException(); }
        public VSLangProj80.VSProjectEvents2 Events2 { get => throw new NotImplementedException(); }
    }

    internal sealed partial class ReferencesImpl
    {
        public object Parent { get => throw new NotImplementedException(); }
        /// <summary>
        /// Throws here, while Visual Studio adds a reference to the given COM type library.
        /// </summary>
        public VSLangProj.Reference AddActiveX(string bstrTypeLibGuid, int lMajorVer, int lMinorVer, int lLocaleId, string bstrWrapperTool) => throw new NotImplementedException();
    }

    internal sealed partial class ReferenceImpl
    {
        /// <summary>
        /// Each member throws here, while Visual Studio reports the reference's type, version
        /// parts, culture, strong name, public key token and CopyLocal.
        /// </summary>
        public VSLangProj.References Collection { get => throw new NotImplementedException(); }
        public VSLangProj.prjReferenceType Type { get => throw new NotImplementedException(); }
        public string Description { get => throw new NotImplementedException(); }
        public string Culture { get => throw new NotImplementedException(); }
        public int MajorVersion { get => throw new NotImplementedException(); }
        public int MinorVersion { get => throw new NotImplementedException(); }
        public int RevisionNumber { get => throw new NotImplementedException(); }
        public int BuildNumber { get => throw new NotImplementedException(); }
        public bool StrongName { get => throw new NotImplementedException(); }
        public bool CopyLocal { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public string ExtenderCATID { get => throw new NotImplementedException(); }
        public string PublicKeyToken { get => throw new NotImplementedException(); }
        public string Version { get => throw new NotImplementedException(); }
    }

    internal sealed partial class ImportsImpl
    {
        public object Parent { get => throw new NotImplementedException(); }
    }
}
