' Pushes edited translation text into a project's dirty-tracking, picks the text a copy operation
' will write, and walks the tree grids depth-first to find the next row after the current one that
' has a missing translation, an out-of-date translation or a line-break mismatch. The four find
' functions share one pattern: a ByRef flag, passed in False, turns True once the current node is
' passed, so only later rows in pre-order are tested. Other helpers work out which project is
' current from the active document or the focused grid, and show or hide language columns in all
' three grids (controls, source, resources) together. The rest refreshes the grids on option
' toggles, logs a node's state for diagnosis, and records the highest ID found in a project's WPF
' files.
Imports System.Collections.ObjectModel
Imports EnvDTE
Imports MultiLang.MultiLangProject

Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Editor
Imports MultiLangUtil
Imports TreeGridViewVirtual
Imports vsCMElement = EnvDTE.vsCMElement
Imports System.Runtime.InteropServices
Imports MultiLangBase.MultiLangConstants
Imports MultiLang.ctlToolWindow.enumMissingTranslationType
Imports MultiLang.clsGridRow
Imports System.ComponentModel
Imports System.Windows.Forms
Imports MultiLang.Constants.enumNodeType
Imports MultiLangDteUtil
Imports System.IO

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Add the given text to all translations of the given nodes
    ''' </summary>
    ''' <param name="dirtyNodes">List of nodes to update</param>
    ''' <param name="IetfTag">The target language of the translation</param>
    Private Sub UpdateControlsTranslationInProject(ByVal dirtyNodes As List(Of clsLanguageGridRow), ByVal NewText As String, ByVal IetfTag As String)
        ' Get distinct list of projects
        Dim projects = dirtyNodes.Select(Function(x) x.MLProject).ToHashSet
        ' Each distinct project rescans the whole dirtyNodes list and ignores nodes from other
        ' projects. The per-project HashSets mean a form, control or class is flagged once,
        ' however many nodes point at it.
        For Each MLProject In projects
            ' For each project, mark required forms/controls and resource files dirty
            Dim dirtyAspCore As New HashSet(Of String)
            Dim dirtyFormsAndControls As New HashSet(Of String)
            For Each Node In dirtyNodes
                ' Branch order matters: named resources, then localizers, then Windows Store
                ' controls, then general controls and additional resources. A node takes only the
                ' first branch it matches, and nodes matching none are ignored.
                If Node.MLProject IsNot MLProject Then
                    ' dirtyNode is not in this project, ignore it
                ElseIf IsNamedResource(Node.NodeType) Then
                    ' Every named-resource node maps to the single FileForNamedResources entry, so
                    ' any number of such nodes adds one name.
                    dirtyFormsAndControls.Add(MLProject.FileForNamedResources)
                ElseIf IsLocalizer(Node.NodeType) Then
                    ' A localizer node that is not a clsSourceNode is skipped without marking
                    ' anything.
                    Dim srcNode = TryCast(Node, clsSourceNode)
                    If srcNode IsNot Nothing Then
                        dirtyAspCore.Add(srcNode.ClassName)
                    End If
                ElseIf MLProject.WindowsStoreApp AndAlso IsControlsTab(Node.NodeType) Then
                    dirtyFormsAndControls.Add(MLProject.FileForNamedResources)
                ElseIf IsControlsTab(Node.NodeType) OrElse IsAdditionalResources(Node.NodeType) Then
                    dirtyFormsAndControls.Add(Node.ComponentName)
                    ' Only nodes in this branch receive NewText. Nodes in the other branches only
                    ' cause files or classes to be marked dirty, and their TextForUpdate is left
                    ' as it was.
                    Node.TextForUpdate = NewText
                End If
            Next
            For Each FullName In dirtyFormsAndControls
                ' Names not found in FormsAndControls are passed over silently, so only forms and
                ' controls the project knows get the language flagged.
                Dim FormOrControl = MLProject.FormsAndControls.FindByInternalName(FullName)
                If FormOrControl IsNot Nothing Then
                    FormOrControl.SetDirtyLanguage(IetfTag)
                End If
            Next
            For Each AspClassName In dirtyAspCore
                ' Because dirtyAspCore is a set, this runs once per distinct class name for the
                ' project, always with the same IetfTag.
                MLProject.DirtyAspCoreLanguages.Add(AspClassName, IetfTag)
            Next
        Next MLProject
    End Sub

    ''' <summary>
    ''' Only controls-type nodes act: the component's project item is looked up by ComponentName and
    ''' the control is selected in the designer by FullName before the tool window is shown again.
    ''' Other node types do nothing.
    ''' </summary>
    Private Sub ShowControlsLine(Node As clsLanguageGridRow)
        If IsControls(Node.NodeType) Then
            Dim oPit = DirectCast(Node.MLProject.FormsAndControls.GetPitByInternalName(Node.ComponentName), EnvDTE.ProjectItem)
            ActivateControlInDesigner(Node.MLProject, oPit, Node.FullName)
            ShowToolWindow()
        End If
    End Sub

    ''' <summary>
    ''' Based on SourceSelect, set "TextForUpdate"
    ''' </summary>
    Private Sub GetTextsForCopyToCurrent(Nodes As List(Of clsLanguageGridRow), PreviewMode As Boolean)
        ' Loop on nodes (backwards)
        For RowIndex = Nodes.Count - 1 To 0 Step -1
            ' Tfu is only read after the ctSelectedLang case, which always assigns it on its first
            ' line, so no value carries over from an earlier loop pass.
            Dim Node = Nodes(RowIndex)
            ' Does it have text for the required language?
            Dim Tfu As ITranslation
            ' The current-text and copy-to-preview choices keep OriginalText as the update text.
            ' The selected-language choice looks up a stored translation. Any other SourceSelect
            ' leaves the node's TextForUpdate untouched.
            Select Case CopyInfo.SourceSelect
                Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview
                    Node.TextForUpdate = Node.OriginalText
                    Continue For
                Case enumCopySelect.ctSelectedLang
                    Tfu = Node.MLProject.TranslationStore.TranslationForIDAndLang(Node.StringId, CopyInfo.SourceLang.IetfTag)
                    If Tfu Is Nothing Then
                        ' In preview mode only, a missing translation in the selected language
                        ' falls back to the language given by CopyInfo.SourceLang for this
                        ' project. An empty tag means no fallback, so the result becomes a
                        ' zero-length string.
                        If PreviewMode Then
                            Dim PreviewLanguage = CopyInfo.SourceLang(Node.MLProject)
                            If PreviewLanguage.Length > 0 Then
                                Tfu = Node.MLProject.TranslationStore.TranslationForIDAndLang(Node.StringId, PreviewLanguage)
                            End If
                        End If
                    End If
                Case Else
                    Continue For
            End Select
            ' Example: if string ID 42 has no translation in the source language and no fallback,
            ' TextForUpdate is set to "" rather than keeping any earlier value. A later copy then
            ' writes empty text.
            If Tfu Is Nothing Then
                ' No, put zero-length string
                Node.TextForUpdate = ""
            Else
                ' Yes, use the translation
                Node.TextForUpdate = Tfu.Text
            End If
        Next RowIndex
    End Sub

    ''' <summary>
    ''' Commits TextForUpdate into OriginalText for every node. A node whose TextForUpdate was never
    ''' set here carries over whatever value it already held.
    ''' </summary>
    Private Sub CopyUpdateTextToOriginalText(Nodes As List(Of clsLanguageGridRow))
        For Each Node In Nodes
            Node.OriginalText = Node.TextForUpdate
        Next Node
    End Sub

    ''' <summary>
    ''' This is a pre-order walk, so each node is tested before its children and the current node's
    ''' descendants come right after it. The current node itself is never tested. If CurrentNode is
    ''' not in the tree, Nothing is returned; passing CurrentNodeFound as True searches from the
    ''' first row. A translation counts as missing when fewer translations are stored than the
    ''' project has languages. Example: 3 languages with 2 stored translations is a match.
    ''' </summary>
    Private Function FindNextMissingTranslation(Nodes As TreeGridViewVirtual.TreeGridNodeCollection, CurrentNode As clsLanguageGridRow, ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        For Each Node2 As clsLanguageGridRow In Nodes
            If CurrentNodeFound Then
                If IsEnabled(Node2.NodeType) AndAlso Node2.MLProject.TranslationStore.CountForId(Node2.StringId) < Node2.MLProject.Languages.Count Then
                    Return Node2
                End If
            ElseIf Node2 Is CurrentNode Then
                CurrentNodeFound = True
            End If
            ' Recursion passes CurrentNodeFound ByRef, so finding the current node deep in one
            ' branch makes the search continue through the rest of the tree. The first hit at any
            ' depth returns immediately.
            If Node2.Nodes.Count > 0 Then
                Dim x2 = FindNextMissingTranslation(Node2.Nodes, CurrentNode, CurrentNodeFound)
                If x2 IsNot Nothing Then Return x2
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same walk as FindNextMissingTranslation, but a row matches only if its project includes
    ''' IetfTag and has no translation in that language. Rows from projects without the language are
    ''' never reported.
    ''' </summary>
    Private Function FindNextMissingTranslationInLanguage(Nodes As TreeGridViewVirtual.TreeGridNodeCollection, IetfTag As String, CurrentNode As clsLanguageGridRow, ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        For Each Node4 As clsLanguageGridRow In Nodes
            If CurrentNodeFound Then
                If IsEnabled(Node4.NodeType) _
                AndAlso Node4.MLProject.Languages.ExistsByIetfTag(IetfTag) _
                AndAlso Node4.MLProject.TranslationStore.TranslationForIDAndLang(Node4.StringId, IetfTag) Is Nothing Then
                    Return Node4
                End If
            ElseIf Node4 Is CurrentNode Then
                CurrentNodeFound = True
            End If
            If Node4.Nodes.Count > 0 Then
                Dim x4 = FindNextMissingTranslationInLanguage(Node4.Nodes, IetfTag, CurrentNode, CurrentNodeFound)
                If x4 IsNot Nothing Then Return x4
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same walk. A row matches as soon as any stored translation for its ID has out-of-date
    ''' status; the inner loop stops at the first one found.
    ''' </summary>
    Private Function FindNextOutOfDateTranslation(Nodes As TreeGridViewVirtual.TreeGridNodeCollection, CurrentNode As clsLanguageGridRow, ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim Node6 As clsLanguageGridRow
        For Each Node6 In Nodes
            If CurrentNodeFound Then
                If IsEnabled(Node6.NodeType) Then
                    Dim OutOfDate As Boolean = False
                    For Each Tr In Node6.MLProject.TranslationStore.TranslationsForID(Node6.StringId)
                        If Tr.Status = ITranslation.enumTranslationStatus.tsOutOfDate Then
                            OutOfDate = True
                            Exit For
                        End If
                    Next Tr
                    If OutOfDate Then Return Node6
                End If
            ElseIf Node6 Is CurrentNode Then
                CurrentNodeFound = True
            End If
            If Node6.Nodes.Count > 0 Then
                Dim x6 = FindNextOutOfDateTranslation(Node6.Nodes, CurrentNode, CurrentNodeFound)
                If x6 IsNot Nothing Then Return x6
            End If
        Next
        Return Nothing
    End Function

    Private Function FindNextLineBreakConflict(Nodes As TreeGridViewVirtual.TreeGridNodeCollection, CurrentNode As clsLanguageGridRow, ByRef CurrentNodeFound As Boolean) As clsLanguageGridRow
        Dim Node5 As clsLanguageGridRow
        For Each Node5 In Nodes
            If CurrentNodeFound Then
                If IsEnabled(Node5.NodeType) Then
                    Dim ConflictFound As Boolean = False
                    ' The test is whether CR or LF appears anywhere, each character checked
                    ' separately, so a lone LF counts as a line break. Example: the original "A" &
                    ' vbCrLf & "B" against a translation "A B" is a conflict. A multi-line
                    ' original with an empty translation is also a conflict.
                    Dim HasLineBreak = Node5.OriginalText.IndexOfAny(vbCrLf.ToCharArray) >= 0
                    For Each Tr In Node5.MLProject.TranslationStore.TranslationsForID(Node5.StringId)
                        Dim TranslationHasLineBreak = Tr.Text.IndexOfAny(vbCrLf.ToCharArray) >= 0
                        If HasLineBreak <> TranslationHasLineBreak Then
                            ConflictFound = True
                            Exit For
                        End If
                    Next Tr
                    If ConflictFound Then Return Node5
                End If
            ElseIf Node5 Is CurrentNode Then
                CurrentNodeFound = True
            End If
            If Node5.Nodes.Count > 0 Then
                Dim x5 = FindNextLineBreakConflict(Node5.Nodes, CurrentNode, CurrentNodeFound)
                If x5 IsNot Nothing Then Return x5
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The grids are repainted after the flag flips so existing cells pick up the new colour
    ''' setting at once. Any failure is passed to ShowErrorAndCleanUpAsync.
    ''' </summary>
    Private Sub cmiUseBackgroundColours_Click(sender As Object, e As EventArgs) Handles cmiUseBackgroundColours.Click
        Try
            ' Toggle the option flag
            AddInSettings.TranslationStatusColours = Not AddInSettings.TranslationStatusColours

            ' Refresh the grids
            tgvControlsGlobal.Refresh()
            tgvSourceGlobal.Refresh()
            tgvResourcesGlobal.Refresh()
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the colour toggle, for the status tooltip flag.
    ''' </summary>
    Private Sub cmiUseStatusTooltip_Click(sender As Object, e As EventArgs) Handles cmiUseStatusTooltip.Click
        Try
            ' Toggle the option flag
            AddInSettings.TranslationStatusTooltips = Not AddInSettings.TranslationStatusTooltips

            ' Refresh the grids
            tgvControlsGlobal.Refresh()
            tgvSourceGlobal.Refresh()
            tgvResourcesGlobal.Refresh()
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a diagnostic dump of the node and its grid row to the log. The whole dump sits in one
    ''' Try, so the first property that throws ends logging with a single exception line instead of
    ''' raising an error.
    ''' </summary>
    Private Sub LogNodeInformation(Node As clsLanguageGridRow)
        Try
            Log("Node properties ------------------------------")
            Log("Node.NodeType          = 0x{0:X} = {1}", Node.NodeType, Node.NodeType.ToString)
            Log("Node.StringID          = {0}", Node.StringId)
            Log("Node.OriginalText      = {0}", Node.OriginalText)
            Log("Node.Name              = {0}", Node.Name)
            Log("Node.FullName          = {0}", Node.FullName)
            Log("Node.IsHidden          = {0}", Node.IsHidden)
            Log("Node.IsHiddenBlock     = {0}", Node.IsHiddenBlock)
            Log("Node.IsVerbatim        = {0}", Node.IsVerbatim)
            Log("Node.ContainsLineBreak = {0}", Node.ContainsLineBreak)
            Log("Node.ComponentName     = {0}", Node.ComponentName)
            Log("Node.Comment           = {0}", Node.Comment)
            Log("Node.TextForUpdate     = {0}", Node.TextForUpdate)
            Log("TreeGridNode properties")
            Log("Node._grid             = {0}", Node.Grid.Name)
            Log("Node.VirtualIndex      = {0}", Node.VirtualIndex)
            Log("Node.IsExpanded        = {0}", Node.IsExpanded)
            Log("Node.IsRoot            = {0}", Node.IsRoot)
            Log("Parent node properties")
            If Node.Parent Is Nothing Then
                Log("No Parent")
            Else
                Log("Parent._grid           = {0}", Node.Parent.Grid.Name)
                Log("Parent.VirtualIndex    = {0}", Node.Parent.VirtualIndex)
                Log("Parent.IsExpanded      = {0}", Node.Parent.IsExpanded)
                Log("Parent.IsRoot          = {0}", Node.Parent.IsRoot)
                If Node.Parent.IsSited Then
                    Log("Parent.DataGridView    = {0}", Node.Parent.Grid.Name)
                Else
                    Log("Parent.DataGridView    = (not sited)")
                End If
            End If
            Log("DataGridViewRow properties")
            If Node.IsSited Then
                Log("Node.DataGridView      = {0}", Node.Grid.Name)
            Else
                Log("Node.DataGridView      = (not sited)")
            End If

            ' Each TryCast section logs only when the node or its AssociatedObject is of that
            ' type, and more than one section can apply to the same node.
            Dim snX = TryCast(Node, clsSourceNode)
            Dim cnX = TryCast(Node, clsControlsNodeBase)
            Dim hsiX = TryCast(Node.AssociatedObject, HtmlStringInfo)
            Dim xnX = TryCast(Node, clsXamlNode)
            Log("Node type specific properties")
            If cnX IsNot Nothing Then
                Log("Controls node properties")
                Log("SimpleName             = {0}", cnX.SimpleName)
                Log("ArrayIndexOrCount      = {0}", cnX.ArrayIndexOrCount)
                Log("ResourceName           = {0}", cnX.ResourceName)
                Log("ControlsScanID         = {0}", cnX.ControlsScanID)
                Log("ProgID                 = {0}", cnX.ProgID)
                Log("CompilerName           = {0}", cnX.CompilerName)
            End If
            If snX IsNot Nothing Then
                Log("Source node properties")
                Log("LineNumber             = {0}", snX.LineNumber)
                Log("IndexOnLine            = {0}", snX.IndexOnLine)
                Log("StartOfStatement       = {0}", snX.ParserInfo.StartOfStatement)
                Log("EndOfStatement         = {0}", snX.ParserInfo.EndOfStatement)
                Log("SourceScanID           = {0}", snX.SourceScanID)
                Log("FunctionName           = {0}", snX.FunctionName)
                Log("RelativeLineNumber     = {0}", snX.RelativeLineNumber)
            End If
            If hsiX IsNot Nothing Then
                Log("ASP node properties")
                Log("AspNodeType            = {0}", hsiX.AspNodeType.ToString)
            End If
            If xnX IsNot Nothing Then
                Log("XPath                  = {0}", xnX.XPath)
            End If

            ' Get the cell
            Dim oRow As DataGridViewRow = Nothing
            ' The grid row is fetched only for a sited node, using VirtualIndex as the row index.
            ' Otherwise the cell section reports that there is no cells collection.
            If Node.IsSited Then
                oRow = Node.Grid.Rows(Node.VirtualIndex)
            End If
            Log("Cell properties")
            If oRow Is Nothing OrElse oRow.Cells Is Nothing Then
                Log("No cells collection")
            Else
                Log("Row.Cells.Count        = {0}", oRow.Cells.Count)
                If oRow.Cells.Count > 0 Then
                    If oRow.Cells(0).DataGridView IsNot Nothing Then
                        Log("Row.Cells(0).DataGridView = {0}", oRow.Cells(0).DataGridView.Name)
                    Else
                        Log("Row.Cells(0).DataGridView = NULL")
                    End If
                End If
            End If
            Log("----------------------------------------------")

        Catch oEx As Exception
            Log("Exception in LogNodeInformation")
        End Try
    End Sub

    ''' <summary>
    ''' With no active projects the result is Nothing and with one it is that project. Only with
    ''' several does it fall back to the fuller lookup in GetCurrentProjectItemAndProject.
    ''' </summary>
    Private Function PseudoCurrentProject() As ProjectInfoEx
        Select Case ActiveProjects.Count
            Case 0
                Return Nothing
            Case 1
                Return ActiveProjects(0)
            Case Else
                Dim CurrentProjectItem As EnvDTE.ProjectItem = Nothing
                Dim CurrentMLProject As ProjectInfoEx = Nothing
                GetCurrentProjectItemAndProject(CurrentProjectItem, CurrentMLProject)
                Return CurrentMLProject
        End Select
    End Function

    Private Sub GetCurrentProjectItemAndProject(ByRef CurrentPit As EnvDTE.ProjectItem, ByRef CurrentMLProject As ProjectInfoEx)

        ' Both outputs are reset first, so with no active projects the caller gets Nothing for
        ' each.
        CurrentPit = Nothing
        CurrentMLProject = Nothing
        Dim oDoc As Document = Nothing

        If ActiveProjects.Count > 0 Then
            Dim oPit As EnvDTE.ProjectItem = Nothing
            Try
                ' Reading ActiveDocument can throw. That case is treated the same as having no
                ' active document.
                oDoc = oDte.ActiveDocument
            Catch oEx As Exception
                ' If there is no window open with a current filecodemodel (such as a .cs file),
                ' then this will throw an exception.
                oDoc = Nothing
            End Try
            If oDoc Is Nothing Then
                ' Maybe the active window is the solution explorer, in any case act as if there were no filecodemodel
            Else
                oPit = oDoc.ProjectItem
                If oPit Is Nothing Then
                    ' Again, no ProjectItem
                Else
                    Dim MlMatch As ProjectInfoEx = Nothing
                    ' Only the first active project that contains the document's item counts. A
                    ' document outside every active project leaves CurrentPit as Nothing.
                    For Each MlProject In ActiveProjects
                        If MlProject.ContainsProjectItem(oPit) Then
                            MlMatch = MlProject
                            Exit For
                        End If
                    Next MlProject
                    If MlMatch IsNot Nothing Then
                        CurrentPit = oPit
                        ' Only CurrentPit is taken from the match. CurrentMLProject stays Nothing,
                        ' so the project is still chosen by the fallback below.
                        CurrentMLProject = Nothing ' Makes no difference until some languages include a project
                    End If
                End If
            End If

            ' Fallback order: the single active project; otherwise the project of the current row
            ' in the grid for the current tab; otherwise the first active project. Example: with
            ' two projects and the Source tab showing a row from the second, the second is
            ' returned.
            If CurrentMLProject Is Nothing Then
                If ActiveProjects.Count = 1 Then
                    ' if there is only one project, use it
                    CurrentMLProject = ActiveProjects(0)
                Else
                    ' look at which grid last had the focus
                    ' Select the project for the language grid
                    Dim lglr As clsLanguageGridRow = Nothing
                    ' A tab index other than the three grid tabs leaves lglr as Nothing, which
                    ' ends in the first active project.
                    Select Case CType(UITabIndex, enumTabNumbers)
                        Case enumTabNumbers.tnControls
                            lglr = DirectCast(tgvControlsGlobal.CurrentNode, clsLanguageGridRow)
                        Case enumTabNumbers.tnSource
                            lglr = DirectCast(tgvSourceGlobal.CurrentNode, clsLanguageGridRow)
                        Case enumTabNumbers.tnResources
                            lglr = DirectCast(tgvResourcesGlobal.CurrentNode, clsLanguageGridRow)
                    End Select
                    If lglr IsNot Nothing Then
                        CurrentMLProject = lglr.MLProject
                    End If
                    If CurrentMLProject Is Nothing Then
                        CurrentMLProject = ActiveProjects(0)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets ColumnVisible on every active language, then every language text column in all three
    ''' grids, then refreshes the menu check marks so they match.
    ''' </summary>
    Private Sub ShowAllOrNoLanguageColumns(ShowThem As Boolean)
        ' Tell the children which columns are visible
        For Each mci In ActiveLanguages
            mci.ColumnVisible = ShowThem
        Next mci
        For Each dc In tgvControlsGlobal.Columns
            ' Columns are enumerated as Object. The double TryCast skips any column that is not a
            ' language text column.
            Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
            If dgvc IsNot Nothing Then
                dgvc.Visible = ShowThem
            End If
        Next
        For Each dc In tgvSourceGlobal.Columns
            Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
            If dgvc IsNot Nothing Then
                dgvc.Visible = ShowThem
            End If
        Next
        For Each dc In tgvResourcesGlobal.Columns
            Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
            If dgvc IsNot Nothing Then
                dgvc.Visible = ShowThem
            End If
        Next
        ' Update cmiShowColumns(i).Checked
        For Each cmi In LanguageColumnsMenuItems
            Dim cmiX = TryCast(cmi, ColumnMenuItem)
            If cmiX IsNot Nothing Then
                cmiX.UpdateChecked()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies one menu item's checked state into its language and applies it to that language's
    ''' column in each grid. Only the first column with a matching IetfTag in each grid is changed.
    ''' A menu item with no language does nothing.
    ''' </summary>
    Private Sub UpdateLanguageVisible(cmi As ColumnMenuItem)
        Try
            Dim mci = cmi.mci
            If mci IsNot Nothing Then
                mci.ColumnVisible = cmi.IsChecked
                For Each dc In tgvControlsGlobal.Columns
                    Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
                    If dgvc IsNot Nothing AndAlso dgvc.LanguageIetfTag = mci.IetfTag Then
                        dgvc.Visible = mci.ColumnVisible
                        Exit For
                    End If
                Next
                For Each dc In tgvSourceGlobal.Columns
                    Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
                    If dgvc IsNot Nothing AndAlso dgvc.LanguageIetfTag = mci.IetfTag Then
                        dgvc.Visible = mci.ColumnVisible
                        Exit For
                    End If
                Next
                For Each dc In tgvResourcesGlobal.Columns
                    Dim dgvc = TryCast(TryCast(dc, DataGridViewColumn), clsDgvLanguageTextColumn)
                    If dgvc IsNot Nothing AndAlso dgvc.LanguageIetfTag = mci.IetfTag Then
                        dgvc.Visible = mci.ColumnVisible
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try

    End Sub

    ''' <summary>
    ''' The handler is attached to an event reached through the MLRuntime type, not through an
    ''' instance. Removing it on dispose stops ml_UpdateControls from running on a disposed control
    ''' when the language changes.
    ''' </summary>
    Private Sub ctlToolWindow_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Stop catching events

        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    Private Sub SetupColours()
    End Sub

    ''' <summary>
    ''' Scans WPF forms and controls that have a designer, are not ignored modules and whose main
    ''' file exists. The highest ID returned by XamlParser is stored, e.g. files giving 5 and 12
    ''' store 12.
    ''' </summary>
    Private Sub GetMaxMLIdForXaml(MLProject As ProjectInfoEx)
        Log("GetMaxMLIdForXaml()")
        ' Starting at -1 means a project with no eligible XAML file stores -1 in MaxMLIdForXaml.
        Dim MaxMLIdForXaml As Integer = -1
        For Each f In MLProject.FormsAndControls.WithDesigner
            If MLProject.ProjectInfo.IsIgnoredModule(f.InternalName) Then
                ' skip it
            Else
                If IsWPF(f.UiType) Then
                    If f.MainFile.FileExists Then
                        ' Overkill really but it does allow us to use the same code as we will
                        ' use in the next part of this project
                        Dim i As Integer = XamlParser.GetMaxMLIdForXamlInFile(f)
                        If i > MaxMLIdForXaml Then
                            MaxMLIdForXaml = i
                        End If
                    End If
                End If
            End If
        Next f
        MLProject.MaxMLIdForXaml = MaxMLIdForXaml
    End Sub

End Class
