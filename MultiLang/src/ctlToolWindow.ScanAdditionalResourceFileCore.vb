' Loads the string entries of a .resx file into the tool window's resource tree, and adds a
' generated attribute class to the project's string module through Roslyn. The scan reads the file
' twice: first as ResXDataNode entries to collect comments, then as plain values to build one
' child row per string resource under the component's node. Where an original language is defined,
' the scan creates string IDs for new texts. Collapse and expand of the node go through
' main-thread helpers around the scan, and afterwards non-local files have stale stored properties
' removed. The attribute-class routine creates the string module when it cannot be found, then
' edits, formats and applies the matching Roslyn document.
Imports System.Windows.Forms
Imports EnvDTE
Imports System.Web
Imports System.IO
Imports System.Xml
Imports System.CodeDom.Compiler
Imports System.Collections.Generic
Imports System.Resources
Imports MultiLangUtil
Imports MultiLangDteUtil
Imports MetaDataUtilCLR
Imports MultiLangProject
Imports MultiLangCodeParser
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangServices

Imports System.CodeDom
Imports MultiLangUI

Imports Microsoft.VisualBasic.ApplicationServices

Imports System.Web.Razor
Imports MultiLangProjectDatabase
Imports System.Threading.Tasks
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.CSharp

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' ASP.NET Core variant: it passes the file's own path and full class name and treats the file
    ''' as local, so "&gt;&gt;" keys are skipped and no purge runs. Newly created string IDs are
    ''' passed to MarkResourceDisabledOnMainThread.
    ''' </summary>
    Private Async Function ScanSingleAdditionalResourceFileAspCoreAsync(ByVal MLProject As ProjectInfoEx, ByVal cf As clsFile) As System.Threading.Tasks.Task(Of clsLanguageGridRow)
        Return Await ScanSingleAdditionalResourceFileCoreAsync(MLProject, cf, True, True, cf.FullPath, cf.FullClassName, False, AddressOf MarkResourceDisabledOnMainThread)
    End Function

    ''' <summary>
    ''' Returns Nothing when the file does not exist. Otherwise it returns the component node, even
    ''' when that node was taken out of the tree because no rows were added.
    ''' </summary>
    Private Async Function ScanSingleAdditionalResourceFileCoreAsync(ByVal MLProject As ProjectInfoEx, _
                                                                ByVal cf As clsFile, _
                                                                ByVal IsLocal As Boolean, _
                                                                ByVal IsAspCore As Boolean, _
                                                                ByVal ResxFileName As String, _
                                                                ByVal ClassName As String, _
                                                                ByVal IsFileForNamedResources As Boolean, _
                                                                ByVal MarkDirty As MarkDirtyDelegate) As System.Threading.Tasks.Task(Of clsLanguageGridRow)
        Dim ComponentName As String
        Dim ParentNode As clsLanguageGridRow = Nothing

        ComponentName = cf.InternalName
        Log("ScanSingleAdditionalResourceFileCore: {0}", ResxFileName)

        If File.Exists(ResxFileName) Then

            Dim IsIgnoredModule As Boolean

            Dim DictResxComments As New Dictionary(Of String, String)

            Dim DictComponentResourceNames As New HashSet(Of String)

            Dim ReadFailed As Boolean = False

            IsIgnoredModule = MLProject.ProjectInfo.IsIgnoredModule(cf.InternalName)

            ' Reuses this file's existing node or creates an empty one, so the flags set next
            ' apply to whichever node the tree holds.
            Dim nod = FindOrCreateEmptyComponentNode(MLProject.RootNodeResources.Nodes, cf)

            ParentNode = nod
            ParentNode.AspNetCoreResx = IsAspCore
            ParentNode.ClassName = ClassName

            Await CollapseOnMainThreadAsync(ParentNode)

            ' Ignored modules only get their icon and hidden state; the file is not read, and no
            ' rows are added or properties purged.
            If IsIgnoredModule Then
                ParentNode.ImageIndex = 93
                ParentNode.IsHidden = AddInSettings.HideIgnoredModules
            Else
                Using StringResEnumeratorForComments As ResXResourceReader = New ResXResourceReader(ResxFileName, MLProject.TypeResolver)
                    Dim xmlIsEnum As IResourceReader
                    if StringResEnumeratorForComments is Nothing Then
                        Log("Failed to open resx file: {0}",ResxFileName)
                    Else
                        xmlIsEnum = StringResEnumeratorForComments
                        StringResEnumeratorForComments.BasePath = Path.GetDirectoryName(ResxFileName)
                        ' With UseResXDataNodes each value is a ResXDataNode, which exposes Name
                        ' and Comment; GetValue below resolves the real value through the
                        ' project's type resolver.
                        StringResEnumeratorForComments.UseResXDataNodes = True
                        Dim dict As System.Collections.IDictionaryEnumerator = xmlIsEnum.GetEnumerator()

                        While dict.MoveNext
                            Dim x = CType(dict.Current, DictionaryEntry)
                            Dim nde = CType(x.Value, System.Resources.ResXDataNode)
                            ' An entry whose value cannot be resolved, or a duplicate name whose
                            ' Add throws, is skipped silently, so one bad entry does not stop
                            ' comment collection.
                            Try
                                Dim obj = nde.GetValue(MLProject.TypeResolver)

                                'See if it's a string:
                                If TypeOf obj Is String AndAlso Not nde.Name.StartsWith(">>") AndAlso nde.Comment.Length > 0 Then
                                    DictResxComments.Add(nde.Name, nde.Comment)
                                End If
                            Catch ex As Exception
                            End Try
                        End While

                        xmlIsEnum.Close()
                    End If
                End Using

                ' Second pass over plain values: only entries whose value is a String become rows;
                ' all others are ignored.
                Using StringResEnumerator As New ResXResourceReader(ResxFileName, MLProject.TypeResolver)
                    If StringResEnumerator IsNot Nothing Then
                        StringResEnumerator.BasePath = Path.GetDirectoryName(ResxFileName)
                        Try
                            For Each en As DictionaryEntry In StringResEnumerator
                                If TypeOf en.Value Is String Then

                                    Dim ResourceKey As String

                                    ResourceKey = CStr(en.Key)

                                    Dim doIt As Boolean
                                    doIt = True

                                    ' Keys starting with ">>" are dropped only for local files;
                                    ' for non-local files they are scanned like any other key.
                                    If IsLocal Then
                                        If ResourceKey.StartsWith(">>") Then
                                            doIt = False
                                        End If
                                    End If

                                    If doIt Then
                                        Dim pstrOriginalText As String

                                        pstrOriginalText = CStr(en.Value)

                                        Dim SI As Integer = -1

                                        Dim bResIsHidden As New Ref(Of Boolean)(False)
                                        Dim bStringWasDefined As New Ref(Of Boolean)(False)
                                        Dim bResourceEnabled As New Ref(Of Boolean)(False)

                                        Dim FullResourceName As String
                                        FullResourceName = ResourceKey

                                        ' The key is recorded before the lookup, so the purge
                                        ' below keeps its stored property even if no row is
                                        ' created for it.
                                        DictComponentResourceNames.Add(ResourceKey)

                                        ' Fills the three Ref flags (enabled, hidden, already
                                        ' defined) and returns -1 when no ID is found.
                                        SI = Await GetStringIDForPropertyAsync(MLProject, ComponentName, FullResourceName, bResourceEnabled, bResIsHidden, bStringWasDefined)

                                        ' A new ID is created only for an undefined key with
                                        ' non-empty text in a project that has an original
                                        ' language. For example, a new key "Title" with text
                                        ' "Hello" gets an ID, is passed to MarkDirty and shows as
                                        ' enabled.
                                        If Not bStringWasDefined.Value AndAlso MLProject.OriginalLanguageDefined AndAlso Not String.IsNullOrEmpty(pstrOriginalText) Then
                                            SI = Await GetOrCreateStringIdForPropertyAsync(MLProject, ComponentName, FullResourceName, ResourceKey, pstrOriginalText)

                                            MarkDirty(SI)
                                            bResourceEnabled.Value = True
                                        End If

                                        ' A row needs either an ID or some text, so a key with
                                        ' empty text and no stored ID gets no row but is still
                                        ' kept from purging.
                                        If SI <> -1 OrElse Not String.IsNullOrEmpty(pstrOriginalText) Then
                                            Dim nodResource As New clsLanguageGridRow(enumNodeType.ntSimpleProperty, MLProject, ResourceKey, ComponentName, ParentNode.File, Nothing)

                                            ParentNode.Nodes.Add(nodResource)

                                            nodResource.OriginalText = pstrOriginalText
                                            nodResource.StringId = SI
                                            nodResource.IsHidden = bResIsHidden.Value
                                            nodResource.FullName = FullResourceName
                                            nodResource.AspNetCoreResx = IsAspCore
                                            If bResourceEnabled.Value Then
                                                nodResource.NodeType = enumNodeType.ntResourceEnabled
                                            Else
                                                nodResource.NodeType = enumNodeType.ntResourceDisabled
                                            End If

                                            ' Attaches the comment gathered in the first pass;
                                            ' keys without a non-empty comment keep the row's
                                            ' default.
                                            If DictResxComments.ContainsKey(ResourceKey) Then nodResource.Comment = DictResxComments.Item(ResourceKey)

                                        End If
                                    End If

                                End If
                            Next
                        Catch ex As Exception
                            ' An exception ends the rest of the enumeration; rows already added
                            ' stay, and ReadFailed blocks the purge so a partial read cannot
                            ' delete stored properties.
                            ReadFailed = True
                            Log("Exception {0} reading resource file {1}", ex.GetType.ToString, ResxFileName)
                            Log(ex.Message)
                        End Try
                    End If
                End Using

                'Now check to see if there are resource IDs to remove
                If ParentNode.Nodes.Count = 0 Then
                    ' A component with no string rows, such as a file holding only non-string
                    ' entries, is removed from the tree.
                    MLProject.RootNodeResources.Nodes.Remove(ParentNode)
                Else
                    ' Children are sorted by name before the node is expanded on the main thread.
                    ParentNode.Nodes.Sort(AddressOf clsLanguageGridRow.CompareNames)

                    'Async call to expand the node.
                    Await ExpandOnMainThreadAsync(ParentNode)
                End If

                ' Only non-local files that were read completely purge stored properties whose
                ' resource name no longer appears among the file's string keys.
                If Not IsLocal AndAlso Not ReadFailed Then
                    'Purge all the ones that statement completion did not find:
                    For Each v As IControlProperty In MLProject.ProjectInfo.PropertiesForComponent(ComponentName)
                        ' Matches on the property's ResourceName but removes it by its Name.
                        If Not DictComponentResourceNames.Contains(v.ResourceName) Then
                            Await MLProject.ProjectInfo.RemoveSinglePropertyAsync(ComponentName, v.Name)
                        End If
                    Next
                End If
            End If
        End If

        Return ParentNode
    End Function

    Private Async Function AddAttributeClassRoslynAsync(ByVal MLProject As ProjectInfoEx, ByVal LanguageName As String, ByVal NewName As String, ByVal BaseName As String) As System.Threading.Tasks.Task
        Dim ModuleName As String

        ModuleName = MLProject.MlStringModuleName

        ' A Nothing result means the string module is missing, so it is added and then looked up
        ' again.
        Dim pit = Await MLProject.GetPitAsync(ModuleName)

        If pit Is Nothing Then
            Await MLProject.AddMlStringModuleAsync

            pit = Await MLProject.GetPitAsync(ModuleName)
        End If

        Dim Proj = MLProject.RoslynProject

        ' The document is matched by name against ModuleName, ignoring case.
        Dim Newdoc = Proj.Documents.FirstOrDefault(Function(x) x.Name.Equals(ModuleName, StringComparison.InvariantCultureIgnoreCase))

        Dim DocumentEditor = Await Editing.DocumentEditor.CreateAsync(Newdoc)
        Dim RetVal As Editing.DocumentEditor = DocumentEditor

        ' The MLString variant and the resource variant build different attribute classes; only
        ' the resource variant receives the root namespace.
        If MLProject.SourceCodeSupport = enumSourceCodeSupport.MLString Then
            Await _RoslynUtil.AddAttributeClass_MLStringAsync(LanguageName, RetVal, NewName, BaseName)
        Else
            Await _RoslynUtil.AddAttributeClass_ResourceAsync(LanguageName, RetVal, NewName, BaseName, MLProject.RootNamespace)
        End If

        Dim newText = RetVal.GetChangedRoot()

        ' Only nodes carrying Formatter.Annotation are reformatted, using the Visual Studio
        ' workspace's options.
        newText = Microsoft.CodeAnalysis.Formatting.Formatter.Format(newText, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation, GlobalService.VSWorkspace)

        ' Applies the edited root to the workspace as a new version of the found document.
        Dim bResult = Await GlobalService.TryApplyChangesAsync(Newdoc.WithSyntaxRoot(newText))

    End Function

End Class
