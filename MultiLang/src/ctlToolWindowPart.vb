' Scans a project's RC file and fills the resources grid with its string-table entries, and saves
' and restores the expand state of the controls grid through the project's HTML scan-results
' table. The RC scan runs in a fixed order: property pre-scan, clearing the controls grid, the RC
' scan itself, a re-initialisation when the scan reports one is needed, the post-scan of controls,
' and finally the rebuild of resource nodes from the collected string IDs. The store and restore
' methods share that results table and match top-level control nodes by component name.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Imports EnvDTE
Imports envdte80

Imports MultiLangCommon

Imports MultiLangBase.clsTextMapper

Imports MultiLangCodeParser
Imports MultiLangCodeParser.clsLocation.enumBracketType

Imports MultiLangDteUtil.TypeGuids
Imports MultiLangOnline

Imports MultiLangProject
Imports MultiLangProject.clsClassOrTypeInfo.eClassOrTypeType
Imports MultiLangProject.ProjectInfoExtensions

Imports MultiLangProjectDatabase

Imports MultiLangServices.ErrorMessageService

Imports MultiLangUtil
Imports MultiLangUtil.clsMultiLangRegex
Imports MultiLangUtil.ProcessUtils
Imports MultiLangUtil.ProjectUtils
Imports MultiLangUtil.StringUtils
Imports MultiLangUtil.TextLineUtils

Imports TreeGridViewVirtual

Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Threading


Imports VB = Microsoft.VisualBasic

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private Async Function ReinitAfterAddingLanguageAsync(MLProject As ProjectInfoEx, Optional InitColumns As Boolean = True) As Task
        Log("Reinitialising after adding a language")

        Me.CompareToResXMode = False

        ' Callers that rebuild the language columns themselves can pass False to skip this; the
        ' supported-cultures list is regenerated either way.
        If InitColumns Then
            Await InitLanguageColumnsAsync(Nothing)
        End If

        Await MLProject.GenerateSupportedCulturesListAsync()

        ' With exactly two languages, every form or control that has a designer is flagged dirty
        ' for the original IETF tag.
        If (MLProject.Languages().Count = 2) Then
            Dim NewLanguage = MLProject.OriginalIetfTag
            For Each Ctrl In MLProject.FormsAndControls.WithDesigner()
                Ctrl.SetDirtyLanguage(NewLanguage)
            Next
        End If

    End Function

    ''' <summary>
    ''' Scan the RC file of the project and show its string resources.
    ''' </summary>
    Private Async Function RcFileScanAsync(MLProject As ProjectInfoEx) As Task
        Log("RcFileScan()")

        Await ActionPreScanPropertiesAsync(MLProject)

        Call ActionPreScanControlsClearGrid(MLProject)

        ' The Ref wrapper lets the async RC scan report whether re-initialisation is needed, since
        ' Async functions cannot take ByRef parameters.
        Dim ReInitNeeded As New Ref(Of Boolean)(False)

        ' Filled by the RC scan; as a SortedSet it drops duplicates and yields ascending order, so
        ' IDs 105, 101, 101 later give nodes for 101 then 105.
        Dim IDsInStringTable As New SortedSet(Of Integer)

        Await MLProject.RcUtil.RcFileScanAsync(ReInitNeeded, IDsInStringTable)

        ' Runs before the post-scan, so the language columns are rebuilt before the controls are
        ' processed.
        If ReInitNeeded.Value Then
            Await ReinitAfterAddingLanguageAsync(MLProject)
        End If

        Await ActionPostScanControlsAsync(MLProject)

        Await ExpandOnMainThreadAsync(MLProject.RootNodeControls())

        Await ShowRCStringResourcesAsync(MLProject, IDsInStringTable)

    End Function

    Private Async Function ShowRCStringResourcesAsync(MLProject As ProjectInfoEx, IDsInStringTable As SortedSet(Of Integer)) As Task

        With MLProject.RootNodeResources
            ' Old rows are removed from the string-ID index before the node list is cleared, so
            ' the index keeps no entries for rows that have left the grid.
            MLProject.RemoveNodesFromStringIDIndex(.Nodes)
            .Nodes.Clear()

            For Each StringID As Integer In IDsInStringTable
                Dim StringEntry = MLProject.TranslationStore.GetStringID(StringID)
                ' IDs with no stored translations get no node.
                If (MLProject.TranslationStore.CountForId(StringEntry.ID) > 0) Then

                    Dim Name = StringEntry.ResourceName

                    Const NODETYPE = enumNodeType.ntResourceEnabled

                    Dim Node = New clsLanguageGridRow(NODETYPE, MLProject, Name, "Resources", .File, Nothing)

                    Node.IsHidden = False

                    Node.FullName = Name
                    Node.StringId = StringEntry.ID
                    Node.Comment = StringEntry.Comment

                    ' Original text is set only when the project's string table has this ID with
                    ' an entry for the original IETF tag; otherwise it stays unset.
                    If MLProject.StringTable IsNot Nothing AndAlso MLProject.StringTable.ContainsKey(StringEntry.ID) Then
                        If MLProject.StringTable(StringEntry.ID).Translations.ContainsKey(MLProject.OriginalIetfTag) Then
                            Node.OriginalText = MLProject.StringTable(StringEntry.ID).Translations(MLProject.OriginalIetfTag)
                        End If
                    End If

                    .Nodes.Add(Node)

                    ' A saved property in the Resources scope overrides the defaults: Selected
                    ' chooses the enabled or disabled node type and Hidden the visibility; without
                    ' one the node is enabled and visible.
                    Dim NodeProperty = MLProject.ProjectInfo.FindProperty("Resources", Name)
                    If NodeProperty IsNot Nothing Then
                        Node.IsHidden = NodeProperty.Hidden
                        If NodeProperty.Selected Then
                            Node.NodeType = enumNodeType.ntResourceEnabled
                        Else
                            Node.NodeType = enumNodeType.ntResourceDisabled
                        End If
                    Else
                        Node.NodeType = enumNodeType.ntResourceEnabled
                        Node.IsHidden = False
                    End If

                End If
            Next
        End With

        Await ExpandAllOnMainThreadAsync(tgvResourcesGlobal)

        ' Hidden nodes stay in the grid; this setting decides whether they are displayed.
        tgvResourcesGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties

    End Function

    Private Async Function StoreHtmlExpandStatusAndOriginalTextAsync(MLProject As ProjectInfoEx) As Task

        ' The exception is held and the dialog awaited after the Try block because Visual Basic
        ' does not allow Await inside a Catch block.
        Dim ExceptionWas As Exception = Nothing
        Try
            ' Previous results are cleared first, so the saved table holds only what InitHtmlCache
            ' adds from the current top-level nodes.
            Dim Table = MLProject.ClearHtmlScanResults()

            If MLProject IsNot Nothing AndAlso MLProject.RootNodeControls IsNot Nothing AndAlso MLProject.RootNodeControls.Nodes IsNot Nothing AndAlso Table IsNot Nothing Then
                Me.InitHtmlCache(MLProject, MLProject.RootNodeControls.Nodes, Table)
            End If

            MLProject.SaveHtmlScanResults()
        Catch e As Exception
            ExceptionWas = e
        End Try

        If ExceptionWas IsNot Nothing Then
            Await ShowErrorDialogAsync(ExceptionWas, "Unhandled error")
        End If
    End Function

    Private Async Function RestoreHtmlExpandStatusAsync(MLProject As ProjectInfoEx) As Task
        Dim ResultsTable = MLProject.GetHtmlScanResults()
        Dim Row As HtmlScanResultsCache.HtmlScanResultsRow

        ' The controls grid is enabled for the expand and collapse calls and set back to the UI's
        ' enabled state at the end.
        ControlsGridEnabled = True

        Await ExpandOnMainThreadAsync(MLProject.RootNodeControls())

        Dim ChildEnumerator = MLProject.RootNodeControls().Nodes.GetEnumerator

        Try
            While ChildEnumerator.MoveNext
                Dim ChildNode = DirectCast(ChildEnumerator.Current, clsLanguageGridRow)

                ' Child nodes with no saved row are left in their current state.
                Row = ResultsTable.FindByNodeName(ChildNode.ComponentName)
                If (Row Is Nothing) Then Continue While

                If (Row.Expanded) Then
                    Await ExpandOnMainThreadAsync(ChildNode)
                Else
                    Await CollapseOnMainThreadAsync(ChildNode)
                End If

            End While
        Finally
            ' The enumerator is disposed even when an expand or collapse call throws.
            If ChildEnumerator IsNot Nothing Then ChildEnumerator.Dispose()
        End Try

        ControlsGridEnabled = Me.Enabled_UI
    End Function


End Class
