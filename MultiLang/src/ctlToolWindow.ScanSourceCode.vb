' Rebuilds the source-code branch of the project's translation tree. ScanSourceCodeAsync discards
' the old source nodes and their string-ID index entries, then walks the project's files: code
' files go to ScanSourceCodeSingleComponentAsync, and .cshtml/.vbhtml views go to a Razor parser,
' with each file worth ten progress units. The pass runs with bulk update on the translation store
' and with grid renumbering suspended. Both are released only after the tree has been sorted and
' expanded on the main thread. FromDbSourceCodeSingleComponentAsync rebuilds one file's nodes from
' cached scan rows instead of rescanning.
Option Strict Off

Imports MultiLangBase
Imports MultiLangCS
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUtil
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports DocumentFormat.OpenXml.Office2010.Word
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLangCommon

Imports MultiLangOnline
Imports TreeGridViewVirtual
Imports Range = EnvDTE.Range

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Private Async Function ScanSourceCodeAsync(MLProject As ProjectInfoEx) As Task
        Log("ScanSourceCode")

        Await SetTabIndexAsync(enumTabNumbers.tnSource)

        MLProject.GetFunctionsInSourceFiles()

        ' The bar's range is ten units per file, which matches the 10 passed to each single-file
        ' scan and the SetProgressBar call after each file. For example, 4 files give a maximum of
        ' 40, and the bar is set to 10, 20, 30 and 40.
        InitProgressBar(10 * MLProject.FormsAndControls.Files.Count, String.Format(ml_string(238, "Scanning Source Code: {0}"), MLProject.ProjectName))

        ' Old cached results are cleared so that this scan can fill the cache again; it is saved
        ' after the loop.
        If AddInSettings.CacheAdditionalInformation Then
            MLProject.ClearSourceScanResults()
        End If

        ' Bulk update and suspended renumbering are paired with DecrementBulkUpdateAsync and
        ' ResumeRenumberingOnMainThreadAsync at the end.
        MLProject.TranslationStore.IncrementBulkUpdate()
        tgvSourceGlobal.SuspendRenumbering()

        ' Entries are removed from the string-ID index before the nodes are cleared, so the index
        ' keeps no references to discarded nodes.
        MLProject.RemoveNodesFromStringIDIndex(MLProject.RootNodeSource.Nodes)
        MLProject.RootNodeSource.Nodes.Clear()

        Dim NumFilesScanned As Integer = 0
        Dim rzp As clsRazorParser
        For Each cf As clsFile In MLProject.FormsAndControls.Files
            If cf.CodeFile Then
                Await ScanSourceCodeSingleComponentAsync(cf, 10)
            Else
                Dim dotExt As String = cf.DotExtension
                ' The third argument makes the extension comparison ignore case.
                If String.Compare(dotExt, ".cshtml", True) = 0 OrElse String.Compare(dotExt, ".vbhtml", True) = 0 Then
                    ' Each Razor file gets its own parser, and the Finally block disposes it even
                    ' if the scan throws.
                    rzp = New clsRazorParser
                    Try
                        Dim rgn As clsLanguageGridRow = Await rzp.ScanRazorSingleComponentAsync(cf, 10, MLProject)
                        If rgn IsNot Nothing Then
                            ' The grid's hidden-node setting is reapplied only when the parser
                            ' returns a node.
                            tgvSourceGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties
                        End If
                    Finally
                        rzp?.Dispose()
                    End Try
                End If
            End If

            ' Every file is counted, including those that are neither code nor Razor, so the bar
            ' reaches its full range.
            NumFilesScanned += 1
            SetProgressBar(10 * NumFilesScanned)
        Next

        If AddInSettings.CacheAdditionalInformation Then
            MLProject.SaveSourceScanResults()
        End If

        ' The steps below work on the tree grid, so they must run on the UI thread.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Await CollapseOnMainThreadAsync(MLProject.RootNodeSource)

        MLProject.RootNodeSource.Nodes.Sort(AddressOf clsLanguageGridRow.CompareNames)

        Await ExpandAllOnMainThreadAsync(tgvSourceGlobal, MLProject.RootNodeSource)
        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

        Await ResumeRenumberingOnMainThreadAsync(tgvSourceGlobal)
    End Function

    ''' <summary>
    ''' Recreates one file's source nodes from cached scan rows whose ModuleName equals the file's
    ''' InternalName. The nodes go under the file's component node, which is dropped when it ends up
    ''' empty.
    ''' </summary>
    Private Async Function FromDbSourceCodeSingleComponentAsync(cf As clsFile, ssrDataTable As SourceScanResultsCache.SourceScanResultsDataTable) As Task
        Dim mlproject As ProjectInfoEx = cf.MLProject
        Dim ModuleName As String
        Dim ProgrammingLanguage As enumProgrammingLanguage
        Dim AbsolutePath As String = cf.InternalName

        ModuleName = AbsolutePath
        ProgrammingLanguage = mlproject.ProgrammingLanguage

        ' Find or create FoundResourceComponentNode
        Dim ComponentNode As clsLanguageGridRow = FindOrCreateEmptyComponentNode(mlproject.RootNodeSource.Nodes, cf)

        If True Then
            ' Single quotes are doubled for the DataTable.Select filter literal, so a path such as
            ' a'b.vb becomes a''b.vb.
            Dim escapedModuleName As String = Replace(AbsolutePath, "'", "''")
            ' Rows are ordered by line and then by column, so child nodes are added in source
            ' order.
            Dim sorted() As SourceScanResultsCache.SourceScanResultsRow =
                ssrDataTable.Select(String.Concat("ModuleName = '", escapedModuleName, "'"), "LineNumber, ColumnNumber")


            For Each SSRRow In sorted

                Dim LineNumber As Integer = SSRRow.LineNumber
                Dim stringId As Integer
                Dim nodeType As enumNodeType
                Dim OriginalText As String = SSRRow.OriginalText

                If AddInSettings.ShowDetailedProgress Then
                    ProgressBarService.GetService.ProgressText = String.Format("{0} Line {1}", ModuleName, LineNumber)
                End If
                ' A null StringID gives a disabled node with ID -1. Otherwise the ID is created in
                ' the translation store if it is missing, so the node always refers to an existing
                ' entry.
                If SSRRow.IsStringIDNull Then
                    stringId = -1
                    nodeType = enumNodeType.ntSourceCodeStringDisabled
                Else
                    stringId = SSRRow.StringID
                    nodeType = enumNodeType.ntSourceCodeStringEnabled
                    If mlproject.TranslationStore.GetStringID(stringId) Is Nothing Then
                        Log("Adding new StringID {0} to project database", stringId)
                        Await mlproject.TranslationStore.NewStringIDAsync(stringId)
                    End If
                End If

                Dim IsHiddenString As Boolean
                Dim IsHidden As Boolean
                Dim IsVerbatim As Boolean

                ' A missing flag in the cache counts as False.
                If SSRRow.IsIsHiddenNull Then
                    IsHidden = False
                Else
                    IsHidden = SSRRow.IsHidden
                End If
                If SSRRow.IsIsHiddenStringNull Then
                    IsHiddenString = False
                Else
                    IsHiddenString = SSRRow.IsHiddenString
                End If
                If SSRRow.IsIsVerbatimNull Then
                    IsVerbatim = False
                Else
                    IsVerbatim = SSRRow.IsVerbatim
                End If
                Dim FunctionName As String
                If SSRRow.IsCodeElementNull() Then
                    FunctionName = ""
                Else
                    FunctionName = SSRRow.CodeElement
                End If
                Dim RelativeLineNumber As Integer
                ' A missing value becomes -1, and the label logic treats any value up to 0 as
                ' having no offset.
                If SSRRow.IsRelativeLineNumberNull() Then
                    RelativeLineNumber = -1
                Else
                    RelativeLineNumber = SSRRow.RelativeLineNumber
                End If
                Dim NamedResourceId As String
                ' A named resource forces the enabled named-resource node type, even when StringID
                ' was null.
                If SSRRow.IsNamedResourceNull Then
                    NamedResourceId = Nothing
                Else
                    NamedResourceId = SSRRow.NamedResource
                    nodeType = enumNodeType.ntNamedResourceEnabled
                End If

                Dim Label As String
                If FunctionName.IsNullOrEmpty Then
                    Label = String.Format(ml_string(1211, "Line {0}"), LineNumber)
                ElseIf RelativeLineNumber <= 0 Then
                    Label = String.Format("{0}", FunctionName)
                Else
                    Label = String.Format("{0}+{1}", FunctionName, RelativeLineNumber)
                End If

                If IsRazor(nodeType) Then
                    Dim rrn As New clsRazorNode(nodeType, cf.MLProject, Label, ModuleName, cf)
                    Dim rsl As New System.Web.Razor.Text.SourceLocation(0, LineNumber, SSRRow.ColumnNumber)
                Else
                    Dim sn As New clsSourceNode(nodeType, cf.MLProject, Label, ModuleName, cf)
                    ' The node is attached to the component before its fields are filled in.
                    ComponentNode.Nodes.Add(sn)
                    sn.IsHidden = IsHidden
                    sn.IsHiddenString = IsHiddenString
                    sn.OriginalText = OriginalText
                    sn.StringId = stringId
                    sn.IsVerbatim = IsVerbatim
                    sn.FullName = NamedResourceId
                    sn.LineNumber = LineNumber
                    sn.IndexOnLine = SSRRow.IndexOnLine
                    sn.SourceScanID = SSRRow.SourceScanID
                    sn.FunctionName = FunctionName
                    sn.RelativeLineNumber = RelativeLineNumber
                    ' AndAlso short-circuits, so the flag is read only when it is not null.
                    sn.IsInterpolatedString = (Not SSRRow.IsIsInterpolatedStringNull) AndAlso SSRRow.IsInterpolatedString

                    sn.ClassName = If(SSRRow.IsClassNameNull, "", SSRRow.ClassName)
                    sn.IsController = (Not SSRRow.IsIsControllerNull) AndAlso SSRRow.IsController

                    sn.SortKey = String.Format("{0}_{1}_{2:D5}_{3:D5}", mlproject.ProjectName, ModuleName, LineNumber, SSRRow.IndexOnLine)
                End If

                ' The bar advances one step per cached row.
                IncrementProgressBar()
            Next
        End If

        ' Remove ComponentNode if it has no children
        If ComponentNode.Nodes.Count = 0 Then
            ' Files that yielded no strings are removed from the tree.
            mlproject.RootNodeSource.Nodes.Remove(ComponentNode)
            ComponentNode = Nothing
        Else
            ' The component is marked hidden only if every child is hidden by IsHidden,
            ' IsHiddenString or IsHiddenBlock.
            Dim SeemsHidden As Boolean = True
            ' Walk through the children to see if any are visible.
            For Each chld As clsLanguageGridRow In ComponentNode.Nodes
                If Not chld.IsHidden AndAlso Not chld.IsHiddenString AndAlso Not chld.IsHiddenBlock Then
                    SeemsHidden = False
                    Exit For
                End If
            Next
            ComponentNode.IsHidden = SeemsHidden
        End If
    End Function

End Class
