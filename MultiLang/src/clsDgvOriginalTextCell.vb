Imports System.ComponentModel

Public Class clsDgvOriginalTextCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Set while GetFormattedValue writes its result back with SetValue. The nested call then
    ''' returns the stored value instead of computing it again.
    ''' </summary>
    Private mInternalUpdate As Boolean = False

    Public Overrides ReadOnly Property FormattedValueType As Type
        Get
            Return GetType(String)
        End Get
    End Property

    ''' <summary>
    ''' Returns the row's original text. It is escaped when ReallyShowEscapeSequences is on and the
    ''' row is source code including Razor, or the project is not managed code. Rows that are not
    ''' translatable get an empty string and are made read-only.
    ''' </summary>
    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object


        Dim l_ret As String = ""
        Dim l_row As clsLanguageGridRow
        Dim l_readonly As Boolean

        If rowIndex >= 0 Then
            l_row = DirectCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)
            l_readonly = True
            If mInternalUpdate Then
                ' This branch is reached only from inside the SetValue call below.
                l_ret = Me.Value.ToString
            Else
                Try
                    mInternalUpdate = True

                    If l_row IsNot Nothing Then
                        If IsTranslatable(l_row.NodeType) Then
                            l_ret = l_row.OriginalText
                            l_readonly = False
                            If l_row.MLProject IsNot Nothing AndAlso (IsSourceCodeInclRazor(l_row.NodeType) OrElse Not l_row.MLProject.ManagedCode) Then
                                If l_row.MLProject.ReallyShowEscapeSequences Then
                                    l_ret = MultiLangCommon.EscapeUtil.Escape(l_ret, l_row.MLProject.ProgrammingLanguage, l_row.IsVerbatim)
                                End If
                            End If
                        End If
                    End If
                    ' the value has to be set equal to the formatted value for the formatted value method
                    ' to work again. This is because the arguments will always be the same and the formatted
                    ' value will be cached. The only way to clear the cache is by the changing the value
                    If Me.Value <> l_ret Then
                        SetValue(rowIndex, l_ret)
                    End If
                    ' ReadOnly is written only when it differs from the computed value.
                    If [ReadOnly] <> l_readonly Then
                        [ReadOnly] = l_readonly
                    End If
                Finally
                    ' Finally clears the flag even if escaping throws, so later calls do not keep
                    ' returning the stored value.
                    mInternalUpdate = False
                End Try
            End If
        End If
        Return l_ret
    End Function

End Class
