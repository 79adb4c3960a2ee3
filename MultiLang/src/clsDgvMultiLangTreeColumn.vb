' Tree grid column whose cells are clsDgvMultiLangTreeCell, so names come from each row's node.
Imports TreeGridViewVirtual

''' <summary>
''' Name column
''' </summary>
Public Class clsDgvMultiLangTreeColumn
    Inherits TreeGridColumn
    Public Sub New()
        CellTemplate = New clsDgvMultiLangTreeCell
    End Sub

    Public Overrides Function Clone() As Object
        Return CType(MyBase.Clone, clsDgvMultiLangTreeColumn)
    End Function

End Class
