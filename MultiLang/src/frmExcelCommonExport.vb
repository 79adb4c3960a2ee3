' Runs the modal Excel export dialog, which exports one project, or all active projects together,
' to a spreadsheet. ShowExcelExportAsync fills the format and project lists and presets every
' option from the stored settings. It then shows the form modally and returns Response once the
' form closes. While the form is open, handlers keep the Export button, the format choice and the
' target file name in line with the user's choices. btExport_Click saves changed settings, copies
' the language selection into each project and calls ExportToWorksheet on the selected format,
' which reports progress through its events.
Imports System.ComponentModel
Imports System.IO
Imports EnvDTE
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil


Friend Class frmExcelCommonExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The project to export. It is set by the caller, then replaced whenever a different entry is
    ''' picked in lbProjects.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' Starts as Cancel on each show and becomes OK only after an export returns True, so closing
    ''' the form any other way reports Cancel.
    ''' </summary>
    Private Response As DialogResult
    ''' <summary>
    ''' While True, cbProjectDirectory_CheckedChanged returns at once, so presetting the checkbox
    ''' from code does not rebuild the file name.
    ''' </summary>
    Private InternalChange As Boolean = False
    ''' <summary>
    ''' Overwritten from the stored setting when the dialog opens and from the checkbox at export
    ''' time, so its initial True is only a starting value.
    ''' </summary>
    Private ExportFallback As Boolean = True
    ''' <summary>
    ''' Preselected format for single-project export, and the first entry of ExcelFormats.
    ''' </summary>
    Private DefaultFormatSingle As ifSpreadsheet
    ''' <summary>
    ''' The format forced whenever all projects are exported. The format combo is locked while it is
    ''' in use.
    ''' </summary>
    Private DefaultFormatMultiple As ifSpreadsheet
    Private ExcelFormats As List(Of ifSpreadsheet)
    ''' <summary>
    ''' Declared WithEvents, so each assignment moves the ProgressInit, ProgressText and
    ''' ProgressValue handlers to the new format. Only the chosen format drives spProgress.
    ''' </summary>
    Private WithEvents ExcelFormat As ifSpreadsheet

    ''' <summary>
    ''' Resets the shared ActiveLanguages to all selected and rebinds the grid to it. The grid then
    ''' shows the fresh flags before the Export button state is evaluated.
    ''' </summary>
    Private Sub InitLanguageListForExport()
        ' Preset the language selection ever to true, since we use it only in the run of this dialog.
        For Each ci As MyCultureInfo In ActiveLanguages
            ci.Selected = True
        Next
        ' Detaching and clearing the binding source before reattaching ActiveLanguages makes the
        ' grid rebind to the current list rather than keep an earlier binding.
        bsMyCultureInfo.DataSource = Nothing
        bsMyCultureInfo.Clear()
        bsMyCultureInfo.DataSource = ActiveLanguages
        With dgvLanguages
            .AutoGenerateColumns = False
            .DataSource = bsMyCultureInfo
            .Refresh()
        End With
        CheckSelectedLanguages()
    End Sub


    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            Help.ShowHelp(Me, modGlobal.AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Re-evaluates the Export button after an edit in the language grid changes a value, such as a
    ''' Selected checkbox.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Try
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Because a handler is attached, the grid does not show its own error dialog; the error is
    ''' only logged, without its details.
    ''' </summary>
    Private Sub dgvLanguages_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvLanguages.DataError
        Log("dgvLanguages_DataError")
    End Sub


    ''' <summary>
    ''' Central gate for the Export button. Every handler that changes the language selection calls
    ''' it, so an export cannot start while AnySelected is False.
    ''' </summary>
    Private Sub CheckSelectedLanguages()
        btExport.Enabled = ActiveLanguages.AnySelected
    End Sub


    Private Sub frmExcelCommonExport_Load(sender As Object, e As EventArgs) Handles Me.Load
        HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName
    End Sub


    ''' <summary>
    ''' Sets every caption, tooltip and file filter through MLString.ml_string, passing a numeric
    ''' text id and an English fallback. It runs from the constructor and again on each
    ''' LanguageChanged event, so the open form follows a change of UI language.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = MLString.ml_string(1137, "Excel Export (all formats)") 'Excel Export (all formats)
        btCancel.Text = MLString.ml_string(43, "Cancel") 'Cancel
        btExport.Text = MLString.ml_string(108, "Export") 'Export
        btHelp.Text = MLString.ml_string(44, "Help") 'Help
        btLangAll.Text = MLString.ml_string(123, "All") 'All
        tt.SetToolTip(btLangAll, MLString.ml_string(1666, "Select all languages")) 'Select all languages
        btLangInvert.Text = MLString.ml_string(125, "Invert") 'Invert
        tt.SetToolTip(btLangInvert, MLString.ml_string(1664, "Toggle language selection")) 'Toggle language selection
        btLangNone.Text = MLString.ml_string(124, "None") 'None
        tt.SetToolTip(btLangNone, MLString.ml_string(1665, "Deselect all languages")) 'Deselect all languages
        cbBackgroundColours.Text = MLString.ml_string(1256, "Indicate translation status with background colour") 'Indicate translation status with background colour
        tt.SetToolTip(cbBackgroundColours, MLString.ml_string(3881, "With this option the export may be slower")) 'With this option the export may be slower
        cbEscapeSequences.Text = MLString.ml_string(1717, "Use escape sequences") 'Use escape sequences
        tt.SetToolTip(cbEscapeSequences, MLString.ml_string(1718, "Convert non printable characters to ")) 'Convert non printable characters to 
        HelpProvider1.SetHelpKeyword(cbExportNonSelected, MLString.ml_string(1690, "The_Excel_Export_Dialog.htm")) 'The_Excel_Export_Dialog.htm
        cbExportNonSelected.Text = MLString.ml_string(3859, "Export not selected texts") 'Export not selected texts
        tt.SetToolTip(cbExportNonSelected, MLString.ml_string(3860, "Export all texts, including texts which have not been selected for translation.")) 'Export all texts, including texts which have not been selected for translation.
        cbOnlyForStatus.Text = MLString.ml_string(1506, "Only translations with the status shown below:") 'Only translations with the status shown below:
        tt.SetToolTip(cbOnlyForStatus, MLString.ml_string(1507, "The exported texts can be filtered on a")) 'The exported texts can be filtered on a
        tt.SetToolTip(cbProjectDirectory, MLString.ml_string(3843, "Use project directory or recent directory.")) 'Use project directory or recent directory
        cbResourceFallback.Text = MLString.ml_string(1016, "Use resource fallback") 'Use resource fallback
        colIetfTag.HeaderText = MLString.ml_string(1236, "IETF Tag") 'IETF Tag
        colVisibleName.HeaderText = MLString.ml_string(396, "Language") 'Language
        fnSpreadsheetFile.DialogTitle = MLString.ml_string(329, "Excel Export") 'Excel Export
        fnSpreadsheetFile.Filter = MLString.ml_string(3885, "Excel Files (*.xlsx;*.xlsm;*.xls)|*.xlsx;*.xlsm;*.xls|All Files (*.*)|*.*") 'Excel Files (*.xlsx;*.xlsm;*.xls)|*.xlsx;*.xlsm;*.xls|All Files (*.*)|*.*
        gbProjects.Text = MLString.ml_string(1606, "Projects") 'Projects
        lbFormatCaption.Text = MLString.ml_string(1512, "Format") 'Format
        lblSelectLanguages.Text = MLString.ml_string(115, "Select Languages") 'Select Languages
        lblSpreadsheetFile.Text = MLString.ml_string(969, "Spreadsheet File") 'Spreadsheet File
        lblTitle.Text = MLString.ml_string(329, "Excel Export") 'Excel Export
        rbAllProjects.Text = MLString.ml_string(1515, "All projects") 'All projects
        rbSingleProject.Text = MLString.ml_string(1608, "Single project") 'Single project
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName
        ' Paired with the RemoveHandler in the Disposed handler, so the runtime event stops
        ' calling ml_UpdateControls once the form is disposed.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


    Private Sub cbOnlyForStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOnlyForStatus.CheckedChanged
        Try
            ' The status selection and the filter display follow the checkbox, so status filtering
            ' shows and is editable only when it is switched on.
            StatusSelection.Enabled = cbOnlyForStatus.Checked
            Filter.Visible = cbOnlyForStatus.Checked
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub cboFormat_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboFormat.SelectedValueChanged
        Try
            ' Assigning the WithEvents field also rewires the progress handlers to this format.
            ExcelFormat = cboFormat.SelectedItem
            If TypeOf ExcelFormat Is clsOpenXmlStructuredFormat Then ' Only the structured format can do export non selected texts.
                cbExportNonSelected.Enabled = True
            Else
                cbExportNonSelected.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Sets Maximum and Value in an order that never leaves Value above Maximum. When the range
    ''' grows, Maximum rises first. For example, with Maximum 100, a call with Value 0 and Max 200
    ''' sets 200 and then 0. When the range shrinks, Value drops first: Value 10 and Max 20 sets 10
    ''' and then 20.
    ''' </summary>
    Private Sub ExcelFormat_ProgressInit(Value As Integer, Max As Integer) Handles ExcelFormat.ProgressInit
        With spProgress
            .Minimum = 0
            If Max > .Maximum Then
                .Maximum = Max
                .Value = Value
            Else
                .Value = Value
                .Maximum = Max
            End If
        End With
    End Sub


    Private Sub ExcelFormat_ProgressText(Text As String) Handles ExcelFormat.ProgressText
        spProgress.Text = Text
    End Sub


    Private Sub ExcelFormat_ProgressValue(Value As Integer) Handles ExcelFormat.ProgressValue
        spProgress.Value = Value
    End Sub


    ''' <summary>
    ''' Unlike the all-projects case, this keeps the current format and only unlocks the combo and
    ''' the project list. It then rebuilds the target as directory, backslash, project name and
    ''' ".xlsx".
    ''' </summary>
    Private Sub rbSingleProject_Click(sender As Object, e As EventArgs) Handles rbSingleProject.Click
        Try
            cboFormat.Enabled = True
            lbProjects.Enabled = True
            ' The directory is the project's DataDirectory when cbProjectDirectory is checked,
            ' otherwise the recently used Excel directory. For example, directory D and project P
            ' give D\P.xlsx.
            fnSpreadsheetFile.FileName = If(cbProjectDirectory.Checked, mMLProject.DataDirectory, modGlobal.AddInSettings.ExcelRecentDirectory) & "\" & mMLProject.ProjectName & ".xlsx"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    Private Sub rbAllProjects_Click(sender As Object, e As EventArgs) Handles rbAllProjects.Click
        Try
            ' Exporting all projects always uses the multiple-project format, and the combo and
            ' project list are locked so neither can be changed.
            cboFormat.SelectedItem = DefaultFormatMultiple
            cboFormat.Enabled = False
            lbProjects.Enabled = False
            ' The solution file stands in for the project here. Its directory, or the recent
            ' directory, is joined with the solution name without extension plus ".xlsx".
            fnSpreadsheetFile.FileName = If(cbProjectDirectory.Checked, Path.GetDirectoryName(oDte.Solution.FileName), modGlobal.AddInSettings.ExcelRecentDirectory) & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    Private Sub frmExcelCommonExport_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub


    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub


    ''' <summary>
    ''' Flips each language's Selected flag. Refreshing the grid shows the new flags, since they
    ''' were changed on the objects and not through the grid.
    ''' </summary>
    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            For Each ci As MyCultureInfo In ActiveLanguages
                ci.Selected = Not ci.Selected
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Shared by the All and None buttons. It sets every language to the same value, refreshes the
    ''' grid and re-checks whether export is possible.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)
        Try
            For Each ci As MyCultureInfo In ActiveLanguages
                ci.Selected = Value
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Setting lbProjects.DataSource in ShowExcelExportAsync can already raise this event, which is
    ''' why the passed project is selected again right after binding.
    ''' </summary>
    Private Sub lbProjects_SelectedValueChanged(sender As Object, e As EventArgs) Handles lbProjects.SelectedValueChanged
        Try
            mMLProject = lbProjects.SelectedItem
            ' Uses the same path rule as rbSingleProject_Click, based on the newly selected
            ' project.
            fnSpreadsheetFile.FileName = If(cbProjectDirectory.Checked, mMLProject.DataDirectory, modGlobal.AddInSettings.ExcelRecentDirectory) & "\" & mMLProject.ProjectName & ".xlsx"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the target file name when the directory preference is toggled. It picks from four
    ''' combinations of single or all projects and project or recent directory. Any file name the
    ''' user typed is replaced.
    ''' </summary>
    Private Sub cbProjectDirectory_CheckedChanged(sender As Object, e As EventArgs) Handles cbProjectDirectory.CheckedChanged
        Try
            If InternalChange Then Return
            Dim FileName As String
            If rbSingleProject.Checked Then
                If cbProjectDirectory.Checked Then
                    FileName = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                Else
                    FileName = modGlobal.AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                End If
            Else
                If cbProjectDirectory.Checked Then
                    FileName = Path.GetDirectoryName(oDte.Solution.FileName) & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                Else
                    FileName = modGlobal.AddInSettings.ExcelRecentDirectory & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                End If
            End If
            fnSpreadsheetFile.FileName = FileName
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Prepares every control from the stored settings and the given project, then blocks in
    ''' ShowDialog until the form closes. Response is returned afterwards, so the caller sees OK
    ''' only if an export succeeded.
    ''' </summary>
    Public Async Function ShowExcelExportAsync(MLProject As ProjectInfoEx, IsLicensed As Boolean) As Task(Of DialogResult)
        Me.mMLProject = MLProject
        Response = DialogResult.Cancel
        ExcelFormats = New List(Of ifSpreadsheet)
        DefaultFormatSingle = New clsOpenXmlSimpleFormat
        DefaultFormatMultiple = New clsOpenXmlMultipleProjectSimple()
        ExcelFormats.Add(DefaultFormatSingle)
        ExcelFormats.Add(New clsOpenXmlStandardFormat())
        ExcelFormats.Add(New clsOpenXmlStructuredFormat)
        ExcelFormats.Add(DefaultFormatMultiple)
        ' Binding raises SelectedValueChanged, which sets ExcelFormat and the enabled state of
        ' cbExportNonSelected before the explicit selection below. An array, whose element type
        ' Mono reads "Name" through (of a list it takes the first format's type).
        cboFormat.DataSource = ExcelFormats.ToArray()
        cboFormat.DisplayMember = "Name"
        ' Selecting the item raises SelectedValueChanged again, which sets ExcelFormat and the
        ' enabled state of cbExportNonSelected for the single-project format.
        cboFormat.SelectedItem = DefaultFormatSingle

        lbProjects.DataSource = ActiveProjects
        lbProjects.SelectedItem = mMLProject

        ' We preset the control cbProjectDirectory which holds the prefered behavior for exported
        ' excel files directory.
        InternalChange = True
        ' Wrapped in InternalChange so that the CheckedChanged handler does not build a file name
        ' here. The file name is set once, after the project mode has been decided.
        cbProjectDirectory.Checked = GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory
        InternalChange = False

        Dim FileName As String
        ' With exactly one active project, the all-projects option is disabled and single-project
        ' mode is used. With any other count, all-projects mode with the multiple-project format
        ' is preselected.
        If ActiveProjects.Count = 1 Then
            rbSingleProject.Checked = True
            rbAllProjects.Enabled = False
            cboFormat.SelectedItem = DefaultFormatSingle
            cboFormat.Enabled = True
            lbProjects.Enabled = True
            If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                FileName = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".xlsx"
            Else
                FileName = modGlobal.AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".xlsx"
            End If
        Else
            rbAllProjects.Checked = True
            cboFormat.SelectedItem = DefaultFormatMultiple
            cboFormat.Enabled = False
            lbProjects.Enabled = False
            If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                FileName = Path.GetDirectoryName(oDte.Solution.FileName) & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
            Else
                FileName = modGlobal.AddInSettings.ExcelRecentDirectory & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
            End If
        End If
        ' Set from code so that a later click on a radio button or on cbProjectDirectory can still
        ' overwrite it.
        fnSpreadsheetFile.FileName = FileName

        ExportFallback = modGlobal.AddInSettings.ExportWithResourceFallback
        cbResourceFallback.Checked = ExportFallback

        cbOnlyForStatus.Checked = modGlobal.AddInSettings.ExcelExportByStatus
        Filter.Visible = cbOnlyForStatus.Checked
        StatusSelection.LoadSettings()
        StatusSelection.Enabled = cbOnlyForStatus.Checked

        ' The original language comes from the project asynchronously, and its Filtered flag is
        ' cleared before the language list is set up.
        Dim OriginalLanguage = Await MLProject.OriginalLanguageAsync()
        OriginalLanguage.Filtered = False

        cbBackgroundColours.Checked = modGlobal.AddInSettings.TranslationStatusColours
        cbEscapeSequences.Checked = MLProject.ReallyShowEscapeSequences
        cbExportNonSelected.Checked = False
        ' Runs last, so the Export button state reflects the all-selected list right before the
        ' form is shown.
        InitLanguageListForExport()
        ' Modal display with MainWinWrapper as owner. btExport_Click runs while this call waits,
        ' and the form closes when DialogResult is set.
        ShowDialog(New MainWinWrapper)
        Return Response
    End Function


    ''' <summary>
    ''' Locks the inputs, stores changed settings and copies the language choice into the projects.
    ''' It then awaits the export, and the Finally block unlocks the inputs whether the export
    ''' succeeds, returns False or throws.
    ''' </summary>
    Private Async Sub btExport_Click(sender As Object, e As EventArgs) Handles btExport.Click
        Dim Result As Boolean = False
        Try
            Cursor = Cursors.WaitCursor
            btCancel.Enabled = False
            btHelp.Enabled = False
            btExport.Enabled = False
            cboFormat.Enabled = False
            cbResourceFallback.Enabled = False
            cbOnlyForStatus.Enabled = False
            cbBackgroundColours.Enabled = False
            cbEscapeSequences.Enabled = False
            cbExportNonSelected.Enabled = False
            fnSpreadsheetFile.Enabled = False
            dgvLanguages.Enabled = False
            ' The inputs were disabled first, so nothing can be changed while the awaited export
            ' runs; Cancel and Help are disabled as well.
            Log("Common excel export started to format {0}", ExcelFormat.Name)

            If cbOnlyForStatus.Checked Then
                ' The status choice is stored only when status filtering is on; otherwise the
                ' stored status selection is left as it was.
                StatusSelection.StoreSettings()
            End If

            ' Collects whether any of the three stored settings changed, so SaveToRegistry runs at
            ' most once and only when needed.
            Dim ExportSettingChanged As Boolean = False
            Dim ExcelExportByStatus = cbOnlyForStatus.Checked
            If modGlobal.AddInSettings.ExcelExportByStatus <> ExcelExportByStatus Then
                modGlobal.AddInSettings.ExcelExportByStatus = ExcelExportByStatus
                ExportSettingChanged = True
            End If

            ExportFallback = cbResourceFallback.Checked
            If modGlobal.AddInSettings.ExportWithResourceFallback <> ExportFallback Then
                modGlobal.AddInSettings.ExportWithResourceFallback = ExportFallback
                ExportSettingChanged = True
            End If

            ' The folder of the chosen file becomes the new recent directory. For example,
            ' choosing D\P.xlsx stores D.
            Dim OnlyDirectory As String = Path.GetDirectoryName(fnSpreadsheetFile.FileName)
            If modGlobal.AddInSettings.ExcelRecentDirectory <> OnlyDirectory Then
                modGlobal.AddInSettings.ExcelRecentDirectory = OnlyDirectory
                ExportSettingChanged = True
            End If
            If ExportSettingChanged Then
                modGlobal.AddInSettings.SaveToRegistry()
            End If

            ' Save the export language selection from the dialog into the project settings
            For Each pi As ProjectInfoEx In ActiveProjects
                For Each ci As MyCultureInfo In pi.Languages
                    ' Each project language copies its Selected flag from the matching
                    ' ActiveLanguages entry, matched by IETF tag. A language with no match is
                    ' logged and keeps its previous flag.
                    Dim ciActive = ActiveLanguages.GetByIetfTag(ci.IetfTag)
                    If ciActive Is Nothing Then
                        Log("Language {0} missing in ActiveLanguages", ci.IetfTag)
                    Else
                        ci.Selected = ciActive.Selected
                    End If
                Next
            Next
            ' Passes the current project, target path, project name and the five option flags to
            ' the selected format. Its Boolean result decides whether the dialog closes.
            Result = Await ExcelFormat.ExportToWorksheet(mMLProject, fnSpreadsheetFile.FileName, mMLProject.ProjectName, cbResourceFallback.Checked, cbOnlyForStatus.Checked, cbBackgroundColours.Checked, cbEscapeSequences.Checked, cbExportNonSelected.Checked)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            btCancel.Enabled = True
            btHelp.Enabled = True
            btExport.Enabled = True
            ' Re-enables the format combo only in single-project mode, and cbExportNonSelected
            ' only for the structured format. This restores the same rules the click and selection
            ' handlers apply.
            cboFormat.Enabled = rbSingleProject.Checked
            cbResourceFallback.Enabled = True
            cbOnlyForStatus.Enabled = True
            cbBackgroundColours.Enabled = True
            cbEscapeSequences.Enabled = True
            cbExportNonSelected.Enabled = TypeOf ExcelFormat Is clsOpenXmlStructuredFormat
            fnSpreadsheetFile.Enabled = True
            dgvLanguages.Enabled = True
            Cursor = Cursors.Default
        End Try
        ' When the export fails or throws, Result stays False and the dialog stays open for
        ' another try. On success, setting DialogResult to OK ends the modal ShowDialog.
        If Result Then
            Response = DialogResult.OK
            DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub

End Class
