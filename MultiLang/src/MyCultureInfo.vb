' Wraps a CultureInfo with the per-language state a translation project needs: its column, font,
' resource set, selection, filter, visibility, ids in the global database and online translator
' support. Font and column visibility persist per user in the registry: the constructor reads
' both, and the Font and ColumnVisible setters write them back straight away. OpenResourceSet
' loads "<base>.<tag>.resx" into ResourceSet, and CloseResourceSet or Dispose releases it. The
' global database ids stay &H1000 until one of the Add*Gdb methods stores them, and each
' Init*Support method refreshes its flags from the matching translator wrapper's status. Instances
' sort by display name.
Option Strict On
Imports System
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.Resources

Imports Microsoft.Win32

Public Class MyCultureInfo
    Implements IComparable, IDisposable

    ''' <summary>
    ''' Shared by all instances, so changing it changes what ToString returns for every culture at
    ''' once.
    ''' </summary>
    Public Shared mNameMode As enumCultureName = enumCultureName.cnSystem
    Private Const RegLangFonts As String = "Software\Solritec\LanguageFonts"
    ''' <summary>
    ''' A single font shared by every instance that has no stored font; Dispose skips it so that
    ''' other instances can keep using it.
    ''' </summary>
    Private Shared DefaultFont As New Font("MS Sans Serif", 8, FontStyle.Regular)

    Private mCultureInfo As CultureInfo
    ''' <summary>
    ''' Starts at -1 in the constructor.
    ''' </summary>
    Private mExcelColumn As Integer
    Private mFont As Font
    Private mResSet As ResourceSet

    Private mSelected As Boolean
    Private mFiltered As Boolean
    ''' <summary>
    ''' Overwritten in the constructor from the registry, where a missing value means visible.
    ''' </summary>
    Private mColumnVisible As Boolean = True
    Private mDirty As Boolean = False
    Private mMicrosoftTranslatorSupport As Boolean = False
    Private mGoogleTranslatorSupport As Boolean = False
    Private mDeepLSourceSupport As Boolean = False
    Private mDeepLTargetSupport As Boolean = False

    ''' <summary>
    ''' Kept at &amp;H1000 until AddToGdb or AddSpecificAndNeutralToGDB store the id that the global
    ''' database returns.
    ''' </summary>
    Private mGdbLanguageId As Integer = &H1000
    ''' <summary>
    ''' Kept at &amp;H1000 until AddNeutralToGdb or AddSpecificAndNeutralToGDB store an id;
    ''' AddNeutralToGdb stores -1 for the invariant culture.
    ''' </summary>
    Private mGdbNeutralId As Integer = &H1000

    Public Shared Function DoesCultureExist(ByVal IetfTag As String) As Boolean
        Dim Cultures() As CultureInfo = CultureInfo.GetCultures(CultureTypes.AllCultures)
        ' Compares names case-insensitively, so "DE-de" matches the "de-DE" culture.
        Return Cultures.Any(Function(culture) String.Equals(culture.Name, IetfTag, StringComparison.InvariantCultureIgnoreCase))
    End Function


#Region " Construct/Destruct "

    Public Sub New(ByVal ci As System.Globalization.CultureInfo)
        MyBase.New()
        mCultureInfo = ci
        mExcelColumn = -1
        mSelected = False
        mFiltered = True

        mFont = DefaultFont
        ' Must run after the default font is assigned, because it returns early and leaves
        ' DefaultFont when the registry has no family for this culture.
        GetStoredLanguageFont()

        ' Column visible?
        mColumnVisible = Not (IsLanguageColumnHidden(mCultureInfo.Name))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If (mResSet IsNot Nothing) Then
            ' Only the resource set and a font created for this instance are disposed; the shared
            ' DefaultFont stays alive.
            DirectCast(mResSet, IDisposable)?.Dispose()
            mResSet = Nothing
        End If
        If (mFont IsNot Nothing) Then
            If (mFont IsNot DefaultFont) Then DirectCast(mFont, IDisposable)?.Dispose()
            mFont = Nothing
        End If
    End Sub

#End Region

#Region " Properties "

    Public Property CultureInfo() As CultureInfo
        Get
            Return mCultureInfo
        End Get
        Set(ByVal Value As CultureInfo)
            mCultureInfo = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' translatebility: impacts location in dropdowns ; should not be translated.
        If (mCultureInfo.Equals(CultureInfo.InvariantCulture)) _
          Then Return ml_string(356, "(Default)")

        Select Case mNameMode
            Case enumCultureName.cnEnglish
                Return mCultureInfo.EnglishName
            Case enumCultureName.cnSystem
                Return mCultureInfo.DisplayName
            Case enumCultureName.cnRfc1766
                Return mCultureInfo.Name
            Case enumCultureName.cnNative
                Return mCultureInfo.NativeName
        End Select
        ' Reached only when mNameMode holds a value outside the four enum members.
        Return ("<error in MyCultureInfo.ToString()>")
    End Function

    Public Enum enumCultureName
        cnSystem = 0
        cnEnglish = 1
        cnNative = 2
        cnRfc1766 = 3
    End Enum

    Public Property ExcelColumn() As Integer
        Get
            Return mExcelColumn
        End Get
        Set(ByVal Value As Integer)
            mExcelColumn = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
            ' Writes the new font's family and whole-point size to the registry at once; a size of
            ' 9.75 is stored as 10 by CInt.
            StoreLanguageFont()
        End Set
    End Property

    Public ReadOnly Property ResourceSet() As ResourceSet
        Get
            Return mResSet
        End Get
    End Property

    Public ReadOnly Property ProjLanguageId() As Integer
        Get
            Return mCultureInfo.LCID
        End Get
    End Property

    Public Property GdbLanguageId() As Integer
        Get
            Return mGdbLanguageId
        End Get
        Set(ByVal value As Integer)
            mGdbLanguageId = value
        End Set
    End Property

    Public Property GdbNeutralId() As Integer
        Get
            Return mGdbNeutralId
        End Get
        Set(ByVal value As Integer)
            mGdbNeutralId = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal Value As Boolean)
            mSelected = Value
        End Set
    End Property

    Public Property Filtered() As Boolean
        Get
            Return mFiltered
        End Get
        Set(ByVal Value As Boolean)
            mFiltered = Value
        End Set
    End Property

    Public Property ColumnVisible() As Boolean
        Get
            Return mColumnVisible
        End Get
        Set(ByVal Value As Boolean)
            mColumnVisible = Value
            ' The hidden flag is persisted on every set, including sets that do not change the
            ' value.
            HideLanguageColumn(mCultureInfo.Name, Not (mColumnVisible))
        End Set
    End Property

    Public Property Dirty() As Boolean
        Get
            Return mDirty
        End Get
        Set(ByVal Value As Boolean)
            mDirty = Value
        End Set
    End Property

    Public ReadOnly Property VisibleName() As String
        Get
            Return (mCultureInfo.DisplayName)
        End Get
    End Property

    Public ReadOnly Property IetfTag() As String
        Get
            Return (mCultureInfo.Name)
        End Get
    End Property

    ' fallback: e.g. 'fr' for 'fr-BE', 'fr' for 'fr-FR'
    Public ReadOnly Property FallbackIetfTag() As String
        Get
            If (mCultureInfo.IsNeutralCulture OrElse (mCultureInfo.Parent Is CultureInfo.InvariantCulture)) Then Return ("")
            Return (mCultureInfo.Parent.Name)
        End Get
    End Property

    ' fallback: e.g. 'fr' for 'fr-BE', 'fr' for 'fr-FR'
    Default Friend ReadOnly Property FallbackIetfTagInProject(ByVal MLProject As MultiLangProject.ProjectInfoEx) As String
        Get
            ' Beyond FallbackIetfTag, the parent tag is returned only when the given project
            ' already has that language, so "fr-BE" yields "" if the project lacks "fr".
            If (mCultureInfo.IsNeutralCulture OrElse (mCultureInfo.Parent Is CultureInfo.InvariantCulture)) Then Return ("")
            Dim FallBack As String = mCultureInfo.Parent.Name
            If (MLProject.Languages.ExistsByIetfTag(FallBack)) Then Return (FallBack)
            Return ("")
        End Get
    End Property

    Public Property MicrosoftTranslatorSupport() As Boolean
        Get
            Return mMicrosoftTranslatorSupport
        End Get
        Set(ByVal Value As Boolean)
            mMicrosoftTranslatorSupport = Value
        End Set
    End Property

    Public Property GoogleTranslatorSupport() As Boolean
        Get
            Return mGoogleTranslatorSupport
        End Get
        Set(ByVal Value As Boolean)
            mGoogleTranslatorSupport = Value
        End Set
    End Property

    Public Property DeepLSourceSupport() As Boolean
        Get
            Return mDeepLSourceSupport
        End Get
        Set(ByVal Value As Boolean)
            mDeepLSourceSupport = Value
        End Set
    End Property

    Public Property DeepLTargetSupport() As Boolean
        Get
            Return mDeepLTargetSupport
        End Get
        Set(ByVal Value As Boolean)
            mDeepLTargetSupport = Value
        End Set
    End Property


    Friend Sub OpenResourceSet(ByVal FileNameWithoutExtension As String, ByVal tr As ITypeResolutionService)
        ' Any earlier set is released first, so a missing or unreadable file leaves ResourceSet as
        ' Nothing rather than holding stale data.
        CloseResourceSet()
        Dim FileName As String

        ' For example "C:\P\Form1" with culture "fr-BE" gives "C:\P\Form1.fr-BE.resx".
        FileName = FileNameWithoutExtension & "." & (mCultureInfo.Name) & ".resx"
        If (Not (IO.File.Exists(FileName))) Then
            Log("Resx file not present: {0}", FileName)
            Return
        End If

        Using r As New ResXResourceReader(FileName, tr)
            If (r IsNot Nothing) Then
                ' Lets file references inside the resx, which are relative paths, resolve against
                ' the folder of the resx file.
                r.BasePath = IO.Path.GetDirectoryName(FileName)
                Try
                    ' The ResourceSet constructor reads every entry from the reader, so the reader
                    ' can be disposed when the Using block ends.
                    mResSet = New ResourceSet(r)
                    Log("Resx file opened: {0}", FileName)
                Catch Exc As Exception
                    mResSet = Nothing
                    Log("Exception reading resx file: {0}", FileName)
                    Log(Exc.GetType().ToString)
                    Log(Exc.Message)
                    Log(Exc.StackTrace)
                End Try
            Else
                Log("Failed to open resx file: {0}", FileName)
            End If
        End Using
    End Sub

    Friend Sub CloseResourceSet()
        If (mResSet Is Nothing) Then Return
        mResSet.Dispose()
        mResSet = Nothing
    End Sub

    ' if a language is added manually, then need an unused id (>= 65536)
    '  when storing files in a project
    Friend Function GetOrCreateIDForNewLangInProj(ByVal Store As MultiLangProjectDatabase.ITranslationStore) As Integer
        Dim LangId = CultureInfo.LCID
        ' Only the LCID &H1000 is replaced; any other LCID is returned unchanged.
        If (LangId = &H1000) Then
            LangId = 0
            For Each ml As MultiLangProjectDatabase.ILanguage In Store.ProjectLanguages
                If (ml.LCID > LangId) Then LangId = ml.LCID
            Next
            ' Ids at or above &H10000 are already allocated this way, so the next one follows: a
            ' largest id of 65537 gives 65538, while a largest id of 1033 gives 65536.
            If (LangId >= &H10000) Then
                LangId = LangId + 1
            Else
                LangId = &H10000
            End If
        End If
        Return LangId
    End Function

    Friend Sub AddToGdb()
        ' Reference comparison; for the invariant culture mGdbLanguageId keeps its previous value.
        If (CultureInfo IsNot CultureInfo.InvariantCulture) Then
            Dim Lang As IGdbLanguagesRow = gdb.AddCultureInfoToGlobalDb(CultureInfo)
            mGdbLanguageId = Lang.LanguageID
        End If
    End Sub

    Friend Sub AddNeutralToGdb()
        If (CultureInfo Is CultureInfo.InvariantCulture) Then
            mGdbNeutralId = -1
        ElseIf (CultureInfo.IsNeutralCulture OrElse (CultureInfo.Parent Is CultureInfo.InvariantCulture)) Then
            Dim Lang As IGdbLanguagesRow = gdb.AddCultureInfoToGlobalDb(CultureInfo)
            mGdbNeutralId = Lang.LanguageID
        Else
            ' main culture of specific culture (e.g. neutral("de") for specific "de-FR")
            Dim Lang As IGdbLanguagesRow = gdb.AddCultureInfoToGlobalDb(CultureInfo.Parent)
            mGdbNeutralId = Lang.LanguageID
        End If
    End Sub

    Friend Sub AddSpecificAndNeutralToGDB()
        ' Does nothing without a global database or for the invariant culture, so both ids keep
        ' their previous values.
        If (gdb Is Nothing) Then Return
        If (CultureInfo Is CultureInfo.InvariantCulture) Then Return
        Dim Lang2 As IGdbLanguagesRow = gdb.AddCultureInfoToGlobalDb(CultureInfo)
        mGdbLanguageId = Lang2.LanguageID
        If (CultureInfo.IsNeutralCulture OrElse (CultureInfo.Parent Is CultureInfo.InvariantCulture)) Then
            ' A neutral or top-level culture reuses its own row, so no second database call is
            ' made.
            mGdbNeutralId = mGdbLanguageId
        Else
            Dim Lang1 As IGdbLanguagesRow = gdb.AddCultureInfoToGlobalDb(CultureInfo.Parent)
            mGdbNeutralId = Lang1.LanguageID
        End If
    End Sub

    Friend Sub InitMicrosoftTranslatorSupport()
        ' If the service is unavailable, the support flag is forced to False rather than keeping
        ' an earlier answer.
        If (MTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsServiceAvailable) Then
            mMicrosoftTranslatorSupport = MTWrapper.SupportedAsTarget(mCultureInfo)
        Else
            mMicrosoftTranslatorSupport = False
        End If
    End Sub

    Friend Sub InitGoogleTranslatorSupport()
        If (GTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsServiceAvailable) Then
            mGoogleTranslatorSupport = GTWrapper.SupportedAsTarget(mCultureInfo)
        Else
            mGoogleTranslatorSupport = False
        End If
    End Sub

    Friend Sub InitDeepLTranslatorSupport()
        If (DLWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsServiceAvailable) Then
            ' DeepL is asked separately whether the culture works as a source and as a target, and
            ' both flags fall back to False together when the service is unavailable.
            mDeepLSourceSupport = DLWrapper.SupportedAsSource(mCultureInfo)
            mDeepLTargetSupport = DLWrapper.SupportedAsTarget(mCultureInfo)
        Else
            mDeepLSourceSupport = False
            mDeepLTargetSupport = False
        End If
    End Sub

    ' language specific font is stored in HKCU, no need for synchronization
    Private Sub StoreLanguageFont()
        Dim Ietf As String = mCultureInfo.Name
        ' CreateSubKey opens the key and creates it if it does not exist yet, so the first store
        ' works on a fresh profile.
        Using RegCurUsr As RegistryKey = Registry.CurrentUser.CreateSubKey(RegLangFonts)
        RegCurUsr.SetValue(Ietf, mFont.Name)
        Dim FontSize As Integer = CInt(mFont.Size)
        ' The size goes under the tag with "size" appended, for example "de-DEsize" next to the
        ' family under "de-DE".
        RegCurUsr.SetValue(Ietf & "size", FontSize)
        End Using
    End Sub

    ' language specific font is stored in HKCU, no need for synchronization
    Private Sub GetStoredLanguageFont()
        Dim Ietf As String = mCultureInfo.Name
        Dim NeutralLangId As Integer = mCultureInfo.LCID
        Dim NeutralLangIdAsStr As String = CStr(NeutralLangId)
        Using RegCurUsr As RegistryKey = Registry.CurrentUser.CreateSubKey(RegLangFonts)
        Dim StoredFontFamily As String = CStr(RegCurUsr.GetValue(Ietf))
        ' If no family is stored under the tag, the decimal LCID is tried as the value name (for
        ' example "1031"), except for LCID &H1000.
        If (StoredFontFamily Is Nothing) Then If (NeutralLangId <> &H1000) Then StoredFontFamily = CStr(RegCurUsr.GetValue(NeutralLangIdAsStr))
        ' With no family under either name, mFont stays the default set by the constructor.
        If (StoredFontFamily Is Nothing) Then Return

        Dim StoredFontSize As Object = RegCurUsr.GetValue(Ietf & "size")
        ' The size is looked up by the same rule: tag plus "size" first, then LCID plus "size".
        If (StoredFontSize Is Nothing) Then If (NeutralLangId <> &H1000) Then StoredFontSize = RegCurUsr.GetValue(NeutralLangIdAsStr & "size")
        ' A missing, non-numeric or unconvertible stored size falls back to 8.
        Dim FontSize As Integer = 8
        If (Information.IsNumeric(StoredFontSize)) Then
            Try
                FontSize = CType(StoredFontSize, Integer)
            Catch
                ' ignore
            End Try
        End If

        ' Each stored font is created new for this instance, so Dispose releases it while leaving
        ' DefaultFont alone.
        mFont = New Font(StoredFontFamily, FontSize)
        End Using
    End Sub

    Private Function IsLanguageColumnHidden(ByVal IetfTag As String) As Boolean
        ' With no add-in settings every column counts as visible, and HideLanguageColumn likewise
        ' stores nothing.
        If (AddInSettings Is Nothing) Then Return False
        Using RegCurUsr As RegistryKey = Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings & "\HiddenLanguageColumns")
        ' A missing value defaults to 0, which means visible, so only cultures explicitly hidden
        ' are marked.
        Return CBool(RegCurUsr.GetValue(IetfTag, 0))
        End Using
    End Function

    Private Sub HideLanguageColumn(ByVal IetfTag As String, ByVal HideColumn As Boolean)
        'True to hide, False to show
        If (AddInSettings Is Nothing) Then Exit Sub
        Using RegCurUsr As RegistryKey = Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings & "\HiddenLanguageColumns")

        If (HideColumn = True) Then
            RegCurUsr.SetValue(IetfTag, 1, RegistryValueKind.DWord)
        Else
            ' Showing deletes the value rather than writing 0, and passing False stops an error
            ' when the value does not exist.
            RegCurUsr.DeleteValue(IetfTag, False)
        End If
        End Using
    End Sub

#End Region

#Region " IComparable Interfaces "

    Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim ci As MyCultureInfo
        ' Throws if obj is not a MyCultureInfo.
        ci = DirectCast(obj, MyCultureInfo)
        ' Ordering always uses DisplayName, whatever mNameMode selects for ToString, so sorted
        ' lists may not follow the shown text in other name modes.
        Return (mCultureInfo.DisplayName.CompareTo(ci.mCultureInfo.DisplayName))
    End Function


#End Region

End Class
