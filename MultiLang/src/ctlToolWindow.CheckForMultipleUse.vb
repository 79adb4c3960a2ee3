' Handles edits to a translatable string whose string id is shared by several grid rows. The user
' picks where the edit applies, either in a multiple-usage dialog or from an answer stored in
' MultiUseInfo. For "here only" or "selected locations", the id is cloned and the chosen rows'
' references are rewritten in source, Razor, ASP script, properties and resources. Clicking a row
' in that dialog calls back into this class to show the matching line in the right editor.
' _InModalDialog marks the dialog as open, and the row being edited is taken out of edit mode when
' its id changes.
Imports Microsoft.VisualStudio
Imports System.ComponentModel
Imports Microsoft.VisualStudio.Shell

Imports MultiLangCommon
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangDteUtil
Imports MultiLangUI
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.OLE.Interop
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Private Methods"

#Region "String Id"

    ''' <summary>
    ''' Only additional-resource rows are handled here; other node types are skipped, and the other
    ''' UpdateStringIds methods handle them. Each row's id is set in memory first, then stored per
    ''' project, component, full name and name.
    ''' </summary>
    Friend Async Function UpdateStringIdsInResourcesForNodesAsync(ByVal SelectedNodes As List(Of clsLanguageGridRow), ByVal StringId As Integer) As Task
        For Each Node As clsLanguageGridRow In SelectedNodes
            If IsAdditionalResources(Node.NodeType) Then
                Node.StringId = StringId
                Await ProjectInfoExtensions.StoreStringIdForPropertyAsync(Node.MLProject, Node.ComponentName, Node.FullName, Node.Name, StringId)
            End If
        Next
    End Function

#End Region

#Region "Usage Code"

    ''' <summary>
    ''' Shows the line of a node that was clicked in the multiple usage list
    ''' </summary>
    Private Async Function UsageForm_NodeClickedAsync(ByVal Node As clsLanguageGridRow) As Task
        ' Order matters: source-tab rows are checked first, and any other row of a WPF project
        ' goes to XAML whatever its type. The controls branch runs only when neither applies.
        If IsSourceTab(Node.NodeType) Then
            Await ShowSourceLineAsync(New Ref(Of clsLanguageGridRow)(Node))
        ElseIf Node.MLProject.WPFProject Then
            Await ShowXamlLineAsync(Node)
        ElseIf (Node.MLProject.ManagedCode AndAlso IsControls(Node.NodeType)) Then
            'Handles NODETYPE_ASPNET_CONTROLS, NODETYPE_RAZOR_CONTROLS, NODETYPE_COMPONENTONE_CONTROLS
            Dim HtmlNode As clsHtmlNode = TryCast(Node, clsHtmlNode)
            ' Each cast is tested on its own, so a row that matches none of these classes shows
            ' nothing.
            Dim XamlNode As clsXamlNode = TryCast(Node, clsXamlNode)
            Dim ControlsNode As clsControlsNode = TryCast(Node, clsControlsNode)

            If (HtmlNode IsNot Nothing) Then
                Await ShowHtmlLineAsync(Node)
            End If

            If (XamlNode IsNot Nothing) Then
                Await ShowXamlLineAsync(Node)
            End If

            If (ControlsNode IsNot Nothing) Then
                ShowControlsLine(Node)
            End If
        End If
    End Function

#End Region

#Region "Update current translatable properties"

    Friend Async Function CheckForMultipleUse2Async(ByVal Node As clsLanguageGridRow,
                                               ByVal NodesForStringId As List(Of clsLanguageGridRow),
                                               ByVal WhatWasEdited As String, _
                                               ByVal NewText As String, _
                                               ByVal AllowPersitant As Boolean, _
                                               ByVal TranslationRemoved As Boolean, _
                                               ByVal StringID As Ref(Of Integer), _
                                               ByVal Cancelled As Ref(Of Boolean)) As Task(Of List(Of clsLanguageGridRow))

        ' Answer starts as muCancel, so it counts as a cancel unless a stored or dialog answer
        ' replaces it.
        Dim ApplyToAll As New Ref(Of Boolean)(False)
        Dim Answer As enumMultipleUsage = enumMultipleUsage.muCancel
        Dim FilteredNodes As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)

        ' The id given back starts as the row's current id and changes only if it is cloned below.
        StringID.Value = Node.StringId

        ' With persistence allowed and apply-to-all remembered, no dialog is shown, and the stored
        ' action applies to every row sharing the id rather than a filtered subset.
        If AllowPersitant AndAlso MultiUseInfo.ApplyToAll Then
            Answer = MultiUseInfo.StoredAction
            FilteredNodes = NodesForStringId
        Else
            ' The dialog is UI, so it must run on the main thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Dim Dlg As New wndMultipleUsage
            Try
                ' The Finally clears the flag even if the dialog throws.
                _InModalDialog = True
                Answer = Await Dlg.ShowMultipleUsage(Node, NodesForStringId, AllowPersitant, TranslationRemoved, WhatWasEdited, NewText, AddressOf UsageForm_NodeClickedAsync, FilteredNodes, ApplyToAll)
            Finally
                Dlg = Nothing
                _InModalDialog = False
            End Try

            ' Every shown dialog overwrites the stored choice, so the latest answer is the one
            ' reused.
            MultiUseInfo.ApplyToAll = ApplyToAll.Value
            MultiUseInfo.StoredAction = Answer
        End If

        ' On cancel only the flag is set and the list is still returned, so callers must check
        ' Cancelled.
        If Answer = enumMultipleUsage.muCancel Then
            Cancelled.Value = True
        ElseIf FilteredNodes.Count > 0 Then
            ' Example: three rows share id 42 and the user picks one row here. Id 42 is cloned to
            ' a new id, that row's references are rewritten, and the other two keep 42. Other
            ' answers keep the shared id and only refresh the display.
            If (Answer = enumMultipleUsage.muHereOnly) OrElse Answer = enumMultipleUsage.muSelectedLocations Then
                StringID.Value = Await ProjectInfoExtensions.CloneStringIdAsync(Node.MLProject, StringID.Value)
                ' The full list of rows sharing the id is passed along with the filtered rows.
                Await UpdateStringIdsHandleResourceNamesAsync(FilteredNodes, StringID.Value, Nothing, NodesForStringId)
                Await UpdateStringIdsInSourceCodeForNodesAsync(FilteredNodes, StringID.Value)
                Await UpdateStringIdsInRazorForNodesAsync(FilteredNodes, StringID.Value)
                Await UpdateStringIdsInAspScriptForNodesAsync(FilteredNodes, StringID.Value)
                Await UpdateStringIdsInPropertiesForNodesAsync(FilteredNodes, StringID.Value)
                Await UpdateStringIdsInResourcesForNodesAsync(FilteredNodes, StringID.Value)
            End If
            ' Update display
            For Each n As clsLanguageGridRow In FilteredNodes
                n.InvalidateRow()
            Next

            If LangEdit IsNot Nothing Then
                For Each n As clsLanguageGridRow In FilteredNodes
                    ' If the row being edited changed, moving the current cell to column 0 ends
                    ' the grid's edit. mEditCancelled is set first so it is already in place when
                    ' the edit ends.
                    If n.VirtualIndex = mEditCell.RowIndex Then
                        With DirectCast(LangEdit.EditingControlDataGridView, TreeGridView)
                            mEditCancelled = True
                            .CurrentCell = .Rows(LangEdit.EditingControlRowIndex).Cells(0)
                        End With
                        Exit For
                    End If
                Next
            End If
        End If

        Return FilteredNodes
    End Function

#End Region

#Region "Select Controls Node"

    Private Async Function ShowControlsNodeAsync(ByVal Node As clsLanguageGridRow) As Task

#Region "Select line in html editor or in designer"

        Dim Prj As ProjectInfoEx = Node.MLProject
        ' Nothing is shown without an associated object and a translation store.
        If (Node.AssociatedObject IsNot Nothing) AndAlso (Prj.TranslationStore IsNot Nothing) Then

            ' The component's UI type, looked up by internal name, decides which editor shows the
            ' line.
            Dim FormControlCache As clsFormOrControl = Prj.FormsAndControls.FindByInternalName(Node.ComponentName)
            If FormControlCache IsNot Nothing Then
                Select Case FormControlCache.UiType
                    Case enumFormOrControl.WpfUserControl, enumFormOrControl.Window
                        Await ShowXamlLineAsync(Node)
                    Case enumFormOrControl.WebPage, enumFormOrControl.WebPage, enumFormOrControl.WebPage
                        Await ShowHtmlLineAsync(Node)
                    ' Windows Forms components are shown only for translatable node types.
                    Case enumFormOrControl.DerivedControl, enumFormOrControl.Form, enumFormOrControl.Control, enumFormOrControl.DerivedForm
                        If IsTranslatable(Node.NodeType) Then
                            ShowControlsLine(Node)
                        End If
                End Select
            End If
        End If
#End Region

    End Function
#End Region

#End Region

End Class
