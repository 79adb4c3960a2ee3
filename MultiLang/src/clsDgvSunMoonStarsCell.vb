' Shows whether a translatable row is hidden, using a sun, moon, stars or solar-eclipse icon. The
' cell stores nothing itself: GetValue derives a Boolean from the row's clsLanguageGridRow flags,
' SetValue writes back to IsHidden, and GetFormattedValue turns a missing value into False. Paint
' draws the icon from the owning clsDgvSunMoonStarsColumn. A left click inside the icon's
' horizontal span raises CellContentClick, so handlers react to the icon rather than the whole
' cell.
Imports System.ComponentModel

Friend Class clsDgvSunMoonStarsCell
    Inherits DataGridViewCell

    ''' <summary>
    ''' True only for a translatable, non-enabled row that is hidden as a block, individually or as
    ''' a string. Header rows and rows without a project or translation store read as False.
    ''' </summary>
    Protected Overrides Function GetValue(rowIndex As Integer) As Object
        MultiLangServices.TraceBufferService.GetService.Add($"clsDgvSunMoonStarsCell.GetValue({rowIndex})")

        Dim l_bln As Boolean = False
        Dim str_lgr As clsLanguageGridRow
        If rowIndex >= 0 Then
            str_lgr = DataGridView.GetVirtualNode(rowIndex)
            If str_lgr IsNot Nothing AndAlso str_lgr.MLProject IsNot Nothing AndAlso str_lgr.MLProject.TranslationStore IsNot Nothing Then
                If IsTranslatable(str_lgr.NodeType) Then

                    If IsEnabled(str_lgr.NodeType) Then
                        l_bln = False
                    ElseIf str_lgr.IsHiddenBlock Then
                        l_bln = True
                    ElseIf str_lgr.IsHidden Then
                        l_bln = True
                    ElseIf str_lgr.IsHiddenString Then
                        l_bln = True
                    Else
                        l_bln = False
                    End If
                End If
            End If
        End If
        Return l_bln
    End Function

    ''' <summary>
    ''' Returns True only when the value was stored. Rows hidden as a block keep their state and
    ''' return False.
    ''' </summary>
    Protected Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean
        Dim l_bln As Boolean = False
        Dim str_lgr As clsLanguageGridRow
        If rowIndex >= 0 Then
            str_lgr = DataGridView.GetVirtualNode(rowIndex)
            If str_lgr IsNot Nothing AndAlso str_lgr.MLProject IsNot Nothing AndAlso str_lgr.MLProject.TranslationStore IsNot Nothing Then
                If IsTranslatable(str_lgr.NodeType) Then
                    If Not str_lgr.IsHiddenBlock Then
                        str_lgr.IsHidden = CBool(value)
                        l_bln = True
                    End If
                End If
            End If
        End If
        Return l_bln
    End Function

    Public Overrides ReadOnly Property FormattedValueType() As System.Type
        Get
            Return GetType(Boolean)
        End Get
    End Property

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
        MultiLangServices.TraceBufferService.GetService.Add($"clsDgvSunMoonStarsCell.GetFormattedValue({rowIndex})")

        ' A Nothing value shows as unchecked instead of reaching the base conversion.
        If value Is Nothing Then
            Return False
        End If
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function


    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        Try
            Dim str_col As clsDgvSunMoonStarsColumn

            MyBase.OnMouseClick(e)

            ' CType throws if the owning column is another type; the Catch reports that in an
            ' error dialog.
            str_col = CType(OwningColumn, clsDgvSunMoonStarsColumn)

            ' e.X is relative to the cell. With a left padding of 0 and a 16-pixel image, the hit
            ' span is 3 to 18: a click at x 10 raises the event, and one at x 19 does not.
            If e.Button = System.Windows.Forms.MouseButtons.Left _
                                        AndAlso e.X >= str_col.ImageLeft _
                                        AndAlso e.X < str_col.ImageRight Then
                RaiseCellContentClick(New DataGridViewCellEventArgs(ColumnIndex, e.RowIndex))
            End If

        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Error in SunMoonStars cell")
        End Try
    End Sub

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MultiLangServices.TraceBufferService.GetService.Add($"clsDgvSunMoonStarsCell.Paint({rowIndex})")

        If rowIndex >= 0 Then
            Dim str_col As clsDgvSunMoonStarsColumn = TryCast(OwningColumn, clsDgvSunMoonStarsColumn)
            Dim img As Bitmap = Nothing
            Dim str_lgr As clsLanguageGridRow
            Dim obj_g_c As Drawing2D.GraphicsContainer

            ' The container and clip keep the clear and the drawing inside this cell; EndContainer
            ' restores the caller's graphics state.
            obj_g_c = graphics.BeginContainer
            graphics.SetClip(cellBounds)

            If (elementState And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If

            ' paint boarder manually.

            advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
            ' Only the left, top and bottom borders are painted, since the right side was set to
            ' None just above.
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

            str_lgr = DirectCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)
            If str_lgr IsNot Nothing AndAlso str_lgr.MLProject IsNot Nothing AndAlso str_lgr.MLProject.TranslationStore IsNot Nothing Then

                If IsTranslatable(str_lgr.NodeType) Then
                    ' Enabled node types get no icon; only the remaining translatable rows are
                    ' drawn.
                    If Not IsEnabled(str_lgr.NodeType) Then

                        If IsEnabled(str_lgr.NodeType) Then
                            img = str_col.ImageSun
                        ElseIf str_lgr.IsHiddenBlock Then
                            img = str_col.ImageStars
                        ElseIf str_lgr.IsHiddenString Then
                            img = str_col.ImageSolarEclipse
                        ElseIf str_lgr.IsHidden Then
                            img = str_col.ImageMoon
                        Else
                            img = str_col.ImageSun
                        End If

                        ' center it vertically
                        Dim p As New Point(cellBounds.X + str_col.ImageLeft, CInt((cellBounds.Y + cellBounds.Bottom - img.Height) / 2))
                        ' (Y + Bottom - height) / 2 equals Y + (Height - height) / 2. For example,
                        ' a cell at Y 100 with height 22 and a 16-pixel image draws at 103.
                        graphics.DrawImage(img, p)
                    End If
                End If
            End If
            graphics.EndContainer(obj_g_c)
        End If
    End Sub

End Class
