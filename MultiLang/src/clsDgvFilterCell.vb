' Shows one of two filter icons for a Boolean cell value and lets the user flip it with a left
' click on the icon or with Space. The icon span, the border setting and both icons come from the
' owning clsDgvFilterColumn, so the cell must sit in that column type. A change made from a
' selected row applies one new value to every selected row. Painting clears the cell, draws its
' border and then the icon, all inside a clipped graphics container.
Option Explicit On
Imports System.ComponentModel
Imports MultiLangServices
Imports MultiLangCommon
Imports MultiLangProjectDatabase
'''<summary>
'''    Filter Button Column
'''</summary>
Friend Class clsDgvFilterCell

    Inherits DataGridViewCell

    Public Overrides ReadOnly Property FormattedValueType As Type
        Get
            Return GetType(Boolean)
        End Get
    End Property

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' An unset cell formats as False instead of going through base conversion, which matches
        ' FormattedValueType.
        Return If(value Is Nothing, False, MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context))
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        Try
            MyBase.OnMouseClick(e)

            Dim oColumn As clsDgvFilterColumn = DirectCast(OwningColumn, clsDgvFilterColumn)

            ' Only a left click whose cell-relative X lies in the half-open range from ImageLeft
            ' to ImageRight counts.
            If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.X >= oColumn.ImageLeft AndAlso e.X < oColumn.ImageRight Then

                ' The new value is the inverse of the clicked row's value. When that row is
                ' selected, all selected rows get this same value, so a mixed selection ends up
                ' uniform.
                Dim enabled = Not CBool(Me.GetValue(e.RowIndex))

                If Me.DataGridView.Rows(e.RowIndex).Selected Then
                    For Each oRow As DataGridViewRow In Me.DataGridView.SelectedRows
                        Me.SetValue(oRow.Index, enabled)
                        Me.DataGridView.InvalidateCell(Me.ColumnIndex, oRow.Index)
                    Next oRow
                Else
                    Me.SetValue(e.RowIndex, enabled)
                End If
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Checkbox cell")
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal rowIndex As Integer)
        Try
            MyBase.OnKeyDown(e, rowIndex)
            If e.KeyCode = System.Windows.Forms.Keys.Space Then
                Dim bEnabled As Boolean
                Dim bFirst As Boolean = True

                ' The first row yielded by SelectedRows decides the value once, and every selected
                ' row is then set to it. For example, if that first row is True, all selected rows
                ' become False.
                For Each oRow As DataGridViewRow In Me.DataGridView.SelectedRows
                    If bFirst Then
                        bEnabled = Not CBool(Me.GetValue(oRow.Index))
                        bFirst = False
                    End If
                    Me.SetValue(oRow.Index, bEnabled)
                    Me.DataGridView.InvalidateCell(Me.ColumnIndex, oRow.Index)
                Next oRow
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Checkbox cell")
        End Try
    End Sub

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

        If (rowIndex >= 0) Then
            Dim oColumn = TryCast(Me.OwningColumn, clsDgvFilterColumn)
            Dim oImage As System.Drawing.Icon = Nothing

            ' BeginContainer and EndContainer bracket the clip and drawing, so the clip to
            ' cellBounds does not leak into later painting.
            Dim g = graphics.BeginContainer

            graphics.SetClip(cellBounds)

            If elementState.HasFlag(DataGridViewElementStates.Selected) Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If

            If oColumn IsNot Nothing Then
                ' Unless ShowRightBorder is set, the right border is removed so this cell runs
                ' into its neighbour.
                If oColumn.ShowRightBorder = False Then
                    advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
                End If
            End If
            Call MyBase.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

            If oColumn IsNot Nothing Then
                ' CBool of Nothing is False, so an empty cell shows ImageUnfilter.
                If CBool(value) Then
                    oImage = oColumn.ImageFilter
                Else
                    oImage = oColumn.ImageUnfilter
                End If
            End If
            If oImage IsNot Nothing Then
                ' (Y + Bottom - icon height) / 2 equals Y + (cell height - icon height) / 2, which
                ' centres the icon vertically.
                graphics.DrawIcon(oImage, cellBounds.X + oColumn.ImageLeft, Convert.ToInt32((cellBounds.Y + cellBounds.Bottom - oImage.Height) / 2))
            End If

            graphics.EndContainer(g)
        End If
    End Sub
End Class
