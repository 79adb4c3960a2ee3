' Turns translation on or off for grid rows and sends clicks in the tree grids to the matching
' show/hide, merge or conflict routines. SelectOrDeselectResourceNodesAsync handles the rows one
' project at a time. For each project it holds a bulk update on the translation store and the
' project info, updates each row's property selection and string ID, and marks affected languages
' dirty. It then saves and releases the bulk update. The click handler disables the UI while it
' works and reports any exception only after its Try block ends.
Imports System.ComponentModel
Imports EnvDTE
Imports MultiLang.clsLanguageGridRow
Imports MultiLangCommon
Imports MultiLangCommon.MultiLangTools
Imports MultiLangCommon.ZipTools
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangProjectDatabase.clsSimpleTranslationStore
Imports MultiLangProjectDatabase.modDatabase
Imports MultiLangProjectDatabase.modITranslation
Imports MultiLangServices
Imports MultiLangTranslationImportBase
Imports MultiLangUI.clsMultiColumnHeader
Imports TreeGridViewVirtual
Imports TreeGridViewVirtual.TreeGridView
Imports WizardBase
Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Rows whose IsEnabled state for their node type already equals NewState, or whose node type
    ''' is not translatable, are skipped. Calling again with the same NewState therefore changes
    ''' nothing.
    ''' </summary>
    Private Async Function SelectOrDeselectResourceNodesAsync(NewState As Boolean, Nodes As List(Of clsLanguageGridRow)) As Task
        ' ToHashSet keeps one entry per project, so each project gets one bulk update and one save
        ' even when many of its rows are passed.
        For Each F In (From x In Nodes Select x.MLProject).ToHashSet
            Dim FailEx As Exception = Nothing
            ' The increments come before the Try. Because the Catch swallows the exception, the
            ' matching decrements further down run whether or not the loop fails.
            F.TranslationStore.IncrementBulkUpdate()
            F.ProjectInfo.IncrementBulkUpdate()
            Try
                For Each tgvRow In From x In Nodes Where x.MLProject Is F AndAlso IsTranslatable(x.NodeType) AndAlso IsEnabled(x.NodeType) <> NewState
                    Dim StringID As Integer = -1
                    If NewState Then
                        tgvRow.Enabled = True
                        tgvRow.IsHidden = False
                    Else
                        tgvRow.Enabled = False
                    End If
                    Dim ComponentName As String = tgvRow.ComponentName
                    Dim PropName As String = tgvRow.FullName
                    Dim Prop As IControlProperty = F.ProjectInfo.FindProperty(ComponentName, PropName)
                    ' A property not yet recorded is added with string ID -1 and the new selection
                    ' state. An existing one only has its selection flag changed.
                    If Prop Is Nothing Then
                        Prop = Await F.ProjectInfo.AddPropertyAsync(ComponentName, PropName, -1, NewState, tgvRow.Name, False)
                    Else
                        Await F.ProjectInfo.SetSelectedAsync(Prop, NewState)
                    End If
                    If F.ManagedCode Then
                        If NewState Then
                            StringID = tgvRow.StringId
                            ' A new string ID is created only if the row has none, the project's
                            ' original language is defined and the original text is non-empty.
                            ' Otherwise StringID keeps the row's current value, which may be -1.
                            If StringID = -1 AndAlso OriginalLanguageDefined(F) AndAlso tgvRow.OriginalText.Length > 0 Then
                                StringID = Await GetOrCreateStringIdForPropertyAsync(F, ComponentName, PropName, PropName, tgvRow.OriginalText)
                                tgvRow.StringId = StringID
                                Await F.ProjectInfo.SetStringIDAsync(Prop, StringID)
                                If AddInSettings.GlobalDBAlwaysScan Then
                                    Await FindGlobalTextsNewStringIDAsync(tgvRow)
                                End If
                            End If
                        Else
                            ' The old ID is kept in StringID before the row and property are
                            ' cleared to -1. The dirty-language marking and the removal check
                            ' below still need it.
                            StringID = tgvRow.StringId
                            Await F.ProjectInfo.SetStringIDAsync(Prop, -1)
                            tgvRow.StringId = -1
                        End If
                        Dim FormOrControl As clsFormOrControl = FormsAndControls(F).FindByInternalName(ComponentName)
                        If Not FormOrControl Is Nothing Then
                            ' On selecting this walks the translations of the new or existing ID.
                            ' On deselecting it walks those of the ID just cleared, so every
                            ' language that had text for the string is marked dirty.
                            For Each Tr In F.TranslationStore.TranslationsForID(StringID)
                                FormOrControl.SetDirtyLanguage(Tr.IetfTag)
                            Next
                        End If

                        If Not NewState Then
                            ' An ID is only offered for removal when the deselected row has no
                            ' original text. RemoveStringIdIfUnusedAsync decides whether anything
                            ' else still uses it.
                            If tgvRow.OriginalText.Length = 0 Then
                                Await RemoveStringIdIfUnusedAsync(F.TranslationStore, StringID, True)
                            End If
                        End If
                    End If
                    tgvRow.InvalidateRow()
                Next
                ' Properties and scan results are saved once per project, after all of its rows
                ' have been processed.
                Await F.ProjectInfo.SavePropertiesAsync
                SaveControlsScanResults(F)
            Catch ex As Exception
                FailEx = ex
            End Try
            ' The error dialog is awaited here and not in the Catch, because Visual Basic does not
            ' allow Await inside a Catch block.
            If Not FailEx Is Nothing Then
                Await ErrorMessageService.ShowErrorDialogAsync(FailEx, "Unhandled error")
            End If
            ' The bulk updates are released before the dirty resources are stored and the case
            ' check runs.
            Await F.TranslationStore.DecrementBulkUpdateAsync
            Await F.ProjectInfo.DecrementBulkUpdateAsync
            Await StoreDirtyResourcesAsync(Nothing, F)
            CheckForInconsistentCase(F)
        Next
    End Function
    Private Async Sub tgv_CellContentClick(sender As Object,
                                    e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles tgvControls.CellContentClick,
                    tgvResources.CellContentClick,
                    tgvSource.CellContentClick
        Dim FailEx As Exception = Nothing
        Try
            ' Column 0 is the checkbox column.
            If e.ColumnIndex = 0 Then
                ' The non-short-circuit And evaluates both conditions. Nothing is done while the
                ' UI is disabled or no project is active.
                If Enabled_UI And ActiveProjects.Count > 0 Then
                    Try
                        EnableUserInterface(False, False)
                        Dim tgView As TreeGridView = sender
                        Dim tgvRow As clsLanguageGridRow = tgView.GetNodeForVirtualIndex(e.RowIndex)
                        If Not tgvRow Is Nothing Then
                            Dim Nodes As New List(Of clsLanguageGridRow)
                            ' Clicking a row that is not selected acts on that row alone. Clicking
                            ' a selected row acts on every selected translatable row.
                            If Not tgvRow.Selected Then Nodes.Add(tgvRow) Else GetSelectedTranslatableNodes(tgView, Nodes)
                            ' The first argument is True when the clicked row is neither hidden
                            ' nor hidden-string. The view that was clicked decides which show/hide
                            ' routine gets the collected rows.
                            If tgView Is tgvSourceGlobal Then
                                Await ShowOrHideSourceNodesAsync(Not tgvRow.IsHidden AndAlso Not tgvRow.IsHiddenString, Nodes, True, AddInSettings.HideInSourceCode)
                            ElseIf tgView Is tgvControlsGlobal Then
                                Await ShowOrHideControlsAndHtmlNodesAsync(Not tgvRow.IsHidden AndAlso Not tgvRow.IsHiddenString, Nodes)
                            ElseIf tgView Is tgvResourcesGlobal Then
                                Await ShowOrHideResourceNodesAsync(Not tgvRow.IsHidden, Nodes)
                            End If
                        End If
                    Finally
                        EnableUserInterface(True, False)
                    End Try
                End If
            ElseIf e.ColumnIndex = 4 Then   'Text Cell
                If Enabled_UI And ActiveProjects.Count > 0 Then
                    Try
                        EnableUserInterface(False, False)
                        Dim tgView As TreeGridView = sender
                        Dim tgvRow As clsLanguageGridRow = tgView.GetNodeForVirtualIndex(e.RowIndex)
                        If Not tgvRow Is Nothing Then
                            ' A case-insensitive duplicate opens the merge dialog first. A
                            ' conflicted row comes next, and only then is the original-language
                            ' translation's status checked for a conflict.
                            If tgvRow.TextIsDuplicate_CI Then
                                Await ShowMergeTranslationsAsync(tgvRow.MLProject.OriginalCultureInfo, tgvRow.MLProject, tgvRow.StringId, False)
                            ElseIf tgvRow.IsConflicted Then
                                Await ShowConflictedTranslations(tgvRow.MLProject.OriginalCultureInfo, tgvRow.MLProject, tgvRow.StringId)
                            Else
                                Dim Tr As ITranslation = tgvRow.MLProject.TranslationStore.TranslationForIDAndLang(tgvRow.StringId, tgvRow.MLProject.OriginalIetfTag)
                                If Not Tr Is Nothing AndAlso Tr.Status = ITranslation.enumTranslationStatus.tsConflicted Then
                                    Await ShowConflictedTranslations(tgvRow.MLProject.OriginalCultureInfo, tgvRow.MLProject, tgvRow.StringId)
                                End If
                            End If
                        End If
                    Finally
                        EnableUserInterface(True, False)
                    End Try
                End If
            End If
        Catch ex As Exception
            FailEx = ex
        End Try
        ' The error is reported outside the Try because it has to be awaited, which Visual Basic
        ' does not allow in a Catch. By then the inner Finally has already re-enabled the UI.
        If Not FailEx Is Nothing Then
            Await ShowErrorAndCleanUpAsync(FailEx, "Unhandled error", True)
        End If
    End Sub
End Class
