' Supports a simple confirmation dialog that lists component names and closes with a true or false
' DialogResult for OK or Cancel. Both commands do nothing until Wnd has been assigned.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Input

Public Class vmUpdateOldXamlLocalization

    Friend Property Wnd As Window

    Private ReadOnly _OKCommand As ICommand = New RelayCommand(AddressOf Execute_OKCommand)
    Private ReadOnly _CancelCommand As ICommand = New RelayCommand(AddressOf Execute_CancelCommand)

    Public ReadOnly Property OKCommand As ICommand
        Get
            Return _OKCommand
        End Get
    End Property

    Public ReadOnly Property CancelCommand As ICommand
        Get
            Return _CancelCommand
        End Get
    End Property

    ''' <summary>
    ''' One collection instance lasts for the object's whole lifetime, so items added through
    ''' ComponentList show in any list bound to it.
    ''' </summary>
    Private ReadOnly _ComponentList As New ObservableCollection(Of String)
    Public ReadOnly Property ComponentList As ObservableCollection(Of String)
        Get
            Return _ComponentList
        End Get
    End Property

    Private Sub Execute_OKCommand(obj As Object)
        If Wnd IsNot Nothing Then
            Wnd.DialogResult = True
            Wnd.Close()
        End If
    End Sub

    Private Sub Execute_CancelCommand(obj As Object)
        If Wnd IsNot Nothing Then
            Wnd.DialogResult = False
            Wnd.Close()
        End If
    End Sub

End Class
