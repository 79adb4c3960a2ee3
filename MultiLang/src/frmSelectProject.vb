Imports EnvDTE
Imports MLRuntime
Imports MultiLangProject
Imports MultiLangServices

Friend Class frmSelectProject

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' This form is displayed more than once, so we need to update
		' all messages between uses in case the language has changed.
		ml_UpdateControls()

		' Add any initialization after the InitializeComponent() call.
		HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

		' The event is shared, so it holds this form until the handler is removed in Disposed;
		' without that, a closed form would keep updating its disposed controls.
		AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

	End Sub

	Public Function ShowSelectProjectDialog(ProjectList As Collections.Generic.List(Of ProjectInfoEx), ByRef SelectedProject As ProjectInfoEx) As DialogResult

		Dim oProject As Project = Nothing

		SelectedProject = Nothing

		Try
			' Try to get the active project
			'    - if the active project isn't legal (.sln file) then
			'    an exception is thrown
			If oDte.ActiveDocument IsNot Nothing AndAlso oDte.ActiveDocument.ProjectItem IsNot Nothing Then oProject = ContainingProjectOrNothing(oDte.ActiveDocument.ProjectItem)
		Catch
			' Any failure just leaves nothing preselected, and the first item is used instead.
			oProject = Nothing
		End Try

		' Display the project names in the list box
		lstProjects.DataSource = ProjectList

		' Locate the active project in the list box and set it as the selected
		' project
		For Each ProjectInfo As ProjectInfoEx In ProjectList
			' Is compares references, so when no active project was found, any entry whose Project
			' is Nothing matches; the last match wins.
			If ProjectInfo.Project Is oProject Then
				lstProjects.SelectedItem = ProjectInfo
			End If
		Next ProjectInfo

		' Setting Checked raises CheckedChanged before the dialog opens, which writes the stored
		' value back to the registry unchanged.
		cbDontShowInFuture.Checked = Not AddInSettings.ShowSelectDialog

		If lstProjects.Items.Count = 0 Then
			' With no projects the dialog is never shown and SelectedProject stays Nothing.
			ShowSelectProjectDialog = DialogResult.Cancel
		Else

			' Pop a dialog that allows the user to select the project
			If lstProjects.SelectedItem Is Nothing Then lstProjects.SelectedIndex = 0

			ShowSelectProjectDialog = ShowDialog(controlToolWindow)
			If ShowSelectProjectDialog = DialogResult.OK Then
				' SelectedProject is set only on OK.
				SelectedProject = CType(lstProjects.SelectedItem, ProjectInfoEx)
			End If

		End If

	End Function

	Private Sub lstProjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProjects.DoubleClick
		If lstProjects.SelectedItem IsNot Nothing Then
			DialogResult = DialogResult.OK
			Me.Close()
		End If
	End Sub

	Private Sub cbDontShowInFuture_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDontShowInFuture.CheckedChanged
		Try
			' These are saved to the registry immediately
			AddInSettings.ShowSelectDialog = Not cbDontShowInFuture.Checked
			' This saves at once, so the choice persists even if the dialog is then cancelled.
			AddInSettings.SaveToRegistry()

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try

	End Sub

	Private Sub btHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btHelp.Click
		Try
			' Display context-sensitive Help
			System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))

		Catch ex As Exception
			ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Protected Overridable Sub ml_UpdateControls()

		Text = ml_string(34, "Multi-Language Support")
		btCancel.Text = ml_string(43, "Cancel")
		btHelp.Text = ml_string(44, "Help")
		btOK.Text = ml_string(40, "OK")
		cbDontShowInFuture.Text = ml_string(159, "Don't show this dialog in future")
		Label1.Text = ml_string(202, "Multi-Language for Visual Studio always works with a single project.")
		Label2.Text = ml_string(201, "When you select a project, Multi-Language will scan the controls and the source code of the project for strings.")
		Label3.Text = ml_string(200, "The information it gathers will be stored in a project database file.")
		Label4.Text = ml_string(199, "You can select a different project at any time in the drop down list at the top of Multi-Language for Visual Studio's window.")
		lblTitle.Text = ml_string(198, "Select Project")

	End Sub

	Private Sub frmSelectProject_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub
End Class
