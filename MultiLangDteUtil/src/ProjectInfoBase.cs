/*
 * Inspects one Visual Studio project, on the UI thread, and records what kind of project it is and
 * where its resource files belong. The constructor combines three sources in a fixed order: the
 * project's Kind GUID and extender names, the project type GUIDs from the Visual Studio hierarchy,
 * and an MSBuild evaluation of the project file. Later checks can override flags that earlier ones
 * set. From the resulting flags it picks the programming language, the base directory, and a
 * layout of data, code and resource directories plus a named-resource file name. Read-only
 * properties expose this state, the settable ones go through SetProperty, and helpers map paths
 * against the base directory and test whether an item belongs to this project.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.IO;
using System.Linq;
using Microsoft.Build.Construction;
using Microsoft.Build.Evaluation;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using MultiLangServices;

namespace MultiLangDteUtil
{
    using EnvDTE;
    using MultiLangBase;
    using MultiLangCommon;
    using static MultiLangBase.ExtensionMethodsBase;
    using Directory = System.IO.Directory;
    using Project = EnvDTE.Project;
    using Thread = System.Threading.Thread;

    public partial class ProjectInfoBase : BindableBase
    {
        /// <summary>
        /// The DTE project this instance describes; ContainsProjectItem and ReinitialiseProjectName
        /// read it after construction.
        /// </summary>
        protected Project mProj;
        /// <summary>
        /// Kept for the shared-project search at the end of the constructor, which walks this DTE's
        /// solution.
        /// </summary>
        protected DTE _dte;

        /// <summary>
        /// Project folder, without a trailing backslash when taken from the FullPath property;
        /// every directory below is built by appending to it.
        /// </summary>
        protected string mBaseDirectory;
        protected string mDataDirectory;
        protected string mCodeDirectory;
        protected string mMultiLangResxDirectory;
        /// <summary>
        /// Folder for the named resource file, relative to mBaseDirectory; stays empty when no
        /// layout branch sets it, e.g. for C++ projects.
        /// </summary>
        protected string mNamedResxDirectoryRel;
        protected string mProjectName;

        /// <summary>
        /// Set to "Startup" only in the ASP.NET Core layout branch; nothing else in this class
        /// reads it.
        /// </summary>
        protected string mAspNetCoreStartupClass;
        protected string mAspNetCoreResourceDirectory;

        /// <summary>
        /// Project-kind flags are not exclusive: a Silverlight or Windows Store project also has
        /// mWPFProject set, and a web application or ASP.NET Core project also has mWebProject set.
        /// </summary>
        protected bool mWebProject;
        protected bool mWebAppCommon;
        protected bool mWebSite;
        protected bool mWebApplication;
        protected bool mAspNetCore;
        protected bool mSmartDeviceProject;
        protected bool mWPFProject;
        protected bool mSilverlightProject;
        /// <summary>
        /// True unless the C++ branch finds no managed extensions; decides whether a type resolver
        /// is fetched.
        /// </summary>
        protected bool mManagedCode;
        protected bool mCppCli;
        protected bool mCppMfcProject;
        protected bool mWindowsStoreApp;
        protected bool mWindowsStoreSharedPrj;
        protected bool mDotNetCore;
        protected bool mSharedProject;
  
        /// <summary>
        /// Starts as managedAssemblyPure, so a C++ project whose configuration cannot be read is
        /// still treated as managed without C++/CLI.
        /// </summary>
        protected compileAsManagedOptions mManagedOption;
        /// <summary>
        /// Set only when the first C++ configuration's linker tool reports a resource-only DLL.
        /// </summary>
        protected bool mResourceDll;

        protected bool _usesPreCompiledHeader;
        protected string _preCompiledHeaderFile;

        /// <summary>
        /// Obtained only for managed projects, so it stays null for unmanaged C++.
        /// </summary>
        protected ITypeResolutionService mTypeResolver;

        /// <summary>
        /// Chosen by the layout branch: Resources.resx in most, Resources.resw for Windows Store
        /// apps, NamedResources.resx for Silverlight.
        /// </summary>
        protected string mFileForNamedResources;
        protected enumProgrammingLanguage mProgrammingLanguage;

        public Project Project => mProj;
        public string BaseDirectory { get { return mBaseDirectory; } set { SetProperty(ref mBaseDirectory, value); } }
        public string DataDirectory { get { return mDataDirectory; } set { SetProperty(ref mDataDirectory, value); } }
        public string CodeDirectory { get { return mCodeDirectory; } set { SetProperty(ref mCodeDirectory, value); } }
        public string MultiLangResxDirectory { get { return mMultiLangResxDirectory; } set { SetProperty(ref mMultiLangResxDirectory, value); } }
        public string NamedResxDirectoryRel => mNamedResxDirectoryRel;
        public string ProjectName { get { return mProjectName; } set { SetProperty(ref mProjectName, value); } }

        public string AspNetCoreResourceDirectory => mAspNetCoreResourceDirectory;
        
        public bool WebProject => mWebProject;
        public bool WebAppCommon => mWebAppCommon;
        public bool WebSite => mWebSite;
        public bool WebApplication => mWebApplication;
        public bool AspNetCore => mAspNetCore;
        public bool SmartDeviceProject => mSmartDeviceProject;
        public bool SilverlightProject => mSilverlightProject;
        public bool CppCli => mCppCli;
        public bool CppMfcProject { get { return mCppMfcProject; } private set { SetProperty(ref mCppMfcProject, value); } }
        public bool WindowsStoreApp => mWindowsStoreApp;
        public bool WindowsStoreSharedPrj => mWindowsStoreSharedPrj;
        public bool ResourceDll => mResourceDll;
        public bool UsesPreCompiledHeader => _usesPreCompiledHeader;
        public string PreCompiledHeaderFile => _preCompiledHeaderFile;

        public string FileForNamedResources { get { return mFileForNamedResources; } set { SetProperty(ref mFileForNamedResources, value); } }
        public bool SharedProject => mSharedProject;
        public ITypeResolutionService TypeResolver => mTypeResolver;
        public enumProgrammingLanguage ProgrammingLanguage { get { return mProgrammingLanguage; } set { SetProperty(ref mProgrammingLanguage, value); } }

        public bool WPFProject
        {
            get {  return mWPFProject; }
            // Only true is ever stored; assigning false is ignored, so once set the flag cannot be
            // cleared through this property.
            set
            {
                if (value)
                {
                    SetProperty(ref mWPFProject, value);
                }
            }
        }

        /// <summary>
        /// Windows Store apps carry the WPF flag, so they are excluded here to leave classic WPF
        /// projects only.
        /// </summary>
        public bool WPFProjectNotWinStore => mWPFProject && !mWindowsStoreApp;


        /// <summary>
        /// Managed code that is neither web nor WPF; Silverlight and Windows Store projects are
        /// excluded because they carry the WPF flag.
        /// </summary>
        public bool WindowsForms => mManagedCode && !mWebProject && !mWPFProject;

        public string NamedResxDirectoryAbs
        {
            get
            {
                // Example: base C:\P with relative Properties gives C:\P\Properties; an empty
                // relative part gives C:\P itself.
                if (mNamedResxDirectoryRel.HasContent())
                {
                    return mBaseDirectory + "\\" + mNamedResxDirectoryRel;
                }
                return mBaseDirectory;
            }
        }

        public string ProjectType
        {
            // Order matters: Silverlight must be tested before WPF because Silverlight projects
            // also carry the WPF flag, while Windows Store apps are reported as "WPF". A managed
            // C++ project reaches the last line and is reported as Windows Forms.
            get
            {
                if (mWebProject)
                    return "Web";
                if (mSilverlightProject)
                    return "Silverlight";
                if (mWPFProject)
                    return "WPF";
                if (false == mManagedCode)
                    return "MFC/Unmanaged C++";
                return "Windows Forms";
            }
        }


        /// <summary>
        /// Set only for shared Windows Store projects, to the first solution project found that
        /// references this one.
        /// </summary>
        public Project SharedProjectReferrer { get; set; }

        public bool UseMLStringEnabled
        {
            get
            {
                // Constant: string-based localization is offered for every project kind.
                return true;
            }
        }

        public bool UseLocalizerEnabled
        {
            get
            {
                // Localizer support is offered only for ASP.NET Core projects.
                return mAspNetCore;
            }
        }

        /// <summary>
        /// Values are cast directly from the VC configuration's ManagedExtensions integer, so
        /// declaration order fixes the mapping: managedNotSet is 0, managedAssembly 1, and so on up
        /// to 4.
        /// </summary>
        protected enum compileAsManagedOptions
        {
            managedNotSet,
            managedAssembly,
            managedAssemblyPure,
            managedAssemblySafe,
            managedAssemblyOldSyntax
        }

        /// <summary>
        /// Cast from the configuration's useOfMfc integer; only the static and dynamic values mark
        /// an MFC project.
        /// </summary>
        public enum useOfMfc
        {
            useMfcStdWin,
            useMfcStatic,
            useMfcDynamic
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="serviceProvider">serviceProvider</param>
        /// <param name="prj">prj</param>
        public ProjectInfoBase(IServiceProvider serviceProvider, Project prj)
        {
            // DTE objects are read throughout the constructor, so it must run on the UI thread;
            // otherwise this throws before any state is set.
            ThreadHelper.ThrowIfNotOnUIThread("ProjectInfoBase");
            
            mProj = prj;
            _dte = prj.DTE;
            // Defaults assume a managed project until the C++ check says otherwise.
            mManagedCode = true;
            mManagedOption = compileAsManagedOptions.managedAssemblyPure;

            mBaseDirectory = "";
            mDataDirectory = "";
            mCodeDirectory = "";
            mMultiLangResxDirectory = "";
            mNamedResxDirectoryRel = "";
            mProjectName = "";
            mAspNetCoreStartupClass = "";
            mAspNetCoreResourceDirectory = "";

            _preCompiledHeaderFile = string.Empty;
            mSmartDeviceProject = false;
            mWebProject = false;
            mWebApplication = false;
            mAspNetCore = false;
            mWPFProject = false;
            mSilverlightProject = false;
            mWindowsStoreApp = false;
            mSharedProject = false;
            // Default named-resource file; every layout branch below sets it again.
            mFileForNamedResources = "Resources.resx";

            LoggingService log = LoggingService.GetService();

            Microsoft.Build.Evaluation.Project p = null;

            // A project whose FullName is not an existing file skips evaluation and leaves p null,
            // and every MSBuild-based check below is then skipped.
            if (File.Exists(prj.FullName))
            {
                // A fresh ProjectCollection is used, so this evaluation does not share state with
                // the global collection. Where the file cannot be evaluated (targets missing, as the VB
                // ones are under Mono), p stays null as for a web site.
                try
                {
                    p = new Microsoft.Build.Evaluation.Project(prj.FullName, null, null, new ProjectCollection());
                }
                catch (Exception e)
                {
                    // Evaluation failure is only logged; construction continues with the DTE- and
                    // GUID-based checks.
                    log.Log("Project file not evaluated: {0}", e.Message);
                }
            }

            // Shared projects are recognised by file extension alone, compared case-insensitively
            // through ToLower.
            if (Path.GetExtension(prj.FullName).ToLower() == ".shproj")
            {
                mSharedProject = true;
            }

            // Check project type by using GUIDs defined in (which I didn't find in MS documentation)
            // http://www.mztools.com/articles/2008/MZ2008017.aspx
            // http://www.codeproject.com/Articles/40838/Identifying-Visual-Studio-2010-Project-Types
            string prjType = prj.Kind.ToUpper();
            // Kind may hold several GUIDs separated by semicolons; only the first is kept, e.g.
            // "{A};{B}" becomes "{A}". Comparisons below use this upper-cased form.
            int index = prjType.IndexOf(';');
            if (index >= 0)
            {
                prjType = prjType.Substring(0, index);
            }

            #region CheckForWinFormsProject
            // http://www.mztools.com/articles/2008/MZ2008008.aspx
            if (prjType == "{20D4826A-C6FA-45DB-90F4-C717570B9F32}" ||
                prjType == "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}")
            {
                // These two kind GUIDs also map to Visual Basic and C# in the language switch
                // further down.
                mSmartDeviceProject = true;
            }
            else
            {
                mSmartDeviceProject = false;
            }

            // Any failure reading ExtenderNames, including a null or non-string-array result, is
            // swallowed and leaves the flags as they were. Only the first extender name is
            // inspected.
            try
            {
                string[] extenders = prj.ExtenderNames as string[];
                if (extenders.Length > 0)
                {
                    if (extenders[0] == "SDEProjectExtender")
                    {
                        mSmartDeviceProject = true;
                    }
                    else if (extenders[0] == "WPFProjectExtender")
                    {
                        mWPFProject = true;
                    }
                    else if (extenders[0] == "SilverlightProject")
                    {
                        mWPFProject = true;
                        mSilverlightProject = true;
                    }
                }
            }
            catch (Exception)
            {
            }

            VisualStudioSdkUtil sdkUtil = new VisualStudioSdkUtil(serviceProvider);
            // Unlike prjType, this string holds all type GUIDs of the project, so each Contains
            // test below matches regardless of position.
            string projTypes = sdkUtil.GetProjectTypeGuids(prj);

            // Web Site
            // http://msdn.microsoft.com/en-us/library/vstudio/bb166441.aspx
            if (projTypes.Contains( "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"))
            {
                // mWebSite drives both the directory layout and the project-name rule further
                // down.
                mWebProject = true;
                mWebSite = true;
            }

            // This function is also used for Windows Azure projects
            if (projTypes.Contains("{349C5851-65DF-11DA-9384-00065B846F21}"))
            {
                // Clears mWebSite, so when both GUIDs are present the web application settings
                // win.
                mWebProject = true;
                mWebAppCommon = true;
                mWebApplication = true;
                mWebSite = false;
            }

            // Microsoft.NET.Sdk.Web
            // Microsoft.NET.Sdk.WindowsDesktop

            if (null != p)
            {
                // Microsoft.NET.Sdk.WindowsDesktop

                Microsoft.Build.Evaluation.ProjectItem frameworkItem = p.AllEvaluatedItems.FirstOrDefault(x => x.ItemType == "FrameworkReference");
                // Only logged; the framework reference sets no flag.
                if (null != frameworkItem)
                {
                    log.Log("FrameworkReference = " + frameworkItem.UnevaluatedInclude);
                }

                ProjectProperty useWpfProp = p.AllEvaluatedProperties.FirstOrDefault(x => string.Equals(x.Name, "UseWpf", StringComparison.OrdinalIgnoreCase));
                if (null != useWpfProp)
                {
                    bool useWpf = false;
                    // An unparsable value keeps the earlier result, while a parsed false clears a
                    // WPF flag set from the extender name; the GUID checks below can set it again.
                    if (bool.TryParse(useWpfProp.UnevaluatedValue, out useWpf))
                    {
                        mWPFProject = useWpf;
                    }
                }

                // precompiled header
                foreach (Microsoft.Build.Evaluation.ProjectItem item in p.Items.Where(x => x.Xml.ElementName == "ClCompile"))
                {
                    // Only items written as ClCompile elements are scanned; the first whose
                    // PrecompiledHeader metadata is "Use" decides, and the loop stops there even
                    // when no header file metadata exists, leaving the file name empty.
                    ProjectMetadata mdUsed = item.Metadata.FirstOrDefault(x => x.Name == "PrecompiledHeader");
                    if ((null != mdUsed) && ( mdUsed.EvaluatedValue == "Use" ) )
                    {
                        _usesPreCompiledHeader = true;

                        ProjectMetadata mdFile = item.Metadata.FirstOrDefault(x => x.Name == "PrecompiledHeaderFile");
                        if ( null != mdFile )
                        {
                            _preCompiledHeaderFile = mdFile.EvaluatedValue;
                        }
                        break;
                    }
                }

                // Any Sdk attribute marks an SDK-style project and sets mDotNetCore; only the two
                // SDK names below change other flags.
                if (p.Xml.Sdk.HasContent() )
                { 
                    mDotNetCore = true;
                    switch (p.Xml.Sdk)
                    {
                        case "Microsoft.NET.Sdk.Web":
                        {
                            // Treated as ASP.NET Core, which selects the App_GlobalResources
                            // layout later unless mWebApplication was already set by the GUID
                            // check.
                            mWebProject = true;
                            mWebAppCommon = true;
                            mAspNetCore = true;
                            mWebSite = false;
                        }
                            break;
                        case "Microsoft.NET.Sdk.WindowsDesktop":
                            // Clears the web flags the GUID checks may have set; mWebApplication
                            // is not touched here.
                            mWebProject = false;
                            mWebAppCommon = false;
                            mAspNetCore = false;
                            mWebSite = false;
                            break;
                    }
                }
            }

            // projTypes is the list of GUIDs returned by Visual-Studio-Sdk-2013 IVsHierarchy, not by a MSBuild project
            // WPF Project
            // https://msdn.microsoft.com/en-us/library/vstudio/bb173057.aspx
            if (projTypes.Contains("{60DC8134-EBA5-43B8-BCC9-BB4BC16C2548}"))
            {
                // Only the first matching GUID in this chain applies, and every branch sets the
                // WPF flag, so all these projects get the XAML-style layout unless a web flag
                // takes precedence.
                mWPFProject = true;
            }
            // Silverlight Project
            // http://msdn.microsoft.com/en-us/library/hh923650.aspx
            else if (projTypes.Contains("{A1591282-1198-4647-A2B1-27E5FF5F6F3B}"))
            {
                mWPFProject = true;
                mSilverlightProject = true;
            }
            // Windows Store app 
            // http://msdn.microsoft.com/en-US/library/windows/apps/hh974578.aspx
            else if (projTypes.Contains("{BC8A1FFA-BEE3-4634-8014-F334798102B3}"))
            {
                mWPFProject = true;
                mWindowsStoreApp = true;
            }
            // Shared Windows Store app 
            // http://msdn.microsoft.com/en-US/library/windows/apps/hh974233.aspx
            else if (projTypes.Contains("{D954291E-2A0B-460D-934E-DC6B0785DB48}"))
            {
                mWPFProject = true;
                mWindowsStoreApp = true;
                mWindowsStoreSharedPrj = true;
            }
            else if (projTypes.Contains("{A5A43C5B-DE2A-4C0C-9213-0A381AF9435A}"))
            {
                mWPFProject = true;
                mWindowsStoreApp = true;
                mWindowsStoreSharedPrj = false;
            }

            #endregion CheckForWinFormsProject


            // Reset before the C++ check so that only that branch can mark the project unmanaged.
            mManagedCode = true;
            // C/C++
            if (prjType == "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}")
            {
                try
                {
                    // The VC project model is reached through dynamic binding; a missing member
                    // throws at run time and lands in the catch below.
                    dynamic projNullable = prj.Object;
                    if (null != projNullable)
                    {
                        dynamic proj = projNullable;
                        // Only the first configuration is read, DTE collections being one-based;
                        // other configurations are not consulted.
                        dynamic configs = proj.Configurations.Item(1);
                        if (null != configs)
                        {
                            // Integer cast into the local enum; see compileAsManagedOptions for
                            // the mapping.
                            mManagedOption = (compileAsManagedOptions)configs.ManagedExtensions;

                            dynamic linkerTool = configs.Tools.Item("VCLinkerTool");
                            if (null != linkerTool)
                            {
                                if (linkerTool.ResourceOnlyDLL)
                                {
                                    mResourceDll = true;
                                }
                            }

                            // Example: a value of 1 or 2 means static or dynamic MFC and sets
                            // CppMfcProject; 0 leaves it false.
                            useOfMfc mfcOption = (useOfMfc)configs.useOfMfc;
                            if ((mfcOption == useOfMfc.useMfcStatic) || (mfcOption == useOfMfc.useMfcDynamic))
                            {
                                CppMfcProject = true;
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // On failure the managed option keeps its value, managedAssemblyPure by
                    // default, so the switch below yields managed code without C++/CLI.
                    log.Log("Exception occured: {0}", e.GetType().ToString());
                    log.Log("Description: {0}", e.Message);
                    log.Log("Stack trace:");
                    log.Log(e.StackTrace);
                }

                // Only managedAssembly and managedAssemblySafe count as C++/CLI, managedNotSet is
                // the one case that marks the project unmanaged, and any value outside the enum
                // falls to the default.
                switch (mManagedOption)
                {
                    case compileAsManagedOptions.managedNotSet:
                        mManagedCode = false;
                        mCppCli = false;
                        break;
                    case compileAsManagedOptions.managedAssembly:
                    case compileAsManagedOptions.managedAssemblySafe:
                        mManagedCode = true;
                        mCppCli = true;
                        break;
                    case compileAsManagedOptions.managedAssemblyPure:
                        mManagedCode = true;
                        mCppCli = false;
                        break;
                    case compileAsManagedOptions.managedAssemblyOldSyntax:
                        mManagedCode = true;
                        mCppCli = false;
                        break;
                    default:
                        mManagedCode = true;
                        mCppCli = false;
                        break;
                }
            }

            if (mManagedCode)
            {
                // Unmanaged C++ leaves mTypeResolver null.
                mTypeResolver = sdkUtil.GetTypeResolver(prj);
            }

            try
            {
                // Any failure, including a missing FullPath property, ends in the catch with an
                // empty base directory, which triggers the fallback below.
                mBaseDirectory = mProj.Properties.Item("FullPath").Value as string;

                // Example: C:\P\ becomes C:\P, so later concatenations add exactly one separator.
                if (mBaseDirectory.EndsWith("\\"))
                {
                    mBaseDirectory = mBaseDirectory.Substring(0, mBaseDirectory.Length - 1);
                }
            }
            catch (Exception)
            {
                mBaseDirectory = "";
            }

            if (string.IsNullOrEmpty(mBaseDirectory))
            {
                string prjFullName = mProj.FullName;
                Uri uri = null;
                bool isUrl = false;

                // Only web projects may be addressed by URL; all others take one of the path
                // routes.
                if (mWebProject)
                {
                    isUrl = Uri.TryCreate(prjFullName, UriKind.Absolute, out uri);
                    // A URI whose host type is Basic is handled as a path rather than a web
                    // address.
                    if (isUrl && (uri.HostNameType == UriHostNameType.Basic))
                    {
                        isUrl = false;
                    }
                }

                if (isUrl)
                {
                    // http://localhost/MVC4/MvcBothSdkStyle.Web/
                    // after download, build and containing publish actions
                    //msbuild.exe /t:copy /p:PublishProfile=FileSystem;SolutionDir=$(SolutionDir);BaseDirectory=$(ProjectDir) ;Configuration=Release
                    // result: BaseDirectory=C:\temp\Projects\MvcBothSdkStyle.Web
                    // but not with online project
                    // http://localhost/MVC4/MvcBothSdkStyle.Web/
                    ProjectItem projItem = mProj.ProjectItems.Item(1);
                    // For a URL project the folder is derived from the first project item's file
                    // on disk.
                    mBaseDirectory = Path.GetDirectoryName(projItem.FileNames[0]);

                    // For items of this kind the needed folder is one level up, so the parent
                    // directory is used instead.
                    if (projItem.Kind == "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}")
                    {
                        mBaseDirectory = Path.GetDirectoryName(mBaseDirectory);
                    }
                }
                else if (prjFullName.EndsWith("\\"))
                {
                    // A trailing backslash marks a folder name, which is used after trimming.
                    mBaseDirectory = prjFullName.Substring(0, prjFullName.Length - 1);
                }
                else if (Directory.Exists(prjFullName))
                {
                    // A FullName that is itself an existing folder is taken whole.
                    mBaseDirectory = prjFullName;
                }
                else
                {
                    // Otherwise FullName is a project file, e.g. C:\P\App.csproj gives C:\P.
                    mBaseDirectory = Path.GetDirectoryName(prjFullName);
                }
            }

            // Keyed on the first Kind GUID only; the flags set above do not affect the language,
            // and unknown kinds default to C#.
            switch (prjType)
            {
                case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}":
                    mProgrammingLanguage = enumProgrammingLanguage.clVisualBasic;
                    break;
                case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}":
                    mProgrammingLanguage = enumProgrammingLanguage.clVisualBasic;
                    break;
                case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}":
                    mProgrammingLanguage = enumProgrammingLanguage.clCSharp;
                    break;
                case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}":
                    mProgrammingLanguage = enumProgrammingLanguage.clCSharp;
                    break;
                case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}":
                    mProgrammingLanguage = enumProgrammingLanguage.clCpp;
                    break;
                case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}":
                    // The C# value is only a starting point; the helper may replace it through the
                    // ref argument after inspecting project items.
                    mProgrammingLanguage = enumProgrammingLanguage.clCSharp;
                    // https://msdn.microsoft.com/en-us/library/hh445031.aspx
                    ProjectUtil.FindProjectItemWithLanguage(mProj.ProjectItems, ref mProgrammingLanguage);
                    break;
                default:
                    mProgrammingLanguage = enumProgrammingLanguage.clCSharp;
                    break;
            }

            // Exactly one layout branch runs, in this order, so a project with several flags gets
            // the first match: web application, ASP.NET Core, web site, Windows Store,
            // Silverlight, WPF, then the default.
            if (mWebApplication)
            {
                mDataDirectory = mBaseDirectory + "\\App_Data";
                mCodeDirectory = mBaseDirectory;
                mMultiLangResxDirectory = mBaseDirectory;
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "Resources.resx";

                // Languages other than Visual Basic and C# match no case and leave the relative
                // folder empty, so NamedResxDirectoryAbs returns the base directory.
                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        {
                            mNamedResxDirectoryRel = "My Project";
                            break;
                        }

                    case enumProgrammingLanguage.clCSharp:
                        {
                            mNamedResxDirectoryRel = "Properties";
                            break;
                        }
                }
            }
            else if (mAspNetCore)
            {
                // Example: base C:\Web gives data C:\Web\App_Data, code C:\Web\App_Code and
                // resources C:\Web\App_GlobalResources.
                mDataDirectory = mBaseDirectory + "\\App_Data";
                mCodeDirectory = mBaseDirectory + "\\App_Code";
                mMultiLangResxDirectory = mBaseDirectory + "\\App_GlobalResources";
                mNamedResxDirectoryRel = "App_GlobalResources";
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "Resources.resx";
                mAspNetCoreStartupClass = "Startup";
                mAspNetCoreResourceDirectory = "Resources";
            }
            else if (mWebSite)
            {
                mDataDirectory = mBaseDirectory + "\\App_Data";
                mCodeDirectory = mBaseDirectory + "\\App_Code";
                mMultiLangResxDirectory = mBaseDirectory + "\\App_GlobalResources";
                mNamedResxDirectoryRel = "App_GlobalResources";
                // A web site takes its name from the base folder rather than from FullName.
                mProjectName = Path.GetFileName(mBaseDirectory);
                mFileForNamedResources = "Resources.resx";

                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        {
                            break;
                        }

                    case enumProgrammingLanguage.clCSharp:
                        {
                            break;
                        }
                }
            }
            else if (mWindowsStoreApp)
            {
                mDataDirectory = mBaseDirectory;
                mCodeDirectory = mBaseDirectory;
                // Windows Store resources go in the Strings subfolder and use the .resw format.
                mMultiLangResxDirectory = mBaseDirectory + "\\Strings";
                mNamedResxDirectoryRel = "Strings";
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "Resources.resw";
            }
            else if (mSilverlightProject)
            {
                mDataDirectory = mBaseDirectory;
                mCodeDirectory = mBaseDirectory;
                mMultiLangResxDirectory = mBaseDirectory;
                // Silverlight keeps named resources directly in the base folder.
                mNamedResxDirectoryRel = "";
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "NamedResources.resx";

                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        {
                            break;
                        }

                    case enumProgrammingLanguage.clCSharp:
                        {
                            break;
                        }
                }
            }
            else if (mWPFProject)
            {
                mDataDirectory = mBaseDirectory;
                mCodeDirectory = mBaseDirectory;
                mMultiLangResxDirectory = mBaseDirectory;
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "Resources.resx";

                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                        {
                            mNamedResxDirectoryRel = "My Project";
                            break;
                        }

                    case enumProgrammingLanguage.clCSharp:
                        {
                            mNamedResxDirectoryRel = "Properties";
                            break;
                        }
                }
            }
            else
            {
                mDataDirectory = mBaseDirectory;
                mCodeDirectory = mBaseDirectory;
                mMultiLangResxDirectory = mBaseDirectory;
                mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
                mFileForNamedResources = "Resources.resx";

                switch (ProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                    {
                        mNamedResxDirectoryRel = "My Project";
                        break;
                    }

                    case enumProgrammingLanguage.clCSharp:
                    {
                        mNamedResxDirectoryRel = "Properties";
                        break;
                    }
                }
            }

            // Only a shared Windows Store project searches for a referrer, and the search runs
            // after all other state is set.
            if (mWindowsStoreSharedPrj)
            {
                Solution solution = _dte.Solution;

                foreach (Project child in solution.Projects)
                {
                    // The property is overwritten on each pass, so if no project references this
                    // one it ends null.
                    SharedProjectReferrer = ProjectUtil.CheckForReferenceToSharedProject(child, mProj);
                    if (null != SharedProjectReferrer)
                    {
                        // Just one referrer is OK.
                        break;
                    }
                }
            }
        }

        public override string ToString()
        {
            // Instances display by the derived project name.
            return mProjectName;
        }

        public void ReinitialiseProjectName()
        {
            // Re-derives the name from the current base directory or FullName, using the same
            // split between web sites and other projects as the constructor.
            ThreadHelper.ThrowIfNotOnUIThread("ProjectUtilBase.ReinitialiseProjectName");
            // Nessesary for website projects because the file is only a local copy
            if (WebSite)
            {
                // Example: base C:\Sites\Shop gives Shop.
                ProjectName = Path.GetFileNameWithoutExtension(mBaseDirectory);
            }
            else
            {
                ProjectName = Path.GetFileNameWithoutExtension(mProj.FullName);
            }
        }

        /// <summary>
        /// Returns the path unchanged when it is not under the base directory. The prefix test is
        /// case-sensitive. A path that only shares a name prefix with the base (a sibling folder) is
        /// also returned unchanged.
        /// </summary>
        public string GetRelativePath(string FullPath)
        {
            if (FullPath.StartsWith(mBaseDirectory))
            {
                // A base ending in a separator, such as a drive root C:\, already ends at a folder
                // boundary, so the remainder is returned directly.
                if (mBaseDirectory.EndsWith ("\\"))
                {
                    return FullPath.Substring(mBaseDirectory.Length);
                }
                else if (FullPath.Length == mBaseDirectory.Length)
                {
                    // The base directory itself maps to an empty string.
                    return "";
                }
                else if (FullPath[mBaseDirectory.Length] == '\\' || FullPath[mBaseDirectory.Length] == Path.DirectorySeparatorChar)
                {
                    // Example: base C:\P and C:\P\a\b.cs give a\b.cs; the separator after the base
                    // is dropped.
                    return FullPath.Substring(mBaseDirectory.Length + 1);
                }
                else
                {
                    return FullPath;
                }
            }
            else
            {
                return FullPath;
            }
        }

        public bool ContainsProjectItem(ProjectItem pit)
        {
            bool ret = false;
            try
            {
                // Membership is decided by comparing UniqueName of the item's containing project
                // with this project's; any exception, such as from an item with no containing
                // project, counts as not contained.
                ret = (pit.ContainingProject.UniqueName == Project.UniqueName);
            }
            catch (Exception)
            {
                ret = false;
            }
            return ret;
        }

        /// <summary>
        /// Writes a diagnostic dump of an evaluated MSBuild project to the log: its SDK, all
        /// evaluated items and properties, each item with its metadata, then the raw XML item
        /// groups and items. It only reads and changes no state.
        /// </summary>
        void LogMsBuildProject(Microsoft.Build.Evaluation.Project p)
        {
            LoggingService log = LoggingService.GetService();

            log.Log("SDK = " + p.Xml.Sdk);

            log.Log("*** AllEvaluatedItems ***");

            foreach (Microsoft.Build.Evaluation.ProjectItem item in p.AllEvaluatedItems)
            {
                // Items are logged with their unevaluated Include text, so wildcards and property
                // references appear as written in the file.
                log.Log(item.ItemType + ", " + item.UnevaluatedInclude);
            }

            log.Log("*** AllEvaluatedProperties ***");

            foreach (ProjectProperty property in p.AllEvaluatedProperties)
            {
                log.Log(property.Name + ", " + property.UnevaluatedValue);
            }

            log.Log("*** Items ***");

            foreach (Microsoft.Build.Evaluation.ProjectItem item in p.Items)
            {
                log.Log("  " + item.Xml.ElementName);
                foreach (ProjectMetadata meta in item.Metadata)
                {
                    // Raw and evaluated metadata values are logged side by side, which shows how
                    // MSBuild expanded each one.
                    log.Log("    " + meta.Name + ", UnevaluatedValue = " + meta.UnevaluatedValue + ", EvaluatedValue = " + meta.EvaluatedValue);
                }

            }

            log.Log("*** Xml.ItemGroups ***");

            // These sections list items as written in the XML, grouped by ItemGroup, independent
            // of evaluation.
            foreach (ProjectItemGroupElement itemGroup in p.Xml.ItemGroups)
            {
                log.Log("--- ItemGroup");

                foreach (ProjectItemElement item in itemGroup.Items)
                {
                    log.Log("------- " + item.ElementName);
                }
            }

            log.Log("*** Xml.Items ***");

            foreach (ProjectItemElement item in p.Xml.Items)
            {
                log.Log(item.ElementName + " Include=" + item.Include + " Remove=" + item.Remove );
            }
        }
    }
}
