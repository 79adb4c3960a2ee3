Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLang.resXUtility

''' <summary>
''' One form, control or page: its main, secondary and local resource files, its UI type, the
''' languages whose resx files need saving, and deleted resource names.
''' </summary>
Public Class clsFormOrControl
    Inherits BindableBase
    Implements IComparable

    Private mMainFile As clsFile 'The "main" file for this form or control
    Private mSecondaryFile As clsFile 'Secondary file: In case of VB .Designer.vb, null otherwise
    Private mLocalResourceFile As clsFile 'pass1/2: In case of asp file the local resource file, null otherwise 
    Private mMainPit As ProjectItem
    Private mDesignerPit As ProjectItem
    Private mSelected As Boolean
    Private mControlsGridID As Integer
    Private mCurrentLanguage As MyCultureInfo
    Private mUserCodeSecond As Boolean 'If true, user code is secondary file, otherwise main file
    Private mIsAsp As Boolean         'asp-file: Either local costumized or recreated from nothing on PU
    Private mUiType As enumFormOrControl
    Private mBaseClassName As String
    Private mDirtyLanguages As HashSet(Of String) 'Set of language tags to save resx file(s) for
    Private mDeletedResources As HashSet(Of String)
    Private mUpdateControlsDirty As Boolean = False
    Private mRescanResourceNames As Boolean = False
    ''' <summary>
    ''' Nothing on an enum gives its zero value.
    ''' </summary>
    Private mScriptLanguage As enumProgrammingLanguage = Nothing 'Only set for change script language forms
    Private mMLProject As ProjectInfoEx
    Private mResourcePrefixInfo As ResourcePrefix 'Set only for global resource files and web pages, null otherwise

    'Combined File/Control info
    '--------------------------
    ''' <summary>
    ''' Constructor to use if there is no Designer (wpf, razor, asp.net core pages)
    ''' </summary>
    ''' <param name="MainFile"></param>
    ''' <param name="UiType"></param>
    ''' <remarks></remarks>
    Sub New(ByVal MainFile As clsFile,
            ByVal SecondaryFile As clsFile,
            ByVal UiType As enumFormOrControl,
            ByVal Project As ProjectInfoEx,
            Optional UserCodeSecond As Boolean = False,
            Optional IsAspFile As Boolean = False,
            Optional BaseClassName As String = "")
        mMainFile = MainFile
        mSecondaryFile = SecondaryFile
        mUserCodeSecond = UserCodeSecond
        mIsAsp = IsAspFile
        mBaseClassName = BaseClassName
        mMLProject = Project
        If mMainFile Is Nothing Then
            ' The main and designer project items are captured here. IsThisPit compares
            ' against these captured values, while MainPit and DesignerPit read the files'
            ' current Pit.
            mMainPit = Nothing
        Else
            mMainPit = mMainFile.Pit
            ' Back-link from each file to this object. A file passed to a later constructor
            ' points to that later object instead.
            mMainFile.ParentFOC = Me
        End If
        If mSecondaryFile Is Nothing Then
            mDesignerPit = Nothing
        Else
            mDesignerPit = mSecondaryFile.Pit
            mSecondaryFile.ParentFOC = Me
        End If
        mSelected = True
        mCurrentLanguage = Nothing
        mUiType = UiType
        If UiType = enumFormOrControl.WebPage OrElse UiType = enumFormOrControl.GlobalResourceFile Then
            ' Needs a non-null Project. mMainPit is Nothing here if no main file was given.
            mResourcePrefixInfo = mMLProject.GetResourcePrefix(mMainPit)
        Else
            mResourcePrefixInfo = Nothing
        End If
    End Sub

    Public ReadOnly Property MainFile As clsFile
        Get
            Return mMainFile
        End Get
    End Property

    Public ReadOnly Property SecondaryFile As clsFile
        Get
            Return mSecondaryFile
        End Get
    End Property

    Public Property LocalResourceFile As clsFile
        Get
            Return mLocalResourceFile
        End Get
        Set(value As clsFile)
            mLocalResourceFile = value
            ' The value must not be Nothing, because ParentFOC is set on it straight away.
            mLocalResourceFile.ParentFOC = Me
        End Set
    End Property

    Public ReadOnly Property UserCodeFile As clsFile
        Get
            ' Can return Nothing when the user code is secondary but no secondary file was
            ' given.
            If mUserCodeSecond Then
                Return mSecondaryFile
            Else
                Return mMainFile
            End If
        End Get
    End Property

    Public ReadOnly Property MainPit As ProjectItem
        Get
            If mMainFile Is Nothing Then
                Return Nothing
            End If
            Return mMainFile.Pit
        End Get
    End Property

    Public ReadOnly Property DesignerPit As ProjectItem
        Get
            If mSecondaryFile Is Nothing Then
                Return Nothing
            End If
            Return mSecondaryFile.Pit
        End Get
    End Property

    Public ReadOnly Property UserCodePit As ProjectItem
        Get
            If mUserCodeSecond Then
                Return mSecondaryFile?.Pit
            Else
                Return mMainFile?.Pit
            End If
        End Get
    End Property

    Public Property Selected As Boolean
        Get
            Return mSelected
        End Get
        Set(value As Boolean)
            SetProperty(mSelected, value)
        End Set
    End Property

    Public Property ControlsGridID As Integer
        Get
            Return mControlsGridID
        End Get
        Set(value As Integer)
            mControlsGridID = value
        End Set
    End Property

    Public ReadOnly Property HasDesigner As Boolean
        Get
            ' Only plain code files and ASP.NET Core resource files count as having no designer.
            ' Every other type does, web pages included (their local resx is named after them).
            Return CBool(Not (mUiType = enumFormOrControl.NoneOfThem Or
                              mUiType = enumFormOrControl.AspCoreResourceFile))
        End Get
    End Property

    Public ReadOnly Property UiType As enumFormOrControl
        Get
            UiType = mUiType
        End Get
    End Property

    Public ReadOnly Property DerivedClass As Boolean
        Get
            Select Case mUiType
                Case enumFormOrControl.DerivedForm,
                 enumFormOrControl.DerivedForm
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Property CurrentLanguage As MyCultureInfo
        Get
            Return mCurrentLanguage
        End Get
        Set(value As MyCultureInfo)
            mCurrentLanguage = value
        End Set
    End Property

    Public ReadOnly Property InternalName As String
        Get
            If mMainFile Is Nothing Then
                Return Nothing
            End If
            Return mMainFile.InternalName
        End Get
    End Property

    ''' <summary>string only used for files without Designer</summary>
    Public ReadOnly Property RelativePath As String
        Get
            If mMainFile Is Nothing Then
                Return Nothing
            End If
            Return mMainFile.RelativePath
        End Get
    End Property

    Public ReadOnly Property IsAsp As Boolean
        Get
            IsAsp = mIsAsp
        End Get
    End Property

    '''<summary>Used only for classes without Designer.vb file; only here to avoid runtime cast</summary>
    Public ReadOnly Property BaseClassName As String
        Get
            BaseClassName = mBaseClassName
        End Get
    End Property

    Public ReadOnly Property DirtyLanguages As HashSet(Of String)
        Get
            ' Reading this property creates the set. Use AnyDirtyLanguages to test without
            ' creating it.
            If mDirtyLanguages Is Nothing Then
                mDirtyLanguages = New HashSet(Of String)
            End If
            Return mDirtyLanguages
        End Get
    End Property

    Public ReadOnly Property AnyDirtyLanguages As Boolean
        Get
            If mDirtyLanguages Is Nothing Then
                Return False
            Else
                Return (mDirtyLanguages.Count > 0)
            End If
        End Get
    End Property

    Public ReadOnly Property DeletedResources As HashSet(Of String)
        Get
            If mDeletedResources Is Nothing Then
                mDeletedResources = New HashSet(Of String)
            End If
            Return mDeletedResources
        End Get
    End Property

    Public ReadOnly Property AnyDeletedResources As Boolean
        Get
            If mDeletedResources Is Nothing Then
                Return False
            Else
                Return (mDeletedResources.Count > 0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' True if controls of this item are to be updated to current language at next display
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MlUpdateControlsDirty As Boolean
        Get
            Return mUpdateControlsDirty
        End Get
        Set(value As Boolean)
            mUpdateControlsDirty = value
        End Set
    End Property

    ''' <summary>
    ''' True if resource names of this item are to be rescanned
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RescanResourceNames As Boolean
        Get
            Return mRescanResourceNames
        End Get
        Set(value As Boolean)
            mRescanResourceNames = value
        End Set
    End Property

    ''' <summary>
    ''' If set, the script language to apply to the file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ScriptLanguage As enumProgrammingLanguage
        Get
            Return mScriptLanguage
        End Get
        Set(value As enumProgrammingLanguage)
            mScriptLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the associated MlProject
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MLProject As ProjectInfoEx
        Get
            Return mMLProject
        End Get
    End Property

    Public ReadOnly Property ResourcePrefixInfo As ResourcePrefix
        Get
            ' A stored prefix is hidden unless the project is managed code.
            If MLProject.ManagedCode Then
                Return mResourcePrefixInfo
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The effective value of the ChangeControls mode, taking into account
    ''' everything that stands in the way of what the user has set (mostly, the
    ''' project type).
    ''' Other tests are done "on the fly" where it is clear what we check; but
    ''' technically, these ones could also be done here.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property EffectiveUpdateControlsMode As enumUpdateControlsMode
        Get
            ' Order matters. Web, WPF and alternative-support projects force ImplicitLocal before
            ' anything else is checked. Only after that does source code support raise ImplicitLocal to
            ' ExplicitGlobal. Any other user setting is kept.
            EffectiveUpdateControlsMode = AddInSettings.UpdateControlsMode
            If MLProject.WebProject Then
                EffectiveUpdateControlsMode = enumUpdateControlsMode.ImplicitLocal
            ElseIf IsWPF(mUiType) Then
                EffectiveUpdateControlsMode = enumUpdateControlsMode.ImplicitLocal
            ElseIf mMLProject.AlternativeSupport Then
                EffectiveUpdateControlsMode = enumUpdateControlsMode.ImplicitLocal
            ElseIf (Not mMLProject.SourceCodeSupport = enumSourceCodeSupport.None) AndAlso
                (EffectiveUpdateControlsMode = enumUpdateControlsMode.ImplicitLocal) Then
                EffectiveUpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal
            End If
        End Get
    End Property

    Public Function IsThisPit(ByVal Pit As ProjectItem) As Boolean
        If Pit Is mDesignerPit Then Return True
        If Pit Is mMainPit Then Return True
        Return False
    End Function

    Public Sub SetDirtyLanguage(IetfTag As String)
        Dim IsReallyDirty As Boolean = True

        ' Razor pages, ASP.NET Core cshtml files and global (named) resource files skip both checks
        ' below, so they are always marked dirty.
        If Not mUiType = enumFormOrControl.WebPage AndAlso
                Not mUiType = enumFormOrControl.AspCoreResourceFile AndAlso
                Not mUiType = enumFormOrControl.GlobalResourceFile Then
            ' Both checks below can only clear the flag. Either one is enough to skip saving
            ' for this tag.
            If mMLProject.ManagedCode AndAlso
                    Not mMLProject.WebProject AndAlso
                    Not IsWPF(mUiType) AndAlso
                    mMLProject.Languages.Count <= 1 AndAlso
                    Not mMLProject.ResXUtil.QuickIsLocalizable(Me) Then
                'Special case: We'll get here on Run only if there's only
                'one language and QuickIsLocalizable (which runs SetLocalizable) 
                'signaled that there is no reason to create and localize a resx file
                'for this file. This is the default if there is no other language.
                'E.g. clsMultiLangObject.aspx.designer.vb was found not to be 
                'localizbale because it has entry InitializeCulture, and the form
                'does not the IMultiLangSupport interface. 
                'But if IMLSupport exists, we create a resx-file as it may need to 
                'transfer language info to newly created forms on the fly.
                IsReallyDirty = False
            End If
            ' The original language gets no resx for managed code unless ResxForOriginalLang
            ' is set.
            If MLProject.IsOriginalLanguage(IetfTag) AndAlso
                    mMLProject.ManagedCode AndAlso
                    Not mMLProject.ResxForOriginalLang Then
                IsReallyDirty = False
            End If
        End If
        If IsReallyDirty Then
            If mDirtyLanguages Is Nothing Then
                mDirtyLanguages = New HashSet(Of String)
            End If
            ' Adding a tag twice has no effect. The default string comparer is case-sensitive,
            ' so tags that differ only in case are kept as separate entries.
            mDirtyLanguages.Add(IetfTag)
        End If
    End Sub

    Public Sub ClearDirtyLanguage(IetfTag As String)
        ' Does nothing if no language was ever marked dirty, so the set is not created just to
        ' be cleared.
        If mDirtyLanguages Is Nothing Then Exit Sub
        mDirtyLanguages.Remove(IetfTag)
    End Sub

    Public Sub ClearAllDirtyLanguages()
        If mDirtyLanguages Is Nothing Then Exit Sub
        mDirtyLanguages.Clear()
    End Sub

    Public Sub DeleteResource(ResourceName As String)
        If mDeletedResources Is Nothing Then
            mDeletedResources = New HashSet(Of String)
        End If
        ' Adding the same name twice has no effect.
        mDeletedResources.Add(ResourceName)
    End Sub

    Public Sub ClearDeletedResources()
        If mDeletedResources Is Nothing Then Exit Sub
        mDeletedResources.Clear()
    End Sub

    Public Function QuickIsLocalizable() As Boolean
        Return MLProject.ResXUtil.QuickIsLocalizable(Me)
    End Function

    Public Function SetLocalizableFoc(ByVal NewState As Boolean) As Boolean
        Return MlProject.ResXUtil.SetLocalizableFoc(Me, NewState)
    End Function

    ''' <summary>
    ''' Called from FindOrCreateResourceFile after an in-memory attempt to create a resource file failed
    ''' </summary>
    ''' <param name="ClassName"></param>
    ''' <remarks></remarks>
    Public Sub SwitchToAspCoreResourceFile(ClassName As String)
        ' The check runs only in debug builds. In release builds any UI type is switched.
        Debug.Assert(mUiType = enumFormOrControl.GlobalResourceFile)
        mUiType = enumFormOrControl.AspCoreResourceFile
        ' Needs a non-null main file.
        mMainFile.FullClassName = ClassName
    End Sub

    Overrides Function ToString() As String
        ' Returns Nothing when there is no main file.
        Return InternalName
    End Function

    Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        ' obj must be a non-null clsFormOrControl, otherwise the cast or the member access
        ' throws.
        Dim OtherFoc As clsFormOrControl = CType(obj, clsFormOrControl)

        ' Both objects need a main file with a non-null InternalName. String.CompareTo is
        ' culture-sensitive and case-aware, unlike the StrComp text comparisons in clsFiles,
        ' so names differing only in case are not equal here.
        Return mMainFile.InternalName.CompareTo(OtherFoc.mMainFile.InternalName)
    End Function

End Class
