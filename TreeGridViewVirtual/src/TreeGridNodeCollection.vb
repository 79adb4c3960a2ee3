Imports System.Collections.ObjectModel

''' <summary>
''' The children of a TreeGridNode. Adding a node makes it a child of the owner and puts it (with
''' its children) in the owner's grid; removing takes it out. The grid renumbers its rows when the
''' owner's children are shown.
''' </summary>
Public Class TreeGridNodeCollection
    Inherits Collection(Of TreeGridNode)

    Private _owner As TreeGridNode

    Friend Sub New(ByVal owner As TreeGridNode)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TreeGridNode)
        item._parent = _owner
        item.SetGrid(_owner._grid)
        MyBase.InsertItem(index, item)
        _owner.NodesChanged()
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Detach(Me(index))
        MyBase.RemoveItem(index)
        _owner.NodesChanged()
    End Sub

    Protected Overrides Sub ClearItems()
        For Each Node As TreeGridNode In Me
            Detach(Node)
        Next
        MyBase.ClearItems()
        _owner.NodesChanged()
    End Sub

    Private Shared Sub Detach(ByVal Node As TreeGridNode)
        Node._parent = Nothing
        Node.SetGrid(Nothing)
    End Sub

    Public Sub Sort(ByVal comparison As Comparison(Of TreeGridNode))
        DirectCast(Items, List(Of TreeGridNode)).Sort(comparison)
        _owner.NodesChanged()
    End Sub

    ''' <summary>
    ''' Sorts these nodes and, below each of them, its children.
    ''' </summary>
    Public Sub SortRecursive(ByVal comparison As Comparison(Of TreeGridNode))
        Sort(comparison)
        For Each Node As TreeGridNode In Me
            Node.Nodes.SortRecursive(comparison)
        Next
    End Sub

End Class
