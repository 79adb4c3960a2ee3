Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class RelayCommand
    ''' <summary>
    ''' ReadOnly, so each field can be assigned only in a constructor.
    ''' </summary>
    Private ReadOnly _execute As Action(Of Object)
    Private ReadOnly _canExecute As Predicate(Of Object)
End Class

Partial Public Class RelayCommand(Of T)
    ''' <summary>
    ''' The same pair, typed to T instead of Object.
    ''' </summary>
    Private ReadOnly _execute As Action(Of T)
    Private ReadOnly _canExecute As Predicate(Of T)
End Class
