' Imports translations from an OpenDocument spreadsheet (.ods) into one or more translation
' projects through a modal dialog. ShowOpenDocumentImport proposes a file name and shows the form.
' Opening the file reads the first table to fill the language grid, which is bound to mLangs: row
' 0 holds the headers and row 1 holds an LCID for each language column. Import then walks rows 2
' onward. Column 0 holds the StringID, and in a multi-project sheet column 1 holds the project
' name. For each row it stores or drops the text of each selected language, adding missing project
' languages when needed. The document and table stay in mDoc and mTable between the open step and
' the import step, and the changed StringIDs are then copied into the controls, source and
' resource grids of the tool window.
Imports MultiLangServices
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangBase
Imports MultiLangCommon
Imports Wintellect.PowerCollections

''' <summary>
''' Dialog form whose fields carry the loaded spreadsheet and the language choices from the open
''' step to the import step.
''' </summary>
Friend Class frmOpenDocumentImport

    ''' <summary>
    ''' Project the dialog was opened for, used for default file names, for language checks in
    ''' single-project sheets and as the project name for every row of such a sheet.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    Private mIsLicensed As Boolean
    ''' <summary>
    ''' Set once the import adds a language to any project, and handed back to the caller through
    ''' the LanguageAdded argument.
    ''' </summary>
    Private mLangAdded As Boolean
    ''' <summary>
    ''' When True, cbProjectDirectory_CheckedChanged leaves the file name box untouched.
    ''' </summary>
    Private InternalChange As Boolean = False

    ''' <summary>
    ''' One entry per usable language column of the spreadsheet, in column order, bound to
    ''' dgvLanguages so that the Selected flags are edited in the grid.
    ''' </summary>
    Private mLangs As List(Of clsImportLangListItem)
    ''' <summary>
    ''' True when the header cell in column 1 reads Project; each data row then names its target
    ''' project in column 1, and languages are checked against all active languages.
    ''' </summary>
    Private mMultipleProject As Boolean

    ''' <summary>
    ''' Loaded spreadsheet; Nothing until a file is opened, and reset by CloseSpreadsheetFile before
    ''' each open.
    ''' </summary>
    Private mDoc As AODL.Document.SpreadsheetDocuments.SpreadsheetDocument
    ''' <summary>
    ''' Table the import reads, set to the first table of mDoc when the file is opened.
    ''' </summary>
    Private mTable As AODL.Document.Content.Tables.Table

    'Show Open Document Import
    Public Function ShowOpenDocumentImport(MLProject As ProjectInfoEx, IsLicensed As Boolean, ByRef LanguageAdded As Boolean) As DialogResult

        ' Starts as Cancel, so closing the form without importing reports Cancel to the caller.
        DialogResult = DialogResult.Cancel
        mMLProject = MLProject
        mLangAdded = False
        mIsLicensed = IsLicensed

        Dim sDefaultFile As String
        ' With a single active project the file is named after the project; otherwise it is named
        ' after the solution file, so a solution App.sln yields App.ods, either next to the
        ' solution or in the recent directory.
        If (ActiveProjects.Count() = 1) Then
            If (GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory) Then
                sDefaultFile = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".ods"
            Else
                sDefaultFile = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
            End If
        Else
            If (GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory) Then
                sDefaultFile = System.IO.Path.GetDirectoryName(oDte.Solution.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
            Else
                sDefaultFile = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
            End If
        End If
        ' Only proposes the path; the file is not read until Open Spreadsheet is clicked.
        fnSpreadsheetFile.FileName = sDefaultFile

        ' Both options start from stored settings, and the status option is written back when the
        ' import runs.
        cbUpdateStatusOfAll.Checked = AddInSettings.ImportSetStatusOfAllTexts
        cbEscapeSequences.Checked = MLProject.ReallyShowEscapeSequences
        ' Blocks until the form closes, so mLangAdded holds its final value when it is copied out.
        Me.ShowDialog(controlToolWindow)
        LanguageAdded = mLangAdded
        ShowOpenDocumentImport = DialogResult
    End Function

    ''' <summary>
    ''' Drops the references to the document and table, so no table from a previous file remains
    ''' after a failed open.
    ''' </summary>
    Private Sub CloseSpreadsheetFile()
        mTable = Nothing
        mDoc = Nothing
    End Sub

    ''' <summary>
    ''' Opens the help file at this form's keyword; errors are shown in a dialog instead of leaving
    ''' the click event.
    ''' </summary>
    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    'get the text from a particular cell on a spreadsheet row
    Private Function SimpleTextFromCellOnRow(ByVal Ro As AODL.Document.Content.Tables.Row, ByVal Col As Integer) As String
        ' Returns empty text when the column lies beyond the row's cells, when the cell has no
        ' content, when its first item is not a paragraph, or when that paragraph has no text.
        ' Only the first text piece of the first paragraph is read, so a cell split into several
        ' formatted spans yields just the first span.
        SimpleTextFromCellOnRow = ""
        If Col < Ro.CellCollection.Count Then
            Dim Cells As AODL.Document.Content.IContentCollection = Ro.CellCollection.Item(Col).Content
            If Cells.Count > 0 Then
                Dim para As AODL.Document.Content.Text.Paragraph = TryCast(Cells.Item(0), AODL.Document.Content.Text.Paragraph)
                If Not para Is Nothing Then
                    If para.TextContent.Count > 0 Then
                        If Not para.TextContent.Item(0).Text Is Nothing Then
                            SimpleTextFromCellOnRow = para.TextContent.Item(0).Text
                        End If
                    End If
                End If
            End If
        End If
    End Function

    Private Sub frmOpenDocumentImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
    End Sub

    Private Sub LanguageChangedHandler()
        ml_UpdateControls()
    End Sub

    ''' <summary>
    ''' Sets every caption and tooltip from ml_string, passing a numeric key together with the
    ''' English fallback text. It runs from the constructor and on each LanguageChanged event, so
    ''' the captions follow a change of UI language while the form exists.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'renewing users controls
        Me.Text = ml_string(973, "OpenDocument Import")
        Me.btCancel.Text = ml_string(43, "Cancel")
        Me.btHelp.Text = ml_string(44, "Help")
        Me.btImport.Text = ml_string(109, "Import")
        Me.btLangAll.Text = ml_string(123, "All")
        Me.tt.SetToolTip(Me.btLangAll, ml_string(1666, "Select all languages"))
        Me.btLangInvert.Text = ml_string(125, "Invert")
        Me.tt.SetToolTip(Me.btLangInvert, ml_string(1664, "Toggle language selection"))
        Me.btLangNone.Text = ml_string(124, "None")
        Me.tt.SetToolTip(Me.btLangNone, ml_string(1665, "Deselect all languages"))
        Me.btOpenSpreadsheet.Text = ml_string(974, "Open Spreadsheet file")
        Me.cbEscapeSequences.Text = ml_string(1717, "Use escape sequences")
        Me.tt.SetToolTip(Me.cbEscapeSequences, ml_string(1719, "Convert C-Syntax escape sequences"))
        Me.tt.SetToolTip(Me.cbProjectDirectory, ml_string(3843, "Use project directory or recent directory."))
        Me.cbUpdateStatusOfAll.Text = ml_string(1419, "Update status of all texts (even if not modified)")
        Me.colIetfTag.HeaderText = ml_string(1236, "IETF Tag")
        Me.colLanguage.HeaderText = ml_string(396, "Language")
        Me.fnSpreadsheetFile.DialogTitle = ml_string(972, "OpenDocument Spreadsheet Export")
        Me.fnSpreadsheetFile.Filter = ml_string(971, "OpenDocument spreadsheet files (*.ods)|*.ods|All files (*.*)|*.*")
        Me.lblExcelFile.Text = ml_string(969, "Spreadsheet File")
        Me.lblOpenSource.Text = ml_string(970, "This function uses the AODL Library from the ODF Toolkit under the GNU Lesser General Public License")
        Me.lblSubtitle.Text = ml_string(975, "from the OpenOffice Spreadsheet format (.ods)")
        Me.lblTables.Text = ml_string(976, "Tables")
        Me.lblTitle.Text = ml_string(973, "OpenDocument Import")
    End Sub

    ''' <summary>
    ''' Captions are set right after InitializeComponent, so the designer text is replaced before
    ''' the form is first shown.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The shared LanguageChanged event keeps a reference to this form until the Disposed
        ' handler removes it.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    Private Sub frmOpenDocumentImport_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Unsubscribing here lets a closed form be collected and stops caption updates on a
        ' disposed form.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Keeps the Import button in step with check box edits made in the grid.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        CheckSelectedLanguages()
    End Sub

    ''' <summary>
    ''' Grid data errors are only logged, so no error dialog interrupts the user.
    ''' </summary>
    Private Sub dgvLanguages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvLanguages.DataError
        Log("dgvLanguages_DataError")
    End Sub

    ''' <summary>
    ''' Enables Import when at least one language is selected, stopping at the first selected one
    ''' because the count only needs to be non-zero. Before any spreadsheet is opened mLangs is
    ''' Nothing, and Import stays disabled.
    ''' </summary>
    Private Sub CheckSelectedLanguages()
        Dim EnableCount = 0
        If Not mLangs Is Nothing Then
            For Each l In mLangs
                If l.Selected Then
                    EnableCount = 1
                    Exit For
                End If
            Next
        End If
        btImport.Enabled = (EnableCount > 0)
    End Sub

    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    ''' <summary>
    ''' Flips each Selected flag in mLangs directly; Refresh is needed because a plain List raises
    ''' no change notices for the bound grid.
    ''' </summary>
    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            For Each l In mLangs
                l.Selected = Not l.Selected
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every language to Value, then repaints the grid and re-evaluates the Import button.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)
        Try
            For Each l In mLangs
                l.Selected = Value
            Next
            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the proposed file name with the same single-project or solution rule as
    ''' ShowOpenDocumentImport, but picks the folder from the check box instead of the stored
    ''' directory mode.
    ''' </summary>
    Private Sub cbProjectDirectory_CheckedChanged(sender As Object, e As EventArgs) Handles cbProjectDirectory.CheckedChanged
        Try
            If Not InternalChange Then
                Dim sFile As String
                If (ActiveProjects.Count() = 1) Then
                    If (cbProjectDirectory.Checked) Then
                        sFile = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".ods"
                    Else
                        sFile = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
                    End If
                Else
                    If (cbProjectDirectory.Checked) Then
                        sFile = System.IO.Path.GetDirectoryName(oDte.Solution.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
                    Else
                        sFile = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
                    End If
                End If
                fnSpreadsheetFile.FileName = sFile
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the spreadsheet named in the file box and rebuilds the language list. mLangs and the
    ''' project flag are reset first, so a missing or unreadable file leaves an empty grid and a
    ''' disabled Import button.
    ''' </summary>
    Private Async Sub btOpenSpreadsheet_Click(sender As Object, e As EventArgs) Handles btOpenSpreadsheet.Click
        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Log("Reading languages from spreadsheet")
            mLangs = New List(Of clsImportLangListItem)
            mMultipleProject = False
            cboTables.Items.Clear()
            ' mDoc stays Nothing when the file name is empty or the file is missing, which the
            ' next test catches.
            Await OpenSpreadsheetFileAsync()
            If mDoc IsNot Nothing AndAlso mDoc.IsLoadedFile Then
                ' All tables are listed, but language detection and import use only the first one.
                For Each t As AODL.Document.Content.Tables.Table In mDoc.TableCollection
                    cboTables.Items.Add(t)
                Next

                If mDoc.TableCount > 0 Then
                    mTable = mDoc.TableCollection.Item(0)
                    cboTables.SelectedItem = mTable
                    ' Both the header row and the LCID row are needed; with fewer rows no
                    ' languages are found.
                    If mTable.RowCollection.Count >= 2 Then
                        Dim Trans As AODL.Document.Content.Tables.Row
                        Dim Langs As AODL.Document.Content.Tables.Row
                        Langs = mTable.RowCollection(0)
                        Trans = mTable.RowCollection(1)
                        ' Only columns present in both rows are examined; for example, 6 header
                        ' cells and 4 LCID cells give columns 1 to 3. Column 0 is skipped because
                        ' it holds the StringIDs.
                        Dim ColCount = Langs.CellCollection.Count
                        If ColCount > Trans.CellCollection.Count Then
                            ColCount = Trans.CellCollection.Count
                        End If
                        Dim Col As Integer
                        Dim cell As String

                        For Col = 1 To ColCount - 1
                            SimpleTextFromCellOnRow(Langs, Col)
                            cell = SimpleTextFromCellOnRow(Trans, Col)
                            ' A header of Project in column 1, compared trimmed and ignoring case,
                            ' marks a multi-project sheet, and that column is not a language;
                            ' otherwise column 1 is treated like any other language column.
                            If Col = 1 AndAlso String.Compare(SimpleTextFromCellOnRow(Langs, 1).Trim, "Project", True) = 0 Then
                                mMultipleProject = True
                            Else
                                ' Only numeric LCID cells define a language; empty or non-numeric
                                ' cells leave that column out.
                                If cell.Length > 0 AndAlso IsNumeric(cell) Then
                                    Dim LCID As Integer = cell
                                    Dim LangExists As Boolean
                                    ' For a multi-project sheet existence is checked against all
                                    ' active languages, otherwise against the dialog's own
                                    ' project.
                                    If mMultipleProject Then
                                        LangExists = ActiveLanguages.ExistsByLCID(LCID)
                                    Else
                                        LangExists = mMLProject.Languages.ExistsByLCID(LCID)
                                    End If
                                    Try
                                        ' An LCID that .NET cannot turn into a culture throws
                                        ' here, and the Catch skips that column.
                                        Dim c As New Globalization.CultureInfo(LCID)

                                        Dim NewItem As New clsImportLangListItem(c, LangExists, Col)
                                        ' The project's original language starts unselected, so
                                        ' importing it needs an explicit choice.
                                        If mMLProject.IsOriginalLanguage(c) Then
                                            NewItem.Selected = False
                                        End If
                                        mLangs.Add(NewItem)
                                    Catch ex1 As Exception
                                        'unable to add language
                                        Continue For
                                    End Try
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' The columns come from the designer, not from clsImportLangListItem properties, and
            ' rebinding to the new list removes the languages of a previous file.
            dgvLanguages.AutoGenerateColumns = False
            dgvLanguages.DataSource = mLangs
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Discards any previously loaded document, then loads the named file. The file's folder
    ''' becomes the recent directory, and it is saved to the registry only when it differs from the
    ''' stored one.
    ''' </summary>
    Private Async Function OpenSpreadsheetFileAsync() As Task
        CloseSpreadsheetFile()

        Dim FileNm As String = fnSpreadsheetFile.FileName
        If FileNm.Length > 0 Then
            If System.IO.File.Exists(FileNm) Then
                Dim sPath = System.IO.Path.GetDirectoryName(fnSpreadsheetFile.FileName)
                If AddInSettings.ExcelRecentDirectory <> sPath Then
                    AddInSettings.ExcelRecentDirectory = sPath
                    AddInSettings.SaveToRegistry()
                End If
                Log("Opening Spreadsheet " & FileNm)
                mDoc = New AODL.Document.SpreadsheetDocuments.SpreadsheetDocument
                mDoc.Load(FileNm)
            Else
                ' A missing file yields a message and leaves mDoc Nothing.
                Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(528, "File does not exist: {0}"), FileNm))
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs the import for every project the sheet refers to. The buttons are disabled for the
    ''' whole run and re-enabled in Finally, except Import, which stays disabled afterwards.
    ''' </summary>
    Private Async Function DoImportAsync() As Task
        Me.Cursor = Cursors.WaitCursor
        btCancel.Enabled = False
        btHelp.Enabled = False
        btImport.Enabled = False
        btOpenSpreadsheet.Enabled = False
        Try
            Dim mEscapeSequences = cbEscapeSequences.Checked
            ' The status option is persisted before importing; this method does not read it
            ' itself.
            AddInSettings.ImportSetStatusOfAllTexts = cbUpdateStatusOfAll.Checked
            AddInSettings.SaveToRegistry()
            Dim RowCount As Integer = mTable.RowCollection.Count
            Dim ColCount As Integer = mTable.ColumnCollection.Count
            Dim ColsToImport As Integer = 0
            For Each l In mLangs
                If l.Selected Then
                    ColsToImport += 1
                End If
            Next
            ' Nothing is imported when no language is selected.
            If ColsToImport > 0 Then
                With spProgress
                    .Text = ml_string(333, "Importing")
                    .Value = 0
                    ' One step per selected language and data row, so 3 languages and 52 rows (2
                    ' of them headers) give 150 steps. Steps are taken only for rows with a
                    ' numeric StringID and only for languages that end up in LangsToImport.
                    .Maximum = ColsToImport * (RowCount - 2)
                    .Minimum = 0
                End With
                ' Maps each project name to its data row indices, with data starting at row 2. The
                ' PowerCollections OrderedMultiDictionary keeps its keys sorted, so projects are
                ' imported in name order, each with its rows in ascending order.
                Dim ProjRows As New OrderedMultiDictionary(Of String, Integer)(False)
                Dim ProjName As String
                Dim Row As AODL.Document.Content.Tables.Row
                Dim i As Integer
                ' In a multi-project sheet the project name comes from column 1 of each row, and a
                ' row whose name cell is empty is grouped under an empty name. Otherwise every
                ' data row belongs to the dialog's project.
                If mMultipleProject Then
                    For i = 2 To RowCount - 1
                        Row = mTable.RowCollection(i)
                        ProjName = SimpleTextFromCellOnRow(Row, 1)
                        ProjRows.Add(ProjName, i)
                    Next
                Else
                    For i = 2 To RowCount - 1
                        ProjRows.Add(mMLProject.ProjectName, i)
                    Next
                End If
                For Each projRowsItem In ProjRows
                    Dim NameProj As String = projRowsItem.Key
                    ' Project names match ignoring case; a name without an active project is
                    ' reported, and its rows are skipped.
                    Dim ProjToImport = ActiveProjects.Find(Function(mlp) mlp.ProjectName.ToUpper() = NameProj.ToUpper)
                    If ProjToImport Is Nothing Then
                        Log("Not importing project {0}", NameProj)
                        Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(2185, "Not importing project {0}"), NameProj))
                    Else
                        Log("Importing project {0}", NameProj)
                        spProgress.Text = NameProj
                        ' Collects the StringIDs that were newly created or whose
                        ' original-language text changed, for the grid refresh after the bulk
                        ' update ends.
                        Dim UpdatedStringIDs As New HashSet(Of Integer)
                        Try
                            ProjToImport.TranslationStore.IncrementBulkUpdate()
                            Dim LangsToImport As New List(Of MyCultureInfo)
                            For Each l In mLangs
                                If l.Selected Then
                                    ' Selected languages are matched to the project by IETF tag,
                                    ' not by LCID.
                                    Dim LangToImport As MyCultureInfo = ProjToImport.Languages.GetByIetfTag(l.IetfTag)
                                    ' A language missing from this project is added only if at
                                    ' least one of this project's rows has text in its column, so
                                    ' an empty column never adds a language.
                                    If LangToImport Is Nothing Then
                                        'See if there is anything to import
                                        Dim ContainsTexts = False
                                        For Each iRow As Integer In projRowsItem.Value
                                            Row = mTable.RowCollection.Item(iRow)
                                            Dim sTranslation = SimpleTextFromCellOnRow(Row, l.ExcelColumn)
                                            If sTranslation.Length > 0 Then
                                                ContainsTexts = True
                                                Exit For
                                            End If
                                        Next
                                        If ContainsTexts Then
                                            Dim c As System.Globalization.CultureInfo
                                            Try
                                                ' A failure to create the culture skips just this
                                                ' language for this project.
                                                c = New Globalization.CultureInfo(l.IetfTag)
                                            Catch
                                                Log("Failed to create CultureInfo object for {0}", l.IetfTag)
                                                Continue For
                                            End Try
                                            Log("Adding language {0} to project {1}", l.IetfTag, NameProj)
                                            LangToImport = New MyCultureInfo(c)
                                            ' Adding the language to the project database sets
                                            ' mLangAdded, so the caller learns that the language
                                            ' list changed.
                                            Await ProjToImport.Languages.AddToPdbAsync(LangToImport, ProjToImport.TranslationStore)
                                            mLangAdded = True
                                        End If
                                    End If
                                    If Not LangToImport Is Nothing Then
                                        ' The spreadsheet column is stored on the project's
                                        ' language object, so the row loop can read the matching
                                        ' cell through it.
                                        LangToImport.ExcelColumn = l.ExcelColumn
                                        LangsToImport.Add(LangToImport)
                                    End If
                                End If
                            Next
                            Log("{0} lines and {1} languages to import", projRowsItem.Value.Count, LangsToImport.Count)
                            If LangsToImport.Count > 0 Then
                                ' Maps each StringID to the controls of enabled grid nodes that
                                ' use it, skipping nodes with StringId -1. The map is used below
                                ' to mark controls dirty for an imported language.
                                Dim EnabledFormControlsDictionary As New OrderedMultiDictionary(Of Integer, clsFormOrControl)(False)
                                'Get the info stored in the Gridnodes to the classhierarchy
                                Dim nodes = GetEnabledNodesForProjectAllGrids(ProjToImport, True)
                                For Each nd In nodes
                                    If nd.StringId <> -1 Then
                                        Dim Control = ProjToImport.FormsAndControls.FindByInternalName(nd.ComponentName)
                                        If Not Control Is Nothing Then
                                            EnabledFormControlsDictionary.Add(nd.StringId, Control)
                                        End If
                                    End If
                                Next
                                ' nStringID is a row index of this project, not a StringID. The
                                ' StringID is read from column 0 of that row, and rows without a
                                ' numeric value there are skipped.
                                For Each nStringID In projRowsItem.Value
                                    Row = mTable.RowCollection.Item(nStringID)
                                    Dim StringId As String = SimpleTextFromCellOnRow(Row, 0)
                                    If StringId.Length > 0 AndAlso IsNumeric(StringId) Then
                                        Dim StrID = CInt(StringId)
                                        For Each LangToImport In LangsToImport
                                            Dim IsOriginalLanguage = ProjToImport.IsOriginalLanguage(LangToImport)
                                            Dim sTranslation = SimpleTextFromCellOnRow(Row, LangToImport.ExcelColumn)
                                            If sTranslation.IsNullOrEmpty Then
                                                Log("StringID {0}: <empty>", StrID)
                                            Else
                                                Log("StringID {0}: {1}", StrID, sTranslation)
                                            End If

                                            ' An empty cell removes the translation; the StringID
                                            ' counts as updated only when something was dropped in
                                            ' the original language.
                                            If sTranslation.IsNullOrEmpty Then
                                                If Await ProjToImport.DropTextAsync(StrID, LangToImport) AndAlso IsOriginalLanguage Then
                                                    UpdatedStringIDs.Add(StrID)
                                                End If
                                            Else
                                                ' A StringID unknown to the store is created, and
                                                ' the texts of every unselected language the project
                                                ' has are stored from their columns too. The new
                                                ' entry is thus filled from the whole row, not only
                                                ' from the selected languages.
                                                If ProjToImport.TranslationStore.GetStringID(StrID) Is Nothing Then
                                                    Log("Adding new StringID {0} to project database", StrID)
                                                    Await ProjToImport.TranslationStore.NewStringIDAsync(StrID)
                                                    For Each LangToDelete In mLangs
                                                        If Not LangToDelete.Selected Then
                                                            Dim LangToDeleteTranslation = ProjToImport.Languages.GetByIetfTag(LangToDelete.IetfTag)
                                                            If Not LangToDeleteTranslation Is Nothing Then
                                                                Dim sTransl As String = SimpleTextFromCellOnRow(Row, LangToDelete.ExcelColumn)
                                                                Await ProjToImport.StoreTextAsync(StrID, LangToDeleteTranslation, sTransl, ITranslation.enumTranslationStatus.tsExcelImport)
                                                            End If
                                                        End If
                                                    Next
                                                    UpdatedStringIDs.Add(StrID)
                                                End If
                                                ' When the option is on, the text passes through
                                                ' EscapeUtil.UnEscape with the Visual Basic language
                                                ' setting before it is stored.
                                                If mEscapeSequences Then
                                                    sTranslation = EscapeUtil.UnEscape(sTranslation, MultiLangCommon.enumProgrammingLanguage.clVisualBasic, False)
                                                End If
                                                ' The store's status decides the follow-up.
                                                ' Cancelled ends the whole import, including any
                                                ' remaining projects, and shows the limit message on
                                                ' the progress bar. Identical text changes nothing.
                                                ' Any other result marks the controls dirty and
                                                ' records original-language changes.
                                                Select Case Await ProjToImport.StoreTextAsync(StrID, LangToImport, sTranslation, ITranslation.enumTranslationStatus.tsExcelImport)
                                                    Case ITranslationStore.AddTranslationStatus.Cancelled
                                                        spProgress.Text = String.Format(ml_string(800, "Limited to {0} strings in the unlicensed version"), 100)
                                                        Log("Aborting open office import. Limit reached in unlicensed version")
                                                        ' Leaves all loops at once; the outer Finally still
                                                        ' runs and re-enables the buttons.
                                                        GoTo AbortImport
                                                    Case ITranslationStore.AddTranslationStatus.IdenticalText
                                                        'should not have been undoing anybody elses work
                                                    Case Else
                                                        For Each sControl In EnabledFormControlsDictionary(StrID)
                                                            'Already done in  frmTranslator.TextChanged 
                                                            'Here only for Documents with one language, that is no more translated.
                                                            sControl.SetDirtyLanguage(LangToImport.IetfTag)
                                                        Next
                                                        If IsOriginalLanguage Then
                                                            UpdatedStringIDs.Add(StrID)
                                                        End If
                                                End Select
                                            End If
                                            ' Counts one step for each language of a row with a
                                            ' numeric StringID, whatever the outcome.
                                            spProgress.Value += 1
                                        Next
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error performing Open Document Import")
                        End Try
                        ' This is placed after the reporting Catch, so an exception thrown inside
                        ' still reaches this decrement and balances IncrementBulkUpdate.
                        Await ProjToImport.TranslationStore.DecrementBulkUpdateAsync()

                        ' Pushes the changed StringIDs into the loaded grids. The original
                        ' language becomes the copy source, then each component that holds one of
                        ' these StringIDs is copied once in the controls, source and resource
                        ' grids.
                        If UpdatedStringIDs.Count > 0 Then
                            CopyInfo.SourceSelect = enumCopySelect.ctSelectedLang
                            Dim ci = CopyInfo
                            CopyInfo.SourceLang = Await ProjToImport.OriginalLanguageAsync()
                            'Refresh the data in all loaded grids
                            Dim ot = New List(Of clsLanguageGridRow)
                            ' Fills ot with the grid rows for the updated StringIDs; the
                            ' OrderedSet then keeps each component name only once.
                            GetEnabledNodesForProjectStringIDs(ProjToImport, tgvControlsGlobal.Nodes, UpdatedStringIDs, ot)

                            Dim CollNames As New OrderedSet(Of String)
                            For Each ln In ot
                                CollNames.Add(ln.ComponentName)
                            Next

                            For Each FormName In CollNames
                                Dim fc = ProjToImport.FormsAndControls.FindByInternalName(FormName)
                                If Not fc Is Nothing Then
                                    ' Web projects use the HTML copy path, all others the control
                                    ' path.
                                    If ProjToImport.WebProject Then
                                        Await controlToolWindow.CopyToCurrentForHTMLAsync(fc, False, UpdatedStringIDs)
                                    Else
                                        Await controlToolWindow.CopyToCurrentForControlsAsync(fc, False, UpdatedStringIDs)
                                    End If
                                End If
                            Next

                            ot = New List(Of clsLanguageGridRow)
                            GetEnabledNodesForProjectStringIDs(ProjToImport, tgvSourceGlobal.Nodes, UpdatedStringIDs, ot)

                            CollNames = New OrderedSet(Of String)
                            For Each ln In ot
                                CollNames.Add(ln.ComponentName)
                            Next

                            For Each FormName In CollNames
                                ' Source components are looked up through FormsAndControls.Files,
                                ' unlike those of the other two grids.
                                Dim fc = Await ProjToImport.FormsAndControls.Files.FindByInternalName(FormName)
                                If Not fc Is Nothing Then
                                    Await controlToolWindow.CopyToCurrentForSourceAsync(fc, UpdatedStringIDs)
                                End If
                            Next

                            ot = New List(Of clsLanguageGridRow)
                            GetEnabledNodesForProjectStringIDs(ProjToImport, tgvResourcesGlobal.Nodes, UpdatedStringIDs, ot)

                            CollNames = New OrderedSet(Of String)
                            For Each ln In ot
                                CollNames.Add(ln.ComponentName)
                            Next

                            For Each FormName In CollNames
                                Dim fc = ProjToImport.FormsAndControls.FindByInternalName(FormName)
                                If Not fc Is Nothing Then
                                    Await controlToolWindow.CopyToCurrentForResourcesAsync(fc, UpdatedStringIDs)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error performing Open Document Import")
        Finally
            btCancel.Enabled = True
            btHelp.Enabled = True
            btImport.Enabled = False
            btOpenSpreadsheet.Enabled = True
            Cursor = Cursors.Default
        End Try
AbortImport:
    End Function

    ''' <summary>
    ''' Closes the dialog once the import finishes, whether it completed, stopped at the limit or
    ''' reported an error.
    ''' </summary>
    Private Async Sub btImport_Click(sender As Object, e As EventArgs) Handles btImport.Click
        Await DoImportAsync()
        Close()
    End Sub
End Class
