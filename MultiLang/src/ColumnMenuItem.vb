' Adapts a MyCultureInfo to the IDynamicMenuItem interface as a menu entry whose check mark is
' that culture's column visibility. Code in the same assembly fills the Internal* properties, and
' the public interface members only read them back. Setting IsChecked writes ColumnVisible on the
' linked culture and then invokes Callback with this item. UpdateChecked lets the owner refresh
' the bound check mark after visibility changed elsewhere.
Imports MultiLangBase

Friend Class ColumnMenuItem
    Inherits BindableBase
    Implements IDynamicMenuItem

    ''' <summary>
    ''' Receives the item whose check state was just written, so one handler can serve every column
    ''' item.
    ''' </summary>
    Friend Delegate Sub ToggledCallback(cmi As ColumnMenuItem)

    Friend Property InternalHeader As String

    ''' <summary>
    ''' Nothing by default, which leaves the item without children.
    ''' </summary>
    Friend Property InternalChildren As Collections.ObjectModel.ObservableCollection(Of IDynamicMenuItem) = Nothing

    Friend Property InternalCommand As System.Windows.Input.ICommand

    Friend Property InternalIsCheckable As Boolean = False

    Friend Property mci As MyCultureInfo

    Friend Property Callback As ToggledCallback

    ''' <summary>
    ''' Raises the change notification for IsChecked through the base class, so bound views read the
    ''' getter again and pick up a ColumnVisible value changed outside this item.
    ''' </summary>
    Friend Sub UpdateChecked()
        OnPropertyChanged("IsChecked")
    End Sub

    Public ReadOnly Property Header As String Implements IDynamicMenuItem.Header
        Get
            Return InternalHeader
        End Get
    End Property

    Public ReadOnly Property Children As Collections.ObjectModel.ObservableCollection(Of IDynamicMenuItem) Implements IDynamicMenuItem.Children
        Get
            Return InternalChildren
        End Get
    End Property

    Public ReadOnly Property Command As System.Windows.Input.ICommand Implements IDynamicMenuItem.Command
        Get
            Return InternalCommand
        End Get
    End Property

    Public Property IsChecked As Boolean Implements IDynamicMenuItem.IsChecked
        Get
            ' With no linked culture the item always reads as unchecked.
            If mci Is Nothing Then Return False
            Return mci.ColumnVisible
        End Get
        Set(ByVal value As Boolean)
            ' Without a linked culture the set is ignored and Callback is not invoked.
            If mci IsNot Nothing Then
                ' ColumnVisible also persists the hidden state in the current user's registry, so
                ' checking or unchecking survives a restart.
                mci.ColumnVisible = value
                If Callback IsNot Nothing Then
                    Callback.Invoke(Me)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property IsCheckable As Boolean Implements MultiLangBase.IDynamicMenuItem.IsCheckable
        Get
            Return InternalIsCheckable
        End Get
    End Property
End Class
