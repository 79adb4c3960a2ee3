' Context-menu handlers that select, deselect, hide or show every grid row sharing the clicked
' row's original text, or select every controls-grid row sharing its property or attribute name.
' Each handler reads MouseClickNode and MouseClickGrid, gathers matching rows into a list with a
' modNewGridsUtil query, then passes that list to the source, controls or resources routine chosen
' by which global grid was clicked. Exceptions are stored in a local and reported after the Try
' block, because Visual Basic does not allow Await inside a Catch.
Option Explicit On
Option Infer Off
Option Strict On

Imports EnvDTE
Imports VSLangProj
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualStudio.Shell

Imports MultiLangDTEUtil.DTEUtilities
Imports MultiLangUI.clsMultiLangUIUtil
Imports MultiLangUtil
Imports Microsoft.VisualStudio.Text
Imports Microsoft.CodeAnalysis
Imports MultiLangCodeParser.modHTMLCodeParser

Imports MultiLang.clsDgvGridViewComboboxCell

Imports DocumentFormat.OpenXml.Bibliography
Imports Microsoft.VisualStudio.Threading
Imports Microsoft.VisualStudio.Imaging
Imports System.Windows.Documents
Imports MultiLangCS.CodeParser
Imports MultiLangBase.clsSharedSourceBase
Imports MultiLangCodeParser.modCommonCodeParser
Imports MultiLangCodeParser
Imports MultiLangCodeParser.modVBClassParser
Imports MultiLangDTEUtil

Imports Root = Microsoft.CodeAnalysis.SyntaxNode
Imports Microsoft.CodeAnalysis.Text

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements ComponentModel.INotifyPropertyChanged

#Region "Context menu event procedures"

    ''' <summary>
    ''' Selects matching rows: only rows that are neither hidden nor enabled are gathered, so rows
    ''' already selected are left alone, and True asks the chosen routine to select.
    ''' </summary>
    Private Async Sub cmiCBSelectText_Click(sender As Object, e As EventArgs) Handles cmiCBSelectText.Click
        Dim caughtEx As Exception = Nothing
        Try

            ' select or deselext menu item clicked
            Dim originalText As String = MouseClickNode.OriginalText
            ' Filled by the query below. If nothing matches, it stays empty and is still passed
            ' on.
            Dim nodeList As New List(Of clsLanguageGridRow)

            ' get all non hidden nodes that have the original text and are not enabled
            ' e.g. non selected nodes
            modNewGridsUtil.GetNonHiddenNonEnabledWithTextNodes(MouseClickGrid.Nodes, nodeList, originalText)

            ' The grid is matched by reference against the three global grids. If the click came
            ' from any other grid, the list is built but nothing is changed.
            If MouseClickGrid Is tgvSourceGlobal Then
                ' do deanimation for source grid
                Await SelectOrDeselectSourceNodesAsync(True, nodeList, False, False)

            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                ' controls grid
                Await SelectOrDeselectControlsNodesAllProjectsAsync(True, nodeList)

            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await SelectOrDeselectResourceNodesAsync(True, nodeList)

            End If

        Catch ex As Exception
            ' Kept for reporting outside the Catch, where awaiting ShowErrorAndCleanUpAsync is
            ' allowed.
            caughtEx = ex
        End Try
        ' Runs only when the Try block failed. The error, a caption and True are passed to the
        ' shared error routine.
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Deselects matching rows: it gathers only enabled rows, which are the selected ones, and
    ''' passes False to the same routines used for selecting.
    ''' </summary>
    Private Async Sub cmiCBDeselectText_Click(sender As Object, e As EventArgs) Handles cmiCBDeselectText.Click
        Dim caughtEx As Exception = Nothing
        Try

            ' select or deselext menu item clicked
            Dim originalText As String = MouseClickNode.OriginalText
            Dim nodeList As New List(Of clsLanguageGridRow)

            ' get all enabled nodes that have the original text
            ' e.g. selected nodes
            modNewGridsUtil.GetEnabledWithTextNodes(MouseClickGrid.Nodes, nodeList, originalText)

            ' As with select, a grid other than the three global grids leaves the gathered rows
            ' untouched.
            If MouseClickGrid Is tgvSourceGlobal Then
                ' do deanimation for source grid
                Await SelectOrDeselectSourceNodesAsync(False, nodeList, False, False)

            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                ' controls grid
                Await SelectOrDeselectControlsNodesAllProjectsAsync(False, nodeList)

            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await SelectOrDeselectResourceNodesAsync(False, nodeList)

            End If

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Hides matching rows. It uses the same query as select (not hidden, not enabled), so a
    ''' selected row with the same text is not hidden.
    ''' </summary>
    Private Async Sub cmiSMHideText_Click(sender As Object, e As EventArgs) Handles cmiSMHideText.Click
        Dim caughtEx As Exception = Nothing
        Try

            ' hide or show hide menu item clicked
            Dim originalText As String = MouseClickNode.OriginalText
            Dim nodeList As New List(Of clsLanguageGridRow)

            ' get all non hidden nodes that have the original text and are not enabled
            ' e.g. non selected nodes
            modNewGridsUtil.GetNonHiddenNonEnabledWithTextNodes(MouseClickGrid.Nodes, nodeList, originalText)

            ' For the source grid, AddInSettings.HideInSourceCode is passed through to the hide
            ' routine. The controls and resources routines take only the flag and the list.
            If MouseClickGrid Is tgvSourceGlobal Then
                ' do deanimation for source grid
                Await ShowOrHideSourceNodesAsync(True, nodeList, False, AddInSettings.HideInSourceCode)

            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                ' controls grid
                Await ShowOrHideControlsAndHtmlNodesAsync(True, nodeList)

            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await ShowOrHideResourceNodesAsync(True, nodeList)

            End If

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

    ''' <summary>
    ''' Shows rows again: only rows that are currently hidden are gathered, and False reverses the
    ''' hide done by the handler above.
    ''' </summary>
    Private Async Sub cmiSMShowText_Click(sender As Object, e As EventArgs) Handles cmiSMShowText.Click
        ' restore to not modified state
        Dim caughtEx As Exception = Nothing
        Try

            ' hide or show hide menu item clicked
            Dim originalText As String = MouseClickNode.OriginalText
            Dim nodeList As New List(Of clsLanguageGridRow)

            ' get all hidden nodes that have the original text
            modNewGridsUtil.GetHiddenWithTextNodes(MouseClickGrid.Nodes, nodeList, originalText)

            If MouseClickGrid Is tgvSourceGlobal Then
                ' do deanimation for source grid
                Await ShowOrHideSourceNodesAsync(False, nodeList, False, AddInSettings.HideInSourceCode)

            ElseIf MouseClickGrid Is tgvControlsGlobal Then
                ' controls grid
                Await ShowOrHideControlsAndHtmlNodesAsync(False, nodeList)

            ElseIf MouseClickGrid Is tgvResourcesGlobal Then
                Await ShowOrHideResourceNodesAsync(False, nodeList)

            End If

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Sub

    ''' <summary>
    ''' Selects, across the controls grid, every non-hidden, non-enabled row with the clicked row's
    ''' property or attribute name. The search always uses tgvControlsGlobal, whichever grid was
    ''' clicked.
    ''' </summary>
    Private Async Sub cmiCBSelectProperty_Click(sender As Object, e As EventArgs) Handles cmiCBSelectProperty.Click
        Dim caughtEx As Exception = Nothing
        Try

            Dim nodeList As New List(Of clsLanguageGridRow)

            Dim propertyNameToSelect As String

            ' Web projects identify a row by the HtmlStringInfo attribute name, other projects by
            ' the ControlsNodeInfo SimpleName. If AssociatedObject is of another type, the
            ' DirectCast throws, or the TryCast gives Nothing and reading SimpleName throws;
            ' either error is caught and reported below.
            If DirectCast(MouseClickNode.MLProject, ProjectInfoBase).WebProject Then
                propertyNameToSelect = (DirectCast(MouseClickNode.AssociatedObject, HtmlStringInfo)).AttributeName

                ' Matches attribute rows by name, so clicking an attribute selects that attribute
                ' on every matching controls-grid row.
                modNewGridsUtil.GetNonHiddenNonEnabledAttributeNodes(tgvControlsGlobal.Nodes, nodeList, propertyNameToSelect)
            Else
                propertyNameToSelect = (TryCast(MouseClickNode.AssociatedObject, ControlsNodeInfo)).SimpleName

                ' Matches property rows by SimpleName, for example every row for the same property
                ' across all controls.
                modNewGridsUtil.GetNonHiddenNonEnabledPropertyNodes(tgvControlsGlobal.Nodes, nodeList, propertyNameToSelect)
            End If
            ' do animation for controls grid
            Await SelectOrDeselectControlsNodesAllProjectsAsync(True, nodeList)

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            ' Same error path as the other handlers: report and clean up only after a caught
            ' exception.
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Sub

#End Region

End Class
