''' <summary>
''' Text box column that creates its cells from a clsDgvMergingTextCell template.
''' </summary>
Public Class clsDgvMergingTextColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        CellTemplate = New clsDgvMergingTextCell
    End Sub
    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone, clsDgvMergingTextColumn)
    End Function
End Class
