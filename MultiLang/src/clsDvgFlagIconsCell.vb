''' <summary>
''' Image cell that shows a vertical stack of 16-pixel flag icons describing a string row. The flags
''' cover line breaks, verbatim text, interpolated strings, attribute parameters, duplicate text and
''' an out-of-date original. GetPreferredSize counts the same conditions to size the row. Paint
''' draws one icon per condition from the owning clsDvgFlagIconsColumn and builds the matching
''' tooltip. A left click within the icon span raises CellContentClick.
''' </summary>
Public Class clsDvgFlagIconsCell
    Inherits DataGridViewImageCell

    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        Try

            Dim str_col As clsDvgFlagIconsColumn

            MyBase.OnMouseClick(e)

            ' CType throws for another owning column type; the Catch reports it in a dialog
            ' instead of letting the click fail.
            str_col = CType(OwningColumn, clsDvgFlagIconsColumn)

            ' e.X is relative to the cell, so only clicks between ImageLeft and the exclusive
            ' ImageRight count.
            If e.Button = System.Windows.Forms.MouseButtons.Left _
                                        AndAlso e.X >= str_col.ImageLeft _
                                        AndAlso e.X < str_col.ImageRight Then
                RaiseCellContentClick(New DataGridViewCellEventArgs(ColumnIndex, e.RowIndex))
            End If

        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Error in SunMoonStars cell")
        End Try
    End Sub

    Protected Overrides Function GetPreferredSize(graphics As Graphics, cellStyle As DataGridViewCellStyle, rowIndex As Integer, constraintSize As Size) As Size

        MultiLangServices.TraceBufferService.GetService.Add($"clsDvgFlagIconsCell.GetPreferredSize({rowIndex})")

        Dim int_height As Integer = 0
        Dim l_num_flag As Integer = 0
        Dim obj_str_col As DataGridViewColumn
        Dim str_row As clsLanguageGridRow
        Dim l_cls_node As clsSourceNode

        ' The height depends on the number of flag icons shown in the cell.

        If rowIndex >= 0 Then

            obj_str_col = OwningColumn
            str_row = DataGridView.GetVirtualNode(rowIndex)

            ' Only clsSourceNode rows can be interpolated strings; other rows skip that flag.
            l_cls_node = TryCast(str_row, clsSourceNode)

            If str_row IsNot Nothing Then
                If str_row.ContainsLineBreak Then
                    l_num_flag += 1
                End If
                If str_row.IsVerbatim Then
                    l_num_flag += 1
                End If
                If l_cls_node IsNot Nothing AndAlso l_cls_node.IsInterpolatedString Then
                    l_num_flag += 1
                End If
                If IsAttribute(str_row.NodeType) Then
                    l_num_flag += 1
                End If
                ' Case-sensitive and case-insensitive duplicates share one slot, matching the
                ' single icon Paint draws for them.
                If str_row.TextIsDuplicate_CS Then
                    l_num_flag += 1
                ElseIf str_row.TextIsDuplicate_CI Then
                    l_num_flag += 1
                End If
                ' A StringId of -1 has no stored translation to check. Otherwise, an
                ' original-language translation marked tsOutOfDate adds one flag.
                If str_row.StringId <> -1 AndAlso str_row.MLProject IsNot Nothing AndAlso str_row.MLProject.TranslationStore IsNot Nothing Then
                    Dim obj_trans As MultiLangProjectDatabase.ITranslation = str_row.MLProject.TranslationStore.TranslationForIDAndLang(str_row.StringId, str_row.MLProject.OriginalIetfTag)
                    If obj_trans IsNot Nothing AndAlso obj_trans.Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate Then
                        l_num_flag += 1
                    End If
                End If
            End If

        End If

        ' Three pixels of margin plus 16 per icon. A row with a line break and verbatim text gives
        ' 3 + 32 = 35; a row with no flags gives 3.
        int_height = 3 + 16 * l_num_flag

        ' Width is fixed at 18 pixels regardless of the count.
        Return New Size(18, int_height)

    End Function

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        Dim str_column As clsDvgFlagIconsColumn
        Dim str_row As clsLanguageGridRow
        Dim l_cls_node As clsSourceNode
        Dim obj_g_c As Drawing2D.GraphicsContainer
        Dim l_str_tooltip As String

        MultiLangServices.TraceBufferService.GetService.Add($"clsDvgFlagIconsCell.Paint({rowIndex})")

        If rowIndex >= 0 Then

            ' Clearing inside a container clipped to the cell erases previous drawing only here;
            ' EndContainer restores the caller's graphics state.
            obj_g_c = graphics.BeginContainer
            graphics.SetClip(cellBounds)

            If (elementState And DataGridViewElementStates.Selected) <> 0 Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

            str_column = TryCast(OwningColumn, clsDvgFlagIconsColumn)
            str_row = DataGridView.GetVirtualNode(rowIndex)
            l_cls_node = TryCast(str_row, clsSourceNode)

            l_str_tooltip = String.Empty

            Dim l_x As Integer
            Dim l_y As Integer

            ' Without a project or translation store, no icons are drawn, but the cell is still
            ' cleared and its tooltip emptied.
            If str_row IsNot Nothing AndAlso str_row.MLProject IsNot Nothing AndAlso str_row.MLProject.TranslationStore IsNot Nothing Then

                ' Icons start at the column's ImageLeft and ImageTop offsets and move down 16
                ' pixels per drawn flag.
                l_x = cellBounds.X + str_column.ImageLeft
                l_y = cellBounds.Y + str_column.ImageTop

                ' Only translatable rows get icons and tooltip lines.
                If IsTranslatable(str_row.NodeType) Then

                    If str_row.ContainsLineBreak Then
                        graphics.DrawImage(str_column.ImageLineBreak, New Point(l_x, l_y))
                        l_y += 16
                        ' Each flag appends its own tooltip line, in the same order as the icons.
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(1104, "Text contains a line break."))
                    End If
                    If str_row.IsVerbatim Then
                        graphics.DrawImage(str_column.ImageVerbatim, New Point(l_x, l_y))
                        l_y += 16
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(1232, "Verbatim text"))
                    End If
                    If l_cls_node IsNot Nothing AndAlso l_cls_node.IsInterpolatedString Then
                        graphics.DrawImage(str_column.ImageInterpolatedString, New Point(l_x, l_y))
                        l_y += 16
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(3966, "Interpolated string"))
                    End If
                    If IsAttribute(str_row.NodeType) Then
                        graphics.DrawImage(str_column.ImageAttribute, New Point(l_x, l_y))
                        l_y += 16
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(1362, "Text is the parameter of an attribute"))
                    End If
                    If str_row.TextIsDuplicate_CS Then
                        graphics.DrawImage(str_column.ImageDuplicate, New Point(l_x, l_y))
                        l_y += 16
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(2918, "The same text is defined twice"))
                    ElseIf str_row.TextIsDuplicate_CI Then
                        graphics.DrawImage(str_column.ImageInconsistentCase, New Point(l_x, l_y))
                        l_y += 16
                        l_str_tooltip = AppendOnNewLine(l_str_tooltip, ml_string(2919, "The same text is defined with different case"))
                    End If

                    ' The translation looked up is the one for the project's original language
                    ' tag, the same lookup GetPreferredSize uses.
                    If str_row.StringId <> -1 Then

                        Dim obj_trans As MultiLangProjectDatabase.ITranslation = str_row.MLProject.TranslationStore.TranslationForIDAndLang(str_row.StringId, str_row.MLProject.OriginalIetfTag)
                        If obj_trans IsNot Nothing AndAlso obj_trans.Status = MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOutOfDate Then

                            ' Both branches use one slot. The icon shows whether the change is in
                            ' this row or elsewhere for the same string ID.
                            If str_row.IsConflicted Then

                                graphics.DrawImage(str_column.ImageConflictHere, New Point(l_x, l_y))
                                l_y += 16
                                l_str_tooltip = AppendOnNewLine(l_str_tooltip, "The original text has been modified and not yet imported into Multi-Language")
                            Else

                                graphics.DrawImage(str_column.ImageConflictNotHere, New Point(l_x, l_y))
                                l_y += 16

                                l_str_tooltip = AppendOnNewLine(l_str_tooltip, "The original text for this string ID has been modified at another place in the project, and not yet imported into Multi-Language")

                            End If

                        End If
                    End If

                End If
            End If

            graphics.EndContainer(obj_g_c)

            ' Set on every paint, so the tooltip matches the icons just drawn and is empty when
            ' none are.
            Me.ToolTipText = l_str_tooltip

        End If

    End Sub

End Class
