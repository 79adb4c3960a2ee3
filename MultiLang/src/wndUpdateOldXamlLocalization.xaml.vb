''' <summary>
''' Asks whether the listed XAML files are moved to the new localization; the view model's
''' commands set DialogResult and close it.
''' </summary>
Partial Public Class wndUpdateOldXamlLocalization

    Public Sub New(vm As vmUpdateOldXamlLocalization)

        ' This call is required by the designer.
        InitializeComponent()

        vm.Wnd = Me
        Me.DataContext = vm
    End Sub

End Class
