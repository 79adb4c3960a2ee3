' Code-behind for a modal dialog over a LanguageAndOptionsUnmanagedViewModel; OK and Cancel set
' DialogResult and close, and SelectOrginalLanguage wraps the display in the project's edit
' transaction, committing or rolling back to match.
Imports MultiLangCommon

Partial Public Class wndLanguageAndOptionsUnmanaged

    Public Sub New(p As MultiLangProject.ProjectInfoEx)
        InitializeComponent()
        Me.DataContext = New LanguageAndOptionsUnmanagedViewModel(p)
    End Sub

    Private Sub OK_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Displays the dialog to select original language of an unmanaged ML project
    ''' </summary>
    Public Async Function SelectOrginalLanguage(MLProject As MultiLangProject.ProjectInfoEx, ciSelected As Ref(Of MyCultureInfo)) As System.Threading.Tasks.Task(Of System.Windows.Forms.DialogResult)
        MLProject.BeginEdit()
        ' A fresh view model is built after BeginEdit, replacing the one the constructor set.
        Dim vm = New LanguageAndOptionsUnmanagedViewModel(MLProject)
        Me.DataContext = vm
        ' ShowDialog returns Nullable(Of Boolean); a Nothing result counts as False here, so it
        ' also cancels.
        Dim ans = Me.ShowDialog
        If ans Then
            Await MLProject.EndEditAsync
            ciSelected.Value = vm.SelectedLanguage
            Return System.Windows.Forms.DialogResult.OK
        End If
        MLProject.CancelEdit()
        ciSelected.Value = Nothing
        Return System.Windows.Forms.DialogResult.Cancel
    End Function
End Class
