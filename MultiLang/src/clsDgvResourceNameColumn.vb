Option Explicit On
Imports System.ComponentModel
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
''' Cell display of Resource Name in grid (used for controls (resname))  
''' </summary>
Public Class clsDgvResourceNameColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        Me.CellTemplate = New clsDgvResourceNameCell()
        ' Top-left alignment keeps the name on the first line when rows are taller than one
        ' line.
        Me.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
    End Sub

    Public Overrides Function Clone() As Object
        ' No extra fields exist, so the base clone only needs casting back to this type.
        Return CType(MyBase.Clone(), clsDgvResourceNameColumn)
    End Function

End Class

''' <summary>
''' Cell display of Resource Name in grid (used for controls (resname))  
''' </summary>
Public Class clsDgvResourceNameCell
    Inherits DataGridViewTextBoxCell
    Private mInternalUpdate As Boolean = False

    ''' <summary>
    ''' The stored cell value is ignored; the text is always derived from the row's virtual
    ''' node.
    ''' </summary>
    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
        TraceBufferService.GetService.Add($"clsDgvResourceNameCell.GetFormattedValue({rowIndex})")

        ' The cell stays blank for the header row, for a node that is not a
        ' clsLanguageGridRow, and for node types that pass neither check below.
        Dim sResourceName As String = "" 'default to a blank cell
        Dim oNode As clsLanguageGridRow

        If rowIndex >= 0 Then
            oNode = TryCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)
            If oNode IsNot Nothing Then
                Dim oControlNode As clsControlsNodeBase = TryCast(oNode, clsControlsNodeBase) 'will be null if this is clsDotNetOleValueNode
                Dim oSourceNode As clsSourceNode = TryCast(oNode, clsSourceNode) 'will be null if this is clsDotNetOleValueNode

                ' A control node always shows its ResourceName. A source node shows FullName
                ' only when its node type passes IsNamedResourceEnabled or IsCppDefine.
                If oControlNode IsNot Nothing Then
                    sResourceName = oControlNode.ResourceName

                ElseIf oSourceNode IsNot Nothing Then

                    If IsNamedResourceEnabled(oNode.NodeType) Then
                        sResourceName = oNode.FullName
                    ElseIf IsCppDefine(oNode.NodeType) Then
                        sResourceName = oNode.FullName
                    End If

                End If
            End If
        End If

        Return sResourceName

    End Function

End Class
