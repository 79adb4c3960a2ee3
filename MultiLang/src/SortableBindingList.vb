' A BindingList that supports sorting by a property. It sorts its underlying List in place with a
' reflection-based comparer, then raises a Reset change so bound controls refresh. The comparer
' reads the named property from each item and strips "&" from string values before comparing. It
' swaps the argument order to get descending sorts.
Imports System.ComponentModel
Imports System.Reflection

Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private _isSorted As Boolean
    Private _sortDirection As ListSortDirection
    Private _sortProperty As PropertyDescriptor

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        ' Sorting needs Items to be a List(Of T). When it is not, nothing is reordered and the
        ' list is marked unsorted.
        Dim itemList = TryCast(Me.Items, List(Of T))

        If (itemList IsNot Nothing) Then
            Dim pc As PropertyComparer(Of T) = New PropertyComparer(Of T)(prop.Name, direction)
            itemList.Sort(pc)
            _isSorted = True
            _sortDirection = direction
            _sortProperty = prop
        Else
            _isSorted = False
        End If

        ' Reset is raised in both branches, so bound views reload even when no sort took place.
        Me.OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides Sub RemoveSortCore()
        ' Only the flag is cleared, and the items keep their current order.
        _isSorted = False
    End Sub

    Public Sub New(list As ICollection(Of T))
        ' The collection must also implement IList(Of T). BindingList wraps it, so a sort reorders
        ' the caller's own list.
        MyBase.New(CType(list, IList(Of T)))
    End Sub

    Public Sub New()
    End Sub

End Class

Friend Class PropertyComparer(Of T)
    Implements IComparer(Of T)

    Private _property As PropertyInfo
    Private _sortDirection As ListSortDirection

    Public Sub New(sortProperty As String, sortDirection As ListSortDirection)
        ' GetProperty finds a public property by its exact name, which comes from the descriptor's
        ' Name.
        _property = GetType(T).GetProperty(sortProperty)
        _sortDirection = sortDirection
    End Sub

    Public Function Compare(x As T, y As T) As Integer Implements IComparer(Of T).Compare
        If _property.PropertyType Is GetType(String) Then

            ' Specialty for sorting, ignore &.
            Dim xString As String = CType(_property.GetValue(x, Nothing), String)
            Dim yString As String = CType(_property.GetValue(y, Nothing), String)
            ' Removing "&" makes mnemonic-marked text sort by its visible letters, so "&Open"
            ' compares as "Open". Nothing values are kept as they are.
            xString = If(xString Is Nothing, Nothing, xString.Replace("&", ""))
            yString = If(yString Is Nothing, Nothing, yString.Replace("&", ""))

            If _sortDirection = ListSortDirection.Ascending Then
                ' Comparer.Default ranks Nothing before any value, so null entries come first when
                ' ascending and last when descending.
                Return Comparer.Default.Compare(xString, yString)
            Else
                Return Comparer.Default.Compare(yString, xString)
            End If

        Else

            ' Non-string values must implement IComparable for Comparer.Default to order them.
            Dim xValue As Object = _property.GetValue(x, Nothing)
            Dim yValue As Object = _property.GetValue(y, Nothing)
            If _sortDirection = ListSortDirection.Ascending Then
                Return Comparer.Default.Compare(xValue, yValue)
            Else
                Return Comparer.Default.Compare(yValue, xValue)
            End If

        End If
    End Function
End Class
