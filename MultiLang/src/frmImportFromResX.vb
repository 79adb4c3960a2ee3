' Shows a modal dialog where the user ticks which resource cultures (languages) and which
' designer-backed forms or controls to import from ResX files. ImportResxAsync must run first: it
' sets mMLProject and mResourceCultures, binds both grids, seeds both counts and shows the form.
' The All, None and Invert buttons and grid cell edits change the Selected flags on the bound
' items, refresh the grid and recount. Import stays enabled while either count is above zero.
' Control captions are reapplied whenever the runtime language changes.
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices

Partial Friend Class frmImportFromResX

	Public Sub New()
		MyBase.New()


		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The shared event holds a delegate to this form, so it is detached in the Disposed
        ' handler; without that, the form would stay reachable and keep being relabelled after it
        ' closes.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
        
	End Sub

    Private mMLProject As ProjectInfoEx
	Private mResourceCultures As clsResourceCultures
	''' <summary>
	''' Both counts are cached so that a change on either side can re-evaluate the Import button
	''' without recounting the other list.
	''' </summary>
	Private mCompCount, mLangCount As Integer

    Private Sub btLangAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            If mResourceCultures IsNot Nothing Then
                For Each lang As MyCultureInfo In mResourceCultures
                    lang.Selected = Not lang.Selected
                Next
                ' The flags were changed on the bound objects rather than through the grid, so the
                ' grid is redrawn to show the new checkbox states.
                dgvLanguages.Refresh()
                CountLanguagesAndEnableImport()
            End If
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    ''' <summary>
    ''' When no cultures are loaded, nothing is counted and the Import button keeps its current
    ''' state.
    ''' </summary>
    Private Sub CountLanguagesAndEnableImport()
        If mResourceCultures IsNot Nothing Then
            mLangCount = 0
            For Each res As MyCultureInfo In mResourceCultures
                If res.Selected Then
                    mLangCount += 1
                End If
            Next
            ' Example: with 0 languages and 2 components ticked, 0 + 2 > 0, so Import is enabled;
            ' it is disabled only when both counts are 0.
            btImport.Enabled = ((mCompCount + mLangCount) > 0)
        End If
    End Sub
    Private Sub SelectDeselectAllLanguages(ByVal Value As Boolean)
        Try
            If mResourceCultures IsNot Nothing Then
                For Each lang As MyCultureInfo In mResourceCultures
                    lang.Selected = Value
                Next
                dgvLanguages.Refresh()
                CountLanguagesAndEnableImport()
            End If
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    Private Sub CountComponentsAndEnableImport()
        ' This uses the collection's selected-count property instead of a counting loop. Like the
        ' other component handlers, it needs mMLProject to be set by ImportResxAsync.
        mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount
        btImport.Enabled = ((mCompCount + mLangCount) > 0)
    End Sub
    Private Sub SelectDeselectAllComponents(ByVal Value As Boolean)
        Try
            For Each comp As clsFormOrControl In mMLProject.FormsAndControls.WithDesigner
                comp.Selected = Value
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableImport()
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btCompInvert_Click(sender As Object, e As EventArgs) Handles btCompInvert.Click
        Try
            For Each comp As clsFormOrControl In mMLProject.FormsAndControls.WithDesigner
                comp.Selected = Not comp.Selected
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableImport()
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    Private Sub btCompAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompAll.Click
        SelectDeselectAllComponents(True)
    End Sub

    Private Sub btCompNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompNone.Click
        SelectDeselectAllComponents(False)
    End Sub
    Private Sub dgvLanguages_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        ' A RowIndex of -1 means the header row, which holds no item, so no recount is done.
        If (e.RowIndex >= 0) Then
            CountLanguagesAndEnableImport()
        End If
    End Sub

    Private Sub dgvComponents_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvComponents.CellValueChanged
        If (e.RowIndex >= 0) Then
            CountComponentsAndEnableImport()
        End If
    End Sub

    ''' <summary>
    ''' Runs once from the constructor and again on each runtime language change. Each ml_string
    ''' call takes a numeric id and the fallback text.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'Do not modify this Sub.
        'This code is automatically generated by MultiLang Examination project.
        Me.Text = ml_string(127, "Import from ResX files")
        btCancel.Text = ml_string(43, "Cancel")
        btCompAll.Text = ml_string(123, "All")
        btCompInvert.Text = ml_string(125, "Invert")
        btCompNone.Text = ml_string(124, "None")
        btHelp.Text = ml_string(44, "Help")
        btImport.Text = ml_string(109, "Import")
        btLangAll.Text = ml_string(123, "All")
        btLangInvert.Text = ml_string(125, "Invert")
        btLangNone.Text = ml_string(124, "None")
        colComponentName.HeaderText = ml_string(396, "Language")
        colVisibleName.HeaderText = ml_string(396, "Language")
        groupComponents.Text = ml_string(498, "Select Components")
        groupLanguages.Text = ml_string(115, "Select Languages")
        Label1.Text = ml_string(127, "Import from ResX files")
    End Sub

    Private Sub frmImportFromResX_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Public Async Function ImportResxAsync(MLProject As ProjectInfoEx, SelectedLanguages As Ref(Of MyCultureInfoCollection)) As Task(Of DialogResult)
        mMLProject = MLProject
        ' Cultures are gathered from the project's items. Each item starts ticked (156) so that
        ' setting mLangCount to the full count (162) matches the grid.
        mResourceCultures = New clsResourceCultures(mMLProject.Project.ProjectItems)
        ' Both grids get the same fixed 10-point Arial cell font.
        dgvLanguages.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        dgvComponents.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)

        For Each lang As MyCultureInfo In mResourceCultures
            lang.Selected = True
        Next
        ' Sorting happens before the collection is bound to the grid, so rows appear in sorted
        ' order.
        mResourceCultures.Sort()
        dgvLanguages.AutoGenerateColumns = False
        dgvLanguages.DataSource = mResourceCultures
        mLangCount = mResourceCultures.Count

        ' Brings back the component ticks stored earlier. The same flags are written back only
        ' after OK (181).
        mMLProject.RestoreSelectedComponents()
        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = mMLProject.FormsAndControls.WithDesigner
        mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount
        btImport.Enabled = ((mCompCount + mLangCount) > 0)


        ' Shows the dialog modally, owned by controlToolWindow. Execution continues only after the
        ' dialog closes.
        Dim result = ShowDialog(controlToolWindow)

        ' The selected languages are returned through the reference even when the dialog is
        ' cancelled, so callers must check the returned DialogResult before using them.
        SelectedLanguages.Value = New MyCultureInfoCollection
        For Each lang As MyCultureInfo In mResourceCultures
            If lang.Selected Then
                SelectedLanguages.Value.Add(lang)
            End If
        Next

        If result = DialogResult.OK Then
            ' Component selections are saved only on OK. A cancelled dialog leaves the saved
            ' selection as it was, even if ticks were changed in the grid.
            Await mMLProject.SaveSelectedComponentsAsync()
        End If
        Return result
    End Function

End Class
