Option Explicit On
Imports System.ComponentModel
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
''' Cell display of StringId in grid (used only for tables) 
''' </summary>
Public Class clsDgvStringIdColumn
    Inherits DataGridViewTextBoxColumn
    ''' <summary>Default constructor, uses the default cell type</summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Every cell of this column takes its text from the row node, not from a stored value.
        Me.CellTemplate = New clsDgvStringIdCell()
    End Sub

    ''' <summary>
    ''' Clone a new column with the same type and cell template (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone(), clsDgvStringIdColumn)
    End Function
End Class


''' <summary>
''' Cell display of StringId in grid (used only for tables) 
''' </summary>
Public Class clsDgvStringIdCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
        TraceBufferService.GetService.Add($"clsDgvStringIdCell.GetFormattedValue({rowIndex})")

        Dim sStringId As String = "" 'default to a blank cell
        Dim oNode As clsLanguageGridRow

        If rowIndex >= 0 Then
            oNode = TryCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)
            ' A node type failing IsEnabled, or a StringId of -1, leaves the cell blank.
            If oNode IsNot Nothing AndAlso IsEnabled(oNode.NodeType) AndAlso oNode.StringId <> -1 Then
                ' For example, StringId 42 is shown as "42".
                sStringId = oNode.StringId.ToString()
            End If
        End If

        Return sStringId

    End Function

End Class
