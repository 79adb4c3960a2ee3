''' <summary>
''' Check box cell that never draws the check box. A True value shows the owning
''' clsDgvTickOrNothingColumn's tick icon centred in the cell, and False shows nothing. Paint lets
''' the base class draw everything except the content, then clears the cell to the selection or
''' normal back colour. It then redraws the border without its right side and adds the icon.
''' </summary>
Public Class clsDgvTickOrNothingCell
    Inherits DataGridViewCheckBoxCell

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        If rowIndex >= 0 Then
            ' paint without the check box itself.
            Dim paintParts2 As DataGridViewPaintParts = paintParts And Not (DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ContentForeground)

            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle,
                         advancedBorderStyle, paintParts2)
            Dim str_col As clsDgvTickOrNothingColumn
            Dim img As Icon = Nothing


            str_col = TryCast(OwningColumn, clsDgvTickOrNothingColumn)

            If str_col IsNot Nothing Then
                ' CBool of Nothing is False, so an empty value shows no tick. With another owning
                ' column type, img stays Nothing.
                If CBool(value) Then
                    img = str_col.ImageTrue
                Else
                    img = Nothing
                End If
            End If

            Dim obj_g_c As Drawing2D.GraphicsContainer
            obj_g_c = graphics.BeginContainer
            graphics.SetClip(cellBounds)

            If (elementState And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If

            ' paint boarder manually.
            advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

            If img IsNot Nothing Then
                ' center it horizontally and vertically
                Dim p As New Point(CInt((cellBounds.Left + cellBounds.Right - img.Width) / 2), CInt((cellBounds.Top + cellBounds.Bottom - img.Height) / 2))
                ' Centred in both directions: a cell from x 200 to 240 with a 16-pixel icon draws
                ' at x 212.
                graphics.DrawIcon(img, p.X, p.Y)
            End If
            graphics.EndContainer(obj_g_c)

        End If
    End Sub
End Class
