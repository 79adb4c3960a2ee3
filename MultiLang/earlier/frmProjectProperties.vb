' Hosts a modal dialog for editing a project's settings and choosing where its translation data is
' stored. The constructor fills control captions through ml_UpdateControls and re-runs it whenever
' the runtime language changes; the Disposed handler removes that subscription again.
' ShowProperties puts the project into edit mode, hands it to PrjProps, and selects the radio
' button for the current storage. After the dialog closes, it either commits the edit and switches
' storage, or cancels the edit.
Partial Friend Class frmProjectProperties

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    ''' <summary>
    ''' Returns the dialog result, starting as Cancel so that an exception before ShowDialog still
    ''' leaves Cancel. BeginEdit must run before PrjProps.Init so that edits made in the settings
    ''' page can be committed with EndEdit or rolled back with CancelEdit.
    ''' </summary>
    Public Function ShowProperties(ByVal MLProject As clsProject) As DialogResult
        ShowProperties = DialogResult.Cancel
        Try

            Me.Text = ml_string(387, "Project Properties") + " - " + MLProject.ProjectName
            MLProject.BeginEdit()

            PrjProps.Init(MLProject)

            ' A storage value with no matching case leaves the radio buttons as the designer set
            ' them.
            Select Case MLProject.ProjectStorage
                Case Is = enumProjectStorage.AccessDatabase
                    optAccessDatabase.Checked = True

                Case Is = enumProjectStorage.SingleXML
                    optSingleXmlFile.Checked = True

                Case Is = enumProjectStorage.SolutionLevelXML
                    optSolutionLevel.Checked = True

                Case Is = enumProjectStorage.SqlCompactDatabase
                    optSQLCompact.Checked = True

            End Select


            ShowProperties = Me.ShowDialog(controlToolWindow)

            If ShowProperties = DialogResult.OK Then

                MLProject.EndEdit()


                ' optDatabaseServer has no mapping here, so if none of the four mapped options is
                ' checked, NewStorage keeps the current value. ChangeDataStore then does not run.
                ' It is called only when the chosen storage differs, for example switching from
                ' SingleXML to AccessDatabase.
                Dim NewStorage As enumProjectStorage
                If optAccessDatabase.Checked Then
                    NewStorage = enumProjectStorage.AccessDatabase
                ElseIf optSingleXmlFile.Checked Then
                    NewStorage = enumProjectStorage.SingleXML
                ElseIf optSolutionLevel.Checked Then
                    NewStorage = enumProjectStorage.SolutionLevelXML
                ElseIf optSQLCompact.Checked Then
                    NewStorage = enumProjectStorage.SqlCompactDatabase
                Else
                    NewStorage = MLProject.ProjectStorage
                End If
                If NewStorage <> MLProject.ProjectStorage Then
                    MLProject.ChangeDataStore(NewStorage)
                End If
            Else
                MLProject.CancelEdit()
            End If

        Finally
            MLProject.CancelEdit()

        End Try
    End Function

    ''' <summary>
    ''' Catches any failure while opening help and shows it in frmError, so the exception does not
    ''' leave this handler.
    ''' </summary>
    Private Sub btHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            Dim errForm As New frmError
            Call errForm.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Each caption comes from ml_string by numeric id, with the English text as fallback.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()

        Me.Text = ml_string(387, "Project Properties")
        btCancel.Text = ml_string(43, "Cancel")
        btHelp.Text = ml_string(44, "Help")
        btOk.Text = ml_string(40, "OK")
        lblCentralServer.Text = ml_string(1085, "Central Database")
        lblProjectDatabaseCompact.Text = ml_string(1669, "<project name>_ml.sdf")
        lblProjectDatabaseTitle.Text = ml_string(1092, "How should Multi-Language for Visual Studio store data for your project?")
        lblProjectInfo.Text = ml_string(1088, "Project Information")
        lblTranslationStore.Text = ml_string(1087, "Languages and Translations")
        optAccessDatabase.Text = ml_string(1089, "Access Database")
        optDatabaseServer.Text = ml_string(1084, "Server")
        optSingleXmlFile.Text = ml_string(1090, "Single XML File")
        optSolutionLevel.Text = ml_string(1909, "Solution level")
        optSQLCompact.Text = ml_string(1668, "SQL Server Compact Database")
        tpProjectDatabase.Text = ml_string(1083, "Project Database")
        tpSettings.Text = ml_string(1082, "Settings")
    End Sub

    ''' <summary>
    ''' Unsubscribes so the static LanguageChanged event stops holding and updating a disposed form.
    ''' </summary>
    Private Sub frmProjectProperties_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
