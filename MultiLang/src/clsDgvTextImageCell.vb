''' <summary>
''' Paints a clsStatusAndText value as its text preceded by a state icon from the owning
''' clsDgvTextImageColumn. The icon is a red cross for asNotDone, a check mark for asDone, and
''' nothing for asNotApplicable. Rows whose bound clsActionListItem starts as asNotApplicable are
''' left unpainted, since clsDgvMergingTextCell widens across them. A value of another type, or a
''' different owning column, also paints nothing.
''' </summary>
Friend Class clsDgvTextImageCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        If rowIndex >= 0 Then
            Dim rli As clsActionListItem = TryCast(DataGridView.Rows(rowIndex).DataBoundItem, clsActionListItem)
            If rli Is Nothing OrElse rli.InitialState <> clsActionListItem.enumActionState.asNotApplicable Then
                Dim objValue As clsStatusAndText = TryCast(value, clsStatusAndText)
                Dim str_col As clsDgvTextImageColumn = TryCast(OwningColumn, clsDgvTextImageColumn)
                Dim img As Icon = Nothing
                If objValue IsNot Nothing AndAlso str_col IsNot Nothing Then

                    ' add image width of invisible prefix.
                    cellStyle.Padding = New Padding(cellStyle.Padding.Left + str_col.ImageWidth,
                                                    cellStyle.Padding.Top, cellStyle.Padding.Right, cellStyle.Padding.Bottom)

                    ' The left padding was widened by the image width, so the text starts after
                    ' the icon slot; for example, padding 2 plus a 16-pixel icon gives 18. Only
                    ' the text is passed as the value and the formatted value.
                    MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, objValue.Text, objValue.Text, errorText, cellStyle, advancedBorderStyle, paintParts)

                    Select Case objValue.Status
                        Case clsActionListItem.enumActionState.asNotApplicable
                            img = Nothing
                        Case clsActionListItem.enumActionState.asNotDone
                            img = str_col.ImageFalse
                        Case clsActionListItem.enumActionState.asDone
                            img = str_col.ImageTrue
                    End Select

                    If img IsNot Nothing Then
                        Dim obj_g_c As Drawing2D.GraphicsContainer
                        obj_g_c = graphics.BeginContainer
                        ' The icon is drawn at the cell's left edge, vertically centred, inside a
                        ' container clipped to the cell.
                        graphics.SetClip(cellBounds)
                        ' center it vertically
                        graphics.DrawIcon(img, cellBounds.X, CInt((cellBounds.Y + cellBounds.Bottom - img.Height) / 2))
                        graphics.EndContainer(obj_g_c)
                    End If
                End If
            End If
        End If
    End Sub

End Class
