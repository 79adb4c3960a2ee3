' Changes the comment of a string id shown in the tool window's language grid, and keeps
' named-resource names consistent when that change splits an id shared by several rows.
' UpdateCommentAsync collects every row that uses the id. When more than one row does, it switches
' to the UI thread and lets ShowCommentUsageAsync ask which rows should change. If only some rows
' are chosen, the id is cloned and those rows are moved to the clone through
' UpdateStringIdsHandleResourceNamesAsync and the source, Razor, ASP script, property and resource
' rewriters. Only then is the comment stored and the affected components marked dirty.
Option Explicit On
Option Strict On

#Region "Imports"

Imports System.Data.Common
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualStudio.Threading
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Text
Imports MultiLangBase
Imports MultiLangCommon

#End Region


Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The usage window (WPF) for a comment, kept apart so that UpdateCommentAsync loads where WPF cannot.
    ''' </summary>
    Private Async Function ShowCommentUsageAsync(Node As clsLanguageGridRow, AllNodesWithStringId As List(Of clsLanguageGridRow), NewComment As String,
                                                 NeedUpdate As List(Of clsLanguageGridRow), RefCancel As Ref(Of Boolean)) As Task(Of enumMultipleUsage)
        Dim MultipleUsageForm As New wndMultipleUsage

        Try

            ' _InModalDialog is True only while the usage window is open; the Finally clears it
            ' even when the window throws.
            _InModalDialog = True

            ' NeedUpdate is handed to the window so it can add the rows the user picks, and the
            ' returned enumMultipleUsage decides whether, and how, UpdateCommentAsync goes on.
            Return Await MultipleUsageForm.ShowMultipleUsage(Node,
            AllNodesWithStringId, False, False,
            MLString.ml_string(1103, "Comment"),
            NewComment,
            AddressOf UsageForm_NodeClickedAsync,
            NeedUpdate,
            RefCancel)

        Finally

            MultipleUsageForm = Nothing
            _InModalDialog = False

        End Try
    End Function

    Private Async Function UpdateCommentAsync(Node As clsLanguageGridRow, NewComment As String) As Task(Of List(Of clsLanguageGridRow))

        Dim RefCancel = New Ref(Of Boolean)(False)

        ' Starts as muCancel, so nothing is written unless a branch below sets another result.
        Dim MultipleResult = enumMultipleUsage.muCancel

        Dim NeedUpdate As New List(Of clsLanguageGridRow)
        Dim StringId = Node.StringId

        Dim AllNodesWithStringId As List(Of clsLanguageGridRow) = Nothing

        ' The lookup may give back a different row object for the same id through the Ref, so Node
        ' is reassigned and all later steps use the returned row.
        Dim NodeObj As New Ref(Of clsLanguageGridRow)(Node)
        AllNodesWithStringId = Await GetNodesForStringIdWithLineCheckAsync(Node.MLProject.TranslationStore,
                                                                           Node.StringId,
                                                                           NodeObj)
        Node = NodeObj.Value

        ' With a single user of the id there is nothing to ask: the comment goes on the unchanged
        ' id and only this row needs refreshing.
        If AllNodesWithStringId.Count = 1 Then
            MultipleResult = enumMultipleUsage.muSingleUse

            NeedUpdate.Add(Node)
        Else

            ' The usage window is WPF and must be shown from the main thread; the lookup above may
            ' have finished on a background thread.
            Await Microsoft.VisualStudio.Shell.
                  ThreadHelper.
                  JoinableTaskFactory.
                  SwitchToMainThreadAsync()

            MultipleResult = Await ShowCommentUsageAsync(Node, AllNodesWithStringId, NewComment, NeedUpdate, RefCancel)

        End If

        ' On cancel, or when no row was picked, nothing is stored, but NeedUpdate is still
        ' returned to the caller.
        If MultipleResult <> enumMultipleUsage.muCancel AndAlso NeedUpdate.Count > 0 Then

            If MultipleResult = enumMultipleUsage.muHereOnly OrElse
                        MultipleResult = enumMultipleUsage.muSelectedLocations Then

                ' Example: id 42 is used by three rows and the user chooses one of them; that row
                ' gets the cloned id, so the new comment lands only there and the other two keep
                ' 42 and its old comment.
                StringId = Await Node.MLProject.CloneStringIdAsync(StringId)

                ' Resource names are handled before the other rewriters. AllNodesWithStringId is
                ' passed so the method can see whether rows outside the selection still use the
                ' old id, and Nothing means no explicit resource name is given.
                Await UpdateStringIdsHandleResourceNamesAsync(NeedUpdate,
                                                              StringId,
                                                              Nothing,
                                                              AllNodesWithStringId)

                Await UpdateStringIdsInSourceCodeForNodesAsync(NeedUpdate,
                                              StringId)

                Await UpdateStringIdsInRazorForNodesAsync(NeedUpdate,
                                             StringId)

                Await UpdateStringIdsInAspScriptForNodesAsync(NeedUpdate,
                                             StringId)

                Await UpdateStringIdsInPropertiesForNodesAsync(NeedUpdate,
                                                               StringId)

                Await UpdateStringIdsInResourcesForNodesAsync(NeedUpdate,
                                                               StringId)

            End If

            ' StringId is the clone after a split, otherwise the original id.
            Node.MLProject.TranslationStore.SetComment(StringId, NewComment)
            For Each MGR In NeedUpdate
                MGR.InvalidateRow()
            Next
            ' For managed projects, each changed row's component (or the shared named-resources
            ' file) is marked dirty in the original language.
            If Node.MLProject.ManagedCode Then

                For Each n In NeedUpdate
                    If IsControls(n.NodeType) OrElse IsAsp(n.NodeType) Then
                        Dim FoundFC = n.MLProject.FormsAndControls.FindByInternalName(n.ComponentName)
                        If FoundFC IsNot Nothing Then
                            FoundFC.SetDirtyLanguage(n.MLProject.OriginalIetfTag)
                        End If
                    ElseIf IsNamedResource(n.NodeType) Then
                        Dim FoundFC = n.MLProject.FormsAndControls.FindByInternalName(n.MLProject.FileForNamedResources)
                        If FoundFC IsNot Nothing Then
                            FoundFC.SetDirtyLanguage(n.MLProject.OriginalIetfTag)
                        End If
                    End If
                Next

            End If

        End If

        Return NeedUpdate

    End Function

    ''' <summary>
    ''' Works project by project on the selected rows that are named resources, and picks the
    ''' resource name the new StringId should use: one already registered for it, an existing name
    ''' moved over from the old id, or one obtained from the project.
    ''' </summary>
    Friend Async Function UpdateStringIdsHandleResourceNamesAsync(SelectedNodes As List(Of clsLanguageGridRow),
                                                                  StringId As Integer,
                                                                  NewNamedResource As String,
                                                                  AllNodesForStringID As List(Of clsLanguageGridRow)) As Task

        'we modify a third set, just the controls for which there are named resources, not the user defined ones.
        Dim Projects = (From x In SelectedNodes Select x.MLProject).ToHashSet
        For Each Proj In Projects
            Dim OutSelectedNodes = (From n In SelectedNodes Where n.MLProject Is Proj).ToHashSet
            Dim NamedResourceNodes = (From n In OutSelectedNodes Where IsNamedResource(n.NodeType)).ToHashSet
            Dim ResourceName = NewNamedResource

            ' Projects whose selected rows contain no named resource are left untouched.
            If NamedResourceNodes.Count > 0 Then
                If NewNamedResource.HasContent Then
                    ResourceName = NewNamedResource
                Else

                    ' A properties row that already carries the new id means a name exists; its
                    ' tree node is only marked required and repainted.
                    Dim FoundPropRow = Proj.ProjectInfo.PropertiesForComponent(Proj.FileForNamedResources).FirstOrDefault(Function(p) p.StringID = StringId)

                    If FoundPropRow IsNot Nothing Then

                        ResourceName = FoundPropRow.ResourceName

                        Dim ResourceComp = FindComponentInResourcesTreeByInternalName(Proj, Proj.FileForNamedResources)
                        If ResourceComp IsNot Nothing Then
                            Dim ResourceNode = FindNodeWithFullNameRecursive(ResourceComp.Nodes, ResourceName)

                            If ResourceNode IsNot Nothing Then
                                ResourceNode.NodeType = enumNodeType.ntNamedResourceRequired
                                ResourceNode.InvalidateRow()
                            End If
                        End If

                    Else

                        Dim NamedResourceNodesRowsToModify As Boolean = False
                        Dim RC2 As MultiLangProjectDatabase.IControlProperty = Nothing

                        'we call this function, after we stored that stringid with the materialids
                        'this call finds the ones that used to be in the original collection,
                        'plus the ones that are in the 'new set', the ones we want to call it on.

                        If AllNodesForStringID IsNot Nothing Then
                            ' Example: three named-resource rows in this project use old id 7 and
                            ' two are selected; one row is left after ExceptWith, so
                            ' NamedResourceNodesRowsToModify is True.
                            Dim StringIdOriginalRowsWithCorrectProject = (From n In AllNodesForStringID Where n.MLProject Is Proj AndAlso IsNamedResource(n.NodeType)).ToHashSet
                            StringIdOriginalRowsWithCorrectProject.ExceptWith(NamedResourceNodes)
                            NamedResourceNodesRowsToModify = StringIdOriginalRowsWithCorrectProject.Count > 0
                        End If

                        Dim F = OutSelectedNodes.First

                        ' StringIdRes is the id the first selected row still carries, the one
                        ' being moved away from.
                        Dim StringIdRes = F.StringId
                        Dim OriginalText = F.OriginalText

                        ' The old id's properties row is only looked up when no unselected row
                        ' keeps the old id.
                        If Not NamedResourceNodesRowsToModify Then
                            'we also need to check given the new properties table that the previous ones are not
                            'asigned duplicates...lets do this the hard way...
                            RC2 = Proj.ProjectInfo.PropertiesForComponent(Proj.FileForNamedResources).FirstOrDefault(Function(p) p.StringID = StringIdRes)
                        End If

                        ' If other rows still use the old id, or the old id has no properties row,
                        ' the name for the new id comes from GetOrFabricateResourceNameAsync,
                        ' based on the original-language text of the new id.
                        If NamedResourceNodesRowsToModify OrElse RC2 Is Nothing Then

                            ResourceName = Await Proj.GetOrFabricateResourceNameAsync(StringId,
                                                                                      Proj.
                                                                                      TranslationStore.
                                                                                      TranslationForIDAndLang(StringId,
                                                                                                              Proj.OriginalIetfTag).Text,
                                                                                      Nothing)

                        Else

                            ' Otherwise every user of the old id is moving, so its existing
                            ' resource name is reused and re-registered under the new id.
                            ResourceName = RC2.ResourceName

                            Await Proj.StoreStringIdForPropertyAsync(Proj.FileForNamedResources,
                                                                     ResourceName,
                                                                     ResourceName,
                                                                     StringId)

                            'we change the Id on every named resource row,
                            'since we changed it above for the properties table and translationstore.
                            Dim namedRes = FindComponentInResourcesTreeByInternalName(Proj, Proj.FileForNamedResources)

                            ' The matching tree row gets the new id too, so the grid agrees with
                            ' the properties table and translation store.
                            If namedRes IsNot Nothing Then

                                Dim rowWithNewId = FindNodeWithFullNameRecursive(namedRes.Nodes, ResourceName)

                                If rowWithNewId IsNot Nothing Then
                                    rowWithNewId.StringId = StringId
                                    rowWithNewId.NodeType = enumNodeType.ntNamedResourceRequired
                                    rowWithNewId.InvalidateRow()
                                End If
                            End If

                            ' The named-resources file is marked dirty for each language that has
                            ' a translation under either the new or the old id, so files for both
                            ' are regenerated.
                            Dim Er = Proj.FormsAndControls.FindByInternalName(Proj.FileForNamedResources)
                            If Er IsNot Nothing Then
                                For Each trans In Proj.TranslationStore.TranslationsForID(StringId)
                                    Er.SetDirtyLanguage(trans.IetfTag)
                                Next

                                For Each trans In Proj.TranslationStore.TranslationsForID(StringIdRes)
                                    Er.SetDirtyLanguage(trans.IetfTag)
                                Next
                            End If

                        End If
                    End If
                End If

            End If

        Next

    End Function


End Class
