''' <summary>
''' Text box column that creates its cells from a clsDvgTransMemMergeIntoCell template.
''' </summary>
Public Class clsDvgTransMemMergeIntoColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        CellTemplate = New clsDvgTransMemMergeIntoCell
    End Sub

    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone, clsDvgTransMemMergeIntoColumn)
    End Function
End Class
