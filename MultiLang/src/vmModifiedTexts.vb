' Backs a dialog where the user picks an action (NotSet, Accept, Everywhere, Reject or Ignore) for
' each multi-language text that differs from the existing item. The caller fills ModifiedItems,
' sets win and optionally ShowNode, and then shows the window. Loaded selects the first row, and
' each row selection awaits ShowNode while the UI is disabled. A change to any property of any
' item runs a rule that aligns the actions of items sharing the same StringID. Apply and Cancel
' set the window's dialog result, and Closed detaches the item handler.
Imports MultiLangUI
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.Shell
Imports System.Windows
Imports System.ComponentModel
Imports MultiLangBase

''' <summary>
''' ViewModel for the dialog that handles the multi-language texts that differ from the existing item.
''' </summary>
Public Class vmModifiedTexts
    Inherits BindableBase

#Region "public and private properties and variables"
    ''' <summary>
    ''' Becomes false while ShowNode is being awaited for a selected row, so the dialog takes no
    ''' input during that time.
    ''' </summary>
    Private _EnableUI As Boolean = True
    Public Property EnableUI As Boolean
        Get
            Return _EnableUI
        End Get
        Set(value As Boolean)
            SetProperty(_EnableUI, value, "EnableUI")
        End Set
    End Property

    ' local variable for 'selectedItem'
    Private _selectedItem As clsModifiedTextItem = Nothing
    Public Property SelectedItem As clsModifiedTextItem
        Get
            Return _selectedItem
        End Get
        Set(value As clsModifiedTextItem)
            SetProperty(_selectedItem, value, "SelectedItem")
        End Set
    End Property

    ' local variable for 'internalChange'
    Private _internalChange As Boolean = False


    ''' <summary>
    ''' list of modified texts that will be presented in the dialog
    ''' </summary>
    Private _ModifiedItems As New FullyObservableCollection(Of clsModifiedTextItem)
    Public ReadOnly Property ModifiedItems As FullyObservableCollection(Of clsModifiedTextItem)
        Get
            Return _ModifiedItems
        End Get
    End Property

    ''' <summary>
    ''' Set by the caller to display a row's node, and awaited on each selection. When it is
    ''' Nothing, selecting a row has no effect.
    ''' </summary>
    Public Property ShowNode As Func(Of clsLanguageGridRow, Task)

    ''' <summary>
    ''' The window that uses this DataContext; set by the wndModifiedTexts constructor. A WPF Window,
    ''' held as Object so that the scans create this view model where WPF cannot load.
    ''' </summary>
    Public Property win As Object

#End Region

#Region "delegates to commands"

    Private _CancelCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_CancelCommand)
    Public ReadOnly Property CancelCommand As System.Windows.Input.ICommand
        Get
            Return _CancelCommand
        End Get
    End Property

    Private _ApplyCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_ApplyCommand)
    Public ReadOnly Property ApplyCommand As System.Windows.Input.ICommand
        Get
            Return _ApplyCommand
        End Get
    End Property

    Private _EverywhereAllCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_EverywhereAll)
    Public ReadOnly Property EverywhereAllCommand As System.Windows.Input.ICommand
        Get
            Return _EverywhereAllCommand
        End Get
    End Property

    Private _AcceptAllCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_AcceptAll)
    Public ReadOnly Property AcceptAllCommand As System.Windows.Input.ICommand
        Get
            Return _AcceptAllCommand
        End Get
    End Property

    Private _RejectAllCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_RejectAll)
    Public ReadOnly Property RejectAllCommand As System.Windows.Input.ICommand
        Get
            Return _RejectAllCommand
        End Get
    End Property

    Private _IgnoreAllCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_IgnoreAll)
    Public ReadOnly Property IgnoreAllCommand As System.Windows.Input.ICommand
        Get
            Return _IgnoreAllCommand
        End Get
    End Property

    ''' <summary>
    ''' A typed command: the selected row item arrives as the parameter from the view.
    ''' </summary>
    Private _RowSelectedCommand As System.Windows.Input.ICommand = New RelayCommand(Of clsModifiedTextItem)(AddressOf Execute_RowSelectedCommand)
    Public ReadOnly Property RowSelectedCommand As System.Windows.Input.ICommand
        Get
            Return Me._RowSelectedCommand
        End Get
    End Property

    Private _LoadedCommand As System.Windows.Input.ICommand = New RelayCommand(Of clsModifiedTextItem)(AddressOf Execute_LoadedCommand)
    Public ReadOnly Property LoadedCommand As System.Windows.Input.ICommand
        Get
            Return Me._LoadedCommand
        End Get
    End Property

    Private _ClosedCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_ClosedCommand)
    Public ReadOnly Property ClosedCommand As System.Windows.Input.ICommand
        Get
            Return _ClosedCommand
        End Get
    End Property

    Private _HelpCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_HelpCommand)
    Public ReadOnly Property HelpCommand As System.Windows.Input.ICommand
        Get
            Return Me._HelpCommand
        End Get
    End Property

#End Region

#Region "constructor"

    ''' <summary>
    ''' Subscribes to property changes of the items in the collection. Execute_ClosedCommand removes
    ''' this subscription.
    ''' </summary>
    Public Sub New()
        AddHandler ModifiedItems.ItemPropertyChanged, AddressOf ModifiedItems_ItemPropertyChanged
    End Sub
#End Region

#Region "private methods for others"

    ''' <summary>
    ''' Runs on every property change of an item, not only on Action changes. Exceptions are
    ''' swallowed, so a failed propagation leaves the actions as they were at that point.
    ''' </summary>
    Private Sub ModifiedItems_ItemPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Try
            ' Setting mti.Action below raises this same event again. The flag makes those nested
            ' calls return at once, so only the original change drives propagation.
            If Me._internalChange = False Then
                Me._internalChange = True
                Try
                    Dim modifiedItem As clsModifiedTextItem = TryCast(sender, clsModifiedTextItem)
                    If modifiedItem IsNot Nothing Then
                        ' This deferred query includes modifiedItem itself, and each loop below
                        ' runs it again. The result stays the same because only Action is changed,
                        ' never StringID.
                        Dim otherItems = Me.ModifiedItems.Where(Function(x) x.StringID = modifiedItem.StringID)
                        ' A StringID that occurs only once has nothing to align.
                        If otherItems.Count > 1 Then
                            ' Named resources and all-modified items move as a block. The
                            ' triggering item's action is copied to every row with that StringID,
                            ' and NotSet or Accept becomes Everywhere.
                            If modifiedItem.IsNamedResource OrElse modifiedItem.AllModified Then
                                If modifiedItem.Action = enumModifiedTextAction.NotSet OrElse modifiedItem.Action = enumModifiedTextAction.Accept Then
                                    For Each mti In otherItems
                                        mti.Action = enumModifiedTextAction.Everywhere
                                    Next
                                ElseIf modifiedItem.Action = enumModifiedTextAction.Reject Then
                                    For Each mti In otherItems
                                        mti.Action = enumModifiedTextAction.Reject
                                    Next
                                ElseIf modifiedItem.Action = enumModifiedTextAction.Ignore Then
                                    For Each mti In otherItems
                                        mti.Action = enumModifiedTextAction.Ignore
                                    Next
                                End If
                            Else
                                ' Example: StringID 101 appears in three rows with texts A, A and
                                ' B. A NotSet change on the first row marks both A rows Everywhere
                                ' and the B row Reject.
                                If modifiedItem.Action = enumModifiedTextAction.NotSet Then
                                    For Each mti As clsModifiedTextItem In otherItems
                                        If mti.ModifiedText = modifiedItem.ModifiedText Then
                                            mti.Action = enumModifiedTextAction.Everywhere
                                        Else
                                            mti.Action = enumModifiedTextAction.Reject
                                        End If
                                    Next
                                Else
                                    'set all modifiedItems with the same text and no action yet to accept
                                    For Each mti As clsModifiedTextItem In otherItems
                                        ' Rows with a different text, or with an action already
                                        ' chosen, keep their current action.
                                        If mti.ModifiedText = modifiedItem.ModifiedText Then
                                            If mti.Action = enumModifiedTextAction.NotSet Then
                                                mti.Action = enumModifiedTextAction.Accept
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Finally
                    ' Reset in Finally so an exception cannot leave propagation switched off for
                    ' the rest of the dialog.
                    Me._internalChange = False
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Execute_CancelCommand()
        ' win is late-bound. The value set here is what the caller of the window's dialog
        ' receives.
        win.DialogResult = False
        win?.Close()
    End Sub

    Private Sub Execute_ApplyCommand()
        win.DialogResult = True
        win?.Close()
    End Sub

    Private Sub Execute_EverywhereAll()
        ' Each assignment raises ItemPropertyChanged, so the StringID propagation rule still runs
        ' for each item.
        For Each it In ModifiedItems
            it.Action = enumModifiedTextAction.Everywhere
        Next
    End Sub
    Private Sub Execute_AcceptAll()
        For Each it In ModifiedItems
            it.Action = enumModifiedTextAction.Accept
        Next
    End Sub
    Private Sub Execute_RejectAll()
        For Each it In ModifiedItems
            it.Action = enumModifiedTextAction.Reject
        Next
    End Sub
    Private Sub Execute_IgnoreAll()
        For Each it In ModifiedItems
            it.Action = enumModifiedTextAction.Ignore
        Next
    End Sub

    Private Sub Execute_LoadedCommand(currentItem As clsModifiedTextItem)
        Try
            ' First throws on an empty list. The Catch then leaves nothing selected and shows no
            ' node.
            Me.SelectedItem = Me.ModifiedItems.First
            Execute_RowSelectedCommand(Me.SelectedItem)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Execute_ClosedCommand()
        ' Detaches the handler added in the constructor, so later item changes no longer reach
        ' this view model.
        RemoveHandler ModifiedItems.ItemPropertyChanged, AddressOf ModifiedItems_ItemPropertyChanged
    End Sub

    ''' <summary>
    ''' This is an Async Sub, so the command returns before ShowNode finishes. EnableUI stays false
    ''' until the task ends, and Finally restores it even if the task fails.
    ''' </summary>
    Private Async Sub Execute_RowSelectedCommand(currentItem As clsModifiedTextItem)
        Try
            If Me.ShowNode IsNot Nothing AndAlso currentItem IsNot Nothing AndAlso currentItem.Node IsNot Nothing Then
                Me.EnableUI = False
                Try
                    Await Me.ShowNode.Invoke(currentItem.Node)
                Finally
                    Me.EnableUI = True
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Async Sub Execute_HelpCommand(obj As Object)
        ' The help viewer is shown on the main thread, so execution switches there first.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Dim ex1 As Exception = Nothing
        Try
            Help.ShowHelp(Nothing, modGlobal.AddInSettings.HelpFileName, "The_Modified_Texts_Dialog.htm")
        Catch ex As Exception
            ' The exception is stored and reported after the block because Visual Basic does not
            ' allow Await inside a Catch.
            ex1 = ex
        End Try
        If ex1 IsNot Nothing Then
            Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(ex1, "Unhandled error")
        End If
    End Sub
#End Region

End Class
