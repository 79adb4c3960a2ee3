' Runs a modal dialog that opens an .xlsx workbook with the Open XML SDK, lists its worksheets,
' works out which of several spreadsheet layouts the chosen sheet uses and imports the selected
' languages into the project. ShowExcelImport prepares the candidate formats and a default file
' path, then blocks in ShowDialog. While the dialog is open, opening a file fills the worksheet
' list, choosing a sheet runs format detection and loads its language list, and ticking languages
' enables Import. The Exl fields hold the open workbook, are shared by these handlers and are
' released together by CloseExcelFile. After an import, the changed string IDs are grouped by
' project name and copied into controls, source files and resources before the dialog closes with
' OK.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic
Imports Wintellect.PowerCollections
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports EnvDTE
Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangServices

Partial Class frmExcelCommonImport

    ''' <summary>
    ''' One spreadsheet row paired with a string ID; NewId starts equal to OldId and only differs
    ''' once something reassigns it.
    ''' </summary>
    Private Class ExcelLineInfo
        Public Row As Integer
        Public OldId As Integer
        Public NewId As Integer

        Public Sub New(r As Integer, o As Integer)
            Row = r
            OldId = o
            NewId = o
        End Sub
    End Class
    ''' <summary>
    ''' Wraps a Sheet so the worksheet combo box can hold it and display the sheet name, because
    ''' ToString returns Name.
    ''' </summary>
    Private Class SheetWrapper
        Public Property Sheet As Sheet
        Public Sub New(ExlSheet As Sheet)
            ' Assigns the auto-implemented backing field of the Sheet property directly.
            _Sheet = ExlSheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _Sheet.Name.Value
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class
    ''' <summary>
    ''' Returned by ShowExcelImport; it stays Cancel unless the import handler reaches its Finally
    ''' block, which sets OK.
    ''' </summary>
    Private Response As System.Windows.Forms.DialogResult
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' When True, cbProjectDirectory_CheckedChanged leaves the proposed file name untouched.
    ''' </summary>
    Private InternalChange As Boolean = False

    Private mIsLicensed As Boolean
    ''' <summary>
    ''' Receives the import's language-added flag and is handed back through the ByRef parameter of
    ''' ShowExcelImport.
    ''' </summary>
    Private mLangAdded As Boolean

    ''' <summary>
    ''' Open XML objects for the workbook that is currently open, in the chain document, workbook
    ''' part, workbook, then the sheet chosen in cboTables with its worksheet part and worksheet;
    ''' CloseExcelFile clears all of them together.
    ''' </summary>
    Private ExlDocument As SpreadsheetDocument = Nothing
    Private ExlBookPart As WorkbookPart = Nothing
    Private ExlBook As Workbook = Nothing
    Private ExlSheet As Sheet = Nothing
    Private ExlSheetPart As WorksheetPart = Nothing
    Private ExlWorksheet As Worksheet = Nothing


    ''' <summary>
    ''' Languages found for the current sheet or workbook, bound to the grid through bsImportLang;
    ''' Nothing until a sheet is chosen and whenever no format matched.
    ''' </summary>
    Private mLangs As List(Of clsImportLangListItem)
    ''' <summary>
    ''' Candidate formats; list order is detection priority.
    ''' </summary>
    Private ExcelFormats As List(Of ifSpreadsheet)
    ''' <summary>
    ''' Format detected for the selected sheet; declared WithEvents so its progress events drive
    ''' spProgress.
    ''' </summary>
    Private WithEvents ExcelFormat As ifSpreadsheet
    ''' <summary>
    ''' Entry point: resets per-run state, builds the format list, proposes a default file path and
    ''' shows the dialog modally. Returns OK once the import handler has run, and reports through
    ''' LanguageAdded whether the import added a language.
    ''' </summary>
    Public Function ShowExcelImport(MLProject As ProjectInfoEx, IsLicensed As Boolean, ByRef LanguageAdded As Boolean) As DialogResult

        Try
            mMLProject = MLProject
            mLangAdded = False
            mIsLicensed = IsLicensed
            Response = System.Windows.Forms.DialogResult.Cancel
            ' Order matters: GetExcelFormat keeps the first format whose check passes, so earlier
            ' entries win over later ones and the simple format is tried last.
            ExcelFormats = New List(Of ifSpreadsheet)
            ExcelFormats.Add(New clsOpenXmlMultipleProjectSimple)
            ExcelFormats.Add(New clsOpenXmlStructuredFormat)
            ExcelFormats.Add(New clsOpenXmlStandardFormat)
            Dim f As ifSpreadsheet = New clsOpenXmlSimpleFormat
            ExcelFormats.Add(f)
            Dim path As String
            ' With one active project the default file is named after the project; with several it
            ' is named after the solution file. The directory is either the project data directory
            ' or the last used directory, depending on the general setting, e.g. project Demo
            ' gives DataDirectory\Demo.xlsx.
            If ActiveProjects.Count = 1 Then
                If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                    path = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                Else
                    path = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                End If
            Else
                If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                    path = mMLProject.DataDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                Else
                    path = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                End If
            End If
            fnSpreadsheetFile.FileName = path
            cbUpdateStatusOfAll.Checked = AddInSettings.ImportSetStatusOfAllTexts
            cbEscapeSequences.Checked = MLProject.ReallyShowEscapeSequences
            ' Blocks until the form closes; the handlers below do all the work while it is open.
            Me.ShowDialog(controlToolWindow)

            ' Releases the workbook in case the dialog was closed without importing.
            CloseExcelFile()

            LanguageAdded = mLangAdded

        Catch ex As Exception
            ' On an exception Response keeps its current value, normally Cancel, and LanguageAdded
            ' is not assigned.
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error in Excel Import dialog")
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Closes the document and clears every dependent reference so no handler touches parts of a
    ''' closed package; does nothing when no workbook is open.
    ''' </summary>
    Private Sub CloseExcelFile()
        If ExlDocument IsNot Nothing Then
            Log("Closing Excel workbook")
            ExlDocument.Close()
            ExlDocument = Nothing
            ExlBookPart = Nothing
            ExlBook = Nothing
            ExlSheet = Nothing
            ExlSheetPart = Nothing
            ExlWorksheet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles both the Open button and a file picked through the browse dialog. Any previously
    ''' open workbook is closed first, so at most one document is held at a time.
    ''' </summary>
    Private Async Sub btOpenSpreadsheet_Click(sender As Object, e As EventArgs) Handles btOpenSpreadsheet.Click, fnSpreadsheetFile.FileSelectedViaBrowse
        Try
            CloseExcelFile()
            Dim FileName As String = fnSpreadsheetFile.FileName
            ' An empty file name is ignored silently, while a name for a missing file produces a
            ' message.
            If FileName.HasContent Then
                If File.Exists(FileName) Then
                    Dim FileDir As String = Path.GetDirectoryName(fnSpreadsheetFile.FileName)
                    ' Remembers the directory for the recent-directory default and writes the
                    ' registry only when the directory changed.
                    If AddInSettings.ExcelRecentDirectory <> FileDir Then
                        AddInSettings.ExcelRecentDirectory = FileDir
                        AddInSettings.SaveToRegistry()
                    End If
                    LogHorizontalLine()
                    Log("Opening Excel workbook " & FileName)
                    LogHorizontalLine()
                    ' The factory gives the SDK a relationship error handler for each package, so
                    ' relationship targets that are not valid URIs go through that handler instead
                    ' of failing the open.
                    Dim settings As New OpenSettings With {
                        .RelationshipErrorHandlerFactory = Function(package As OpenXmlPackage) New UriRelationshipErrorHandler()
                    }
                    ' Opened editable, as the second argument is True.
                    ExlDocument = SpreadsheetDocument.Open(FileName, True, settings)
                    ExlBookPart = ExlDocument.WorkbookPart
                    ExlBook = ExlBookPart.Workbook
                    Dim ProjectName As String = mMLProject.Project.Name
                    Dim SelIndex As Integer = -1
                    With cboTables.Items
                        .Clear()
                        ' Lists every sheet except one named Macros, compared case-insensitively.
                        ' A sheet whose name equals the project name exactly, compared
                        ' case-sensitively, is preselected; otherwise the first listed sheet is.
                        For Each ws As Sheet In ExlBook.Descendants(Of Sheet)()
                            If String.Compare(ws.Name.Value, "Macros", True) <> 0 Then
                                Dim idx As Integer = .Add(New SheetWrapper(ws))
                                If ws.Name.Value = ProjectName Then
                                    SelIndex = idx
                                End If
                            End If
                        Next
                    End With
                    ' Setting SelectedIndex raises SelectedIndexChanged, which loads the sheet and
                    ' detects its format.
                    If SelIndex = -1 Then
                        cboTables.SelectedIndex = 0
                    Else
                        cboTables.SelectedIndex = SelIndex
                    End If
                Else
                    Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(528, "File does not exist: {0}"), FileName))
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error opening Excel Spreadsheet")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the chosen sheet to its worksheet part through the relationship Id and clears the
    ''' language grid. It then detects the format and asks it for languages: from the whole workbook
    ''' for multi-sheet formats, otherwise from this sheet only.
    ''' </summary>
    Private Sub cboTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTables.SelectedIndexChanged
        Try
            If cboTables.SelectedItem IsNot Nothing Then
                Dim lw As SheetWrapper = TryCast(cboTables.SelectedItem, SheetWrapper)
                ExlSheet = lw.Sheet
                ExlSheetPart = DirectCast(ExlBookPart.GetPartById(CType(ExlSheet.Id, String)), WorksheetPart)
                ExlWorksheet = ExlSheetPart.Worksheet
                Dim ExlSheetName = ExlSheet.Name.Value
                ' The data source is detached before mLangs is replaced so the grid is not left
                ' bound to the previous list.
                bsImportLang.DataSource = Nothing
                bsImportLang.Clear()
                mLangs = Nothing

                GetExcelFormat()
                If ExcelFormat IsNot Nothing Then
                    If ExcelFormat.MultipleWorksheet Then
                        mLangs = ExcelFormat.GetLanguagesFromWorkbook(mMLProject, ExlBookPart)
                    Else
                        mLangs = ExcelFormat.GetLanguagesFromWorksheet(mMLProject, ExlBookPart, ExlSheetPart)
                    End If
                End If
                bsImportLang.DataSource = mLangs
                dgvLanguages.Refresh()

                ' Re-evaluates the Import button for the new list; with no detected format mLangs
                ' is Nothing and Import stays disabled.
                CheckSelectedLanguages()

            End If


        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error opening Excel Spreadsheet")
        End Try
    End Sub

    ''' <summary>
    ''' Each edit in the language grid re-runs the check, so Import follows the current selection.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Try
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error opening Excel Spreadsheet")
        End Try
    End Sub

    ''' <summary>
    ''' Handling DataError suppresses the grid's default error dialog, so the error is only logged.
    ''' </summary>
    Private Sub dgvLanguages_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvLanguages.DataError
        Log("dgvLanguages_DataError")
    End Sub
    ''' <summary>
    ''' Enables Import when at least one language in mLangs is selected; a Nothing or empty list, or
    ''' no selection, disables it.
    ''' </summary>
    Private Sub CheckSelectedLanguages()
        Dim hasContent As Boolean = False
        If mLangs IsNot Nothing Then
            For Each li As clsImportLangListItem In mLangs
                If li.Selected Then
                    hasContent = True
                    Exit For
                End If
            Next
        End If
        btImport.Enabled = hasContent
    End Sub
    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            ' Opens the help file at the keyword assigned to this form.
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub frmExcelCommonImport_Load(sender As Object, e As EventArgs) Handles Me.Load
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
    End Sub

    ''' <summary>
    ''' Applies localized captions and tooltips; each ml_string call takes a string number and the
    ''' default English text. It is re-run on every LanguageChanged event.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(1514, "Excel Import (all formats)")
        btCancel.Text = ml_string(43, "Cancel")
        btHelp.Text = ml_string(44, "Help")
        btImport.Text = ml_string(109, "Import")
        btLangAll.Text = ml_string(123, "All")
        tt.SetToolTip(btLangAll, ml_string(1666, "Select all languages"))
        btLangInvert.Text = ml_string(125, "Invert")
        tt.SetToolTip(btLangInvert, ml_string(1664, "Toggle language selection"))
        btLangNone.Text = ml_string(124, "None")
        tt.SetToolTip(btLangNone, ml_string(1665, "Deselect all languages"))
        btOpenSpreadsheet.Text = ml_string(1143, "Open Excel file")
        cbEscapeSequences.Text = ml_string(1717, "Use escape sequences")
        tt.SetToolTip(cbEscapeSequences, ml_string(1719, "Convert C-Syntax escape sequences"))
        tt.SetToolTip(cbProjectDirectory, ml_string(3843, "Use project directory or recent directory."))

        cbUpdateStatusOfAll.Text = ml_string(1419, "Update status of all texts (even if not modified)")
        tt.SetToolTip(cbUpdateStatusOfAll, ml_string(1420, "Set the status of all imported texts to 'spreadsheet import', even if they are not actually modified."))
        colIetfTag.HeaderText = ml_string(1236, "IETF Tag")
        colInProject.HeaderText = ml_string(978, "In Project")
        colLanguage.HeaderText = ml_string(396, "Language")
        fnSpreadsheetFile.DialogTitle = ml_string(331, "Excel Import")
        fnSpreadsheetFile.Filter = ml_string(3889, "Excel Files (*.xlsx;*.xlsm)|*.xlsx;*.xlsm|All Files (*.*)|*.*")
        lbFormatCaption.Text = ml_string(1512, "Format")
        lblSpreadsheetFile.Text = ml_string(969, "Spreadsheet File")
        lblTables.Text = ml_string(1142, "Worksheets")
        lblTitle.Text = ml_string(331, "Excel Import")
    End Sub

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' Subscribes so the captions follow a runtime language switch; the Disposed handler
        ' removes it so the shared event stops referencing this form.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    ''' <summary>
    ''' Tries each format in list order against the current workbook and sheet and keeps the first
    ''' that matches. Multi-sheet formats use the workbook check, the others the worksheet check. An
    ''' exception during detection leaves ExcelFormat Nothing, which is shown as Unknown.
    ''' </summary>
    Private Sub GetExcelFormat()
        ExcelFormat = Nothing
        Try
            For Each ef As ifSpreadsheet In ExcelFormats
                Dim valid As Boolean
                If ef.MultipleWorksheet Then
                    valid = ef.CheckWorkbookFormat(ExlBookPart, ExlSheetPart)
                Else
                    valid = ef.CheckWorksheetFormat(ExlBookPart, ExlSheetPart)
                End If
                If valid Then
                    ExcelFormat = ef
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error detecting the format of the excel file")
        End Try

        If ExcelFormat Is Nothing Then
            lbFormat.Text = ml_string(834, "Unknown")
        Else
            lbFormat.Text = ExcelFormat.Name
        End If
    End Sub
    ''' <summary>
    ''' The order of the two assignments keeps Value assigned while the larger of the old and new
    ''' maximum applies: a growing Max is raised first, a shrinking one is lowered after Value.
    ''' Example: old maximum 100, Max 500 and Value 300 raise the maximum before 300 is set.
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

    Private Sub frmExcelCommonImport_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    ''' <summary>
    ''' Flips each language's selection, then repaints the grid so the changed flags show and
    ''' re-checks the Import button; does nothing before a language list exists.
    ''' </summary>
    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            If mLangs Is Nothing Then Exit Sub
            For Each lang In mLangs
                lang.Selected = Not lang.Selected
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Gives every language the same selection and is shared by the All and None buttons; does
    ''' nothing before a language list exists.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)
        Try
            If mLangs Is Nothing Then Exit Sub
            For Each lang In mLangs
                lang.Selected = Value
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the proposed file path when the directory option is toggled. It uses the project
    ''' name with one active project and the solution name otherwise. Checked means the project data
    ''' directory for one project and the solution's directory for several.
    ''' </summary>
    Private Sub cbProjectDirectory_CheckedChanged(sender As Object, e As EventArgs) Handles cbProjectDirectory.CheckedChanged
        Try
            If InternalChange Then Exit Sub
            Dim path As String
            If ActiveProjects.Count = 1 Then
                If cbProjectDirectory.Checked Then
                    path = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                Else
                    path = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".xlsx"
                End If
            Else
                If cbProjectDirectory.Checked Then
                    path = System.IO.Path.GetDirectoryName(oDte.Solution.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                Else
                    path = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".xlsx"
                End If
            End If
            fnSpreadsheetFile.FileName = path
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the import with the detected format, then pushes the changed strings into each affected
    ''' project's controls, source files and resources. Buttons stay disabled during the awaits so
    ''' the dialog cannot be closed or restarted mid-import. Any exception is held until the
    ''' controls are restored, then shown, and the dialog closes with OK in every case.
    ''' </summary>
    Private Async Sub btImport_Click(sender As Object, e As EventArgs) Handles btImport.Click
        Dim ImportError As Exception = Nothing
        ' Async methods cannot take ByRef parameters, so the language-added flag reaches the
        ' format's import methods in a Ref wrapper seeded with the current value.
        Dim LangAdded As New MultiLangCommon.Ref(Of Boolean)(mLangAdded)
        Try
            Me.Cursor = Cursors.WaitCursor
            btOpenSpreadsheet.Enabled = False
            btCancel.Enabled = False
            btHelp.Enabled = False
            btImport.Enabled = False
            ' Collects the string IDs the import changed, keyed by project name; False disallows
            ' duplicate IDs under one key.
            Dim ModifiedIds As New OrderedMultiDictionary(Of String, Integer)(False)
            ' With no detected format or no open workbook nothing is imported, but the loop below
            ' still runs over the empty dictionary and the dialog still closes.
            If ExcelFormat IsNot Nothing Then
                If ExcelFormat.MultipleWorksheet Then
                    If ExlBookPart IsNot Nothing Then
                        Await ExcelFormat.ImportFromWorkbook(mMLProject, ExlBookPart, cbUpdateStatusOfAll.Checked, cbEscapeSequences.Checked, mLangs, LangAdded, ModifiedIds)
                    End If
                Else
                    If ExlBookPart IsNot Nothing AndAlso ExlSheetPart IsNot Nothing Then
                        Await ExcelFormat.ImportFromWorksheet(mMLProject, ExlBookPart, ExlSheetPart, cbUpdateStatusOfAll.Checked, cbEscapeSequences.Checked, mLangs, LangAdded, ModifiedIds)
                    End If
                End If
            End If
            mLangAdded = LangAdded.Value

            ' Keys are matched to active projects ignoring case by comparing upper-case names;
            ' unknown names and empty ID sets are skipped.
            For Each kv As KeyValuePair(Of String, ICollection(Of Integer)) In ModifiedIds
                Dim KeyName As String = kv.Key
                Dim UpperName As String = KeyName.ToUpper()
                Dim ImportProject As ProjectInfoEx = ActiveProjects.Find(Function(mlp As ProjectInfoEx) mlp.ProjectName.ToUpper() = UpperName)
                If ImportProject IsNot Nothing AndAlso kv.Value.Count > 0 Then
                    ' Sets the shared CopyInfo source to the selected language, taken from the
                    ' project's original language, before the copy calls below.
                    CopyInfo.SourceSelect = enumCopySelect.ctSelectedLang
                    CopyInfo.SourceLang = Await ImportProject.OriginalLanguageAsync()

                    ' Controls
                    Dim rows As New List(Of clsLanguageGridRow)
                    ' Finds grid rows for the changed IDs and reduces them to distinct component
                    ' names in first-seen order, so each form or control is copied once even when
                    ' several of its strings changed. Web projects take the HTML variant.
                    GetEnabledNodesForProjectStringIDs(ImportProject, tgvControlsGlobal.Nodes, kv.Value, rows)
                    Dim Components As New OrderedSet(Of String)
                    For Each row As clsLanguageGridRow In rows
                        Components.Add(row.ComponentName)
                    Next
                    For Each ComponentName As String In Components
                        Dim fc As clsFormOrControl = ImportProject.FormsAndControls.FindByInternalName(ComponentName)
                        If fc IsNot Nothing Then
                            If ImportProject.WebProject Then
                                Await controlToolWindow.CopyToCurrentForHTMLAsync(fc, False, kv.Value)
                            Else
                                Await controlToolWindow.CopyToCurrentForControlsAsync(fc, False, kv.Value)
                            End If
                        End If
                    Next

                    ' Source code
                    rows = New List(Of clsLanguageGridRow)
                    ' Same steps for the source-code grid, but names resolve to files through an
                    ' asynchronous lookup.
                    GetEnabledNodesForProjectStringIDs(ImportProject, tgvSourceGlobal.Nodes, kv.Value, rows)
                    Components = New OrderedSet(Of String)
                    For Each row As clsLanguageGridRow In rows
                        Components.Add(row.ComponentName)
                    Next
                    For Each ComponentName As String In Components
                        Dim SourceFile As clsFile = Await ImportProject.FormsAndControls.Files.FindByInternalName(ComponentName)
                        If SourceFile IsNot Nothing Then
                            Await controlToolWindow.CopyToCurrentForSourceAsync(SourceFile, kv.Value)
                        End If
                    Next

                    ' Resources
                    rows = New List(Of clsLanguageGridRow)
                    ' Same steps again for the resources grid.
                    GetEnabledNodesForProjectStringIDs(ImportProject, tgvResourcesGlobal.Nodes, kv.Value, rows)
                    Components = New OrderedSet(Of String)
                    For Each row As clsLanguageGridRow In rows
                        Components.Add(row.ComponentName)
                    Next
                    For Each ComponentName As String In Components
                        Dim fc As clsFormOrControl = ImportProject.FormsAndControls.FindByInternalName(ComponentName)
                        If fc IsNot Nothing Then
                            Await controlToolWindow.CopyToCurrentForResourcesAsync(fc, kv.Value)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ImportError = ex
        Finally
            ' Copied again here so a flag set before a failure is still reported.
            mLangAdded = LangAdded.Value
            ' The workbook is closed whether or not the import succeeded.
            CloseExcelFile()
            btOpenSpreadsheet.Enabled = True
            btCancel.Enabled = True
            btHelp.Enabled = True
            btImport.Enabled = True
            Me.Cursor = Cursors.Default
            ' OK is returned even when the import failed; the error dialog below reports the
            ' failure.
            Response = System.Windows.Forms.DialogResult.OK
        End Try
        If ImportError IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(ImportError, "Unhandled error performing Excel Import")
        End If
        ' Closing ends ShowDialog in ShowExcelImport, which then closes the workbook and returns
        ' Response.
        Me.Close()
    End Sub

End Class
