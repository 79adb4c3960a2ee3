' These extension methods keep a string resource consistent across three places: the stored
' properties tied to a string ID, the Resources tree of component and resource rows in the
' language grid, and resx files on disk. CommonStuffNamedResourcesAsync records a resource in the
' project's named-resources file. SimilarStuffLocalizerResourcesAsync records a localizer resource
' under a class, creating a resx file and a component row when that class has none yet.
' RemoveLocalizerResoourceIfNotUsedAsync reverses this once no source row refers to the resource.
' Rows are looked up by full name and reused when found, so repeated calls update an entry instead
' of duplicating it.
Imports EnvDTE80
Imports MultiLangCommon
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangUtil
Imports PowerCollections
Imports System.ComponentModel.Design
Imports System.IO
Imports TreeGridViewVirtual
Imports VSLangProj

Partial Public Module ProjectInfoExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Async Function CommonStuffNamedResourcesAsync(p As ProjectInfoEx, StringID As Integer, Text As String, ResourceName As String, CanBeRenamed As Boolean) As Task
        Dim foc = Await GetFocForNamedResourcesAsync(p)
        Dim mfc = foc.MainFile
        Dim ResMap = GetOrCreateResMapForNamedResources(p)
        Dim ResourceFile = New MultiLangCommon.ResourceFile(p.FileForNamedResources, foc.ResourcePrefixInfo.NamespaceAndClass)
        ' Replacing the existing entry keeps a single map entry per name, and that entry always
        ' holds the latest text.
        If ResMap.ContainsKey(ResourceName) Then
            ResMap(ResourceName) = New MultiLangCommon.ResourceString(ResourceFile, ResourceName, Text)
        Else
            ResMap.Add(ResourceName, New MultiLangCommon.ResourceString(ResourceFile, ResourceName, Text))
        End If
        ' The resource name is passed both as the property name and as its text, and the property
        ' is bound to the caller's existing string ID.
        Await AddPropertyWithExistingStringIdAsync(p, p.FileForNamedResources, ResourceName, ResourceName, StringID)
        If foc IsNot Nothing Then
            ' Every language that already has a translation for this string ID is marked dirty on
            ' the main file's object.
            For Each oTrans In p.TranslationStore.TranslationsForID(StringID)
                foc.SetDirtyLanguage(oTrans.IetfTag)
            Next
        End If
        ' mark it as a named resource
        '-----------------------------------------------------
        Dim oCompNode = FindOrCreateComponentNode(RootNodeResources(p).Nodes, mfc)
        Dim oNode = FindNodeWithFullNameRecursive(oCompNode.Nodes, ResourceName)
        If oNode Is Nothing Then
            oNode = New clsLanguageGridRow(enumNodeType.ntSimpleProperty, p, ResourceName, p.FileForNamedResources, oCompNode.File, Nothing)
            oCompNode.Nodes.Add(oNode)
        End If
        oNode.OriginalText = Text
        oNode.StringId = StringID
        oNode.IsHidden = False
        oNode.FullName = ResourceName
        ' CanBeRenamed picks the row type: True gives ntNamedResourceRequired and False gives
        ' ntFixedResourceRequired.
        oNode.NodeType = If(CanBeRenamed, enumNodeType.ntNamedResourceRequired, enumNodeType.ntFixedResourceRequired)
        ' The row is invalidated only after all fields are set, so it redraws with the final
        ' values.
        oNode.InvalidateRow()
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function SimilarStuffLocalizerResourcesAsync(p As ProjectInfoEx, StringID As Integer, ClassName As String, Text As String) As Task
        Await AddPropertyWithExistingStringIdAsync(p, ClassName, Text, Text, StringID)
        ' Only the top-level resource rows are searched, and a component row matches by node type
        ' plus exact class name.
        Dim oCompNode = CType(RootNodeResources(p).Nodes.FirstOrDefault(Function(x As clsLanguageGridRow) x.NodeType = enumNodeType.ntComponent AndAlso x.ClassName = ClassName), clsLanguageGridRow)
        If oCompNode Is Nothing Then
            ' if the form does not have any resources yet, we have to create a node for it in our grid
            '-------------------------------------------------------------------------------
            Dim sFormName = ClassName
            Dim sRoot = Path.Combine(p.BaseDirectory, p.AspNetCoreResourceDirectory)
            Dim sDefaultNamespace = RootNamespace(p) & "."
            ' The prefix test ignores case. For example, with root namespace "App", the class
            ' "App.Pages.Index" becomes "Pages.Index", which maps to Pages\Index.resx under the
            ' resource directory.
            If sFormName.StartsWith(sDefaultNamespace, True, System.Globalization.CultureInfo.InvariantCulture) Then sFormName = sFormName.Substring(sDefaultNamespace.Length)
            Dim resxFilename2 = Path.Combine(sRoot, sFormName.Replace("."c, "\"c)) & ".resx"
            ' create the resx file in the file system
            '-------------------------------------------------------------------------------
            Directory.CreateDirectory(Path.GetDirectoryName(resxFilename2))
            ' The folder is created first because the writer fails on a missing directory.
            clsResXUtil.WriteEmptyResx(resxFilename2)
            ' add the resx file to the project
            '-------------------------------------------------------------------------------
            Dim oResPI = ResXUtil(p).AddResxFileToProject(p.Project.ProjectItems, resxFilename2)
            Dim oFile = New clsFile(p, oResPI)

            FormsAndControls(p).Files.Add(oFile)
            oCompNode = clsLanguageGridRow.NewComponentNode(p, oFile)
            oCompNode.ImageIndex = 87
            oCompNode.ClassName = ClassName
            oCompNode.AspNetCoreResx = True
            ' The new row is inserted alphabetically rather than appended, which keeps the
            ' component list sorted.
            InsertNodeAlphabetically(RootNodeResources(p).Nodes, oCompNode)
        End If

        Dim oNode = FindNodeWithFullNameRecursive(oCompNode.Nodes, Text)
        If oNode Is Nothing Then
            ' For localizer resources, the text itself serves as the resource name, the full name
            ' and the original text.
            oNode = New clsLanguageGridRow(enumNodeType.ntNamedResourceRequired, p, Text, ClassName, oCompNode.File, Nothing)
            oCompNode.Nodes.Add(oNode)
        End If
        oNode.OriginalText = Text
        oNode.StringId = StringID
        oNode.IsHidden = False
        oNode.FullName = Text
        oNode.NodeType = enumNodeType.ntNamedResourceRequired
        oNode.InvalidateRow()
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Async Function RemoveLocalizerResoourceIfNotUsedAsync(p As ProjectInfoEx, ClassName As String, ResourceName As String) As Task
        Dim oLst As New List(Of clsLanguageGridRow)
        ' This collects the source-tree rows that still refer to this class and resource name. The
        ' resource is removed only when that list is empty.
        GetNodesForLocalizerResource(RootNodeSource(p).Nodes, oLst, ClassName, ResourceName)
        If oLst.Count = 0 Then
            ' The property is removed and saved before the grid is touched, so the stored state
            ' changes even when no grid row exists.
            Await p.ProjectInfo.RemoveSinglePropertyAsync(ClassName, ResourceName)
            Await p.ProjectInfo.SavePropertiesAsync()
            Dim oCompNode = CType(RootNodeResources(p).Nodes.FirstOrDefault(Function(x As clsLanguageGridRow) x.NodeType = enumNodeType.ntComponent AndAlso x.ClassName = ClassName), clsLanguageGridRow)
            If oCompNode IsNot Nothing Then
                Dim oNode = FindNodeWithFullNameRecursive(oCompNode.Nodes, ResourceName)
                If oNode IsNot Nothing Then
                    oCompNode.Nodes.Remove(oNode)
                    ' The deletion, and a dirty flag for the original language, are recorded only
                    ' when a matching grid row was actually removed.
                    DeletedAspCoreResources(p).Add(ClassName, ResourceName)
                    DirtyAspCoreLanguages(p).Add(ClassName, p.OriginalIetfTag)
                End If
            End If
        End If
    End Function

End Module
