''' <summary>
''' For clsTransMemoryGridItem rows at Level 1, this cell draws only a right border and no content,
''' so it visually merges with its neighbours. Rows at other levels paint normally, and header rows
''' paint nothing.
''' </summary>
Public Class clsDvgTransMemMergeIntoCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        If rowIndex >= 0 Then
            Dim node As clsTransMemoryGridItem = DataGridView.GetVirtualNode(rowIndex)
            If node.Level = 1 Then
                ' With left, top and bottom switched off, PaintBorder draws just the right edge,
                ' and no background or text is painted.
                advancedBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.None
                advancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
                advancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
                MyBase.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
            Else
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            End If
        End If
    End Sub

End Class
