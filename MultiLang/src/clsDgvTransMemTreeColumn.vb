Option Explicit On
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
''' Grid column to display and update the tree data
''' </summary>
Public Class clsDgvTransMemTreeColumn
    Inherits TreeGridViewVirtual.TreeGridColumn

    Public Sub New()
        ' The custom cell colours rows by tree level before the base tree cell paints them.
        Me.CellTemplate = New clsDgvTransMemTreeCell()
    End Sub

    ''' <summary>
    ''' Clone a new column with the same type and cell template (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone(), clsDgvTransMemTreeColumn)
    End Function
End Class

Public Class clsDgvTransMemTreeCell
    Inherits TreeGridViewVirtual.TreeGridCell
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        If (rowIndex >= 0) Then
            Dim oNode As clsTransMemoryGridItem = TryCast(Me.DataGridView.GetVirtualNode(rowIndex), clsTransMemoryGridItem)
            ' Level-1 nodes, and rows without a clsTransMemoryGridItem, get khaki and a width
            ' of the grid width minus 2, so the cell paints across the other columns. Deeper
            ' nodes get light blue.
            If oNode Is Nothing OrElse oNode.Level = 1 Then
                cellStyle.BackColor = Color.Khaki
                cellBounds.Width = DataGridView.Width - 2
            Else
                cellStyle.BackColor = Color.LightBlue
            End If
        End If
        ' Header rows reach the base paint unchanged; other rows pass through with the
        ' adjusted style and bounds.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
    End Sub
End Class
