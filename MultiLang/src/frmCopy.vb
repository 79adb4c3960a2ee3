' Lets the user choose where texts are copied from and to, and the scope of the copy. Choices
' start from the shared CopyInfo settings and are written back to them only when the dialog closes
' with OK. ShowCopyDialog fills both language lists from the project and restores the radio
' buttons and languages from CopyInfo, or forces current-to-selected when a language is passed in.
' It then enables options according to whether a single string and a component are available, and
' shows the form modally. The event handlers keep the combo boxes, the scope (2) options and the
' preview label in step with the user's choices. Captions are localised by ml_UpdateControls,
' which runs again on every runtime language change until the form is disposed.
Option Strict Off
Option Explicit On

Imports MultiLangUI
Imports MultiLangCodeParser.FileList

Friend Class frmCopy
    Inherits System.Windows.Forms.Form
    '-----------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Runs after InitializeComponent because it sets the Text of controls created there.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' A handler on a shared event keeps this form reachable, so frmCopy_Disposed removes it
        ' again.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    '------------------------------------------------------------------------------
    Private mMLProject As MultiLangProject.ProjectInfoEx
    ''' <summary>
    ''' Maps a culture name (CultureInfo.Name) to that language's translation of the string being
    ''' copied. It is Nothing when no single string is given (StringID -1), and the preview then
    ''' always falls back to mCurrentText.
    ''' </summary>
    Private TranslationForID As Dictionary(Of String, MultiLangProjectDatabase.ITranslation)
    ''' <summary>
    ''' Preview text used when the source is the current text, or when the chosen language has no
    ''' translation.
    ''' </summary>
    Private mCurrentText As String
    '------------------------------------------------------------------------------
    Public Function ShowCopyDialog(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal SelectedLang As MyCultureInfo, ByVal CurrentText As String, ByVal StringID As Integer, ByVal cf As clsFile) As System.Windows.Forms.DialogResult
        Me.mMLProject = MLProject
        mCurrentText = CurrentText
        If StringID <> -1 Then
            TranslationForID = mMLProject.TranslationStore.TranslationsMapForID(StringID)
        Else
            TranslationForID = Nothing
        End If
        ' Shared display mode for MyCultureInfo. It is set before the items are added so both
        ' lists show names in that mode, and it stays set after the dialog closes.
        MyCultureInfo.mNameMode = MyCultureInfo.enumCultureName.cnSystem
        Dim lng As MyCultureInfo
        With Me.cbFromLanguage.Items
            .Clear()
            For Each lng In mMLProject.Languages()
                .Add(lng)
            Next
        End With
        With cbToLanguage.Items
            .Clear()
            For Each lng In mMLProject.Languages()
                .Add(lng)
            Next
        End With
        ' With no language passed in, the previous choices are restored. Source values that have
        ' no button of their own (ctCopyToPreview, ctAllLanguages) fall back to the current-text
        ' button, and likewise ctResources and ctCopyToPreview map to rbToCurrent on the
        ' destination side.
        If SelectedLang Is Nothing Then
            Select Case CopyInfo.SourceSelect
            Case enumCopySelect.ctCurrentText, enumCopySelect.ctCopyToPreview, enumCopySelect.ctAllLanguages
                rbFromCurrent.Checked = True
            Case enumCopySelect.ctSelectedLang
                ' Checking this fires rbFromSelected_CheckedChanged before a language is selected,
                ' so the preview first shows mCurrentText. Setting SelectedItem below then raises
                ' SelectedIndexChanged, which replaces it with the stored language's translation.
                rbFromSelected.Checked = True
            Case enumCopySelect.ctResources
                rbFromResources.Checked = True
            End Select
            If CopyInfo.SourceLang Is Nothing Then
                cbFromLanguage.SelectedIndex = 0
            Else
                Try
                    ' If the stored language is not among the project's languages, the index stays
                    ' -1 or an exception is raised; both cases fall back to the first language.
                    cbFromLanguage.SelectedItem = CopyInfo.SourceLang
                    If cbFromLanguage.SelectedIndex = -1 Then cbFromLanguage.SelectedIndex = 0
                Catch
                    cbFromLanguage.SelectedIndex = 0
                End Try
            End If
            Select Case CopyInfo.DestSelect
            Case enumCopySelect.ctCurrentText, enumCopySelect.ctResources, enumCopySelect.ctCopyToPreview
                rbToCurrent.Checked = True
            Case enumCopySelect.ctSelectedLang
                rbToSelected.Checked = True
            Case enumCopySelect.ctAllLanguages
                rbToAll.Checked = True
            End Select
            If CopyInfo.DestLang Is Nothing Then
                cbToLanguage.SelectedIndex = 0
            Else
                Try
                    cbToLanguage.SelectedItem = CopyInfo.DestLang
                    If cbToLanguage.SelectedIndex = -1 Then cbToLanguage.SelectedIndex = 0
                Catch
                    cbToLanguage.SelectedIndex = 0
                End Try
            End If
        Else
            ' A language passed by the caller overrides the stored source and destination: current
            ' texts are copied into that language, and both lists point at it.
            rbFromCurrent.Checked = True
            rbToSelected.Checked = True
            ' This raises cbFromLanguage_SelectedIndexChanged, which may put the translation into
            ' the preview even though the current-text source is checked. The check at 115 puts
            ' the current text back.
            cbFromLanguage.SelectedItem = SelectedLang
            cbToLanguage.SelectedItem = SelectedLang
        End If
        Select Case CopyInfo.Scope1
        Case enumCopyScope.csSingleText
            ' Single-text scope is only restored when a string is actually given; otherwise the
            ' component scope is used instead.
            If StringID <> -1 Then
                rbScopeSingle.Checked = True
            Else
                rbScopeComponent.Checked = True
            End If
        Case enumCopyScope.csComponent
            rbScopeComponent.Checked = True
        Case enumCopyScope.csProject
            rbScopeProject.Checked = True
        End Select
        Select Case CopyInfo.Scope2
        Case enumSearchMode.smControls
            rbControls.Checked = True
        Case enumSearchMode.smSourceCode
            rbSourceCode.Checked = True
        Case enumSearchMode.smAdditionalResources
            rbAdditionalResources.Checked = True
        Case enumSearchMode.smAll
            rbAll.Checked = True
        End Select
        rbAdditionalResources.Enabled = True
        If rbFromCurrent.Checked Then lblSelectedText.Text = CurrentText
        If cf Is Nothing Then
            lblComponent.Text = ""
        Else
            lblComponent.Text = cf.InternalName
        End If
        ' Each combo box is usable only while its "selected language" button is checked.
        ' Single-text scope needs a valid StringID, and component scope needs a file.
        cbFromLanguage.Enabled = rbFromSelected.Checked
        cbToLanguage.Enabled = rbToSelected.Checked
        rbScopeSingle.Enabled = (StringID <> -1)
        rbScopeComponent.Enabled = Not cf Is Nothing
        ' The scope (2) choices are disabled while single-text scope is checked.
        ' rbScopeSingle_CheckedChanged applies the same rule when the user changes the scope.
        gbMode.Enabled = Not rbScopeSingle.Checked
        rbControls.Enabled = Not rbScopeSingle.Checked
        rbSourceCode.Enabled = Not rbScopeSingle.Checked
        rbAll.Enabled = Not rbScopeSingle.Checked
        ' Modal call; the code below runs only after the dialog closes.
        ShowCopyDialog = Me.ShowDialog(controlToolWindow)
        ' Only OK writes the choices back, so Cancel leaves CopyInfo exactly as it was. SourceLang
        ' and DestLang are updated only when their "selected language" button is checked, so
        ' otherwise the earlier language is kept for the next call.
        If ShowCopyDialog = System.Windows.Forms.DialogResult.OK Then
            With CopyInfo
                If rbFromCurrent.Checked Then
                    .SourceSelect = enumCopySelect.ctCurrentText
                ElseIf rbFromSelected.Checked Then
                    .SourceSelect = enumCopySelect.ctSelectedLang
                    .SourceLang = CType(cbFromLanguage.SelectedItem, MyCultureInfo)
                ElseIf rbFromResources.Checked Then
                    .SourceSelect = enumCopySelect.ctResources
                End If
                If rbToCurrent.Checked Then
                    .DestSelect = enumCopySelect.ctCurrentText
                ElseIf rbToAll.Checked Then
                    .DestSelect = enumCopySelect.ctAllLanguages
                ElseIf rbToSelected.Checked Then
                    .DestSelect = enumCopySelect.ctSelectedLang
                    .DestLang = CType(cbToLanguage.SelectedItem, MyCultureInfo)
                End If
                If rbScopeSingle.Checked Then
                    .Scope1 = enumCopyScope.csSingleText
                ElseIf rbScopeComponent.Checked Then
                    .Scope1 = enumCopyScope.csComponent
                ElseIf rbScopeProject.Checked Then
                    .Scope1 = enumCopyScope.csProject
                End If
                If rbControls.Checked Then
                    .Scope2 = enumSearchMode.smControls
                ElseIf rbSourceCode.Checked Then
                    .Scope2 = enumSearchMode.smSourceCode
                ElseIf rbAdditionalResources.Checked Then
                    .Scope2 = enumSearchMode.smAdditionalResources
                ElseIf rbAll.Checked Then
                    .Scope2 = enumSearchMode.smAll
                End If
            End With
        End If
    End Function

    Private Sub rbScopeSingle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbScopeSingle.CheckedChanged
        gbMode.Enabled = Not rbScopeSingle.Checked
        rbControls.Enabled = Not rbScopeSingle.Checked
        rbSourceCode.Enabled = Not rbScopeSingle.Checked
        rbAll.Enabled = Not rbScopeSingle.Checked
    End Sub

    Private Sub rbFromSelected_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFromSelected.CheckedChanged
        cbFromLanguage.Enabled = rbFromSelected.Checked
        ' Switching to the selected-language source refreshes the preview for whatever language
        ' the combo currently shows.
        If rbFromSelected.Checked Then cbFromLanguage_SelectedIndexChanged(sender, e)
        '-----------------------------------------------------------------
    End Sub
    Private Sub rbToSelected_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbToSelected.CheckedChanged
        cbToLanguage.Enabled = rbToSelected.Checked
        '-----------------------------------------------------------------
    End Sub
    Private Sub cbFromLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFromLanguage.SelectedIndexChanged
        ' Example: if the chosen language's CultureInfo.Name is "fr-FR" and the map has that key,
        ' the preview shows that translation's Text. With no such key, no selection, or no map, it
        ' shows mCurrentText. This runs on every index change, including ones set in code while
        ' another source is checked.
        If cbFromLanguage.SelectedItem Is Nothing OrElse TranslationForID Is Nothing Then
            lblSelectedText.Text = mCurrentText
        Else
            Dim lng As String = CType(cbFromLanguage.SelectedItem, MyCultureInfo).CultureInfo.Name
            If TranslationForID.ContainsKey(lng) Then
                lblSelectedText.Text = TranslationForID(lng).Text
            Else
                lblSelectedText.Text = mCurrentText
            End If
        End If
    End Sub
    Private Sub rbFromCurrent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFromCurrent.CheckedChanged
        If rbFromCurrent.Checked Then lblSelectedText.Text = mCurrentText
    End Sub
    Private Sub rbFromResources_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFromResources.CheckedChanged
        ' Resources have no text to preview, so the label is cleared.
        If rbFromResources.Checked Then lblSelectedText.Text = ""
    End Sub

    Private Sub btHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            ' Errors from opening help are shown in the error dialog instead of escaping from the
            ' click handler.
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub
    '-----------------------------------------------------------------
    Protected Overridable Sub ml_UpdateControls()
        ' Each caption is looked up through ml_string with the English text as fallback. Controls
        ' that share a caption use identical calls, and all captions are set again whenever the
        ' runtime language changes.
        Me.Text = ml_string(78, "Copy Texts")
        Me.btCancel.Text = ml_string(43, "Cancel")
        Me.btCopy.Text = ml_string(92, "Copy")
        Me.btHelp.Text = ml_string(44, "Help")
        Me.gbFrom.Text = ml_string(79, "From")
        Me.gbMode.Text = ml_string(89, "Scope (2)")
        Me.gbScope.Text = ml_string(85, "Scope (1)")
        Me.gbTo.Text = ml_string(83, "To")
        Me.Label1.Text = ml_string(78, "Copy Texts")
        Me.rbAdditionalResources.Text = ml_string(1335, "Additional resources")
        Me.rbAll.Text = ml_string(123, "All")
        Me.rbControls.Text = ml_string(25, "Controls")
        Me.rbFromCurrent.Text = ml_string(82, "Current texts in the project")
        Me.rbFromResources.Text = ml_string(80, "Resources")
        Me.rbFromSelected.Text = ml_string(81, "Selected Language")
        Me.rbScopeComponent.Text = ml_string(86, "Selected component")
        Me.rbScopeProject.Text = ml_string(87, "Complete project")
        Me.rbScopeSingle.Text = ml_string(88, "Selected text only")
        Me.rbSourceCode.Text = ml_string(27, "Source Code")
        Me.rbToAll.Text = ml_string(84, "All Languages")
        Me.rbToCurrent.Text = ml_string(82, "Current texts in the project")
        Me.rbToSelected.Text = ml_string(81, "Selected Language")
        '------------------------------------------------------------------------
    End Sub

    Private Sub frmCopy_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Uses the same method as the AddHandler in New, so the subscription made there is the one
        ' removed.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
        '-------------------------------------------------------------------------
    End Sub

End Class
