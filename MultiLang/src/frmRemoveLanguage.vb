' Asks the user to confirm removing a language and whether to apply it to all projects or only the
' current one. The constructor localizes captions and subscribes to language changes,
' RemoveLanguage fills in the labels and shows the dialog modally, and Disposed unsubscribes.
Imports MultiLangServices.ErrorMessageService
Imports MultiLangDteUtil
Imports MultiLangProject

Friend Class frmRemoveLanguage

	Sub New()
		MyBase.new()

		'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		' Must run after InitializeComponent, because it sets texts on the designer-created
		' controls.
		ml_UpdateControls()

		HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

		AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

	End Sub

	Public Function RemoveLanguage(Name As String, AllProjects As List(Of ProjectInfoEx), MLProject As ProjectInfoEx, ByRef ApplyToAllProjects As Boolean) As DialogResult
		Me.lblLanguage.Text = Name

		rbSingleProject.Text = String.Format(ml_string(1555, "Project: {0}"), MLProject.Project.Name)
		Dim s As String = ""
		' Joins the names of ActiveProjects with commas, for example "A,B".
		For Each p As ProjectInfoEx In ActiveProjects
			If s.Length > 0 Then s += ","
			s += p.Project.Name
		Next
		lbProjectNames.Text = s

		' With only one project, both choices are locked to the current project.
		If AllProjects.Count > 1 Then
			rbAllProjects.Checked = True
			rbSingleProject.Checked = False

			rbAllProjects.Enabled = True
			rbSingleProject.Enabled = True
		Else
			rbSingleProject.Checked = True
			rbAllProjects.Checked = False
			rbAllProjects.Enabled = False
			rbSingleProject.Enabled = False
		End If

		ShowDialog(controlToolWindow)

		' Read after the modal dialog closes, while the controls still hold their state.
		ApplyToAllProjects = rbAllProjects.Checked
		Return DialogResult
	End Function

	Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
		Try
			Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Protected Overridable Sub ml_UpdateControls()
		Me.Text = ml_string(154, "Remove Language")
		btHelp.Text = ml_string(44, "Help")
		btNo.Text = ml_string(146, "No")
		btYes.Text = ml_string(145, "Yes")
		Label1.Text = ml_string(155, "Permanently Remove Language")
		Label3.Text = ml_string(157, "Do you really want to remove this language?")
		rbAllProjects.Text = ml_string(1515, "All projects")
		rbSingleProject.Text = ml_string(1516, "Current project")
	End Sub

	Private Sub frmRemoveLanguage_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
		' Detaches from the shared event so it stops calling into a disposed form.
		RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub

End Class
