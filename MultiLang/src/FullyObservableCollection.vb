Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' An ObservableCollection that also passes on the PropertyChanged events of its items, as
''' ItemPropertyChanged with the item as sender. Items are followed from the time they enter the
''' collection (including those given to the constructor) until they leave it.
''' </summary>
Public Class FullyObservableCollection(Of T As INotifyPropertyChanged)
    Inherits ObservableCollection(Of T)

    Public Event ItemPropertyChanged As PropertyChangedEventHandler

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Items As IEnumerable(Of T))
        MyBase.New(Items)
        For Each Item As T In Me
            Follow(Item)
        Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As T)
        MyBase.InsertItem(index, item)
        Follow(item)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As T)
        Unfollow(Me(index))
        MyBase.SetItem(index, item)
        Follow(item)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        Unfollow(Me(index))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub ClearItems()
        For Each Item As T In Me
            Unfollow(Item)
        Next
        MyBase.ClearItems()
    End Sub

    Private Sub Follow(Item As T)
        If Item IsNot Nothing Then AddHandler Item.PropertyChanged, AddressOf Item_PropertyChanged
    End Sub

    Private Sub Unfollow(Item As T)
        If Item IsNot Nothing Then RemoveHandler Item.PropertyChanged, AddressOf Item_PropertyChanged
    End Sub

    Private Sub Item_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent ItemPropertyChanged(sender, e)
    End Sub

End Class
