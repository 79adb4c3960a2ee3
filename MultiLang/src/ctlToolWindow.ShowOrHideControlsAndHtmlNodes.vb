' Changes the hidden state of a batch of language-grid rows and stores that state for each
' project. Rows are grouped by project, and each project's translation store and project info go
' into bulk-update mode. Web projects then edit the markup of each ASP page through a text view.
' Other projects hand XAML rows to the XAML parser and write the hidden flag of other rows into
' the project database. After all projects, the grid selection, the single-row view and the UI
' hidden mode are refreshed.
Imports System.Runtime.ExceptionServices
Imports MultiLangDteUtil
Imports MultiLangProject

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region "Methods"
#Region "Create ML Forms"
#Region "Hide/Unhide"

    ''' <summary>
    ''' Projects are handled one after another. If one project throws, the projects after it are not
    ''' processed, but that project's bulk mode is closed first.
    ''' </summary>
    Friend Async Function ShowOrHideControlsAndHtmlNodesAsync(
            ByVal NewHiddenState As Boolean,
            ByVal Nodes As List(Of clsLanguageGridRow)) As Task

        ' Becomes True when any call to LineNumberCorrectHtmlMultipleAsync returns True. It then
        ' triggers reselection of the sited rows at the end.
        Dim JustOpened As Boolean = False

        ' ToHashSet gives each distinct project once. For example, three rows from two projects
        ' give two iterations.
        For Each MLProject As ProjectInfoEx In (
                From x In Nodes Select Prj = x.MLProject).ToHashSet
            ' This will make code for sorting faster
            MLProject.TranslationStore.IncrementBulkUpdate()
            MLProject.ProjectInfo.IncrementBulkUpdate()

            ' The exception is held here rather than allowed to escape, so both bulk updates are
            ' still decremented and each increment keeps its matching decrement.
            Dim Failure As Exception = Nothing
            Try
            If MLProject.WebProject Then
                ' Duplicate names collapse, so each page of this project is opened and saved only
                ' once. Rows with an empty component name select no page.
                Dim ComponentNames As HashSet(Of String) = (
                        From x In Nodes
                        Where x.ComponentName <> "" AndAlso x.MLProject Is MLProject).
                        Select(Function(x) x.ComponentName).ToHashSet

                Log($"Hidden={NewHiddenState} for {Nodes.Count} node(s) in {ComponentNames.Count} ASP pages")

                For Each ComponentName As String In ComponentNames
                    ' A name that finds no form or control is skipped without a message.
                    Dim Pfc As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(ComponentName)

                    If Pfc IsNot Nothing Then
                        Dim TemplatePi As EnvDTE.ProjectItem = Pfc.MainPit

                        Log($"Processing {ComponentName}")
                        CheckOutProjectItem(TemplatePi)

                        Using TextViewWrpr As New TextViewWrapper(TemplatePi, False)
                            ' Runs once for each page, before any row on that page is edited. Its
                            ' Boolean result is OR-ed across pages.
                            JustOpened = JustOpened Or Await LineNumberCorrectHtmlMultipleAsync(Nodes, ComponentName, TextViewWrpr, Pfc, True)

                            ' Hidden blocks and types that are not translatable are skipped.
                            ' Script rows use the page's script language, other ASP rows are
                            ' edited as HTML nodes, and any other type is ignored.
                            For Each AspCsNode As clsLanguageGridRow In Nodes
                                If AspCsNode.ComponentName = ComponentName AndAlso AspCsNode.MLProject Is MLProject AndAlso
                                        Not AspCsNode.IsHiddenBlock AndAlso IsTranslatable(AspCsNode.NodeType) Then
                                    If IsAspScript(AspCsNode.NodeType) Then
                                        Await ShowOrHideAspScriptNodeCoreAsync(NewHiddenState, AspCsNode, TextViewWrpr, Pfc.ScriptLanguage)
                                    ElseIf IsAsp(AspCsNode.NodeType) Then
                                        Await ShowOrHideHtmlNodeCoreAsync(NewHiddenState, AspCsNode, TextViewWrpr)
                                    End If
                                End If
                            Next AspCsNode

                            ' Runs after all rows on the page have been handled. The Using block
                            ' then disposes the view.
                            TextViewWrpr.SaveConditional()
                        End Using
                    End If
                Next ComponentName
            Else
                ' This query is deferred, so it is evaluated again each time it is used below.
                Dim XamlNodes As IEnumerable(Of clsXamlNode) = (From x In Nodes Where TypeOf x Is clsXamlNode AndAlso x.MLProject Is MLProject Select CType(x, clsXamlNode))

                Dim ComponentNames As HashSet(Of String) = (
                    From x In XamlNodes
                    Where x.ComponentName IsNot Nothing AndAlso
                        x.ComponentName <> "").
                    Select(Function(x) x.ComponentName).ToHashSet
                For Each ComponentName As String In ComponentNames
                    Dim Pfc As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(ComponentName)

                    If Pfc IsNot Nothing Then
                        ' All rows of one page go to the parser in a single call, together with
                        ' that page's form.
                        Dim ReorderedNodes As List(Of clsXamlNode) = (
                                From x In XamlNodes
                                Where x.ComponentName = ComponentName).ToList

                        XamlParser.SetHideOption(ReorderedNodes, Pfc, NewHiddenState)
                    End If
                Next ComponentName

                ' Rows that are not XAML nodes are written to the project database. Only rows
                ' whose type is translatable-but-disabled and whose flag differs are changed, so
                ' repeating the call changes nothing.
                For Each Cng As clsLanguageGridRow In From x In Nodes
                                                      Where TryCast(x, clsXamlNode) Is Nothing
                    If IsTranslatableDisabled(Cng.NodeType) AndAlso
                            Cng.IsHidden <> NewHiddenState AndAlso
                            Cng.MLProject Is MLProject Then

                        Dim ccnb As clsControlsNodeBase = TryCast(Cng, clsControlsNodeBase)

                        ' The in-memory flag is set before the database write, so the row already
                        ' shows the new state even if a later await throws.
                        Cng.IsHidden = NewHiddenState
                        Dim Pi As MultiLangProjectDatabase.IControlProperty = MLProject.ProjectInfo.FindProperty(
                                Cng.ComponentName, Cng.FullName)

                        ' When no record exists, one is created with -1, False and the resource
                        ' name from the scan. It is then saved the same way as an existing record.
                        If Pi Is Nothing Then
                            Dim NewLt As MultiLangProjectDatabase.IControlProperty = Await MLProject.ProjectInfo.AddPropertyAsync(
                                    Cng.ComponentName, Cng.FullName, -1, False, ccnb.ResourceNameFromScan, NewHiddenState)

                            Pi = NewLt
                        Else
                            Await MLProject.ProjectInfo.SetHiddenAsync(Pi, NewHiddenState)
                        End If
                        Await MLProject.ProjectInfo.SavePropertyAsync(Pi)

                        ' This violates layers, but fixes a bug
                        Cng.InvalidateRow()
                    End If
                Next Cng
            End If
            Catch ex As Exception
                Failure = ex
            End Try

            ' Reached whether or not the Try failed, so bulk mode is closed before any rethrow.
            Await MLProject.TranslationStore.DecrementBulkUpdateAsync

            Await MLProject.ProjectInfo.DecrementBulkUpdateAsync

            If Failure IsNot Nothing Then
                ' Rethrows with the original stack trace and ends the loop over projects.
                ExceptionDispatchInfo.Capture(Failure).Throw()
            End If
        Next MLProject

        ' Clears the grid selection, then selects only the rows that are sited.
        If JustOpened Then
            tgvControlsGlobal.ClearSelection()
            For Each LangGridRow As clsLanguageGridRow In Nodes
                If LangGridRow.IsSited Then
                    LangGridRow.Selected = True
                    Log($"Selecting node: {LangGridRow.Name}")
                End If
            Next LangGridRow
        End If

        If Nodes.Count = 1 Then
            Await ShowControlsNodeAsync(Nodes(0))
        End If

        ' Hiding moves a fully visible UI to partially hidden, and the notification tells bindings
        ' to refresh. Unhiding never changes the mode here.
        If NewHiddenState AndAlso HiddenModeForUI = HiddenModeUI.FullyVisible Then
            HiddenModeForUI = HiddenModeUI.PartiallyHidden

            OnPropertyChanged(NameOf(HiddenModeForUI))
        End If

        Log($"Finished: Hidden={NewHiddenState} for {Nodes.Count} node(s)")
    End Function

#End Region
#End Region
#End Region
End Class
