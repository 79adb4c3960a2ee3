Imports System.ComponentModel

''' <summary>
''' The tree column: its TreeGridCells draw each node indented by level, with the expand/collapse
''' glyph and the node image in front of the text.
''' </summary>
Public Class TreeGridColumn
    Inherits DataGridViewTextBoxColumn

    Private _defaultNodeImage As Image

    Public Sub New()
        Me.CellTemplate = New TreeGridCell()
    End Sub

    ''' <summary>
    ''' The image of nodes whose ImageIndex is not in the grid's ImageList.
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(Image), Nothing)>
    Public Property DefaultNodeImage() As Image
        Get
            Return _defaultNodeImage
        End Get
        Set(ByVal value As Image)
            _defaultNodeImage = value
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim c As TreeGridColumn = DirectCast(MyBase.Clone(), TreeGridColumn)
        c._defaultNodeImage = Me._defaultNodeImage
        Return c
    End Function

End Class
