' Shows a checkbox icon followed by text in one grid cell whose value is a clsBooleanAndText
' object. The column holds the two icons and works out the icon's horizontal span from its
' inherited left padding. The cell uses that span both to hit-test clicks and to move the text to
' the right of the icon when painting. A click on the icon, or Space, flips the value through
' Toggle, stores it back, repaints the cell and raises CellValueChanged.
Option Explicit On
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
'''    Checkbox Column
''' </summary>   
Public Class clsDgvCheckboxTextColumn
    Inherits DataGridViewTextBoxColumn

    ''' <summary>
    ''' The unchecked image
    ''' </summary>
    ''' <remarks></remarks>
    Private mImageUnchecked As Icon = ProjectResources.UnChecked
    ''' <summary>
    ''' The checked image
    ''' </summary>
    ''' <remarks></remarks>
    Private mImageChecked As Icon = ProjectResources.Checked


    Public Sub New()
        ' New row cells are cloned from this template, so every cell of the column is a
        ' clsDgvCheckboxTextCell.
        Me.CellTemplate = New clsDgvCheckboxTextCell()
    End Sub

    Public ReadOnly Property ImageUnchecked As Icon
        Get
            Return mImageUnchecked
        End Get
    End Property
    Public ReadOnly Property ImageChecked As Icon
        Get
            Return mImageChecked
        End Get
    End Property
    Public ReadOnly Property ImageWidth As Integer
        Get
            Return mImageChecked.Size.Width
        End Get
    End Property
    ''' <summary>
    ''' The distance from the left of the column to the left of the image
    ''' </summary>
    Public ReadOnly Property ImageLeft As Integer
        Get
            ' The 3-pixel gap keeps the icon off the cell edge; with a left padding of 2 the icon
            ' starts at 5.
            Return Me.InheritedStyle.Padding.Left + 3
        End Get
    End Property

    ''' <summary>
    ''' The distance from the left of the column to the right of the image
    ''' </summary>
    Public ReadOnly Property ImageRight As Integer
        Get
            ' Only the checked icon's size is used here and in ImageWidth. With ImageLeft 5 and a
            ' 16-pixel icon this gives 21, which is also where Paint starts the text.
            Return ImageLeft + mImageChecked.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Clone a new cell with the same image (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' Base Clone creates a new column of the same runtime type, so the cast holds; the icon
        ' fields are then assigned so the copy refers to the same Icon objects.
        Dim oColumn As clsDgvCheckboxTextColumn = CType(MyBase.Clone(), clsDgvCheckboxTextColumn)
        oColumn.mImageUnchecked = Me.mImageUnchecked
        oColumn.mImageChecked = Me.mImageChecked
        Return oColumn
    End Function
End Class


''' <summary>
''' Grid column checkbox plus text cell
''' </summary>
''' <remarks></remarks>
Friend Class clsDgvCheckboxTextCell
    Inherits DataGridViewTextBoxCell


    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        Try

            MyBase.OnMouseClick(e)

            Dim oColumn As clsDgvCheckboxTextColumn = DirectCast(OwningColumn, clsDgvCheckboxTextColumn)
            ' e.X is relative to the cell, so it is compared with the column's span directly; the
            ' range is half-open, so a click exactly at ImageRight misses.
            If e.X >= oColumn.ImageLeft AndAlso e.X < oColumn.ImageRight Then
                ' Toggle changes the clsBooleanAndText in place and SetValue stores it back. The
                ' cell is then repainted and CellValueChanged is raised, because the change did
                ' not come through normal editing.
                Dim enabled As clsBooleanAndText = CType(Me.GetValue(e.RowIndex), clsBooleanAndText)
                enabled.Toggle()
                Me.SetValue(e.RowIndex, enabled)
                Me.DataGridView.InvalidateCell(e.ColumnIndex, e.RowIndex)
                Me.RaiseCellValueChanged(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Checkbox-Text cell")
        End Try
    End Sub


    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal rowIndex As Integer)
        Try

            MyBase.OnKeyDown(e, rowIndex)
            ' Space flips each selected row on its own, so a selection with mixed states stays
            ' mixed, each row inverted.
            If e.KeyCode = System.Windows.Forms.Keys.Space Then
                For Each oRow As DataGridViewRow In Me.DataGridView.SelectedRows
                    Dim enabled As clsBooleanAndText = CType(Me.GetValue(oRow.Index), clsBooleanAndText)
                    enabled.Toggle()
                    Me.SetValue(oRow.Index, enabled)
                    Me.DataGridView.InvalidateCell(Me.ColumnIndex, oRow.Index)
                    Me.RaiseCellValueChanged(New DataGridViewCellEventArgs(Me.ColumnIndex, oRow.Index))
                Next oRow
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Checkbox-Text cell")
        End Try
    End Sub

    ''' <summary>
    ''' Paint the Checkbox Text Cell
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="clipBounds"></param>
    ''' <param name="cellBounds"></param>
    ''' <param name="rowIndex"></param>
    ''' <param name="cellState"></param>
    ''' <param name="value"></param>
    ''' <param name="formattedValue"></param>
    ''' <param name="errorText"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="advancedBorderStyle"></param>
    ''' <param name="paintParts"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Paint(
        ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle,
        ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer,
        ByVal cellState As DataGridViewElementStates,
        ByVal value As Object,
        ByVal formattedValue As Object,
        ByVal errorText As String,
        ByVal cellStyle As DataGridViewCellStyle,
        ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle,
        ByVal paintParts As DataGridViewPaintParts)

        Dim oBooleanAndText As clsBooleanAndText = TryCast(value, clsBooleanAndText)
        Dim oColumn = TryCast(Me.OwningColumn, clsDgvCheckboxTextColumn)
        Dim oImage As System.Drawing.Icon = Nothing

        If oBooleanAndText IsNot Nothing AndAlso oColumn IsNot Nothing Then

            ' The left padding is widened to the icon's right edge so the base painter draws the
            ' text after the icon instead of under it.
            Dim oPadding As Padding = cellStyle.Padding
            oPadding.Left = oColumn.ImageRight
            cellStyle.Padding = oPadding

            ' The base cell paints background, border and text, with the text passed as both value
            ' and formatted value; the icon is drawn on top afterwards.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, oBooleanAndText.Text, oBooleanAndText.Text, errorText, cellStyle, advancedBorderStyle, paintParts)
            If oBooleanAndText.BooleanValue Then
                oImage = oColumn.ImageChecked
            Else
                oImage = oColumn.ImageUnchecked
            End If
            If oImage IsNot Nothing Then
                ' The container saves the graphics state, so EndContainer drops the clip to
                ' cellBounds again before later painting.
                Dim g = graphics.BeginContainer
                graphics.SetClip(cellBounds)
                ' This centres the icon vertically. For a cell at Y 40 that is 20 high, with a
                ' 16-high icon, (40 + 60 - 16) / 2 gives 42.
                graphics.DrawIcon(oImage, cellBounds.X + oColumn.ImageLeft, CInt((cellBounds.Y + cellBounds.Bottom - oImage.Height) / 2))
                graphics.EndContainer(g)
            End If
        End If


    End Sub

End Class
