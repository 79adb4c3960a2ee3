Public Class Form1

    Private Sub btnGreet_Click(sender As Object, e As EventArgs) Handles btnGreet.Click
        MessageBox.Show("Hello from the sample", "Greeting")
        lblStatus.Text = String.Format("Greeted {0} times", Messages.Count)
    End Sub

End Class
