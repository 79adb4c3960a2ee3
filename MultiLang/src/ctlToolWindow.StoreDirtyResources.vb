' Handles three context-menu commands on the controls grid and saves dirty translation resources
' per project. Each handler reads a property or attribute name from the right-clicked node,
' gathers the matching rows from the whole global tree, and passes them to one shared async
' operation that deselects, hides or shows them. The saving path starts from a list of dirty rows,
' groups them by project, exports that project's resource files and then clears its Dirty flag.
Imports System.ComponentModel
Imports Microsoft.CodeAnalysis
Imports CommunityToolkit.Mvvm
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Threading

Imports MultiLang.MultiLangProject
Imports MultiLang.MultiLangProjectDatabase
Imports MultiLang.MultiLangUI

Partial Public Class ctlToolWindow : Inherits UserControl : Implements INotifyPropertyChanged
#Region "New GUI"
    Private Async Sub cmiCBDeselectProperty_Click(sender As Object, e As EventArgs) Handles cmiCBDeselectProperty.Click
        ' The exception is held here and shown after the Try block because Visual Basic does not
        ' allow Await inside a Catch block.
        Dim errorToShow As Exception = Nothing
        Try
            Dim propertyList As New List(Of clsLanguageGridRow)
            Dim propertyName As String
            ' Web projects expose an HTML attribute name, other projects a control property name,
            ' so the row search differs per branch.
            If MouseClickNode.MLProject.WebProject Then
                propertyName = DirectCast(MouseClickNode.AssociatedObject, HtmlStringInfo).AttributeName
                GetEnabledAttributeNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            Else
                ' If the node holds no ControlsNodeInfo, TryCast yields Nothing and reading
                ' SimpleName throws, which the Catch then reports.
                propertyName = TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo).SimpleName
                GetEnabledPropertyNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            End If
            ' False selects the deselect path for the collected rows.
            Await SelectOrDeselectControlsNodesAllProjectsAsync(False, propertyList)
        Catch ex As Exception
            errorToShow = ex
        End Try
        If errorToShow IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(errorToShow, "Unhandled error", True)
        End If
    End Sub
    Private Async Sub cmiSMHideProperty_Click(sender As Object, e As EventArgs) Handles cmiSMHideProperty.Click
        Dim errorToShow As Exception = Nothing
        Try
            Dim propertyList As New List(Of clsLanguageGridRow)
            Dim propertyName As String
            If MouseClickNode.MLProject.WebProject Then
                propertyName = DirectCast(MouseClickNode.AssociatedObject, HtmlStringInfo).AttributeName
                GetNonHiddenNonEnabledAttributeNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            Else
                propertyName = TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo).SimpleName
                GetNonHiddenNonEnabledPropertyNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            End If

            ' True is passed here and False in the show handler below, so the same method both
            ' hides and shows rows.
            Await ShowOrHideControlsAndHtmlNodesAsync(True, propertyList)
        Catch ex As Exception
            errorToShow = ex
        End Try
        If errorToShow IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(errorToShow, "Unhandled error", True)
        End If
    End Sub
    Private Async Sub cmiSMShowProperty_Click(sender As Object, e As EventArgs) Handles cmiSMShowProperty.Click
        Dim errorToShow As Exception = Nothing
        Try
            Dim propertyList As New List(Of clsLanguageGridRow)
            Dim propertyName As String
            If MouseClickNode.MLProject.WebProject Then
                propertyName = DirectCast(MouseClickNode.AssociatedObject, HtmlStringInfo).AttributeName
                GetHiddenAttributeNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            Else
                propertyName = TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo).SimpleName
                GetHiddenPropertyNodes(tgvControlsGlobal.Nodes, propertyList, propertyName)
            End If

            Await ShowOrHideControlsAndHtmlNodesAsync(False, propertyList)
        Catch ex As Exception
            errorToShow = ex
        End Try
        If errorToShow IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(errorToShow, "Unhandled error", True)
        End If
    End Sub
#End Region

#Region "Store Dirty Resources "
    ''' <summary>
    ''' For managed code, the neutral resx is written first, then one resx per dirty language. After
    ''' that come local, ASP.NET Core and named resources, and the controls are updated. Other
    ''' projects export RC strings instead.
    ''' </summary>
    Private Async Function StoreDirtyResourcesAsync(ByVal dirtyNodes As List(Of clsLanguageGridRow), ByVal MLProject As ProjectInfoEx) As Task
        ' This awaits an already completed task, so it returns at once.
        Await Task.CompletedTask
        ' The file list stays Nothing outside the managed branch, where it is never used.
        Dim files As clsProjectItemArray = Nothing
        If MLProject.ManagedCode Then
            files = New clsProjectItemArray(MLProject.Project, clsProjectItemArray.enumFilter.OnlyResX)
            If MLProject.GenerateMultilangResx Then
                If MLProject.Dirty AndAlso MLProject.ManagedCode Then
                    'Original language can always be stored, also not against git. Is a reference language file!
                    Await MLProject.ResXUtil.ExportToResx_AllStr_NeutralAsync(files)
                End If
                ' With only one language there is nothing beyond the neutral file, so the
                ' per-language loop is skipped.
                If MLProject.Languages.Count > 1 AndAlso MLProject.Dirty Then
                    For Each objLanguage As MyCultureInfo In MLProject.Languages
                        'User requested original language settings to not be saved, or language not modified, skip
                        If MLProject.ResxForOriginalLang = False AndAlso MLProject.IsOriginalLanguage(objLanguage) Then Continue For
                        ' Clean languages are skipped, so only modified languages are rewritten.
                        If objLanguage.Dirty = False Then Continue For

                        Await MLProject.ResXUtil.ExportToResx_AllStr_SingleLangAsync(files, objLanguage)
                    Next
                End If
            End If
            ' Windows Store apps skip local and ASP.NET Core resources but still store named
            ' resources.
            If MLProject.WindowsStoreApp = False Then
                Await StoreDirtyLocalResourcesAsync(dirtyNodes, MLProject, files)
                If MLProject.AspNetCore Then
                    Await MLProject.ResXUtil.StoreDirtyAspCoreResourcesAsync(files)
                End If
            End If
            Await StoreDirtyNamedResourcesAsync(MLProject, files)

            Await UpdateDirtyMlUpdateControlsAsync(MLProject)
        Else
            ' A clean non-managed project returns here, and its Dirty flag is already False.
            If MLProject.Dirty = False Then Return
            Await MLProject.RcUtil.ExportRcStringsAsync(False)
        End If

        ' If any export above throws, this line is not reached and the project stays dirty for a
        ' later save.
        MLProject.Dirty = False
    End Function
    Private Async Function StoreDirtyResourcesForDirtyNodesAsync(ByVal dirtyNodes As List(Of clsLanguageGridRow)) As Task
        If dirtyNodes Is Nothing Then Return

        ' The HashSet keeps each project once. For example, rows from projects A, A and B give two
        ' store calls, each given the full row list.
        Dim projectList As HashSet(Of ProjectInfoEx) = dirtyNodes.Select(Function(x) x.MLProject).ToHashSet
        For Each objMLProject In projectList
            Await StoreDirtyResourcesAsync(dirtyNodes, objMLProject)
            ' The case check runs only after that project's resources have been stored.
            objMLProject.CheckForInconsistentCase()
        Next


    End Function
#End Region

End Class
