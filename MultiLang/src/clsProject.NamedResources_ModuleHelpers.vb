' Helpers on the project wrapper that manage named resources and support modules inside a Visual
' Studio project. They build the text that code uses to reach a resource: a namespace-qualified
' name, a short prefix, or an ml.GetString call for Windows Store apps. They also create a .resx
' file and grid nodes for each localizer class, remove those nodes once nothing refers to them,
' and find resource names that clash neither with component properties nor with the resource map
' kept for each namespace. Other members add or remove MlString and WPF helper files from
' templates chosen by project kind, load and free metadata, flag duplicate original-language
' texts, keep the string-ID index in step with the grid nodes, and locate older data-store files
' by suffix.
Imports MultiLangCodeParser
Imports System.IO
Imports System.Globalization
Imports System.Collections.Generic

Imports EnvDTE80
Imports System.Security.Permissions
Imports System.Text.RegularExpressions

Imports MultiLangCommon
Imports MultiLangCommon.enumProgrammingLanguage
Imports Wintellect.PowerCollections
Imports Microsoft.VisualStudio.Shell.Interop
Imports EnvDTE

Imports System.ComponentModel
Imports TreeGridViewVirtual


Partial Friend Class clsProject
    Implements ComponentModel.IEditableObject
    Implements ComponentModel.INotifyPropertyChanged
    Implements IDisposable

    ''' <summary>
    ''' Returns the name unchanged when no namespace is set. The short prefix is used only when the
    ''' caller asks for it and a using/imports clause for named resources is configured. With
    ''' namespace "N", prefix "P" and name "Res", the short form gives "P.Res" and the long form
    ''' gives "N.Res".
    ''' </summary>
    Public Function PrefixNamespaceForNamedResources(ByVal ResourceName As String, Optional ByVal ShortPrefix As Boolean = False)
        If String.IsNullOrEmpty(mNamespaceForNamedResources) Then
            Return ResourceName
        ElseIf ShortPrefix AndAlso HasContent(mUsingForNamedResources) Then
            Return mPrefixForNamedResources & "." & ResourceName
        Else
            Return mNamespaceForNamedResources & "." & ResourceName
        End If
    End Function
    ''' <summary>
    ''' For Windows Store apps, dots in the name become slashes inside a GetString call, so
    ''' "Form1.Title" yields ml.GetString("Form1/Title"). Every other project gets the
    ''' short-prefixed name.
    ''' </summary>
    Public Function OuterTextForNamedResources(ByVal ResourceName As String)
        If mWindowsStoreApp Then
            ResourceName = ResourceName.Replace("."c, "/"c)
            Return String.Format("ml.GetString(""{0}"")", ResourceName)
        Else
            Return PrefixNamespaceForNamedResources(ResourceName, True)
        End If
    End Function
    ''' <summary>
    ''' First stores the property under the given existing string ID. Then it finds the component
    ''' node whose ClassName matches, creating the .resx file, project item, clsFile and node when
    ''' none exists. Last, it creates or refreshes the child node named Text.
    ''' </summary>
    Public Sub SimilarStuffLocalizerResources(ByVal StringID As Integer, ByVal ClassName As String, ByVal Text As String)
        modDbUtil.AddPropertyWithExistingStringId(Me, ClassName, Text, Text, StringID)
        Dim CompNode = DirectCast(mRootNodeResources.Nodes.FirstOrDefault(Function(Node As clsLanguageGridRow) Node.ClassName = ClassName), clsLanguageGridRow)
        If CompNode Is Nothing Then
            Dim CompName = ClassName
            Const ResF As String = ".resx"
            Dim StartPath = Path.Combine(mBaseDirectory, mAspNetCoreResourceDirectory)
            Const Dt As String = "."
            Dim Prefix = RootNamespace & Dt
            ' The root namespace is stripped before the name becomes a path, so with root
            ' namespace "App" the class "App.Pages.Index" becomes "Pages.Index".
            If CompName.StartsWith(Prefix, StringComparison.CurrentCulture) Then
                CompName = CompName.Substring(Prefix.Length)
            End If
            Dim FullFN = Path.Combine(StartPath, CompName) & ResF
            ' Each remaining dot becomes a directory separator, so "Pages.Index" maps to
            ' Pages\Index.resx under the resource directory.
            Dim InternalName = Path.Combine(StartPath, CompName.Replace(Dt, Path.DirectorySeparatorChar)) & ResF
            ' The resource writer opens a file in this folder, so any missing subfolders derived
            ' from the class name are created first.
            Directory.CreateDirectory(Path.GetDirectoryName(InternalName))
            Using Writer = New System.Resources.ResXResourceWriter(InternalName)
                ' Generate writes the resx header, so the file is a valid empty resource file
                ' before it is added to the project.
                Writer.Generate()
                Writer.Close()
            End Using
            Dim NewResProjItem = Me.mResXUtil.AddResxFileToProject(Me.mProj.ProjectItems, InternalName)
            Dim NewFile = New clsFile(Me, NewResProjItem)
            Me.mFacs.Files.Add(NewFile)
            Dim ModName = NewFile.InternalName
            CompNode = New clsLanguageGridRow(enumNodeType.ntComponent, Me, ModName, ModName, NewFile, Nothing)
            CompNode.ImageIndex = modResources.iResourceFile
            ' The node's display name is the file's internal name, so ClassName is set here for
            ' the lookup above to find this node on later calls.
            CompNode.ClassName = ClassName
            InsertNodeAlphabetically(Me.mRootNodeResources.Nodes, CompNode)
            Me.Dirty = True
        End If
        ' An existing resource node is searched for recursively by its full name, so calling again
        ' with the same Text reuses that node and adds no duplicate.
        Dim ResNode = FindNodeWithFullNameRecursive(CompNode.Nodes, Text)
        If ResNode Is Nothing Then
            ResNode = New clsLanguageGridRow(enumNodeType.ntNamedResourceRequired, Me, Text, ClassName, CompNode.File, Nothing)
            CompNode.Nodes.Add(ResNode)
        End If
        ' A node that is reused is reset in the same way as a new one: it is shown again, given
        ' the new string ID, and forced back to the required named-resource type.
        ResNode.OriginalText = Text
        ResNode.StringId = StringID
        ResNode.IsHidden = False
        ResNode.FullName = Text
        ResNode.NodeType = enumNodeType.ntNamedResourceRequired
        ResNode.InvalidateRow()
    End Sub
    ''' <summary>
    ''' Acts only when no node under the resource root still refers to this class and resource pair.
    ''' It then deletes the stored property, saves the project info, and removes the grid node. The
    ''' deletion, and the class paired with the original language, are recorded in the two AspCore
    ''' tracking collections.
    ''' </summary>
    Public Sub RemoveLocalizerResoourceIfNotUsed(ByVal ClassName As String, ByVal ResourceName As String)
        Dim FoundNodes As New List(Of clsLanguageGridRow)
        GetNodesForLocalizerResource(RootNodeResources.Nodes, FoundNodes, ClassName, ResourceName)
        If FoundNodes.Count = 0 Then
            mProjectInfo.RemoveSingleProperty(ClassName, ResourceName)
            mProjectInfo.SaveProperties()
            Dim CompNode = DirectCast(mRootNodeResources.Nodes.FirstOrDefault(Function(Node As clsLanguageGridRow) Node.ClassName = ClassName), clsLanguageGridRow)
            If CompNode IsNot Nothing Then
                Dim ResNode = FindNodeWithFullNameRecursive(CompNode.Nodes, ResourceName)
                If ResNode IsNot Nothing Then
                    CompNode.Nodes.Remove(ResNode)
                    DeletedAspCoreResources.Add(ClassName, ResourceName)
                    DirtyAspCoreLanguages.Add(ClassName, OriginalIetfTag)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps one map per namespace key and creates it on first use. Later calls for the same key
    ''' return the same dictionary instance, so entries added to it remain visible.
    ''' </summary>
    Public Function GetOrCreateResMapForNamedResources() As Dictionary(Of String, ResourceString)
        Dim ResMap As Dictionary(Of String, ResourceString) = Nothing
        Dim NSKey As String = Me.KeyForNamespaceForNamedResources
        If mNSResMap.ContainsKey(NSKey) Then
            ResMap = mNSResMap(NSKey)
        Else
            ResMap = New Dictionary(Of String, ResourceString)
            mNSResMap.Add(NSKey, ResMap)
        End If
        Return ResMap
    End Function

    ''' <summary>
    ''' Adds numeric suffixes until the name clashes with nothing. Property names are compared
    ''' without regard to case, and the map is checked with ContainsKey. If "Title" is taken, the
    ''' next tries are "Title0" and then "Title1". Each new candidate restarts the full scan,
    ''' because it may clash with a property that was already checked. The counter rises on every
    ''' clash from either source, so no suffix is tried twice.
    ''' </summary>
    Public Function FabricateUniqueResourceName(ByVal Text As String, ByVal PropertiesForComponent As ICollection(Of IControlProperty), ByVal ResourceClassName As String, ByVal ResMap As Dictionary(Of String, ResourceString)) As String
        Dim BaseResourceName As String = FabricateNonUniqueResourceName(Text, ResourceClassName)
        Dim ResourceName = BaseResourceName
        Dim Increment = 0
        Dim FoundDuplicate As Boolean
        Do
            FoundDuplicate = False
            For Each p In PropertiesForComponent
                If String.Compare(p.ResourceName, ResourceName, True) = 0 Then
                    FoundDuplicate = True
                    ResourceName = BaseResourceName & Increment.ToString
                    Increment += 1
                    Exit For
                End If
            Next
            If Not FoundDuplicate AndAlso ResMap IsNot Nothing AndAlso ResMap.ContainsKey(ResourceName) Then
                FoundDuplicate = True
                ResourceName = BaseResourceName & Increment.ToString
                Increment += 1
            End If
        Loop While FoundDuplicate
        Return ResourceName
    End Function
    ''' <summary>
    ''' The function list from the code model is built only for projects that are not managed code.
    ''' </summary>
    Public Sub GetFunctionsInSourceFiles()
        If Not mManagedCode Then
            mFuntionsInSourceFile = clsFileCodeInfo.InitFromProjectCodeModel(mProj)
        End If
    End Sub

    ''' <summary>
    ''' Compares IETF tags exactly and with case sensitivity. The CultureInfo and MyCultureInfo
    ''' overloads both end here through CultureInfo.Name.
    ''' </summary>
    Public Function IsOriginalLanguage(ByVal IetfTag As String) As Boolean
        Return mOriginalIetfTag = IetfTag
    End Function
    Public Function IsOriginalLanguage(ByVal ci As CultureInfo) As Boolean
        Return IsOriginalLanguage(ci.Name)
    End Function
    Public Function IsOriginalLanguage(ByVal mci As MyCultureInfo) As Boolean
        Return IsOriginalLanguage(mci.CultureInfo)
    End Function

    ''' <summary>
    ''' Chooses the file name and template from the project kind GUID, then from the flavour flags.
    ''' The flags are tested in this order: smart device, web application, web site, Windows Store,
    ''' and then the default. The first flag that is set wins. The added flag is passed by reference
    ''' to AddFileFromTemplate.
    ''' </summary>
    Public Sub AddMlStringModule(ByRef MlStringModuleAdded As Boolean)
        ' Kind is upper-cased so that the GUID comparison ignores case.
        Select Case mProj.Kind.ToUpper()
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
                If mSmartDeviceProject Then
                    AddFileFromTemplate("MlString.vb", AddInSettings.SD_VBMlStringTemplate, MlStringModuleAdded)
                ElseIf WebAppCommon Then
                    AddFileFromTemplate("MlString.vb", AddInSettings.WebApp_VBMlStringTemplate, MlStringModuleAdded)
                ElseIf WebSite Then
                    AddFileFromTemplate("MlString.vb", AddInSettings.Web_VBMlStringTemplate, MlStringModuleAdded)
                ElseIf mWindowsStoreApp Then
                    AddFileFromTemplate("MlString.vb", AddInSettings.WinStore_VBMlStringTemplate, MlStringModuleAdded)
                Else
                    AddFileFromTemplate("MlString.vb", AddInSettings.VBMlStringTemplate, MlStringModuleAdded)
                End If

            Case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                AddFileFromTemplate("MlString.vb", AddInSettings.SD_VBMlStringTemplate, MlStringModuleAdded)

            Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
                If mSmartDeviceProject Then
                    AddFileFromTemplate("MlString.cs", AddInSettings.SD_CSMlStringTemplate, MlStringModuleAdded)
                ElseIf WebAppCommon Then
                    AddFileFromTemplate("MlString.cs", AddInSettings.WebApp_CSMlStringTemplate, MlStringModuleAdded)
                ElseIf WebSite Then
                    AddFileFromTemplate("MlString.cs", AddInSettings.Web_CSMlStringTemplate, MlStringModuleAdded)
                ElseIf mWindowsStoreApp Then
                    AddFileFromTemplate("MlString.cs", AddInSettings.WinStore_CSMlStringTemplate, MlStringModuleAdded)
                Else
                    AddFileFromTemplate("MlString.cs", AddInSettings.CSMlStringTemplate, MlStringModuleAdded)
                End If

            Case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                AddFileFromTemplate("MlString.cs", AddInSettings.SD_CSMlStringTemplate, MlStringModuleAdded)

            ' The header is added and included only when adding the .cpp file returned OK. The
            ' managed and native cases differ only in their templates.
            Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                If mManagedCode Then
                    If AddFileFromTemplate("MlString.cpp", AddInSettings.CPPMlStringTemplate_cpp, MlStringModuleAdded) = Windows.Forms.DialogResult.OK Then
                        AddFileFromTemplate("MlString.h", AddInSettings.CPPMlStringTemplate_h, MlStringModuleAdded)
                        IncludeMlHeaderFile("MlString.h")
                    End If
                Else
                    If AddFileFromTemplate("MlString.cpp", AddInSettings.Unmanaged_MlString_cpp, MlStringModuleAdded) = Windows.Forms.DialogResult.OK Then
                        AddFileFromTemplate("MlString.h", AddInSettings.Unmanaged_MlString_h, MlStringModuleAdded)
                        IncludeMlHeaderFile("MlString.h")
                    End If
                End If

            ' Here the programming language picks the VB or C# web template. Any other language
            ' adds nothing.
            Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                Select Case mProgrammingLanguage
                    Case VisualBasic
                        AddFileFromTemplate("MlString.vb", AddInSettings.Web_VBMlStringTemplate, MlStringModuleAdded)
                    Case CSharp
                        AddFileFromTemplate("MlString.cs", AddInSettings.Web_CSMlStringTemplate, MlStringModuleAdded)

                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Returns NotFound when GetPit finds no item. Under EnvDTE, Delete removes the item and its
    ''' file from disk, while Remove only takes it out of the project.
    ''' </summary>
    Public Function RemovePitByName(BaseName As String, Delete As Boolean) As enumRemoveItemResult
        Dim RemoveItemResult As enumRemoveItemResult = enumRemoveItemResult.NotFound
        Dim PI = GetPit(BaseName)
        If PI IsNot Nothing Then
            If Delete Then
                PI.Delete()
                RemoveItemResult = enumRemoveItemResult.Deleted
            Else
                PI.Remove()
                RemoveItemResult = enumRemoveItemResult.Removed
            End If
        End If
        Return RemoveItemResult
    End Function
    ''' <summary>
    ''' Managed projects remove the single module named by MlStringModuleName. Native projects
    ''' remove both the header and the .cpp file.
    ''' </summary>
    Public Function RemoveMlStringModule(Delete As Boolean) As enumRemoveItemResult
        Dim RemoveItemResult As enumRemoveItemResult = enumRemoveItemResult.NotFound
        If ManagedCode Then
            RemoveItemResult = RemovePitByName(MlStringModuleName, Delete)
        Else
            RemoveItemResult = RemovePitByName("MlString.h", Delete)
            ' The result for MlString.cpp is reported, unless the cpp item was not found.
            Dim CppResult As enumRemoveItemResult = RemovePitByName("MlString.cpp", Delete)
            If CppResult <> enumRemoveItemResult.NotFound Then RemoveItemResult = CppResult
        End If
        Return RemoveItemResult
    End Function

    ''' <summary>
    ''' Runs only for WPF projects that use localized resources. The added flag stays local and is
    ''' not returned to the caller.
    ''' </summary>
    Public Sub AddMlWpfModule()
        Dim MlStringModuleAdded As Boolean = False
        If mWPFProject AndAlso mWPFLocalizedResources Then
            Select Case mProgrammingLanguage
                Case VisualBasic
                    AddFileFromTemplate("MLWpf.vb", AddInSettings.VBMLWpfTemplate, MlStringModuleAdded)
                Case CSharp
                    AddFileFromTemplate("MLWpf.cs", AddInSettings.CSMLWpfTemplate, MlStringModuleAdded)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Runs only for WPF projects. Languages other than VB and C# add nothing.
    ''' </summary>
    Public Sub AddLangExtensionModule(ByRef Added As Boolean)
        If mWPFProject Then
            Select Case mProgrammingLanguage
                Case VisualBasic
                    AddFileFromTemplate("MLExtension.vb", AddInSettings.VBLangExtensionTemplate, Added)
                Case CSharp
                    AddFileFromTemplate("MLExtension.cs", AddInSettings.CSLangExtensionTemplate, Added)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the ignore mark for each module name in the project info that no longer matches the
    ''' internal name of any form or control in mFacs.
    ''' </summary>
    Public Sub CleanUpIgnoredModules()
        If mProjectInfo IsNot Nothing Then
            Dim ColIgnoredModules = mProjectInfo.IgnoredModules()
            Dim ModuleNames As New List(Of String)
            For Each MOF As clsFormOrControl In mFacs
                ModuleNames.Add(MOF.InternalName)
            Next
            For Each IgnoredName As String In ColIgnoredModules
                If Not ModuleNames.Contains(IgnoredName) Then
                    mProjectInfo.IgnoreModule(IgnoredName, False)
                End If
            Next
        End If
    End Sub

    ' Manage metadata for the project.
    Public Sub LoadMetaData()
        ' Any earlier metadata is disposed first, so replacing it does not leave the old instance
        ' undisposed.
        FreeMetaData()
        ' A shared Windows Store project reads its metadata from the project that refers to it,
        ' when that project is known.
        If mWindowsStoreSharedPrj AndAlso mSharedProjectReferrer IsNot Nothing Then
            mMetaData = New clsMetaData(mSharedProjectReferrer, mWindowsStoreApp)
        Else
            mMetaData = New clsMetaData(mProj, mWindowsStoreApp)
        End If
    End Sub
    ''' <summary>
    ''' Setting the field to Nothing makes a second call do nothing.
    ''' </summary>
    Public Sub FreeMetaData()
        If mMetaData IsNot Nothing Then
            mMetaData.Dispose()
            mMetaData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Groups the original-language translations by upper-cased text and by exact text. The IDs of
    ''' every translation whose text occurs more than once are collected, and each enabled node is
    ''' flagged by its StringId. "Save" and "SAVE" are both flagged case-insensitive but not
    ''' case-sensitive. Two copies of "Save" are flagged both ways.
    ''' </summary>
    Public Sub CheckForInconsistentCase()
        Dim colTrans = mTranslationStore.TranslationsForLang(mOriginalIetfTag, ITranslationStore.SortTranslations.stNone)
        Dim ColDupUC = From Translation In colTrans
                       Group By UCText = Translation.Text.ToUpper Into GroupTrans = Group
                       Where GroupTrans.Count > 1
                       Select UCText
        Dim ColDupTrans = From Translation In colTrans
                          Group By Text = Translation.Text Into GroupTrans = Group
                          Where GroupTrans.Count > 1
                          Select Text
        Dim FindDupCI = From Translation In colTrans
                        Join Text In ColDupUC
                        On Translation.Text.ToUpper Equals Text
                        Select Translation.ID
        Dim FindDupCS = From Translation In colTrans
                        Join Text In ColDupTrans
                        On Translation.Text Equals Text
                        Select Translation.ID
        mDuplicateTrans_CI = New List(Of Integer)(FindDupCI)
        mDuplicateTrans_CS = New List(Of Integer)(FindDupCS)
        ' Each node checks both ID lists, covering every enabled node in all grids of this
        ' project.
        For Each Node In GetEnabledNodesForProjectAllGrids(Me)
            Node.TextIsDuplicate_CI = mDuplicateTrans_CI.Contains(Node.StringId)
            Node.TextIsDuplicate_CS = mDuplicateTrans_CS.Contains(Node.StringId)
        Next
    End Sub

    ''' <summary>
    ''' Checks whether the correct Using or Imports clause exists in the file
    ''' </summary>
    ''' <returns>Imports statement line number</returns>
    Public Function CheckForUsingResourceNamespace(cf As clsFile) As Integer
        ' Returns 0 when no using/imports clause is configured for named resources, and the file
        ' is not opened.
        Dim ImportsLineNbr As Integer = 0
        If HasContent(mUsingForNamedResources) Then
            Using ViewWrapper As New TextViewWrapper(cf.Pit, False)
                ImportsLineNbr = CheckForUsingNamespace(ViewWrapper, mUsingForNamedResources, Me, cf.ProgLang)
                ' The view is saved conditionally after the check and before the wrapper is
                ' disposed.
                ViewWrapper.SaveConditional()
            End Using

        End If
        Return ImportsLineNbr
    End Function

    Public Function CheckForLocalizerObject(cf As clsFile, ClassName As String, ViewWrapper As TextViewWrapper, ByRef VariableName As String) As Integer
        Dim ML As Integer = 0
        ' Finds ClassName among the file's code elements and returns the result of
        ' CheckForLocalizerVariable, passing VariableName through by reference.
        ML = CheckForLocalizerVariable(FindSpecificClass(cf.Pit.FileCodeModel.CodeElements, ClassName, 0), Me, ViewWrapper, VariableName)
        Return ML
    End Function

    ''' <summary>
    ''' Add to the IndexStringID object
    ''' </summary>
    Public Sub AddToStringIDIndex(Node As clsLanguageGridRow, OldID As Integer)
        ' -1 means no string ID. The old entry is removed before the current ID is added, so a
        ' node whose ID changes is not left under its former key.
        If OldID <> -1 Then
            mStringIDIndex.Remove(OldID, Node)
        End If
        Dim Key = Node.StringId
        If Key <> -1 Then
            mStringIDIndex.Add(Key, Node)
        End If
    End Sub
    Public Sub RemoveNodesFromStringIDIndex(Nodes As TreeGridNodeCollection)
        If Nodes IsNot Nothing Then
            For Each Node As clsLanguageGridRow In Nodes
                RemoveNodeFromStringIDIndex(Node)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Recurses into the children first, so the node's whole subtree is removed from the index.
    ''' </summary>
    Public Sub RemoveNodeFromStringIDIndex(Node As clsLanguageGridRow)
        If Node.HasChildren Then
            RemoveNodesFromStringIDIndex(Node.Nodes)
        End If
        Dim Key = Node.StringId
        If Key <> -1 Then
            mStringIDIndex.Remove(Key, Node)
        End If
    End Sub

    ''' <summary>
    ''' Look for the data store files in order to convert-up the metadata store
    ''' </summary>
    ''' <param name="XmlFileName"> if returned true, the name of the Xml file</param>
    ''' <param name="XmlFileFound">Is the Xml project function file in the project?</param>
    ''' <param name="MdbFileName"> if returned true, the name of the Mdb file</param>
    ''' <param name="MdbFileFound">Is the Mdb data file in the project?</param>
    ''' <param name="SdfFileName"> if returned true, the name of the Sdf file</param>
    ''' <param name="SdfFileFound">Is the Sdf data file in the project?</param>
    Private Sub FindDataStore(ByRef XmlFileName As String, ByRef XmlFileFound As Boolean, ByRef MdbFileName As String, ByRef MdbFileFound As Boolean, ByRef SdfFileName As String, ByRef SdfFileFound As Boolean, ByRef XmlProjectInfoName As String, ByRef XmlTranslationStoreName As String, ByRef XmlFilePairFound As Boolean)
        ' All outputs are reset first, so a flag is true only for the store that is found.
        XmlFileName = Nothing
        XmlFileFound = False
        MdbFileName = Nothing
        MdbFileFound = False
        SdfFileName = Nothing
        SdfFileFound = False
        XmlProjectInfoName = Nothing
        XmlTranslationStoreName = Nothing
        XmlFilePairFound = False
        Dim ProjItems = New clsProjectItemArray(Me.mProj, clsProjectItemArray.enumFilter.AllExceptResX)
        ' Search order: a _mlp.xml project item paired with a _mlt.xml solution item, then
        ' _ml.xml, then the two sdf suffixes, then the two mdb suffixes. A later search runs only
        ' when every earlier one found nothing.
        XmlProjectInfoName = FindProjectItemEndsWith(ProjItems, "_mlp.xml", Nothing)
        ' XmlProjectInfoName can remain set even when no matching translation store is found, and
        ' the pair flag is then false.
        If Not String.IsNullOrEmpty(XmlProjectInfoName) Then
            XmlTranslationStoreName = FindSolutionItemEndsWith("_mlt.xml")
            XmlFilePairFound = Not String.IsNullOrEmpty(XmlTranslationStoreName)
        End If
        If Not XmlFilePairFound Then
            XmlFileName = FindProjectItemEndsWith(ProjItems, "_ml.xml", Nothing)
            XmlFileFound = Not String.IsNullOrEmpty(XmlFileName)
            If Not XmlFileFound Then
                SdfFileName = FindProjectItemEndsWith(ProjItems, "_ml.sdf", "_ml.mlsdf")
                SdfFileFound = Not String.IsNullOrEmpty(SdfFileName)
                If Not SdfFileFound Then
                    MdbFileName = FindProjectItemEndsWith(ProjItems, "_ml.mlb", "_ml.mdb")
                    MdbFileFound = Not String.IsNullOrEmpty(MdbFileName)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first item of this kind that has exactly one file named Stdafx.h, compared
    ''' without regard to case, or Nothing when no such item exists.
    ''' </summary>
    Private Function FindStdAfxH() As ProjectItem
        For Each pit In New clsProjectItemArray(Me.mProj, clsProjectItemArray.enumFilter.AllExceptResX)
            If pit.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" AndAlso pit.FileCount = 1 AndAlso String.Compare(pit.Name, "Stdafx.h", True) = 0 Then
                Return pit
            End If
        Next
        Return Nothing
    End Function
End Class
