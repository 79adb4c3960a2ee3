' Turns localization on or off for a batch of grid rows that stand for ASP/HTML page nodes. It
' groups the rows by page and edits each page's text through a TextViewWrapper, then saves it.
' Bulk-update counters on the translation store and project info are raised first and lowered
' after the Try, even when an edit throws. Any captured exception is then rethrown with its stack,
' which skips the final resource store. After all pages, project properties are saved and the grid
' selection is restored if line numbers moved.
Imports EnvDTE
Imports VSLangProj
Imports MultiLangProject
Imports MultiLangProject.ProjectInfoExtensions
Imports System.Text.RegularExpressions, MultiLangServices
Imports System.Runtime.ExceptionServices

Partial Public Class ctlToolWindow

    Friend Async Function SelectOrDeselectHtmlNodesAsync(MLProject As ProjectInfoEx, NewState As Boolean, Nodes As List(Of clsLanguageGridRow)) As Task
        With MLProject
            ' These two increments are matched by the decrements after the Try, which run whether
            ' or not processing failed.
            .TranslationStore.IncrementBulkUpdate()
            .ProjectInfo.IncrementBulkUpdate()
            Dim Failure As Exception = Nothing
            Try
            Dim ChangedMultiText As Boolean = False
            ' Only rows of this project count, and the HashSet opens each page once however many
            ' of its rows were passed.
            Dim ASPComponentNames As HashSet(Of String) = (From x In Nodes Where x.MLProject Is MLProject Select x.ComponentName).ToHashSet
            Log($"Select={NewState} for {Nodes.Count} node(s) in {ASPComponentNames.Count} ASP pages")
            For Each ComponentName As String In ASPComponentNames
                Dim frmOrCtl As clsFormOrControl = .FormsAndControls.FindByInternalName(ComponentName)
                ' A page whose internal name no longer resolves is skipped silently.
                If frmOrCtl Is Nothing Then Continue For
                Dim pit As ProjectItem = frmOrCtl.MainPit
                Dim AddImport As Boolean = False
                ' This is a snapshot taken before editing, so the check after the loop can tell
                ' that this page's edits switched JavaScript use on.
                Dim UsesJavaScript As Boolean = MLProject.UsesJavaScript
                Log($"Processing {ComponentName}")
                Using Text As TextViewWrapper = New TextViewWrapper(pit, False)
                    ' Rows are re-synced with the page's current text first; any change marks that
                    ' rows moved, which triggers the reselection after the loop.
                    Dim Changed As Boolean = Await LineNumberCorrectHtmlMultipleAsync(Nodes, ComponentName, Text, frmOrCtl, True)
                    ChangedMultiText = ChangedMultiText OrElse Changed
                    Dim aryNodes As List(Of clsLanguageGridRow) = (From x In Nodes Where x.MLProject Is MLProject AndAlso x.ComponentName = ComponentName).ToList
                    '================ Sort arrayRows
                    aryNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
                    ' The descending sort means edits run from the end of the page backwards, so
                    ' changing one node's text leaves earlier nodes' positions intact.
                    For Each Node In aryNodes
                        ' Order decides the handler: script nodes go first. Disabled HTML strings
                        ' are handled only when selecting with ASP literals, and resource strings
                        ' only when deselecting. Other ASP nodes fall to the generic handler.
                        If IsAspScript(Node.NodeType) Then
                            Changed = Await SelectOrDeselectAspScriptNodeCoreAsync(NewState, Node, Text)
                            AddImport = AddImport OrElse Changed
                        ElseIf Node.NodeType = enumNodeType.ntHtmlStringDisabled AndAlso NewState AndAlso .HtmlLocalization = PlainHtmlLocalization.UseAspLiteral Then
                            Await SelectHtmlTextCoreAsync(Node, Text)
                        ElseIf Node.NodeType = enumNodeType.ntHtmlStringResource AndAlso Not NewState Then
                            Await DeselectHtmlResourceCoreAsync(Node, Text)
                        ElseIf IsAsp(Node.NodeType) Then
                            Await SelectOrDeselectHtmlNodeCoreAsync(NewState, Node, Text, frmOrCtl)
                        End If
                    Next
                    ' Only script edits set AddImport. For C# code-behind, the MultiLang import
                    ' directive is added unless the regex, which allows spaces between tokens,
                    ' already finds one.
                    If AddImport AndAlso frmOrCtl.SecondaryFile.DotExtension = ".cs" Then
                        Dim StartPoint As EditPoint = Text.StartEditPoint
                        Dim FoundImport As Boolean
                        With StartPoint
                            FoundImport = .FindPattern("<%@ *Import *Namespace *= *""MultiLang"" *%\>", vsFindOptions.vsFindOptionsRegularExpression)
                        End With
                        If Not FoundImport Then
                            Await Text.InsertLineAsync(StartPoint, $"<%@ Import Namespace=""MultiLang"" %>")
                        End If
                    End If

                    If Not UsesJavaScript AndAlso .UsesJavaScript Then
                        Await MLProject.AddMlStringModuleAsync()
                    End If

                    Text.SaveConditional()
                End Using 'always closes text
            Next

            '============== Reselect items that were previously selected ==========
            If ChangedMultiText Then
                ' Rows still sited are reselected, because the line-number correction may have
                ' changed the grid.
                tgvControlsGlobal.ClearSelection()
                For Each node In Nodes
                    If node.IsSited Then
                        node.Selected = True
                        Log($"Selecting node: {node.Name}")
                    End If
                Next
            End If
            Await .ProjectInfo.SavePropertiesAsync
            CheckForInconsistentCase(MLProject)
            Catch ex As Exception
                Failure = ex
            End Try
            Await .TranslationStore.DecrementBulkUpdateAsync()
            Await .ProjectInfo.DecrementBulkUpdateAsync()
            ' ExceptionDispatchInfo keeps the original stack trace, and on failure dirty resources
            ' are not stored.
            If Failure IsNot Nothing Then ExceptionDispatchInfo.Capture(Failure).Throw()
            Await StoreDirtyResourcesAsync(Nothing, MLProject)
            Log($"Finished: Select={NewState} for {Nodes.Count} node(s)")
        End With
    End Function

End Class
