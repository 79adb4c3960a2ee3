' Exposes the settings and state of a localization project as properties over private fields held
' elsewhere in the class. Most settings are written through to mProjectInfo with a named attribute
' setter, but only while mEditMode is off. Many setters also raise NotifyPropertyChanged for every
' property whose value they affect, so bound views refresh the dependent values too. Some
' read-only values are derived by combining project-type flags in a fixed order of precedence. A
' few getters load data lazily or query the hosting environment's project object, and return
' Nothing when that fails.
Imports System.IO
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Reflection
Imports MultiLangCommon
Imports EnvDTE
Imports MultiLangServices

Partial Class clsProject
    Implements INotifyPropertyChanged, IDisposable, IEditableObject

#Region "Data"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Reads the import list from the automation project object. Returns Nothing, instead of
    ''' throwing, both when mProj.Object is not a VSLangProj.VSProject and when reading Imports
    ''' raises any exception, so callers must check for Nothing.
    ''' </summary>
    Public ReadOnly Property ProjectImports As VSLangProj.Imports
        Get
            Dim VsLangProject As VSLangProj.VSProject

            VsLangProject = TryCast(mProj.Object, VSLangProj.VSProject)

            If VsLangProject Is Nothing Then
                Return Nothing
            End If

            Try
                Return VsLangProject.Imports
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Gets or sets a flag that indicates if a project is selected or not. Note that this flag is not persisted.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(value As Boolean)
            mSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Set only inside the class; nothing in this file changes it.
    ''' </summary>
    Public ReadOnly Property SmartDeviceProject() As Boolean
        Get
            Return mSmartDeviceProject
        End Get
    End Property

    Public ReadOnly Property TranslationStore() As ITranslationStore
        Get
            Return mTranslationStore
        End Get
    End Property

    Public ReadOnly Property ProjectInfo() As IProjectInfo
        Get
            Return mProjectInfo
        End Get
    End Property

    Public ReadOnly Property Languages() As MyCultureInfoCollection
        Get
            Return mLanguages
        End Get
    End Property

    ''' <summary>
    ''' Current original language
    ''' </summary>
    Public ReadOnly Property OriginalLanguage() As MyCultureInfo
        Get
            ' Loads the original language on first access by calling GetOriginalLanguage with
            ' False and a fresh Ref(Of Boolean) flag. The result is whatever that call leaves in
            ' mOriginalCulture, so it can still be Nothing.
            If mOriginalCulture Is Nothing Then
                GetOriginalLanguage(False, New Ref(Of Boolean)(False))
            End If
            Return mOriginalCulture
        End Get
    End Property

    ''' <summary>
    ''' A culture assigned through the setter takes precedence over the one derived from
    ''' mOriginalCulture. Reading back returns the assigned value even after mOriginalCulture
    ''' changes, until it is set to Nothing again.
    ''' </summary>
    Public Property OriginalCultureInfo As Globalization.CultureInfo
        Get
            If (mOriginalCultureInfo IsNot Nothing) Then
                Return mOriginalCultureInfo
            ElseIf (mOriginalCulture IsNot Nothing) Then
                Return mOriginalCulture.CultureInfo
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Globalization.CultureInfo)
            mOriginalCultureInfo = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the current original language
    ''' </summary>
    Public ReadOnly Property OriginalLanguageID() As Integer
        Get
            ' Unlike OriginalLanguage, this does not trigger the lazy lookup, so mOriginalCulture
            ' must already be loaded or the member access fails.
            Return mOriginalCulture.ProjLanguageId
        End Get
    End Property

    Public ReadOnly Property OriginalIetfTag() As String
        Get
            Return mOriginalIetfTag
        End Get
    End Property

    Public ReadOnly Property OriginalLanguageDefined() As Boolean
        Get
            ' True as soon as mOriginalIetfTag holds any non-empty text; the tag itself is not
            ' validated here.
            Return Not String.IsNullOrEmpty(mOriginalIetfTag)
        End Get
    End Property

    ''' <summary>
    ''' Project dirty flag
    ''' </summary>
    Public Property Dirty() As Boolean
        Get
            Return mDirty
        End Get
        Set(ByVal value As Boolean)
            ' Persists only on an actual change, and it does so even in edit mode, unlike most
            ' settings below. Setting the same value twice writes nothing.
            If mDirty <> value Then
                mDirty = value
                mProjectInfo.SetBooleanAttribute("Dirty", mDirty)
            End If
        End Set
    End Property

    Public Property MlHideCommentString() As String
        Get
            Return mMlHideString
        End Get
        Set(ByVal value As String)
            ' The comparison uses VB string semantics, so Nothing and an empty string count as
            ' equal and switching between them is not treated as a change.
            If value <> mMlHideString Then
                mMlHideString = value
                If Not mEditMode Then
                    mProjectInfo.SetStringAttribute("MlHideCommentString", mMlHideString)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    '''   This is a property used to access the Control Supported property without
    ''' setting the Project dirty flag.
    ''' </summary>
    Public Property SupportControls() As Boolean
        Get
            Return mSupportControls
        End Get
        Set(ByVal value As Boolean)
            If value <> mSupportControls Then
                mSupportControls = value
                ' Outside edit mode the new value is written immediately under the attribute name
                ' "SupportControls". Either way, listeners are told about the change.
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("SupportControls", mSupportControls)
                End If

                NotifyPropertyChanged("SupportControls")
            End If
        End Set
    End Property

    ''' <summary>
    '''   This is a property used to access the Source Code Supported property without
    ''' setting the Project dirty flag.
    ''' </summary>
    Public Property SupportSourceCode() As Boolean
        Get
            Return mSupportSourceCode
        End Get
        Set(ByVal value As Boolean)
            If value <> mSupportSourceCode Then
                mSupportSourceCode = value
                If Not mEditMode Then
                    ' The persisted attribute name "SupportSource" differs from the property name.
                    ' The notification, however, uses the property name "SupportSourceCode", which
                    ' is what binding needs.
                    mProjectInfo.SetBooleanAttribute("SupportSource", mSupportSourceCode)
                End If

                NotifyPropertyChanged("SupportSourceCode")
            End If
        End Set
    End Property

    Public Property AlwaysRescanControls() As Boolean
        Get
            Return mAlwaysRescanControls
        End Get
        Set(ByVal value As Boolean)
            If value <> mAlwaysRescanControls Then
                mAlwaysRescanControls = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("AlwaysRescanControls", mAlwaysRescanControls)
                End If
            End If
        End Set
    End Property

    Public Property AlwaysRescanSource() As Boolean
        Get
            Return mAlwaysRescanSource
        End Get
        Set(ByVal value As Boolean)
            If value <> mAlwaysRescanSource Then
                mAlwaysRescanSource = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("AlwaysRescanSource", mAlwaysRescanSource)
                End If
            End If
        End Set
    End Property

    Public Property AlternativeSupport() As Boolean
        Get
            Return mAlternativeSupport
        End Get
        Set(ByVal value As Boolean)
            ' GenerateMultilangResx and GenerateMultilangResxEnabled both read
            ' mAlternativeSupport, so they are announced too. Without this, bound controls would
            ' show stale values.
            If value <> mAlternativeSupport Then
                mAlternativeSupport = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("AlternativeSupport", mAlternativeSupport)
                End If

                NotifyPropertyChanged("AlternativeSupport")
                NotifyPropertyChanged("GenerateMultilangResx")
                NotifyPropertyChanged("GenerateMultilangResxEnabled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The inverse view of AlternativeSupport with no field of its own. Setting it routes through
    ''' AlternativeSupport, so persistence and notifications happen there.
    ''' </summary>
    Public Property NativeSupport() As Boolean
        Get
            Return Not mAlternativeSupport
        End Get
        Set(ByVal value As Boolean)
            AlternativeSupport = Not value
        End Set
    End Property

    Public Property RuntimeSwitching() As Boolean
        Get
            Return mRuntimeSwitching
        End Get
        Set(ByVal value As Boolean)
            ' Persists regardless of mEditMode, so this change takes effect in project info even
            ' during an edit session.
            If value <> mRuntimeSwitching Then
                mRuntimeSwitching = value
                mProjectInfo.SetBooleanAttribute("RuntimeSwitching", mRuntimeSwitching)
            End If
        End Set
    End Property

    ''' <summary>
    '''   Property ignored, no longer in use because when in Fxcop it is not enough to 
    ''' scan InitializeComponent functions.
    ''' </summary>
    Public Property ScanInitializeComponents() As Boolean
        Get
            Return False

        End Get
        Set(ByVal value As Boolean)
            If value <> mScanInitComp Then
                mScanInitComp = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("ScanInitializeComponents", mScanInitComp)
                End If
            End If
        End Set
    End Property

    Public Property MfcSatelliteDlls() As Boolean
        Get
            Return mMfcSatelliteDlls
        End Get
        Set(ByVal value As Boolean)
            If value <> mMfcSatelliteDlls Then
                mMfcSatelliteDlls = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("MfcSatelliteDlls", mMfcSatelliteDlls)
                End If

                NotifyPropertyChanged("MfcSatelliteDlls")
            End If
        End Set
    End Property

    Public Property GenerateMfcSatelliteDlls() As Boolean
        Get
            Return mGenerateMfcSatelliteDlls
        End Get
        Set(ByVal value As Boolean)
            If value <> mGenerateMfcSatelliteDlls Then
                mGenerateMfcSatelliteDlls = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("GenerateMfcSatelliteDlls", mGenerateMfcSatelliteDlls)
                End If

                NotifyPropertyChanged("GenerateMfcSatelliteDlls")
            End If
        End Set
    End Property

    Public Property MfcPerLanguageRcFile() As Boolean
        Get
            Return mMfcPerLanguageRcFile
        End Get
        Set(ByVal value As Boolean)
            If value <> mMfcPerLanguageRcFile Then
                mMfcPerLanguageRcFile = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("MfcPerLanguageRcFile", mMfcPerLanguageRcFile)
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Like RuntimeSwitching, this setting and the two after it are persisted on every real change,
    ''' whether or not an edit session is active.
    ''' </summary>
    Public Property UsesInfragistics() As Boolean
        Get
            Return mUsesInfragistics
        End Get
        Set(ByVal value As Boolean)
            If value <> mUsesInfragistics Then
                mUsesInfragistics = value
                mProjectInfo.SetBooleanAttribute("UsesInfragistics", mUsesInfragistics)
            End If
        End Set
    End Property

    Public Property UsesTelerik() As Boolean
        Get
            Return mUsesTelerik
        End Get
        Set(ByVal value As Boolean)
            If value <> mUsesTelerik Then
                mUsesTelerik = value
                mProjectInfo.SetBooleanAttribute("UsesTelerik", mUsesTelerik)
            End If
        End Set
    End Property

    Public Property UsesJavaScript() As Boolean
        Get
            Return mUsesJavaScript
        End Get
        Set(ByVal value As Boolean)
            If value <> mUsesJavaScript Then
                mUsesJavaScript = value
                mProjectInfo.SetBooleanAttribute("UsesJavaScript", mUsesJavaScript)
            End If
        End Set
    End Property

    Public Property ResxForOriginalLang() As Boolean
        Get
            Return mResxForOriginalLang
        End Get
        Set(ByVal value As Boolean)
            If value <> mResxForOriginalLang Then
                mResxForOriginalLang = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("ResxForOriginalLang", mResxForOriginalLang)
                End If

            End If
        End Set
    End Property

    Public Property MfcSatForOriginalLang() As Boolean
        Get
            Return mMfcSatForOriginalLang
        End Get
        Set(ByVal value As Boolean)
            If value <> mMfcSatForOriginalLang Then
                mMfcSatForOriginalLang = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("MfcSatForOriginalLang", mMfcSatForOriginalLang)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ResxForOriginalLangEnabled() As Boolean
        Get
            ' Enabled exactly when the project is treated as managed code. ManagedCode raises a
            ' change for this property when it flips.
            If mManagedCode Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The forced cases are tested in order and the stored flag is the last resort. Example: a WPF
    ''' project using MLString returns True at the second test even if it is unmanaged, while a
    ''' Windows Store app returns False at the first test even if it uses MLString.
    ''' </summary>
    Public Property GenerateMultilangResx() As Boolean
        Get
            If mWindowsStoreApp Then
                'Windows store app project do not use the extra string table
                Return False
            ElseIf mWPFProject AndAlso mSourceCodeSupport = enumSourceCodeSupport.MLString Then
                Return True
            ElseIf Not mManagedCode Then
                Return False
            ElseIf mAlternativeSupport Then
                Return True
            ElseIf mSourceCodeSupport = enumSourceCodeSupport.MLString Then
                Return True
            Else
                Return mGenerateMultilangResx
            End If
        End Get
        Set(ByVal value As Boolean)
            ' The setter changes only the stored fallback. When one of the forced cases applies,
            ' the getter keeps returning the forced value.
            If value <> mGenerateMultilangResx Then
                mGenerateMultilangResx = value
                If Not mEditMode Then
                    mProjectInfo.SetBooleanAttribute("GenerateMultilangResx", mGenerateMultilangResx)
                End If

                NotifyPropertyChanged("GenerateMultilangResx")
            End If
        End Set
    End Property

    ''' <summary>
    ''' False in the same cases where the getter above overrides the stored flag: WPF, unmanaged,
    ''' alternative support or MLString. Windows Store apps are not tested here.
    ''' </summary>
    Public ReadOnly Property GenerateMultilangResxEnabled() As Boolean
        Get
            If mWPFProject Then
                Return False
            ElseIf Not mManagedCode Then
                Return False
            ElseIf mAlternativeSupport Then
                Return False
            ElseIf mSourceCodeSupport = enumSourceCodeSupport.MLString Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property WebProject() As Boolean
        Get
            Return mWebProject
        End Get
    End Property

    Public ReadOnly Property WebSite() As Boolean
        Get
            Return mWebSite
        End Get
    End Property

    Public ReadOnly Property WebAppCommon() As Boolean
        Get
            Return mWebAppCommon
        End Get

    End Property

    Public ReadOnly Property WebApplication() As Boolean
        Get
            Return mWebApplication
        End Get
    End Property

    Public ReadOnly Property AspNetCore() As Boolean
        Get
            Return mAspNetCore
        End Get
    End Property

    Public Property WPFProject() As Boolean
        Get
            Return mWPFProject
        End Get
        Set(ByVal value As Boolean)
            ' Only ever switches the flag on. Assigning False is ignored, so once marked as WPF
            ' the project stays WPF for the life of this object.
            If value Then mWPFProject = True
        End Set
    End Property

    Public ReadOnly Property SilverlightProject() As Boolean
        Get
            Return mSilverlightProject
        End Get
    End Property

    Public ReadOnly Property WindowsStoreApp() As Boolean
        Get
            Return mWindowsStoreApp
        End Get
    End Property

    ''' <summary>
    ''' Used to separate classic WPF projects from Windows Store apps, which also carry the WPF flag
    ''' in some cases.
    ''' </summary>
    Public ReadOnly Property WPFProjectNotWinStore() As Boolean
        Get
            Return mWPFProject AndAlso Not mWindowsStoreApp
        End Get
    End Property

    Public Property WPFLocalizedResources() As Boolean
        Get
            Return mWPFLocalizedResources
        End Get
        Set(ByVal value As Boolean)
            mWPFLocalizedResources = value
        End Set
    End Property

    Public Property ManagedCode() As Boolean
        Get
            Return mManagedCode
        End Get
        Set(ByVal value As Boolean)
            ' Changing between managed and native handling is allowed only for C++/CLI projects.
            ' For every other project, assignments are silently ignored.
            If mCppCli Then
                If mManagedCode <> value Then
                    mManagedCode = value
                    If Not mEditMode Then
                        mProjectInfo.SetBooleanAttribute("HandleCppCliAsManaged", mManagedCode)
                    End If

                    ' The resx generation values and ResxForOriginalLangEnabled all depend on
                    ' mManagedCode, so they are announced alongside it.
                    NotifyPropertyChanged("ManagedCode")
                    NotifyPropertyChanged("GenerateMultilangResx")
                    NotifyPropertyChanged("GenerateMultilangResxEnabled")
                    NotifyPropertyChanged("ResxForOriginalLangEnabled")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The inverse view of ManagedCode. Setting it inherits the C++/CLI restriction and the
    ''' notifications of ManagedCode.
    ''' </summary>
    Public Property NativeCode() As Boolean
        Get
            Return Not mManagedCode
        End Get
        Set(ByVal value As Boolean)
            ManagedCode = Not value
        End Set
    End Property

    Public ReadOnly Property CppCli() As Boolean
        Get
            Return mCppCli
        End Get
    End Property

    Public ReadOnly Property ResourceDll() As Boolean
        Get
            Return mResourceDll
        End Get
    End Property


    Public ReadOnly Property WindowsForms() As Boolean
        Get
            ' Derived by elimination: managed code that is neither web nor WPF.
            Return mManagedCode AndAlso Not mWebProject AndAlso Not mWPFProject
        End Get
    End Property


    Public Property BaseDirectory() As String
        Get
            Return mBaseDirectory
        End Get
        Set(ByVal value As String)
            mBaseDirectory = value
        End Set
    End Property

    Public Property DataDirectory() As String
        Get
            Return mDataDirectory
        End Get
        Set(ByVal value As String)
            mDataDirectory = value
        End Set
    End Property

    Public Property CodeDirectory() As String
        Get
            Return mCodeDirectory
        End Get
        Set(ByVal value As String)
            mCodeDirectory = value
        End Set
    End Property

    Public Property GlobalResxDirectory() As String
        Get
            Return mGlobalResxDirectory
        End Get
        Set(ByVal value As String)
            mGlobalResxDirectory = value
        End Set
    End Property

    Public ReadOnly Property AspNetCoreResourceDirectory() As String
        Get
            Return mAspNetCoreResourceDirectory
        End Get
    End Property

    ''' <summary>
    '''   Absolute path to the directory where the named resources of
    ''' the project will be stored.
    ''' </summary>
    ''' <remarks>
    '''   In most cases it is a sub directory of the project, but it
    ''' maybe also point to a Solution Folder, which is physically
    ''' the base directory of the solution.
    ''' </remarks>
    Public ReadOnly Property NamedResxDirectoryAbs() As String
        Get
            ' Joins with a backslash when HasContent accepts the relative path. Example: base
            ' "C:\Proj" with relative "Res" gives "C:\Proj\Res". Otherwise the base directory
            ' itself is returned.
            If HasContent(mNamedResxDirectoryRel) Then
                Return mBaseDirectory & "\" & mNamedResxDirectoryRel
            Else
                Return mBaseDirectory
            End If
        End Get
    End Property

    ''' <summary>
    '''   Relative path to the directory where the named resources of
    ''' the project will be stored.
    ''' </summary>
    ''' <remarks>
    '''   Usually the direcotry is a sub directory of the project,
    ''' but it may also take the value '[base]' which means that
    ''' the named resources are generated in the base directory of
    ''' the solution as a global resource.
    ''' </remarks>
    Public ReadOnly Property NamedResxDirectoryRel() As String
        Get
            Return mNamedResxDirectoryRel
        End Get
    End Property

    Public Property ProjectName() As String
        Get
            Return mProjectName
        End Get
        Set(ByVal value As String)
            mProjectName = value
        End Set
    End Property

    Public ReadOnly Property ProjectType() As String
        Get
            ' The first matching flag wins. Example: a project flagged both web and WPF reports
            ' "Web", and an unmanaged project reports the MFC text only if none of the earlier
            ' flags is set.
            If mWebProject Then
                Return ("Web")
            ElseIf mSilverlightProject Then
                Return ("Silverlight")
            ElseIf mWPFProject Then
                Return ("WPF")
            ElseIf Not mManagedCode Then
                Return ("MFC/Unmanaged C++")
            Else
                Return ("Windows Forms")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Chooses the file name of the MlString module from the automation project kind GUID, compared
    ''' in upper case. Unknown kinds fall back to the C# file name.
    ''' </summary>
    Public ReadOnly Property MlStringModuleName() As String
        Get
            Dim ProjectKind As String
            Dim ItemPath As String
            Dim ComputerLanguage As String

            ProjectKind = mProj.Kind
            ItemPath = Nothing
            Select Case ProjectKind.ToUpper
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
                    ItemPath = "MlString.vb"

                Case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    ItemPath = "MlString.vb"

                Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
                    ItemPath = "MlString.cs"

                Case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    ItemPath = "MlString.cs"

                Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                    ' For this project kind the choice depends on ManagedCode: managed code gets
                    ' the header name, native code gets the .cpp name.
                    If mManagedCode Then
                        ItemPath = "MlString.h"
                    Else
                        ItemPath = "MlString.cpp"
                    End If

                ' For this kind the C# name is only the default. The loop below overrides it from
                ' the code language of the first item (resx files excluded) whose language GUID
                ' matches one of the two listed.
                Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                    ItemPath = "MlString.cs"

                    For Each NextItem As ProjectItem In New clsProjectItemArray(mProj, clsProjectItemArray.enumFilter.AllExceptResX)
                        ComputerLanguage = modCodeModel.ComputerLanguage(NextItem)
                        Select Case ComputerLanguage
                            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                                ItemPath = "MlString.vb"
                                ' Exit For stops at the first item with a recognised language.
                                ' Later items cannot change the choice, and items with other
                                ' languages are skipped.
                                Exit For

                            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                                ItemPath = "MlString.cs"
                                Exit For
                        End Select
                    Next

                Case Else
                    ItemPath = "MlString.cs"
            End Select

            Return (ItemPath)
        End Get
    End Property

    Public Property ProgrammingLanguage() As enumProgrammingLanguage
        Get
            Return mProgrammingLanguage
        End Get
        Set(ByVal value As enumProgrammingLanguage)
            mProgrammingLanguage = value
        End Set
    End Property


    Public ReadOnly Property SourceScanResults() As SourceScanResultsCache.SourceScanResultsDataTable
        Get
            ' Loads the cached source scan results on first access through GetSourceScanResults.
            ' The getter then relies on that call having filled mSourceResultsSet.
            If mSourceResultsSet Is Nothing Then
                GetSourceScanResults()
            End If

            Return mSourceResultsSet.SourceScanResults
        End Get
    End Property

    Public ReadOnly Property ControlsScanResults() As ControlsScanResultsCache.ControlsScanResultsDataTable
        Get
            ' Unlike SourceScanResults, there is no lazy load here, so callers get Nothing until
            ' the controls results set has been assigned elsewhere.
            If mControlsResultsSet Is Nothing Then
                Return Nothing
            Else
                Return mControlsResultsSet.ControlsScanResults
            End If
        End Get

    End Property

    Public ReadOnly Property ProjectStorage() As enumProjectStorage
        Get
            Return mProjectStorage
        End Get
    End Property

    ''' <summary>
    ''' the project's root namespace
    ''' </summary>
    Public ReadOnly Property RootNamespace() As String
        Get
            Dim ProjectProperty As [Property]
            Dim PropertyValueObj As String = Nothing

            ' Any failure, such as a project without this property, is swallowed and the getter
            ' returns Nothing. Callers must handle a missing root namespace.
            Try
                ProjectProperty = mProj.Properties.Item("RootNamespace")
                PropertyValueObj = CStr(ProjectProperty.Value)
            Catch ex As Exception
            End Try

            Return PropertyValueObj
        End Get
    End Property

    ''' <summary>
    ''' the project's assembly name
    ''' </summary>
    Public ReadOnly Property AssemblyName() As String
        Get
            Dim ProjectProperty As [Property]
            Dim PropertyValueObj As String = Nothing

            ' Works like RootNamespace: returns Nothing when the "AssemblyName" property cannot be
            ' read.
            Try
                ProjectProperty = mProj.Properties.Item("AssemblyName")
                PropertyValueObj = CStr(ProjectProperty.Value)
            Catch ex As Exception
            End Try

            Return PropertyValueObj
        End Get
    End Property


    ReadOnly Property ReallyShowEscapeSequences() As Boolean
        Get
            ' Visual Basic projects never show escape sequences. For other languages it follows
            ' the add-in setting and is True only when that setting is Literal.
            If mProgrammingLanguage = enumProgrammingLanguage.VisualBasic Then
                Return False
            Else
                Return AddInSettings.ShowEscapeSequences = MultiLangBase.DisplayEscapeSequences.Literal
            End If
        End Get
    End Property

    Public ReadOnly Property ResXUtil() As clsResXUtil
        Get
            Return mResXUtil
        End Get
    End Property

    Public ReadOnly Property RcUtil() As clsRcUtil
        Get
            Return mRcUtil
        End Get
    End Property

    Public ReadOnly Property FormsAndControls() As clsFormsAndControls
        Get
            Return mFacs
        End Get
    End Property

    Public Property RootNodeControls() As clsLanguageGridRow
        Get
            Return mRootNodeControls
        End Get
        Set(ByVal value As clsLanguageGridRow)
            mRootNodeControls = value
        End Set
    End Property

    Public Property RootNodeSource() As clsLanguageGridRow
        Get
            Return mRootNodeSource
        End Get
        Set(ByVal value As clsLanguageGridRow)
            mRootNodeSource = value
        End Set
    End Property

    Public Property RootNodeResources() As clsLanguageGridRow
        Get
            Return mRootNodeResources
        End Get
        Set(ByVal value As clsLanguageGridRow)
            mRootNodeResources = value
        End Set
    End Property

    Public ReadOnly Property ProjectInitState() As ProjectInitialisationState
        Get
            Return mProjectInitState
        End Get
    End Property


    Public ReadOnly Property TypeResolver() As ITypeResolutionService
        Get
            Return mTypeResolver
        End Get
    End Property


    ''' <summary>
    ''' Map of string resources, with type and name of resource
    ''' object as key.
    ''' </summary>
    Public ReadOnly Property NamespaceResourceMap() As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of String, ResourceString))
        Get
            Return mNSResMap
        End Get
    End Property

    Public Property SourceCodeSupport() As enumSourceCodeSupport
        Get
            ' Windows Store apps always report NamedResources, whatever is stored in
            ' mSourceCodeSupport.
            If mWindowsStoreApp Then
                Return enumSourceCodeSupport.NamedResources
            Else
                Return mSourceCodeSupport
            End If
        End Get
        Set(ByVal value As enumSourceCodeSupport)
            ' Coerces the requested mode before comparing. Windows Store apps are forced to
            ' NamedResources. NamedResources requested where it is not enabled is downgraded to
            ' MLString; for example, a C++ project asking for NamedResources ends up with
            ' MLString.
            If mWindowsStoreApp Then
                value = enumSourceCodeSupport.NamedResources
            ElseIf Not UseNamedResourcesEnabled AndAlso value = enumSourceCodeSupport.NamedResources Then
                value = enumSourceCodeSupport.MLString
            End If

            ' The comparison happens after coercion, so a request that coerces to the current
            ' value causes no persistence and no notifications.
            If mSourceCodeSupport <> value Then
                mSourceCodeSupport = value

                If Not mEditMode AndAlso Not mProjectInfo Is Nothing Then
                    'Only when projectinfo is initialized
                    mProjectInfo.SetIntegerAttribute("SourceCodeSupport", mSourceCodeSupport)
                End If

                ' Every property derived from the source code mode is announced, including the
                ' three Use flags and the resx generation values.
                NotifyPropertyChanged("SourceCodeSupport")
                NotifyPropertyChanged("UseMlString")
                NotifyPropertyChanged("UseNamedResources")
                NotifyPropertyChanged("UseLocalizer")
                NotifyPropertyChanged("GenerateMultilangResx")
                NotifyPropertyChanged("GenerateMultilangResxEnabled")
            End If

        End Set
    End Property

    Public ReadOnly Property UseNamedResourcesEnabled() As Boolean
        Get
            ' Named resources are offered only for Visual Basic and C# projects that are not
            ' Windows Store apps.
            If mWindowsStoreApp Then
                Return False
            End If

            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic, enumProgrammingLanguage.CSharp
                    Return True

                Case Else
                    Return False
            End Select

        End Get
    End Property


    Public ReadOnly Property UseMLStringEnabled() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The string localizer option is tied to ASP.NET Core projects only.
    ''' </summary>
    Public ReadOnly Property UseLocalizerEnabled() As Boolean
        Get
            Return mAspNetCore
        End Get
    End Property

    Public Property UseMlString() As Boolean
        Get
            Return SourceCodeSupport = enumSourceCodeSupport.MLString
        End Get
        Set(value As Boolean)
            ' Behaves like a radio button: assigning True selects the mode, assigning False does
            ' nothing, because clearing one option must come from selecting another. The same
            ' holds for UseNamedResources and UseLocalizer.
            If value Then
                SourceCodeSupport = enumSourceCodeSupport.MLString
            End If
        End Set
    End Property

    Public Property UseNamedResources() As Boolean
        Get
            ' Reads through the SourceCodeSupport property, not the field, so Windows Store apps
            ' report True here even when the stored mode differs.
            Return SourceCodeSupport = enumSourceCodeSupport.NamedResources
        End Get
        Set(ByVal value As Boolean)
            If value Then
                SourceCodeSupport = enumSourceCodeSupport.NamedResources
            End If
        End Set
    End Property

    Public Property UseLocalizer() As Boolean
        Get
            Return SourceCodeSupport = enumSourceCodeSupport.StringLocalizer
        End Get
        Set(ByVal value As Boolean)
            If value Then
                SourceCodeSupport = enumSourceCodeSupport.StringLocalizer
            End If
        End Set
    End Property

    Public Property FileForNamedResources() As String
        Get
            Return mFileForNamedResources
        End Get
        Set(ByVal value As String)
            mFileForNamedResources = value
        End Set
    End Property

    ''' <summary>
    '''   Describes how Html text should be localized when sourcecode localization is enabled
    ''' </summary>
    Public Property HtmlLocalization() As PlainHtmlLocalization
        Get
            Return mHtmlLocalization
        End Get
        Set(ByVal value As PlainHtmlLocalization)
            ' Persisted only outside edit mode and only once mProjectInfo exists, which lets this
            ' setter run before project info is initialised.
            If mHtmlLocalization <> value Then
                mHtmlLocalization = value

                If Not mEditMode AndAlso mProjectInfo IsNot Nothing Then
                    'Only when projectinfo is initialized
                    mProjectInfo.SetIntegerAttribute("HtmlLocalization", mHtmlLocalization)
                End If

                NotifyPropertyChanged("HtmlLocalization")
            End If
        End Set
    End Property

    Public Property HtmlTextUseAspLiteral() As Boolean
        Get
            Return mHtmlLocalization = PlainHtmlLocalization.AspLiteral
        End Get
        Set(ByVal value As Boolean)
            ' Two-state view of HtmlLocalization: True selects AspLiteral, and False selects
            ' GlobalResource.
            If value Then
                HtmlLocalization = PlainHtmlLocalization.AspLiteral
            Else
                HtmlLocalization = PlainHtmlLocalization.GlobalResource
            End If
        End Set
    End Property

    Public Property HtmlTextUseGlobalResource() As String
        Get
            Return mHtmlLocalization = PlainHtmlLocalization.GlobalResource
        End Get
        Set(ByVal value As String)
            If value Then
                HtmlLocalization = PlainHtmlLocalization.GlobalResource
            Else
                HtmlLocalization = PlainHtmlLocalization.AspLiteral
            End If
        End Set
    End Property

    Public Property NamespaceForNamedResources() As String
        Get
            Return mNamespaceForNamedResources
        End Get
        Set(ByVal value As String)
            mNamespaceForNamedResources = value
        End Set
    End Property

    ''' <summary>
    '''   The dictionary key to be used to identify the resource object where
    ''' a resource string shall be stored.
    ''' </summary>
    ''' <returns>":strings"
    ''' or the VB namespace to be used for named resources</returns>
    Public ReadOnly Property KeyForNamespaceForNamedResources() As String
        Get
            ' Windows Store apps always use the fixed key ":strings". Other projects use the
            ' configured namespace, which may be Nothing if it was never set.
            If mWindowsStoreApp Then
                Return ":strings"
            Else
                Return mNamespaceForNamedResources
            End If
        End Get
    End Property

    Public ReadOnly Property FuntionsInSourceFile() As System.Collections.Generic.Dictionary(Of String, clsFileCodeInfo)
        Get
            Return mFuntionsInSourceFile
        End Get
    End Property

    Public ReadOnly Property MetaData() As clsMetaData
        Get
            Return mMetaData
        End Get
    End Property

    ''' <summary>
    '''   This property holds the current highest ID used for a string resource
    ''' id generated in a XAML file or defined in the ML string table.
    ''' </summary>
    Public Property MaxMLIdForXaml() As Integer
        Get
            Return mMaxMLIdForXaml
        End Get
        Set(ByVal value As Integer)
            ' The field is updated even in edit mode; only the write to project info is skipped
            ' then.
            mMaxMLIdForXaml = value
            If Not mEditMode Then
                mProjectInfo.SetIntegerAttribute("MaxMLIdForXaml", mMaxMLIdForXaml)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading this property has side effects. Each read increments the counter and persists it at
    ''' once, ignoring edit mode. Example: with the maximum at 41, two reads return 42 and 43 and
    ''' leave 43 stored. Read it once per new ID.
    ''' </summary>
    Public ReadOnly Property NextMLIdForXaml() As Integer
        Get
            mMaxMLIdForXaml += 1
            mProjectInfo.SetIntegerAttribute("MaxMLIdForXaml", mMaxMLIdForXaml)
            Return mMaxMLIdForXaml
        End Get
    End Property

    Public ReadOnly Property DuplicateTrans_CI() As System.Collections.Generic.IEnumerable(Of Integer)
        Get
            Return mDuplicateTrans_CI
        End Get
    End Property

    Public ReadOnly Property DuplicateTrans_CS() As System.Collections.Generic.IEnumerable(Of Integer)
        Get
            Return mDuplicateTrans_CS
        End Get
    End Property

    Public ReadOnly Property DirtyAspCoreLanguages() As Wintellect.PowerCollections.MultiDictionary(Of String, String)
        Get
            Return mDirtyAspCoreLanguages
        End Get
    End Property

    Public ReadOnly Property DeletedAspCoreResources() As Wintellect.PowerCollections.MultiDictionary(Of String, String)
        Get
            Return mDeletedAspCoreResources
        End Get
    End Property

    ''' <summary>
    ''' Stores the ML support mode existing per class in Xaml files.
    ''' </summary>
    ''' <remarks>
    ''' Key is the full class name with namespace.
    ''' </remarks>
    Public ReadOnly Property SuppportModeInClass() As Dictionary(Of String, enumSourceCodeSupport)
        Get
            Return mSuppportModeInClass
        End Get
    End Property

    ''' <summary>
    ''' A multi-value index: one string ID can map to several grid rows.
    ''' </summary>
    Public ReadOnly Property StringIDIndex() As Wintellect.PowerCollections.MultiDictionary(Of Integer, clsLanguageGridRow)
        Get
            Return mStringIDIndex
        End Get
    End Property


    Public Property RescanControlsAction() As enumScanRestore
        Get
            Return mRescanControlsAction
        End Get
        Set(ByVal value As enumScanRestore)
            ' Assigning always notifies, even when the value is unchanged. All three Boolean views
            ' are announced because each one reads this value.
            mRescanControlsAction = value
            NotifyPropertyChanged("RescanControlsAction")
            NotifyPropertyChanged("RescanControlsAction_Rescan")
            NotifyPropertyChanged("RescanControlsAction_Restore")
            NotifyPropertyChanged("RescanControlsAction_NoAction")
        End Set
    End Property

    Public Property RescanSourceAction() As enumScanRestore
        Get
            Return mRescanSourceAction
        End Get
        Set(ByVal value As enumScanRestore)
            ' Mirrors RescanControlsAction for the source scan: every assignment notifies the
            ' action and its three Boolean views.
            mRescanSourceAction = value
            NotifyPropertyChanged("RescanSourceAction")
            NotifyPropertyChanged("RescanSourceAction_Rescan")
            NotifyPropertyChanged("RescanSourceAction_Restore")
            NotifyPropertyChanged("RescanSourceAction_NoAction")
        End Set
    End Property

    ''' <summary>
    ''' The Boolean views act like a radio group. True selects that action, while False is ignored
    ''' so that clearing the old option cannot leave the action undefined. The same pattern is
    ''' repeated in the five properties below.
    ''' </summary>
    Public Property RescanControlsAction_Rescan() As Boolean
        Get
            Return RescanControlsAction = enumScanRestore.Rescan
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanControlsAction = enumScanRestore.Rescan
            End If
        End Set
    End Property
    Public Property RescanControlsAction_Restore() As Boolean
        Get
            Return RescanControlsAction = enumScanRestore.Restore
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanControlsAction = enumScanRestore.Restore
            End If
        End Set
    End Property
    Public Property RescanControlsAction_NoAction() As Boolean
        Get
            Return RescanControlsAction = enumScanRestore.NoAction
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanControlsAction = enumScanRestore.NoAction
            End If
        End Set
    End Property
    Public Property RescanSourceAction_Rescan() As Boolean
        Get
            Return RescanSourceAction = enumScanRestore.Rescan
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanSourceAction = enumScanRestore.Rescan
            End If
        End Set
    End Property
    Public Property RescanSourceAction_Restore() As Boolean
        Get
            Return RescanSourceAction = enumScanRestore.Restore
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanSourceAction = enumScanRestore.Restore
            End If
        End Set
    End Property
    Public Property RescanSourceAction_NoAction() As Boolean
        Get
            Return RescanSourceAction = enumScanRestore.NoAction
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RescanSourceAction = enumScanRestore.NoAction
            End If
        End Set
    End Property

    Public ReadOnly Property RoslynProject() As Microsoft.CodeAnalysis.Project
        Get
            ' Finds the workspace project whose file path matches the automation project's file
            ' name, ignoring case. Returns Nothing when there is no match, so callers must check
            ' the result.
            Return VSWorkspace.CurrentSolution.Projects.FirstOrDefault(Function(x) x.FilePath.Equals(mProj.FileName, StringComparison.InvariantCultureIgnoreCase))
        End Get
    End Property

#End Region

End Class
