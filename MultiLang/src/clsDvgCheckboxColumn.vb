' A two-state checkbox column and cell that draw their own icons. The column holds the checked and
' unchecked icons, centres the icon within the column width and decides whether the right border
' is drawn. The cell reads all of these from its owning column when painting and hit-testing, so
' it must live in a clsDgvCheckboxColumn. The value is a Boolean; a left click on the icon, or
' Space, inverts it, and when rows are selected they all receive the same new value.
Option Explicit On
Imports System.ComponentModel
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
'''    Checkbox Column
''' </summary>
Public Class clsDgvCheckboxColumn
    Inherits DataGridViewColumn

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

    ''' <summary>
    ''' Colaesce the right border with the next cell   
    ''' </summary>
    ''' <remarks></remarks>
    Private mShowRightBorder As Boolean = False

    Public Sub New()
        ' New row cells are cloned from this template, so every cell of the column is a
        ' clsDgvCheckboxCell.
        Me.CellTemplate = New clsDgvCheckboxCell()
    End Sub

    ''' <summary>
    ''' The unchecked image passed to cell painting
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ImageUnchecked As Icon
        Get
            Return mImageUnchecked
        End Get
        Set(ByVal value As Icon)
            mImageUnchecked = value
        End Set
    End Property

    ''' <summary>
    ''' The checked image passed to cell painting
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ImageChecked As Icon
        Get
            Return mImageChecked
        End Get
        Set(ByVal value As Icon)
            mImageChecked = value
        End Set
    End Property

    ''' <summary>
    ''' The width of the checkbox image
    ''' </summary>
    Public ReadOnly Property ImageWidth As Integer
        Get
            ' ImageWidth, ImageLeft and ImageRight all use the checked icon, so the unchecked icon
            ' is placed and hit-tested with that size.
            Return mImageChecked.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' The distance from the left of the column to the left of the image
    ''' </summary>
    Public ReadOnly Property ImageLeft As Integer
        Get
            ' Integer division centres the icon. A 25-pixel column with a 16-pixel icon gives (25
            ' - 16) \ 2 = 4, so the icon covers pixels 4 to 19 of the cell.
            Return (Me.Width - mImageChecked.Size.Width) \ 2
        End Get
    End Property

    ''' <summary>
    ''' The distance from the left of the column to the right of the image
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ImageRight As Integer
        Get
            ' In the example above this is 20, so clicks hit the icon when 4 <= X < 20.
            Return ImageLeft + mImageChecked.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Colaesce the right border with the next cell  
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ShowRightBorder As Boolean
        Get
            ' False, the default, makes Paint drop the cell's right border so adjacent cells look
            ' joined; True keeps the border.
            Return mShowRightBorder
        End Get
        Set(value As Boolean)
            mShowRightBorder = value
        End Set
    End Property

    ''' <summary>
    ''' Clone a new cell with the same image (only used for code completion).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' Base Clone creates the new column with fresh field initialisers, so the icons and border
        ' setting are copied explicitly to keep values set through the properties.
        Dim oColumn As clsDgvCheckboxColumn = CType(MyBase.Clone(), clsDgvCheckboxColumn)
        oColumn.mImageUnchecked = Me.mImageUnchecked
        oColumn.mImageChecked = Me.mImageChecked
        oColumn.mShowRightBorder = Me.mShowRightBorder
        Return oColumn
    End Function
End Class

''' <summary>
'''    Checkbox Cell
''' </summary>
Friend Class clsDgvCheckboxCell
    Inherits DataGridViewCell

    Public Overrides ReadOnly Property FormattedValueType As Type
        Get
            Return GetType(Boolean)
        End Get
    End Property


    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' A cell with no value formats as False rather than being passed to base conversion.
        Return If(value Is Nothing, False, MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context))
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        Try
            MyBase.OnMouseClick(e)

            ' DirectCast throws in any other column type; the Catch shows that failure, like any
            ' other here, in an error dialog.
            Dim oColumn As clsDgvCheckboxColumn = DirectCast(OwningColumn, clsDgvCheckboxColumn)

            If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.X >= oColumn.ImageLeft AndAlso e.X < oColumn.ImageRight Then

                ' The inverse of the clicked row's value is the new value. If the clicked row is
                ' selected, it goes to every selected row; otherwise only to that row. Clicking an
                ' unchecked row within a selection that also holds a checked row checks both.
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

                ' The first row yielded by SelectedRows fixes the target value once, and every
                ' selected row then takes it, so Space leaves the whole selection uniform. With no
                ' selected rows nothing changes.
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
            Dim oColumn = TryCast(Me.OwningColumn, clsDgvCheckboxColumn)
            Dim oImage As System.Drawing.Icon = Nothing

            ' The container wraps SetClip and all drawing, so EndContainer restores the earlier
            ' clip.
            Dim g = graphics.BeginContainer

            graphics.SetClip(cellBounds)

            ' The background is cleared here because no base content painting is done.
            If elementState.HasFlag(DataGridViewElementStates.Selected) Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If

            If oColumn IsNot Nothing Then

                If oColumn.ShowRightBorder = False Then
                    advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
                End If
            End If

            ' Borders are drawn before the icon so the icon sits on top of them.
            Call MyBase.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

            If oColumn IsNot Nothing Then
                If CBool(value) Then
                    oImage = oColumn.ImageChecked
                Else
                    oImage = oColumn.ImageUnchecked
                End If
            End If
            If oImage IsNot Nothing Then
                ' X adds the centred offset to the cell's left. Y is Y + (height - icon height) /
                ' 2; for example, a cell at Y 40 that is 20 high, with a 16-high icon, gives 42.
                graphics.DrawIcon(oImage, cellBounds.X + oColumn.ImageLeft, CInt((cellBounds.Y + cellBounds.Bottom - oImage.Height) / 2))
            End If

            graphics.EndContainer(g)
        End If
    End Sub
End Class
