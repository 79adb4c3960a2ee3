' Exports a project's strings as per-culture named-resource files for a Windows Store project, and
' hosts two smaller tool window commands. The single-argument export disables the UI and collects
' every enabled source row that has a string id. It registers each row as a named resource and
' marks its node in the resources tree as required, then calls the three-argument overload for
' every project language. That overload writes one file per culture to disk and makes sure the
' project has a Strings folder, a culture subfolder and a file item typed PRIResource. The other
' commands open a localizable-state form and add a language selection dialog, the latter only for
' listed project kinds that do not build a library.
Option Strict On
Option Explicit On

Imports System.IO
Imports MultiLangDteUtil
Imports MultiLangServices
Imports MultiLangBase
Imports MultiLangProject
Imports TreeGridViewVirtual
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports EnvDTE
Imports EnvDTE80
Imports System.Threading
Imports Microsoft.VisualStudio.Shell
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Resources
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Operations
Imports System.Windows.Threading
Imports System.Windows
Imports System.Collections.Generic
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio.Threading
Imports MultiLang.VsShellUtilities
Imports VSLangProj
Imports VSLangProj80
Imports MultiLangUI
Imports System.Globalization.CultureInfo
Imports MultiLangCodeParser
Imports MultiLangUtil
Imports System.Threading.Thread

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region " Export Windows Store project "
    ''' <summary>
    ''' Writes the files and project items for each culture in ExportLanguages; DeletedResources is
    ''' passed on to the ResX exporter unchanged.
    ''' </summary>
    Private Async Function ExportResourcesForWindowsStoreProjectAsync(ByVal MLProject As ProjectInfoEx, ByVal ExportLanguages As HashSet(Of String),
                                                                      ByVal DeletedResources As HashSet(Of String)) As Task
        Log("Exporting language resources for Windows Store project")
        Dim ResXFileName As String = MLProject.FileForNamedResources

        Dim ResourcesFolderFromMain As ProjectItem = Nothing
        ' The Strings folder is matched with EqualsNoCase and the same kind GUID that AddFolder is
        ' given below, so an existing folder is reused rather than added twice.
        For Each pi As ProjectItem In MLProject.Project.ProjectItems
            If (pi.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}") AndAlso pi.Name.EqualsNoCase("Strings") Then
                ResourcesFolderFromMain = pi
                Exit For
            End If
        Next
        If ResourcesFolderFromMain Is Nothing Then
            Log("Adding Strings directory to project.")
            ResourcesFolderFromMain = MLProject.Project.ProjectItems.AddFolder("Strings", "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}")
        End If

        For Each culture As String In ExportLanguages
            Dim ResourcesFolder As ProjectItem = Nothing
            ' The file goes to NamedResxDirectoryAbs\culture\ResXFileName, for example culture de
            ' gives ...\de\ followed by the resource file name.
            Dim ResXFilePath = MLProject.NamedResxDirectoryAbs & "\" & culture
            Dim ResourceFileNameAbs = ResXFilePath & "\" & ResXFileName
            ' CreateDirectory does nothing if the folder exists and must run before the export
            ' writes into it.
            Directory.CreateDirectory(ResXFilePath)
            Log("Exporting to " & ResourceFileNameAbs)
            ' Project items are touched only when the export returns True; otherwise the culture
            ' folder may exist on disk without a matching project entry.
            If Await MLProject.ResXUtil.ExportToResxSingleCultureAsync(ResourceFileNameAbs, ResXFileName, culture, False, DeletedResources, False) Then
                For Each ic As ProjectItem In ResourcesFolderFromMain.ProjectItems
                    ' Unlike the Strings lookup, the culture folder name is compared with plain =
                    ' rather than EqualsNoCase.
                    If (ic.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}") AndAlso ic.Name = culture Then
                        ResourcesFolder = ic
                        Exit For
                    End If
                Next
                If ResourcesFolder Is Nothing Then
                    Log("Adding resource directory {0} to project.", culture)
                    ResourcesFolder = ResourcesFolderFromMain.ProjectItems.AddFolder(culture, "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}")
                End If

                Dim ResourceFile As ProjectItem = Nothing
                For Each ic As ProjectItem In ResourcesFolder.ProjectItems
                    ' File items are found by a different kind GUID and the bare file name, so an
                    ' item already in the folder is not added again.
                    If (ic.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}") AndAlso ic.Name = ResXFileName Then
                        ResourceFile = ic
                        Exit For
                    End If
                Next
                If ResourceFile Is Nothing Then
                    Log("Adding resource file {0} to project.", ResourceFileNameAbs)
                    ResourceFile = ResourcesFolder.ProjectItems.AddFromFile(ResourceFileNameAbs)
                End If
                ' Setting ItemType can fail on project systems without that property; the
                ' exception is swallowed so the remaining cultures are still exported.
                Try
                    ResourceFile.Properties.Item("ItemType").Value = "PRIResource"
                Catch ex As Exception
                End Try

            End If
        Next
    End Function


    ''' <summary>
    ''' Registers all source strings as named resources and then exports them for every language.
    ''' </summary>
    Private Async Function ExportResourcesForWindowsStoreProjectAsync(ByVal MLProject As ProjectInfoEx) As System.Threading.Tasks.Task
        Try
            ' The Finally block re-enables the UI even if any step below throws.
            EnableUserInterface(False, False)
            Log("Exporting resources for Windows Store project")
            ClearCompareToResXMode()
            CloseNonVisibleWindows()
            ' Awaited so the editor windows are closed before any resource is read or changed.
            Await CloseResourceEditorWindows()

            Dim ResXFileName As String = MLProject.FileForNamedResources

            Dim focForNamedResources = Await MLProject.GetFocForNamedResourcesAsync
            Dim FocFileNamedResx As clsFile = focForNamedResources.MainFile

            Dim StringsFromSource As New List(Of clsLanguageGridRow)
            GetEnabledNodes(MLProject.RootNodeControls, StringsFromSource, False)
            For Each lr As clsLanguageGridRow In StringsFromSource
                Dim ResourceKey As String = lr.FullName
                Dim StringId = lr.StringId
                ' Rows with StringId -1 are skipped and never reach the named-resource file.
                If StringId = -1 Then Continue For

                ' The full name is used as both names, so the resource key equals the control's
                ' full name.
                Await AddPropertyWithExistingStringIdAsync(MLProject, ResXFileName, ResourceKey, ResourceKey, StringId)

                ' Finds or creates the component node for the named-resource file under the
                ' resources root, so each new node gets a parent.
                Dim NewNode_Control As clsLanguageGridRow = FindOrCreateComponentNode(MLProject.RootNodeResources.Nodes, FocFileNamedResx)
                Dim node = FindNodeWithFullNameRecursive(NewNode_Control.Nodes, ResourceKey)
                ' Both branches end with NodeType ntFixedResourceRequired; a new node is built as
                ' ntSimpleProperty and then changed.
                If node IsNot Nothing Then
                    node.NodeType = enumNodeType.ntFixedResourceRequired
                    node.InvalidateRow()
                Else
                    node = New clsLanguageGridRow(enumNodeType.ntSimpleProperty, MLProject, ResourceKey, ResXFileName, NewNode_Control.File, Nothing)
                    NewNode_Control.Nodes.Add(node)
                    node.OriginalText = lr.OriginalText
                    node.StringId = StringId
                    node.IsHidden = False
                    node.FullName = ResourceKey
                    node.NodeType = enumNodeType.ntFixedResourceRequired
                End If
            Next

            ' Exports every project language, with Nothing for the deleted-resource set.
            Await ExportResourcesForWindowsStoreProjectAsync(MLProject, MLProject.Languages.TagArray, Nothing)
            ' Dirty languages and deleted resources are cleared only after all cultures are
            ' written; an earlier exception leaves them set.
            focForNamedResources.ClearAllDirtyLanguages()
            focForNamedResources.ClearDeletedResources()
        Finally
            EnableUserInterface(True, False)
        End Try
    End Function
#End Region

#Region " SetLocalizableAll "
    Private Async Function SetLocalizableAllAsync(ByVal MLProject As ProjectInfoEx, ByVal NewState As Boolean) As Task
        ' Switches to the main thread before the form is created.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
        Using f As New frmSetLocalizable
            f.SetLocalizable(MLProject, NewState)
        End Using
    End Function
#End Region

#Region " AddSelectLanguageDialog "
    Private Async Function AddSelectLanguageDialogAsync(ByVal MLProject As ProjectInfoEx) As Task
        ' The kind is read and upper-cased before the switch and compared with upper-case GUID
        ' literals below.
        Dim prjKind As String = MLProject.Project.Kind.ToUpper
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
        ' Web projects skip the output-type check.
        If Not MLProject.WebProject Then
            Dim OutputType As prjOutputType
            If prjKind.ToUpper = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then
                'C++ do not support this project property
                OutputType = prjOutputType.prjOutputTypeExe
            Else
                OutputType = CType(MLProject.Project.Properties.Item("OutputType").Value, prjOutputType)
            End If
            ' Library projects get a message and stop before the kind check.
            If OutputType = prjOutputType.prjOutputTypeLibrary Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(284, "You can only add the Language-Selection-Dialog to Windows-Exe projects."),
                                 MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Function
            End If
        End If

        Select Case prjKind
            ' The C++ kind is listed here as well, so C++ projects pass both checks.
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}",
                             "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}",
                             "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}",
                             "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}",
                             "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                ' The form is disposed only after ShowAddLanguageSelect completes.
                Using AddSelectLanguage As New frmAddLanguageSelect2
                    Await AddSelectLanguage.ShowAddLanguageSelect(MLProject, XamlParser)
                End Using
            Case Else
                Await ErrorMessageService.ShowMessageAsync(ml_string(285, "You can only add the Language-Selection-Dialog to VB and C# projects."),
                             MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Select

    End Function

#End Region

End Class
