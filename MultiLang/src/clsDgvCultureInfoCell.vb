' Formats a cell value as a culture's display name, falling back to the owning column's
' DefaultLanguage when the cell holds no CultureInfo.
Imports System.ComponentModel
Imports System.Globalization

Public Class clsDgvCultureInfoCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Function GetFormattedValue(
            ByVal value As Object,
            ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle,
            ByVal valueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter,
            ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts
            ) As Object
        Dim c As CultureInfo = TryCast(value, CultureInfo)
        If c IsNot Nothing Then
            cellStyle.ForeColor = Color.Black
            cellStyle.SelectionForeColor = Color.Black
            Return c.DisplayName
        Else
            ' In the fallback the default language is shown greyed, so it reads as inherited
            ' rather than set; with neither a culture nor a default the cell is empty.
            c = TryCast(OwningColumn, clsDgvCultureInfoColumn).DefaultLanguage
            If c IsNot Nothing Then
                cellStyle.ForeColor = Color.DarkGray
                cellStyle.SelectionForeColor = Color.WhiteSmoke
                Return c.DisplayName
            End If
            Return ""
        End If
    End Function
End Class
