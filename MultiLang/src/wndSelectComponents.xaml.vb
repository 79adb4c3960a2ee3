''' <summary>
''' Lets the user pick the components to rescan; the view model's commands close it.
''' </summary>
Partial Public Class wndSelectComponents

    Private _vm As vmSelectComponents

    Public Sub New(vm As vmSelectComponents)

        ' This call is required by the designer.
        InitializeComponent()

        _vm = vm
        vm.win = Me
        Me.DataContext = vm
    End Sub

    Private Sub wndSelectComponents_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Detaches the view model from the project's items, as it asks to be on close.
        _vm.Cleanup()
    End Sub

End Class
