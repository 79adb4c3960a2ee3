Imports System.Threading.Tasks
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangUtil
Imports System.Windows.Controls

''' <summary>
''' Manage when the same text is used multiple times
'''   it could be used in different folders, projects, even cultures
'''   for example it is the default text that needs to be copied from 1033 to all cultures
''' This library shows a dialog asking if a edit should take place on all copies
''' </summary>
Partial Public Class wndMultipleUsage

    ''' <summary>
    ''' Set by ShowMultipleUsage before the dialog opens. It is used by the selection handler to
    ''' show the chosen node.
    ''' </summary>
    Private _ShowNode As Func(Of clsLanguageGridRow, Task)

    ''' <summary>
    ''' Show this node
    '''   We can have multiple copies of the texts spanning folders (code, forms, etc) or projects or ... a culture
    '''   Sometimes one or several of this "instances" need to be changed
    '''   This function shows the "instances" in a dialog and asks which instances should be modified.. All, one, or none
    ''' </summary>
    ''' <param name="SelectedNodes">The list of nodes that should be changed.. Comes as an argument and as an output</param>
    ''' <returns></returns>
    Friend Async Function ShowMultipleUsage(EditedNode As clsLanguageGridRow, NodesForStringId As List(Of clsLanguageGridRow), AllowPersistent As Boolean,
                                            TranslationRemoved As Boolean, WhatWasEdited As String, NewText As String,
                                            ShowNode As Func(Of clsLanguageGridRow, Task), SelectedNodes As List(Of clsLanguageGridRow),
                                            ApplyToAll As Ref(Of Boolean)) As Task(Of enumMultipleUsage)

        ' A single node means no other usage: the edited node is selected, no dialog is shown and
        ' ApplyToAll is left untouched.
        If NodesForStringId.Count = 1 Then
            SelectedNodes.Add(EditedNode)
            Return enumMultipleUsage.muSingleUse
        End If

        _ShowNode = ShowNode

        Dim vm As New vmMultipleUsage(EditedNode, NodesForStringId, AllowPersistent, TranslationRemoved, WhatWasEdited, NewText)
        vm.win = Me
        Me.DataContext = vm
        Me.Owner = System.Windows.Window.GetWindow(MultiLangServices.GlobalService.WPFToolWindow)

        ' Continues only after the dialog has closed.
        Await Me.ShowDialogAsync

        ' SelectedNodes is appended to, not cleared, so entries the caller already had remain.
        Select Case vm.Response
            Case enumMultipleUsage.muSingleUse, enumMultipleUsage.muHereOnly
                SelectedNodes.Add(EditedNode)
            Case enumMultipleUsage.muEverywhere
                SelectedNodes.AddRange(vm.Items.Select(Function(x) x.Node))
            Case enumMultipleUsage.muSelectedLocations
                SelectedNodes.AddRange(vm.Items.Where(Function(x) x.Selected).Select(Function(x) x.Node))
            ' Cancel leaves SelectedNodes unchanged.
            Case enumMultipleUsage.muCancel
                'Do nothing. Should not be an option for a single usage
        End Select
        ' ApplyToAll is written for every response once the dialog has been shown.
        ApplyToAll.Value = vm.ApplyToAll
        Return vm.Response
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub NodesGrid_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles NodesGrid.PreviewKeyDown

        ' Space sets every selected row to the opposite of the first row's state, so mixed
        ' selections become uniform. Example: first row unchecked and second checked gives both
        ' checked.
        If e.Key = System.Windows.Input.Key.Space Then
            Dim first = True
            Dim saveValue As Boolean = True
            For Each sel In NodesGrid.SelectedItems
                Dim item = CType(sel, clsMultipleUsageItem)
                If first Then
                    first = False
                    saveValue = Not item.Selected
                End If
                item.Selected = saveValue
            Next
        End If

    End Sub


    ''' <summary>
    ''' As an event handler this is Async Sub, so nothing awaits it. Exceptions from _ShowNode
    ''' surface on the dispatcher.
    ''' </summary>
    Private Async Sub NodesGrid_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim item = CType(NodesGrid.SelectedItem, clsMultipleUsageItem)
        ' SelectedItem is Nothing when the selection is cleared.
        If item Is Nothing Then Return
        Await _ShowNode(item.Node)
    End Sub

End Class
