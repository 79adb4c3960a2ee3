' Window hosts a vmModifiedTexts, giving it a back-reference via win.
Imports System.Windows

Partial Public Class wndModifiedTexts
    Private _vm As vmModifiedTexts

    Public Sub New(vm As vmModifiedTexts)
        InitializeComponent()
        _vm = vm
        _vm.win = Me
        Me.DataContext = _vm
    End Sub

End Class
