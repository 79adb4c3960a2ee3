' Gathers the per-project state in one object: the scan caches, the language collection, the
' original culture, the resx, rc and forms helpers, the grid root rows and the resource maps. The
' constructor creates only the language collection and the three helpers, all bound to the same
' project info. Every other reference field starts as Nothing, or as an empty collection, until it
' is assigned. Dispose releases the scan caches, the metadata and the languages, and resets each
' reference so that later use finds Nothing.
Imports MultiLangProjectDatabase
Imports MetaDataUtilCLR.clsKnownTypesList
Imports MultiLangProject.Extensibility
Imports MetaDataUtilCLR
Imports MultiLangCodeParser.Interface
Imports EnvDTE80
Imports WizardBase
Public Class ProjectExtensionData
    Implements IDisposable

    Public MetaData As clsMetaData = Nothing
    Public SourceResultsSet As SourceScanResultsCache = Nothing

    Public SourceResultsMaxID As Integer
    Public ControlsResultsSet As ControlsScanResultsCache = Nothing
    Public ControlsResultsMaxID As Integer

    Public HtmlResultsSet As HtmlScanResultsCache = Nothing
    Public Languages As MyCultureInfoCollection

    Public OriginalCulture As MyCultureInfo = Nothing

    Public ResXUtil As clsResXUtil


    Public RcUtil As clsRcUtil

    Public Facs As clsFormsAndControls

    Public RootNodeControls As clsLanguageGridRow = Nothing
    Public RootNodeSource As clsLanguageGridRow = Nothing
    Public RootNodeResources As clsLanguageGridRow = Nothing

    Public NamespaceResourceMap As Dictionary(Of String, Dictionary(Of String, MultiLangCommon.ResourceString)) = Nothing

    Public NSNonStringResSet As Dictionary(Of String, HashSet(Of String)) = Nothing

    Public ResourceHSymbols As SortedDictionary(Of String, Integer)
    Public StringTable As Dictionary(Of Integer, MultiLangCommon.RcStringResource)

    ''' <summary>
    ''' Each member is tested for Nothing before it is released and then cleared, so a second call
    ''' does nothing. ResXUtil, RcUtil and Facs are not released here.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        If Not SourceResultsSet Is Nothing Then SourceResultsSet.Dispose()
        SourceResultsSet = Nothing
        If Not ControlsResultsSet Is Nothing Then ControlsResultsSet.Dispose()
        ControlsResultsSet = Nothing
        If Not HtmlResultsSet Is Nothing Then HtmlResultsSet.Dispose()
        HtmlResultsSet = Nothing
        If Not MetaData Is Nothing Then
            MetaData.Dispose()
        End If
        MetaData = Nothing
        If Not Languages Is Nothing Then
            Languages.Dispose()
            Languages = Nothing
        End If
    End Sub
    Public Sub New(ByVal p As MultiLangProject.ProjectInfoEx)
        Languages = New MyCultureInfoCollection

        ResXUtil = New clsResXUtil(p)
        RcUtil = New clsRcUtil(p)
        Facs = New clsFormsAndControls(p)
    End Sub

    Public FuntionsInSourceFile As Dictionary(Of String, clsFileCodeInfo) = Nothing
    Public DuplicateTrans_CI As IList(Of Integer) ' not thread safe
    Public DuplicateTrans_CS As IList(Of Integer) ' not thread safe
    ''' <summary>
    ''' False disallows duplicate values per key, so marking the same property dirty twice for one
    ''' language stores it once.
    ''' </summary>
    Public DirtyAspCoreLanguages As New Wintellect.PowerCollections.MultiDictionary(Of String, String)(False) 'Langauage=>{properties}
    Public DeletedAspCoreResources As New Wintellect.PowerCollections.MultiDictionary(Of String, String)(False) ' not thread safe; a place to add resource names needing the resx file removed
    Public SuppportModeInClass As New Dictionary(Of String, MultiLangCommon.enumSourceCodeSupport)
    ''' <summary>
    ''' False disallows duplicates, so adding the same row twice under one ID indexes it once, while
    ''' different rows can share an ID.
    ''' </summary>
    Public StringIDIndex As New Wintellect.PowerCollections.MultiDictionary(Of Integer, clsLanguageGridRow)(False) ' indexes a set of clsLanguageGridRow by StrudID
    Public OldStyleXamlLocalization As Boolean = False ' when true, work with ADODB connected records (only enables <UID>.Text), otherwise <UID>_Text

End Class
