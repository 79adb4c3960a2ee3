Imports MultiLangServices

''' <summary>
''' Asked when the tool window is opened again while projects are loaded: rescan them, select
''' other projects, or leave things as they are.
''' </summary>
Friend Class frmRescanProject

    Public Enum enumRescanResponse
        rrCancel
        rrRescan
        rrSelectProject
    End Enum

    ''' <summary>
    ''' Kept for ml_UpdateControls, which writes the rescan caption again after a language change.
    ''' </summary>
    Private mProjectNames As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ml_UpdateControls()

        ' The event is shared, so the handler is removed again in Disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' ProjectNames lists the loaded projects ("A,B"). Selecting other projects is offered only
    ''' when the solution holds more than one project.
    ''' </summary>
    Public Function ShowRescanDialog(ProjectNames As String, SolutionProjectCount As Integer) As enumRescanResponse
        mProjectNames = ProjectNames
        ml_UpdateControls()
        btSelectProject.Enabled = SolutionProjectCount > 1

        Select Case ShowDialog(controlToolWindow)
            Case DialogResult.Yes
                Return enumRescanResponse.rrRescan
            Case DialogResult.No
                Return enumRescanResponse.rrSelectProject
            Case Else
                Return enumRescanResponse.rrCancel
        End Select
    End Function

    Private Sub cbDontShowInFuture_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDontShowInFuture.CheckedChanged
        Try
            ' Saved at once, so the choice holds even if the dialog is then cancelled.
            AddInSettings.ShowRescanDialog = Not cbDontShowInFuture.Checked
            AddInSettings.SaveToRegistry()

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(34, "Multi-Language Support")
        btRescan.Text = String.Format(ml_string(508, "Rescan {0}"), mProjectNames)
        btSelectProject.Text = ml_string(198, "Select Project")
        btCancel.Text = ml_string(43, "Cancel")
        cbDontShowInFuture.Text = ml_string(159, "Don't show this dialog in future")
    End Sub

    Private Sub frmRescanProject_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
