' A modal search dialog that loads the shared SearchInfo settings into its options, combos and
' tabs on Load, and writes the user's choices back into SearchInfo when Search is clicked. The
' results are kept in SearchInfo, not on the form. Captions come from ml_string lookups and are
' refreshed whenever MLRuntime raises LanguageChanged. That handler is attached in the constructor
' and detached when the form is disposed. The Search button stays enabled only while the StringID
' tab is selected or the search text is non-empty.
Imports MultiLang.MLString
Imports MultiLangServices

Friend Class frmSearch

    ''' <summary>
    ''' ml_UpdateControls must follow InitializeComponent, because it writes to controls that the
    ''' designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'update GUI with text in current language
        ml_UpdateControls()

        'set help namespace
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' The shared event keeps a reference to this form, so frmSearch_Disposed removes the same
        ' handler again.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Shows the dialog modally with controlToolWindow as owner; the result is OK when
    ''' btSearch_Click closed it.
    ''' </summary>
    Public Function ShowSearchDialog() As System.Windows.Forms.DialogResult
        Return ShowDialog(controlToolWindow)
    End Function
	Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim idx As Integer
		Dim ml_CultureInfo As MyCultureInfo

        With SearchInfo

            ' The history list is created on first use so that the reverse loop below never reads
            ' Nothing.
            If .SearchHistory Is Nothing Then
                .SearchHistory = New ArrayList
            End If

            chkCaseSensitive.Checked = .CaseSensitive
            ' Forwards maps to the Down option and backwards to Up.
            If .Forwards Then
                optDown.Checked = True
            Else
                optUp.Checked = True
            End If

            chkIgnoreAnd.Checked = .IgnoreAndSigns
            chkSearchHidden.Checked = .SearchHidden

            ' If LanguageMode matches no case, no option is checked. btSearch_Click then matches
            ' no branch, so the stored mode stays as it was. The same holds for SearchMode and
            ' MatchMode below.
            Select Case .LanguageMode
                Case enumSearchLanguages.slAllLanguages
                    optAllLanguages.Checked = True
                Case enumSearchLanguages.slAllLanguagesAndCurrentText
                    optAllLangsAndCurrentText.Checked = True
                Case enumSearchLanguages.slCurrentText
                    optCurrentText.Checked = True
                Case enumSearchLanguages.slSelectedLanguage
                    optSelectedLanguage.Checked = True
            End Select

            Select Case .SearchMode
                Case enumSearchMode.smControls
                    optControls.Checked = True
                Case enumSearchMode.smSourceCode
                    optSourceCode.Checked = True
                Case enumSearchMode.smAdditionalResources
                    optAdditionalResources.Checked = True
                Case enumSearchMode.smAll
                    optBoth.Checked = True
            End Select

            Select Case .MatchMode
                Case enumMatchMode.FullString
                    optWholeString.Checked = True
                Case enumMatchMode.PartialString
                    optPartialString.Checked = True
                Case enumMatchMode.StartsWith
                    optStartOfString.Checked = True
            End Select

            'Enabling disabling radiobuttons is done here because
            'the control initially is always disabled
            optAdditionalResources.Enabled = True

            ' ------------------
            ' Fill language combo
            ' ------------------
            cboLanguages.Items.Clear()

            For Each ml_CultureInfo In ActiveLanguages
                cboLanguages.Items.Add(ml_CultureInfo)
                ' Languages are matched by culture name, so a stored tag of "de-DE" selects the
                ' entry whose CultureInfo.Name is "de-DE".
                If ml_CultureInfo.CultureInfo.Name = .SearchLangIetfTag Then
                    cboLanguages.SelectedItem = ml_CultureInfo
                End If
            Next ml_CultureInfo

            ' When no stored tag matches, the first language is selected; an empty list leaves the
            ' index at -1.
            If cboLanguages.SelectedIndex = -1 Then
                If cboLanguages.Items.Count > 0 Then
                    cboLanguages.SelectedIndex = 0
                End If
            End If

            cboSearchText.Items.Clear()

            'add the HistoryList already here
            For idx = .SearchHistory.Count - 1 To 0 Step -1
                cboSearchText.Items.Add(.SearchHistory(idx))
            Next idx

            ' Clearing the selection keeps the text box from showing a history entry, which
            ' affects whether Search starts enabled.
            cboSearchText.SelectedItem = Nothing

            ' NumericUpDown rejects values outside its Minimum and Maximum, so SearchStringID has
            ' to lie within that range.
            nudStringID.Value = .SearchStringID

            If .SearchForWhat = enumSearchForWhat.Text Then
                tcSearchMode.SelectedTab = tbSearchText
            Else
                tcSearchMode.SelectedTab = tbSearchID
            End If

        End With

        ' Runs after the tab is chosen, because the enabled state depends on which tab is
        ' selected.
        EnableDisableSearchButton()

        'set focus to text combo
        cboSearchText.Select()
    End Sub
    Private Sub btSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSearch.Click
        Dim Lang As MyCultureInfo

        With SearchInfo
            'Whatever gets selected we want to save the direction
            .Forwards = optDown.Checked

            ' Where-to-search is saved for both tabs, like the direction.
            If optControls.Checked Then
                .SearchMode = enumSearchMode.smControls
            ElseIf optSourceCode.Checked Then
                .SearchMode = enumSearchMode.smSourceCode
            ElseIf optAdditionalResources.Checked Then
                .SearchMode = enumSearchMode.smAdditionalResources
            ElseIf optBoth.Checked Then
                .SearchMode = enumSearchMode.smAll
            End If

            ' The text options are stored only from the text tab; searching by ID leaves them at
            ' their earlier values.
            If (tcSearchMode.SelectedTab Is tbSearchText) Then
                .SearchForWhat = enumSearchForWhat.Text
                .CaseSensitive = chkCaseSensitive.Checked
                .IgnoreAndSigns = chkIgnoreAnd.Checked
                .SearchHidden = chkSearchHidden.Checked

                If optAllLanguages.Checked Then
                    .LanguageMode = enumSearchLanguages.slAllLanguages
                ElseIf optAllLangsAndCurrentText.Checked Then
                    .LanguageMode = enumSearchLanguages.slAllLanguagesAndCurrentText
                ElseIf optCurrentText.Checked Then
                    .LanguageMode = enumSearchLanguages.slCurrentText
                ElseIf optSelectedLanguage.Checked Then
                    .LanguageMode = enumSearchLanguages.slSelectedLanguage
                    ' Reads the combo only in this branch, so the language tag changes only when
                    ' Selected Language is chosen.
                    Lang = CType(cboLanguages.SelectedItem, MyCultureInfo)
                    .SearchLangIetfTag = Lang.CultureInfo.Name
                End If

                If optWholeString.Checked Then
                    .MatchMode = enumMatchMode.FullString
                ElseIf optPartialString.Checked Then
                    .MatchMode = enumMatchMode.PartialString
                ElseIf optStartOfString.Checked Then
                    .MatchMode = enumMatchMode.StartsWith
                End If

                .SetSearchText(cboSearchText.Text)
            Else
                ' The ID branch sets Valid itself; the text branch does not set it here.
                .SearchForWhat = enumSearchForWhat.StringID
                .SearchStringID = CInt(nudStringID.Value)
                .Valid = True
            End If

        End With

        ' This OK value is what ShowSearchDialog returns to its caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub
    Private Sub cboSearchText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSearchText.TextChanged
        EnableDisableSearchButton()
    End Sub
	Private Sub tcSearchMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcSearchMode.SelectedIndexChanged
		EnableDisableSearchButton()
	End Sub
	''' <summary>
	''' Called on load, on every text change and on every tab switch, so the button always reflects
	''' the current tab and text.
	''' </summary>
	Private Sub EnableDisableSearchButton()
		If tcSearchMode.SelectedTab Is tbSearchText Then
			btSearch.Enabled = cboSearchText.Text.Length > 0
		Else
			btSearch.Enabled = True
		End If

    End Sub

    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            ' Uses the form's help keyword from HelpProvider1. Any exception is shown in an error
            ' dialog instead of leaving the click handler.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Serves both as the initial caption setup and as the LanguageChanged handler. Each ml_string
    ''' call takes a string ID and fallback text, and captions that share ID 169 show the same word.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(169, "Search")
        btCancel.Text = ml_string(43, "Cancel")
        btHelp.Text = ml_string(44, "Help")
        btSearch.Text = ml_string(169, "Search")
        chkCaseSensitive.Text = ml_string(183, "Case Sensitive")
        ' The doubled ampersand displays one literal "&", because a single one would mark a
        ' mnemonic key.
        chkIgnoreAnd.Text = ml_string(185, "Ignore && character")
        chkSearchHidden.Text = ml_string(184, "also search in hidden strings")
        frameDirection.Text = ml_string(175, "Search Direction")
        frameLanguage.Text = ml_string(178, "Language to search")
        frameMatchMode.Text = ml_string(3850, "Match")
        frameWhere.Text = ml_string(171, "Where to search")
        lblSearchDialog.Text = ml_string(169, "Search")
        lblSearchFor.Text = ml_string(170, "Search for ...")
        lblSearchForStringID.Text = ml_string(3861, "Search for StringID ...")
        optAdditionalResources.Text = ml_string(1334, "in additional resources")
        optAllLangsAndCurrentText.Text = ml_string(180, "All languages and current text")
        optAllLanguages.Text = ml_string(84, "All Languages")
        optBoth.Text = ml_string(172, "in All")
        optControls.Text = ml_string(174, "in Controls")
        optCurrentText.Text = ml_string(182, "Current text in project")
        optDown.Text = ml_string(177, "Down")
        optPartialString.Text = ml_string(3848, "Part of string")
        optSelectedLanguage.Text = ml_string(81, "Selected Language")
        optSourceCode.Text = ml_string(173, "in Source Code")
        optStartOfString.Text = ml_string(3847, "Start of string")
        optUp.Text = ml_string(176, "Up")
        optWholeString.Text = ml_string(3849, "Full string")
        tbSearchID.Text = ml_string(3863, "Search for StringID")
        tbSearchText.Text = ml_string(3862, "Search for Text")
    End Sub

    Private Sub frmSearch_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Must name the same method as the AddHandler call, otherwise the event would keep calling
        ' into a disposed form.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
