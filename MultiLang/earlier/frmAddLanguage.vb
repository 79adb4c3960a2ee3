' Dialog that lets the user pick a language to add to the active projects, and choose whether
' translations come from the global database or the two machine translators. A caller invokes
' AddLanguage, which seeds the checkboxes and shows the form modally. Only when OK was accepted
' does it write the choices back through its ByRef arguments. Selecting a culture decides which
' translator checkboxes are enabled, and OK or a double-click is accepted only if some active
' project still lacks that language. Captions are localized at construction and again on every
' runtime language change.
Imports MultiLang.clsEnums

Friend Class frmAddLanguage
    ''' <summary>
    ''' Reset to Cancel by each AddLanguage call and set to OK only in btOk_Click, so closing the
    ''' window any other way reports Cancel.
    ''' </summary>
    Private Response As DialogResult
    ''' <summary>
    ''' Filled by btOk_Click and handed to the caller only when Response is OK.
    ''' </summary>
    Private mciNew As MyCultureInfo

    Public Sub New()
        InitializeComponent()

        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' The handler is a method of this form on a shared event, so it is removed again in
        ' frmAddLanguage_Disposed.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Public Function AddLanguage(ByRef mciNewLanguage As MyCultureInfo, ByRef UseGlobalDatabase As Boolean, ByRef UseMicrosoftTranslator As Boolean, ByRef UseGoogleTranslator As Boolean) As DialogResult
        Response = DialogResult.Cancel
        cbGlobalDatabase.Checked = UseGlobalDatabase
        ' When the add-in setting turns a translator off, its box starts unchecked whatever the
        ' caller passed in.
        cbMicrosoftTranslator.Checked = If(AddInSettings.UseMicrosoftTranslator = False, False, UseMicrosoftTranslator)
        cbGoogleTranslator.Checked = If(AddInSettings.UseGoogleTranslator = False, False, UseGoogleTranslator)

        ShowDialog(controlToolWindow)
        If Response = DialogResult.OK Then
            mciNewLanguage = mciNew
            UseGlobalDatabase = cbGlobalDatabase.Checked
            ' Enabled is tested because a disabled box can still carry its initial check. For
            ' example, the caller passes True but no remaining project can use Microsoft
            ' Translator, so the box is disabled and False is returned.
            UseMicrosoftTranslator = cbMicrosoftTranslator.Checked AndAlso cbMicrosoftTranslator.Enabled
            UseGoogleTranslator = cbGoogleTranslator.Checked AndAlso cbGoogleTranslator.Enabled
        End If
        Return Response
    End Function

    Private Sub btOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOk.Click
        Dim ProjectsWithoutLanguage As Integer = 0   'Counter for projects without the selected language - we need this for the case
        'that the target language is already present in some projects (see below)
        mciNew = LangList.SelectedMyCulture
        ' With no culture selected the click does nothing and the dialog stays open.
        If mciNew IsNot Nothing Then
            For Each p As clsProject In ActiveProjects
                ' With 3 active projects, 2 of which already have the tag, the count is 1 and the
                ' dialog is accepted.
                If Not p.Languages.ExistsByIetfTag(mciNew.CultureInfo.Name) Then ProjectsWithoutLanguage += 1
            Next

            If ProjectsWithoutLanguage > 0 Then
                Response = DialogResult.OK
                Me.Close()
            Else
                ' With no active projects the count is also 0, and the "all projects" wording is
                ' shown.
                If ActiveProjects.Count = 1 Then
                    clsMessage.ShowMessage(String.Format(ml_string(1663, "{0} is already present in the project"), mciNew.CultureInfo.DisplayName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    clsMessage.ShowMessage(String.Format(ml_string(1662, "{0} is already present in all projects"), mciNew.CultureInfo.DisplayName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End If
        End If
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancel.Click
        Response = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LangList_CultureChanged(ByVal sender As ctlLanguageList2, ByVal e As EventArgs) Handles LangList.CultureChanged
        Try
            Dim newMycult As MyCultureInfo = sender.SelectedMyCulture

            ' The support flags are initialised here before the checks below read them.
            newMycult.InitMicrosoftTranslatorSupport()
            newMycult.InitGoogleTranslatorSupport()

            Dim microsoftTranslatorEnabled As Boolean = False
            Dim googleTranslatorEnabled As Boolean = False

            'Check whether the Microsoft Translator option is available
            If newMycult.MicrosoftTranslatorSupport AndAlso MTStatus = enumMtStatus.mtAvailable AndAlso AddInSettings.UseMicrosoftTranslator Then
                'The Microsoft Translator is available...
                '...for at least one project without language <langId> and with an original language which is Microsoft Translator enabled
                For Each proj As clsProject In ActiveProjects
                    ' Projects that already have the language are skipped, and the project's
                    ' original language must itself support the translator.
                    If Not proj.Languages.ExistsByIetfTag(newMycult.IetfTag) Then
                        If proj.OriginalLanguage IsNot Nothing AndAlso proj.OriginalLanguage.MicrosoftTranslatorSupport Then
                            microsoftTranslatorEnabled = True
                            Exit For
                        End If
                    End If
                Next
            End If

            'Check whether the Google Translator option is available
            If newMycult.GoogleTranslatorSupport AndAlso AddInSettings.UseGoogleTranslator Then
                'The Google Translator is generally available (no activation by the user required!)...
                '...for at least one project without language <langId> and with an original language which is Google Translator enabled
                For Each proj As clsProject In ActiveProjects
                    If Not proj.Languages.ExistsByIetfTag(newMycult.IetfTag) Then
                        If proj.OriginalLanguage IsNot Nothing AndAlso proj.OriginalLanguage.GoogleTranslatorSupport Then
                            googleTranslatorEnabled = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Only Enabled changes here, so a checked box keeps its check. AddLanguage filters it
            ' out on return.
            cbMicrosoftTranslator.Enabled = microsoftTranslatorEnabled
            cbGoogleTranslator.Enabled = googleTranslatorEnabled

        Catch ex As Exception
            ' Errors from the selection handler are shown in the error form instead of escaping
            ' the event.
            Using frm As New frmError
                frm.ShowError(ex, "Unhandled error")
            End Using
        End Try
    End Sub

    Private Sub LangList_DoubleClick(ByVal sender As ctlLanguageList2, ByVal e As EventArgs) Handles LangList.DoubleClick
        ' A double-click runs the same validation as the OK button, including the already-present
        ' messages.
        btOk_Click(sender, e)
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            ' Opens the help file at the keyword that HelpProvider1 holds for this form.
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))

        Catch ex As Exception
            Using frm As New frmError
                frm.ShowError(ex, "Unhandled error")
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Runs once from the constructor and again on every LanguageChanged event. Each text falls
    ''' back to its given default when ml_string has no entry.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'Update the controls with the current language
        Me.Text = ml_string(42, "Add Language")
        btCancel.Text = ml_string(43, "Cancel")
        btHelp.Text = ml_string(44, "Help")
        btOk.Text = ml_string(40, "OK")
        cbGlobalDatabase.Text = ml_string(1257, "Get translations from global database")
        cbGoogleTranslator.Text = ml_string(1344, "Get translations from Google Translator")
        cbMicrosoftTranslator.Text = ml_string(1258, "Get translations from Microsoft Translator")
        lblNewLanguage.Text = ml_string(45, "Select the new language")
    End Sub

    Private Sub frmAddLanguage_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Unhooks the shared event, so a disposed form no longer receives language changes.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
