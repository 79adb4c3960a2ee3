''' <summary>
''' clsStatusAndText is the immutable cell value for clsDgvTextImageColumn, pairing an action state
''' with its text. The column loads the red cross and check mark icons that clsDgvTextImageCell
''' draws for asNotDone and asDone. It also reports the icon width that the cell adds to its left
''' padding.
''' </summary>
Friend Class clsStatusAndText
    Private mStatus As clsActionListItem.enumActionState
    Private mText As String

    Public Sub New(ByVal Status As clsActionListItem.enumActionState, ByVal Text As String)
        mStatus = Status
        mText = Text
    End Sub

    Public ReadOnly Property Status() As clsActionListItem.enumActionState
        Get
            Return mStatus
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

End Class
Public Class clsDgvTextImageColumn
    Inherits DataGridViewTextBoxColumn

    Private mImageFalse As Icon
    Private mImageTrue As Icon

    Public Sub New()
        CellTemplate = New clsDgvTextImageCell
        mImageFalse = My.Resources.RedCrossSmall
        mImageTrue = My.Resources.CheckMarkSmallIcon
    End Sub

    Public ReadOnly Property ImageFalse() As Icon
        Get
            Return mImageFalse
        End Get
    End Property

    Public ReadOnly Property ImageTrue() As Icon
        Get
            Return mImageTrue
        End Get
    End Property

    ''' <summary>
    ''' Taken from the check mark, which sets the reserved space for either icon.
    ''' </summary>
    Public ReadOnly Property ImageWidth() As Integer
        Get
            Return mImageTrue.Size.Width
        End Get
    End Property

    ''' <summary>
    ''' Copies the icon references, so the clone shares the same icons.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim dgc As clsDgvTextImageColumn
        dgc = DirectCast(MyBase.Clone(), clsDgvTextImageColumn)
        dgc.mImageTrue = Me.mImageTrue
        dgc.mImageFalse = Me.mImageFalse
        Return dgc
    End Function

End Class
