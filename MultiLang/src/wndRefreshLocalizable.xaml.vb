Imports System.Windows.Threading

Partial Public Class wndRefreshLocalizable

    ''' <summary>
    ''' Load and make visible the window
    ''' </summary>
    Friend Sub ShowWithProject(MLProject As MultiLangProject.ProjectInfoEx)
        _vm = New vmRefreshLocalizable(MLProject)
        Me.DataContext = _vm
        Me.Owner = System.Windows.Window.GetWindow(MultiLangServices.GlobalService.WPFToolWindow)
        Me.ShowDialog()
    End Sub

    Private _vm As vmRefreshLocalizable

    Private Sub Window_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        ' ContextIdle lets the window render before the long run starts. Running it directly in
        ' Loaded would block before the first paint.
        Me.Dispatcher.BeginInvoke(New Action(AddressOf Run), DispatcherPriority.ContextIdle)
    End Sub

    Private Sub Run()
        _vm.Run()
        ' The window closes itself as soon as the run returns.
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
