''' <summary>
''' Dialog for replacing one language of the active projects with another. ChangeLanguage shows the
''' form modally with the current language preselected. On OK with a different tag, it finds every
''' active project that has the old language but not the new one. In each such project it adds the
''' new language, moves the translations over, drops the old one and updates the project's language
''' list and original language. Captions come from ml_UpdateControls, which runs at construction and
''' on every runtime LanguageChanged event until the form is disposed.
''' </summary>
Friend Class frmChangeLanguage
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Must follow InitializeComponent, because the captions are written into controls it
		' creates.
		ml_UpdateControls()

		HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The shared event keeps a reference to this form; the Disposed handler below removes it
        ' so a disposed form is never updated.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub
    Public Function ChangeLanguage(ByVal mci As MyCultureInfo, ByRef ciNew As MyCultureInfo) As DialogResult
        ' Cleared first so that a caller whose dialog is cancelled gets Nothing back.
        ciNew = Nothing
        Me.lblChangeLangName.Text = mci.CultureInfo.DisplayName
        LangList.SelectedIetfTag = mci.CultureInfo.Name
        Dim result As DialogResult = Me.ShowDialog(controlToolWindow)
        If result = DialogResult.OK Then
            ciNew = LangList.SelectedMyCulture
            Dim IetfTagNew As String = ciNew.CultureInfo.Name
            Dim IetfTagOld As String = mci.CultureInfo.Name
            ' When the same language is picked again, ciNew is still returned but no project is
            ' touched.
            If IetfTagNew <> IetfTagOld Then

                Dim Targets As New List(Of clsProject)
                Dim NoTargets As New List(Of clsProject)
                'check in which project we can transfer
                For Each proj As clsProject In ActiveProjects
                    ' Projects lacking the old language go into neither list. Those already
                    ' holding the new one cannot receive it and are only reported.
                    If proj.TranslationStore.GetLanguage(IetfTagOld) IsNot Nothing Then
                        If proj.TranslationStore.GetLanguage(IetfTagNew) IsNot Nothing Then
                            NoTargets.Add(proj)
                        Else
                            Targets.Add(proj)
                        End If
                    End If
                Next
                ' The prompt appears only for a mixed set. If every project already has the new
                ' language, Targets stays empty and nothing changes, without a message.
                If NoTargets.Count > 0 AndAlso Targets.Count > 0 Then
                    Dim sb As New System.Text.StringBuilder
                    sb.AppendLine(MLString.ml_string(1552, "The selected language is already used in the following projects:"))
                    For Each proj As clsProject In NoTargets
                        sb.AppendLine(proj.Project.Name)
                    Next
                    sb.AppendLine()
                    sb.AppendLine(MLString.ml_string(1553, "The change will only apply to the following projects:"))
                    For Each proj As clsProject In Targets
                        sb.AppendLine(proj.Project.Name)
                    Next
                    Dim Answer As DialogResult = clsMessage.ShowMessage(sb.ToString, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    ' Clearing Targets is how Cancel aborts the whole change.
                    If Answer <> DialogResult.OK Then Targets.Clear()
                End If
                If Targets.Count > 0 Then
                    ' Culture-level setup runs once, before any project is modified.
                    ciNew.AddSpecificAndNeutralToGDB()
                    ciNew.InitMicrosoftTranslatorSupport()
                    ciNew.InitGoogleTranslatorSupport()
                    For Each proj As clsProject In Targets
                        'add language
                        Dim LangID As Integer = ciNew.GetOrCreateIDForNewLangInProj(proj.TranslationStore)

                        Dim Caption As String = ciNew.CultureInfo.DisplayName
                        Dim OldLang As ILanguage = proj.TranslationStore.GetLanguage(IetfTagOld)
                        ' Reusing the old column number keeps the new language where the old one
                        ' was.
                        Dim newLang As ILanguage = proj.TranslationStore.AddLanguage(IetfTagNew, LangID, Caption, OldLang.ColumnNumber)
                        ' Transfer must run before RemoveLanguage, or the old translations would
                        ' be gone.
                        proj.TranslationStore.Transfer(newLang, OldLang)
                        proj.TranslationStore.RemoveLanguage(OldLang)
                        'update project properties
                        proj.Languages.RemoveByIetfTag(IetfTagOld)
                        proj.Languages.Add(ciNew)
                        'update original language case
                        If proj.IsOriginalLanguage(mci) Then
                            proj.ChangeOriginalLanguage(ciNew.IetfTag)
                        End If
                    Next

                End If
            End If

        End If

        Return result
    End Function

	Private Sub LangList_DoubleClick(ByVal sender As ctlLanguageList2, ByVal e As System.EventArgs) Handles LangList.DoubleClick
		' A double-click accepts the selection like the OK button, which ChangeLanguage then
		' treats as OK.
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
		Try
			Help.ShowHelp(Me, AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))
		Catch ex As Exception
			Dim f As New frmError
			f.ShowError(ex, "Unhandled error")
		End Try
	End Sub


    Protected Overridable Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(73, "Change Language")
        btCancel.Text = MLString.ml_string(43, "Cancel")
        btHelp.Text = MLString.ml_string(44, "Help")
        btOk.Text = MLString.ml_string(40, "OK")
        Label1.Text = MLString.ml_string(74, "Change the language identification of")
    End Sub

    Private Sub frmChangeLanguage_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
