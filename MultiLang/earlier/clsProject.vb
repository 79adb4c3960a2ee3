' Wraps one IDE automation project and works out, once in the constructor, what kind of project it
' is and where its localization files belong. The constructor reads the project kind, extender
' names and type GUIDs into a set of flags. For one project kind it also reads the first C++
' configuration to decide managed and resource-only settings. It then fixes the base directory and
' the programming language. Finally it picks directories and the names used for named resources
' for each project category. Option Strict Off allows the late-bound calls on the C++
' configuration objects, and Dispose releases the owned stores, caches, language list and
' metadata.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports VSLangProj2
Imports VSLangProj80
Imports Microsoft.VisualStudio.VCProjectEngine


Imports System.Collections.Generic
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Globalization

Imports Wintellect.PowerCollections

Partial Friend Class clsProject
    Implements IEditableObject
    Implements INotifyPropertyChanged
    Implements IDisposable

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The wrapped automation project, set by the constructor; every property below reads through
    ''' it.
    ''' </summary>
    Private mProj As Project

    Private mSelected As Boolean

    Private mDirty As Boolean

    Private mSupportControls As Boolean = True
    Private mSupportSourceCode As Boolean = True

    Private mAlwaysRescanControls As Boolean = True
    Private mAlwaysRescanSource As Boolean = True
    Private mPerformInitialScan As Boolean = True
    Private mAlternativeSupport As Boolean = False
    Private mRuntimeSwitching As Boolean = False

    Private mScanInitComp As Boolean = False
    Private mMfcSatelliteDlls As Boolean = False
    Private mMfcPerLanguageRcFile As Boolean = False
    Private mMfcSatForOriginalLang As Boolean = False
    Private mGenerateMfcSatelliteDlls As Boolean = False
    Private mResxForOriginalLang As Boolean = False
    Private mGenerateMultilangResx As Boolean = False
    Private mMaxMLIdForXaml As Integer = -1

    Private mRescanControlsAction As enumScanRestore
    Private mRescanSourceAction As enumScanRestore

    ''' <summary>
    ''' Classification flags filled in by the constructor; later checks only set them to True,
    ''' except mWebSite, which a later GUID check can clear.
    ''' </summary>
    Private mWebProject As Boolean = False
    Private mWebAppCommon As Boolean = False
    Private mWebSite As Boolean = False
    Private mWebApplication As Boolean = False
    Private mAspNetCore As Boolean = False
    Private mSmartDeviceProject As Boolean = False
    Private mWPFProject As Boolean = False
    Private mSilverlightProject As Boolean = False
    ''' <summary>
    ''' Starts True, and only the C++ branch of the constructor can set it to False.
    ''' </summary>
    Private mManagedCode As Boolean = True
    Private mCppCli As Boolean = False

    Private mWindowsStoreApp As Boolean = False
    Private mWindowsStoreSharedPrj As Boolean = False
    ''' <summary>
    ''' For a shared Store project, this holds the first solution project that
    ''' CheckForReferenceToSharedProject returns; otherwise it stays Nothing.
    ''' </summary>
    Private mSharedProjectReferrer As Project = Nothing

    ''' <summary>
    ''' Each member equals a vcManagedOptions value, so the late-bound ManagedExtensions value can
    ''' be cast straight into this enum; any other value falls to Case Else in the constructor.
    ''' </summary>
    Private Enum compileAsManagedOptions
        managedNotSet = vcManagedOptions.vcManagedOptions_vcManagedOptionsNotSet
        managedAssembly = vcManagedOptions.vcManagedOptions_vcManagedOptionsManagedAssembly
        managedAssemblySafe = vcManagedOptions.vcManagedOptions_vcManagedOptionsManagedAssemblySafe
        managedAssemblyPure = vcManagedOptions.vcManagedOptions_vcManagedOptionsManagedAssemblyPure
        managedAssemblyOldSyntax = vcManagedOptions.vcManagedOptions_vcManagedOptionsManagedOldSyntax
    End Enum

    ''' <summary>
    ''' If the C++ configuration cannot be read, this default keeps the project managed but not
    ''' C++/CLI; for non-C++ kinds it is never changed.
    ''' </summary>
    Private mManagedOption As compileAsManagedOptions = compileAsManagedOptions.managedAssemblyPure

    Private mWPFLocalizedResources As Boolean = False

    Private mResourceDll As Boolean = False

    ''' <summary>
    ''' These directories start empty and are set by the category block at the end of the
    ''' constructor.
    ''' </summary>
    Private mBaseDirectory As String
    Private mDataDirectory As String
    Private mCodeDirectory As String
    Private mGlobalResxDirectory As String
    Private mNamedResxDirectory As String

    Private mProjectName As String

    ''' <summary>
    ''' Every path through the constructor's language Select overwrites this default.
    ''' </summary>
    Private mProgrammingLanguage As enumProgrammingLanguage = enumProgrammingLanguage.clVisualBasic

    Private mUsesTelerik As Boolean = False
    Private mUsesInfragistics As Boolean = False
    Private mUsesJavaScript As Boolean = False


    Private mAspNetCoreStartupClass As String
    Private mAspNetCoreResourceDirectory As String

    Private mSourceResultsSet As SourceScanResultsCache = Nothing
    Private mSourceResultsMaxID As Integer

    Private mControlsResultsSet As ControlsScanResultsCache = Nothing
    Private mControlsResultsMaxID As Integer

    Private mHtmlResultsSet As HtmlScanResultsCache = Nothing

    Private mTranslationStore As ITranslationStore
    Private mProjectInfo As IProjectInfo

    Private mProjectStorage As enumProjectStorage


    Private mLanguages As MyCultureInfoCollection
    Private mOriginalIetfTag As String = Nothing
    Private mOriginalCulture As MyCultureInfo = Nothing
    Private mOriginalCultureInfo As CultureInfo = Nothing

    Private mMlHideString As String = "MLHIDE"

    Private mResXUtil As clsResXUtil
    Private mRcUtil As clsRcUtil
    Private mTypeResolver As System.ComponentModel.Design.ITypeResolutionService
    Private mFacs As clsFormsAndControls

    Private mRootNodeControls As clsLanguageGridRow = Nothing
    Private mRootNodeSource As clsLanguageGridRow = Nothing
    Private mRootNodeResources As clsLanguageGridRow = Nothing

    ''' <summary>
    ''' NotInitialised is 0, so a field left at its default value reads as not initialised.
    ''' </summary>
    Private Enum ProjectInitialisationState
        NotInitialised = 0
        Initialising
        Initialised
    End Enum
    Private mProjectInitState As ProjectInitialisationState = ProjectInitialisationState.NotInitialised

    Private mSilverlight_AppRes_ml_Present As Boolean = False
    Private mSilverlight_AppRes_rs_Present As Boolean = False

    Private mNSResMap As Dictionary(Of String, Dictionary(Of String, clsResourceString)) = Nothing
    Private mSourceCodeSupport As enumSourceCodeSupport = enumSourceCodeSupport.MLString

    Private mHtmlLocalization As clsAddInSettings.PlainHtmlLocalization

    ''' <summary>
    ''' The constructor overwrites this per category; Store apps get a .resw file and Silverlight
    ''' gets a different file name.
    ''' </summary>
    Private mFileForNamedResources As String = "Resources.resx"
    Private mFuntionsInSourceFile As Dictionary(Of String, clsFileCodeInfo) = Nothing

    Private mNamespaceForNamedResources As String

    Private mUsingForNamedResources As String
    Private mPrefixForNamedResources As String

    Private mEditMode As Boolean = False
    Private mMetaData As clsMetaData = Nothing

    Private mDuplicateTrans_CI As IList(Of Integer)
    Private mDuplicateTrans_CS As IList(Of Integer)

    Public Property CheckNamedResources As Boolean

    ''' <summary>
    ''' The False argument makes each key hold a given value at most once.
    ''' </summary>
    Private mDirtyAspCoreLanguages As New MultiDictionary(Of String, String)(False)
    Private mDeletedAspCoreResources As New MultiDictionary(Of String, String)(False)

    Private mSuppportModeInClass As New Dictionary(Of String, enumSourceCodeSupport)
    ''' <summary>
    ''' Maps an integer ID to the grid rows that carry it; one ID can map to several rows.
    ''' </summary>
    Private mStringIDIndex As New MultiDictionary(Of Integer, clsLanguageGridRow)(False)

    Public Property OldStyleXamlLocalization As Boolean = False

    ''' <summary>
    ''' The order of steps matters. The classification flags must exist before the base directory
    ''' fallback, which tests mWebProject. The language must be known before the category block, and
    ''' the category block must run before the prefix fallback.
    ''' </summary>
    Public Sub New(ByVal prj As Project)
        mProj = prj
        mSelected = False
        mLanguages = New MyCultureInfoCollection()
        mBaseDirectory = ""
        mDataDirectory = ""
        mCodeDirectory = ""
        mGlobalResxDirectory = ""
        mNamedResxDirectory = ""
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
        ' The helpers receive Me while every classification flag is still at its default value.
        mResXUtil = New clsResXUtil(Me)
        mRcUtil = New clsRcUtil(Me)
        mFacs = New clsFormsAndControls(Me)

        ' Upper-cases the kind and keeps only the text before the first semicolon, so "{ab};{cd}"
        ' becomes "{AB}". That matches the upper-case literals, which are compared
        ' case-sensitively.
        Dim kind As String = prj.Kind.ToUpper()
        Dim pos As Integer = kind.IndexOf(";"c)
        If pos >= 0 Then
            kind = kind.Substring(0, pos)
        End If

        ' These two kinds mark a device project, and the language Select later maps them to Visual
        ' Basic and C# respectively.
        If kind = "{20D4826A-C6FA-45DB-90F4-C717570B9F32}" OrElse kind = "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}" Then
            mSmartDeviceProject = True
        Else
            mSmartDeviceProject = False
        End If

        Dim typeGuids As String
        ' Only the first extender name is checked. Any exception, for example from a project that
        ' does not support ExtenderNames, is swallowed and leaves the flags as they were.
        Try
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

        ' Contains is used on the whole type GUID string, so several checks can match. For
        ' example, a string with both of the first two GUIDs ends with mWebSite False and
        ' mWebApplication True.
        typeGuids = modVisualStudioSdkUtil.GetProjectTypeGuids(prj)
        If typeGuids.Contains("{E24C65DC-7377-472B-9ABA-BC803B73C61A}") Then
            mWebProject = True
            mWebSite = True
        End If
        If typeGuids.Contains("{349C5851-65DF-11DA-9384-00065B846F21}") Then
            mWebProject = True
            mWebAppCommon = True
            mWebApplication = True
            mWebSite = False
        End If
        ' mWebApplication is not cleared here, so a project matching both this and the previous
        ' check has both flags set, and the category block below takes the web application branch.
        If typeGuids.Contains("{8BB2217D-0F2D-49D1-97BC-3654ED321F3B}") OrElse typeGuids.Contains("{9A19103F-16F7-4668-BE54-9A1E7A4F7556}") Then
            mWebProject = True
            mWebAppCommon = True
            mAspNetCore = True
            mWebSite = False
        End If

        ' Only the first matching GUID in this ElseIf chain applies, and it only sets flags to
        ' True, so WPF flags set from extender names survive.
        If typeGuids.Contains("{60DC8134-EBA5-43B8-BCC9-BB4BC16C2548}") Then
            mWPFProject = True
        ElseIf typeGuids.Contains("{A1591282-1198-4647-A2B1-27E5FF5F6F3B}") Then
            mWPFProject = True
            mSilverlightProject = True
        ElseIf typeGuids.Contains("{BC8A1FFA-BEE3-4634-8014-F334798102B3}") Then
            mWPFProject = True
            mWindowsStoreApp = True
        ElseIf typeGuids.Contains("{D954291E-2A0B-460D-934E-DC6B0785DB48}") Then
            mWPFProject = True
            mWindowsStoreApp = True
            mWindowsStoreSharedPrj = True
        ElseIf typeGuids.Contains("{A5A43C5B-DE2A-4C0C-9213-0A381AF9435A}") Then
            mWPFProject = True
            mWindowsStoreApp = True
            mWindowsStoreSharedPrj = False
        End If

        mManagedCode = True
        ' Only this kind reaches the late-bound C++ calls. They are not wrapped in Try, so an
        ' exception from them propagates out of the constructor.
        If kind = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then
            Dim vcProj As Object = prj.Object
            If vcProj IsNot Nothing Then
                ' The configuration collection is indexed from 1; only the first configuration
                ' decides the managed option and resource-only status for the whole project.
                Dim config As Object = vcProj.Configurations.Item(1)
                If config IsNot Nothing Then
                    mManagedOption = CType(config.ManagedExtensions, compileAsManagedOptions)
                    Dim linkerTool As Object = config.Tools.Item("VCLinkerTool")
                    ' CBool converts the late-bound ResourceOnlyDLL value; a missing linker tool
                    ' leaves mResourceDll False.
                    If linkerTool IsNot Nothing AndAlso CBool(linkerTool.ResourceOnlyDLL) Then
                        mResourceDll = True
                    End If
                End If
            End If

            ' NotSet means native code. Assembly and Safe mean managed C++/CLI. Pure, OldSyntax
            ' and any unknown value mean managed but not C++/CLI.
            Select Case mManagedOption
                Case compileAsManagedOptions.managedNotSet
                    mManagedCode = False
                    mCppCli = False
                Case compileAsManagedOptions.managedAssembly, compileAsManagedOptions.managedAssemblySafe
                    mManagedCode = True
                    mCppCli = True
                Case compileAsManagedOptions.managedAssemblyPure
                    mManagedCode = True
                    mCppCli = False
                Case compileAsManagedOptions.managedAssemblyOldSyntax
                    mManagedCode = True
                    mCppCli = False
                Case Else
                    mManagedCode = True
                    mCppCli = False
            End Select
        End If

        ' Native C++ projects never get a type resolver, so mTypeResolver stays Nothing for them.
        If mManagedCode Then
            mTypeResolver = modVisualStudioSdkUtil.GetTypeResolver(prj)
        End If

        Try
            ' Reads the FullPath property and trims one trailing backslash, so "X:\Src\App\"
            ' becomes "X:\Src\App".
            mBaseDirectory = CStr(mProj.Properties.Item("FullPath").Value)
            If mBaseDirectory.EndsWith("\") Then
                mBaseDirectory = mBaseDirectory.Substring(0, mBaseDirectory.Length - 1)
            End If
        Catch ex As Exception
            mBaseDirectory = ""
        End Try

        If String.IsNullOrEmpty(mBaseDirectory) Then
            Dim fullName As String = mProj.FullName
            Dim projectUri As Uri = Nothing
            Dim isUri As Boolean = False
            ' Only web projects are tested as URIs. A local path parses as a file URI with a Basic
            ' host type, so it is treated as a plain path instead.
            If mWebProject Then
                isUri = Uri.TryCreate(fullName, UriKind.Absolute, projectUri)
                If isUri AndAlso projectUri.HostNameType = UriHostNameType.Basic Then
                    isUri = False
                End If
            End If
            If isUri Then
                ' For a URI-named web project, the base directory comes from the first project
                ' item's file. It goes up one more level when that item has the compared kind.
                Dim firstItem As ProjectItem = mProj.ProjectItems.Item(1)
                mBaseDirectory = Path.GetDirectoryName(firstItem.FileNames(0))
                If firstItem.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" Then
                    mBaseDirectory = Path.GetDirectoryName(mBaseDirectory)
                End If
            ElseIf fullName.EndsWith("\") Then
                mBaseDirectory = fullName.Substring(0, fullName.Length - 1)
            ElseIf Directory.Exists(fullName) Then
                mBaseDirectory = fullName
            Else
                mBaseDirectory = Path.GetDirectoryName(fullName)
            End If
        End If

        ' Kinds not listed fall to Case Else and are treated as C#.
        Select Case kind
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
                mProgrammingLanguage = enumProgrammingLanguage.clVisualBasic
            Case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                mProgrammingLanguage = enumProgrammingLanguage.clVisualBasic
            Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
                mProgrammingLanguage = enumProgrammingLanguage.clCSharp
            Case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                mProgrammingLanguage = enumProgrammingLanguage.clCSharp
            Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                mProgrammingLanguage = enumProgrammingLanguage.clCpp
            Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                mProgrammingLanguage = enumProgrammingLanguage.clCSharp
                ' For this kind the language starts as C#. The first item, excluding ResX files,
                ' whose code-model language matches one of the two GUIDs decides it. If no item
                ' matches, C# remains.
                For Each item As ProjectItem In New clsProjectItemArray(mProj, clsProjectItemArray.enumFilter.AllExceptResX)
                    Select Case modCodeModel.ComputerLanguage(item)
                        Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                            mProgrammingLanguage = enumProgrammingLanguage.clVisualBasic
                            Exit For
                        Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                            mProgrammingLanguage = enumProgrammingLanguage.clCSharp
                            Exit For
                    End Select
                Next
            Case Else
                mProgrammingLanguage = enumProgrammingLanguage.clCSharp
        End Select

        ' Both start empty so that branches or languages that do not set them leave the using
        ' value empty, and the prefix fallback below applies.
        mUsingForNamedResources = String.Empty
        mPrefixForNamedResources = String.Empty

        ' Branch order sets precedence. Silverlight and Store apps also have mWPFProject set, so
        ' their branches must come before the WPF branch, or they would get WPF paths and names.
        If mWebApplication Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            ' For C++, neither case matches, so the named resx directory stays empty and the
            ' namespace stays unassigned.
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    mNamedResxDirectory = mBaseDirectory & "\My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.clCSharp
                    mNamedResxDirectory = mBaseDirectory & "\Properties"
                    ' With root namespace "App", the namespace is "App.Properties.Resources", the
                    ' using value is "App.Properties" and the prefix is "Resources".
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    mUsingForNamedResources = RootNamespace & ".Properties"
                    mPrefixForNamedResources = "Resources"
            End Select
        ElseIf mAspNetCore Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory & "\App_Code"
            mGlobalResxDirectory = mBaseDirectory & "\App_GlobalResources"
            mNamedResxDirectory = mGlobalResxDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            mNamespaceForNamedResources = RootNamespace & ".App_GlobalResources.Resources"
            ' A Nothing using value also triggers the fallback below, which gives the same prefix
            ' as the next line.
            mUsingForNamedResources = Nothing
            mPrefixForNamedResources = mNamespaceForNamedResources
            mAspNetCoreStartupClass = "Startup"
            mAspNetCoreResourceDirectory = "Resources"
        ElseIf mWebSite Then
            mDataDirectory = mBaseDirectory & "\App_Data"
            mCodeDirectory = mBaseDirectory & "\App_Code"
            mGlobalResxDirectory = mBaseDirectory & "\App_GlobalResources"
            mNamedResxDirectory = mGlobalResxDirectory
            ' A web site takes its name from its folder rather than from the FullName file name.
            mProjectName = Path.GetFileName(mBaseDirectory)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.clCSharp
                    mNamespaceForNamedResources = "Resources.Resources"
                    ' An empty using value sends this branch through the fallback below, which
                    ' copies the namespace into the prefix again.
                    mUsingForNamedResources = ""
                    mPrefixForNamedResources = "Resources.Resources"
            End Select
        ElseIf mWindowsStoreApp Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory & "\Strings"
            mNamedResxDirectory = mGlobalResxDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resw"
            ' Store apps use the Strings folder and an empty namespace; the fallback then gives
            ' the prefix the same empty value.
            mNamespaceForNamedResources = ""
        ElseIf mSilverlightProject Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mNamedResxDirectory = mGlobalResxDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "NamedResources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    mNamespaceForNamedResources = "NamedResources"
                Case enumProgrammingLanguage.clCSharp
                    mNamespaceForNamedResources = RootNamespace & ".NamedResources"
            End Select
        ElseIf mWPFProject Then
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    mNamedResxDirectory = mBaseDirectory & "\My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.clCSharp
                    mNamedResxDirectory = mBaseDirectory & "\Properties"
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    ' Unlike the default branch, WPF C# uses the bare root namespace as the using
                    ' value with the prefix "Properties.Resources".
                    mUsingForNamedResources = RootNamespace
                    mPrefixForNamedResources = "Properties.Resources"
            End Select
        Else
            mDataDirectory = mBaseDirectory
            mCodeDirectory = mBaseDirectory
            mGlobalResxDirectory = mBaseDirectory
            mProjectName = Path.GetFileNameWithoutExtension(mProj.FullName)
            mFileForNamedResources = "Resources.resx"
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    mNamedResxDirectory = mBaseDirectory & "\My Project"
                    mNamespaceForNamedResources = "My.Resources"
                Case enumProgrammingLanguage.clCSharp
                    mNamedResxDirectory = mBaseDirectory & "\Properties"
                    mNamespaceForNamedResources = RootNamespace & ".Properties.Resources"
                    mUsingForNamedResources = RootNamespace & ".Properties"
                    mPrefixForNamedResources = "Resources"
            End Select
        End If

        ' Without a using value the prefix becomes the full namespace. For example, the Visual
        ' Basic branches leave the using value empty, so the prefix becomes "My.Resources".
        If String.IsNullOrEmpty(mUsingForNamedResources) Then
            mPrefixForNamedResources = mNamespaceForNamedResources
        End If

        If mWindowsStoreSharedPrj Then
            ' Walks the solution's projects from index 1 and skips entries that are not Project.
            ' It stops at the first project that CheckForReferenceToSharedProject reports as
            ' referring to this one.
            For i As Integer = 1 To modGlobal.oDte.Solution.Projects.Count
                If TypeOf modGlobal.oDte.Solution.Projects.Item(i) Is Project Then
                    Dim otherProject As Project = modGlobal.oDte.Solution.Projects.Item(i)
                    mSharedProjectReferrer = CheckForReferenceToSharedProject(otherProject, mProj)
                    If mSharedProjectReferrer IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        End If

        ' Logs the name and the classification flags once per construction.
        modGlobal.Log("Project name {0}", mProjectName)
        modGlobal.Log("Smart Device Project        = {0}", mSmartDeviceProject)
        modGlobal.Log("Web project                 = {0}", mWebProject)
        modGlobal.Log("Web application             = {0}", mWebApplication)
        modGlobal.Log("ASP.NET Core                = {0}", mAspNetCore)
        modGlobal.Log("WPF Project                 = {0}", mWPFProject)
        modGlobal.Log("Silverlight                 = {0}", mSilverlightProject)
        modGlobal.Log("Windows Store App           = {0}", mWindowsStoreApp)
        modGlobal.Log("Windows Store Universal App = {0}", mWindowsStoreSharedPrj)
    End Sub

    ''' <summary>
    ''' The project info and translation store are released only if they implement IDisposable. Each
    ''' field is set to Nothing after release, so a second Dispose call finds nothing to do.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mProjectInfo IsNot Nothing Then
            Dim disposableInfo As IDisposable = TryCast(mProjectInfo, IDisposable)
            If disposableInfo IsNot Nothing Then
                disposableInfo.Dispose()
            End If
            mProjectInfo = Nothing
        End If
        If mTranslationStore IsNot Nothing Then
            Dim disposableStore As IDisposable = TryCast(mTranslationStore, IDisposable)
            If disposableStore IsNot Nothing Then
                disposableStore.Dispose()
            End If
            mTranslationStore = Nothing
        End If
        If mSourceResultsSet IsNot Nothing Then
            mSourceResultsSet.Dispose()
            mSourceResultsSet = Nothing
        End If
        If mControlsResultsSet IsNot Nothing Then
            mControlsResultsSet.Dispose()
            mControlsResultsSet = Nothing
        End If
        If mHtmlResultsSet IsNot Nothing Then
            mHtmlResultsSet.Dispose()
            mHtmlResultsSet = Nothing
        End If
        If mLanguages IsNot Nothing Then
            mLanguages.Dispose()
            mLanguages = Nothing
        End If
        If mMetaData IsNot Nothing Then
            mMetaData.Dispose()
            mMetaData = Nothing
        End If
    End Sub

    Public ReadOnly Property Project As Project
        Get
            Return mProj
        End Get
    End Property

    ''' <summary>
    ''' TryCast gives Nothing when the project's automation object is not a VSProject.
    ''' </summary>
    Public ReadOnly Property VSProject As VSLangProj.VSProject
        Get
            Return TryCast(mProj.Object, VSLangProj.VSProject)
        End Get
    End Property

    Public ReadOnly Property VSProject2 As VSLangProj80.VSProject2
        Get
            Return TryCast(mProj.Object, VSLangProj80.VSProject2)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing both when the project is not a VSProject and when reading Imports throws.
    ''' </summary>
    Public ReadOnly Property ProjectImports As VSLangProj.Imports
        Get
            Dim vsProj As VSLangProj.VSProject = TryCast(mProj.Object, VSLangProj.VSProject)
            If vsProj Is Nothing Then
                Return Nothing
            Else
                Dim projImports As VSLangProj.Imports
                Try
                    projImports = vsProj.Imports
                Catch ex As Exception
                    projImports = Nothing
                End Try
                Return projImports
            End If
        End Get
    End Property

    Public Property Selected As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            mSelected = value
        End Set
    End Property

    Public ReadOnly Property SmartDeviceProject As Boolean
        Get
            Return mSmartDeviceProject
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property TranslationStore As ITranslationStore
        Get
            Return mTranslationStore
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property ProjectInfo As IProjectInfo
        Get
            Return mProjectInfo
        End Get
    End Property

    ''' <summary>
    ''' Created in the constructor and set to Nothing by Dispose.
    ''' </summary>
    Public ReadOnly Property Languages As MyCultureInfoCollection
        Get
            Return mLanguages
        End Get
    End Property
End Class
