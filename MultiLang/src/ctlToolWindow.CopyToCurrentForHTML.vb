' Writes translated texts back into ASP.NET markup files, lets the user pick a project, applies
' setup options when the tool window initialises, and removes resources that no row uses any
' longer. The copy path rescans a markup file and collects the enabled grid rows. It then patches
' their strings from the end of the document to the start, partly in a string and partly through a
' text view, and writes the result back once. Initialisation starts the enabled translator tests
' without awaiting them, restores the ID column width from the registry, and rebuilds the language
' columns only when the comment column settings call for it. The removal methods update the
' project properties, the resources tree, the owning form or control and, for named resources, the
' namespace map.
Option Explicit On
Imports System.Threading
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports MultiLang.VSAddInUtilities
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangUI.CodePopup
Imports MultiLangUtil
Imports TreeGridViewVirtual
Imports System.IO
Imports System.Web
Imports Microsoft.CodeAnalysis.CSharp.Syntax
Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports RegExpTestApp
Imports Microsoft.VisualStudio.Shell
Imports EnvDTE
Imports ResFileUtil
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports MultiLangProject.ProjectConst
Imports System.Collections.ObjectModel
Imports Microsoft.VisualStudio.LanguageServices
Imports MultiLangUI
Imports MultiLangCodeParser
Imports MultiLangUI.clsOpenForm
Imports System.Collections.Generic
Imports System.Web.Razor.Generator
Imports System.Collections.Concurrent
Imports System.Threading.Tasks.Task
Imports System.Web.Razor.Utils
Imports System.Web.Util
Imports MultiLangServices
Imports Microsoft.VisualStudio.Threading
Imports SQ = MultiLang.My.Resources.SourceQuotes

Partial Public Class ctlToolWindow
    Inherits UserControl

#Region "Copy to Current"
    ''' <summary>
    ''' Does nothing unless the main item's extension is .aspx, .ascx or .master and the copy
    ''' selection is one of three values. In every other case the file is left untouched. Inside,
    ''' the rows' update texts are fetched, applied in descending position order, and the finished
    ''' text is pushed to the view once at the end.
    ''' </summary>
    Friend Async Function CopyToCurrentForHTMLAsync(foc As clsFormOrControl, PreviewMode As Boolean,
                                     Optional StringIDs As ICollection(Of Integer) = Nothing) As System.Threading.Tasks.Task
        'StringID Nothing for all strings in the file; Not Nothing: only for the strings, whose id is in the collection
        'If PreviewMode is True, then in ShowNewContent() the changed and copied texts are not saved to the original text
        Dim enabledNodes As New List(Of clsLanguageGridRow)()
        Dim ASPDocument As String

        Dim MainPit As ProjectItem = foc.MainPit
        Dim ext As String = DotExtension(MainPit)
        If ext = ".aspx" OrElse
             ext = ".ascx" OrElse
             ext = ".master" Then

            Select Case CopyInfo.SourceSelect
                Case enumCopySelect.ctCopySource, enumCopySelect.ctCopyResourceFiles, enumCopySelect.ctCopyToPreview
                    Using txv As New TextViewWrapper(MainPit, False)  'ProjectItem to TextView
                        ' The file is rescanned first and ASPDocument is read from HtmlParser
                        ' right after, so the offsets stored in the rows' string info refer to
                        ' this same text.
                        Dim rootGrid = Await RescanSingleHtmlFileAsync(foc, enumProgress.WithoutProgress)

                        ASPDocument = HtmlParser.FullText
                        If StringIDs Is Nothing Then
                            GetEnabledNodes(rootGrid, enabledNodes, False)
                        Else
                            GetEnabledNodesForStringIDs(rootGrid.Nodes, StringIDs, enabledNodes)
                        End If
                        GetTextsForCopyToCurrent(enabledNodes, PreviewMode)
                        ' Edits run from the end backwards so each replacement leaves earlier
                        ' offsets valid. With strings at offsets 20 (length 5) and 100, replacing
                        ' the first with 8 characters would move the second to 103; doing offset
                        ' 100 first avoids that.
                        enabledNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)  'Sorting from the last to the first

                        For Each gridrow In enabledNodes
                            If IsAsp(gridrow.NodeType) Then
                                Dim HsInfo = DirectCast(gridrow.AssociatedObject, HtmlStringInfo)
                                ' Translations are HTML-encoded so characters such as < or & in a
                                ' translation cannot break the markup. "A & B" is written as "A
                                ' &amp; B".
                                Dim UpdateText = HttpUtility.HtmlEncode(gridrow.TextForUpdate)

                                ' Removing InnerLen characters and inserting at the same offset
                                ' swaps only the inner text. For offset 40 and length 5,
                                ' characters 40 to 44 are replaced and the markup around them
                                ' stays as it was.
                                ASPDocument = ASPDocument.Remove(HsInfo.InnerPosOffset, HsInfo.InnerLen)
                                ASPDocument = ASPDocument.Insert(HsInfo.InnerPosOffset, UpdateText)

                            ElseIf IsAspScript(gridrow.NodeType) Then
                                ' Script strings are changed through the text view, not through
                                ' the ASPDocument string, so the view gets the replacements made so
                                ' far and ASPDocument takes the view's text back.
                                Await txv.SetFullTextAsync(ASPDocument)
                                ' The script string is replaced inside the view using the row's
                                ' SourceStringInfo and the project's programming language. Because
                                ' of that, the view must already hold the document as patched so
                                ' far.
                                Await QuickUpdateStringAsync(DirectCast(gridrow.AssociatedObject, SourceStringInfo), gridrow.TextForUpdate, txv, foc.MLProject.ProgrammingLanguage)
                                ASPDocument = txv.GetFullText()
                            End If
                        Next

                        ' Runs before the final write. When PreviewMode is True, the rows keep
                        ' their original texts even though the file content still changes.
                        If Not PreviewMode Then CopyUpdateTextToOriginalText(enabledNodes)
                        ' This final write also carries markup replacements made after the last
                        ' script string, which exist only in ASPDocument until now.
                        Await txv.SetFullTextAsync(ASPDocument)
                        txv.SaveConditional()
                    End Using
            End Select
        End If
    End Function

#End Region

#Region "Select Project"
    ''' <summary>
    ''' Only entries of ProjectList that are ProjectInfoEx are offered; other entries are skipped.
    ''' The method switches to the main thread before showing the modal WinForms dialog, and the
    ''' selected project changes only when the dialog returns OK.
    ''' </summary>
    Private Async Function ShowSelectProjectDialogAsync() As System.Threading.Tasks.Task
        Dim ProjectsWithOnlineEvent As New List(Of ProjectInfoEx)()

        For Each item As Object In ProjectList
            Dim pi = TryCast(item, ProjectInfoEx)
            If pi IsNot Nothing Then
                ProjectsWithOnlineEvent.Add(pi)
            End If
        Next

        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Using frmSelProject As New frmSelectProject
            Dim CurrentProject As ProjectInfoEx = Nothing
            If frmSelProject.ShowSelectProjectDialog(ProjectsWithOnlineEvent,
                    CurrentProject) = DialogResult.OK Then
                ProjectListSelectedItem = CurrentProject
            End If
        End Using

    End Function
#End Region

#Region "Initialisation"
    Private Async Function InitAccordingToSetupOptionsAsync() As System.Threading.Tasks.Task
        Log("InitAccordingToSetupOptions() start")

        ' A translator is tested only while its status is tsStatusCheckPending or tsOptionNotSelected. The test is started
        ' without being awaited, so startup does not wait for the online service.
        If GeneralSettings.UseMicrosoftTranslator Then
            If MTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsStatusCheckPending OrElse
                MTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected Then
                Run(AddressOf TestMicrosoftTranslator)
            End If
        Else
            ' A disabled translator is reset to tsOptionNotSelected so that enabling it again triggers a new
            ' test.
            MTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected
        End If

        If GeneralSettings.UseGoogleTranslator Then
            If GTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsStatusCheckPending OrElse
                GTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected Then
                Run(AddressOf TestGoogleTranslator)
            End If
        Else
            GTWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected
        End If

        If GeneralSettings.UseDeepLTranslator Then
            If DLWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsStatusCheckPending OrElse
                DLWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected Then
                Run(AddressOf TestDeepLTranslator)
            End If
        Else
            DLWrapper.Status = MultiLangOnline.enumTranslatorStatus.tsOptionNotSelected
        End If

        ' The remaining steps apply display settings to the grids; they run on every call,
        ' whatever the translators' status.
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        GetTextEditorColours()
        SetupColours()

        ' Column 3 of both grids follows the same setting, so the two grids always show or hide
        ' the resource name together.
        tgvControls.Columns(3).Visible = GeneralSettings.ShowResourceNameColumn
        tgvSource.Columns(3).Visible = GeneralSettings.ShowResourceNameColumn

        ' CreateSubKey opens the key or creates it if it is missing. When no IDColumnWidth value
        ' is stored, both grids keep their current ID column width.
        Using keyIDColumn = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings)
        Dim IDColumnWidth = keyIDColumn.GetValue("IDColumnWidth", Nothing)
        If IDColumnWidth IsNot Nothing Then
            ' The stored value is converted to an integer before use, so it may be stored as a
            ' string or as a number; a value that cannot be converted makes Convert.ToInt32 throw.
            Dim Width = Convert.ToInt32(IDColumnWidth)
            tgvControls.Columns(2).Width = CInt(Width)
            tgvControls.Columns(2).Width = CInt(Width)
            tgvSource.Columns(2).Width = CInt(Width)
        End If
        End Using

        ' Without active projects, the comment column is neither rebuilt nor refreshed.
        If ActiveProjects.Count > 0 Then
            Dim InitComment As Boolean = False
            ' InitComment becomes True when gCommentCol is -1 and the comment column is enabled.
            ' It also does when gCommentCol is 5 and the column is disabled or set to Right, or
            ' for any other value when it is disabled or set to Left. For example, 5 with the
            ' column enabled and Left leads only to a repaint.
            Select Case gCommentCol
                Case -1
                    If AddInSettings.ShowCommentColumn Then
                        InitComment = True
                    End If
                Case 5
                    If Not AddInSettings.ShowCommentColumn Then
                        InitComment = True
                    ElseIf AddInSettings.CommentInLastColumn = LeftOrRight.Right Then
                        InitComment = True
                    End If
                Case Else
                    If Not AddInSettings.ShowCommentColumn Then
                        InitComment = True
                    ElseIf AddInSettings.CommentInLastColumn = LeftOrRight.Left Then
                        InitComment = True
                    End If
            End Select

            If InitComment Then
                Await InitLanguageColumnsAsync(Nothing)
            Else
                tgvControlsGlobal.Refresh()
                tgvSourceGlobal.Refresh()
                tgvResourcesGlobal.Refresh()
            End If
        End If

        Log("InitAccordingToSetupOptions() end")
    End Function
#End Region

#Region "Remove Local Resources"

    ''' <summary>
    ''' Returns early for an empty name and when any row in the source or controls tree still uses
    ''' the resource. Otherwise it removes the property, saves, and cleans up the resources tree,
    ''' the owning form or control, and the namespace map, in that order.
    ''' </summary>
    Private Async Function RemoveNamedResourceIfUnusedAsync(MLProject As ProjectInfoEx, ResourceName As String) As System.Threading.Tasks.Task
        If String.IsNullOrEmpty(ResourceName) Then Return

        Dim nodesForResource = New List(Of clsLanguageGridRow)()
        GetNodesForNamedResource(MLProject.RootNodeSource.Nodes, nodesForResource, ResourceName)
        GetNodesForNamedResource(MLProject.RootNodeControls.Nodes, nodesForResource, ResourceName)
        ' A single row still using the name keeps the resource, so shared named resources survive
        ' until their last user is removed.
        If nodesForResource.Count <> 0 Then Return

        Await MLProject.ProjectInfo.RemoveSinglePropertyAsync(MLProject.FileForNamedResources, ResourceName)
        Await MLProject.ProjectInfo.SavePropertiesAsync()

        ' The null-conditional passes Nothing when there is no form or control for named
        ' resources; in that case the tree cleanup is skipped and only the namespace map is
        ' updated.
        Dim node = FindComponentInResourcesTreeByFileObject(MLProject, MLProject.FormsAndControls.FocForNameResources?.MainFile)

        If node IsNot Nothing Then
            Dim nodeToRemove = FindNodeWithFullNameRecursive(node.Nodes, ResourceName)
            If nodeToRemove IsNot Nothing Then
                node.Nodes.Remove(nodeToRemove)
                Dim foc As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(MLProject.FileForNamedResources)
                ' The form or control is deleted from only when the tree node was found.
                If foc IsNot Nothing Then foc.DeleteResource(nodeToRemove.Name)
            End If
        End If
        Dim namespaceResources = MLProject.NamespaceResourceMap
        Dim NamespacesResourceKey = MLProject.KeyForNamespaceForNamedResources

        ' Both key checks keep the removal from failing when the namespace or the name has no
        ' entry in the map.
        If namespaceResources.ContainsKey(NamespacesResourceKey) Then
            Dim NamedResources = namespaceResources(NamespacesResourceKey)
            If NamedResources.ContainsKey(ResourceName) Then
                NamedResources.Remove(ResourceName)
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns without changes when the row's file has no parent form or control, or that one has
    ''' no local resource file. Otherwise the property is removed from the local resource file and
    ''' saved, and then the tree node and the resource are dropped.
    ''' </summary>
    Private Async Function RemoveWindowsFormsLocalResourceAsync(ControlsNode As clsLanguageGridRow) As System.Threading.Tasks.Task
        Dim foc = ControlsNode.File.ParentFOC
        Dim MLProject = ControlsNode.MLProject
        If foc Is Nothing OrElse foc.LocalResourceFile Is Nothing Then Return

        Dim LCFile As clsFile = foc.LocalResourceFile
        Dim ResourceName = TryCast(ControlsNode, clsControlsNodeBase).ResourceName
        Await MLProject.ProjectInfo.RemoveSinglePropertyAsync(LCFile.InternalName, ResourceName)
        Await MLProject.ProjectInfo.SavePropertiesAsync()

        Dim LocalControlsNode = FindComponentInResourcesTreeByRelativeName(MLProject, foc.LocalResourceFile.RelativePath)
        If LocalControlsNode IsNot Nothing Then
            ' The node is matched by FullName; if no node matches, DeleteResource is not called
            ' even though the property was already removed.
            Dim NodeWithName = LocalControlsNode.Nodes.FirstOrDefault(Function(x As clsLanguageGridRow) x.FullName = ResourceName)
            If NodeWithName IsNot Nothing Then
                LocalControlsNode.Nodes.Remove(NodeWithName)
                foc.DeleteResource(ResourceName)
            End If
        End If

    End Function
#End Region

End Class
