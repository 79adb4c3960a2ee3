' Builds, for one project, a map from each resource namespace to its string resources, so that
' named resources can be looked up and given new names without clashing with existing ones.
' CreateNamespaceResourceMapAsync fills this map from each global resource .resx file and its
' satellite translation files, plus, for Windows Store apps, a Strings/<language>/Resources.resw
' file. Keys whose values are not strings go into a separate set for each namespace. The two
' named-resource functions gather every name already known from component properties, the
' named-resources map and that non-string set, make the chosen name unique against them, and hand
' it to CommonStuffNamedResourcesAsync.
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell
Imports VSLangProj
Imports VSLangProj80
Imports System.Resources.ResXResourceReader
Imports System.Windows.Forms
Imports EnvDTE80
Imports EnvDTE
Imports System.Collections.Generic
Imports MultiLangCommon
Imports MultiLangCommon.ResourceNameUtil
Imports MultiLangDteUtil
Imports MultiLangBase
Imports MultiLangProject.Translation
Imports MultiLangProjectDatabase
Imports MultiLangProject
Imports MultiLangCommon.ResourceChange
Imports MultiLangProject.ProjectInfoEx
Imports System.Threading.Tasks
Imports System.Threading.Tasks.Task
Imports MultiLangDteUtil.Classes
Imports MultiLangBase.StringUtilities
Imports MultiLangCommon.ResourceCommentsDb

Partial Public Module ProjectInfoExtensions

#Region "Read string resources"

    ''' <summary>
    ''' Create NamespaceResourceMap for this project using currently loaded project info.
    ''' </summary>
    <Extension()>
    Public Async Function CreateNamespaceResourceMapAsync(ByVal p As ProjectInfoEx) As Task
        ' Awaiting an already completed task continues at once, so everything below runs
        ' synchronously on the caller's thread.
        Await Task.CompletedTask
        ' Both maps are replaced on every call, so a rebuild starts from nothing and drops
        ' resources read by earlier calls.
        ExtensionData(p).NamespaceResourceMap = New Dictionary(Of String, Dictionary(Of String, ResourceString))
        ExtensionData(p).NSNonStringResSet = New Dictionary(Of String, HashSet(Of String))

        'Global resources
        For Each fc As clsFormOrControl In p.FormsAndControls.GlobalResources
            ' Each global resource has its own handler, so a failure on one item is logged and the
            ' loop moves on to the next.
            Try
                Dim pit As ProjectItem = fc.MainPit

                Dim customTool As String = Nothing
                ' Reading the CustomTool property can throw for items that lack it, and that case
                ' is treated the same as having no custom tool.
                Try
                    customTool = CStr(pit.Properties.Item("CustomTool").Value)
                Catch ex As Exception
                    customTool = Nothing
                End Try

                ' Only .resx items with a custom tool are read, except in web projects, where
                ' every global resource is read.
                If customTool.HasContent OrElse
                        p.WebProject Then 'no test for resource
                    ' Items that share the same namespace and class share one dictionary and one
                    ' non-string set, so their entries merge under a single key.
                    Dim ns As String = fc.ResourcePrefixInfo.NamespaceAndClass
                    Dim resFile As New ResourceFile(pit.Name, ns)
                    'Create or get the dictionary for this namespace
                    Dim nsResources As Dictionary(Of String, ResourceString)
                    If NamespaceResourceMap(p).ContainsKey(ns) Then
                        nsResources = NamespaceResourceMap(p)(ns)
                    Else
                        nsResources = New Dictionary(Of String, ResourceString)
                        NamespaceResourceMap(p).Add(ns, nsResources)
                    End If
                    ' Get or create the set of non-string resources for the namespace
                    Dim nSHSet As HashSet(Of String)
                    If ExtensionData(p).NSNonStringResSet.ContainsKey(ns) Then
                        nSHSet = ExtensionData(p).NSNonStringResSet(ns)
                    Else
                        nSHSet = New HashSet(Of String)
                        ExtensionData(p).NSNonStringResSet.Add(ns, nSHSet)
                    End If

                    'Read .resx file
                    Dim resxFName As String = pit.FileNames(0)
                    Log("Reading string resources from namespace {0} in file {1}", ns, resxFName)
                    ' The project's type resolver lets the reader resolve the types of non-string
                    ' entries while it enumerates the file.
                    Using resReader As New ResXResourceReader(resxFName, p.TypeResolver)
                        Try
                            If resReader IsNot Nothing Then
                                ' Setting BasePath makes relative file references inside the .resx
                                ' resolve against the folder of the .resx file rather than the
                                ' process's current directory.
                                resReader.BasePath = Path.GetDirectoryName(resxFName)
                                For Each reselem As DictionaryEntry In resReader
                                    If TypeOf (reselem.Value) Is String Then
                                        ' The first occurrence of a name wins, including one read
                                        ' from an earlier item in the same namespace, and later
                                        ' duplicates are only logged.
                                        If nsResources.ContainsKey(CStr(reselem.Key)) Then
                                            Log("Duplicate resource name {0} detected in namespace {1} in file {2}", reselem.Key, ns, resxFName)
                                        Else
                                            'Add string resource to dictionary
                                            nsResources.Add(CStr(reselem.Key),
                                                                New ResourceString(resFile, CStr(reselem.Key), reselem.Value.ToString()))
                                        End If
                                    Else
                                        ' Names of non-string entries such as images are kept so
                                        ' that fabricated names can avoid them later.
                                        nSHSet.Add(CStr(reselem.Key))
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' A read error stops this file partway, but the entries already added
                            ' stay in the dictionary.
                            Log("Exception reading resource file {0} {1}", ex.GetType.ToString, ex.Message)
                        End Try
                    End Using

                    'Global resource component
                    Dim fi As clsFile = fc.MainFile
                    ' Properties recorded for the component in project info add names the .resx
                    ' did not contain, with their text taken from the translation store in the
                    ' original language.
                    If fi IsNot Nothing Then
                        Dim resEnum As ICollection(Of IControlProperty) = p.ProjectInfo.PropertiesForComponent(fi.InternalName)
                        For Each prop As IControlProperty In resEnum
                            If Not nsResources.ContainsKey(prop.ResourceName) Then
                                Dim t As ITranslation = p.TranslationStore.TranslationForIDAndLang(prop.StringID, p.OriginalIetfTag)
                                ' A property with no original-language translation is skipped, so
                                ' it does not appear in the map.
                                If t IsNot Nothing Then _
                                    nsResources.Add(prop.ResourceName, New ResourceString(resFile, prop.ResourceName, t.Text))
                            End If
                        Next
                    End If

                    'Translations of this resx file:
                    Dim resFileDirPath As String = Path.GetDirectoryName(resxFName)
                    Dim resxFNameNoExt As String = Path.GetFileNameWithoutExtension(resxFName)
                    ' Satellite files sit next to the neutral file: for Resources.resx the pattern
                    ' Resources.*.resx matches files such as Resources.de-DE.resx.
                    Dim translationFiles() As String = Directory.GetFiles(resFileDirPath, String.Format("{0}.*.resx", resxFNameNoExt))
                    For Each translationFileName As String In translationFiles
                        Dim translationFName As String = Path.GetFileName(translationFileName)
                        ' The tag lies between the base name's dot and ".resx". For base
                        ' "Resources" (length 9) and "Resources.de-DE.resx" (length 20), it starts
                        ' at 10 with length 20-9-6=5, giving "de-DE", where 6 counts that dot plus
                        ' the five characters of ".resx".
                        Dim translationIetfTag As String = translationFName.Substring(resxFNameNoExt.Length + 1, translationFName.Length - resxFNameNoExt.Length - 6)
                        ' A satellite file in the original language is skipped because the neutral
                        ' .resx already supplies those texts.
                        If translationIetfTag <> p.OriginalIetfTag Then
                            Using resReaderT As New ResXResourceReader(translationFileName, p.TypeResolver)
                                Try
                                    If resReaderT IsNot Nothing Then
                                        resReaderT.BasePath = resFileDirPath
                                        For Each reselem As DictionaryEntry In resReaderT
                                            ' Only keys already present in the neutral map receive
                                            ' translations. Extra keys and non-string values in a
                                            ' satellite file are ignored.
                                            If TypeOf (reselem.Value) Is String AndAlso nsResources.ContainsKey(CStr(reselem.Key)) Then
                                                Dim rs As ResourceString = nsResources(CStr(reselem.Key))
                                                ' If two files produce the same tag, the one read
                                                ' later overwrites the earlier translation.
                                                If rs.Translations.ContainsKey(translationIetfTag) Then
                                                    rs.Translations(translationIetfTag) = reselem.Value.ToString
                                                Else
                                                    rs.Translations.Add(translationIetfTag, reselem.Value.ToString())
                                                End If
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception
                                    Log("Exception reading resource file {0} {1}", ex.GetType.ToString, ex.Message)
                                End Try
                            End Using
                        End If
                    Next
                End If

            Catch ex As Exception
                Log("Exception in CreateNamespaceResourceMap() {0} {1}", ex.GetType.ToString, ex.Message)
            End Try
        Next

        ' Only top-level folders are searched. Names are compared case-insensitively, and the
        ' first match is used.
        If p.WindowsStoreApp Then
            ' Search for the Strings folder
            Dim stringsFolder As ProjectItem = Nothing
            For Each pit As ProjectItem In p.Project.ProjectItems
                If pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                        (String.Compare(pit.Name, "Strings", ignoreCase:=True) = 0) Then
                    stringsFolder = pit
                    Exit For
                End If
            Next
            ' Get the strings/<language> folder
            Dim stringsLangFolder As ProjectItem = Nothing
            If stringsFolder IsNot Nothing Then
                For Each pit As ProjectItem In stringsFolder.ProjectItems
                    If pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                        (String.Compare(pit.Name, p.OriginalIetfTag, ignoreCase:=True) = 0) Then
                        stringsLangFolder = pit
                        Exit For
                    End If
                Next
            End If
            Dim resourcesResw As ProjectItem = Nothing
            If stringsLangFolder IsNot Nothing Then
                ' We have strings/<language>. Look for Resources.resw
                For Each pit As ProjectItem In stringsLangFolder.ProjectItems
                    If pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile AndAlso
                        (String.Compare(pit.Name, "Resources.resw", ignoreCase:=True) = 0) Then
                        resourcesResw = pit
                        Exit For
                    End If
                Next
            End If
            ' If any of the folder, language folder or file is missing, no ":strings" entry is
            ' added.
            If resourcesResw IsNot Nothing Then
                'Resources.resw exists
                Dim nsResources As New Dictionary(Of String, ResourceString)
                ' The fixed key ":strings" groups all .resw strings under one pseudo-namespace.
                NamespaceResourceMap(p).Add(":strings", nsResources)
                Dim resFile As New ResourceFile(resourcesResw.Name, ":strings")
                Dim resPath As String = resourcesResw.FileNames(0)
                Log("Reading string resources from {0}", resPath)
                Using resReader As New ResXResourceReader(resPath, p.TypeResolver)
                    Try
                        If resReader IsNot Nothing Then
                            resReader.BasePath = Path.GetDirectoryName(resPath)
                            For Each reselem As DictionaryEntry In resReader
                                ' Unlike the .resx path, non-string entries here are not recorded
                                ' in the non-string set.
                                If TypeOf (reselem.Value) Is String Then
                                    If nsResources.ContainsKey(CStr(reselem.Key)) Then
                                        Log("Duplicate resource name {0} detected in namespace {1} in file {2}", reselem.Key, ":strings", resPath)
                                    Else
                                        nsResources.Add(CStr(reselem.Key), New ResourceString(resFile, CStr(reselem.Key), reselem.Value.ToString()))
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        ' As with the .resx files, a read error keeps whatever entries were added
                        ' before it.
                        Log("Exception reading resource file {0} {1}", ex.GetType.ToString, ex.Message)
                    End Try
                End Using
            End If
        End If
    End Function

#End Region

#Region "Named resources Util"

    ''' <summary>
    ''' Get or fabricate resource name
    ''' </summary>
    <Extension()>
    Public Async Function GetOrFabricateResourceNameAsync(ByVal p As ProjectInfoEx,
                                                       ByVal StringID As Integer,
                                                       ByVal Text As String,
                                                       Optional ByVal Prefix As String = Nothing) As Task(Of String)
        ' Get existing resource name if available
        Dim ResourceName As String = Nothing
        ' Names already assigned in the named-resources file are looked up first, so a string ID
        ' keeps its existing name.
        Dim resEnum As ICollection(Of IControlProperty) = p.ProjectInfo.PropertiesForComponent(p.FileForNamedResources)
        ' If several properties share the string ID, the first one found supplies the name.
        Dim fo As IControlProperty = resEnum.FirstOrDefault(Function(x) x.StringID = StringID)
        If fo IsNot Nothing Then
            ResourceName = fo.ResourceName
        End If
        ' A new name is made both when no property matches and when the matching property has an
        ' empty name.
        If String.IsNullOrEmpty(ResourceName) Then
            ' Create an internal resource name
            Dim NSResMap As Dictionary(Of String, ResourceString) = GetOrCreateResMapForNamedResources(p)
            Dim nonStringResSet As HashSet(Of String) = GetOrCreateNonStringResSetForNamedResources(p)
            '  Create a list of Resource IDs present in the resource file
            Dim hs As HashSet(Of String) = (From prop In resEnum Select name = prop.ResourceName).ToHashSet()
            hs.UnionWith(NSResMap.Keys)
            hs.UnionWith(nonStringResSet)
            ' A base name is derived from the text and optional prefix, then passed through
            ' CheckUniqueResourceName against the taken set, so the returned name may differ from
            ' the base.
            ResourceName = FabricateNonUniqueResourceName(Text, Prefix)
            ResourceName = CheckUniqueResourceName(ResourceName, hs)
            Log("Resource name {0}", ResourceName)
        End If
        ' The chosen name, whether reused or new, is always passed on with the string ID and text
        ' before it is returned.
        Await p.CommonStuffNamedResourcesAsync(StringID, Text, ResourceName, True)
        Return ResourceName
    End Function

    ''' <summary>
    ''' Import resource name async
    ''' </summary>
    <Extension()>
    Public Async Function ImportResourceNameAsync(ByVal p As ProjectInfoEx,
                                               ByVal StringID As Integer,
                                               ByVal Text As String,
                                               ByVal ResourceName As String) As Task(Of String)
        ' Unlike GetOrFabricateResourceNameAsync, there is no lookup of an existing name for this
        ' string ID. The caller's name always goes through the uniqueness check.
        Dim resEnum As ICollection(Of IControlProperty) = p.ProjectInfo.PropertiesForComponent(p.FileForNamedResources)
        ' Create an internal resource name
        Dim NSResMap As Dictionary(Of String, ResourceString) = GetOrCreateResMapForNamedResources(p)
        Dim nonStringResSet As HashSet(Of String) = GetOrCreateNonStringResSetForNamedResources(p)
        '  Create a list of Resource IDs present in the resource file
        Dim hs As HashSet(Of String) = (From prop In resEnum Select name = prop.ResourceName).ToHashSet()
        hs.UnionWith(NSResMap.Keys)
        hs.UnionWith(nonStringResSet)
        ResourceName = CheckUniqueResourceName(ResourceName, hs)
        Log("Resource name {0}", ResourceName)
        ' The result of the uniqueness check, not the original argument, is what gets passed on
        ' and returned.
        Await p.CommonStuffNamedResourcesAsync(StringID, Text, ResourceName, True)
        Return ResourceName
    End Function

#End Region
End Module
