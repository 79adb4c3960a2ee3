''' <summary>
''' Draws action-list text. When a row's bound clsActionListItem starts as asNotApplicable, the cell
''' gets a light yellow background and is stretched to the grid's width, so its text spans the
''' following columns. Other rows paint normally.
''' </summary>
Public Class clsDgvMergingTextCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        If rowIndex >= 0 Then
            Dim rli As clsActionListItem = TryCast(DataGridView.Rows(rowIndex).DataBoundItem, clsActionListItem)
            If rli Is Nothing Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Else
                If rli.InitialState = clsActionListItem.enumActionState.asNotApplicable Then
                    ' cellBounds is a structure passed by value, so widening it only affects this
                    ' paint; a 600-pixel grid gives 598. clsDgvTextImageCell paints nothing in
                    ' these rows.
                    cellBounds.Width = DataGridView.Width - 2
                    cellStyle.BackColor = Color.LightGoldenrodYellow
                    MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                Else
                    MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                End If
            End If
        End If
    End Sub

End Class
