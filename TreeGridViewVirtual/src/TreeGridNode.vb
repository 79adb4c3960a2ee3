''' <summary>
''' A node of the TreeGridView. The grid is virtual: a node is not a grid row, it only knows the
''' row index (VirtualIndex) it was given by the last NumberVirtualRows. Nodes hidden below a
''' collapsed parent, hidden nodes and nodes outside a grid have VirtualIndex -1.
''' </summary>
Public Class TreeGridNode

    Protected Friend _grid As TreeGridView
    Protected Friend _virtualIndex As Integer = -1
    Friend _parent As TreeGridNode
    Friend _isLastSibling As Boolean
    Private _nodes As TreeGridNodeCollection
    Private _isExpanded As Boolean = False
    Private _isRoot As Boolean = False
    Private _isHidden As Boolean = False
    Private _imageIndex As Integer = -1
    ' Only the root holds the visible nodes in row order, as built by NumberVirtualRows.
    Private _rows As List(Of TreeGridNode)

    Public Sub New()
        _nodes = New TreeGridNodeCollection(Me)
    End Sub

    Friend Sub New(ByVal grid As TreeGridView)
        Me.New()
        _grid = grid
    End Sub

#Region "Properties"
    Public ReadOnly Property Nodes() As TreeGridNodeCollection
        Get
            Return _nodes
        End Get
    End Property

    ''' <summary>
    ''' The owner of this node. For the top level nodes this is the grid's hidden root node.
    ''' </summary>
    Public ReadOnly Property Parent() As TreeGridNode
        Get
            Return _parent
        End Get
    End Property

    Public ReadOnly Property Grid() As TreeGridView
        Get
            Return _grid
        End Get
    End Property

    Public ReadOnly Property VirtualIndex() As Integer
        Get
            Return _virtualIndex
        End Get
    End Property

    ''' <summary>
    ''' True while the node has a row in its grid.
    ''' </summary>
    Public ReadOnly Property IsSited() As Boolean
        Get
            Return _grid IsNot Nothing AndAlso _virtualIndex >= 0 AndAlso _virtualIndex < _grid.RowCount
        End Get
    End Property

    ''' <summary>
    ''' Setting it only changes the flag; Expand and Collapse raise the grid's events.
    ''' </summary>
    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            _isExpanded = value
        End Set
    End Property

    Public Property IsRoot() As Boolean
        Get
            Return _isRoot
        End Get
        Friend Set(ByVal value As Boolean)
            _isRoot = value
        End Set
    End Property

    ''' <summary>
    ''' A hidden node and its children get no row unless the grid's ShowHiddenNodes is set. The
    ''' change shows at the next NumberVirtualRows.
    ''' </summary>
    Public Overridable Property IsHidden() As Boolean
        Get
            Return _isHidden
        End Get
        Set(ByVal value As Boolean)
            _isHidden = value
        End Set
    End Property

    ''' <summary>
    ''' Index into the grid's ImageList; -1 shows the column's DefaultNodeImage.
    ''' </summary>
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The root is level 0, the top level nodes are level 1.
    ''' </summary>
    Public ReadOnly Property Level() As Integer
        Get
            If _parent Is Nothing Then Return 0
            Return _parent.Level + 1
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            If _parent Is Nothing Then Return -1
            Return _parent.Nodes.IndexOf(Me)
        End Get
    End Property

    Public ReadOnly Property HasChildren() As Boolean
        Get
            Return _nodes.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The selection of the node's grid row; False and ignored while the node is not sited.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            If Not IsSited Then Return False
            Return _grid.Rows(_virtualIndex).Selected
        End Get
        Set(ByVal value As Boolean)
            If IsSited Then _grid.Rows(_virtualIndex).Selected = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' A sited node expands through the grid, which raises NodeExpanding/NodeExpanded and
    ''' renumbers the rows. Any other node only gets the flag.
    ''' </summary>
    Public Overridable Function Expand() As Boolean
        If IsSited Then Return _grid.ExpandNode(Me)
        _isExpanded = True
        Return True
    End Function

    Public Overridable Function Collapse() As Boolean
        If IsSited Then Return _grid.CollapseNode(Me)
        _isExpanded = False
        Return True
    End Function

    ''' <summary>
    ''' Expands all ancestors from the top down, so that this node gets a row.
    ''' </summary>
    Public Sub ExpandParent()
        If _parent IsNot Nothing AndAlso Not _parent.IsRoot Then
            _parent.ExpandParent()
            _parent.Expand()
        End If
    End Sub

    Public Sub ClearNodes()
        _nodes.Clear()
    End Sub

    Public Sub InvalidateRow()
        If IsSited Then _grid.InvalidateRow(_virtualIndex)
    End Sub
#End Region

#Region "Virtual rows"
    ''' <summary>
    ''' Gives this node the row CountRows and its shown descendants the following rows in tree
    ''' order; CountRows ends one past the last row. The root (Level 0) keeps index -1 and is never
    ''' shown. Index and SiblingCount place the node among its siblings (for the tree lines).
    ''' </summary>
    Friend Sub NumberVirtualRows(ByRef CountRows As Integer, ByVal ShowHidden As Boolean, ByVal Level As Integer, ByVal Index As Integer, ByVal SiblingCount As Integer, Optional ByVal Rows As List(Of TreeGridNode) = Nothing)
        If Rows Is Nothing Then
            Rows = New List(Of TreeGridNode)
            _rows = Rows
        End If
        _virtualIndex = CountRows
        _isLastSibling = (Index = SiblingCount - 1)
        If Level > 0 Then Rows.Add(Me)
        CountRows += 1
        For i As Integer = 0 To _nodes.Count - 1
            Dim Child As TreeGridNode = _nodes(i)
            If (Level = 0 OrElse _isExpanded) AndAlso (ShowHidden OrElse Not Child.IsHidden) Then
                Child.NumberVirtualRows(CountRows, ShowHidden, Level + 1, i, _nodes.Count, Rows)
            Else
                Child.Unsite()
            End If
        Next
    End Sub

    Friend Sub Unsite()
        _virtualIndex = -1
        For Each Child As TreeGridNode In _nodes
            Child.Unsite()
        Next
    End Sub

    Friend Sub SetGrid(ByVal grid As TreeGridView)
        _grid = grid
        _virtualIndex = -1
        For Each Child As TreeGridNode In _nodes
            Child.SetGrid(grid)
        Next
    End Sub

    Friend Function GetNodeForVirtualIndex(ByVal Pos As Integer) As TreeGridNode
        If _rows Is Nothing OrElse Pos < 0 OrElse Pos >= _rows.Count Then Return Nothing
        Return _rows(Pos)
    End Function

    ''' <summary>
    ''' Called when the children changed: the grid renumbers if they are shown.
    ''' </summary>
    Friend Sub NodesChanged()
        If _grid IsNot Nothing AndAlso (_isRoot OrElse (_isExpanded AndAlso IsSited)) Then
            _grid.NumberVirtualRows()
        End If
    End Sub
#End Region

End Class
