' Reverts an HTML string node to plain text in the editor, and applies select or deselect across
' projects. Deselecting disables the node, writes its original text over the tag's outer span,
' stores the new positions, then drops the named resource if nothing uses it and redraws the row.
' The multi-project routine handles each distinct project once, sending web projects to HTML
' handling and all others to control handling.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangCommon
Imports MultiLangProject
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio
Imports MultiLangBase
Partial Public Class ctlToolWindow : Inherits UserControl : Implements INotifyPropertyChanged

#Region "Select or deselect html resource"

    ''' <summary>
    ''' Node.AssociatedObject must hold an HtmlStringInfo, or the CType cast fails.
    ''' </summary>
    Private Async Function DeselectHtmlResourceCoreAsync(Node As clsLanguageGridRow, ViewWrapper As TextViewWrapper) As Task
        Dim Info As HtmlStringInfo = CType(Node.AssociatedObject, HtmlStringInfo)
        Dim MLProject As ProjectInfoEx = Node.MLProject
        Dim FullName As String = Node.FullName
        Node.NodeType = enumNodeType.ntHtmlStringDisabled

        Info.StringType = enumHtmlStringType.Basic
        Info.ConvertToHtmlText()
        Dim OriText As String = Node.OriginalText
        ' The HTML view has to be visible before edit points are taken from it.
        ViewWrapper.EnsureHtmlVisible()
        Dim Pos As PosLineCol = Info.OuterPos
        Dim [End] As PosLineCol = Info.OuterEnd
        Dim StartEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset(Pos.Line, Pos.Column)
        Dim EndEdit As EditPoint = ViewWrapper.EditPointAtLineAndOffset([End].Line, [End].Column)
        ' An empty outer span has nothing to replace, so the text is inserted at its end.
        If Info.OuterText.IsNullOrEmpty() Then
            Await ViewWrapper.InsertAsync(EndEdit, OriText)
        Else
            Await ViewWrapper.ReplaceTextAsync(StartEdit, EndEdit, OriText, 0)
        End If
        ' The edit points are read again after the edit so they give the positions of the new
        ' text.
        Pos = New PosLineCol(StartEdit.AbsoluteCharOffset, StartEdit.Line, StartEdit.LineCharOffset)
        [End] = New PosLineCol(EndEdit.AbsoluteCharOffset, EndEdit.Line, EndEdit.LineCharOffset)
        Info.SetTagPositionAndText(Pos, [End], OriText)
        ' Tag and inner ranges get the same span because the text is now plain, with no
        ' surrounding markup.
        Info.SetInnerPositionAndText(Pos, [End], OriText)
        Await RemoveNamedResourceIfUnusedAsync(MLProject, FullName)
        Node.InvalidateRow()
    End Function

#End Region

    Friend Async Function SelectOrDeselectControlsNodesAllProjectsAsync(NewState As Boolean, Nodes As List(Of clsLanguageGridRow)) As Task
        ' The HashSet keeps each project to one pass even when many nodes share it, and each pass
        ' gets the full Nodes list.
        For Each MLProject In (From Node In Nodes Select Prj = Node.MLProject).ToHashSet()
            If MLProject.WebProject Then
                Await SelectOrDeselectHtmlNodesAsync(MLProject, NewState, Nodes)
            Else
                Await SelectOrDeselectControlsNodesAsync(MLProject, NewState, Nodes)
            End If
        Next
        ' Only a single-node call shows the node afterwards.
        If Nodes.Count = 1 Then
            Await ShowControlsNodeAsync(Nodes(0))
        End If
    End Function

End Class
