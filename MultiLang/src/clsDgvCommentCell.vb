' Text-box cell that, when its text is empty, shows greyed placeholder text taken from the row's
' associated object instead of a blank. Paint looks up the clsLanguageGridRow for the row index
' and picks the placeholder by node type and by whether the row's project is managed code. Only
' the drawn text changes; the cell value passed on is left as it was. Editing uses
' cldDgvLanguageTextBoxEditingControl.
Imports System.Drawing.Graphics
Imports MultiLangBase
Imports MultiLangProject.clsKeyCodeText
Imports MultiLangServices

Public Class clsDgvCommentCell
    Inherits DataGridViewTextBoxCell
    Private mInternalUpdate As Boolean = False

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(cldDgvLanguageTextBoxEditingControl)
        End Get
    End Property

    Protected Overrides Sub Paint(graphics As Graphics,
        ByVal clipBounds As Rectangle,
        ByVal cellBounds As Rectangle,
        ByVal rowIndex As Integer,
        ByVal cellState As DataGridViewElementStates,
        ByVal value As Object,
        ByVal formattedValue As Object,
        ByVal errorText As String,
        ByVal cellStyle As DataGridViewCellStyle,
        ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle,
        ByVal paintParts As DataGridViewPaintParts)
        ' Writes one trace entry per paint, tagged with the row index.
        TraceBufferService.GetService().Add($"clsDgvCommentCell.Paint({rowIndex})")

        Dim strPrefix As String
        Dim row As clsLanguageGridRow
        Dim nodeType As enumNodeType

        strPrefix = formattedValue.ToString
        If rowIndex >= 0 Then
            row = TryCast(GetVirtualNode(DataGridView, rowIndex), clsLanguageGridRow)
            If row IsNot Nothing Then
                ' The grey colours are set even when no placeholder is found, so an empty comment
                ' for any other node type paints blank.
                If strPrefix.IsNullOrEmpty Then
                    cellStyle.ForeColor = Color.DarkGray
                    cellStyle.SelectionForeColor = Color.WhiteSmoke

                    nodeType = row.NodeType
                    If row.MLProject IsNot Nothing Then
                        ' In managed-code projects, controls show their ProgID and the ASP tag
                        ' node types, enabled or disabled, show their tag name; other node types
                        ' keep the empty text.
                        If row.MLProject.ManagedCode Then
                            Select Case nodeType
                                Case enumNodeType.ntControl
                                    Dim cnObj As ControlsNodeInfo = TryCast(row.AssociatedObject, ControlsNodeInfo)
                                    If cnObj IsNot Nothing Then
                                        strPrefix = cnObj.ProgID
                                    End If
                                Case enumNodeType.ntAspTagInferredText, enumNodeType.ntAspTag, enumNodeType.ntAspInertTag, enumNodeType.ntAspTagInferredTextDisabled, enumNodeType.ntAspTagDisabled
                                    Dim tagInfo As HtmlStringInfo = TryCast(row.AssociatedObject, HtmlStringInfo)
                                    If tagInfo IsNot Nothing Then
                                        strPrefix = tagInfo.Tag
                                    End If
                                Case Else

                            End Select
                        Else
                            ' Otherwise only control and simple-property nodes get a placeholder,
                            ' the ProgID of their ControlsNodeInfo.
                            Select Case nodeType
                                Case enumNodeType.ntControl, enumNodeType.ntSimplePropertyDisabled, enumNodeType.ntSimpleProperty
                                    Dim cnObj As ControlsNodeInfo = TryCast(row.AssociatedObject, ControlsNodeInfo)
                                    If cnObj IsNot Nothing Then
                                        strPrefix = cnObj.ProgID
                                    End If
                                Case Else
                            End Select
                        End If
                    End If
                Else
                    cellStyle.ForeColor = PlainTextForeground
                    cellStyle.SelectionForeColor = SelectedTextForeground
                End If
            End If
        End If
        ' strPrefix goes in as the formatted value while value stays untouched, so the placeholder
        ' is only displayed and never stored.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, strPrefix, errorText, cellStyle, advancedBorderStyle, paintParts)
    End Sub


End Class
