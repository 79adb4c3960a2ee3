' Extension methods that hang extra per-project state on ProjectInfoEx through a
' ProjectExtensionData object, which ExtensionData creates on first access; almost every other
' member reads or writes through it, so they all share that one instance. Besides plain getters
' and Set_/Clear_ pairs, the module manages three XML-backed scan result caches (source, controls,
' HTML) kept in the project's data directory. For the source and controls caches, Get* loads the
' file once and records the highest ID, Next*ID hands out IDs above it, Save* writes back, and
' CloseDatabase disposes the cached data sets. It also builds code text for named resource keys
' and supported-culture declarations, and wraps EnvDTE and Roslyn project lookups, returning
' Nothing where these are unavailable.
Imports System.Runtime.CompilerServices
Imports MultiLangProject
Imports MultiLangCommon
Imports CommunityToolkit.Mvvm.ComponentModel
Imports EnvDTE
Imports System.Collections.ObjectModel
Imports MultiLang.SourceScanResultsCache
Imports Microsoft.CodeAnalysis

''' <summary>
''' Extensions that link additional info items to ProjectInfoEx
''' </summary>
''' <remarks></remarks>
Partial Public Module ProjectInfoExtensions

    ''' <summary>
    ''' Access DBInfo for project as MetaData
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function MetaData(p As ProjectInfoEx) As clsMetaData
        ' Goes through ExtensionData, so the extension object is created if needed; the MetaData
        ' itself stays Nothing until LoadMetaData runs and again after FreeMetaData.
        Return p.ExtensionData.MetaData
    End Function

    ''' <summary>
    ''' Returns the MyCultureInfoCollection for persistence purposes.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Languages(p As ProjectInfoEx) As MyCultureInfoCollection
        ' Returns the stored collection itself; the Init*TranslatorSupport methods and the
        ' SupportedCultures builders iterate it.
        Return p.ExtensionData.Languages
    End Function

    <Extension()>
    Public Function OriginalCultureInfo(p As ProjectInfoEx) As Globalization.CultureInfo
        ' The culture set directly on the project takes precedence; the one stored in extension
        ' data is the fallback, and Nothing results when neither is set.
        If p.OriginalCultureInfo IsNot Nothing Then Return p.OriginalCultureInfo
        If p.ExtensionData.OriginalCulture IsNot Nothing Then Return p.ExtensionData.OriginalCulture.CultureInfo
        Return Nothing
    End Function
    ''' <summary>
    ''' Access previously defined parts of ProjectInfoEx as ProjectExtensionData
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ResXUtil(p As ProjectInfoEx) As clsResXUtil
        Return p.ExtensionData.ResXUtil
    End Function

    <Extension()>
    Public Function RcUtil(p As ProjectInfoEx) As clsRcUtil
        Return p.ExtensionData.RcUtil
    End Function

    <Extension()>
    Public Function FormsAndControls(p As ProjectInfoEx) As clsFormsAndControls
        ' The FocForNameResources member of this collection drives NamespaceForNamedResources,
        ' UsingForNamedResources and the resource key prefixing below.
        Return p.ExtensionData.Facs
    End Function

    <Extension()>
    Public Function RootNodeControls(p As ProjectInfoEx) _
       As clsLanguageGridRow
        Return p.ExtensionData.RootNodeControls
    End Function

    ''' <summary>
    ''' The language allows extension methods but not extension properties, hence separate getter
    ''' and Set_ methods for each root grid row.
    ''' </summary>
    <Extension()>
    Public Sub Set_RootNodeControls(p As ProjectInfoEx, value As clsLanguageGridRow)
        p.ExtensionData.RootNodeControls = value
    End Sub

    <Extension()>
    Public Function RootNodeSource(p As ProjectInfoEx) _
       As clsLanguageGridRow
        Return p.ExtensionData.RootNodeSource
    End Function

    <Extension()>
    Public Sub Set_RootNodeSource(p As ProjectInfoEx, value As clsLanguageGridRow)
        p.ExtensionData.RootNodeSource = value
    End Sub

    <Extension()>
    Public Function RootNodeResources(p As ProjectInfoEx) _
       As clsLanguageGridRow
        Return p.ExtensionData.RootNodeResources
    End Function

    <Extension()>
    Public Sub Set_RootNodeResources(p As ProjectInfoEx, value As clsLanguageGridRow)
        p.ExtensionData.RootNodeResources = value
    End Sub

    <Extension()>
    Public Function NamespaceResourceMap(p As ProjectInfoEx) _
       As Dictionary(Of String, Dictionary(Of String, ResourceString))
        ' Outer key is the namespace key for named resources, inner key a resource name;
        ' GetOrCreateResMapForNamedResources adds missing outer entries.
        Return p.ExtensionData.NamespaceResourceMap
    End Function

    <Extension()>
    Public Function ResourceHSymbols(p As ProjectInfoEx) _
       As SortedDictionary(Of String, Integer)
        Return p.ExtensionData.ResourceHSymbols
    End Function

    <Extension()>
    Public Function NewResourceHSymbols(p As ProjectInfoEx) _
       As SortedDictionary(Of String, Integer)
        ' Replaces the stored dictionary with a new empty one instead of clearing it, so
        ' references obtained earlier from ResourceHSymbols keep their old contents.
        Dim s As SortedDictionary(Of String, Integer) = New SortedDictionary(Of String, Integer)
        p.ExtensionData.ResourceHSymbols = s
        Return s
    End Function

    <Extension()>
    Public Function StringTable(p As ProjectInfoEx) _
       As Dictionary(Of Integer, RcStringResource)
        Return p.ExtensionData.StringTable
    End Function

    <Extension()>
    Public Function NewStringTable(p As ProjectInfoEx) _
       As Dictionary(Of Integer, RcStringResource)
        ' Same replace-not-clear behaviour as NewResourceHSymbols; earlier StringTable references
        ' still point to the old dictionary.
        Dim s As Dictionary(Of Integer, RcStringResource) = New Dictionary(Of Integer, RcStringResource)
        p.ExtensionData.StringTable = s
        Return s
    End Function

    <Extension()>
    Public Function FuntionsInSourceFile(p As ProjectInfoEx) As _
       Dictionary(Of String, clsFileCodeInfo)
        Return p.ExtensionData.FuntionsInSourceFile
    End Function

    <Extension()>
    Public Function DuplicateTrans_CI(p As ProjectInfoEx) As IList(Of Integer)
        Return p.ExtensionData.DuplicateTrans_CI
    End Function

    <Extension()>
    Public Function DuplicateTrans_CS(p As ProjectInfoEx) As IList(Of Integer)
        Return p.ExtensionData.DuplicateTrans_CS
    End Function

    ''' <summary>
    ''' A PowerCollections MultiDictionary can hold several values under one key.
    ''' </summary>
    <Extension()>
    Public Function DirtyAspCoreLanguages(p As ProjectInfoEx) As Wintellect.PowerCollections.MultiDictionary(Of String, String)
        Return p.ExtensionData.DirtyAspCoreLanguages
    End Function

    <Extension()>
    Public Function DeletedAspCoreResources(p As ProjectInfoEx) As Wintellect.PowerCollections.MultiDictionary(Of String, String)
        Return p.ExtensionData.DeletedAspCoreResources
    End Function

    <Extension()>
    Public Function SuppportModeInClass(p As ProjectInfoEx) As Dictionary(Of String, enumSourceCodeSupport)
        Return p.ExtensionData.SuppportModeInClass
    End Function

    ''' <summary>
    ''' One string ID can map to several grid rows in this index.
    ''' </summary>
    <Extension()>
    Public Function StringIDIndex(p As ProjectInfoEx) As Wintellect.PowerCollections.MultiDictionary(Of Integer, clsLanguageGridRow)
        Return p.ExtensionData.StringIDIndex
    End Function

    <Extension()>
    Public Function OldStyleXamlLocalization(p As ProjectInfoEx) As Boolean
        Return p.ExtensionData.OldStyleXamlLocalization
    End Function
    ''' <summary>
    ''' Flag is changed only through this Set_/Clear_ pair, since there is no extension property
    ''' setter.
    ''' </summary>
    <Extension()>
    Public Sub Set_OldStyleXamlLocalization(p As ProjectInfoEx)
        p.ExtensionData.OldStyleXamlLocalization = True
    End Sub
    <Extension()>
    Public Sub Clear_OldStyleXamlLocalization(p As ProjectInfoEx)
        p.ExtensionData.OldStyleXamlLocalization = False
    End Sub

    ''' <summary>
    ''' Returns the VSProject interface for the project
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function VSProject(p As ProjectInfoEx) As VSLangProj.VSProject
        ' TryCast yields Nothing when the automation object is not a VSProject; ProjectImports
        ' depends on that Nothing check.
        Return TryCast(p.Project.Object, VSLangProj.VSProject)
    End Function

    <Extension()>
    Public Function VSProject2(p As ProjectInfoEx) As VSLangProj80.VSProject2
        Return TryCast(p.Project.Object, VSLangProj80.VSProject2)
    End Function

    ''' <summary>
    ''' Returns the programming language ID of the original
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function OriginalLanguageID(p As ProjectInfoEx) As Integer
        ' Needs ExtensionData.OriginalCulture to be set; unlike OriginalCultureInfo there is no
        ' fallback or Nothing check here.
        Return p.ExtensionData.OriginalCulture.ProjLanguageId
    End Function

    ''' <summary>
    ''' Returns if an original language is defined
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function OriginalLanguageDefined(p As ProjectInfoEx) As Boolean
        ' Looks only at the tag on the project, not at the culture in extension data, so it can
        ' differ from whether OriginalLanguageID will succeed.
        Return Not String.IsNullOrEmpty(p.OriginalIetfTag)
    End Function

    ''' <summary>
    ''' tries to find the root namespace for the project
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function RootNamespace(p As ProjectInfoEx) As String
        Dim n As String = Nothing
        ' Any exception from the property lookup leaves n as Nothing, so callers must handle a
        ' missing root namespace.
        Try
            n = p.Project.Properties.Item("RootNamespace").Value
        Catch ex As Exception
            'It may happen that the project file is not loaded 
        End Try
        Return n
    End Function

    <Extension()>
    Public Function ReallyShowEscapeSequences(p As ProjectInfoEx) As Boolean
        ' Visual Basic projects never show escape sequences whatever the setting; other languages
        ' show them only when the global setting is Literal.
        If p.ProgrammingLanguage = enumProgrammingLanguage.clVisualBasic Then Return False
        Return AddInSettings.ShowEscapeSequences = MultiLangBase.DisplayEscapeSequences.Literal
    End Function

    <Extension()>
    Public Function ClassForNamedResources(p As ProjectInfoEx) As String
        ' Keeps only the file name without directory or extension, e.g. a FileForNamedResources of
        ' "My Project\Resources.resx" gives "Resources".
        Return IO.Path.GetFileNameWithoutExtension(p.FileForNamedResources)
    End Function

    <Extension()>
    Public Function SourceScanResults(p As ProjectInfoEx) As SourceScanResultsDataTable
        ' Loads the cache from disk on first use, unlike ControlsScanResults, which returns
        ' Nothing when the controls cache is not loaded.
        If p.ExtensionData.SourceResultsSet Is Nothing Then GetSourceScanResults(p)
        Return p.ExtensionData.SourceResultsSet.SourceScanResults
    End Function

    ''' <summary>
    ''' Returns the last ControlsScanResults or Nothing if not available.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ControlsScanResults(p As ProjectInfoEx) As ControlsScanResultsCache.ControlsScanResultsDataTable
        ' Does not load from disk; call GetControlsScanResults to load.
        If p.ExtensionData.ControlsResultsSet Is Nothing Then Return Nothing
        Return p.ExtensionData.ControlsResultsSet.ControlsScanResults
    End Function


    ''' <summary>
    ''' Returns the namespace, i.e. the namespace and class part of the project's FileForNamedResources item.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function NamespaceForNamedResources(p As ProjectInfoEx) As String
        ' Empty string when no form or control is designated for named resources.
        If p.FormsAndControls.FocForNameResources Is Nothing Then Return String.Empty
        Return p.FormsAndControls.FocForNameResources.ResourcePrefixInfo.NamespaceAndClass
    End Function

    ''' <summary>
    ''' Returns the using, i.e. partial namespace part of the project's FileForNamedResources item.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UsingForNamedResources(p As ProjectInfoEx) As String
        ' With full resource names there is no using part to import, so an empty string is
        ' returned before the designated file is checked.
        If GeneralSettings.FullResourceNames Then Return String.Empty
        If p.FormsAndControls.FocForNameResources Is Nothing Then Return String.Empty
        Return p.FormsAndControls.FocForNameResources.ResourcePrefixInfo.UsingPart
    End Function

    <Extension()>
    Public Function KeyForNamespaceForNamedResources(p As ProjectInfoEx) As String
        ' Windows Store apps always use the fixed key ":strings"; otherwise the key equals
        ' NamespaceForNamedResources.
        If p.WindowsStoreApp Then Return ":strings"
        If p.FormsAndControls.FocForNameResources Is Nothing Then Return String.Empty
        Return p.FormsAndControls.FocForNameResources.ResourcePrefixInfo.NamespaceAndClass
    End Function

    ''' <summary>
    ''' Returns the roslyn project in the current solution
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function RoslynProject(p As ProjectInfoEx) As Microsoft.CodeAnalysis.Project
        ' Matches by project name only, so the first Roslyn project with that name wins; Nothing
        ' when none matches.
        Return MultiLangServices.GlobalService.VSWorkspace.CurrentSolution.Projects.FirstOrDefault(Function(prj) (prj.Name = p.Project.Name))
    End Function

    ''' <summary>
    ''' Reload metadata from code model
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub LoadMetaData(p As ProjectInfoEx)
        ' Disposes any previous metadata before replacing it; a Windows Store shared project with
        ' a referrer builds its metadata from the referring project instead of itself.
        FreeMetaData(p)
        If p.WindowsStoreSharedPrj AndAlso p.SharedProjectReferrer IsNot Nothing Then
            p.ExtensionData.MetaData = New clsMetaData(p.SharedProjectReferrer, p.WindowsStoreApp)
        Else
            p.ExtensionData.MetaData = New clsMetaData(p.Project, p.WindowsStoreApp)
        End If
    End Sub

    ''' <summary>
    ''' Dispose meta data if not yet done
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub FreeMetaData(p As ProjectInfoEx)
        ' Dispose then clear, so repeated calls do nothing and MetaData returns Nothing until the
        ' next LoadMetaData.
        With p.ExtensionData
            If .MetaData IsNot Nothing Then
                .MetaData.Dispose()
                .MetaData = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the project's extended data item
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ExtensionData(p As ProjectInfoEx) As ProjectExtensionData
        ' Lazy creation means ExtensionData never returns Nothing, which every other accessor in
        ' this module relies on.
        If p.MLExtensionData Is Nothing Then p.MLExtensionData = New ProjectExtensionData(p)
        Return p.MLExtensionData
    End Function

    ''' <summary>
    ''' Provides access to project imports
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ProjectImports(p As ProjectInfoEx) As VSLangProj.Imports
        ' Returns Nothing for projects whose automation object is not a VSProject, before touching
        ' Imports.
        If p.VSProject Is Nothing Then Return Nothing
        Dim ig As VSLangProj.Imports
        Try
            ig = p.VSProject.Imports                      ' Purpose: Try to get active imports
        Catch ex As Exception
            'It can happen that the import can't be retrieved, especially, 
            'after codemodel caches have been cleared
            ig = Nothing
        End Try
        Return ig
    End Function

    ''' <summary>
    ''' Close the database providing primarily scan results
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub CloseDatabase(p As ProjectInfoEx)
        ' Each cache is disposed and cleared so the next Get* call reloads from the XML file;
        ' changes not written by the matching Save* method are lost.
        If p.ExtensionData.SourceResultsSet IsNot Nothing Then
            p.ExtensionData.SourceResultsSet.Dispose()
            p.ExtensionData.SourceResultsSet = Nothing
        End If
        If p.ExtensionData.ControlsResultsSet IsNot Nothing Then
            p.ExtensionData.ControlsResultsSet.Dispose()
            p.ExtensionData.ControlsResultsSet = Nothing
        End If
        If p.ExtensionData.HtmlResultsSet IsNot Nothing Then
            p.ExtensionData.HtmlResultsSet.Dispose()
            p.ExtensionData.HtmlResultsSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads necessary data to support translators
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub InitMicrosoftTranslatorSupport(p As ProjectInfoEx)
        ' Does nothing unless the service reports available; otherwise each project language
        ' initialises its own data.
        If MTWrapper.Status <> MultiLangOnline.enumTranslatorStatus.tsServiceAvailable Then Return
        For Each culture In p.Languages
            culture.InitMicrosoftTranslatorSupport()
        Next
    End Sub

    ''' <summary>
    ''' Loads necessary data to support translators
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub InitGoogleTranslatorSupport(p As ProjectInfoEx)
        If GTWrapper.Status <> MultiLangOnline.enumTranslatorStatus.tsServiceAvailable Then Return
        For Each culture In p.Languages
            culture.InitGoogleTranslatorSupport()
        Next
    End Sub

    ''' <summary>
    ''' Loads necessary data to support translators
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub InitDeepLTranslatorSupport(p As ProjectInfoEx)
        If DLWrapper.Status <> MultiLangOnline.enumTranslatorStatus.tsServiceAvailable Then Return
        For Each culture In p.Languages
            culture.InitDeepLTranslatorSupport()
        Next
    End Sub

    ''' <summary>
    ''' return the supported cultures based on the programming language
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="IsPrivate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Private Function SupportedCulturesDefinition(p As ProjectInfoEx, IsPrivate As Boolean) As String
        ' Builds a declaration in the project's language. Example for Visual Basic with en-US and
        ' de-DE, IsPrivate False: Public SupportedCultures() As String = { "en-US", "de-DE" }. The
        ' first flag puts ", " before every item except the first. Languages not listed give an
        ' empty string.
        Dim s As New System.Text.StringBuilder
        Dim first As Boolean = True
        Select Case p.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                s.Append(If(IsPrivate, "Private ", "Public "))
                s.Append("SupportedCultures() As String = { ")
                For Each c In p.Languages
                    If Not first Then s.Append(", ") Else first = False
                    s.Append("""")
                    s.Append(c.CultureInfo.Name)
                    s.Append("""")
                Next
                s.Append(" }")
            Case enumProgrammingLanguage.clCSharp
                s.Append(If(IsPrivate, "private ", "public "))
                s.Append("static string[] SupportedCultures = { ")
                For Each c In p.Languages
                    If Not first Then s.Append(", ") Else first = False
                    s.Append("""")
                    s.Append(c.CultureInfo.Name)
                    s.Append("""")
                Next
                s.Append(" } ;")
            Case enumProgrammingLanguage.clCpp
                If p.ManagedCode Then
                    s.Append(If(IsPrivate, "private: ", "public: "))
                    s.Append("static array<String^>^ SupportedCultures = { ")
                    For Each c In p.Languages
                        If Not first Then s.Append(", ") Else first = False
                        s.Append("""")
                        s.Append(c.CultureInfo.Name)
                        s.Append("""")
                    Next
                    s.Append(" } ;")
                Else
                    ' Native C++ declaration ignores IsPrivate and uses wide string literals with
                    ' an L prefix, e.g. L"en-US".
                    s.Append("const wchar_t* SupportedCultures[] = { ")
                    For Each c In p.Languages
                        If Not first Then s.Append(", ") Else first = False
                        s.Append("L""")
                        s.Append(c.CultureInfo.Name)
                        s.Append("""")
                    Next
                    s.Append(" } ;")
                End If
        End Select
        Return s.ToString
    End Function

    ''' <summary>
    ''' Return the definition of the supported cultures list
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Private Function SupportedCultureObjectsDefinition(p As ProjectInfoEx) As String
        ' Only Visual Basic and C# produce text; other languages give an empty string. The
        ' declaration is always public, e.g. in C# { new CultureInfo("en-US"), new
        ' CultureInfo("de-DE") } for two languages.
        Dim s As New System.Text.StringBuilder
        Dim first As Boolean = True
        Select Case p.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                s.Append("Public SupportedCultureObjects As New ObservableCollection(Of CultureInfo)() From { ")
                For Each c In p.Languages
                    If Not first Then s.Append(", ") Else first = False
                    s.Append("New CultureInfo(""")
                    s.Append(c.CultureInfo.Name)
                    s.Append(""")")
                Next
                s.Append(" }")
            Case enumProgrammingLanguage.clCSharp
                s.Append("public static ObservableCollection<CultureInfo> SupportedCultureObjects = " &
                         "new ObservableCollection<CultureInfo> { ")
                For Each c In p.Languages
                    If Not first Then s.Append(", ") Else first = False
                    s.Append("new CultureInfo(""")
                    s.Append(c.CultureInfo.Name)
                    s.Append(""")")
                Next
                s.Append(" } ;")
        End Select
        Return s.ToString
    End Function

    ''' <summary>
    ''' Check if source results are available
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SourceScanResultsAvailable(p As ProjectInfoEx) As Boolean
        ' Checks only for the file, not for an already loaded in-memory cache.
        Return IO.File.Exists(p.DataDirectory & "\ml_temp_SourceScan.xml")
    End Function

    ''' <summary>
    ''' Opens and cached the source scan results
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetSourceScanResults(p As ProjectInfoEx) As SourceScanResultsDataTable
        Dim st As SourceScanResultsDataTable = Nothing
        If p.ExtensionData.SourceResultsSet Is Nothing Then
            ' The cache is created before reading, so a missing file still yields an empty table
            ' that stays cached.
            p.ExtensionData.SourceResultsSet = New SourceScanResultsCache
            st = p.ExtensionData.SourceResultsSet.SourceScanResults
            Dim filename As String = p.DataDirectory & "\ml_temp_SourceScan.xml"
            If IO.File.Exists(filename) Then
                Try
                    p.ExtensionData.SourceResultsSet.ReadXml(filename)
                Catch ex As ConstraintException
                    ' ReadXml on a data set raises ConstraintException when the file violates the
                    ' table constraints; repair is left to FixConstraintsInSourceResults.
                    FixConstraintsInSourceResults(p)
                End Try
            End If
            ' Compute on an empty table returns DBNull, which CInt cannot convert, hence the count
            ' check. Example: loaded IDs 3 and 7 give a maximum of 7, so NextSourceScanID next
            ' returns 8.
            If st.Count = 0 Then
                p.ExtensionData.SourceResultsMaxID = 0
            Else
                p.ExtensionData.SourceResultsMaxID = CInt(st.Compute("Max(SourceScanID)", String.Empty))
            End If
        Else
            st = p.ExtensionData.SourceResultsSet.SourceScanResults
        End If
        Return st
    End Function

    <Extension()>
    Public Function FindBySourceScanID(p As ProjectInfoEx, SourceScanID As Integer) As SourceScanResultsRow
        ' Requires the cache to be loaded by GetSourceScanResults first; SourceResultsSet is
        ' dereferenced without a check.
        Return p.ExtensionData.SourceResultsSet.SourceScanResults.FindBySourceScanID(SourceScanID)
    End Function

    ''' <summary>
    '''  Empty the source scan results
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ClearSourceScanResults(p As ProjectInfoEx) As SourceScanResultsDataTable
        ' Loading first guarantees the cache exists; the file on disk is unchanged until
        ' SaveSourceScanResults writes the emptied table.
        Dim st As SourceScanResultsDataTable = GetSourceScanResults(p)
        st.Clear()
        p.ExtensionData.SourceResultsMaxID = 0
        Return st
    End Function

    ''' <summary>
    ''' Save native scan results XML file
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SaveSourceScanResults(p As ProjectInfoEx)
        If p.ExtensionData.SourceResultsSet IsNot Nothing Then
            ' Creates the data directory if needed; the file is checked out and made writable
            ' before WriteXml overwrites it.
            IO.Directory.CreateDirectory(p.DataDirectory)
            Dim filename = p.DataDirectory & "\ml_temp_SourceScan.xml"
            CheckOutFile(filename)
            RemoveReadOnlyIfFileExists(filename)
            p.ExtensionData.SourceResultsSet.WriteXml(filename)
        End If
    End Sub

    <Extension()>
    Public Function NextSourceScanID(p As ProjectInfoEx) As Integer
        ' Advances the shared counter set by GetSourceScanResults or ClearSourceScanResults, e.g.
        ' 7 becomes 8 and 8 is returned.
        p.ExtensionData.SourceResultsMaxID += 1
        NextSourceScanID = p.ExtensionData.SourceResultsMaxID
    End Function

    ''' <summary>
    ''' Check if control scan results are available
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ControlsScanResultsAvailable(p As ProjectInfoEx) As Boolean
        ' WPF and web projects never report controls results, even if the file exists.
        If p.WPFProject Then Return False
        If p.WebProject Then Return False
        Return IO.File.Exists(p.DataDirectory & "\ml_temp_ControlsScan.xml")
    End Function

    ''' <summary>
    ''' Opens and cached the results from the last scan for forms/controls
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetControlsScanResults(p As ProjectInfoEx) As ControlsScanResultsCache.ControlsScanResultsDataTable
        Dim st As ControlsScanResultsCache.ControlsScanResultsDataTable
        ' Same load-once pattern as GetSourceScanResults: an empty cache is created and kept even
        ' when the file is missing.
        If p.ExtensionData.ControlsResultsSet Is Nothing Then
            p.ExtensionData.ControlsResultsSet = New ControlsScanResultsCache
            st = p.ExtensionData.ControlsResultsSet.ControlsScanResults
            Dim filename As String = p.DataDirectory & "\ml_temp_ControlsScan.xml"
            If IO.File.Exists(filename) Then
                Try
                    p.ExtensionData.ControlsResultsSet.ReadXml(filename)
                Catch ex As ConstraintException
                    FixConstraintsInControlsResults(p)
                End Try
            End If
            'Set max id
            If st.Count = 0 Then
                p.ExtensionData.ControlsResultsMaxID = 0
            Else
                ' As for source results, the count check avoids converting the DBNull that Max
                ' returns on an empty table.
                p.ExtensionData.ControlsResultsMaxID = CInt(st.Compute("Max(ControlsScanID)", String.Empty))
            End If
        Else
            st = p.ExtensionData.ControlsResultsSet.ControlsScanResults
        End If
        Return st
    End Function

    <Extension()>
    Public Function FindByControlsScanID(p As ProjectInfoEx, ControlsScanID As Integer) As ControlsScanResultsCache.ControlsScanResultsRow
        ' Requires GetControlsScanResults to have loaded the cache; there is no check for Nothing.
        Return p.ExtensionData.ControlsResultsSet.ControlsScanResults.FindByControlsScanID(ControlsScanID)
    End Function

    ''' <summary>
    ''' Delete the forms and controls scan results
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ClearControlsScanResults(p As ProjectInfoEx) As ControlsScanResultsCache.ControlsScanResultsDataTable
        ' Loads the cache if necessary, then empties it in memory only.
        Dim st As ControlsScanResultsCache.ControlsScanResultsDataTable = GetControlsScanResults(p)
        st.Clear()
        'Reset max id
        p.ExtensionData.ControlsResultsMaxID = 0
        Return st
    End Function

    ''' <summary>
    ''' Save controls scan results XML file
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SaveControlsScanResults(p As ProjectInfoEx)
        If p.ExtensionData.ControlsResultsSet IsNot Nothing Then
            IO.Directory.CreateDirectory(p.DataDirectory)
            Dim filename = p.DataDirectory & "\ml_temp_ControlsScan.xml"
            CheckOutFile(filename)
            RemoveReadOnlyIfFileExists(filename)
            p.ExtensionData.ControlsResultsSet.WriteXml(filename)
        End If
    End Sub

    <Extension()>
    Public Function NextControlsScanID(p As ProjectInfoEx) As Integer
        p.ExtensionData.ControlsResultsMaxID += 1
        NextControlsScanID = p.ExtensionData.ControlsResultsMaxID
    End Function

    ''' <summary>
    ''' restores the selected forms/controls/methods
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub RestoreSelectedComponents(p As ProjectInfoEx)
        ' All components are deselected first, so only stored names end up selected; an empty
        ' stored string leaves everything deselected.
        For Each FOC In p.FormsAndControls
            FOC.Selected = False
        Next

        'Read string
        Dim s As String = p.ProjectInfo.GetStringAttribute("SelectedComponents", "")
        If String.IsNullOrEmpty(s) Then Return

        ' The stored value is a list of component internal names separated by "|", for example
        ' "App.Form1|App.Form2". Names with no matching component are ignored.
        Dim nn = s.Split("|"c)

        For Each n In nn
            ' The first component with that internal name is selected; a name listed twice has no
            ' further effect.
            Dim FOC = p.FormsAndControls.FirstOrDefault(Function(f) f.InternalName = n)
            If FOC IsNot Nothing Then
                FOC.Selected = True
            End If
        Next
    End Sub

    <Extension()>
    Public Function GetHtmlScanResults(p As ProjectInfoEx) As HtmlScanResultsCache.HtmlScanResultsDataTable
        ' Same load-once pattern as the other caches, but no maximum ID is tracked for HTML
        ' results.
        If p.ExtensionData.HtmlResultsSet Is Nothing Then
            p.ExtensionData.HtmlResultsSet = New HtmlScanResultsCache
            Dim filename As String = p.DataDirectory & "\ml_temp_HtmlScan.xml"
            If IO.File.Exists(filename) Then
                Try
                    p.ExtensionData.HtmlResultsSet.ReadXml(filename)
                Catch ex As ConstraintException
                    FixConstraintsInHtmlResults(p)
                End Try
            End If
        End If
        Return p.ExtensionData.HtmlResultsSet.HtmlScanResults
    End Function

    <Extension()>
    Public Function ClearHtmlScanResults(p As ProjectInfoEx) As HtmlScanResultsCache.HtmlScanResultsDataTable
        ' Empties the table in memory; SaveHtmlScanResults must run to change the file.
        Dim st = GetHtmlScanResults(p)
        st.Clear()
        Return st
    End Function

    <Extension()>
    Public Sub DeleteTemporaryCacheFiles(p As ProjectInfoEx)
        ' Deletes only the files; caches already loaded stay in memory, and a later Save* call
        ' writes them again.
        Dim htmlScanFile = p.DataDirectory & "\ml_temp_HtmlScan.xml"
        Dim controlsScanFile = p.DataDirectory & "\ml_temp_ControlsScan.xml"
        Dim sourceScanFile = p.DataDirectory & "\ml_temp_SourceScan.xml"
        If IO.File.Exists(htmlScanFile) Then
            IO.File.Delete(htmlScanFile)
        End If
        If IO.File.Exists(controlsScanFile) Then
            IO.File.Delete(controlsScanFile)
        End If
        If IO.File.Exists(sourceScanFile) Then
            IO.File.Delete(sourceScanFile)
        End If
    End Sub

    <Extension()>
    Public Sub SaveHtmlScanResults(p As ProjectInfoEx)
        ' Same save sequence as the other caches: directory, check-out, writable, then write.
        If p.ExtensionData.HtmlResultsSet IsNot Nothing Then
            IO.Directory.CreateDirectory(p.DataDirectory)
            Dim filename = p.DataDirectory & "\ml_temp_HtmlScan.xml"
            CheckOutFile(filename)
            RemoveReadOnlyIfFileExists(filename)
            p.ExtensionData.HtmlResultsSet.WriteXml(filename)
        End If
    End Sub

    <Extension()>
    Public Sub CheckPreviousTextComment(p As ProjectInfoEx, StringID As Integer)
        ' Passes the project's translation store on to CheckPreviousTextComment2.
        CheckPreviousTextComment2(p.TranslationStore, StringID)
    End Sub


    <Extension()>
    Public Function PrefixNamespaceForNamedResources(p As ProjectInfoEx, ResourceName As String, PrefixOption As GetResource) As String
        Dim key As String = ResourceName
        ' The name is returned unchanged when no designated resource file exists or it has no
        ' namespace and class.
        If p.FormsAndControls.FocForNameResources Is Nothing Then Return ResourceName
        With p.FormsAndControls.FocForNameResources.ResourcePrefixInfo
            If String.IsNullOrEmpty(.NamespaceAndClass) Then
                key = ResourceName
                Return key
            End If
            ' Example with PrefixPart "Resources", NamespaceAndClass "MyApp.Resources" and name
            ' "Hello": ForceShort gives "Resources.Hello", ForceLong gives
            ' "MyApp.Resources.Hello", UseSetting picks one by the setting; any other option
            ' leaves the bare name.
            Select Case PrefixOption
                Case GetResource.ForceShort
                    key = .PrefixPart & "." & ResourceName
                Case GetResource.ForceLong
                    key = .NamespaceAndClass & "." & ResourceName
                Case GetResource.UseSetting
                    If GeneralSettings.FullResourceNames Then
                        key = .NamespaceAndClass & "." & ResourceName
                    Else
                        key = .PrefixPart & "." & ResourceName
                    End If
            End Select

        End With

        Return key
    End Function

    <Extension()>
    Public Function OuterTextForNamedResources(p As ProjectInfoEx, ResourceName As String) As String
        If p.WindowsStoreApp Then
            ' Windows Store apps use a lookup call with dots turned into slashes, e.g.
            ' "Form1.Title" becomes ml.GetString("Form1/Title").
            ResourceName = ResourceName.Replace("."c, "/"c)
            Return $"ml.GetString(""{ResourceName}"")"
        End If
        Return p.PrefixNamespaceForNamedResources(ResourceName, GetResource.UseSetting)
    End Function

    ''' <summary>
    ''' Returns the resource map for translated resources
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="KeyForNamedResources"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetOrCreateResMapForNamedResources(p As ProjectInfoEx, KeyForNamedResources As String) As Dictionary(Of String, ResourceString)
        Dim map As Dictionary(Of String, ResourceString) = Nothing
        ' The new map is stored before it is returned, so later calls with the same key get the
        ' same instance.
        If p.NamespaceResourceMap.ContainsKey(KeyForNamedResources) Then
            map = p.NamespaceResourceMap(KeyForNamedResources)
        Else
            map = New Dictionary(Of String, ResourceString)
            p.NamespaceResourceMap.Add(KeyForNamedResources, map)
        End If
        Return map
    End Function


End Module
