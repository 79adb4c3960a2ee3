' Supplies the name column's display text in the virtual tree grid. The text comes from the Name
' of the row's clsLanguageGridRow node, and the value argument is ignored. Every request is logged
' to the trace buffer.
Imports System.ComponentModel
Imports TreeGridViewVirtual

''' <summary>
''' Name cell
''' </summary>
Public Class clsDgvMultiLangTreeCell
    Inherits TreeGridCell

    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
        MultiLangServices.TraceBufferService.GetService.Add($"clsDgvMultiLangTreeCell.GetFormattedValue({rowIndex})")

        Dim l_str_rtn As String = ""
        Dim str_rw As clsLanguageGridRow

        If rowIndex >= 0 Then
            str_rw = DirectCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)
            If str_rw IsNot Nothing Then
                l_str_rtn = str_rw.Name
            End If
        End If

        ' Stays empty for header rows (negative index) and for rows with no node.
        Return l_str_rtn


    End Function
End Class
