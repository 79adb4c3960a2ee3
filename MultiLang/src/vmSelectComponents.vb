' Backs a dialog where the user picks which forms and controls of a project to rescan, with two
' scan options and commands to select all, none or the inverse. The constructor restores the saved
' selection into the project's FormsAndControls and exposes that list as Items. It also wraps the
' same items in a second collection whose per-item change events keep AnySelected current. OK
' saves the selection through the project and closes with a true DialogResult, while Cancel closes
' with false without calling the save. The owner must assign win before OK or Cancel runs, and
' should call Cleanup afterwards to unhook the item handler.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Threading
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUtil
Imports System.Windows.Forms

Public Class vmSelectComponents
    Inherits BindableBase

    Private _mlproject As ProjectInfoEx

    Private _scanSourceCode As Boolean = True
    Private _scanControls As Boolean = True

    ''' <summary>
    ''' Tells whether any item is ticked; it is kept in step by Items_ItemPropertyChanged rather
    ''' than recomputed on every read.
    ''' </summary>
    Private _anySelected As Boolean = False

    Private _items As clsFormsAndControls
    ''' <summary>
    ''' Holds the same items as Items, only so that their property change events can be received;
    ''' Cleanup clears it.
    ''' </summary>
    Private _items2 As FullyObservableCollection(Of clsFormOrControl)

    Private ReadOnly _HelpCommand As ICommand = New RelayCommand(AddressOf Execute_HelpCommand)
    Private ReadOnly _CancelCommand As ICommand = New RelayCommand(AddressOf Execute_CancelCommand)
    Private ReadOnly _OKCommand As ICommand = New RelayCommand(AddressOf Execute_OKCommand)
    Private ReadOnly _AllCommand As ICommand = New RelayCommand(AddressOf Execute_AllCommand)
    Private ReadOnly _NoneCommand As ICommand = New RelayCommand(AddressOf Execute_NoneCommand)
    Private ReadOnly _ToggleCommand As ICommand = New RelayCommand(AddressOf Execute_ToggleCommand)

    Public ReadOnly Property HelpCommand As ICommand
        Get
            Return _HelpCommand
        End Get
    End Property

    Public ReadOnly Property CancelCommand As ICommand
        Get
            Return _CancelCommand
        End Get
    End Property

    Public ReadOnly Property OKCommand As ICommand
        Get
            Return _OKCommand
        End Get
    End Property

    Public ReadOnly Property AllCommand As ICommand
        Get
            Return _AllCommand
        End Get
    End Property

    Public ReadOnly Property NoneCommand As ICommand
        Get
            Return _NoneCommand
        End Get
    End Property

    Public ReadOnly Property ToggleCommand As ICommand
        Get
            Return _ToggleCommand
        End Get
    End Property

    Private _win As Window
    Public Property win() As Window
        Get
            Return _win
        End Get
        Set(value As Window)
            _win = value
        End Set
    End Property

    Private _Result As MessageBoxResult
    Public Property Result() As MessageBoxResult
        Get
            Return _Result
        End Get
        Set(value As MessageBoxResult)
            _Result = value
        End Set
    End Property

    Public Property ScanSourceCode As Boolean
        Get
            Return _scanSourceCode
        End Get
        Set(value As Boolean)
            SetProperty(_scanSourceCode, value)
        End Set
    End Property

    Public Property ScanControls As Boolean
        Get
            Return _scanControls
        End Get
        Set(value As Boolean)
            SetProperty(_scanControls, value)
        End Set
    End Property

    Public Property AnySelected As Boolean
        Get
            Return _anySelected
        End Get
        Set(value As Boolean)
            SetProperty(_anySelected, value)
        End Set
    End Property

    Public Property Items As clsFormsAndControls
        Get
            Return _items
        End Get
        Set(value As clsFormsAndControls)
            SetProperty(_items, value)
        End Set
    End Property

    Sub New(ByVal MLProject As ProjectInfoEx)

        _mlproject = MLProject

        _mlproject.RestoreSelectedComponents() 'Retrieve any previously selected components of the project, then present the form so that the user can modify them.

        ' FormsAndControls is read only after the restore, so the Selected flags the user sees are
        ' the saved ones.
        Items = _mlproject.FormsAndControls
        _items2 = New FullyObservableCollection(Of clsFormOrControl)(_mlproject.FormsAndControls)
        AddHandler _items2.ItemPropertyChanged, AddressOf Items_ItemPropertyChanged
        ' Seeds AnySelected once, for example False when nothing was saved; later changes come
        ' only through the item handler.
        AnySelected = _items2.Any(Function(x) x.Selected)

    End Sub

    ''' <summary>
    ''' Unsubscribes and drops the wrapper so the handler stops running; the null check makes a
    ''' second call do nothing.
    ''' </summary>
    Sub Cleanup()
        Try

            If _items2 IsNot Nothing Then
                RemoveHandler _items2.ItemPropertyChanged, AddressOf Items_ItemPropertyChanged
                _items2 = Nothing
            End If

        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub Execute_CancelCommand(obj As Object)
        Try
            Result = MessageBoxResult.Cancel
            ' Relies on win having been set by the owner; if it is Nothing, or the window was not
            ' shown modally, the catch reports the exception instead of closing.
            win.DialogResult = False
            win.Close()
        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub Execute_AllCommand(obj As Object)
        Try

            ' AnySelected is not set here; it follows from the per-item change events handled in
            ' Items_ItemPropertyChanged.
            For Each item In _mlproject.FormsAndControls
                item.Selected = True
            Next

        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub Execute_NoneCommand(obj As Object)
        Try

            For Each item In _mlproject.FormsAndControls
                item.Selected = False
            Next

        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub Execute_ToggleCommand(obj As Object)
        Try

            ' Inverts each item on its own, so with two of five selected, the other three end up
            ' selected.
            For Each item In _mlproject.FormsAndControls
                item.Selected = Not item.Selected
            Next

        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub Items_ItemPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Try
            ' Only changes to Selected matter; changes to other item properties are ignored.
            If e.PropertyName = NameOf(clsFormOrControl.Selected) Then

                Dim fc = TryCast(sender, clsFormOrControl)
                If fc IsNot Nothing Then
                    ' A newly ticked item settles the answer at once, but an unticked one may have
                    ' been the last, so the whole collection is scanned; unticking the only
                    ' selected item of three yields False.
                    If fc.Selected Then
                        AnySelected = True
                    Else
                        AnySelected = _items2.Any(Function(x) x.Selected)
                    End If

                End If

            End If
        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Async Sub because a command handler cannot be awaited; the switch puts the Windows Forms
    ''' help call on the UI thread.
    ''' </summary>
    Private Async Sub Execute_HelpCommand(obj As Object)

        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Dim ex2 As Exception = Nothing

        Try

            Help.ShowHelp(Nothing, AddInSettings.HelpFileName, "The_Rescan_Selected_Components_Dialog.htm")

        Catch ex As Exception
            ' The exception is stored because VB does not allow Await inside a Catch block, so the
            ' async error dialog is shown after the block.
            ex2 = ex
        End Try

        If ex2 IsNot Nothing Then
            Await ShowErrorDialogAsync(ex2, "Unhandled error")
        End If

    End Sub

    Private Async Sub Execute_OKCommand(obj As Object)

        Try
            ' The save is awaited first, so if it throws, the dialog stays open and Result keeps
            ' its earlier value.
            Await _mlproject.SaveSelectedComponentsAsync()
            Result = MessageBoxResult.OK
            win.DialogResult = True
            win.Close()
        Catch ex As Exception
            ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub


End Class
