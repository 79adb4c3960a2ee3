Imports System.Windows

Partial Public Class wndQueryRefreshLocalizable

    Private _vm As vmQueryRefreshLocalizable

    Friend Function QueryRefreshLocalizable() As Boolean
        _vm = New vmQueryRefreshLocalizable

        Me.DataContext = _vm

        Me.Owner = Window.GetWindow(MultiLangServices.GlobalService.WPFToolWindow)

        Me.ShowDialog()

        ' Read after the modal dialog closes. The answer is DoIt from the view model, whichever
        ' way the window was closed.
        Return _vm.DoIt
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

End Class
