''' <summary>
''' Draws a check-box column cell as an icon chosen from its owning clsDgvBooleanColumn instead of a
''' standard check box. It fills the cell background, paints the border, dropping the right edge
''' when the column asks, then maps the value to the column's true or false icon and centres it.
''' Values of clsActionListItem.enumActionState are mapped too, and not-applicable or empty values
''' draw no icon.
''' </summary>
Public Class clsDgvBooleanCell
    Inherits DataGridViewCheckBoxCell

    Protected Overrides Sub Paint(
            ByVal graphics As System.Drawing.Graphics,
            ByVal clipBounds As System.Drawing.Rectangle,
            ByVal cellBounds As System.Drawing.Rectangle,
            ByVal rowIndex As Integer,
            ByVal elementState As DataGridViewElementStates,
            ByVal value As Object,
            ByVal formattedValue As Object,
            ByVal errorText As String,
            ByVal cellStyle As DataGridViewCellStyle,
            ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle,
            ByVal paintParts As DataGridViewPaintParts)

        ' For a negative row index this override draws nothing at all.
        If rowIndex >= 0 Then
            Dim column As clsDgvBooleanColumn = TryCast(OwningColumn, clsDgvBooleanColumn)
            Dim imageIcon As System.Drawing.Icon = Nothing
            ' The container plus SetClip keeps the Clear call and the icon inside this cell;
            ' EndContainer restores the caller's clip so later cells are unaffected.
            Dim gPrev As Drawing.Drawing2D.GraphicsContainer = graphics.BeginContainer()
            graphics.SetClip(cellBounds)
            If elementState.HasFlag(DataGridViewElementStates.Selected) Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If
            If column IsNot Nothing AndAlso Not column.ShowRightBorder Then
                advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
            End If
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
            If column IsNot Nothing Then
                If value Is Nothing Then
                    imageIcon = Nothing
                ElseIf TypeOf (value) Is clsActionListItem.enumActionState Then
                    Select Case CType(value, clsActionListItem.enumActionState)
                        Case clsActionListItem.enumActionState.asNotApplicable
                            imageIcon = Nothing
                        Case clsActionListItem.enumActionState.asNotDone
                            imageIcon = column.ImageFalse
                        Case clsActionListItem.enumActionState.asDone
                            imageIcon = column.ImageTrue
                    End Select
                ElseIf CBool(value) Then
                    imageIcon = column.ImageTrue
                Else
                    imageIcon = column.ImageFalse
                End If
            End If

            If imageIcon IsNot Nothing Then
                ' Centring example: Left 100, Right 140 and a 16-pixel icon give (100 + 140 - 16)
                ' / 2 = 112, leaving 12 pixels on each side.
                graphics.DrawIcon(imageIcon,
                                  (cellBounds.Left + cellBounds.Right - imageIcon.Width) / 2,
                                  (cellBounds.Top + cellBounds.Bottom - imageIcon.Height) / 2)
            End If
            graphics.EndContainer(gPrev)
        End If
    End Sub

End Class
