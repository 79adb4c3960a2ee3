' Adapts delegates to WPF's ICommand, in an untyped form and a generic form. Each constructor
' rejects a missing execute action. A missing predicate means the command can always execute.
' CanExecuteChanged forwards subscriptions to CommandManager.RequerySuggested, so WPF re-queries
' CanExecute on its own, and the empty RaiseEvent block means raising the event directly does
' nothing.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Windows.Input

Partial Public Class RelayCommand
    Implements ICommand

    Public Sub New(ByVal execute As Action(Of Object))
        ' Chains to the two-argument constructor with no predicate.
        Me.New(execute, Nothing)
    End Sub

    Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))
        If execute Is Nothing Then
            Throw New ArgumentNullException("execute")
        End If
        _execute = execute
        _canExecute = canExecute
    End Sub

    <DebuggerStepThrough>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' OrElse skips the predicate when none was given, so a command built without one always
        ' reports True.
        Return _canExecute Is Nothing OrElse _canExecute(parameter)
    End Function

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        _execute(parameter)
    End Sub

End Class

Partial Public Class RelayCommand(Of T)
    Implements ICommand

    Public Sub New(ByVal execute As Action(Of T))
        Me.New(execute, Nothing)
    End Sub

    Public Sub New(ByVal execute As Action(Of T), ByVal canExecute As Predicate(Of T))
        If execute Is Nothing Then
            Throw New ArgumentNullException("execute")
        End If
        _execute = execute
        _canExecute = canExecute
    End Sub

    <DebuggerStepThrough>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' CType converts the untyped parameter to T; a parameter of an incompatible type throws
        ' here instead of yielding False.
        Return _canExecute Is Nothing OrElse _canExecute(CType(parameter, T))
    End Function

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        ' Uses the same conversion as CanExecute, so a parameter that passed that check also
        ' converts here.
        _execute(CType(parameter, T))
    End Sub

End Class
