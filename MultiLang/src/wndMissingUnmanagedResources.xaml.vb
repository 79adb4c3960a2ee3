' Shows the given view model as a modal dialog owned by the host tool window.
Imports System.Windows.Controls
Imports MultiLangServices

Public Class wndMissingUnmanagedResources

    Public Sub ShowWithVM(vm As vmMissingUnmanagedResources)
        Me.DataContext = vm
        ' The owner must be set before ShowDialog so the dialog stays above that window.
        Me.Owner = System.Windows.Window.GetWindow(GlobalService.WPFToolWindow)
        Me.ShowDialog()
    End Sub

End Class
