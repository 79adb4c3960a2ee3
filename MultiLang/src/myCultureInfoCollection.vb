' Keeps the project's languages as a list of culture entries, with lookups by IETF tag or LCID and
' a fallback from a specific culture to its parent. InitFromDatabase fills the list from the
' translation store, while AddToPdbAsync and RemoveFromPdbAsync change the store first and then
' update the list. The collection also owns a resource set read from the base .resx file.
' OpenResourceSet opens it and then has each entry open its own set from the same base name, and
' CloseResourceSet releases both levels.
Imports MultiLangProjectDatabase
Imports System.ComponentModel.Design
Imports System.Threading.Tasks

Public Class MyCultureInfoCollection
    Inherits List(Of MyCultureInfo)
    Implements IDisposable

    ''' <summary>
    ''' Set read from "&lt;base&gt;.resx"; Nothing when the file is absent, fails to load, or has
    ''' been closed.
    ''' </summary>
    Private mResSet As Resources.ResourceSet

    ''' <summary>
    ''' Releases only the collection's own set; the entries' sets are released by CloseResourceSet.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not (mResSet Is Nothing) Then
            Dim d As IDisposable = mResSet
            d?.Dispose()
            mResSet = Nothing
        End If
    End Sub

    Public ReadOnly Property ResourceSet() As Resources.ResourceSet
        Get
            Return mResSet
        End Get
    End Property

    ''' <summary>
    ''' An existing entry is returned when the tag already matches, so no duplicate is added. A tag
    ''' that CultureInfo rejects throws; the exception is swallowed and Nothing is returned, which
    ''' callers must test for.
    ''' </summary>
    Public Function AddIetfTag(ByVal IetfTag As String) As MyCultureInfo
        Dim mci As MyCultureInfo = GetByIetfTag(IetfTag)
        If mci Is Nothing Then
            Try
                mci = New MyCultureInfo(New System.Globalization.CultureInfo(IetfTag))
                Me.Add(mci)
            Catch ex As Exception

            End Try
        End If
        Return mci
    End Function
    Public Function GetByLCID(ByVal LCID As Integer) As MyCultureInfo
        For Each Mci As MyCultureInfo In Me
            If Mci.CultureInfo.LCID = LCID Then Return Mci

        Next
        Return Nothing
    End Function
    Public Function GetByIetfTag(ByVal IetfTag As String) As MyCultureInfo

        For Each Mci As MyCultureInfo In Me
            ' Unlike ExistsByIetfTag and RemoveByIetfTag, this match ignores case, so "en-us"
            ' finds an "en-US" entry.
            If String.Compare(Mci.CultureInfo.Name, IetfTag, True) = 0 Then _
                Return Mci
        Next
        Return Nothing
    End Function
    Public Function ExistsByLCID(ByVal LCID As Integer) As Boolean
        For Each Mci As MyCultureInfo In Me
            If Mci.CultureInfo.LCID = LCID Then Return True

        Next
        Return False
    End Function
    Public Function ExistsByIetfTag(ByVal IetfTag As String) As Boolean


        For Each Mci As MyCultureInfo In Me
            If Mci.CultureInfo.Name = IetfTag Then Return True
        Next
        Return False
    End Function
    Public Sub RemoveByIetfTag(ByVal IetfTag As String)
        Dim mci As MyCultureInfo = Nothing
        ' Only the first match is removed, and the removal waits until after the loop because
        ' changing a List during For Each throws.
        For Each Cci As MyCultureInfo In Me
            If Cci.CultureInfo.Name = IetfTag Then
                mci = Cci
                Exit For
            End If
        Next
        If mci IsNot Nothing Then
            Me.Remove(mci)
        End If
    End Sub
    Public Sub InitFromDatabase(ByVal Store As ITranslationStore)
        Log("Initialising languages collection from project database")
        ' A tag that can't be turned into a culture is logged and skipped, so one bad entry
        ' doesn't stop the load.
        For Each Lang As ILanguage In Store.ProjectLanguages
            Dim mci As MyCultureInfo = Me.AddIetfTag(Lang.IetfTag)
            If mci Is Nothing Then
                Log("Language tag not recognised: {0}", Lang.IetfTag)
                Continue For
            End If

            Dim id As Integer = Lang.LCID
            mci.AddSpecificAndNeutralToGDB()
            ' X8 prints the LCID as eight hex digits, for example 1033 becomes 00000409.
            Log("Language={0}, IetfTag {1}, ProjectLanguageID={2:X8}", mci.CultureInfo.DisplayName, Lang.IetfTag, id)
        Next
    End Sub
    Public Sub OpenResourceSet(ByVal FileNameWithoutExtension As String, ByVal tr As ITypeResolutionService)
        ' Closing first releases any earlier base and per-culture sets, so sets from different
        ' files are never kept together.
        CloseResourceSet()

        Dim ResXFile As String = FileNameWithoutExtension & ".resx"
        If IO.File.Exists(ResXFile) Then
            Using Ro As New Resources.ResXResourceReader(ResXFile, tr)
                If Not Ro Is Nothing Then
                    ' BasePath makes relative file references inside the resx resolve against the
                    ' resx file's folder.
                    Ro.BasePath = IO.Path.GetDirectoryName(ResXFile)
                    Try
                        mResSet = New Resources.ResourceSet(Ro)

                        Log("Resx file opened: {0}", ResXFile)
                    Catch ex As Exception
                        mResSet = Nothing
                        Log("Exception reading resx file: {0}", ResXFile)
                        Log(ex.GetType().ToString)
                        Log(ex.Message)
                        Log(ex.StackTrace)
                    End Try
                Else
                    Log("Failed to open resx file: {0}", ResXFile)
                End If
            End Using
        Else
            Log("Resx file not present: {0}", ResXFile)
        End If
        ' Entries open their own sets even when the base file was missing or failed to load.
        For Each mci As MyCultureInfo In Me
            mci.OpenResourceSet(FileNameWithoutExtension, tr)
        Next
    End Sub
    Public Sub CloseResourceSet()
        If Not mResSet Is Nothing Then
            mResSet.Dispose()
            mResSet = Nothing
        End If
        For Each mci As MyCultureInfo In Me
            mci.CloseResourceSet()
        Next
    End Sub

    Public Function AnySelected() As Boolean
        For Each MCi As MyCultureInfo In Me
            If Mci.Selected Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the parent's tag only when that parent is also in the list, and "" otherwise. For
    ''' example, "fr-CA" gives "fr" when "fr" is present and "" when it isn't. A neutral culture, or
    ''' one whose parent is the invariant culture, also gives "".
    ''' </summary>
    Public Function FallBackIetfTag(ByVal IetfTag As String) As String
        FallBackIetfTag = ""
        Dim mci As MyCultureInfo = GetByIetfTag(IetfTag)
        If Not mci Is Nothing Then
            Dim Cci As Globalization.CultureInfo = mci.CultureInfo
            If Not Cci.IsNeutralCulture AndAlso Not Cci.Parent Is Globalization.CultureInfo.InvariantCulture Then
                Dim [String] As String = mci.CultureInfo.Parent.Name
                If ExistsByIetfTag([String]) Then
                    FallBackIetfTag = [String]
                End If
            End If
        End If
    End Function
    Public Function TagArray() As HashSet(Of String)
        Dim [set] As New HashSet(Of String)
        For Each mci As MyCultureInfo In Me
            [set].Add(mci.IetfTag)
        Next
        Return [set]
    End Function
    Public Async Function AddToPdbAsync(ByVal mci As MyCultureInfo, ByVal Store As ITranslationStore) As Task
        Dim IetfTag As String = mci.CultureInfo.Name
        ' A culture is skipped when its tag is already present, or when another entry has the same
        ' LCID. LCID 4096 is left out of the LCID test because .NET reports it for every culture
        ' without its own identifier, so a shared 4096 doesn't mean the cultures are the same.
        If Me.ExistsByIetfTag(IetfTag) OrElse (Not mci.CultureInfo.LCID = 4096 AndAlso Me.ExistsByLCID(mci.CultureInfo.LCID)) Then Return
        Dim ProjectLangId As Integer = mci.GetOrCreateIDForNewLangInProj(Store)
        Dim DisplayName As String = mci.CultureInfo.DisplayName
        ' The last argument is the store's language count, read before this language is added.
        Await Store.AddLanguageAsync(IetfTag, ProjectLangId, DisplayName, Store.ProjectLanguages.Count)
        mci.AddSpecificAndNeutralToGDB()
        ' The list changes only after the store call completes, so a failing AddLanguageAsync
        ' leaves it as it was.
        Me.Add(mci)
    End Function

    Public Async Function RemoveFromPdbAsync(ByVal TransStore As ITranslationStore, ByVal IetfTag As String) As Task
        Dim Lang As ILanguage = TransStore.GetLanguage(IetfTag)
        If Not Lang Is Nothing Then
            Await TransStore.RemoveLanguageAsync(Lang)
        End If
        ' The entry leaves the list even when the store had no such language.
        Me.RemoveByIetfTag(IetfTag)
    End Function
End Class
