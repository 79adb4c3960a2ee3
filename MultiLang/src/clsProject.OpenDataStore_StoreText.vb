' Opens and closes a project's translation data store and writes single translations into it, also
' copying them into a global database when one is configured. OpenDataStore and InitInactive both
' call FindDataStore and choose a store backend from the flags it returns, filling mProjectInfo
' and, when opening for active use, mTranslationStore. In the solution-level XML case one
' translation store is shared across projects through SolutionLevelTS, and CloseDatabase does not
' dispose that shared store. Once a store is open, InitAttributesFromProjectInfo and
' GetOriginalLanguageFromProjectInfo load project settings from mProjectInfo attributes.
' StoreText, DropText and CloneStringId then work through mTranslationStore, and LicenseCheck caps
' how many translations an unlicensed setup may store.
Imports System.Windows.Forms

Partial Friend Class clsProject
    Implements IDisposable
    Implements System.ComponentModel.IEditableObject
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Private member variables"
#End Region

    ''' <summary>
    ''' Opens the store for active use. It returns OK only when both the project info and the
    ''' translation store initialise, and Cancel otherwise. The attribute reads at the end use
    ''' mProjectInfo, so every branch must leave it assigned.
    ''' </summary>
    Public Overloads Function OpenDataStore() As System.Windows.Forms.DialogResult
        Dim bOk As Boolean
        Dim AccessFileName As String = Nothing
        Dim bUsesAccess As Boolean = False
        Dim SqlServerCeFileName As String = Nothing
        Dim bUsesSqlServerCE As Boolean = False
        Dim SQLiteFileName As String = Nothing
        Dim bUsesSqlLite As Boolean = False
        Dim SolutionTranslationsFileName As String = Nothing
        Dim SolutionLevelProjectFileName As String = Nothing
        Dim bUsesSolutionLevelXML As Boolean = False
        Dim bSuccess As Boolean = False
        ' The result starts as OK and changes only when initialisation fails below.
        Dim DialogResult As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK

        'Check whether to use Access or XML database
        FindDataStore(AccessFileName, bUsesAccess, SqlServerCeFileName, bUsesSqlServerCE, SQLiteFileName, bUsesSqlLite, SolutionLevelProjectFileName, SolutionTranslationsFileName, bUsesSolutionLevelXML)

        ' The branches are tested in a fixed order. When FindDataStore reports more than one
        ' existing store, the solution-level XML store wins, then Access, then SQL Server CE, then
        ' SQLite.
        If bUsesSolutionLevelXML Then
            mProjectStorage = enumProjectStorage.SolutionLevelXML
            mProjectInfo = New PdbXml_ProjectInfo
            bSuccess = mProjectInfo.InitForProject(mProj, oDte, False, SolutionLevelProjectFileName)
            ' When an earlier project has already opened the shared solution translations, that
            ' instance is reused and counts as initialised. Only the project info object is
            ' created per project.
            If SolutionLevelTS IsNot Nothing Then
                mTranslationStore = SolutionLevelTS
                bOk = True
            Else
                mTranslationStore = New PdbXml_TranslationStore
                bOk = mTranslationStore.InitForProject(mProj, oDte, False, SolutionTranslationsFileName)
                ' The shared store is cached only on success, so a failed initialisation is
                ' attempted again by the next project that opens.
                If bOk Then SolutionLevelTS = mTranslationStore
            End If
        ElseIf bUsesAccess Then
            mProjectStorage = enumProjectStorage.SingleXML
            ' One object serves as both project info and translation store. InitForProject is
            ' called on it twice, once through each reference, with the same file name. The two
            ' SQL branches below follow the same pattern.
            mProjectInfo = New MultiLangProjectDatabase.MdbTranslationStore
            mTranslationStore = mProjectInfo
            bSuccess = mProjectInfo.InitForProject(mProj, oDte, False, AccessFileName)
            bOk = mTranslationStore.InitForProject(mProj, oDte, False, AccessFileName)
        ElseIf bUsesSqlServerCE Then
            mProjectStorage = enumProjectStorage.AccessDatabase
            mProjectInfo = New MultiLangProjectDatabase.MdbTranslationStore
            mTranslationStore = mProjectInfo
            bSuccess = mProjectInfo.InitForProject(mProj, oDte, False, SqlServerCeFileName)
            bOk = mTranslationStore.InitForProject(mProj, oDte, False, SqlServerCeFileName)
        ElseIf bUsesSqlLite Then
            mProjectStorage = enumProjectStorage.SqlCompactDatabase
            mProjectInfo = New MultiLangProjectDatabase.PdbSqlCompact
            mTranslationStore = mProjectInfo
            bSuccess = mProjectInfo.InitForProject(mProj, oDte, False, SQLiteFileName)
            bOk = mTranslationStore.InitForProject(mProj, oDte, False, SQLiteFileName)
        Else
            ' Both Access and XML do not exist -> 
            '  first look at AddInSettings.DefaultProjectStorage
            '  which storage is configured, then use that storage type
            mProjectStorage = AddInSettings.DefaultProjectStorage

            ' No store exists yet, so a file name is built from the data directory, the project
            ' name and a suffix chosen by the configured storage kind. For example, data directory
            ' C:\Data, project App and SqlCompactDatabase give C:\Data\App_ml.mlsdf. A configured
            ' solution-level default is mapped to SingleXML, so this branch never creates a
            ' solution-level store.
            Select Case mProjectStorage
                Case enumProjectStorage.AccessDatabase   ' not supported any more, but in case someone
                    ' configured it by mistake...
                    SqlServerCeFileName = mDataDirectory & "\" & mProjectName & "_ml.mlb"
                Case enumProjectStorage.SingleXML
                    SqlServerCeFileName = mDataDirectory & "\" & mProjectName & "_ml.xml"
                Case enumProjectStorage.SqlCompactDatabase
                    SqlServerCeFileName = mDataDirectory & "\" & mProjectName & "_ml.mlsdf"
                Case Else '   Solution Level
                    mProjectStorage = enumProjectStorage.SingleXML
                    SqlServerCeFileName = mDataDirectory & "\" & mProjectName & "_ml.xml"
            End Select

            ' After the first Select, mProjectStorage holds one of the three values listed here,
            ' so mProjectInfo is always assigned before InitForProject is called. AccessDatabase
            ' and SingleXML share the same store class.
            Select Case mProjectStorage
                Case enumProjectStorage.AccessDatabase, enumProjectStorage.SingleXML
                    mProjectInfo = New MdbTranslationStore
                    mTranslationStore = mProjectInfo
                Case enumProjectStorage.SqlCompactDatabase
                    mProjectInfo = New PdbSqlCompact
                    mTranslationStore = mProjectInfo
            End Select
            ' This is the only branch that passes True as the third argument to InitForProject;
            ' every branch that opens an existing file passes False.
            bSuccess = mProjectInfo.InitForProject(mProj, oDte, True, SqlServerCeFileName)
            bOk = mTranslationStore.InitForProject(mProj, oDte, True, SqlServerCeFileName)

            ' MFC satellite defaults come from CppMfcSettings only when a new store is created
            ' here. Existing stores keep their saved values, which InitAttributesFromProjectInfo
            ' reads.
            If Not mManagedCode Then
                MfcSatelliteDlls = CppMfcSettings.MfcSatelliteDllDefault
                GenerateMfcSatelliteDlls = CppMfcSettings.GenerateMfcSatelliteDllsDefault
            End If

            If mManagedCode Then ResxForOriginalLang = False
            ' The Dirty attribute written here for a new managed project is read back into mDirty
            ' a few lines below.
            If mManagedCode Then mProjectInfo.SetBooleanAttribute("Dirty", True)
        End If

            ' Both initialisations must succeed. On failure mProjectInitState is left unchanged,
            ' and the attribute reads below still run against mProjectInfo.
            If bOk AndAlso bSuccess Then
                mProjectInitState = ProjectInitialisationState.InitialisedActive
            Else
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If

            ' workaround for bug in Resx Manager License check
            If Not MultiLangServices.LicenseService.IsLicensed Then Me.TranslationStore.CheckHashAttribute()

            ' mDirty and the hide marker are loaded on every path, including failed ones. When no
            ' marker attribute is stored, the marker defaults to MLHIDE.
            mDirty = mProjectInfo.GetBooleanAttribute("Dirty", False)
            mMlHideString = mProjectInfo.GetStringAttribute("MlHideCommentString", "MLHIDE")

            Return DialogResult

    End Function

    ''' <summary>
    ''' Resolves the original language in two steps: first from the stored IETF tag, then from the
    ''' integer LCID attribute. If neither produces a valid CultureInfo, mOriginalCultureInfo ends
    ''' as Nothing. For example, an empty tag with a stored LCID of 1031 yields the de-DE culture,
    ''' and its Name becomes mOriginalIetfTag.
    ''' </summary>
    Public Sub GetOriginalLanguageFromProjectInfo()
        mOriginalCultureInfo = Nothing
        mOriginalIetfTag = mProjectInfo.GetStringAttribute("OriginalLanguageIetfTag", "")
        ' An empty tag skips straight to the LCID fallback. A tag that CultureInfo rejects throws,
        ' and the handler clears both fields so the fallback runs.
        If mOriginalIetfTag.Length > 0 Then
            Try
                mOriginalCultureInfo = New Globalization.CultureInfo(mOriginalIetfTag)
            Catch
                mOriginalCultureInfo = Nothing
                mOriginalIetfTag = Nothing
            End Try
        End If
        If mOriginalCultureInfo Is Nothing Then
            ' Then we try the integer lcid value of the original language
            Dim OriginalLanguage As Integer = mProjectInfo.GetIntegerAttribute("OriginalLanguage", 0)
            ' Zero is the default returned when no LCID attribute is stored, so no culture is
            ' attempted in that case.
            If OriginalLanguage <> 0 Then
                Try
                    mOriginalCultureInfo = New Globalization.CultureInfo(OriginalLanguage)
                    mOriginalIetfTag = mOriginalCultureInfo.Name
                Catch ex As Exception
                    mOriginalCultureInfo = Nothing
                    mOriginalIetfTag = Nothing
                End Try
            End If
        End If

    End Sub


    ''' <summary>
    '''   Initialises the various store objects after loading projects
    '''   in an inactive state
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitInactive()

        ' Runs only while the project is uninitialised or has no project info. After a store is
        ' found, the state becomes InitialisedInactive, so repeated calls do nothing until
        ' CloseDatabase resets it. Unlike OpenDataStore, the per-project branches create only
        ' mProjectInfo, and init results are ignored. When no existing store is found, nothing is
        ' created and the state stays as it was.
        If mProjectInitState = ProjectInitialisationState.NotInitialised OrElse mProjectInfo Is Nothing Then
            Dim AccessFileName As String = Nothing
            Dim bUsesAccess As Boolean = False
            Dim SqlServerCeFileName As String = Nothing
            Dim bUsesSqlServerCE As Boolean = False
            Dim SQLiteFileName As String = Nothing
            Dim bUsesSqlLite As Boolean = False
            Dim SolutionTranslationsFileName As String = Nothing
            Dim SolutionLevelProjectFileName As String = Nothing
            Dim bUsesSolutionLevelXML As Boolean = False

            'Check whether to use Access or XML database
            FindDataStore(AccessFileName, bUsesAccess, _
                          SqlServerCeFileName, bUsesSqlServerCE, _
                          SQLiteFileName, bUsesSqlLite, _
                          SolutionLevelProjectFileName, SolutionTranslationsFileName, bUsesSolutionLevelXML)

            If bUsesSolutionLevelXML Then
                mProjectStorage = enumProjectStorage.SolutionLevelXML
                mProjectInfo = New PdbXml_ProjectInfo
                mProjectInfo.InitForProject(mProj, oDte, False, SolutionLevelProjectFileName)
                ' The shared solution translation store is reused if present. Otherwise it is
                ' created and cached whatever its InitForProject returns, unlike in OpenDataStore.
                If Not SolutionLevelTS Is Nothing Then
                    mTranslationStore = SolutionLevelTS
                Else
                    mTranslationStore = New PdbXml_TranslationStore
                    mTranslationStore.InitForProject(mProj, oDte, False, SolutionTranslationsFileName)
                    SolutionLevelTS = mTranslationStore
                End If
                mProjectInitState = ProjectInitialisationState.InitialisedInactive
            ElseIf bUsesAccess Then
                mProjectStorage = enumProjectStorage.SingleXML
                mProjectInfo = New MultiLangProjectDatabase.MdbTranslationStore
                mProjectInfo.InitForProject(mProj, oDte, False, AccessFileName)
                mProjectInitState = ProjectInitialisationState.InitialisedInactive
            ElseIf bUsesSqlServerCE Then
                mProjectStorage = enumProjectStorage.AccessDatabase
                mProjectInfo = New MultiLangProjectDatabase.MdbTranslationStore
                mProjectInfo.InitForProject(mProj, oDte, False, SqlServerCeFileName)
                mProjectInitState = ProjectInitialisationState.InitialisedInactive
            ElseIf bUsesSqlLite Then
                mProjectStorage = enumProjectStorage.SqlCompactDatabase
                mProjectInfo = New MultiLangProjectDatabase.PdbSqlCompact
                mProjectInfo.InitForProject(mProj, oDte, False, SQLiteFileName)
                mProjectInitState = ProjectInitialisationState.InitialisedInactive
            End If

            ' Language and attributes are loaded only when a store was actually found. BulkUpdate
            ' is switched off last, after these reads.
            If mProjectInitState = ProjectInitialisationState.InitialisedInactive Then
                GetOriginalLanguageFromProjectInfo()
                InitAttributesFromProjectInfo()
                mProjectInfo.BulkUpdate = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Releases the stores and result sets and resets the state to NotInitialised, so InitInactive
    ''' or OpenDataStore will set up again. The shared solution translation store is skipped because
    ''' SolutionLevelTS keeps it for later opens. mProjectInfo is only released; in the
    ''' single-object backends it is the same instance already disposed through mTranslationStore.
    ''' </summary>
    Public Sub CloseDatabase()
        If Not mTranslationStore Is Nothing Then
            If mTranslationStore IsNot SolutionLevelTS Then
                mTranslationStore.Dispose()
            End If
            mTranslationStore = Nothing
        End If
        If Not mProjectInfo Is Nothing Then
            mProjectInfo = Nothing
        End If
        mProjectInitState = ProjectInitialisationState.NotInitialised
        If Not mSourceResultsSet Is Nothing Then
            mSourceResultsSet.Dispose()
            mSourceResultsSet = Nothing
        End If
        If Not mControlsResultsSet Is Nothing Then
            mControlsResultsSet.Dispose()
            mControlsResultsSet = Nothing
        End If
    End Sub

#Region "Public Properties"
    Public Overrides Function ToString() As String
        Return mProjectName
    End Function
    ''' <summary>
    ''' Web sites take the last segment of the base directory as their name, and other projects take
    ''' the project file name without its extension. For example, C:\Src\App\App.vbproj gives App. A
    ''' base directory ending in a backslash yields an empty name.
    ''' </summary>
    Public Sub ReinitialiseProjectName()
        If WebSite Then
            ' We have to use the base directory for WebSites
            mProjectName = System.IO.Path.GetFileNameWithoutExtension(mBaseDirectory)
        Else
            ' Here we need the project file name
            mProjectName = System.IO.Path.GetFileNameWithoutExtension(mProj.FullName)
        End If
    End Sub
    ''' <summary>
    ''' Copies stored settings from mProjectInfo into fields, each with the default used when the
    ''' attribute is absent, so mProjectInfo must be set first. Order matters: SourceCodeSupport is
    ''' set before it serves as the default for GenerateMultilangResx, and the C++/CLI override of
    ''' mManagedCode happens before the managed and native branch.
    ''' </summary>
    Public Sub InitAttributesFromProjectInfo()
        Dim bUseNamedResources As Boolean
        mSupportSourceCode = mProjectInfo.GetBooleanAttribute("SupportSource", True)
        mSupportControls = mProjectInfo.GetBooleanAttribute("SupportControls", True)
        mAlwaysRescanSource = mProjectInfo.GetBooleanAttribute("AlwaysRescanSource", True)
        mAlwaysRescanControls = mProjectInfo.GetBooleanAttribute("AlwaysRescanControls", True)
        ' PerformInitialScan dialog is available after source code specific settings
        mPerformInitialScan = mProjectInfo.GetBooleanAttribute("PerformInitialScan", True)
        ' this is not used in the dialog, set by menu
        mRuntimeSwitching = mProjectInfo.GetBooleanAttribute("RuntimeSwitching", False)

        ' -1 is the value used when no maximum XAML ID has been stored.
        mMaxMLIdForXaml = mProjectInfo.GetIntegerAttribute("MaxMLIdForXaml", -1)

        ' the dialog also contains the UseNamedResources checkbox, but this is only used for C#
        ' when starting the scan.

        Dim SourceCodeSupportInt As Integer = mProjectInfo.GetIntegerAttribute("SourceCodeSupport", -1)
        ' -1 means no SourceCodeSupport value is stored. The mode is then derived from the
        ' UseNamedResources boolean, which is honoured only when UseNamedResourcesEnabled is set.
        ' A stored integer is cast straight to the enum with no range check.
        If SourceCodeSupportInt = -1 Then
            ' Backward compatibility
            bUseNamedResources = False
            If UseNamedResourcesEnabled Then bUseNamedResources = mProjectInfo.GetBooleanAttribute("UseNamedResources", False)
            If bUseNamedResources Then
                mSourceCodeSupport = enumSourceCodeSupport.NamedResources
            Else
                mSourceCodeSupport = enumSourceCodeSupport.MLString
            End If
        Else
            mSourceCodeSupport = CType(SourceCodeSupportInt, enumSourceCodeSupport)
        End If

        ' These options only apply to WinForms
        If mWebProject Then
            ' Web projects force the WinForms-only options off and read only the JavaScript flag.
            ' Other projects do the reverse.
            mAlternativeSupport = False
            mScanInitComp = False
            mUsesInfragistics = False
            mUsesTelerik = False
            mUsesJavaScript = mProjectInfo.GetBooleanAttribute("UsesJavaScript", False)
        Else
            mAlternativeSupport = mProjectInfo.GetBooleanAttribute("AlternativeSupport", False)
            mScanInitComp = mProjectInfo.GetBooleanAttribute("ScanInitializeComponents", False)
            mUsesInfragistics = mProjectInfo.GetBooleanAttribute("UsesInfragistics", False)
            mUsesTelerik = mProjectInfo.GetBooleanAttribute("UsesTelerik", False)
            mUsesJavaScript = False
        End If
        ' The default comes from the add-in's global HtmlLocalization setting, so projects without
        ' their own value follow that setting.
        mHtmlLocalization = CType(mProjectInfo.GetIntegerAttribute("HtmlLocalization", CInt(AddInSettings.HtmlLocalization)), MultiLangServices.PlainHtmlLocalization)

        ' For C++/CLI projects a per-project attribute decides whether to treat the code as
        ' managed, using the add-in setting as the default. This must run before the branch that
        ' follows.
        If mCppCli Then mManagedCode = mProjectInfo.GetBooleanAttribute("HandleCppCliAsManaged", AddInSettings.CppCliAsManagedCode)

        If mManagedCode Then
            ' The default for ResxForOriginalLanguage is True
            mResxForOriginalLang = mProjectInfo.GetBooleanAttribute("ResxForOriginalLang", True)
            mMfcSatelliteDlls = False
            mMfcPerLanguageRcFile = False
            mMfcSatForOriginalLang = False
            ' The default for generating multilingual resx is True only when source support is
            ' MLString, as set earlier in this method.
            mGenerateMultilangResx = mProjectInfo.GetBooleanAttribute("GenerateMultilangResx", Me.SourceCodeSupport = enumSourceCodeSupport.MLString)
            GenerateMfcSatelliteDlls = False
        Else
            ' Native projects always keep original-language resources, and their MFC options fall
            ' back to the CppMfcSettings defaults.
            mResxForOriginalLang = True
            mMfcSatelliteDlls = mProjectInfo.GetBooleanAttribute("MfcSatelliteDlls", CppMfcSettings.MfcSatelliteDllDefault)
            mMfcPerLanguageRcFile = mProjectInfo.GetBooleanAttribute("MfcPerLanguageRcFile", False)
            mMfcSatForOriginalLang = mProjectInfo.GetBooleanAttribute("MfcSatForOriginalLang", True)
            mGenerateMultilangResx = False
            mGenerateMfcSatelliteDlls = mProjectInfo.GetBooleanAttribute("GenerateMfcSatelliteDlls", CppMfcSettings.GenerateMfcSatelliteDllsDefault)
        End If
    End Sub

    Public Sub InitMicrosoftTranslatorSupport()
        ' Forwards to each configured language; with no languages this does nothing.
        For Each Lang As MyCultureInfo In mLanguages
            Lang.InitMicrosoftTranslatorSupport()
        Next Lang
    End Sub

    Public Sub InitGoogleTranslatorSupport()
        For Each Lang As MyCultureInfo In mLanguages
            Lang.InitGoogleTranslatorSupport()
        Next Lang
    End Sub

    ''' <summary>
    ''' Native projects first ask mRcUtil for an ID from the resource header, which may also supply
    ''' a comment. If that yields -1, or the project is managed, the translation store allocates the
    ''' ID. For example, a managed project keeps ID at -1, so the store's returned ID is used. A
    ''' native header giving 1234 registers 1234 with both comments and returns it.
    ''' </summary>
    Public Function GetNewStringIDValue(Optional ByVal Comment As String = Nothing) As Integer
        Dim ID As Integer = -1
        Dim MultilangComment As String = Nothing

        If Not mManagedCode Then
            ID = mRcUtil.NewStringIdFromResourceH(MultilangComment)
        End If
        If ID <> -1 Then
            mTranslationStore.NewStringID(ID, Comment, MultilangComment)
        Else
            ID = mTranslationStore.NewStringID(Comment)
        End If
        Return ID
    End Function
    ''' <summary>
    ''' Links a component property to a string ID. It logs and does nothing for read-only project
    ''' info or for IDs unknown to the translation store. An existing property gets the new ID, and
    ''' a missing one is added with its resource name; either way the property is saved at the end.
    ''' </summary>
    Public Sub StoreStringIdForProperty(ByVal CompName As String, ByVal PropName As String, ByVal ResourceName As String, ByVal StringID As Integer)
        Dim ControlProp As IControlProperty

        If mProjectInfo.IsReadOnly Then
            Log("Not storing StringID {0} for property {1} in component {2} in read only database", StringID, PropName, CompName)
            Exit Sub
        End If

        If mTranslationStore.GetStringID(StringID) Is Nothing Then
            Log("Not storing unknown StringID {0} for property {1} in component {2}", StringID, PropName, CompName)
            Exit Sub
        End If

        Log("Storing StringID {0} for property {1} in component {2}", StringID, PropName, CompName)
        ControlProp = mProjectInfo.FindProperty(CompName, PropName)
        If ControlProp Is Nothing Then
            ' make sure that dlg item has a row in the RC file
            ControlProp = mProjectInfo.AddProperty(CompName, PropName, StringID, True, ResourceName, False)
            mProjectInfo.SetResourceName(ControlProp, ResourceName)
        Else
            mProjectInfo.SetStringID(ControlProp, StringID)
        End If
        mProjectInfo.SaveProperty(ControlProp)
    End Sub
    ''' <summary>
    ''' Copies every translation of an ID to a newly allocated ID with the same comment. BulkUpdate
    ''' is forced on during the copy, and the Finally block restores its previous value even if an
    ''' exception occurs. An unknown source ID still produces a new ID, with a Nothing comment and
    ''' no texts.
    ''' </summary>
    Public Function CloneStringId(StringID As Integer) As Integer
        Dim OrigId As IStringID
        Dim OrigComment As String
        Dim NewStringId As Integer
        Dim KeepBulkUpdate As Boolean
        Dim NewText As String
        Dim AddStatus As ITranslationStore.AddTranslationStatus
        Dim OldStatus As ITranslation.enumTranslationStatus

        KeepBulkUpdate = mTranslationStore.BulkUpdate
        mTranslationStore.BulkUpdate = True
        Try
        OrigId = mTranslationStore.GetStringID(StringID)
        OrigComment = Nothing
        If OrigId IsNot Nothing Then OrigComment = OrigId.Comment
        NewStringId = GetNewStringIDValue(OrigComment)
        For Each Trans As ITranslation In mTranslationStore.TranslationsForID(StringID)
            NewText = Nothing
            ' Text and status are copied as they are. The output values from AddTranslation are
            ' not used here.
            mTranslationStore.AddTranslation(NewStringId, Trans.IetfTag, Trans.Text, Trans.Status, NewText, AddStatus, OldStatus)
        Next
        Finally
        mTranslationStore.BulkUpdate = KeepBulkUpdate
        End Try
        Return NewStringId
    End Function

    ''' <summary>
    ''' Licensed installs are never limited. When unlicensed, online and imported translations are
    ''' always allowed, and global-database translations are capped at 50. Any other status is
    ''' capped at 100 translations not counting online ones. For example, 120 translations of which
    ''' 30 are online give 90, so storing is allowed; at 100 a message is shown and False is
    ''' returned.
    ''' </summary>
    Public Function LicenseCheck(ByVal TranslationStatus As ITranslation.enumTranslationStatus) As Boolean
        Dim nCount As Integer
        Dim nOnlineCount As Integer

        If MultiLangServices.LicenseService.IsLicensed Then
            ' licensed version without any limitation
            LicenseCheck = True
        Else
            If TranslationStatus = ITranslation.enumTranslationStatus.tsOnlineTranslation Then
                ' Always allow online translations
                LicenseCheck = True
            ElseIf TranslationStatus = ITranslation.enumTranslationStatus.tsImportedLocalization Then
                LicenseCheck = True
            ElseIf TranslationStatus = ITranslation.enumTranslationStatus.tsGlobalDatabase Then
                ' The counts exclude the original language, so original texts never use up the
                ' quota.
                nCount = mTranslationStore.CountForStatusAndNotLang(ITranslation.enumTranslationStatus.tsGlobalDatabase, Me.mOriginalIetfTag)
                If nCount < 50 Then
                    LicenseCheck = True
                Else
                    Log("Limit for translations from global database reached in unlicensed version")
                    clsMessage.ShowMessage(String.Format(MLString.ml_string(1278, "Limit of {0} translations from global database in unlicensed version reached"), 50), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    LicenseCheck = False
                End If
            Else
                nCount = mTranslationStore.CountForNotLang(Me.mOriginalIetfTag)
                nOnlineCount = mTranslationStore.CountForStatusAndNotLang(ITranslation.enumTranslationStatus.tsOnlineTranslation, Me.mOriginalIetfTag)
                If nCount - nOnlineCount < 100 Then
                    LicenseCheck = True
                Else
                    Log("Limit reached in unlicensed version")
                    clsMessage.ShowMessage(String.Format(MLString.ml_string(1279, "Limit of {0} translations in unlicensed version reached"), 100), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    LicenseCheck = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes one translation and returns the status from the store, or Cancelled when the license
    ''' check refuses. Dirty flags change only when the text actually changed. The global-database
    ''' copy runs afterwards, and its errors are shown and swallowed, so the return value reflects
    ''' only the project store.
    ''' </summary>
    Public Function StoreText(ByVal StringID As Integer, ByVal mci As MyCultureInfo, ByVal Text As String, ByVal TranslationStatus As ITranslation.enumTranslationStatus) As ITranslationStore.AddTranslationStatus
        Dim nCount As Integer
        Dim OrigComment As String = Nothing
        Dim AddStatus As ITranslationStore.AddTranslationStatus
        Dim OldStatus As ITranslation.enumTranslationStatus
        Dim NewTranslation As ITranslation
        Dim Replacement As String
        Dim strAmp As String
        Dim iAmp As Integer
        Dim iRow As Integer

        ' LicenseCheck, which may show a message box, runs only when unlicensed and the culture is
        ' not the original one, so original texts are never refused.
        If Not MultiLangServices.LicenseService.IsLicensed AndAlso mci IsNot mOriginalCulture AndAlso Not LicenseCheck(TranslationStatus) Then
            Return ITranslationStore.AddTranslationStatus.Cancelled
        End If
        ' An ID missing from the store is registered first so the translation has an ID to belong
        ' to.
        If mTranslationStore.GetStringID(StringID) Is Nothing Then
            Log("Fixing unexpected error by adding new StringID {0} to project database", StringID)
            mTranslationStore.NewStringID(StringID)
        End If

        Log("StoreText ID={0}, IetfTag={1}, Text = {2}", StringID, mci.CultureInfo.Name, Text)
        ' OrigComment, AddStatus and OldStatus are passed in to receive values from
        ' AddTranslation. OrigComment is later used as the earlier text when looking up old
        ' global-database rows.
        NewTranslation = mTranslationStore.AddTranslation(StringID, mci.IetfTag, Text, TranslationStatus, OrigComment, AddStatus, OldStatus)
        ' For Excel imports with ImportSetStatusOfAllTexts on, the status is forced to
        ' tsExcelImport even when AddTranslation reported identical text. The original culture is
        ' excluded.
        If TranslationStatus = ITranslation.enumTranslationStatus.tsExcelImport AndAlso _
           AddInSettings.ImportSetStatusOfAllTexts AndAlso mci IsNot mOriginalCulture Then
            mTranslationStore.SetTranslationStatus(NewTranslation, ITranslation.enumTranslationStatus.tsExcelImport)
        End If
        StoreText = AddStatus
        ' IdenticalText means nothing changed, so no dirty flag is set. Managed projects mark both
        ' the project and the language dirty; native projects mark only the project.
        If AddStatus <> ITranslationStore.AddTranslationStatus.IdenticalText Then
            If mManagedCode Then
                Dirty = True
                mci.Dirty = True
            Else
                If TranslationStatus <> ITranslation.enumTranslationStatus.tsImportedLocalization AndAlso TranslationStatus <> ITranslation.enumTranslationStatus.tsOriginalText Then
                    ' with C++ we also store the original text in the database, but this shall
                    ' not make the project dirty
                    Dirty = True
                End If
            End If
        End If
        ' When the replaced translation was out of date, CheckPreviousTextComment is run for this
        ' ID.
        If OldStatus = ITranslation.enumTranslationStatus.tsOutOfDate Then
            CheckPreviousTextComment(StringID)
        End If

        ' Store everything that we send to the project's translation store
        ' also to the global database (if we have one)
        Try
            ' The copy runs only when all of these hold: the text changed, the original culture is
            ' known, and the text did not itself come from the global database or an online
            ' service. The global database must also exist with GlobalDBStoreAll on, and the text
            ' length must be between 1 and MaxTextLength.
            If AddStatus <> ITranslationStore.AddTranslationStatus.IdenticalText AndAlso _
               Not mOriginalCulture Is Nothing AndAlso _
               TranslationStatus <> ITranslation.enumTranslationStatus.tsGlobalDatabase AndAlso _
               TranslationStatus <> ITranslation.enumTranslationStatus.tsOnlineTranslation AndAlso _
               Not gdb Is Nothing AndAlso AddInSettings.GlobalDBStoreAll AndAlso _
               Text.Length > 0 AndAlso Text.Length <= gdb.GeneralTexts.MaxTextLength Then
                Dim OriginalTextWithoutAccel As String
                Dim StoredStringID As Integer
                Dim OriginalPreferredTranslation As Boolean = False
                ' Language rows for the original neutral language and the target language are
                ' ensured before any lookup uses their IDs.
                mOriginalCulture.AddNeutralToGdb()
                mci.AddToGdb()
                ' Fewer than two translations means there is no original-language text to pair
                ' with this one, so nothing is copied.
                If mTranslationStore.CountForId(StringID) >= 2 Then
                    ' There is a translation into the original language,
                    ' we do not store into the global database
                    ' if there is no original language
                    Dim OriginalTrans As ITranslation

                    OriginalTrans = mTranslationStore.TranslationForIDAndLang(StringID, mOriginalCulture.CultureInfo.Name)
                    If OriginalTrans IsNot Nothing Then
                        OriginalTextWithoutAccel = OriginalTrans.Text
                        If Not String.IsNullOrEmpty(OriginalTextWithoutAccel) AndAlso OriginalTextWithoutAccel.Length <= gdb.GeneralTexts.MaxTextLength Then
                            ' Replace with start 1 and count 1 removes only the first ampersand.
                            ' For example, Save &As becomes Save As, and &&Save becomes &Save. The
                            ' result is the key used to find the global string.
                            OriginalTextWithoutAccel = Replace(OriginalTextWithoutAccel, "&", "", 1, 1, CompareMethod.Binary)
                            If Not String.IsNullOrEmpty(OriginalTextWithoutAccel) Then
                                ' The table is cleared before filling, so Count reflects only this
                                ' lookup. The first matching row's global string ID is reused.
                                ' Otherwise a new global string is saved, with StoredStringID
                                ' passed in as -1 and used afterwards as the new global ID.
                                gdb.GeneralTexts.Clear()
                                gdb.GeneralTexts_FillByNeutralIDAndText(mOriginalCulture.GdbNeutralId, OriginalTextWithoutAccel)
                                If gdb.GeneralTexts.Count > 0 Then
                                    StoredStringID = gdb.GeneralTexts.Item(0).StringID
                                    Log("Found in GDB with global string ID {0} for neutral language ID 0x{1:X8}", StoredStringID, mOriginalCulture.GdbNeutralId)
                                Else
                                    mOriginalCulture.AddToGdb()
                                    Dim oLangRow As IGdbLanguagesRow = gdb.Languages.FindByLanguageID(Me.mOriginalCulture.GdbLanguageId)
                                    iRow = -1 : StoredStringID = -1
                                    gdb.SaveString(StoredStringID, iRow, oLangRow, OriginalTextWithoutAccel)
                                End If
                                ' TextID is not used here, we set it to minus one
                                ' it will be reset to a working value after inserting/updating the
                                ' replacement text
                                iRow = -1
                                If Not String.IsNullOrEmpty(OrigComment) Then OrigComment = Replace(OrigComment, "&", "", 1, 1, CompareMethod.Binary)
                                ' Replacement drops every ampersand, while iAmp keeps the position
                                ' of the first one in Text as the accelerator. For example, &Open
                                ' stores Open with iAmp 0, and Open gives iAmp -1, which is later
                                ' stored as null. strAmp is the earlier text with all ampersands
                                ' removed, or empty when there was none.
                                Replacement = Text.Replace("&", "")
                                If OrigComment Is Nothing Then
                                    strAmp = ""
                                Else
                                    strAmp = OrigComment.Replace("&", "")
                                End If
                                iAmp = Text.IndexOf("&"c)
                                ' nCount counts the target-language rows under this global string.
                                ' Zero leads straight to inserting a new row, which becomes the
                                ' preferred translation.
                                nCount = gdb.GeneralTexts_GetCountForStringIDAndLanguageID(mci.GdbLanguageId, StoredStringID)
                                If nCount = 0 Then
                                    OriginalPreferredTranslation = True
                                Else
                                    Dim OrigGDT As IGdbGeneralTexts = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StoredStringID, mci.GdbLanguageId, strAmp)
                                    Dim NewGDT As IGdbGeneralTexts = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StoredStringID, mci.GdbLanguageId, Replacement)
                                    ' When a text appears more than once, row 0 is kept and the
                                    ' others are deleted from the last index down. A preferred
                                    ' flag on any deleted row is carried over through
                                    ' OriginalPreferredTranslation.
                                    If OrigGDT.Count > 1 Then
                                        ' The original text is twice in the table
                                        For i As Integer = OrigGDT.Count - 1 To 1 Step -1
                                            If OrigGDT(i).PreferredTranslation Then OriginalPreferredTranslation = True
                                            OrigGDT(i).DeleteMe()
                                        Next i
                                    End If
                                    If NewGDT.Count > 1 Then
                                        ' The new text is twice in the table
                                        For i As Integer = NewGDT.Count - 1 To 1 Step -1
                                            If NewGDT(i).PreferredTranslation Then OriginalPreferredTranslation = True
                                            NewGDT(i).DeleteMe()
                                        Next i
                                    End If
                                    ' If the new text already exists, the old row is removed only
                                    ' when it is another row than the new text's. If only the old
                                    ' text exists, it is rewritten in place. If neither exists,
                                    ' nCount is forced to 0 so that a new row is inserted below.
                                    If NewGDT.Count > 0 Then
                                        If OrigGDT.Count > 0 Then
                                            If OrigGDT(0).TextID <> NewGDT(0).TextID Then
                                                Log("Removing old text from GDB")
                                                If OrigGDT(0).PreferredTranslation Then OriginalPreferredTranslation = True
                                                OrigGDT(0).DeleteMe()
                                            End If
                                        End If
                                        ' The kept row becomes preferred if any row touched so far
                                        ' was preferred. iRow then points at it for the word
                                        ' index.
                                        If NewGDT(0).PreferredTranslation Then OriginalPreferredTranslation = True
                                        NewGDT(0).PreferredTranslation = OriginalPreferredTranslation
                                        iRow = NewGDT(0).TextID
                                    ElseIf OrigGDT.Count > 0 Then
                                        Log("Replacing old text in GDB")
                                        ' The old row is rewritten in place with the new text and
                                        ' accelerator, and keeps its TextID for the word index.
                                        OrigGDT(0).LanguageText = Replacement
                                        If iAmp < 0 Then
                                            OrigGDT(0).SetAcceleratorPositionNull()
                                        Else
                                            OrigGDT(0).AcceleratorPosition = iAmp
                                        End If
                                        If OrigGDT(0).PreferredTranslation Then OriginalPreferredTranslation = True
                                        OrigGDT(0).PreferredTranslation = OriginalPreferredTranslation
                                        iRow = OrigGDT(0).TextID
                                    Else
                                        nCount = 0
                                    End If
                                    ' Both tables are written back, so deletions, flag changes and
                                    ' in-place edits are saved together.
                                    gdb.GeneralTexts_Update(OrigGDT)
                                    gdb.GeneralTexts_Update(NewGDT)
                                End If
                                ' The new row references the global string's ID row and the target
                                ' language row, and its accelerator column is nulled when there is
                                ' no ampersand. iRow is then taken as the highest TextID after the
                                ' update, which the code uses as the inserted row.
                                If nCount = 0 Then
                                    gdb.GeneralTexts.Clear()
                                    Log("Adding new record to GDB")
                                    Dim oLangDestRow As IGdbLanguagesRow = gdb.Languages.FindByLanguageID(mci.GdbLanguageId)
                                    ' Only the first ID row is taken, so the global string ID must
                                    ' exist at this point.
                                    Dim oIdRow As IGdbGeneralIdsRow = gdb.GeneralIds_GetDataByStringID(StoredStringID)(0)
                                    Dim oTextRow As IGdbGeneralTextsRow = gdb.GeneralTexts.AddGeneralTextsRow(oIdRow, oLangDestRow, Replacement, iAmp, OriginalPreferredTranslation)
                                    If iAmp < 0 Then
                                        oTextRow.SetAcceleratorPositionNull()
                                    End If
                                    gdb.GeneralTexts_Update(oTextRow)
                                    iRow = gdb.GeneralTexts_GetMaxTextID()
                                End If
                                ' Every path (reused, rewritten or inserted) indexes the stored
                                ' text's words against row iRow.
                                gdb.AddWordIndex(Replacement, mci.GdbNeutralId, mci.CultureInfo, iRow)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the global-database step is shown to the user. Changes already made
            ' to the project store stay, and the function still returns AddStatus.
            Using dlg As New frmError
                dlg.ShowError(ex, "Error storing to global database")
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Returns True and removes the translation only when one exists for the given language. It
    ''' reads the original-language text first, or empty when there is none, so DropText2 can find
    ''' the matching global-database entries.
    ''' </summary>
    Public Function DropText(ByVal StringID As Integer, ByVal mci As MyCultureInfo) As Boolean
        Dim OrigText As String
        Dim DeletedText As String
        Dim CurrentTranslation As ITranslation

        CurrentTranslation = mTranslationStore.TranslationForIDAndLang(StringID, Me.mOriginalCulture.CultureInfo.Name)
        If Not CurrentTranslation Is Nothing Then
            OrigText = CurrentTranslation.Text
        Else
            OrigText = ""
        End If

        CurrentTranslation = mTranslationStore.TranslationForIDAndLang(StringID, mci.CultureInfo.Name)
        If Not CurrentTranslation Is Nothing Then
            DropText = True
            DeletedText = CurrentTranslation.Text
        Else
            DropText = False
            DeletedText = ""
        End If
        If DropText Then Me.DropText2(StringID, mci, OrigText, DeletedText)
    End Function

    ''' <summary>
    ''' Removes the translation and marks the project and the language dirty. With the global
    ''' database and GlobalDBStoreAll on, it deletes target-language rows equal to the deleted text,
    ''' under every global string whose neutral text equals the original text. Cleanup is skipped
    ''' when either text is empty or the language ID equals the original neutral ID.
    ''' </summary>
    Public Sub DropText2(ByVal StringID As Integer, ByVal mci As MyCultureInfo, ByVal OriginalText As String, ByVal DeletedText As String)
        Dim CurrentTranslation As ITranslation

        CurrentTranslation = mTranslationStore.TranslationForIDAndLang(StringID, mci.CultureInfo.Name)
        If Not CurrentTranslation Is Nothing Then
            Log("Dropping translation << {0} >> for StringID {1} Language {2}", DeletedText, StringID, mci.CultureInfo.DisplayName)
            mTranslationStore.RemoveTranslation(CurrentTranslation)
            Me.Dirty = True
            mci.Dirty = True
            If Not gdb Is Nothing AndAlso AddInSettings.GlobalDBStoreAll Then
                Dim oneGDT As IGdbGeneralTexts
                If OriginalText.Length > 0 AndAlso DeletedText.Length > 0 AndAlso mci.GdbLanguageId <> mOriginalCulture.GdbNeutralId Then
                    ' Only the first ampersand is stripped from each text, as StoreText does when
                    ' building the key for the original text.
                    OriginalText = Replace(OriginalText, "&", "", 1, 1, CompareMethod.Binary)
                    DeletedText = Replace(DeletedText, "&", "", 1, 1, CompareMethod.Binary)
                    ' Get the corresponding string ID, if any
                    oneGDT = gdb.GeneralTexts_GetDataByNeutralIDAndText(mOriginalCulture.GdbNeutralId, OriginalText)
                    For Each oneRow As IGdbGeneralTextsRow In oneGDT
                        With oneRow
                            Dim DelGDT As IGdbGeneralTexts = gdb.GeneralTexts_GetDataByStringIDAndLanguageIDAndText(.StringID, mci.GdbLanguageId, DeletedText)
                            For Each oneDeleteRow As IGdbGeneralTextsRow In DelGDT
                                oneDeleteRow.DeleteMe()
                            Next oneDeleteRow
                            gdb.GeneralTexts_Update(DelGDT)
                        End With
                    Next oneRow
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends an include line for the header to the end of stdafx.h unless the header name already
    ''' appears in the file. For MultiLang.h, a line break followed by #include "MultiLang.h" is
    ''' added. When stdafx.h cannot be found, the user is told to add the include manually.
    ''' </summary>
    Public Sub IncludeMlHeaderFile(ByVal MLHeaderName As String)
        Dim StdAfxH As EnvDTE.ProjectItem
        StdAfxH = FindStdAfxH()

        If StdAfxH Is Nothing Then
            ' Show message that the header file has not been included
            clsMessage.ShowMessage(String.Format(MLString.ml_string(1210, "The Multi-Language header file {0}{1}{0} has not been added to the project, because Multi-Language could not find the file stdafx.h. {0}You will have to add an include statement for this file."), vbCrLf, MLHeaderName), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' Load it into the text view wrapper
        Using tvwStdAfxh As New TextViewWrapper(StdAfxH, False)
            With tvwStdAfxh
                'Check whether MLHeaderName is already included
                Dim editPt As EnvDTE.EditPoint = .StartEditPoint
                ' FindPattern searches from the start point for the plain name, so any occurrence
                ' counts as already included, even inside a comment.
                If Not editPt.FindPattern(MLHeaderName) Then
                    ' insert a line at the end of the file
                    oDte.ExecuteCommand("File.OpenFile """ & StdAfxH.FileNames(0) & """")
                    editPt.EndOfDocument()
                    .InsertLine(editPt, vbCrLf & "#include """ & MLHeaderName & """")
                    .Save()
                End If
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Removes the base directory prefix only at a path separator boundary. With base C:\Src\App,
    ''' C:\Src\App\Form1.vb gives Form1.vb, the base itself gives an empty string, and
    ''' C:\Src\AppX\a.vb comes back unchanged. StartsWith here is case-sensitive, so a path whose
    ''' case differs comes back as it was passed in.
    ''' </summary>
    Public Function GetRelativePath(ByVal FullPath As String) As String
        If FullPath.StartsWith(mBaseDirectory) Then
            If mBaseDirectory.EndsWith("\") Then
                Return FullPath.Substring(mBaseDirectory.Length)
            ElseIf FullPath.Length = mBaseDirectory.Length Then
                Return ""
            ElseIf FullPath.Chars(mBaseDirectory.Length) = "\"c Then
                Return FullPath.Substring(mBaseDirectory.Length + 1)
            Else
                Return FullPath
            End If
        Else
            Return FullPath
        End If
    End Function

#End Region

End Class
