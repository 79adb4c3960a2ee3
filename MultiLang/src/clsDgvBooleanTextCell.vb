''' <summary>
''' Shows a value that pairs a flag with text, either clsBooleanAndText or clsTristateAndText, as an
''' icon followed by the text. GetFormattedValue supplies the text. Paint repeats the same unpacking
''' to choose the icon, lets the base text-box cell draw the text with extra left padding, and then
''' draws the icon in the gap. Icon positions come from the owning clsDgvBooleanTextColumn.
''' </summary>
Public Class clsDgvBooleanTextCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Function GetFormattedValue(
            ByVal value As Object,
            ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle,
            ByVal valueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts
            ) As Object
        Dim result As String = ""
        Dim val1 As clsBooleanAndText = TryCast(value, clsBooleanAndText)
        If val1 IsNot Nothing Then
            result = val1.Text
        Else
            Dim val2 As clsTristateAndText = TryCast(value, clsTristateAndText)
            If val2 IsNot Nothing Then
                result = val2.Text
            Else
                ' Values of any other type, including Nothing, show as this fixed text.
                result = "Bad value"
            End If
        End If
        Return result
    End Function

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
        Dim col As clsDgvBooleanTextColumn = TryCast(OwningColumn, clsDgvBooleanTextColumn)
        If col IsNot Nothing Then
            ' Left padding becomes the column's ImageRight so the text starts after the icon; e.g.
            ' inherited left padding 0 and a 16-pixel icon give ImageLeft 3 and text padding 19.
            ' ImageLeft reads the column's inherited style, not this cellStyle, so repeated paints
            ' do not keep adding padding.
            cellStyle.Padding = New Padding(col.ImageRight, cellStyle.Padding.Top, cellStyle.Padding.Right, cellStyle.Padding.Bottom)
            Dim imageIcon As Drawing.Icon = Nothing
            Dim strText As String
            Dim val1 As clsBooleanAndText = TryCast(value, clsBooleanAndText)
            If val1 IsNot Nothing Then
                strText = val1.Text
                If val1.BooleanValue Then
                    imageIcon = col.ImageTrue
                Else
                    imageIcon = col.ImageFalse
                End If
            Else
                Dim val2 As clsTristateAndText = TryCast(value, clsTristateAndText)
                If val2 IsNot Nothing Then
                    strText = val2.Text
                    Select Case val2.TristateValue
                        Case enumTristate.IsTrue
                            imageIcon = col.ImageTrue
                        Case enumTristate.IsFalse
                            imageIcon = col.ImageFalse
                        ' An undefined tristate draws text only.
                        Case enumTristate.Undefined
                            imageIcon = Nothing
                    End Select
                Else
                    strText = "Bad value"
                    imageIcon = col.ImageFalse
                End If
            End If
            ' Text is passed as both value and formatted value so the base cell draws it as is;
            ' the base paints first because the icon has to sit on top of the background it
            ' paints.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, strText, strText, errorText, cellStyle, advancedBorderStyle, paintParts)
            If imageIcon IsNot Nothing Then
                Dim gPrev As Drawing.Drawing2D.GraphicsContainer = graphics.BeginContainer()
                graphics.SetClip(cellBounds)
                graphics.DrawIcon(imageIcon,
                                  cellBounds.X + col.ImageLeft,
                                  (cellBounds.Y + cellBounds.Bottom - imageIcon.Height) / 2)
                graphics.EndContainer(gPrev)
            End If
        End If
    End Sub

End Class
