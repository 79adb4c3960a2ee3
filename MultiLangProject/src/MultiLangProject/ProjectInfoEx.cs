/*
 * Keeps one Visual Studio project's localization settings and opens the stores that hold them. A
 * project-info store keeps the settings and a translation store keeps the texts. The stores are
 * found by searching the project for files with known suffixes. When no file exists, a new
 * single-file store is created from the default storage setting. Most property setters raise
 * change notifications and write straight to the project info. Between BeginEdit and
 * EndEdit/EndEditAsync those writes are held back, and EndEditAsync then writes the whole set in
 * one bulk update. OpenDataStoreAsync opens everything in one step, while InitInactive_Async
 * followed by OpenFromInactiveAsync spreads the same work over two calls. The class can also add
 * or replace MlString source modules from template files.
 */
using MultiLang;
using System;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using MultiLangDteUtil;
using MultiLangProjectDatabase;
using MultiLangServices;
using EnvDTE;
using VSLangProj;
using MultiLangCommon;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Shell;
using MultiLangBase;
namespace MultiLangProject
{
    /// <summary>
    /// Each setting is kept in a protected field that the getter returns. Most setters go through
    /// one of the Store*Property helpers at the end of the class. Those helpers compare, assign,
    /// notify and, outside edit mode, write the project-info attribute whose name defaults to the
    /// property's own name. Setters that use SetProperty instead write nothing to the project info
    /// from this class.
    /// </summary>
    public class ProjectInfoEx : ProjectInfoBase, IDisposable, IEditableObject
    {
        /// <summary>
        /// NotInitialised means no store has been opened. InitialisedInactive is set by
        /// InitInactive_Async once only the project info is open. InitialisedActive is set when the
        /// translation store is open too, either by a successful OpenDataStoreAsync or by
        /// OpenFromInactiveAsync.
        /// </summary>
        public enum ProjectInitialisationState
        {
            NotInitialised,
            InitialisedInactive,
            InitialisedActive
        }
        /// <summary>
        /// Static, so it is shared by every instance. It is assigned only when a
        /// PdbXml_TranslationStore initialises successfully. After that, every other project that
        /// has a _mlp.xml file reuses this object instead of opening the solution's _mlt.xml file
        /// again.
        /// </summary>
        public static ITranslationStore SolutionLevelTS;
        protected object _MLExtensionData;
        /// <summary>
        /// For the single-file storages this is the same object as mProjectInfo, cast to
        /// ITranslationStore. Only the SolutionLevelXML storage gives it a separate object, which
        /// may be SolutionLevelTS.
        /// </summary>
        protected ITranslationStore mTranslationStore;
        protected IProjectInfo mProjectInfo;
        protected enumProjectStorage mProjectStorage;
        /// <summary>
        /// The translation-store and project-info paths hold the same path for all storages except
        /// SolutionLevelXML, where they point to the _mlt.xml and _mlp.xml files.
        /// </summary>
        protected string mTranslationStoreFileName;
        protected string mProjectInfoFileName;
        protected bool mSelected;
        /// <summary>
        /// Loaded from the "Dirty" attribute as the last step of OpenDataStoreAsync.
        /// </summary>
        protected bool mDirty;
        protected bool mSupportControls = true;
        protected bool mSupportSourceCode = true;
        protected bool mAlwaysRescanControls = true;
        protected bool mAlwaysRescanSource = true;
        protected bool mAlternativeSupport;
        protected bool mRuntimeSwitching;
        protected bool mMfcSatelliteDlls;
        protected bool mMfcPerLanguageRcFile;
        protected bool mMfcSatForOriginalLang;
        protected bool mGenerateMfcSatelliteDlls;
        protected bool mResxForOriginalLang;
        protected bool mGenerateMultilangResx;
        /// <summary>
        /// -1 means no XAML id has been handed out yet. NextMLIdForXamlAsync increments before it
        /// returns, so the first id it yields is 0.
        /// </summary>
        protected int mMaxMLIdForXaml = -1;
        protected bool mUsesTelerik;
        protected bool mUsesInfragistics;
        protected bool mUsesJavaScript;
        protected bool mEnableCodeFix;
        protected string mMlHideString = "MLHIDE";
        protected enumSourceCodeSupport mSourceCodeSupport;
        protected PlainHtmlLocalization mHtmlLocalization;
        protected enumColumnMode _columnMode;
        protected UnmanagedCodeStringType _unmanagedStringClass;
        /// <summary>
        /// While true, the Store*Property helpers still assign the field and notify, but they do
        /// not write. CancelEdit relies on this when it rereads every value from the project info.
        /// </summary>
        protected bool mEditMode;
        protected ProjectInitialisationState mProjectInitState;
        /// <summary>
        /// The two rescan actions are kept only in memory. Their setters do not call a
        /// Store*Property helper, and InitAttributesFromProjectInfo never reads them.
        /// </summary>
        protected enumScanRestore mRescanControlsAction;
        protected enumScanRestore mRescanSourceAction;
        protected string mOriginalIetfTag;
        protected System.Globalization.CultureInfo mOriginalCultureInfo;
        /// <summary>
        /// ProjectStorage, TranslationStore, ProjectInfo, Selected and MLExtensionData are set
        /// through SetProperty. The open methods assign the backing fields directly, so those
        /// assignments raise no notification.
        /// </summary>
        public enumProjectStorage ProjectStorage
        {
            get
            {
                return mProjectStorage;
            }

            set
            {
                SetProperty(ref this.mProjectStorage, value);
            }
        }

        public ITranslationStore TranslationStore
        {
            get
            {
                return mTranslationStore;
            }

            set
            {
                SetProperty(ref this.mTranslationStore, value);
            }
        }

        public IProjectInfo ProjectInfo
        {
            get
            {
                return mProjectInfo;
            }

            set
            {
                SetProperty(ref this.mProjectInfo, value);
            }
        }

        public bool Selected
        {
            get
            {
                return mSelected;
            }

            set
            {
                SetProperty(ref this.mSelected, value);
            }
        }

        public object MLExtensionData
        {
            get
            {
                return _MLExtensionData;
            }

            set
            {
                SetProperty(ref this._MLExtensionData, value);
            }
        }

        public bool Dirty
        {
            get
            {
                return mDirty;
            }

            // Through CallerMemberName this writes the "Dirty" attribute, which is the same key
            // OpenDataStoreAsync reads back.
            set
            {
                StoreBoolProperty(ref this.mDirty, value);
            }
        }

        public bool SupportControls
        {
            get
            {
                return mSupportControls;
            }

            set
            {
                StoreBoolProperty(ref this.mSupportControls, value);
            }
        }

        public bool SupportSourceCode
        {
            get
            {
                return mSupportSourceCode;
            }

            // The attribute key differs from the property name, so databaseName is given
            // explicitly. InitAttributesFromProjectInfo and EndEditAsync also use "SupportSource".
            set
            {
                StoreBoolProperty(ref this.mSupportSourceCode, value, databaseName: "SupportSource");
            }
        }

        public bool AlwaysRescanControls
        {
            get
            {
                return mAlwaysRescanControls;
            }

            set
            {
                StoreBoolProperty(ref this.mAlwaysRescanControls, value);
            }
        }

        public bool AlwaysRescanSource
        {
            get
            {
                return mAlwaysRescanSource;
            }

            set
            {
                StoreBoolProperty(ref this.mAlwaysRescanSource, value);
            }
        }

        public bool RuntimeSwitching
        {
            get
            {
                return mRuntimeSwitching;
            }

            set
            {
                StoreBoolProperty(ref this.mRuntimeSwitching, value);
            }
        }

        public bool MfcSatelliteDlls
        {
            get
            {
                return mMfcSatelliteDlls;
            }

            set
            {
                StoreBoolProperty(ref this.mMfcSatelliteDlls, value);
            }
        }

        public bool MfcPerLanguageRcFile
        {
            get
            {
                return mMfcPerLanguageRcFile;
            }

            set
            {
                StoreBoolProperty(ref this.mMfcPerLanguageRcFile, value);
            }
        }

        public bool MfcSatForOriginalLang
        {
            get
            {
                return mMfcSatForOriginalLang;
            }

            set
            {
                StoreBoolProperty(ref this.mMfcSatForOriginalLang, value);
            }
        }

        public bool GenerateMfcSatelliteDlls
        {
            get
            {
                return mGenerateMfcSatelliteDlls;
            }

            set
            {
                StoreBoolProperty(ref this.mGenerateMfcSatelliteDlls, value);
            }
        }

        public bool ResxForOriginalLang
        {
            get
            {
                return mResxForOriginalLang;
            }

            set
            {
                StoreBoolProperty(ref this.mResxForOriginalLang, value);
            }
        }

        public int MaxMLIdForXaml
        {
            get
            {
                return mMaxMLIdForXaml;
            }

            // Stored under "MaxMLIdForXaml". NextMLIdForXamlAsync and
            // InitAttributesFromProjectInfo use the same key.
            set
            {
                StoreIntProperty(ref this.mMaxMLIdForXaml, value);
            }
        }

        public bool UsesTelerik
        {
            get
            {
                return mUsesTelerik;
            }

            set
            {
                StoreBoolProperty(ref this.mUsesTelerik, value);
            }
        }

        public bool UsesInfragistics
        {
            get
            {
                return mUsesInfragistics;
            }

            set
            {
                StoreBoolProperty(ref this.mUsesInfragistics, value);
            }
        }

        public bool UsesJavaScript
        {
            get
            {
                return mUsesJavaScript;
            }

            set
            {
                StoreBoolProperty(ref this.mUsesJavaScript, value);
            }
        }

        public bool EnableCodeFix
        {
            get
            {
                return mEnableCodeFix;
            }

            set
            {
                StoreBoolProperty(ref this.mEnableCodeFix, value);
            }
        }

        public string MlHideCommentString
        {
            get
            {
                return mMlHideString;
            }

            set
            {
                // The marker text defaults to "MLHIDE", both here and when
                // InitAttributesFromProjectInfo finds no stored value.
                StoreStringProperty(ref this.mMlHideString, value);
            }
        }

        public string UnmanagedResourcePrefix
        {
            get
            {
                // Fixed prefix; it is not stored in the project info.
                return "IDS_";
            }
        }

        public enumColumnMode ColumnMode
        {
            get
            {
                return _columnMode;
            }

            set
            {
                StoreEnumProperty(ref this._columnMode, value);
            }
        }

        public string OriginalIetfTag
        {
            get
            {
                return mOriginalIetfTag;
            }

            set
            {
                // Written under "OriginalLanguageIetfTag", which is the key
                // GetOriginalLanguageFromProjectInfo reads first.
                StoreStringProperty(ref this.mOriginalIetfTag, value, databaseName: "OriginalLanguageIetfTag");
            }
        }

        public System.Globalization.CultureInfo OriginalCultureInfo
        {
            get
            {
                return mOriginalCultureInfo;
            }

            set
            {
                SetProperty(ref this.mOriginalCultureInfo, value);
            }
        }

        /// <summary>
        /// Auto-property with no notification. Nothing in this class reads it from or writes it to
        /// the project info.
        /// </summary>
        public bool CheckNamedResources { get; set; }

        /// <summary>
        /// Follows managed code only. For native code, InitAttributesFromProjectInfo also forces
        /// EnableCodeFix to false.
        /// </summary>
        public bool EnableCodeFixEnabled
        {
            get
            {
                return mManagedCode;
            }
        }

        public ProjectInitialisationState ProjectInitState
        {
            get
            {
                return mProjectInitState;
            }

            // ProjectInitialised is derived from this state, so its binding is refreshed along
            // with it. The open methods assign mProjectInitState directly, which raises neither
            // notification.
            set
            {
                SetProperty(ref this.mProjectInitState, value);
                OnPropertyChanged("ProjectInitialised");
            }
        }

        public bool ProjectInitialised
        {
            get
            {
                return (this.ProjectInitState != ProjectInitialisationState.NotInitialised);
            }
        }

        public bool AlternativeSupport
        {
            get
            {
                return mAlternativeSupport;
            }

            set
            {
                // The guard makes the extra notifications fire only on a real change. When
                // alternative support is on, the GenerateMultilangResx getter returns true
                // whatever flag is stored, so its value and its enabled state both depend on this
                // setting.
                if ((this.mAlternativeSupport != value))
                {
                    StoreBoolProperty(ref this.mAlternativeSupport, value);
                    OnPropertyChanged("NativeSupport");
                    OnPropertyChanged("GenerateMultilangResx");
                    OnPropertyChanged("GenerateMultilangResxEnabled");
                }
            }
        }

        public bool NativeSupport
        {
            get
            {
                return !mAlternativeSupport;
            }

            set
            {
                // NativeSupport is the inverse view of AlternativeSupport and stores nothing of
                // its own.
                this.AlternativeSupport = !value;
            }
        }

        public bool GenerateMultilangResx
        {
            // The checks run in order and the first match wins. Store apps and native code always
            // give false. Alternative support or MlString always gives true. Only after that does
            // the stored flag decide. Example: a managed C# project with native support and
            // NamedResources returns whatever flag was stored; if the project switches to
            // MlString, it returns true.
            get
            {
                if (mWindowsStoreApp)
                {
                    return false;
                }

                if (!mManagedCode)
                {
                    return false;
                }

                if (mAlternativeSupport)
                {
                    return true;
                }

                if ((mSourceCodeSupport == enumSourceCodeSupport.MLString))
                {
                    return true;
                }

                return mGenerateMultilangResx;
            }

            set
            {
                // Stores the raw flag even while the getter overrides it, so the stored value
                // takes effect again once no override applies.
                StoreBoolProperty(ref this.mGenerateMultilangResx, value);
            }
        }

        public bool GenerateMultilangResxEnabled
        {
            // False for WPF projects, native code, alternative support and MlString. The last
            // three are cases where the GenerateMultilangResx getter ignores the stored flag.
            get
            {
                if (mWPFProject)
                {
                    return false;
                }

                if (!mManagedCode)
                {
                    return false;
                }

                if (mAlternativeSupport)
                {
                    return false;
                }

                if ((mSourceCodeSupport == enumSourceCodeSupport.MLString))
                {
                    return false;
                }

                return true;
            }
        }

        public bool UseNamedResourcesEnabled
        {
            // Named resources are offered only to VB and C# projects that are not store apps. For
            // any other language, the default case returns false.
            get
            {
                if (mWindowsStoreApp)
                {
                    return false;
                }

                switch (mProgrammingLanguage)
                {
                    case enumProgrammingLanguage.clVisualBasic:
                    case enumProgrammingLanguage.clCSharp:
                        {
                            return true;
                        }

                    default:
                        {
                            return false;
                        }
                }
            }
        }

        public enumSourceCodeSupport SourceCodeSupport
        {
            get
            {
                // Store apps always report NamedResources, whatever the field holds.
                if (mWindowsStoreApp)
                {
                    return enumSourceCodeSupport.NamedResources;
                }

                return mSourceCodeSupport;
            }

            set
            {
                // The requested value is coerced before storing. A store app always stores
                // NamedResources. A project that cannot use named resources, such as C++, gets
                // MLString when NamedResources is requested. Example: setting NamedResources on a
                // C++ project stores MLString.
                if (mWindowsStoreApp)
                {
                    value = enumSourceCodeSupport.NamedResources;
                }
                else if (((!UseNamedResourcesEnabled) && (value == enumSourceCodeSupport.NamedResources)))
                {
                    value = enumSourceCodeSupport.MLString;
                }

                // StoreEnumProperty returns true only on a real change. Only then are the three
                // radio-style views and the two GenerateMultilangResx properties refreshed.
                if (this.StoreEnumProperty(ref this.mSourceCodeSupport, value))
                {
                    OnPropertyChanged("UseMlString");
                    OnPropertyChanged("UseNamedResources");
                    OnPropertyChanged("UseLocalizer");
                    OnPropertyChanged("GenerateMultilangResx");
                    OnPropertyChanged("GenerateMultilangResxEnabled");
                }
            }
        }

        public PlainHtmlLocalization HtmlLocalization
        {
            get
            {
                return mHtmlLocalization;
            }

            set
            {
                // The notifications go out only on a change, because the two boolean views below
                // both derive from this field.
                if (this.StoreEnumProperty(ref this.mHtmlLocalization, value))
                {
                    OnPropertyChanged("HtmlTextUseAspLiteral");
                    OnPropertyChanged("HtmlTextUseGlobalResource");
                }
            }
        }

        public bool HtmlTextUseAspLiteral
        {
            get
            {
                return (this.mHtmlLocalization == PlainHtmlLocalization.UseAspLiteral);
            }

            // The two booleans are complementary views of one two-valued setting. Setting either
            // one to false selects the other option.
            set
            {
                if (value)
                {
                    this.HtmlLocalization = PlainHtmlLocalization.UseAspLiteral;
                }
                else
                {
                    this.HtmlLocalization = PlainHtmlLocalization.UseGlobalResource;
                }
            }
        }

        public bool HtmlTextUseGlobalResource
        {
            get
            {
                return (this.mHtmlLocalization == PlainHtmlLocalization.UseGlobalResource);
            }

            set
            {
                if (value)
                {
                    this.HtmlLocalization = PlainHtmlLocalization.UseGlobalResource;
                }
                else
                {
                    this.HtmlLocalization = PlainHtmlLocalization.UseAspLiteral;
                }
            }
        }

        public bool UseMlString
        {
            get
            {
                return ((this.SourceCodeSupport == enumSourceCodeSupport.MLString));
            }

            // Radio-button view of SourceCodeSupport: setting false does nothing, and the option
            // the user selects makes the change. The getter uses the property, so store apps
            // always read NamedResources here.
            set
            {
                if (value)
                {
                    this.SourceCodeSupport = enumSourceCodeSupport.MLString;
                }
            }
        }

        public bool UseNamedResources
        {
            get
            {
                return ((this.SourceCodeSupport == enumSourceCodeSupport.NamedResources));
            }

            set
            {
                if (value)
                {
                    this.SourceCodeSupport = enumSourceCodeSupport.NamedResources;
                }
            }
        }

        public bool UseLocalizer
        {
            get
            {
                return ((this.SourceCodeSupport == enumSourceCodeSupport.StringLocalizer));
            }

            set
            {
                if (value)
                {
                    this.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer;
                }
            }
        }

        public bool ManagedCode
        {
            get
            {
                return mManagedCode;
            }

            set
            {
                // Only C++/CLI projects can switch between managed and native handling; for any
                // other project the assignment is ignored. Outside edit mode, the new value is
                // written at once under "HandleCppCliAsManaged", the key
                // InitAttributesFromProjectInfo reads. Every property that depends on managed code
                // is then refreshed.
                if ((this.mCppCli && (this.mManagedCode != value)))
                {
                    this.mManagedCode = value;
                    if ((!this.mEditMode))
                    {
                        this.mProjectInfo.SetBooleanAttributeAsync("HandleCppCliAsManaged", this.mManagedCode);
                    }

                    OnPropertyChanged("ManagedCode");
                    OnPropertyChanged("NativeCode");
                    OnPropertyChanged("GenerateMultilangResx");
                    OnPropertyChanged("GenerateMultilangResxEnabled");
                    OnPropertyChanged("ResxForOriginalLangEnabled");
                }
            }
        }

        public bool NativeCode
        {
            get
            {
                return (!this.mManagedCode);
            }

            set
            {
                // Inverse view; it is subject to the same C++/CLI restriction as ManagedCode.
                this.ManagedCode = (!value);
            }
        }

        public bool ResxForOriginalLangEnabled
        {
            get
            {
                return this.mManagedCode;
            }
        }

        public enumScanRestore RescanControlsAction
        {
            get
            {
                return mRescanControlsAction;
            }

            // Assigned and announced on every set, even when the value does not change. The three
            // boolean views are refreshed with it.
            set
            {
                mRescanControlsAction = value;
                OnPropertyChanged("RescanControlsAction");
                OnPropertyChanged("RescanControlsAction_Rescan");
                OnPropertyChanged("RescanControlsAction_Restore");
                OnPropertyChanged("RescanControlsAction_NoAction");
            }
        }

        public enumScanRestore RescanSourceAction
        {
            get
            {
                return mRescanSourceAction;
            }

            set
            {
                mRescanSourceAction = value;
                OnPropertyChanged("RescanSourceAction");
                OnPropertyChanged("RescanSourceAction_Rescan");
                OnPropertyChanged("RescanSourceAction_Restore");
                OnPropertyChanged("RescanSourceAction_NoAction");
            }
        }

        public bool RescanControlsAction_Rescan
        {
            get
            {
                // Convert.ToBoolean on a bool returns it unchanged, so this is just an equality
                // test. Setting any of these views to false does nothing.
                return Convert.ToBoolean(((this.RescanControlsAction) == enumScanRestore.Rescan));
            }

            set
            {
                if (value)
                {
                    RescanControlsAction = enumScanRestore.Rescan;
                }
            }
        }

        public bool RescanControlsAction_Restore
        {
            get
            {
                return Convert.ToBoolean(((this.RescanControlsAction) == enumScanRestore.Restore));
            }

            set
            {
                if (value)
                {
                    RescanControlsAction = enumScanRestore.Restore;
                }
            }
        }

        public bool RescanControlsAction_NoAction
        {
            get
            {
                return Convert.ToBoolean(((this.RescanControlsAction) == enumScanRestore.NoAction));
            }

            set
            {
                if (value)
                {
                    RescanControlsAction = enumScanRestore.NoAction;
                }
            }
        }

        public bool RescanSourceAction_Rescan
        {
            get
            {
                return Convert.ToBoolean(((this.RescanSourceAction) == enumScanRestore.Rescan));
            }

            set
            {
                if (value)
                {
                    RescanSourceAction = enumScanRestore.Rescan;
                }
            }
        }

        public bool RescanSourceAction_Restore
        {
            get
            {
                return Convert.ToBoolean(((this.RescanSourceAction) == enumScanRestore.Restore));
            }

            set
            {
                if (value)
                {
                    RescanSourceAction = enumScanRestore.Restore;
                }
            }
        }

        public bool RescanSourceAction_NoAction
        {
            get
            {
                return Convert.ToBoolean(((this.RescanSourceAction) == enumScanRestore.NoAction));
            }

            set
            {
                if (value)
                {
                    RescanSourceAction = enumScanRestore.NoAction;
                }
            }
        }

        /// <summary>
        /// Increments first, then writes the new maximum before returning it, even in edit mode.
        /// Example: with -1 stored, successive calls return 0, 1, 2, and the stored value follows
        /// each call.
        /// </summary>
        public async Task<int> NextMLIdForXamlAsync()
        {
            this.mMaxMLIdForXaml = (this.mMaxMLIdForXaml + 1);
            await this.mProjectInfo.SetIntegerAttributeAsync("MaxMLIdForXaml", this.mMaxMLIdForXaml);
            return this.mMaxMLIdForXaml;
        }

        public UnmanagedCodeStringType UnmanagedStringClass
        {
            get
            {
                return _unmanagedStringClass;
            }

            set
            {
                // The two boolean views are refreshed on every set, even when StoreEnumProperty
                // found no change.
                StoreEnumProperty(ref this._unmanagedStringClass, value);
                OnPropertyChanged("atl_CString");
                OnPropertyChanged("std_wstring");
            }
        }

        public bool atl_CString
        {
            get
            {
                return (this._unmanagedStringClass == UnmanagedCodeStringType.atl_CString);
            }

            set
            {
                if (value)
                {
                    UnmanagedStringClass = UnmanagedCodeStringType.atl_CString;
                }
            }
        }

        public bool std_wstring
        {
            get
            {
                return (this._unmanagedStringClass == UnmanagedCodeStringType.std_wstring);
            }

            set
            {
                if (value)
                {
                    UnmanagedStringClass = UnmanagedCodeStringType.std_wstring;
                }
            }
        }


        /// <summary>
        /// The base constructor has already classified the project, and this constructor only logs
        /// those flags. No store is opened here; OpenDataStoreAsync or InitInactive_Async must be
        /// called before the settings can be read.
        /// </summary>
        public ProjectInfoEx(IServiceProvider serviceProvider, Project prj)
        : base(serviceProvider, prj)
        {
            var loggingService = LoggingService.GetService();
            loggingService.Log("Project name " + mProjectName);
            loggingService.Log(string.Format("Smart Device Project        = {0}", this.mSmartDeviceProject));
            loggingService.Log(string.Format("Web project                 = {0}", this.mWebProject));
            loggingService.Log(string.Format("Web application             = {0}", this.mWebApplication));
            loggingService.Log(string.Format("ASP.NET Core                = {0}", this.mAspNetCore));
            loggingService.Log(string.Format("WPF Project                 = {0}", this.mWPFProject));
            loggingService.Log(string.Format("Silverlight                 = {0}", this.mSilverlightProject));
            loggingService.Log(string.Format("Windows Store App           = {0}", this.mWindowsStoreApp));
            loggingService.Log(string.Format("Windows Store Universal App = {0}", this.mWindowsStoreSharedPrj));
        }

        /// <summary>
        /// Each of the project info, the translation store and the extension data is disposed only
        /// if it implements IDisposable. The two store references are then cleared. The extension
        /// data reference is kept.
        /// </summary>
        public virtual void Dispose()
        {
            if ((this.mProjectInfo != null))
            {
                var disposableProjectInfo = this.mProjectInfo as IDisposable;
                if ((disposableProjectInfo != null))
                {
                    disposableProjectInfo.Dispose();
                }

                this.mProjectInfo = null;
            }

            if ((this.mTranslationStore != null))
            {
                var disposableTranslationStore = this.mTranslationStore as IDisposable;
                if ((disposableTranslationStore != null))
                {
                    disposableTranslationStore.Dispose();
                }

                this.mTranslationStore = null;
            }

            if ((this._MLExtensionData != null))
            {
                var disposableMLExtensionData = this._MLExtensionData as IDisposable;
                if ((disposableMLExtensionData != null))
                {
                    disposableMLExtensionData.Dispose();
                }
            }
        }

        /// <summary>
        /// Opens both stores. It returns OK when both initialise, and Cancel otherwise. Found files
        /// are tried in this order: a solution-level XML pair, a single XML file, an Access file,
        /// then a SQL Compact file. With none found, a new single-file store is created at the
        /// default path and filled with default settings.
        /// </summary>
        public async Task<DialogResult> OpenDataStoreAsync()
        {
            string XmlFileName = null;
            bool XmlFileFound = false;
            string MdbFileName = null;
            bool MdbFileFound = false;
            string SdfFileName = null;
            bool SdfFileFound = false;
            string XmlProjectInfoName = null;
            string XmlTranslationStoreName = null;
            bool XmlFilePairFound = false;
            bool TS_Init = false;
            bool PI_Init = false;
            var Response = DialogResult.OK;
            // Everything after this runs on the UI thread, which FindDataStore and the DTE calls
            // require.
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            this.FindDataStore(ref XmlFileName, ref XmlFileFound, ref MdbFileName, ref MdbFileFound, ref SdfFileName, ref SdfFileFound, ref XmlProjectInfoName, ref XmlTranslationStoreName, ref XmlFilePairFound);
            if (XmlFilePairFound)
            {
                mProjectStorage = enumProjectStorage.SolutionLevelXML;
                this.mProjectInfoFileName = XmlProjectInfoName;
                this.mTranslationStoreFileName = XmlTranslationStoreName;
                this.mProjectInfo = new PdbXml_ProjectInfo();
                PI_Init = await this.mProjectInfo.InitForProjectAsync(this.mProj, false, XmlProjectInfoName);
                // A translation store already opened by another project in the solution is reused,
                // and it counts as initialised.
                if ((SolutionLevelTS != null))
                {
                    this.mTranslationStore = SolutionLevelTS;
                    TS_Init = true;
                }
                else
                {
                    this.mTranslationStore = new PdbXml_TranslationStore();
                    TS_Init = await this.mTranslationStore.InitForProjectAsync(this.mProj, false, XmlTranslationStoreName);
                    // The store is cached only on success, so a failed open is tried again by the
                    // next project instead of being shared.
                    if (TS_Init)
                    {
                        SolutionLevelTS = this.mTranslationStore;
                    }
                }
            }
            else if (XmlFileFound)
            {
                mProjectStorage = enumProjectStorage.SingleXML;
                this.mProjectInfoFileName = XmlFileName;
                this.mTranslationStoreFileName = XmlFileName;
                // MdbTranslationStore serves single XML as well as Access files. The one object
                // implements both interfaces, so it is initialised twice with the same path: once
                // as project info and once as translation store.
                this.mProjectInfo = new MdbTranslationStore();
                this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                PI_Init = await this.mProjectInfo.InitForProjectAsync(this.mProj, false, XmlFileName);
                TS_Init = await this.mTranslationStore.InitForProjectAsync(this.mProj, false, XmlFileName);
            }
            else if (MdbFileFound)
            {
                mProjectStorage = enumProjectStorage.AccessDatabase;
                this.mProjectInfoFileName = MdbFileName;
                this.mTranslationStoreFileName = MdbFileName;
                this.mProjectInfo = new MdbTranslationStore();
                this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                PI_Init = await this.mProjectInfo.InitForProjectAsync(this.mProj, false, MdbFileName);
                TS_Init = await this.mTranslationStore.InitForProjectAsync(this.mProj, false, MdbFileName);
            }
            else if (SdfFileFound)
            {
                this.mProjectStorage = enumProjectStorage.SqlCompactDatabase;
                this.mProjectInfoFileName = SdfFileName;
                this.mTranslationStoreFileName = SdfFileName;
                this.mProjectInfo = new PdbSqlCompact();
                this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                PI_Init = await this.mProjectInfo.InitForProjectAsync(this.mProj, false, SdfFileName);
                TS_Init = await this.mTranslationStore.InitForProjectAsync(this.mProj, false, SdfFileName);
            }
            else
            {
                // No file was found, so a new store is created in the data directory. Example:
                // data directory C:\Data, project App and Access storage give C:\Data\App_ml.mlb.
                // Any other default storage, including SolutionLevelXML, falls back to a single
                // XML file, because this branch creates only single-file stores.
                mProjectStorage = SettingsService.GeneralSettings.DefaultProjectStorage;
                switch (mProjectStorage)
                {
                    case enumProjectStorage.AccessDatabase:
                        {
                            MdbFileName = mDataDirectory + @"\" + mProjectName + "_ml.mlb";
                            break;
                        }

                    case enumProjectStorage.SingleXML:
                        {
                            MdbFileName = mDataDirectory + @"\" + mProjectName + "_ml.xml";
                            break;
                        }

                    case enumProjectStorage.SqlCompactDatabase:
                        {
                            MdbFileName = mDataDirectory + @"\" + mProjectName + "_ml.mlsdf";
                            break;
                        }

                    default:
                        {
                            mProjectStorage = enumProjectStorage.SingleXML;
                            MdbFileName = mDataDirectory + @"\" + mProjectName + "_ml.xml";
                            break;
                        }
                }

                this.mProjectInfoFileName = MdbFileName;
                this.mTranslationStoreFileName = MdbFileName;
                // The switch above has already narrowed the storage to one of three values. All
                // three are covered here, so both references are always assigned.
                switch (mProjectStorage)
                {
                    case enumProjectStorage.AccessDatabase:
                    case enumProjectStorage.SingleXML:
                        {
                            this.mProjectInfo = new MdbTranslationStore();
                            this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                            break;
                        }

                    case enumProjectStorage.SqlCompactDatabase:
                        {
                            this.mProjectInfo = new PdbSqlCompact();
                            this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                            break;
                        }
                }

                // Only this branch passes true to InitForProjectAsync, the branch where no
                // existing file was found.
                PI_Init = await this.mProjectInfo.InitForProjectAsync(this.mProj, true, MdbFileName);
                TS_Init = await this.mTranslationStore.InitForProjectAsync(this.mProj, true, MdbFileName);
                // The MFC defaults are applied through the property setters, so outside edit mode
                // they are written to the new store and notified.
                if ((!mManagedCode))
                {
                    if (this.CppMfcProject)
                    {
                        this.MfcSatelliteDlls = SettingsService.CppMfcSettings.MfcSatelliteDllDefault;
                        this.GenerateMfcSatelliteDlls = SettingsService.CppMfcSettings.GenerateMfcSatelliteDllsDefault;
                    }
                    else
                    {
                        this.MfcSatelliteDlls = false;
                        this.GenerateMfcSatelliteDlls = false;
                    }
                }

                if (mManagedCode)
                {
                    ResxForOriginalLang = false;
                }

                if (mManagedCode)
                {
                    await this.mProjectInfo.SetBooleanAttributeAsync("Dirty", true);
                }
            }

            // The state becomes active only if both stores initialised. On failure the state is
            // left as it was, but the store objects stay assigned.
            if ((TS_Init & PI_Init))
            {
                mProjectInitState = ProjectInitialisationState.InitialisedActive;
                this.mTranslationStore.TryCheckOut(this._dte);
                this.mProjectInfo.TryCheckOut(this._dte);
            }
            else
            {
                Response = DialogResult.Cancel;
            }

            // When the extension is not licensed, the translation store's hash attribute is
            // checked on every open.
            if ((!LicenseService.IsLicensed))
            {
                await this.TranslationStore.CheckHashAttributeAsync();
            }

            this.mDirty = this.mProjectInfo.GetBooleanAttribute("Dirty", false);
            return Response;
        }

        /// <summary>
        /// Resolves the original culture in two steps. The stored IETF tag is tried first, and if
        /// it is missing or invalid, the older integer "OriginalLanguage" attribute is used. When
        /// the integer path succeeds, OriginalIetfTag is set through its property, so outside edit
        /// mode the derived tag is written back and the first path applies on the next load.
        /// </summary>
        public void GetOriginalLanguageFromProjectInfo()
        {
            this.OriginalCultureInfo = null;
            // Assigned to the field, so reading the tag writes nothing. The failure paths below go
            // through the property and so do write.
            this.mOriginalIetfTag = this.ProjectInfo.GetStringAttribute("OriginalLanguageIetfTag", "");
            if ((this.mOriginalIetfTag.HasRealContent()))
            {
                try
                {
                    this.OriginalCultureInfo = new System.Globalization.CultureInfo(this.mOriginalIetfTag);
                }
                catch
                {
                    this.OriginalCultureInfo = null;
                    this.OriginalIetfTag = null;
                }
            }

            if ((this.OriginalCultureInfo == null))
            {
                var OriginalLanguage = this.ProjectInfo.GetIntegerAttribute("OriginalLanguage", 0);
                // 0 is the default for a missing attribute, and it leaves the culture null.
                if ((OriginalLanguage != 0))
                {
                    try
                    {
                        this.OriginalCultureInfo = new System.Globalization.CultureInfo(OriginalLanguage);
                        this.OriginalIetfTag = this.OriginalCultureInfo.Name;
                    }
                    catch (Exception)
                    {
                        this.OriginalCultureInfo = null;
                        this.OriginalIetfTag = null;
                    }
                }
            }
        }

        /// <summary>
        /// Opens only what is needed early, which is why this method exists per its comment. If
        /// nothing is found, no store is created and the state stays NotInitialised, unlike
        /// OpenDataStoreAsync. The whole method is skipped once a project info object exists and
        /// the state is past NotInitialised.
        /// </summary>
        public async Task InitInactive_Async()
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            if (((this.mProjectInitState == ProjectInitialisationState.NotInitialised) || (this.mProjectInfo == null)))
            {    // To improve performance while Visual Studio is loading
                string XmlFileName = null;
                bool XmlFileFound = false;
                string MdbFileName = null;
                bool MdbFileFound = false;
                string SdfFileName = null;
                bool SdfFileFound = false;
                string XmlProjectInfoName = null;
                string XmlTranslationStoreName = null;
                bool XmlFilePairFound = false;
                this.FindDataStore(ref XmlFileName, ref XmlFileFound, ref MdbFileName, ref MdbFileFound, ref SdfFileName, ref SdfFileFound, ref XmlProjectInfoName, ref XmlTranslationStoreName, ref XmlFilePairFound);
                // Yields briefly so that scanning many projects does not block the UI thread in
                // one long run.
                await TimeSliceService.ShortWait_Async();
                if (XmlFilePairFound)
                {
                    mProjectStorage = enumProjectStorage.SolutionLevelXML;
                    this.mProjectInfoFileName = XmlProjectInfoName;
                    this.mTranslationStoreFileName = XmlTranslationStoreName;
                    this.mProjectInfo = new PdbXml_ProjectInfo();
                    await this.mProjectInfo.InitForProjectAsync(this.mProj, false, XmlProjectInfoName);
                    if ((SolutionLevelTS != null))
                    {
                        this.mTranslationStore = SolutionLevelTS;
                    }
                    else
                    {
                        this.mTranslationStore = new PdbXml_TranslationStore();
                        if (await this.mTranslationStore.InitForProjectAsync(this.mProj, false, XmlTranslationStoreName))
                        {
                            SolutionLevelTS = this.mTranslationStore;
                        }
                    }

                    // The pair already has its translation store open, but it is still marked
                    // inactive. OpenFromInactiveAsync skips SolutionLevelXML, so for this storage
                    // the state stays InitialisedInactive.
                    this.mProjectInitState = ProjectInitialisationState.InitialisedInactive;
                }
                else if (XmlFileFound)
                {
                    mProjectStorage = enumProjectStorage.SingleXML;
                    this.mProjectInfoFileName = XmlFileName;
                    this.mTranslationStoreFileName = XmlFileName;
                    this.mProjectInfo = new MdbTranslationStore();
                    await this.mProjectInfo.InitForProjectAsync(this.mProj, false, XmlFileName);
                    this.mProjectInitState = ProjectInitialisationState.InitialisedInactive;
                }
                else if (MdbFileFound)
                {
                    mProjectStorage = enumProjectStorage.AccessDatabase;
                    this.mProjectInfoFileName = MdbFileName;
                    this.mTranslationStoreFileName = MdbFileName;
                    this.mProjectInfo = new MdbTranslationStore();
                    await this.mProjectInfo.InitForProjectAsync(this.mProj, false, MdbFileName);
                    this.mProjectInitState = ProjectInitialisationState.InitialisedInactive;
                }
                else if (SdfFileFound)
                {
                    this.mProjectStorage = enumProjectStorage.SqlCompactDatabase;
                    this.mProjectInfoFileName = SdfFileName;
                    this.mTranslationStoreFileName = SdfFileName;
                    this.mProjectInfo = new PdbSqlCompact();
                    await this.mProjectInfo.InitForProjectAsync(this.mProj, false, SdfFileName);
                    this.mProjectInitState = ProjectInitialisationState.InitialisedInactive;
                }

                // The settings are loaded only when a store was opened. The original language is
                // resolved first, then the remaining attributes.
                if ((this.mProjectInitState == ProjectInitialisationState.InitialisedInactive))
                {
                    this.GetOriginalLanguageFromProjectInfo();
                    this.InitAttributesFromProjectInfo();
                    await this.mProjectInfo.DecrementBulkUpdateAsync();
                }
            }
        }

        public async Task OpenFromInactiveAsync()
        {
            // Only single-file storages reach this point. Their project info object also
            // implements ITranslationStore, so it is reused and initialised again under the
            // translation-store path, which is the same file.
            if ((this.mProjectInitState == ProjectInitialisationState.InitialisedInactive) && (this.mProjectStorage != enumProjectStorage.SolutionLevelXML))
            {
                this.mTranslationStore = (ITranslationStore)this.mProjectInfo;
                await this.mTranslationStore.InitForProjectAsync(this.mProj, false, this.mTranslationStoreFileName);
                await this.mTranslationStore.DecrementBulkUpdateAsync();
                this.mProjectInitState = ProjectInitialisationState.InitialisedActive;
            }
        }

        /// <summary>
        /// Assigns the fields directly, bypassing the setters, so nothing is written back and no
        /// per-property notifications fire; the single empty-name notification at the end refreshes
        /// every binding. CancelEdit uses this method to discard edits. The defaults given here
        /// apply when an attribute is absent.
        /// </summary>
        public void InitAttributesFromProjectInfo()
        {
            this.mSupportSourceCode = this.mProjectInfo.GetBooleanAttribute("SupportSource", true);
            this.mSupportControls = this.mProjectInfo.GetBooleanAttribute("SupportControls", true);
            this.mAlwaysRescanSource = this.mProjectInfo.GetBooleanAttribute("AlwaysRescanSource", true);
            this.mAlwaysRescanControls = this.mProjectInfo.GetBooleanAttribute("AlwaysRescanControls", true);
            this.mRuntimeSwitching = this.mProjectInfo.GetBooleanAttribute("RuntimeSwitching", false);
            this.mMaxMLIdForXaml = this.mProjectInfo.GetIntegerAttribute("MaxMLIdForXaml", -1);
            this.mMlHideString = this.mProjectInfo.GetStringAttribute("MlHideCommentString", "MLHIDE");
            // -1 marks a missing attribute. In that case the older boolean "UseNamedResources" is
            // consulted, but only for projects that may use named resources, and the result is
            // NamedResources or MLString.
            int intSourceCodeSupport = this.mProjectInfo.GetIntegerAttribute("SourceCodeSupport", -1);
            if ((intSourceCodeSupport == -1))
            {
                var UseNamedResources = false;
                if ((this.UseNamedResourcesEnabled))
                {
                    UseNamedResources = this.mProjectInfo.GetBooleanAttribute("UseNamedResources", false);
                }

                // Not Found
                if (UseNamedResources)
                {
                    this.mSourceCodeSupport = enumSourceCodeSupport.NamedResources;
                }
                else
                {
                    this.mSourceCodeSupport = enumSourceCodeSupport.MLString;
                }
            }
            else
            {
                // The stored integer is cast as it is. The store-app override is applied later, by
                // the getter and not here.
                this.mSourceCodeSupport = (enumSourceCodeSupport)intSourceCodeSupport;
            }

            // Web projects never use alternative support or the Infragistics and Telerik options.
            // JavaScript is read only for them and forced to false for all other projects.
            if (this.mWebProject)
            {
                this.mAlternativeSupport = false;
                this.mUsesInfragistics = false;
                this.mUsesTelerik = false;
                this.mUsesJavaScript = this.mProjectInfo.GetBooleanAttribute("UsesJavaScript", false);
            }
            else
            {
                this.mAlternativeSupport = this.mProjectInfo.GetBooleanAttribute("AlternativeSupport", false);
                this.mUsesInfragistics = this.mProjectInfo.GetBooleanAttribute("UsesInfragistics", false);
                this.mUsesTelerik = this.mProjectInfo.GetBooleanAttribute("UsesTelerik", false);
                this.mUsesJavaScript = false;
            }

            // When general settings are unavailable, the default is UseAspLiteral. A stored value
            // overrides either default.
            var htmlLocalization = SettingsService.GeneralSettings != null ? SettingsService.GeneralSettings.HtmlLocalization : PlainHtmlLocalization.UseAspLiteral;
            this.mHtmlLocalization = (PlainHtmlLocalization)this.mProjectInfo.GetIntegerAttribute("HtmlLocalization", (int)htmlLocalization);
            this._columnMode = (enumColumnMode)this.mProjectInfo.GetIntegerAttribute("ColumnMode", 0);

            // This must run before the managed-code branch below, because for C++/CLI it decides
            // mManagedCode itself. The setting defaults to true when general settings are
            // unavailable.
            if (this.mCppCli)
            {
                var cliManaged = SettingsService.GeneralSettings != null ? SettingsService.GeneralSettings.CppCliAsManagedCode : true;
                mManagedCode = mProjectInfo.GetBooleanAttribute("HandleCppCliAsManaged", cliManaged);
            }

            if (this.mManagedCode)
            {
                this.mResxForOriginalLang = this.mProjectInfo.GetBooleanAttribute("ResxForOriginalLang", true);
                this.mMfcSatelliteDlls = false;
                this.mMfcPerLanguageRcFile = false;
                this.mMfcSatForOriginalLang = false;
                bool MultiLangResxFileExists = false;
                // Only the project's top-level items are scanned, so a MultiLang.resx inside a
                // folder is not detected. The name match ignores case.
                foreach (EnvDTE.ProjectItem ProjectItem in mProj.ProjectItems)
                {
                    if (ProjectItem.Name.Equals("MultiLang.resx", System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        MultiLangResxFileExists = true;
                    }
                }

                // A stored value wins. Without one, generation defaults to on only when the
                // project uses MLString and MultiLang.resx already exists.
                this.mGenerateMultilangResx = this.mProjectInfo.GetBooleanAttribute("GenerateMultilangResx", ((this.SourceCodeSupport == enumSourceCodeSupport.MLString) & MultiLangResxFileExists));
                this.mGenerateMfcSatelliteDlls = false;
                this.mEnableCodeFix = this.mProjectInfo.GetBooleanAttribute("EnableCodeFix", true);
            }
            else
            {
                // Native code always has a resx for the original language, never generates
                // MultiLang.resx, and never uses the code fix.
                this.mResxForOriginalLang = true;
                this.mGenerateMultilangResx = false;
                this.mEnableCodeFix = false;
                if (this.mCppMfcProject)
                {
                    // Missing C++/MFC settings default both satellite options to true. Non-MFC
                    // native projects get all four MFC flags forced off.
                    bool  mfcSatelliteDllDefault = SettingsService.CppMfcSettings != null ? SettingsService.CppMfcSettings.MfcSatelliteDllDefault : true;
                    bool generateMfcSatelliteDllDefault = SettingsService.CppMfcSettings != null ? SettingsService.CppMfcSettings.GenerateMfcSatelliteDllsDefault : true;
                    this.mMfcSatelliteDlls = this.mProjectInfo.GetBooleanAttribute("MfcSatelliteDlls", mfcSatelliteDllDefault);
                    this.mMfcPerLanguageRcFile = this.mProjectInfo.GetBooleanAttribute("MfcPerLanguageRcFile", false);
                    this.mMfcSatForOriginalLang = this.mProjectInfo.GetBooleanAttribute("MfcSatForOriginalLang", true);
                    this.mGenerateMfcSatelliteDlls = this.mProjectInfo.GetBooleanAttribute("GenerateMfcSatelliteDlls", generateMfcSatelliteDllDefault);
                }
                else
                {
                    this.mMfcSatelliteDlls = false;
                    this.mMfcPerLanguageRcFile = false;
                    this.mMfcSatForOriginalLang = false;
                    this.mGenerateMfcSatelliteDlls = false;
                }

                // atl_CString is the default unmanaged string type.
                this._unmanagedStringClass = (UnmanagedCodeStringType)mProjectInfo.GetIntegerAttribute("UnmanagedStringClass", Convert.ToInt32(UnmanagedCodeStringType.atl_CString));
            }

            // An empty property name tells bindings that every property may have changed.
            this.OnPropertyChanged("");
        }

        /// <summary>
        /// C++ gets a header when handled as managed code and a .cpp file when native. Any language
        /// not listed falls back to the C# name.
        /// </summary>
        public string MlStringModuleName()
        {
            switch (this.mProgrammingLanguage)
            {
                case enumProgrammingLanguage.clVisualBasic:
                    {
                        return "MlString.vb";
                    }

                case enumProgrammingLanguage.clCSharp:
                    {
                        return "MlString.cs";
                    }

                case enumProgrammingLanguage.clCpp:
                    {
                        if (this.ManagedCode)
                        {
                            return "MlString.h";
                        }
                        else
                        {
                            return "MlString.cpp";
                        }
                    }

                default:
                    {
                        return "MlString.cs";
                    }
            }
        }

        /// <summary>
        /// Picks the MlString template from the project kind and then from the project flags, and
        /// returns the resulting project item. C++ projects set the flag to false and return null.
        /// Unknown kinds, and web sites in other languages, return null and leave the flag as the
        /// caller set it.
        /// </summary>
        public async Task<ProjectItem> AddMlStringModule_VB_CSAsync(MultiLangCommon.Ref<bool> MlStringModuleAdded)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            var TemplateFilesObj = new TemplateFiles();
            MultiLangCommon.Ref<ProjectItem> Pit = new MultiLangCommon.Ref<EnvDTE.ProjectItem>(null);
            // Upper-cased with the invariant culture, so the comparison ignores case against the
            // uppercase GUID labels.
            switch ((this.mProj.Kind.ToUpper(System.Globalization.CultureInfo.InvariantCulture)))
            {
                case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}":   // VB project
                    {
                        // Within a VB or C# kind, the order decides: smart device, then web
                        // application, then web site, then store app, then the plain desktop
                        // template.
                        if ((this.mSmartDeviceProject))
                        {
                            await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.SD_VBMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.WebAppCommon)
                        {
                            await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.WebApp_VBMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.WebSite)
                        {
                            await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.Web_VBMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.mWindowsStoreApp)
                        {
                            await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.WinStore_VBMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else
                        {
                            await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.VBMlStringTemplate, MlStringModuleAdded, Pit);
                        }

                        break;
                    }

                case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}":   // VB Smart Device project
                    {
                        await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.SD_VBMlStringTemplate, MlStringModuleAdded, Pit);
                        break;
                    }

                case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}":   // C# project
                    {
                        if ((this.mSmartDeviceProject))
                        {
                            await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.SD_CSMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.WebAppCommon)
                        {
                            await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.WebApp_CSMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.WebSite)
                        {
                            await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.Web_CSMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else if (this.mWindowsStoreApp)
                        {
                            await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.WinStore_CSMlStringTemplate, MlStringModuleAdded, Pit);
                        }
                        else
                        {
                            await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.CSMlStringTemplate, MlStringModuleAdded, Pit);
                        }

                        break;
                    }

                case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}":   // C# Smart Device project
                    {
                        await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.SD_CSMlStringTemplate, MlStringModuleAdded, Pit);
                        break;
                    }

                case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}":  // C++ project
                    {
                        MlStringModuleAdded.Value = false;
                        break;
                    }

                case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}":  // Web Site project
                    {
                        switch (this.mProgrammingLanguage)
                        {
                            case enumProgrammingLanguage.clVisualBasic:
                                {
                                    await AddFileFromTemplateExAsync("MlString.vb", TemplateFilesObj.Web_VBMlStringTemplate, MlStringModuleAdded, Pit);
                                    break;
                                }

                            case enumProgrammingLanguage.clCSharp:
                                {
                                    await AddFileFromTemplateExAsync("MlString.cs", TemplateFilesObj.Web_CSMlStringTemplate, MlStringModuleAdded, Pit);
                                    break;
                                }
                        }

                        break;
                    }
            }

            return Pit.Value;
        }

        /// <summary>
        /// Same as the Ex variant, but the project item it finds or adds is discarded.
        /// </summary>
        public async Task<DialogResult> AddFileFromTemplateAsync(string MlName, string MlTemplate, MultiLangCommon.Ref<bool> FileAdded)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            MultiLangCommon.Ref<ProjectItem> Pit = new MultiLangCommon.Ref<ProjectItem>(null);
            return await this.AddFileFromTemplateExAsync(MlName, MlTemplate, FileAdded, Pit);
        }

        /// <summary>
        /// When the module is already in the project, nothing is touched: FileAdded stays false,
        /// the result is OK and Pit holds the found item. Otherwise, a file already on disk
        /// triggers a prompt. Yes keeps that file, No overwrites it from the template, and Cancel
        /// adds nothing and returns Cancel. The file is added to the project only when AddFile ends
        /// up true.
        /// </summary>
        public async Task<DialogResult> AddFileFromTemplateExAsync(string MlName, string MlTemplate, MultiLangCommon.Ref<bool> FileAdded, Ref<ProjectItem> Pit)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            var Response = DialogResult.OK;
            var ReplaceFile = false;
            var AddFile = false;
            FileAdded.Value = false;
            Pit.Value = await GetPitAsync(MlName);
            if ((Pit.Value == null))
            {
                string strFolder;
                string strFilename;
                strFolder = this.CodeDirectory;
                // CreateDirectory does nothing if the folder exists, so the copy and the existence
                // checks below always have a folder to work in.
                Directory.CreateDirectory(strFolder);
                strFilename = Path.Combine(strFolder, MlName);
                if ((File.Exists(strFilename)))
                {
                    Response = await MultiLangServices.ErrorMessageService.ShowMessageAsync(string.Format(ml.ml_string(44, "{0} already exists in your project directory.\r\nDo you want to use this file?"), MlName), "Multi-Language", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                    if ((Response == DialogResult.Yes))
                    {
                        ReplaceFile = false;
                        AddFile = true;
                        Response = DialogResult.OK;
                    }
                    else if ((Response == DialogResult.No))
                    {
                        ReplaceFile = true;
                        AddFile = true;
                        Response = DialogResult.OK;
                    }
                    else
                    {
                        ReplaceFile = false;
                        AddFile = false;
                    }
                }
                else
                {
                    ReplaceFile = true;
                    AddFile = true;
                }

                if ((ReplaceFile))
                {
                    if ((MlTemplate.IsNullOrEmpty()))
                    {
                        await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml.ml_string(45, "No template file is defined for the MlString module for this type of project."), "Multi-Language", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
                        Response = DialogResult.Cancel;
                        // The template is unusable, so the result is Cancel. A file that already
                        // exists on disk is still added to the project; if there is none, nothing
                        // is added.
                        AddFile = File.Exists(strFilename);
                    }
                    else if ((!File.Exists(MlTemplate)))
                    {
                        await MultiLangServices.ErrorMessageService.ShowMessageAsync(string.Format(ml.ml_string(46, "The template file for the MlString module\r\n{0}\r\ndoes not exist."), MlTemplate), "Multi-Language", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
                        Response = DialogResult.Cancel;
                        AddFile = File.Exists(strFilename);
                    }
                    else
                    {
                        File.Copy(MlTemplate, strFilename, true);
                    }
                }

                if ((AddFile))
                {
                    // C++ and web site projects keep whatever build action the project gives them.
                    // Every other kind compiles the module.
                    Pit.Value = this.mProj.ProjectItems.AddFromFile(strFilename);
                    switch (this.mProj.Kind.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
                    {
                        case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}": // C++ project
                        case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}": // Web Site project
                            {
                                break;
                            }

                        default:
                            {
                                Pit.Value.Properties.Item("BuildAction").Value = prjBuildAction.prjBuildActionCompile;
                                break;
                            }
                    }

                    FileAdded.Value = true;
                }
            }

            return Response;
        }

        /// <summary>
        /// Refreshes a module from its template. If the item is missing, it is first added to the
        /// project from the expected path. Any open editor on it is closed without saving, so
        /// unsaved buffer changes are discarded before the file is replaced. A missing template
        /// only shows a message, and the build action is still set afterwards.
        /// </summary>
        public async Task ReplaceFileFromTemplateAsync(string MlName, string MlTemplate)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            var Pit = await this.GetPitAsync(MlName);
            if ((Pit == null))
            {
                Directory.CreateDirectory(this.CodeDirectory);
                string strNewFilename = Path.Combine(this.CodeDirectory, MlName);
                Pit = this.mProj.ProjectItems.AddFromFile(strNewFilename);
            }

            if ((Pit.get_IsOpen("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}") || Pit.get_IsOpen("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")))
            {
                Pit.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}").Close(vsSaveChanges.vsSaveChangesNo);
            }

            string strFilename = Pit.get_FileNames(0);
            if ((MlTemplate.IsNullOrEmpty()))
            {
                await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml.ml_string(45, "No template file is defined for the MlString module for this type of project."), "Multi-Language", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
            }
            else if ((!File.Exists(MlTemplate)))
            {
                await MultiLangServices.ErrorMessageService.ShowMessageAsync(string.Format(ml.ml_string(46, "The template file for the MlString module\r\n{0}\r\ndoes not exist."), MlTemplate), "Multi-Language", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
            }
            else
            {
                File.Copy(MlTemplate, strFilename, true);
            }

            switch (this.mProj.Kind.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
            {
                case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}": // C++ project
                case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}": // Web Site project
                    {
                        break;
                    }

                default:
                    {
                        Pit.Properties.Item("BuildAction").Value = prjBuildAction.prjBuildActionCompile;
                        break;
                    }
            }
        }

        /// <summary>
        /// Searches the whole project tree, folders included. It returns null when no item matches.
        /// </summary>
        public async Task<ProjectItem> GetPitAsync(string FileName)
        {
            await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            var Pit = ProjectUtil.FindProjectItemRecursive(this.mProj.ProjectItems, FileName);
            return Pit;
        }

        /// <summary>
        /// Only applies when a &lt;project&gt;.projitems file sits in the base directory; without
        /// one, nothing happens. Every EmbeddedResource whose Include file name matches, ignoring
        /// folder and case, gets a LogicalName of "&lt;project&gt;.Properties.Resources.resources".
        /// Example: project App, Include Strings\Resources.resx and argument resources.resx give
        /// App.Properties.Resources.resources. The file is saved only if a node was added or
        /// changed.
        /// </summary>
        public void AddLogicalName(string resourceFilename)
        {
            string projItemsFileName = Path.Combine(this.mBaseDirectory, this.mProjectName + ".projitems");
            if (File.Exists(projItemsFileName))
            {
                bool changed = false;
                var projItemsDocument = new XmlDocument();
                projItemsDocument.Load(projItemsFileName);
                // Only ItemGroup elements directly under the root element are searched.
                foreach (XmlNode itemGroupNode in projItemsDocument.DocumentElement.ChildNodes)
                {
                    if (itemGroupNode.Name == "ItemGroup")
                    {
                        foreach (XmlNode resourceNode in itemGroupNode.ChildNodes)
                        {
                            if (resourceNode.Name == "EmbeddedResource")
                            {
                                foreach (XmlAttribute attribute in resourceNode.Attributes)
                                {
                                    if (attribute.Name == "Include" && Path.GetFileName(attribute.Value).EqualsNoCase(resourceFilename))
                                    {
                                        string logicalName = this.mProjectName + ".Properties.Resources.resources";
                                        XmlNode logicalNameNode = resourceNode.ChildNodes.Cast<XmlNode>().FirstOrDefault(x => x.Name == "LogicalName");
                                        if (logicalNameNode == null)
                                        {
                                            // The new element is created in the MSBuild namespace,
                                            // so it sits in the same namespace as the rest of the
                                            // project XML.
                                            logicalNameNode = projItemsDocument.CreateNode(XmlNodeType.Element, "LogicalName", "http://schemas.microsoft.com/developer/msbuild/2003");
                                            logicalNameNode.InnerText = logicalName;
                                            resourceNode.AppendChild(logicalNameNode);
                                            changed = true;
                                        }
                                        else if (!logicalNameNode.InnerText.Trim().EqualsNoCase(logicalName))
                                        {
                                            logicalNameNode.InnerText = logicalName;
                                            changed = true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                if (changed)
                {
                    projItemsDocument.Save(projItemsFileName);
                }
            }
        }

        #region "Methods, General"
        /// <summary>
        /// Locates an existing store by file suffix. A project _mlp.xml counts only together with a
        /// _mlt.xml somewhere in the solution; without one, the search moves on to the single-file
        /// suffixes in this order: _ml.xml, then _ml.sdf or _ml.mlsdf, then _ml.mlb or _ml.mdb. All
        /// out values are reset first, so a caller sees at most one kind of match reported.
        /// </summary>
        private void FindDataStore(ref string XmlFileName, ref bool XmlFileFound, ref string MdbFileName, ref bool MdbFileFound, ref string SdfFileName, ref bool SdfFileFound, ref string XmlProjectInfoName, ref string XmlTranslationStoreName, ref bool XmlFilePairFound)
        {
            XmlFileName = null;
            XmlFileFound = false;
            MdbFileName = null;
            MdbFileFound = false;
            SdfFileName = null;
            SdfFileFound = false;
            XmlProjectInfoName = null;
            XmlTranslationStoreName = null;
            XmlFilePairFound = false;
            Microsoft.VisualStudio.Shell.ThreadHelper.ThrowIfNotOnUIThread("ProjectInfoEx.FindDataStore");

            EnvDTE.ProjectItem ProjectItemFound = null;
            ProjectItemFound = MultiLangDteUtil.ProjectUtil.FindProjectItemEndsWithRecursive2(this.mProj.ProjectItems, "_mlp.xml");
            if ((ProjectItemFound != null))
            {
                XmlProjectInfoName = ProjectItemFound.get_FileNames(0);
                XmlTranslationStoreName = MultiLangDteUtil.ProjectUtil.FindSolutionItemEndsWith(this._dte.Solution, "_mlt.xml");
                // The pair counts only if a translation-store file name was actually found.
                XmlFilePairFound = XmlTranslationStoreName.HasContent();
            }

            if ((!XmlFilePairFound))
            {
                // This reassigns ProjectItemFound. If a _mlp.xml had no partner and no single file
                // exists, the variable is null again and the _mlp.xml item is not reconfigured
                // below.
                ProjectItemFound = MultiLangDteUtil.ProjectUtil.FindProjectItemEndsWithRecursive2(this.mProj.ProjectItems, "_ml.xml");
                if ((ProjectItemFound != null))
                {
                    XmlFileName = ProjectItemFound.get_FileNames(0);
                    XmlFileFound = true;
                }
                else
                {
                    ProjectItemFound = MultiLangDteUtil.ProjectUtil.FindProjectItemEndsWithRecursive2(this.mProj.ProjectItems, "_ml.sdf", "_ml.mlsdf");
                    if ((ProjectItemFound != null))
                    {
                        SdfFileName = ProjectItemFound.get_FileNames(0);
                        SdfFileFound = true;
                    }
                    else
                    {
                        ProjectItemFound = MultiLangDteUtil.ProjectUtil.FindProjectItemEndsWithRecursive2(this.mProj.ProjectItems, "_ml.mlb", "_ml.mdb");
                        if ((ProjectItemFound != null))
                        {
                            MdbFileName = ProjectItemFound.get_FileNames(0);
                            MdbFileFound = true;
                        }
                    }
                }
            }

            // The found store file is turned into a non-compiled AdditionalFiles item with no
            // custom tool. Only the project-level item is changed; a solution-level _mlt.xml is
            // not. Project types that lack these properties throw, and the catch ignores that.
            if ((ProjectItemFound != null))
            {
                try
                {
                    if ((ProjectItemFound.Properties.Item("ItemType").Value.ToString() != "AdditionalFiles"))
                    {
                        ProjectItemFound.Properties.Item("BuildAction").Value = prjBuildAction.prjBuildActionNone;
                        ProjectItemFound.Properties.Item("ItemType").Value = "AdditionalFiles";
                        ProjectItemFound.Properties.Item("CustomTool").Value = "";
                        ProjectItemFound.Properties.Item("CustomToolNamespace").Value = "";
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// The project is resolved through its unique name to a hierarchy and then to its GUID.
        /// IVsSolution4 unloads it with the status of a user-initiated unload.
        /// </summary>
        public void Unload(EnvDTE.Project DTEProject)
        {
            Microsoft.VisualStudio.Shell.ThreadHelper.ThrowIfNotOnUIThread("ProjectInfoEx.Unload");
            var VisualStudioSolution = MultiLangServices.GlobalService.ServiceProvider.GetService(typeof(Microsoft.VisualStudio.Shell.Interop.SVsSolution)) as IVsSolution;
            var VisualStudioSolution4 = MultiLangServices.GlobalService.ServiceProvider.GetService(typeof(Microsoft.VisualStudio.Shell.Interop.SVsSolution)) as IVsSolution4;
            IVsHierarchy ivbHierarchy = null;
            VisualStudioSolution.GetProjectOfUniqueName(DTEProject.UniqueName, out ivbHierarchy);
            Guid projectGuid;
            VisualStudioSolution.GetGuidOfProject(ivbHierarchy, out projectGuid);
            VisualStudioSolution4.UnloadProject(ref projectGuid, (uint)_VSProjectUnloadStatus.UNLOADSTATUS_UnloadedByUser);
        }

        /// <summary>
        /// Same lookup as Unload, then the project is reloaded through IVsSolution4.
        /// </summary>
        public void Reload(EnvDTE.Project DTEProject)
        {
            Microsoft.VisualStudio.Shell.ThreadHelper.ThrowIfNotOnUIThread("ProjectInfoEx.Reload");
            var VisualStudioSolution = MultiLangServices.GlobalService.ServiceProvider.GetService(typeof(Microsoft.VisualStudio.Shell.Interop.SVsSolution)) as IVsSolution;
            var VisualStudioSolution4 = MultiLangServices.GlobalService.ServiceProvider.GetService(typeof(Microsoft.VisualStudio.Shell.Interop.SVsSolution)) as IVsSolution4;
            IVsHierarchy ivbHierarchy = null;
            VisualStudioSolution.GetProjectOfUniqueName(DTEProject.UniqueName, out ivbHierarchy);
            Guid projectGuid;
            VisualStudioSolution.GetGuidOfProject(ivbHierarchy, out projectGuid);
            VisualStudioSolution4.ReloadProject(ref projectGuid);
        }

        /// <summary>
        /// Returns true only when the value changed. CallerMemberName fills both names with the
        /// calling property's name. Callers pass databaseName where the attribute key differs, as
        /// SupportSourceCode does with "SupportSource".
        /// </summary>
        protected virtual bool StoreBoolProperty(ref bool storage, bool value, [CallerMemberName] string propertyName = null, [CallerMemberName] string databaseName = null)
        {
            // Equal values stop here, with no notification and no write. Setting a property to its
            // current value is therefore free.
            if (object.Equals(storage, value))
            {
                return false;
            }

            storage = value;
            OnPropertyChanged(propertyName);
            if ((!this.mEditMode))
            {
                this.mProjectInfo.SetBooleanAttributeAsync(databaseName, value);
            }

            return true;
        }

        protected virtual bool StoreStringProperty(ref string storage, string value, [CallerMemberName] string propertyName = null, [CallerMemberName] string databaseName = null)
        {
            if (object.Equals(storage, value))
            {
                return false;
            }

            storage = value;
            OnPropertyChanged(propertyName);
            if ((!this.mEditMode))
            {
                this.mProjectInfo.SetStringAttributeAsync(databaseName, value);
            }

            return true;
        }

        protected virtual bool StoreIntProperty(ref int storage, int value, [CallerMemberName] string propertyName = null, [CallerMemberName] string databaseName = null)
        {
            if (object.Equals(storage, value))
            {
                return false;
            }

            storage = value;
            OnPropertyChanged(propertyName);
            if ((!this.mEditMode))
            {
                this.mProjectInfo.SetIntegerAttributeAsync(databaseName, value);
            }

            return true;
        }

        /// <summary>
        /// Enums are written as integers, converted with the invariant culture. SourceCodeSupport
        /// and HtmlLocalization use the boolean result to decide whether to raise their extra
        /// notifications.
        /// </summary>
        protected virtual bool StoreEnumProperty<T>(ref T storage, T value, [CallerMemberName] string propertyName = null, [CallerMemberName] string databaseName = null)
        {
            if (object.Equals(storage, value))
            {
                return false;
            }

            storage = value;
            OnPropertyChanged(propertyName);
            if ((!this.mEditMode))
            {
                this.mProjectInfo.SetIntegerAttributeAsync(databaseName, Convert.ToInt32(value, System.Globalization.CultureInfo.InvariantCulture));
            }

            return true;
        }

        /// <summary>
        /// No snapshot is taken. CancelEdit restores the settings by rereading the project info,
        /// which still holds the old values because setters do not write during edit mode. Calling
        /// this again while already editing changes nothing.
        /// </summary>
        public void BeginEdit()
        {
            this.mEditMode = true;
        }

        public void CancelEdit()
        {
            // Only acts while editing. Leaving edit mode before the reload is harmless, because
            // InitAttributesFromProjectInfo assigns fields directly and writes nothing.
            if ((this.mEditMode))
            {
                this.mEditMode = false;
                this.InitAttributesFromProjectInfo();
            }
        }

        public void EndEdit()
        {
            // IEditableObject.EndEdit is synchronous, so this starts the async write and returns
            // without waiting for it.
            this.EndEditAsync();
        }

        /// <summary>
        /// Writes every edited setting in one bulk update, then leaves edit mode, and it only acts
        /// while editing. Attributes not listed here, such as Dirty, MaxMLIdForXaml and
        /// OriginalLanguageIetfTag, are not written by this method.
        /// </summary>
        public async Task EndEditAsync()
        {
            if ((this.mEditMode))
            {
                this.mEditMode = false;
                if ((this.mProjectInfo != null))
                {
                    // The bulk update opened here is closed by the DecrementBulkUpdateAsync call
                    // at the end of the block.
                    this.mProjectInfo.IncrementBulkUpdate();
                    await this.mProjectInfo.SetBooleanAttributeAsync("GenerateMultilangResx", this.mGenerateMultilangResx);
                    await this.mProjectInfo.SetIntegerAttributeAsync("SourceCodeSupport", (int)this.mSourceCodeSupport);
                    await this.mProjectInfo.SetBooleanAttributeAsync("ResxForOriginalLang", this.mResxForOriginalLang);
                    await this.mProjectInfo.SetStringAttributeAsync("MlHideCommentString", this.mMlHideString);
                    await this.mProjectInfo.SetBooleanAttributeAsync("SupportSource", this.mSupportSourceCode);
                    await this.mProjectInfo.SetBooleanAttributeAsync("SupportControls", this.mSupportControls);
                    await this.mProjectInfo.SetBooleanAttributeAsync("AlwaysRescanSource", this.mAlwaysRescanSource);
                    await this.mProjectInfo.SetBooleanAttributeAsync("AlwaysRescanControls", this.mAlwaysRescanControls);
                    await this.mProjectInfo.SetBooleanAttributeAsync("HandleCppCliAsManaged", this.mManagedCode);
                    await this.mProjectInfo.SetBooleanAttributeAsync("MfcSatelliteDlls", this.mMfcSatelliteDlls);
                    await this.mProjectInfo.SetBooleanAttributeAsync("GenerateMfcSatelliteDlls", this.mGenerateMfcSatelliteDlls);
                    await this.mProjectInfo.SetBooleanAttributeAsync("MfcPerLanguageRcFile", this.mMfcPerLanguageRcFile);
                    await this.mProjectInfo.SetBooleanAttributeAsync("MfcSatForOriginalLang", this.mMfcSatForOriginalLang);
                    await this.mProjectInfo.SetBooleanAttributeAsync("AlternativeSupport", this.mAlternativeSupport);
                    await this.mProjectInfo.SetBooleanAttributeAsync("RuntimeSwitching", this.mRuntimeSwitching);
                    await this.mProjectInfo.SetBooleanAttributeAsync("UsesTelerik", this.mUsesTelerik);
                    await this.mProjectInfo.SetBooleanAttributeAsync("UsesInfragistics", this.mUsesInfragistics);
                    await this.mProjectInfo.SetBooleanAttributeAsync("UsesJavaScript", this.mUsesJavaScript);
                    await this.mProjectInfo.SetIntegerAttributeAsync("HtmlLocalization", (int)this.mHtmlLocalization);
                    await this.mProjectInfo.SetBooleanAttributeAsync("EnableCodeFix", this.mEnableCodeFix);
                    await this.mProjectInfo.SetIntegerAttributeAsync("ColumnMode", (int)(this._columnMode));
                    await this.mProjectInfo.SetIntegerAttributeAsync("UnmanagedStringClass", Convert.ToInt32(this._unmanagedStringClass));
                    if ((this.mCppCli))
                    {
                        await this.mProjectInfo.SetBooleanAttributeAsync("HandleCppCliAsManaged", this.mManagedCode);
                    }

                    await this.mProjectInfo.DecrementBulkUpdateAsync();
                }
            }
        }
        #endregion
    }
}
