Option Strict Off
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.TextManager.Interop

Imports EnvDTE
Imports EnvDTE80

Imports System.IO
Imports PowerCollections
Imports System.Reflection

Imports MultiLangServices
Imports MultiLangDteUtil
Imports MultiLangProject

Imports MultiLangCodeParser
Imports Window = EnvDTE.Window
Imports TreeGridViewVirtual

Imports Microsoft.CodeAnalysis

Imports Microsoft.VisualBasic.CompilerServices
Imports System.Threading
Imports MultiLangCommon
Imports DocumentFormat.OpenXml.Office.Word
Imports OpenXml.Extensions
Imports Microsoft.VisualStudio.Text.Editor
Imports System.Windows.Documents
Imports Microsoft.CodeAnalysis.Text
Imports Prodige.Drawing

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Reads cf.Pit and cf.MLProject. When StringIDs is Nothing, all enabled nodes of the component
    ''' are copied; otherwise only the listed IDs are copied.
    ''' </summary>
    Friend Async Function CopyToCurrentForSourceAsync(cf As clsFile, Optional StringIDs As ICollection(Of Integer) = Nothing) As System.Threading.Tasks.Task
        '// we are already on the main thread
        Dim pit As EnvDTE.ProjectItem = cf.Pit
        Dim gRows As New List(Of clsLanguageGridRow)
        Dim FoundDisabled As Boolean = False
        If StringIDs Is Nothing Then
            GetEnabledNodesForComponentInSourceTree(cf.MLProject, cf.InternalName, gRows)
        Else
            GetEnabledNodesForComponentStringIDsInSourceTree(cf.MLProject, cf.InternalName, StringIDs, gRows)
        End If
        ' No rows means nothing is written, cached or invalidated.
        If gRows.Count > 0 Then
            For Each gRow In gRows
                ' Any row whose node type fails IsNamedResourceEnabled makes the source file
                ' itself get edited below.
                If Not IsNamedResourceEnabled(gRow.NodeType) Then
                    FoundDisabled = True
                End If
            Next
            If FoundDisabled Then
                ' The item is checked out before either editing path runs, so both the Roslyn and
                ' text-view routes write to a checked-out file.
                Dim proj As MultiLangProject.ProjectInfoEx = cf.MLProject
                Call modGlobal.CheckOutProjectItem(pit)
                ' The Roslyn document is matched by file name here; if the project has no Roslyn
                ' model or no match, the text-view path below is used instead.
                Dim doc As Microsoft.CodeAnalysis.Document = proj.RoslynProject?.Documents.FirstOrDefault(Function(d) d.Name = cf.Pit?.Name)
                If doc IsNot Nothing Then
                    '// first do a quick update of all line numbers and PathNames
                    Dim st As SyntaxTree = Await doc.GetSyntaxTreeAsync()
                    Dim stRoot = st.GetRoot()
                    Dim SourceText = Await doc.GetTextAsync()
                    Dim LinesChanged As Boolean = Await LineNumberCorrectMultipleRoslynAsync(gRows, proj, cf.InternalName, cf, st, stRoot, SourceText, True)
                    '// redefine doc because it may have been changed by the above code!
                    doc = proj.RoslynProject.Documents.FirstOrDefault(Function(f) f.FilePath = cf.FullPath)

                    ' Line correction can change which rows exist or where they point, so the row
                    ' list is rebuilt with the same query as at the start before texts are
                    ' fetched.
                    If LinesChanged Then
                        gRows = New List(Of clsLanguageGridRow)
                        If StringIDs Is Nothing Then
                            GetEnabledNodesForComponentInSourceTree(cf.MLProject, cf.InternalName, gRows)
                        Else
                            GetEnabledNodesForComponentStringIDsInSourceTree(cf.MLProject, cf.InternalName, StringIDs, gRows)
                        End If
                    End If
                    GetTextsForCopyToCurrent(gRows, False)
                    Await UpdateNodesInSourceCodeRoslynCoreAsync(cf, doc, gRows)
                    CopyUpdateTextToOriginalText(gRows)
                Else
                    ' The wrapper is disposed only after SaveConditional, so the edits made
                    ' through it can be saved first.
                    Using tvw As New TextViewWrapper(pit, False)
                        '// first do a quick update of all line numbers and PathNames
                        Dim LinesChanged As Boolean = Await LineNumberCorrectMultipleAsync(gRows, cf.MLProject, cf.InternalName, tvw, cf, False)
                        ' Same rebuild as the Roslyn branch: the rows must reflect the corrected
                        ' line numbers before UpdateNodesInSourceCodeNonRoslynCoreAsync writes
                        ' them.
                        If LinesChanged Then
                            gRows = New List(Of clsLanguageGridRow)
                            If StringIDs Is Nothing Then
                                GetEnabledNodesForComponentInSourceTree(cf.MLProject, cf.InternalName, gRows)
                            Else
                                GetEnabledNodesForComponentStringIDsInSourceTree(cf.MLProject, cf.InternalName, StringIDs, gRows)
                            End If
                        End If

                        GetTextsForCopyToCurrent(gRows, False)
                        Await UpdateNodesInSourceCodeNonRoslynCoreAsync(cf, gRows)
                        CopyUpdateTextToOriginalText(gRows)
                        tvw.SaveConditional()
                    End Using
                End If
            Else
                ' When every row's node type passes IsNamedResourceEnabled, no source is touched,
                ' and only the grid texts are copied and promoted to original.
                GetTextsForCopyToCurrent(gRows, False)
                CopyUpdateTextToOriginalText(gRows)
            End If
            ' Only this source-file path refreshes the scan results cache; the resources path does
            ' not.
            UpdateScanResultsCache(cf.MLProject, gRows)
            InvalidateNodes(gRows)
        End If

    End Function
    ''' <summary>
    ''' The rows are gathered and their texts fetched before the target file is chosen, so the file
    ''' name only decides where ResXUtil writes.
    ''' </summary>
    Friend Async Function CopyToCurrentForResourcesAsync(foc As clsFormOrControl, Optional StringIDs As ICollection(Of Integer) = Nothing) As System.Threading.Tasks.Task
        '// we are already on the main thread
        Dim gRows As New List(Of clsLanguageGridRow)
        ' This is the default target, kept for web pages, whose main file is exported to directly.
        Dim FileName As String = foc.MainPit.FileNames(0)
        Dim proj As MultiLangProject.ProjectInfoEx = foc.MLProject
        If StringIDs Is Nothing Then
            GetEnabledNodesForComponentInResourcesTree(proj, foc.InternalName, gRows)
        Else
            GetEnabledNodesForComponentStringIDsInResourcesTree(proj, foc.InternalName, StringIDs, gRows)
        End If
        GetTextsForCopyToCurrent(gRows, False)
        ' For other UI types the target is a .resx beside the main file. For example, InternalName
        ' "frmMain.vb" in a non-web project gives "<dir>\frmMain.resx". A web project keeps the
        ' full name, so "Default.aspx" gives "<dir>\App_LocalResources\Default.aspx.resx".
        If foc.UiType <> enumFormOrControl.WebPage AndAlso foc.UiType <> enumFormOrControl.WebPage Then
            Dim ResourceDirectory As String = Path.GetDirectoryName(foc.MainPit.FileNames(0))
            Dim ResourceFilename As String
            If proj.WebProject Then
                ResourceDirectory &= "\App_LocalResources"
                ResourceFilename = Path.GetFileName(foc.InternalName)
            Else
                ResourceFilename = Path.GetFileNameWithoutExtension(foc.InternalName)
            End If
            FileName = ResourceDirectory & "\" & ResourceFilename & ".resx"
        End If
        Log("Exporting to " & FileName)
        Await proj.ResXUtil.ExportSpecificNodesToOriginalResxAsync(FileName, foc.InternalName, gRows)
        ' Original texts are updated only after the export has completed.
        CopyUpdateTextToOriginalText(gRows)
        InvalidateNodes(gRows)
    End Function
    ''' <summary>
    ''' The exception is stored and shown after the Try block, so the error dialog is awaited
    ''' outside the Catch.
    ''' </summary>
    Private Async Sub cmiAdvancedCopy_Click(sender As Object, e As System.EventArgs) Handles cmiAdvancedCopy.Click
        Dim errx As Exception = Nothing
        Try
            Dim FileData As clsFile = Nothing
            Dim CurOriginalText As String = ""
            Dim ComponentName As String = ""
            ' Stays -1, with empty text and component name, when the menu was opened without a
            ' clicked node.
            Dim StringID As Integer = -1
            Dim MLProject As MultiLangProject.ProjectInfoEx = Nothing
            If MouseClickNode IsNot Nothing Then
                CurOriginalText = MouseClickNode.OriginalText
                ComponentName = MouseClickNode.ComponentName
                StringID = MouseClickNode.StringId
                MLProject = MouseClickNode.MLProject
                ' A file is looked up only when the clicked node names a component, so FileData
                ' stays Nothing for nodes without one.
                If MLProject IsNot Nothing AndAlso ComponentName.Length > 0 Then
                    FileData = Await MLProject.FormsAndControls.Files.FindByInternalName(ComponentName)
                End If
            Else
                ' Without a clicked node, PseudoCurrentProject supplies the project.
                MLProject = PseudoCurrentProject()
            End If
            ' CopyInfo records the tab, index, node, string ID, component and project of the click
            ' before the dialog opens.
            CopyInfo.CurrentTab = CType(UITabIndex, enumTabNumbers)
            CopyInfo.CurrentIndex = MouseClickIndex
            CopyInfo.CurrentNode = MouseClickNode
            CopyInfo.StringID = StringID
            CopyInfo.ComponentName = ComponentName
            CopyInfo.MLProject = MLProject
            '// get to the main thread to show a dialog and take some action
            Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Using frm As New frmCopy
                ' The copy runs only when the dialog returns OK; cancelling leaves everything
                ' unchanged.
                If frm.ShowCopyDialog(MLProject, MouseClickLang, CurOriginalText, StringID, FileData) = System.Windows.Forms.DialogResult.OK Then
                    ' DoCopyOperationAsync fills this list, and StoreDirtyResourcesAsync then
                    ' receives the same rows.
                    Dim gRows As New List(Of clsLanguageGridRow)
                    Await DoCopyOperationAsync(gRows)
                    '// it dirties the MLProject
                    Await StoreDirtyResourcesAsync(gRows, MLProject)
                    MLProject.CheckForInconsistentCase()
                End If
            End Using
        Catch ex As Exception
            errx = ex
        End Try
        If errx IsNot Nothing Then Await ShowErrorAndCleanUpAsync(errx, "Unhandled error", True)
    End Sub

    ''' <summary>
    ''' Searches forward from the clicked row for the next row with a missing translation and
    ''' selects it.
    ''' </summary>
    Private Async Sub cmiGotoNextMissingTranslation_Click(sender As Object, e As EventArgs) Handles cmiGotoNextMissingTranslation.Click
        Try
            Dim GoToFirst As Boolean = False
            Dim gRow As clsLanguageGridRow = Me.MouseClickNode
            ' Falls back to the grid's current row when the menu was not opened on a row.
            If gRow Is Nothing Then gRow = CType(Me.MouseClickGrid.CurrentNode, clsLanguageGridRow)
            Dim nextNode As clsLanguageGridRow = FindNextMissingTranslation(MouseClickGrid.Nodes, gRow, GoToFirst)
            ' A Nothing result means the search found no further missing translation, and only an
            ' information message is shown.
            If nextNode Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(419, "No (more) missing translations found."), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                '// now ensure visible, ensure parent expanded, and select it
                nextNode.ExpandParent()
                ' Clearing first leaves the found row as the only selected one.
                MouseClickGrid.ClearSelection()
                nextNode.Selected = True
                ' Scrolls using the row's virtual index in the grid, after ExpandParent has made
                ' the row part of the visible tree.
                modNewGridsUtil.EnsureRowVisible(MouseClickGrid, nextNode.VirtualIndex)
                ' Runs the same handling as a user click on the row, so dependent views follow the
                ' new selection.
                Await Me.UsageForm_NodeClickedAsync(nextNode)
            End If
        Catch ex As Exception
            Me.ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

End Class
