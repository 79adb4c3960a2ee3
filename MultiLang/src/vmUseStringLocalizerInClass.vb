' Lets the user choose how a class's source code is localized: each command records its choice in
' Mode and closes the window, so the caller reads Mode afterwards.
Imports System.Windows
Imports System.Windows.Input
Imports MultiLangCommon

Friend Class vmUseStringLocalizerInClass

    Public Property win() As Window

    Public Property ClassName As String

    Public Property Mode As enumSourceCodeSupport

    Private ReadOnly _LocalizerCommand As ICommand = New RelayCommand(AddressOf Execute_LocalizerCommand)
    Private ReadOnly _NamedResCommand As ICommand = New RelayCommand(AddressOf Execute_NamedResCommand)

    Public ReadOnly Property LocalizerCommand As ICommand
        Get
            Return _LocalizerCommand
        End Get
    End Property

    Public ReadOnly Property NamedResCommand As ICommand
        Get
            Return _NamedResCommand
        End Get
    End Property

    Private Sub Execute_LocalizerCommand(obj As Object)
        Mode = enumSourceCodeSupport.StringLocalizer
        ' No DialogResult is set; if the window is closed some other way, Mode keeps whatever
        ' value it held before.
        win?.Close()
    End Sub

    Private Sub Execute_NamedResCommand(obj As Object)
        Mode = enumSourceCodeSupport.NamedResources
        win?.Close()
    End Sub

End Class
