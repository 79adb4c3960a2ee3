''' <summary>
''' Column whose cells are clsDgvCommentCell; Clone adds nothing to the base copy.
''' </summary>
Public Class clsDgvCommentColumn
    Inherits DataGridViewTextBoxColumn
    Public Sub New()
        CellTemplate = New clsDgvCommentCell()
    End Sub

    Public Overrides Function Clone() As Object
        Dim result As clsDgvCommentColumn = MyBase.Clone
        Return result
    End Function

End Class
