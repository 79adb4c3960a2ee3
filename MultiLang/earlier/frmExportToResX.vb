''' <summary>
''' A modal dialog where the user picks which project languages and components to export to ResX
''' files, and sets two export options. ExportResx fills two grids from the project and shows the
''' dialog. Afterwards it returns the selected languages and the checkbox states through ByRef
''' parameters, and saves the component selection only on OK. The All/None/Invert buttons and grid
''' edits change the Selected flags on the project's own objects, then recount so that Export stays
''' enabled only while the selected languages plus components add up to more than zero. Captions are
''' set by ml_UpdateControls, which runs at construction and again on each LanguageChanged event
''' until the form is disposed.
''' </summary>
Friend Class frmExportToResX

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ml_UpdateControls()

        'Set up the help file name
        Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' The event is shared, so it would keep this form reachable and call into its controls
        ' after disposal; the Disposed handler removes the subscription.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

#Region  " Static variables "
    ''' <summary>
    ''' Stays Nothing until ExportResx runs, which is why the two Count routines check it before
    ''' use.
    ''' </summary>
    Private mMLProject As clsProject = Nothing
#End Region


#Region " Component declarations "
    ''' <summary>
    ''' These counts only drive btExport.Enabled. mCompCount covers only selected designer-backed
    ''' components, not global resources.
    ''' </summary>
    Private mCompCount As Integer
    Private mLangCount As Integer

#End Region

#Region " Various routines and methods "
    Public Function ExportResx(ByVal MLProject As clsProject, ByRef SelectedLanguages As MyCultureInfoCollection, ByRef ScanResourceNames As Boolean, ByRef CleanUpResourceStrings As Boolean) As Windows.Forms.DialogResult

        mMLProject = MLProject
        dgvLanguages.DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)
        dgvComponents.DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)

        ' Every language starts out selected each time the dialog opens, so earlier language
        ' choices are discarded.
        For Each MyCulture As MyCultureInfo In mMLProject.Languages
            MyCulture.Selected = True
        Next
        ' The collection is sorted before it is bound, so the grid rows appear in sorted order.
        mMLProject.Languages.Sort()
        dgvLanguages.AutoGenerateColumns = False
        dgvLanguages.DataSource = mMLProject.Languages
        ' Taking the total count is correct here because the loop above has just selected every
        ' language.
        mLangCount = mMLProject.Languages.Count

        ' Component flags are not reset like the languages are. They come back from what
        ' SaveSelectedComponents stored after an earlier OK.
        mMLProject.RestoreSelectedComponents()
        ' The grid shows a copy holding designer-backed components followed by global resources.
        ' The counting and All/None/Invert loops, however, walk only WithDesigner, so global
        ' resources are neither counted nor toggled by those buttons.
        Dim MyComponents As New List(Of clsFormOrControl)(mMLProject.FormsAndControls.WithDesigner)
        MyComponents.AddRange(mMLProject.FormsAndControls.GlobalResources)

        dgvComponents.AutoGenerateColumns = False
        dgvComponents.DataSource = MyComponents
        mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount


        ' Scanning for resource names starts switched on when the project uses either Infragistics
        ' or Telerik, and off otherwise.
        If mMLProject.UsesInfragistics Then
            cbScanResourceNames.Checked = True
        ElseIf mMLProject.UsesTelerik Then
            cbScanResourceNames.Checked = True
        Else
            cbScanResourceNames.Checked = False
        End If


        ' Example: no languages but 3 selected components gives 0 + 3 > 0, so Export is enabled;
        ' both counts at 0 disables it.
        btExport.Enabled = (mCompCount + mLangCount) > 0
        ' Blocks until the dialog closes, with controlToolWindow as the owner window.
        ExportResx = Me.ShowDialog(controlToolWindow)
        ' The selected languages are collected whatever the dialog result, so the caller must
        ' check the returned DialogResult before using them.
        SelectedLanguages = New MyCultureInfoCollection
        For Each ML As MyCultureInfo In mMLProject.Languages
            If ML.Selected Then
                SelectedLanguages.Add(ML)
            End If
        Next
        ' Cancel leaves the previously saved component selection untouched, although the in-memory
        ' Selected flags keep any edits.
        If ExportResx = Windows.Forms.DialogResult.OK Then mMLProject.SaveSelectedComponents()

        ' Both option values are handed back even when the dialog was cancelled.
        ScanResourceNames = Me.cbScanResourceNames.Checked
        CleanUpResourceStrings = Me.cbCleanStringResources.Checked
    End Function

    Private Sub btLangAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    Private Sub btLangInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangInvert.Click
        Try
            For Each ML As MyCultureInfo In mMLProject.Languages
                ML.Selected = Not ML.Selected
            Next
            ' The flags were changed on the bound objects rather than through the grid, so the
            ' grid has to repaint to show them.
            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Called from the constructor and on every LanguageChanged event, so it must set every
    ''' user-visible caption and tooltip each time it runs.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(121, "Export to ResX files")
        btCancel.Text = MLString.ml_string(43, "Cancel")
        btCompAll.Text = MLString.ml_string(123, "All")
        btCompInvert.Text = MLString.ml_string(125, "Invert")
        btCompNone.Text = MLString.ml_string(124, "None")
        btExport.Text = MLString.ml_string(108, "Export")
        btHelp.Text = MLString.ml_string(44, "Help")
        btLangAll.Text = MLString.ml_string(123, "All")
        btLangInvert.Text = MLString.ml_string(125, "Invert")
        btLangNone.Text = MLString.ml_string(124, "None")
        cbCleanStringResources.Text = MLString.ml_string(1041, "Clean up string resources")
        ToolTip1.SetToolTip(Me.cbCleanStringResources, MLString.ml_string(1043, "Removes all existing resource strings before exporting"))
        cbScanResourceNames.Text = MLString.ml_string(914, "Determine resource names")
        ToolTip1.SetToolTip(Me.cbScanResourceNames, MLString.ml_string(1042, "Perform an extra step to determine the names of the"))
        colComponentName.HeaderText = MLString.ml_string(396, "Language")
        colVisibleName.HeaderText = MLString.ml_string(396, "Language")
        groupComponents.Text = MLString.ml_string(498, "Select Components")
        groupLanguages.Text = MLString.ml_string(115, "Select Languages")
        Label1.Text = MLString.ml_string(121, "Export to ResX files")
    End Sub


    Private Sub cbScanResourceNames_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbScanResourceNames.CheckedChanged
        Try
            ' The warning appears only for Infragistics projects and only when the box is being
            ' cleared. Telerik projects get no warning.
            If mMLProject.UsesInfragistics AndAlso Me.cbScanResourceNames.Checked = False Then
                clsMessage.ShowMessage(MLString.ml_string(1063, "It is recommended that you select the option ""Determine Resource Names"" if you are using Infragistics components"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try

    End Sub

    Private Sub cbCleanStringResources_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbCleanStringResources.CheckedChanged
        Try
            ' The caution is shown every time the option is switched on.
            If cbCleanStringResources.Checked Then
                clsMessage.ShowMessage(MLString.ml_string(1064, "If you have defined any string resources without using Multi-Language for Visual Studio, then these resources will be lost if you select this option."), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Resets mLangCount to zero and rescans all languages, then re-evaluates Export together with
    ''' the current component count.
    ''' </summary>
    Private Sub CountLanguagesAndEnableExport()
        If mMLProject IsNot Nothing Then
            mLangCount = 0
            For Each MyLanguage As MyCultureInfo In mMLProject.Languages
                If MyLanguage.Selected Then mLangCount += 1
            Next
            ' Same enabling rule as in ExportResx, so the button state stays consistent whichever
            ' control changed.
            btExport.Enabled = (mCompCount + mLangCount) > 0
        End If
    End Sub

    Private Sub SelectDeselectAllLanguages(ByVal Value As Boolean)
        Try
            For Each MyLanguage As MyCultureInfo In mMLProject.Languages
                MyLanguage.Selected = Value
            Next
            dgvLanguages.Refresh()
            CountLanguagesAndEnableExport()
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Takes the selected-component count from the project instead of the grid, which leaves
    ''' global-resource rows out of the total.
    ''' </summary>
    Private Sub CountComponentsAndEnableExport()
        If mMLProject IsNot Nothing Then
            mCompCount = mMLProject.FormsAndControls.WithDesignerSelectedCount
            btExport.Enabled = (mCompCount + mLangCount) > 0
        End If
    End Sub

    ''' <summary>
    ''' Shared by the All and None buttons; a failure partway through is reported through frmError
    ''' rather than propagated.
    ''' </summary>
    Private Sub SelectDeselectAllComponents(ByVal Value As Boolean)
        Try
            For Each Comp As clsFormOrControl In mMLProject.FormsAndControls.WithDesigner
                Comp.Selected = Value
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableExport()
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub
#End Region

#Region " Component selection "

    ''' <summary>
    ''' Toggles each designer-backed component, so applying it twice restores the original
    ''' selection.
    ''' </summary>
    Private Sub btCompInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompInvert.Click
        Try
            For Each Comp As clsFormOrControl In mMLProject.FormsAndControls.WithDesigner
                Comp.Selected = Not Comp.Selected
            Next
            dgvComponents.Refresh()
            CountComponentsAndEnableExport()
        Catch ex As Exception
            Dim myError As New frmError
            myError.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btCompAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompAll.Click
        SelectDeselectAllComponents(True)
    End Sub

    Private Sub btCompNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompNone.Click
        SelectDeselectAllComponents(False)
    End Sub


    ''' <summary>
    ''' Runs when an edited cell's value is committed, keeping the language count and Export state
    ''' in step with manual checkbox edits.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        CountLanguagesAndEnableExport()
    End Sub

    ''' <summary>
    ''' The component count is re-read from the project after any cell edit in the components grid.
    ''' </summary>
    Private Sub dgvComponents_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvComponents.CellValueChanged
        CountComponentsAndEnableExport()
    End Sub

#End Region


    ''' <summary>
    ''' Removes the handler added in the constructor, so language changes no longer reach this
    ''' disposed form.
    ''' </summary>
    Private Sub frmExportToResX_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
