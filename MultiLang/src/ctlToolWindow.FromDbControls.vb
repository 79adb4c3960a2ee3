' Rebuilds the Controls branch of the tool window's tree grid from the cached controls-scan
' results table, and restores which nodes are expanded. FromDbControlsAsync clears the existing
' branch and then walks the result rows in table order. It uses each row's ItemLevel and a stack
' of open parents to recreate the hierarchy, and fills each node from the row and the project's
' property data. RestoreControlsExpandStatusAsync only reapplies the stored Expanded flag to the
' component nodes directly under the Controls root.
Imports MultiLangProject.DTEUtilities
Imports MultiLang.ControlsScanResultsCache
Imports MultiLangProjectDatabase.GridViewsCache
Imports MultiLangProject
Imports TreeGridViewVirtual
Imports ML = MultiLangServices
Imports ProgIDEnum = MultiLangProjectDatabase.ProgIDEnum
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data
Imports System.IO
Imports EnvDTE
Imports MVP = Microsoft.VisualStudio.Shell
Imports VSL = Microsoft.VisualStudio.Shell.Interop
Imports MultiLangProjectDatabase

Imports System.Collections.Generic
Imports System.ComponentModel

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

#Region "Writing project data to grid"

    ''' <summary>
    ''' Expands the Controls root, then looks up each top-level child's component row in the scan
    ''' results. A node changes state only when exactly one row matches; with zero or several
    ''' matches it keeps its current state.
    ''' </summary>
    Private Async Function RestoreControlsExpandStatusAsync(ByVal MLProject As ProjectInfoEx) As Task

        Dim ControlsNode As clsLanguageGridRow
        Dim caughtException As Exception = Nothing

        Try

            Dim MergedResultsTable As ControlsScanResultsCache.ControlsScanResultsDataTable = MLProject.GetControlsScanResults

            Await ExpandOnMainThreadAsync(MLProject.RootNodeControls)

            For Each ControlsNode In MLProject.RootNodeControls.Nodes

                ' Matches the row for this component name whose NodeType is the component type, so
                ' the component's property rows are excluded.
                Dim mergedRows As ControlsScanResultsCache.ControlsScanResultsRow() = MergedResultsTable.Select("Component = '" & ControlsNode.ComponentName & "' AND NodeType = " & enumNodeType.ntComponent)
                If mergedRows.Length = 1 Then

                    If mergedRows(0).Expanded Then
                        Await ExpandOnMainThreadAsync(ControlsNode)
                    Else
                        Await CollapseOnMainThreadAsync(ControlsNode)
                    End If

                End If

            Next

        Catch exUnknown As Exception 'Delegate error
            ' Visual Basic does not allow Await inside a Catch block, so the exception is stored
            ' here and the error dialog is awaited after the Try.
            caughtException = exUnknown
        End Try

        If caughtException IsNot Nothing Then
            Await ML.ErrorMessageService.ShowErrorDialogAsync(caughtException, "Unhandled error")
        End If

    End Function


    ''' <summary>
    ''' Rows are expected in tree order, each with an ItemLevel giving its depth. A component row
    ''' resets the hierarchy, and every later row becomes a child of the nearest preceding node one
    ''' level up.
    ''' </summary>
    Private Async Function FromDbControlsAsync(ByVal MLProject As ProjectInfoEx) As Task

        Log("FromDbControls()")

        Dim ControlNode As clsControlsNode
        Dim bShowHiddenProperties As Boolean = AddInSettings.ShowHiddenProperties
        Dim dtResults As ControlsScanResultsDataTable = MLProject.GetControlsScanResults
        Dim csrRow As ControlsScanResultsCache.ControlsScanResultsRow
        Dim NodeType As enumNodeType
        Dim Component As String
        Dim FullName As String
        Dim ShortName As String
        Dim ProgID As String
        Dim bHidden As Boolean
        Dim ResourceName As String
        Dim StringID As Integer

        ' Renumbering stays suspended during the bulk insert and is resumed on the main thread
        ' after the loop.
        tgvControlsGlobal.SuspendRenumbering()

        ' Removes the old nodes from the string ID index before clearing them, so the index does
        ' not keep references to nodes that are no longer in the tree.
        MLProject.RemoveNodesFromStringIDIndex(MLProject.RootNodeControls.Nodes)
        MLProject.RootNodeControls.Nodes.Clear()

        Await SetTabIndexAsync(enumTabNumbers.tnControls)
        InitProgressBar(dtResults.Count, MLString.ml_string(401, "Loading results of previous controls scan"))

        Dim currentParentNode As clsLanguageGridRow = Nothing
        Dim parentNodeStack As New Stack(Of clsLanguageGridRow)()
        Dim currentControl As clsFormOrControl = Nothing

        For Each csrRow In dtResults

            NodeType = csrRow.NodeType
            Component = csrRow.Component
            FullName = csrRow.FullName
            ShortName = csrRow.ShortName
            ProgID = csrRow.ProgID

            bHidden = False
            ResourceName = ""
            StringID = -1

            ' Consecutive rows usually share a component, so the last lookup is reused; the name
            ' comparison ignores case.
            If Not IsNothing(currentControl) AndAlso String.Compare(currentControl.InternalName, Component, True) = 0 Then
                'Keep using current object
            Else
                currentControl = MLProject.FormsAndControls.FindByInternalName(Component)
            End If

            'some other file... perhaps another project, or a big version change. skip.
            If IsNothing(currentControl) Then
                ' Skipped rows still advance the progress bar, so it ends at dtResults.Count.
                IncrementProgressBar()
                Continue For
            End If

            Select Case NodeType
                Case enumNodeType.ntComponent

                    ' Restarts the stack at the root, so the component row with its ItemLevel of 1
                    ' keeps only the root after the pop loop and is added under it.
                    parentNodeStack.Clear()
                    currentParentNode = MLProject.RootNodeControls
                    Await ExpandOnMainThreadAsync(currentParentNode)
                    parentNodeStack.Push(currentParentNode)

                Case enumNodeType.ntSimplePropertyDisabled, enumNodeType.ntStringArrayElementDisabled, enumNodeType.ntExtendedPropertyDisabled,
                    enumNodeType.ntSimpleProperty, enumNodeType.ntStringArrayElement, enumNodeType.ntExtendedProperty

                    ' If no matching property is found, the row keeps the defaults set above:
                    ' empty resource name, string ID -1, not hidden.
                    Dim ctlProperty As MultiLangProjectDatabase.IControlProperty = MLProject.ProjectInfo.FindProperty(Component, FullName)
                    If ctlProperty IsNot Nothing Then
                        ResourceName = ctlProperty.ResourceName
                        StringID = ctlProperty.StringID
                        bHidden = ctlProperty.Hidden
                    End If

            End Select

            'Move backwards to parent node
            Do While parentNodeStack.Count > csrRow.ItemLevel
                ' Example: with the stack [root, A, B] and a row at ItemLevel 2, B is popped; the
                ' new node goes under A and the stack becomes [root, A, new].
                parentNodeStack.Pop()
            Loop

            Dim newnode As clsLanguageGridRow

            ' WPF components get a XAML node; other components get a controls node, which also
            ' carries a compiler name.
            If IsWPF(currentControl.UiType) Then
                Dim xamlNode As New clsXamlNode(NodeType, MLProject, FullName, Component, currentControl.MainFile)
                newnode = xamlNode
                xamlNode.SimpleName = ShortName
                xamlNode.ArrayIndexOrCount = csrRow.ArrayIndexOrCount
                xamlNode.ResourceName = ResourceName
                xamlNode.ControlsScanID = csrRow.ControlsScanID
            Else
                ControlNode = New clsControlsNode(NodeType, MLProject, FullName, Component, currentControl.MainFile)
                newnode = ControlNode
                ControlNode.SimpleName = ShortName
                ControlNode.ArrayIndexOrCount = csrRow.ArrayIndexOrCount
                ControlNode.ResourceName = ResourceName
                ControlNode.ControlsScanID = csrRow.ControlsScanID

                If Not csrRow.IsCompilerNameNull() Then
                    ControlNode.CompilerName = csrRow.CompilerName
                Else
                    ' When the stored compiler name is null, the resource name is used instead.
                    ControlNode.CompilerName = ControlNode.ResourceName
                End If
            End If

            If NodeType = enumNodeType.ntComponent Then SetComponentNodeImageControls(newnode, ProgID)

            ' The stack is empty only if a row's ItemLevel is 0, in which case the node is
            ' attached directly to the root.
            If parentNodeStack.Count > 0 Then
                parentNodeStack.Peek.Nodes.Add(newnode)
            Else
                MLProject.RootNodeControls.Nodes.Add(newnode)
            End If

            ' Every node is pushed, so a following row with a deeper ItemLevel becomes its child.
            parentNodeStack.Push(newnode)

            newnode.SortKey = csrRow.SortKey
            newnode.IsHidden = bHidden 'Individual
            newnode.OriginalText = csrRow.OriginalText
            newnode.StringId = StringID
            newnode.FullName = FullName

            ' Reapplies the expanded state saved with the row, node by node, as the tree is built.
            If csrRow.Expanded Then
                Await ExpandOnMainThreadAsync(newnode)
            Else
                Await CollapseOnMainThreadAsync(newnode)
            End If

            IncrementProgressBar()

        Next

        Await ResumeRenumberingOnMainThreadAsync(tgvControlsGlobal)

    End Function

#End Region

End Class
