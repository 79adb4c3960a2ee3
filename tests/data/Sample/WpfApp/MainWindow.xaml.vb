Class MainWindow
    Inherits System.Windows.Window

    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs) Handles btnOk.Click
        MessageBox.Show("Button pressed")
    End Sub

End Class
