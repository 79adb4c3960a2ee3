' Provides a grid column whose cells show their enumExtendedCheckboxValue as one of the column's
' icons and let the user toggle selected rows. The column owns the icons, the centred hit span and
' the RaiseClickEvent switch, and the cell reads them through OwningColumn when painting and when
' handling clicks and the space key. A left click on the icon either raises CellContentClick or
' toggles the AlwaysTrue flag on the selected rows whose value carries the Unchecked flag; the
' space key only toggles. Exceptions in input handling are shown in a dialog instead of
' propagating.
Imports System.ComponentModel
Imports MultiLangServices

Public Class clsDgvExtendedCheckboxColumn
    Inherits DataGridViewColumn

    Private mImageUnchecked As Drawing.Icon
    Private mImageChecked As Drawing.Icon
    Private mImageFalse As Drawing.Icon
    Private mImageTrue As Drawing.Icon
    ''' <summary>
    ''' When True, a click on the icon only raises CellContentClick and leaves the values for the
    ''' grid's handler to change; when False, the default, the cell toggles them itself.
    ''' </summary>
    Private mRaiseClickEvent As Boolean

    Public Sub New()
        CellTemplate = New clsDgvExtendedCheckboxCell()
        mImageUnchecked = ProjectResources.UnChecked
        mImageChecked = ProjectResources.Checked
        mImageFalse = ProjectResources.RedCrossSmall
        mImageTrue = ProjectResources.CheckMarkSmallIcon
        mRaiseClickEvent = False
    End Sub

    Public Property RaiseClickEvent As Boolean
        Get
            Return mRaiseClickEvent
        End Get
        Set(value As Boolean)
            mRaiseClickEvent = value
        End Set
    End Property


    Public Property ImageUnchecked As Drawing.Icon
        Get
            Return mImageUnchecked
        End Get
        Set(value As Drawing.Icon)
            mImageUnchecked = value
        End Set
    End Property

    Public Property ImageChecked As Drawing.Icon
        Get
            Return mImageChecked
        End Get
        Set(value As Drawing.Icon)
            mImageChecked = value
        End Set
    End Property

    Public Property ImageFalse As Drawing.Icon
        Get
            Return mImageFalse
        End Get
        Set(value As Drawing.Icon)
            mImageFalse = value
        End Set
    End Property

    Public Property ImageTrue As Drawing.Icon
        Get
            Return mImageTrue
        End Get
        Set(value As Drawing.Icon)
            mImageTrue = value
        End Set
    End Property

    ''' <summary>
    ''' ImageWidth, ImageLeft and ImageRight all measure ImageChecked, so every icon is placed as if
    ''' it had that width.
    ''' </summary>
    Public ReadOnly Property ImageWidth() As Integer
        Get
            Return mImageChecked.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Centres the icon in the column width with integer division; e.g. width 50 and a 16-pixel
    ''' icon give 17, and ImageRight gives 33.
    ''' </summary>
    Public ReadOnly Property ImageLeft() As Integer
        Get
            Return (Width - mImageChecked.Size.Width) \ 2
        End Get
    End Property

    Public ReadOnly Property ImageRight() As Integer
        Get
            Return ImageLeft + mImageChecked.Size.Width
        End Get
    End Property

    Public Overrides Function Clone() As Object
        ' Copies the icons and the click setting, which the base Clone does not carry.
        Dim result As clsDgvExtendedCheckboxColumn = MyBase.Clone

        result.mImageUnchecked = mImageUnchecked
        result.mImageChecked = mImageChecked
        result.mImageFalse = mImageFalse
        result.mImageTrue = mImageTrue
        result.mRaiseClickEvent = mRaiseClickEvent

        Return result
    End Function

End Class


''' <summary>
''' Cell that holds an enumExtendedCheckboxValue; it derives from DataGridViewCell directly, so its
''' painting and input handling are all done here.
''' </summary>
Class clsDgvExtendedCheckboxCell
    Inherits DataGridViewCell

    ''' <summary>
    ''' Reports Boolean as the formatted type while the stored value is the enumeration; Paint
    ''' ignores the formatted value and reads value itself.
    ''' </summary>
    Public Overrides ReadOnly Property FormattedValueType() As Type
        Get
            Return GetType(Boolean)
        End Get
    End Property

    Protected Overrides Function GetFormattedValue(
            ByVal value As Object,
            ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle,
            ByVal valueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts
            ) As Object
        If value Is Nothing Then
            'The cell is new so set it to false
            Return False
        End If
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

    Protected Overrides Sub OnMouseClick(e As DataGridViewCellMouseEventArgs)
        Dim col As clsDgvExtendedCheckboxColumn
        Dim val, newVal As enumExtendedCheckboxValue
        Try
            MyBase.OnMouseClick(e)

            col = OwningColumn
            val = GetValue(e.RowIndex)
            ' Only a clicked cell whose value carries the Unchecked flag reacts; any other value
            ' ignores clicks.
            If val.HasFlag(enumExtendedCheckboxValue.Unchecked) Then
                If e.Button = MouseButtons.Left Then
                    ' e.X is relative to the cell, so this tests the column's centred icon span,
                    ' e.g. 17 to 32 for a 50-pixel column and a 16-pixel icon.
                    If e.X >= col.ImageLeft AndAlso e.X < col.ImageRight Then
                        'We clicked in the image
                        If col.RaiseClickEvent Then
                            RaiseCellContentClick(New DataGridViewCellEventArgs(ColumnIndex, e.RowIndex))
                        Else
                            ' The new value is the clicked cell's value with AlwaysTrue flipped,
                            ' computed once and written to every qualifying selected row, so they
                            ' all end up equal to it.
                            If val.HasFlag(enumExtendedCheckboxValue.AlwaysTrue) Then
                                newVal = val And Not enumExtendedCheckboxValue.AlwaysTrue
                            Else
                                newVal = val Or enumExtendedCheckboxValue.AlwaysTrue
                            End If
                            ' Only rows in SelectedRows are written, so the clicked row changes
                            ' only if it is selected; each row is repainted after its value is
                            ' set.
                            For Each row As DataGridViewRow In DataGridView.SelectedRows
                                val = GetValue(row.Index)
                                If val.HasFlag(enumExtendedCheckboxValue.Unchecked) Then
                                    SetValue(row.Index, newVal)
                                    DataGridView.InvalidateCell(ColumnIndex, row.Index)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Extended Checkbox cell")
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs, rowIndex As Integer)
        Dim val, newVal As enumExtendedCheckboxValue
        Dim first As Boolean
        Try
            MyBase.OnKeyDown(e, rowIndex)
            ' Space applies the same toggle as a click but never raises CellContentClick, whatever
            ' RaiseClickEvent says.
            If e.KeyCode = Keys.Space Then
                first = True
                For Each row As DataGridViewRow In DataGridView.SelectedRows
                    val = GetValue(row.Index)
                    If val.HasFlag(enumExtendedCheckboxValue.Unchecked) Then
                        ' The first selected row with the Unchecked flag decides newVal, and every
                        ' later qualifying row receives that same whole value, e.g. the first
                        ' row's value with AlwaysTrue added.
                        If first Then
                            If val.HasFlag(enumExtendedCheckboxValue.AlwaysTrue) Then
                                newVal = val And Not enumExtendedCheckboxValue.AlwaysTrue
                            Else
                                newVal = val Or enumExtendedCheckboxValue.AlwaysTrue
                            End If
                            first = False
                        End If
                        SetValue(row.Index, newVal)
                        DataGridView.InvalidateCell(ColumnIndex, row.Index)
                    End If
                Next
            End If
        Catch ex As Exception
            Call ErrorMessageService.ShowErrorDialog(ex, "Error in Extended Checkbox cell")
        End Try
    End Sub

    Protected Overrides Sub Paint(
        ByVal graphics As Drawing.Graphics,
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

        If rowIndex >= 0 Then
            Dim column As clsDgvExtendedCheckboxColumn = TryCast(Me.OwningColumn, clsDgvExtendedCheckboxColumn)
            Dim imageIcon As System.Drawing.Icon = Nothing
            ' The clip and background fill are confined to the cell inside a graphics container
            ' that is closed at the end, restoring the caller's clip.
            Dim gPrev As Drawing.Drawing2D.GraphicsContainer = graphics.BeginContainer()
            graphics.SetClip(cellBounds)
            If elementState.HasFlag(DataGridViewElementStates.Selected) Then
                graphics.Clear(cellStyle.SelectionBackColor)
            Else
                graphics.Clear(cellStyle.BackColor)
            End If
            ' The right border is always dropped for this column type.
            advancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
            MyBase.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
            ' Compares the whole value against each state, so a value matching none of these cases
            ' draws no icon.
            Select Case CType(value, enumExtendedCheckboxValue)
                Case enumExtendedCheckboxValue.Unchecked
                    imageIcon = column.ImageUnchecked
                Case enumExtendedCheckboxValue.Checked
                    imageIcon = column.ImageChecked
                Case enumExtendedCheckboxValue.AlwaysFalse
                    imageIcon = column.ImageFalse
                Case enumExtendedCheckboxValue.AlwaysTrue
                    imageIcon = column.ImageTrue
                Case enumExtendedCheckboxValue.AlwaysBlank
                    imageIcon = Nothing
            End Select
            If imageIcon IsNot Nothing Then
                ' X uses the column's centred ImageLeft; for Y, top 20, height 22 and a 16-pixel
                ' icon give (20 + 42 - 16) / 2 = 23.
                graphics.DrawIcon(imageIcon,
                                  cellBounds.X + column.ImageLeft,
                                  (cellBounds.Y + cellBounds.Bottom - imageIcon.Height) / 2)
            End If
            graphics.EndContainer(gPrev)
        End If
    End Sub

End Class
