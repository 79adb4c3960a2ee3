''' <summary>
''' Text box column that creates its cells from a clsDgvOriginalTextCell template.
''' </summary>
Public Class clsDgvOriginalTextColumn
    Inherits DataGridViewTextBoxColumn
    Public Sub New()
        CellTemplate = New clsDgvOriginalTextCell
    End Sub
    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone, clsDgvOriginalTextColumn)
    End Function
End Class
