Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports EnvDTE80
Imports EnvDTE
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Globalization
Imports System.ComponentModel.Design
Imports VSLangProj
Imports VSLangProj80
Imports MultiLangCommon
Imports MultiLangServices

Partial Friend Class clsProject
    Implements System.ComponentModel.IEditableObject,
    System.ComponentModel.INotifyPropertyChanged,
    IDisposable
#Region "Private variables"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private mProj As EnvDTE.Project
    Private mSelected As Boolean
    Private mDirty As Boolean
    ''' <summary>
    ''' Whether the project is to be scanned for controls
    ''' </summary>
    Private mSupportControls As Boolean = True
    ''' <summary>
    ''' Whether the project should be scanned for source code
    ''' </summary>
    Private mSupportSourceCode As Boolean = True
    ''' <summary>
    ''' Whether controls are rescanned automatically if the project is selected (on searching or opening the localization window)
    ''' </summary>
    Private mAlwaysRescanControls As Boolean = True
    ''' <summary>
    ''' Whether source is rescanned automatically if the project is selected (on searching or opening the localization window)
    ''' </summary>
    Private mAlwaysRescanSource As Boolean = True
    ''' <summary>
    ''' Whether a project is really initialised on the first opening of the localization window (separate for Controls and Source)
    ''' </summary>
    Private mPerformInitialScan As Boolean = True
    ''' <summary>
    ''' Whether cancelling the (initial) file parse is possible
    ''' </summary>
    Private mAlternativeSupport As Boolean = False
    ''' <summary>
    ''' Whether localization is completed at runtime instead of compile time (Winforms, C#)
    ''' </summary>
    Private mRuntimeSwitching As Boolean = False
    ''' <summary>
    ''' Determines whether to scan InitializeComponent
    ''' </summary>
    Private mScanInitComp As Boolean = False
    Private mMfcSatelliteDlls As Boolean = False
    Private mMfcPerLanguageRcFile As Boolean = False
    Private mMfcSatForOriginalLang As Boolean = False
    Private mGenerateMfcSatelliteDlls As Boolean = False
    Private mResxForOriginalLang As Boolean = False
    Private mGenerateMultilangResx As Boolean = False
    ''' <summary>
    ''' -1 means no multilang Id has been assigned in this project yet.
    ''' </summary>
    Private mMaxMLIdForXaml As Integer = -1    'WPF/UWP: index of highest multilang assigned Id in this project
    Private mRescanControlsAction As enumScanRestore
    Private mRescanSourceAction As enumScanRestore
    ''' <summary>
    ''' Whether this is a web project
    ''' </summary>
    Private mWebProject As Boolean = False
    Private mWebAppCommon As Boolean = False
    ''' <summary>
    ''' Whether this project is a web site project
    ''' </summary>
    Private mWebSite As Boolean = False
    ''' <summary>
    ''' Whether this project is a web application project
    ''' </summary>
    Private mWebApplication As Boolean = False
    ''' <summary>
    ''' Whether this project is an ASP.NET Core project
    ''' </summary>
    Private mAspNetCore As Boolean = False
    Private mSmartDeviceProject As Boolean = False
    ''' <summary>
    ''' Whether this is a WPF project
    ''' </summary>
    Private mWPFProject As Boolean = False
    ''' <summary>
    ''' Determines whether the project is a Silverlight project
    ''' </summary>
    Private mSilverlightProject As Boolean = False
    ''' <summary>
    ''' Whether the project is a managed code project
    ''' </summary>
    Private mManagedCode As Boolean = True
    ''' <summary>
    ''' Whether the project is a managed C++ project
    ''' </summary>
    Private mCppCli As Boolean = False
    ''' <summary>
    ''' Whether this project targets the Windows Store
    ''' </summary>
    Private mWindowsStoreApp As Boolean = False
    Private mWindowsStoreSharedPrj As Boolean = False
    ''' <summary>
    ''' Only set for a Windows Store shared project, and only when another solution project
    ''' references it.
    ''' </summary>
    Private mSharedProjectReferrer As EnvDTE.Project = Nothing
    ''' <summary>
    ''' This default decides the C++ case when the project object or its first configuration is
    ''' Nothing. The project is then treated as managed, but not as C++/CLI.
    ''' </summary>
    Private mManagedOption As compileAsManagedOptions = compileAsManagedOptions.managedAssemblyPure
    ''' <summary>
    ''' Whether localized resources are generated for WPF, System.Windows.Resources.ResourceManager is supported instead of resx
    ''' </summary>
    Private mWPFLocalizedResources As Boolean = False
    ''' <summary>
    ''' Whether this is a resource-only dll
    ''' </summary>
    Private mResourceDll As Boolean = False
    ''' <summary>
    ''' Fully qualified (base) directory of the project
    ''' </summary>
    Private mBaseDirectory As String
    ''' <summary>
    ''' Fully qualified directory for data files
    ''' </summary>
    Private mDataDirectory As String
    ''' <summary>
    ''' Fully qualified directory where programming code is stored
    ''' </summary>
    Private mCodeDirectory As String
    ''' <summary>
    ''' Fully qualified directory of the 'global resources' folder in a web project
    ''' </summary>
    Private mGlobalResxDirectory As String
    ''' <summary>
    ''' Data directory relative to the project directory for 'named' resources file : App_GlobalResources, Properties, My Project, Strings
    ''' </summary>
    Private mNamedResxDirectoryRel As String
    ''' <summary>
    ''' Overwritten in the constructor according to the project type. Windows Store apps use
    ''' "Resources.resw" and Silverlight uses "NamedResources.resx".
    ''' </summary>
    Private mFileForNamedResources As String = "Resources.resx"
    Private mFocForNameResources As clsFormOrControl = Nothing

    Private mProjectName As String
    ''' <summary>
    ''' Determines whether this project is programmed in Visual Basic, C# or C++
    ''' </summary>
    Private mProgrammingLanguage As enumProgrammingLanguage = enumProgrammingLanguage.VisualBasic
    Private mUsesTelerik As Boolean = False
    Private mUsesInfragistics As Boolean = False
    Private mUsesJavaScript As Boolean = False
    Private mAspNetCoreStartupClass As String = ""
    Private mAspNetCoreResourceDirectory As String = ""
    Private mSourceResultsSet As SourceScanResultsCache = Nothing
    Private mSourceResultsMaxID As Integer
    Private mControlsResultsSet As ControlsScanResultsCache = Nothing
    Private mControlsResultsMaxID As Integer
    Private mHtmlResultsSet As HtmlScanResultsCache = Nothing
    Private mTranslationStore As ITranslationStore
    Private mProjectInfo As IProjectInfo
    Private mProjectStorage As enumProjectStorage
    ''' <summary>
    ''' List of CultureInfo's for the project
    ''' </summary>
    ''' <remarks>includes original language!</remarks>
    Private mLanguages As MyCultureInfoCollection
    ''' <summary>
    ''' IETF-tag for the application's original language : en-US, nl-NL, ...
    ''' </summary>
    Private mOriginalIetfTag As String = Nothing
    ''' <summary>
    ''' CultureInfo for the "Original Language" - the language used while programming
    ''' </summary>
    Private mOriginalCulture As MyCultureInfo = Nothing
    Private mOriginalCultureInfo As System.Globalization.CultureInfo = Nothing
    ''' <summary>
    ''' This string is use to flag string which should not be localized both in control names and string literal in code
    ''' </summary>
    Private mMlHideString As String = "MLHIDE"
    Private mResXUtil As clsResXUtil
    Private mRcUtil As clsRcUtil
    Private mTypeResolver As ITypeResolutionService
    Private mFacs As clsFormsAndControls
    Private mRootNodeControls As clsLanguageGridRow = Nothing
    Private mRootNodeSource As clsLanguageGridRow = Nothing
    Private mRootNodeResources As clsLanguageGridRow = Nothing
    Private mProjectInitState As ProjectInitialisationState = ProjectInitialisationState.NotInitialised
    Private mSilverlight_AppRes_ml_Present As Boolean = False
    Private mSilverlight_AppRes_rs_Present As Boolean = False

    ''' <summary>
    ''' Map (dictionary) with namespaces and related resource strings
    ''' </summary>
    Private mNSResMap As Dictionary(Of String, Dictionary(Of String, ResourceString)) = Nothing


    Private mSourceCodeSupport As enumSourceCodeSupport = enumSourceCodeSupport.MLString
    Private mHtmlLocalization As PlainHtmlLocalization

    Private mFuntionsInSourceFile As Dictionary(Of String, clsFileCodeInfo) = Nothing

    ''' <summary>
    ''' Namespace for the named resources (includes classname)
    ''' </summary>
    Private mNamespaceForNamedResources As String

    ''' <summary>
    ''' Using/imports for the named resources namespace variable 
    ''' </summary>
    Private mUsingForNamedResources As String

    ''' <summary>
    ''' Prefix in source code to access the named resources class
    ''' </summary>
    Private mPrefixForNamedResources As String
    Private mEditMode As Boolean = False

    Private mMetaData As clsMetaData = Nothing

    ''' <summary>
    ''' List of "Controls.Resx" id's with the same text but a different context
    ''' </summary>
    Private mDuplicateTrans_CI As IList(Of Integer)

    ''' <summary>
    ''' List of "Sources.Resx" id's with the same text
    ''' </summary>
    Private mDuplicateTrans_CS As IList(Of Integer)

    Public Property CheckNamedResources As Boolean
    ''' <summary>
    ''' ASP.NET Core languages with unsaved changes
    ''' </summary>
    Private mDirtyAspCoreLanguages As Wintellect.PowerCollections.MultiDictionary(Of String, String) = New Wintellect.PowerCollections.MultiDictionary(Of String, String)(False)
    ''' <summary>
    ''' Named resources that have been deleted (not from the resx, but from the exclude list)
    ''' </summary>
    Private mDeletedAspCoreResources As Wintellect.PowerCollections.MultiDictionary(Of String, String) = New Wintellect.PowerCollections.MultiDictionary(Of String, String)(False)

    Private mSuppportModeInClass As Dictionary(Of String, enumSourceCodeSupport) = New Dictionary(Of String, enumSourceCodeSupport)

    ''' <summary>
    ''' Maps a string Id to all grid rows that use it. A row is stored at most once per Id.
    ''' </summary>
    Private mStringIDIndex As Wintellect.PowerCollections.MultiDictionary(Of Integer, clsLanguageGridRow) = New Wintellect.PowerCollections.MultiDictionary(Of Integer, clsLanguageGridRow)(False)
#End Region

#Region "Public Properties"
    Public Property OldStyleXamlLocalization As Boolean = False
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Wraps one Visual Studio project and settles its type flags, language, directories and
    ''' named-resource settings. The order matters. The type flags come first because the base
    ''' directory fallback depends on mWebProject. The base directory and the language must both be
    ''' known before the per-type layout is chosen.
    ''' </summary>
    Public Sub New(ByVal prj As EnvDTE.Project)
        mProj = prj
        mSelected = False
        mLanguages = New MyCultureInfoCollection

        '**************************************************
        '* Determine default values for project variables *
        '**************************************************
        mBaseDirectory = ""
        mDataDirectory = ""
        mCodeDirectory = ""
        mGlobalResxDirectory = ""
        mNamedResxDirectoryRel = ""
        mProjectName = ""
        mAspNetCoreStartupClass = ""
        mAspNetCoreResourceDirectory = ""
        mSmartDeviceProject = False
        mWebProject = False
        mWebApplication = False
        mAspNetCore = False
        mWPFProject = False
        mSilverlightProject = False
        mWindowsStoreApp = False
        mWPFLocalizedResources = False

        '************************************
        '* Initialise access to update file *
        '************************************
        mResXUtil = New clsResXUtil(Me)
        mRcUtil = New clsRcUtil(Me)

        '****************************************
        '* Initialise access to form and controls
        '****************************************
        mFacs = New clsFormsAndControls(Me)

        '**************
        '* Smart Device
        '**************
        Dim projectKind = prj.Kind.ToUpper
        Dim SemiColonIndex = projectKind.IndexOf(";"c)
        If SemiColonIndex >= 0 Then projectKind = projectKind.Substring(0, SemiColonIndex)
        ' These are the two kinds the language selection below labels as Smart Device C# and Smart
        ' Device Vb.Net.
        If projectKind = "{20D4826A-C6FA-45DB-90F4-C717570B9F32}" OrElse projectKind = "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}" Then
            mSmartDeviceProject = True
        Else
            mSmartDeviceProject = False
        End If

        '******************************
        '* Extender names
        '******************************
        Dim projectTypeGuids As String
        Try
            ' Only the first extender name is examined. The length check guards index 0, and any
            ' failure while reading the extenders is swallowed, leaving the flags unchanged.
            If CType(prj.ExtenderNames, Array).Length > 0 Then
                If prj.ExtenderNames(0) = "SDEProjectExtender" Then
                    mSmartDeviceProject = True
                ElseIf prj.ExtenderNames(0) = "WPFProjectExtender" Then
                    mWPFProject = True
                ElseIf prj.ExtenderNames(0) = "SilverlightProject" Then
                    mWPFProject = True
                    mSilverlightProject = True
                End If
            End If
        Catch ex As Exception

        End Try

        '************************
        '* Check subproject types
        '************************
        projectTypeGuids = modVisualStudioSdkUtil.GetProjectTypeGuids(prj)
        If projectTypeGuids.Contains("{E24C65DC-7377-472B-9ABA-BC803B73C61A}") Then mWebProject = True : mWebSite = True
        ' These checks run in sequence and each later match overrides mWebSite. A project carrying
        ' several of these GUIDs ends up as a web application or ASP.NET Core project rather than
        ' a web site.
        If projectTypeGuids.Contains("{349C5851-65DF-11DA-9384-00065B846F21}") Then mWebProject = True : mWebAppCommon = True : mWebApplication = True : mWebSite = False
        If projectTypeGuids.Contains("{8BB2217D-0F2D-49D1-97BC-3654ED321F3B}") OrElse projectTypeGuids.Contains("{9A19103F-16F7-4668-BE54-9A1E7A4F7556}") Then
            mWebProject = True : mWebAppCommon = True : mAspNetCore = True : mWebSite = False
        End If
        Try
            ' This only matches a 2.x .NET Core target. For example, ".NETCoreApp,Version=v2.1"
            ' sets the ASP.NET Core flags and "v3.1" does not. If the property is missing, the
            ' exception is ignored and the flags keep the values from the GUID checks.
            If mProj.Properties.Item("TargetFrameworkMoniker").Value.ToString.Contains(".NETCoreApp,Version=v2.") Then
                mWebProject = True : mWebAppCommon = True : mAspNetCore = True : mWebSite = False
            End If
        Catch
        End Try
        ' Only the first matching GUID in this chain applies. Flags already set from the extender
        ' name above are never reset here, so a Silverlight extender keeps mWPFProject and
        ' mSilverlightProject True even when no GUID matches.
        If projectTypeGuids.Contains("{60DC8134-EBA5-43B8-BCC9-BB4BC16C2548}") Then
            mWPFProject = True
        ElseIf projectTypeGuids.Contains("{A1591282-1198-4647-A2B1-27E5FF5F6F3B}") Then
            mWPFProject = True
            mSilverlightProject = True
        ElseIf projectTypeGuids.Contains("{BC8A1FFA-BEE3-4634-8014-F334798102B3}") Then
            mWPFProject = True
            mWindowsStoreApp = True
        ElseIf projectTypeGuids.Contains("{D954291E-2A0B-460D-934E-DC6B0785DB48}") Then
            mWPFProject = True
            mWindowsStoreApp = True
            mWindowsStoreSharedPrj = True
        ElseIf projectTypeGuids.Contains("{A5A43C5B-DE2A-4C0C-9213-0A381AF9435A}") Then
            mWPFProject = True
            mWindowsStoreApp = True
            mWindowsStoreSharedPrj = False        'universal windows app
        End If

        '********************************************************************
        '* Determine whether the current project contains managed code *
        '********************************************************************
        mManagedCode = True      'Vb and C#

        If projectKind = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then
            '************************************************************************************************************
            '*** C++ project -> managed or native, possibly a resource-only dll                                     ***
            '************************************************************************************************************

            '*******************************
            '* Check for Resource-Only dll *
            '*******************************

            Dim vscpType = prj.Object
            ' Late-bound access under Option Strict Off. The configuration and linker lookups are
            ' each guarded against Nothing, and a missing piece simply leaves mManagedOption and
            ' mResourceDll at their defaults.
            If vscpType IsNot Nothing Then
                Dim vscpConfig = vscpType.Configurations.Item(1)       ' First configuration
                If vscpConfig IsNot Nothing Then
                    mManagedOption = vscpConfig.ManagedExtensions
                    Dim vscpLinker = vscpConfig.Tools.Item("VCLinkerTool")
                    If vscpLinker IsNot Nothing Then
                        If vscpLinker.ResourceOnlyDLL Then mResourceDll = True
                    End If
                End If
            End If
            '*****************************************************
            '* Determine whether the C++ code is managed          *
            '*****************************************************
            Select Case mManagedOption
                Case compileAsManagedOptions.managedNotSet   'Resource-only dll, native C++
                    mManagedCode = False
                    mCppCli = False
                Case compileAsManagedOptions.managedAssembly, compileAsManagedOptions.managedAssemblySafe 'Managed C++/CLI
                    mManagedCode = True
                    mCppCli = True
                Case compileAsManagedOptions.managedAssemblyPure 'Managed assembly in pure .NET IL code format
                    mManagedCode = True
                    mCppCli = False
                Case compileAsManagedOptions.managedAssemblyOldSyntax 'Managed assembly (/clr:oldSyntax)
                    mManagedCode = True
                    mCppCli = False
                Case Else
                    mManagedCode = True
                    mCppCli = False
            End Select

        End If

        ' A type resolver is only requested for managed code. For native C++ mTypeResolver stays
        ' Nothing.
        If mManagedCode Then
            mTypeResolver = modVisualStudioSdkUtil.GetTypeResolver(prj)
        End If

        '********************************************************************
        '* Determine the base directory of the current project *
        '********************************************************************
        Try
            mBaseDirectory = mProj.Properties.Item("FullPath").Value
            ' The trailing backslash is removed because every derived directory is built by
            ' appending "\name". For example, "C:\Src\App\" becomes "C:\Src\App", which gives
            ' "C:\Src\App\App_Data" rather than a doubled separator.
            If mBaseDirectory.EndsWith("\") Then
                mBaseDirectory = mBaseDirectory.Substring(0, mBaseDirectory.Length - 1)
            End If
        Catch ex As Exception
            'Failure (Smart Device project)
            mBaseDirectory = ""
        End Try
        If String.IsNullOrEmpty(mBaseDirectory) Then
            Dim uriName = mProj.FullName
            Dim uriResult As Uri = Nothing

            Dim isValid As Boolean = False
            ' The URI route is only tried for web projects. A URI whose host type is Basic is
            ' rejected, so only a project name with a real host takes the web branch and
            ' everything else falls through to the path rules below.
            If mWebProject Then
                isValid = Uri.TryCreate(uriName, UriKind.Absolute, uriResult)
                If isValid AndAlso uriResult.HostNameType = UriHostNameType.Basic Then
                    isValid = False
                End If
            End If
            If isValid Then        ' Web project
                Dim projectItem = mProj.ProjectItems.Item(1)
                ' The base directory is derived from the first project item. For a physical folder
                ' item, a second GetDirectoryName steps up one more level.
                mBaseDirectory = IO.Path.GetDirectoryName(projectItem.FileNames(0))
                If projectItem.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" Then      ' Physical folder
                    mBaseDirectory = IO.Path.GetDirectoryName(mBaseDirectory)
                End If
            ElseIf uriName.EndsWith("\") Then
                mBaseDirectory = uriName.Substring(0, uriName.Length - 1)
            ElseIf IO.Directory.Exists(uriName) Then
                mBaseDirectory = uriName
            Else
                mBaseDirectory = IO.Path.GetDirectoryName(uriName)
            End If
        End If


        '********************************************************************
        '* Determine the programming language used in the current project *
        '********************************************************************
        Select Case projectKind
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"   'Vb.Net
                mProgrammingLanguage = enumProgrammingLanguage.VisualBasic
            Case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"   'Smart Device Vb.Net
                mProgrammingLanguage = enumProgrammingLanguage.VisualBasic
            Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"   'C#
                mProgrammingLanguage = enumProgrammingLanguage.CSharp
            Case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"   'Smart Device C#
                mProgrammingLanguage = enumProgrammingLanguage.CSharp
            Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"   'C++
                mProgrammingLanguage = enumProgrammingLanguage.Cpp
            Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"   'Web site
                'Web Site projects can contain multiple languages, use the first code file found
                mProgrammingLanguage = enumProgrammingLanguage.CSharp
                ' The C# default stays when no code file has a recognised language. Otherwise the
                ' first recognised file decides, and later files are ignored.
                For Each el In New clsProjectItemArray(mProj, clsProjectItemArray.enumFilter.AllExceptResX)
                    Select Case modCodeModel.ComputerLanguage(el)
                        Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                            mProgrammingLanguage = enumProgrammingLanguage.VisualBasic
                            Exit For
                        Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                            mProgrammingLanguage = enumProgrammingLanguage.CSharp
                            Exit For
                    End Select
                Next
            ' Any kind not listed here, including the web application and ASP.NET Core kinds, is
            ' treated as C#.
            Case Else
                mProgrammingLanguage = enumProgrammingLanguage.CSharp
        End Select

        ' These are reset before the branches. A branch that does not assign them leaves them
        ' empty, which makes the prefix fall back to the full namespace below.
        mUsingForNamedResources = String.Empty
        mPrefixForNamedResources = String.Empty
        ' The branches are checked in a fixed order and only the first matching flag decides the
        ' layout. Silverlight and Windows Store projects also have mWPFProject set, so they must
        ' be tested before the WPF branch. A web application that also matched the ASP.NET Core
        ' checks gets the web application layout.
        If mWebApplication Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic 'Vb.Net
                    mNamedResxDirectoryRel = "My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.CSharp 'C#
                    mNamedResxDirectoryRel = "Properties"
                    ' With a root namespace of "Shop", this gives namespace
                    ' "Shop.Properties.Resources", using "Shop.Properties" and prefix "Resources".
                    ' The Visual Basic case sets no using, so its prefix later becomes
                    ' "My.Resources".
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    mUsingForNamedResources = RootNamespace & ".Properties"
                    mPrefixForNamedResources = "Resources"
            End Select
        ElseIf mAspNetCore Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory & "\App_Code"
            mGlobalResxDirectory = mBaseDirectory & "\App_GlobalResources"
            mNamedResxDirectoryRel = "App_GlobalResources"
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            mNamespaceForNamedResources = RootNamespace & ".App_GlobalResources.Resources"
            ' With no using, the prefix stays the full namespace, also through the empty-using
            ' rule below.
            mUsingForNamedResources = Nothing
            mPrefixForNamedResources = mNamespaceForNamedResources
            mAspNetCoreStartupClass = "Startup"
            mAspNetCoreResourceDirectory = "Resources"
        ElseIf mWebSite Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory & "\App_Code"
            mGlobalResxDirectory = mBaseDirectory & "\App_GlobalResources"
            mNamedResxDirectoryRel = "App_GlobalResources"
            ' A web site is named after its folder, not a project file. Because the trailing
            ' backslash was removed above, "C:\Sites\Shop" gives "Shop".
            mProjectName = IO.Path.GetFileName(mBaseDirectory)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic 'Vb.Net
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.CSharp 'C#
                    mNamespaceForNamedResources = "Resources.Resources"
                    mUsingForNamedResources = ""
                    mPrefixForNamedResources = "Resources.Resources"
            End Select
        ElseIf mWindowsStoreApp Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory & "\Strings"
            mNamedResxDirectoryRel = "Strings"
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resw"
            mNamespaceForNamedResources = ""
        ElseIf mSilverlightProject Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mNamedResxDirectoryRel = ""
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "NamedResources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic 'Vb.Net
                    mNamespaceForNamedResources = "NamedResources"
                Case enumProgrammingLanguage.CSharp 'C#
                    mNamespaceForNamedResources = RootNamespace & ".NamedResources"
            End Select
        ElseIf mWPFProject Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic 'Vb.Net
                    mNamedResxDirectoryRel = "My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.CSharp 'C#
                    mNamedResxDirectoryRel = "Properties"
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    mUsingForNamedResources = RootNamespace            'does not support Namespace.Properties
                    mPrefixForNamedResources = "Properties.Resources"
            End Select
        Else
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = IO.Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic 'Vb.Net
                    mNamedResxDirectoryRel = "My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.CSharp 'C#
                    mNamedResxDirectoryRel = "Properties"
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    mUsingForNamedResources = RootNamespace & ".Properties"
                    mPrefixForNamedResources = "Resources"
            End Select
        End If

        ' Rule: when there is no using/imports for the named resources, source code must reach
        ' them fully qualified, so the prefix becomes the whole namespace. For example, in a
        ' Visual Basic project the prefix is "My.Resources". In a Windows Store app the namespace
        ' is "", so the prefix is "" too.
        If String.IsNullOrEmpty(mUsingForNamedResources) Then
            mPrefixForNamedResources = mNamespaceForNamedResources
        End If

        ' The first solution project that references this shared project is kept as the referrer.
        ' If none does, mSharedProjectReferrer stays Nothing. The solution collection is 1-based.
        If mWindowsStoreSharedPrj Then        'Universal App
            For i = 1 To oDte.Solution.Projects.Count
                ' Solution entries that are not EnvDTE.Project objects are skipped before the
                ' reference check.
                If TypeOf oDte.Solution.Projects.Item(i) Is EnvDTE.Project Then
                    Dim app = oDte.Solution.Projects.Item(i)
                    mSharedProjectReferrer = CheckForReferenceToSharedProject(app, mProj)
                    If mSharedProjectReferrer IsNot Nothing Then Exit For
                End If
            Next
        End If

        Log("Project name {0}", mProjectName)
        Log("Smart Device Project        = {0}", mSmartDeviceProject)
        Log("Web project                 = {0}", mWebProject)
        Log("Web application             = {0}", mWebApplication)
        Log("ASP.NET Core                = {0}", mAspNetCore)
        Log("WPF Project                 = {0}", mWPFProject)
        Log("Silverlight                 = {0}", mSilverlightProject)
        Log("Windows Store App           = {0}", mWindowsStoreApp)
        Log("Windows Store Universal App = {0}", mWindowsStoreSharedPrj)
    End Sub

#End Region

#Region "IDispose"

    ''' <summary>
    ''' Each member is set to Nothing after disposal, so a repeated call does nothing further. The
    ''' project info and translation store are disposed only when they implement IDisposable. The
    ''' Visual Studio project in mProj is not released here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mProjectInfo IsNot Nothing Then
            Dim disp = TryCast(mProjectInfo, IDisposable)
            If disp IsNot Nothing Then disp.Dispose()
            mProjectInfo = Nothing
        End If
        If mTranslationStore IsNot Nothing Then
            Dim disp = TryCast(mTranslationStore, IDisposable)
            If disp IsNot Nothing Then disp.Dispose()
            mTranslationStore = Nothing
        End If
        If mSourceResultsSet IsNot Nothing Then
            mSourceResultsSet.Dispose() : mSourceResultsSet = Nothing
        End If
        If mControlsResultsSet IsNot Nothing Then
            mControlsResultsSet.Dispose() : mControlsResultsSet = Nothing
        End If
        If mHtmlResultsSet IsNot Nothing Then
            mHtmlResultsSet.Dispose() : mHtmlResultsSet = Nothing
        End If
        If mLanguages IsNot Nothing Then
            mLanguages.Dispose() : mLanguages = Nothing
        End If
        If mMetaData IsNot Nothing Then
            mMetaData.Dispose() : mMetaData = Nothing
        End If
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' The Visual Studio project
    ''' </summary>
    Public ReadOnly Property Project() As EnvDTE.Project
        Get
            Project = mProj
        End Get
    End Property

    Public ReadOnly Property VSProject As VSLangProj.VSProject
        Get
            ' Returns Nothing when the project's automation object is not a VSProject. Callers
            ' must check for Nothing.
            Return TryCast(mProj.Object, VSLangProj.VSProject)
        End Get
    End Property
    Public ReadOnly Property VSProject2 As VSLangProj80.VSProject2
        Get
            Return TryCast(mProj.Object, VSLangProj80.VSProject2)
        End Get
    End Property

#End Region


End Class
