' Builds and maintains an in-memory map from resource namespace to a dictionary of resource name
' to string, which this class uses to look up and add named resources. CreateNamespaceResourceMap
' rebuilds mNSResMap from the global resource .resx files, adds strings from the translation store
' for recorded properties that a file lacks, and for Windows Store apps also reads
' Strings\<original language>\Resources.resw under the key ":strings". GetOrFabricateResourceName
' finds or invents a name for a string ID and passes it to CommonStuffNamedResources, which stores
' the entry, registers the property, flags affected languages and updates the resources grid.
' GetFileForNamedResources sets mNamespaceForNamedResources, the namespace
' CommonStuffNamedResources gives to the entries it creates.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports EnvDTE
Imports EnvDTE80

Partial Friend Class clsProject
    Implements System.ComponentModel.IEditableObject
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements IDisposable

    ''' <summary>
    ''' Any previous map is discarded. Each global resource is handled inside its own Try, so one
    ''' failing item is logged and the loop moves on to the next.
    ''' </summary>
    Public Async Function CreateNamespaceResourceMap() As Task
        mNSResMap = New Dictionary(Of String, Dictionary(Of String, ResourceString))
        For Each fc As clsFormOrControl In mFacs.GlobalResources
            Try
                Dim pit As EnvDTE.ProjectItem = fc.MainPit

                Dim CustomToolName As String = Nothing
                ' Reading a property the item does not have throws, and that case is treated as
                ' having no custom tool.
                Try
                    CustomToolName = CStr(pit.Properties.Item("CustomTool").Value)
                Catch ex As Exception
                    CustomToolName = Nothing
                End Try

                ' Items without a custom tool are skipped, except in web projects, where every
                ' global resource is read.
                If Not HasContent(CustomToolName) AndAlso Not mWebProject Then Continue For

                Dim Ns As String = GetResourcePrefix(pit)
                Dim rf As New ResourceFile(pit.Name, Ns)

                Dim Dic As Dictionary(Of String, ResourceString)
                ' Files that resolve to the same namespace share one dictionary, so a key already
                ' taken by an earlier file is only logged as a duplicate and the first value is
                ' kept.
                If mNSResMap.ContainsKey(Ns) Then
                    Dic = mNSResMap(Ns)
                Else
                    Dic = New Dictionary(Of String, ResourceString)
                    mNSResMap.Add(Ns, Dic)
                End If

                Dim ResxFilename As String = pit.FileNames(0)

                Log("Reading string resources from namespace {0} in file {1}", Ns, ResxFilename)
                ' BasePath is set to the .resx folder so relative file references inside it
                ' resolve against that folder rather than the working directory.
                Using rdr As New System.Resources.ResXResourceReader(ResxFilename, mTypeResolver)
                    If rdr IsNot Nothing Then
                        rdr.BasePath = System.IO.Path.GetDirectoryName(ResxFilename)
                        ' An exception part way through stops reading this file but keeps the
                        ' entries added before it.
                        Try
                            For Each DE As DictionaryEntry In rdr
                                ' Only string values are kept; images and other typed resources
                                ' are ignored.
                                If TypeOf DE.Value Is String Then
                                    If Dic.ContainsKey(DE.Key) Then
                                        Log("Duplicate resource name {0} detected in namespace {1} in file {2}", DE.Key, Ns, ResxFilename)
                                    Else
                                        Dic.Add(DE.Key, New ResourceString(rf, DE.Key, DE.Value.ToString))
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            Log("Exception reading resource file {0} {1}", ex.GetType.ToString, ex.Message)
                        End Try
                    End If
                End Using

                ' Properties recorded for this component that are missing from the file are filled
                ' from the original-language translation, so file contents take precedence.
                ' Example: the file has Title, and the recorded properties are Title and Subtitle,
                ' so only Subtitle is added from the store, and only if that translation exists.
                Dim ItemFile As clsFile = Await mFacs.Files.FindByProjectItem(pit)
                If ItemFile IsNot Nothing Then
                    For Each cp As IControlProperty In mProjectInfo.PropertiesForComponent(ItemFile.InternalName)
                        If Not Dic.ContainsKey(cp.ResourceName) Then
                            Dim X As ITranslation = mTranslationStore.TranslationForIDAndLang(cp.StringID, mOriginalIetfTag)
                            If X IsNot Nothing Then
                                Dic.Add(cp.ResourceName, New ResourceString(rf, cp.ResourceName, X.Text))
                            End If
                        End If
                    Next cp
                End If
            Catch ex As Exception
                Log("Exception in CreateNamespaceResourceMap() {0} {1}", ex.GetType.ToString, ex.Message)
            End Try
        Next fc

        ' The .resw is located by walking Strings, then the original language tag folder, then
        ' Resources.resw, one level at a time, case-insensitively, taking the first match at each
        ' level; if any level is missing, nothing is read.
        If mWindowsStoreApp Then
            Dim StringsDirectory As EnvDTE.ProjectItem = Nothing
            For Each PI As EnvDTE.ProjectItem In mProj.ProjectItems
                If PI.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                        String.Compare(PI.Name, "Strings", True) = 0 Then
                    StringsDirectory = PI
                    Exit For
                End If
            Next PI
            Dim LangFolder As EnvDTE.ProjectItem = Nothing
            If StringsDirectory IsNot Nothing Then
                For Each PI As EnvDTE.ProjectItem In StringsDirectory.ProjectItems
                    If PI.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso
                            String.Compare(PI.Name, mOriginalIetfTag, True) = 0 Then
                        LangFolder = PI
                        Exit For
                    End If
                Next PI
            End If
            Dim ResxProjectItem As EnvDTE.ProjectItem = Nothing
            If LangFolder IsNot Nothing Then
                For Each PI As EnvDTE.ProjectItem In LangFolder.ProjectItems
                    If PI.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile AndAlso
                            String.Compare(PI.Name, "Resources.resw", True) = 0 Then
                        ResxProjectItem = PI
                        Exit For
                    End If
                Next PI
            End If
            If ResxProjectItem IsNot Nothing Then
                Dim MsDic As New Dictionary(Of String, ResourceString)
                ' Dictionary.Add throws if this key is already present in the map.
                mNSResMap.Add(":strings", MsDic)
                Dim rf As New ResourceFile(ResxProjectItem.Name, ":strings")
                Dim ResxFilename As String = ResxProjectItem.FileNames(0)
                Log("Reading string resources from {0}", ResxFilename)
                ' The .resw is read with the same reader and the same rules as the .resx files
                ' above: strings only, first key wins, and read errors are logged.
                Using rdr As New System.Resources.ResXResourceReader(ResxFilename, mTypeResolver)
                    If rdr IsNot Nothing Then
                        rdr.BasePath = System.IO.Path.GetDirectoryName(ResxFilename)
                        Try
                            For Each DE As DictionaryEntry In rdr
                                If TypeOf DE.Value Is String Then
                                    If MsDic.ContainsKey(DE.Key) Then
                                        Log("Duplicate resource name {0} detected in namespace {1} in file {2}", DE.Key, ":strings", ResxFilename)
                                    Else
                                        MsDic.Add(DE.Key, New ResourceString(rf, DE.Key, DE.Value.ToString))
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            Log("Exception reading resource file {0} {1}", ex.GetType.ToString, ex.Message)
                        End Try
                    End If
                End Using
            End If
        End If
    End Function

    ''' <summary>
    ''' The first recorded property of mFileForNamedResources with this string ID supplies the name.
    ''' Only when none is found, or its name is empty, is a new name fabricated from the text,
    ''' unique against both those properties and the named-resources dictionary. The entry is always
    ''' stored with renaming allowed.
    ''' </summary>
    Public Async Function GetOrFabricateResourceName(StringID As Integer, Text As String) As Task(Of String)
        Dim FileNameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(mFileForNamedResources)
        Dim ResourceName As String = Nothing
        Dim PropertiesForNamedResources As Collections.Generic.ICollection(Of IControlProperty) = mProjectInfo.PropertiesForComponent(mFileForNamedResources)
        For Each cp As IControlProperty In PropertiesForNamedResources
            If cp.StringID = StringID Then
                ResourceName = cp.ResourceName
                Exit For
            End If
        Next cp
        If String.IsNullOrEmpty(ResourceName) Then
            Dim Dic As Dictionary(Of String, ResourceString) = GetOrCreateResMapForNamedResources()
            ResourceName = FabricateUniqueResourceName(Text, PropertiesForNamedResources, FileNameWithoutExtension, Dic)
            Log("Resource name {0}", ResourceName)
        End If
        Await CommonStuffNamedResources(StringID, Text, ResourceName, True)
        Return ResourceName
    End Function

    ''' <summary>
    ''' Storing under an existing name replaces its text, so repeated calls with the same name leave
    ''' one entry holding the latest text.
    ''' </summary>
    Public Async Function CommonStuffNamedResources(StringID As Integer, Text As String, ResourceName As String, CanBeRenamed As Boolean) As Task
        Dim Dic As Dictionary(Of String, ResourceString) = GetOrCreateResMapForNamedResources()
        Dim rf As New ResourceFile(mFileForNamedResources, mNamespaceForNamedResources)
        If Dic.ContainsKey(ResourceName) Then
            Dic(ResourceName) = New ResourceString(rf, ResourceName, Text)
        Else
            Dic.Add(ResourceName, New ResourceString(rf, ResourceName, Text))
        End If

        ' The resource name is passed as both name arguments and tied to the existing string ID.
        AddPropertyWithExistingStringId(Me, mFileForNamedResources, ResourceName, ResourceName, StringID)

        Dim ProjectInfoFoc As clsFormOrControl = Await GetFocForNamedResources()
        If ProjectInfoFoc IsNot Nothing Then
            ' Each language that already has a translation for this ID is flagged dirty on the
            ' named-resources component.
            For Each st As ITranslation In mTranslationStore.TranslationsForID(StringID)
                ProjectInfoFoc.SetDirtyLanguage(st.IetfTag)
            Next st
        End If

        ' Without that component there is no grid node to update, so only the dictionary and
        ' property changes take effect.
        If ProjectInfoFoc Is Nothing Then Return
        Dim OuterLanguageGridRow As clsLanguageGridRow = FindOrCreateComponentNodeInNodes(Me, mRootNodeResources.Nodes, ProjectInfoFoc.RelativePath, ProjectInfoFoc)
        ' An existing row for this name under the component node is reused; otherwise a simple
        ' property row is created and attached.
        Dim ResourceNameLanguageGridRow As clsLanguageGridRow = FindNodeWithFullNameRecursive(OuterLanguageGridRow.Nodes, ResourceName)
        If ResourceNameLanguageGridRow Is Nothing Then
            ResourceNameLanguageGridRow = New clsLanguageGridRow(enumNodeType.ntSimpleProperty, Me, ResourceName, FileForNamedResources, OuterLanguageGridRow.File, Nothing)
            OuterLanguageGridRow.Nodes.Add(ResourceNameLanguageGridRow)
        End If
        ' These fields are reset on both new and reused rows, so a previously hidden row becomes
        ' visible again with the current text and ID.
        ResourceNameLanguageGridRow.OriginalText = Text
        ResourceNameLanguageGridRow.StringId = StringID
        ResourceNameLanguageGridRow.IsHidden = False
        ResourceNameLanguageGridRow.FullName = ResourceName
        Dim ResourceNodeType As enumNodeType = enumNodeType.ntSimpleProperty
        ' Node types are flags: renamable rows carry ntSimpleProperty Or ntCanBeRenamed, while
        ' others carry ntSimpleProperty alone, clearing any earlier renamable flag.
        If CanBeRenamed Then ResourceNodeType = enumNodeType.ntSimpleProperty Or enumNodeType.ntCanBeRenamed
        ResourceNameLanguageGridRow.NodeType = ResourceNodeType
        ' Marks the row for repainting so the grid shows the updated values.
        ResourceNameLanguageGridRow.InvalidateRow()
    End Function

    Private Async Function GetFileForNamedResources() As Task
        ' The bare name is tried first, then under My Project for Visual Basic or Properties for
        ' C#. Other languages get only the bare lookup, and if no file is found the namespace
        ' keeps its previous value.
        Dim cf As clsFile = Await mFacs.Files.FindByInternalName(mFileForNamedResources)
        If cf Is Nothing Then
            Select Case mProgrammingLanguage
                Case MultiLangCommon.enumProgrammingLanguage.VBasic
                    cf = Await mFacs.Files.FindByInternalName("My Project\" & mFileForNamedResources)
                Case MultiLangCommon.enumProgrammingLanguage.CSharp
                    cf = Await mFacs.Files.FindByInternalName("Properties\" & mFileForNamedResources)
            End Select
        End If
        If cf IsNot Nothing Then mNamespaceForNamedResources = GetResourcePrefix(cf.Pit)
    End Function
End Class
