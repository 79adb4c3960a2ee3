''' <summary>
''' Check box column whose cells are clsDgvTickOrNothingCell. The tick icon defaults to the check
''' mark resource, can be replaced through ImageTrue, and is carried over by Clone.
''' </summary>
Public Class clsDgvTickOrNothingColumn
    Inherits DataGridViewCheckBoxColumn

    Private mImageTrue As Icon

    Public Sub New()
        CellTemplate = New clsDgvTickOrNothingCell
        mImageTrue = My.Resources.CheckMarkSmallIcon
    End Sub

    Public Property ImageTrue() As Icon
        Get
            Return mImageTrue
        End Get
        Set(value As Icon)
            mImageTrue = value
        End Set
    End Property


    Public Overrides Function Clone() As Object
        Dim dgc As clsDgvTickOrNothingColumn
        dgc = DirectCast(MyBase.Clone(), clsDgvTickOrNothingColumn)
        dgc.mImageTrue = Me.mImageTrue
        Return dgc
    End Function

End Class
