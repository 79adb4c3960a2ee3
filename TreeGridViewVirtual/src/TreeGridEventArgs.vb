Imports System.ComponentModel

''' <summary>
''' As a CancelEventArgs, it carries a Cancel flag that a handler can set alongside the node about
''' to expand.
''' </summary>
Public Class ExpandingEventArgs
    Inherits CancelEventArgs

    Private _node As TreeGridNode

    Public Sub New(ByVal node As TreeGridNode)
        _node = node
    End Sub

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return _node
        End Get
    End Property
End Class

''' <summary>
''' As a plain EventArgs, it has no Cancel flag and only reports the node.
''' </summary>
Public Class ExpandedEventArgs
    Inherits EventArgs

    Private _node As TreeGridNode

    Public Sub New(ByVal node As TreeGridNode)
        _node = node
    End Sub

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return _node
        End Get
    End Property
End Class

''' <summary>
''' As with expanding, it inherits a Cancel flag that a handler can set for the node about to
''' collapse.
''' </summary>
Public Class CollapsingEventArgs
    Inherits CancelEventArgs

    Private _node As TreeGridNode

    Public Sub New(ByVal node As TreeGridNode)
        _node = node
    End Sub

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return _node
        End Get
    End Property
End Class

''' <summary>
''' It has no Cancel flag and only reports the collapsed node.
''' </summary>
Public Class CollapsedEventArgs
    Inherits EventArgs

    Private _node As TreeGridNode

    Public Sub New(ByVal node As TreeGridNode)
        _node = node
    End Sub

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return _node
        End Get
    End Property
End Class

''' <summary>
''' Raised by TreeGridCell when the node image is clicked. Row is the grid row of the node.
''' </summary>
Public Class TreeGridCellImageClickEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Node and row are set once by the constructor and exposed read-only.
    ''' </summary>
    Private _node As TreeGridNode
    Private _row As DataGridViewRow

    Public Sub New(ByVal node As TreeGridNode, ByVal row As DataGridViewRow)
        _node = node
        _row = row
    End Sub

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return _node
        End Get
    End Property

    Public ReadOnly Property Row() As DataGridViewRow
        Get
            Return _row
        End Get
    End Property
End Class

''' <summary>
''' The cell and its edited text, as captured by OnCellValidating, for the DelayedValidating event.
''' </summary>
Public Class TreeGridDelayedValidatingEvents
    Inherits EventArgs

    ''' <summary>
    ''' The indices are stored as given, with no range check, so handlers should check them against
    ''' the grid before use.
    ''' </summary>
    Private _columnIndex As Integer
    Private _rowIndex As Integer
    ''' <summary>
    ''' The edited text is kept as the String captured at construction, so a handler sees that text
    ''' and not the cell's later value.
    ''' </summary>
    Private _formattedValue As String

    Public Sub New(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal formattedValue As String)
        _columnIndex = columnIndex
        _rowIndex = rowIndex
        _formattedValue = formattedValue
    End Sub

    Public ReadOnly Property ColumnIndex() As Integer
        Get
            Return _columnIndex
        End Get
    End Property

    Public ReadOnly Property RowIndex() As Integer
        Get
            Return _rowIndex
        End Get
    End Property

    Public ReadOnly Property FormattedValue() As String
        Get
            Return _formattedValue
        End Get
    End Property
End Class
