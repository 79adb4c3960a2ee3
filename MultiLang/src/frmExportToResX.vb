' Shows a modal dialog where the user picks which project languages and components to export to
' ResX, plus two export options. ExportResxAsync fills the two grids from the project, shows the
' dialog, and hands the choices back through Ref wrappers. The button handlers and grid edits
' change the Selected flags on the bound objects. Each change recounts the selection and
' re-evaluates whether Export is enabled. Interface texts are reapplied whenever the runtime
' language changes, and that subscription is dropped on Disposed.
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices

Friend Class frmExportToResX

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Called after InitializeComponent because it writes to controls that only exist from then
        ' on.
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' Paired with the RemoveHandler in frmExportToResX_Disposed; without that removal, the
        ' event would keep calling into this form after it is disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Stays Nothing until ExportResxAsync runs, which is why the count helpers check it before
    ''' use.
    ''' </summary>
    Private mMLProject As ProjectInfoEx = Nothing
    ''' <summary>
    ''' mCompCount and mLangCount hold the selected component and language counts that decide
    ''' btExport.Enabled.
    ''' </summary>
    Private mCompCount As Integer
    Private mLangCount As Integer

    ''' <summary>
    ''' The results are returned through Ref(Of T) wrappers rather than ByRef, because an Async
    ''' function cannot declare ByRef parameters.
    ''' </summary>
    Public Async Function ExportResxAsync( _
                                  ByVal MLProject As ProjectInfoEx, _
                                  ByVal SelectedLanguages As Ref(Of MyCultureInfoCollection), _
                                  ByVal ScanResourceNames As Ref(Of Boolean), _
                                  ByVal CleanUpResourceStrings As Ref(Of Boolean)) As Task(Of System.Windows.Forms.DialogResult)

        mMLProject = MLProject

        dgvLanguages.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        dgvComponents.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)

        ' Every language starts selected, so mLangCount below equals the full language count and
        ' any earlier language choice is discarded.
        For Each c As MyCultureInfo In mMLProject.Languages
            c.Selected = True
        Next
        ' Sorted before binding so the grid shows the languages in sorted order.
        mMLProject.Languages.Sort()
        dgvLanguages.AutoGenerateColumns = False
        dgvLanguages.DataSource = mMLProject.Languages
        mLangCount = mMLProject.Languages.Count

        ' The stored component selection is restored before binding, so the grid and mCompCount
        ' reflect it.
        mMLProject.RestoreSelectedComponents()
        ' The grid lists designer components followed by global resources. The counts and the
        ' All/None/Invert buttons only work on the designer list.
        Dim lcomps = New List(Of clsFormOrControl)(mMLProject.FormsAndControls.WithDesigner)
        lcomps.AddRange(mMLProject.FormsAndControls.GlobalResources)

        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = lcomps
        mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount

        ' check if any third party components are used in this project
        If mMLProject.UsesInfragistics Then
            cbScanResourceNames.Checked = True
        ElseIf mMLProject.UsesTelerik Then
            cbScanResourceNames.Checked = True
        Else
            cbScanResourceNames.Checked = False
        End If

        ' Export is enabled when the combined count is positive. For example, 0 languages and 2
        ' components gives 2, so the button is enabled.
        btExport.Enabled = (mCompCount + mLangCount) > 0

        ' Blocks until the dialog closes. The selected languages and both option values are passed
        ' back whatever button was used, but component selections are saved only on OK.
        Dim l_dlgResult As System.Windows.Forms.DialogResult = Me.ShowDialog(controlToolWindow)
        SelectedLanguages.Value = New MyCultureInfoCollection

        For Each c As MyCultureInfo In mMLProject.Languages
            If c.Selected Then
                SelectedLanguages.Value.Add(c)
            End If
        Next

        If l_dlgResult = System.Windows.Forms.DialogResult.OK Then
            Await mMLProject.SaveSelectedComponentsAsync()
        End If

        ScanResourceNames.Value = cbScanResourceNames.Checked
        CleanUpResourceStrings.Value = cbCleanStringResources.Checked

        Return l_dlgResult

    End Function

    Private Sub btLangAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    ''' <summary>
    ''' Flips each language's Selected flag, repaints the grid so the new check states show, then
    ''' recounts.
    ''' </summary>
    Private Sub btLangInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangInvert.Click
        Try
            Dim l As MyCultureInfo
            For Each l In mMLProject.Languages
                l.Selected = Not l.Selected
            Next
            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            ' Opens the help file at the keyword that HelpProvider1 holds for this form.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Each ml_string call pairs a numeric text id with the default English text. The method is
    ''' rerun on LanguageChanged, so it must only assign texts.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(121, "Export to ResX files")
        Me.btCancel.Text = ml_string(43, "Cancel")
        Me.btCompAll.Text = ml_string(123, "All")
        Me.btCompInvert.Text = ml_string(125, "Invert")
        Me.btCompNone.Text = ml_string(124, "None")
        Me.btExport.Text = ml_string(108, "Export")
        Me.btHelp.Text = ml_string(44, "Help")
        Me.btLangAll.Text = ml_string(123, "All")
        Me.btLangInvert.Text = ml_string(125, "Invert")
        Me.btLangNone.Text = ml_string(124, "None")
        Me.cbCleanStringResources.Text = ml_string(1041, "Clean up string resources")
        Me.ToolTip1.SetToolTip(Me.cbCleanStringResources, ml_string(1043, "Removes all existing resource strings before exporting"))
        Me.cbScanResourceNames.Text = ml_string(914, "Determine resource names")
        Me.ToolTip1.SetToolTip(Me.cbScanResourceNames, ml_string(1042, "Perform an extra step to determine the names of the"))
        Me.colComponentName.HeaderText = ml_string(396, "Language")
        Me.colVisibleName.HeaderText = ml_string(396, "Language")
        Me.groupComponents.Text = ml_string(498, "Select Components")
        Me.groupLanguages.Text = ml_string(115, "Select Languages")
        Me.Label1.Text = ml_string(121, "Export to ResX files")
    End Sub

    ''' <summary>
    ''' Recounts from the Selected flags instead of adjusting mLangCount, so any sequence of edits
    ''' gives the correct total.
    ''' </summary>
    Private Sub CountLanguagesAndEnableExport()
        If mMLProject IsNot Nothing Then
            mLangCount = 0
            For Each l In mMLProject.Languages
                If l.Selected Then mLangCount += 1
            Next
            btExport.Enabled = (mCompCount + mLangCount) > 0
        End If
    End Sub

    Private Sub SelectDeselectAllLanguages(ByVal Value As Boolean)
        Try
            Dim l As MyCultureInfo
            For Each l In mMLProject.Languages
                l.Selected = Value
            Next
            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the count from the project rather than the grid, so selections on global resources do
    ''' not affect the Export button.
    ''' </summary>
    Private Sub CountComponentsAndEnableExport()
        If mMLProject IsNot Nothing Then
            mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount
            btExport.Enabled = (mCompCount + mLangCount) > 0
        End If
    End Sub

    ''' <summary>
    ''' Sets every designer component to Value, repaints, and recounts. Global resources in the grid
    ''' are left unchanged.
    ''' </summary>
    Private Sub SelectDeselectAllComponents(ByVal Value As Boolean)
        Try
            Dim c As clsFormOrControl
            For Each c In mMLProject.FormsAndControls.WithDesigner
                c.Selected = Value
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableExport()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btCompInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompInvert.Click
        Try
            Dim f As clsFormOrControl
            For Each f In mMLProject.FormsAndControls.WithDesigner
                f.Selected = Not f.Selected
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableExport()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btCompAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompAll.Click
        SelectDeselectAllComponents(True)
    End Sub

    Private Sub btCompNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompNone.Click
        SelectDeselectAllComponents(False)
    End Sub

    ''' <summary>
    ''' DataGridView raises CellValueChanged only once a cell edit is committed, so a clicked
    ''' checkbox is counted after that commit.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        CountLanguagesAndEnableExport()
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    Private Sub dgvComponents_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvComponents.CellValueChanged
#Enable Warning IDE1006 ' Naming Styles
        CountComponentsAndEnableExport()
    End Sub

    ''' <summary>
    ''' Detaches the LanguageChanged handler that was added in the constructor.
    ''' </summary>
    Private Sub frmExportToResX_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Warns only when scanning is turned off and the first of the two detected libraries is in
    ''' use. Because this is Async Sub, the Try also catches errors raised after the Await.
    ''' </summary>
    Private Async Sub cbScanResourceNames_CheckedChanged(sender As Object, e As EventArgs) Handles cbScanResourceNames.CheckedChanged
        Try
            If mMLProject.UsesInfragistics AndAlso (Not cbScanResourceNames.Checked) Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1063, "It is recommended that you select the option ""Determine Resource Names"" if you are using Infragistics components"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Warns only when the option is switched on; unchecking it shows nothing.
    ''' </summary>
    Private Async Sub cbCleanStringResources_CheckedChanged(sender As Object, e As EventArgs) Handles cbCleanStringResources.CheckedChanged
        Try
            If cbCleanStringResources.Checked Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(1064, "If you have defined any string resources without using Multi-Language for Visual Studio, then these resources will be lost if you select this option."), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
End Class
