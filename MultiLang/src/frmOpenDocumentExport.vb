' Exports translations of the active projects to an OpenDocument spreadsheet (.ods) built with the
' AODL library. ShowOpenDocumentExportAsync prepares the dialog from settings and shows it
' modally, and Export runs DoExport. DoExport builds the document, its styles, the header rows and
' a single table, then calls ExportSingleProject once per project so that every project writes
' into that same table. Each exported string gets one row: column 0 holds the resource ID, an
' optional project column follows, then one column per selected language and a final comment
' column. Response carries the outcome back to the caller and becomes OK only after the file has
' been saved.
Imports System.IO
Imports AODL.Document.Styles
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangCommon.EscapeUtil
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports Window = System.Windows.Window

Class frmOpenDocumentExport
    ''' <summary>
    ''' Result returned by ShowOpenDocumentExportAsync; it is reset to Cancel there and set to OK
    ''' only by a successful save in DoExport.
    ''' </summary>
    Private Response As DialogResult
    ''' <summary>
    ''' Project used for a single-project export and for building default file names; it changes
    ''' when the user picks another entry in lbProjects.
    ''' </summary>
    Private mMLProject As ProjectInfoEx
    Private mIsLicensed As Boolean
    Private mUsedIDs As List(Of Integer)
    ''' <summary>
    ''' When True, cbProjectDirectory_CheckedChanged leaves the file name alone.
    ''' </summary>
    Private InternalChange As Boolean = False
    ''' <summary>
    ''' Copy of the resource fallback checkbox, loaded from and written back to
    ''' AddInSettings.ExportWithResourceFallback.
    ''' </summary>
    Private ExportFallback As Boolean = True

    ''' <summary>
    ''' Document and table are created anew by each DoExport run, and TextInCell writes into them,
    ''' so TextInCell is only valid during an export.
    ''' </summary>
    Private mDoc As AODL.SpreadsheetDocuments.SpreadsheetDocument
    Private mTable As AODL.Content.Tables.Table

    ''' <summary>
    ''' Cell styles for the table. The TransStyle_ts* fields give one background per translation
    ''' status and are chosen by GetCellStyleForStatus.
    ''' </summary>
    Private HeaderStyle As CellStyle
    Private IdStyle As CellStyle
    Private TransStyle As CellStyle
    Private TransStyle_tsUnknown As CellStyle
    Private TransStyle_tsOriginalText As CellStyle
    Private TransStyle_tsEdited As CellStyle
    Private TransStyle_tsGlobalDatabase As CellStyle
    Private TransStyle_tsExcelImport As CellStyle
    Private TransStyle_tsOnlineTranslation As CellStyle
    Private TransStyle_tsImportedLocalization As CellStyle
    Private TransStyle_tsOutOfDate As CellStyle
    Private CmntStyle As CellStyle

    ''' <summary>
    ''' Text styles that set font size and italics for header, ID, translation and comment text.
    ''' </summary>
    Private HeaderText As AODL.Styles.TextStyle
    Private IdText As AODL.Styles.TextStyle
    Private TransText As AODL.Styles.TextStyle
    Private CmntText As AODL.Styles.TextStyle

    ''' <summary>
    ''' Marks every active language as selected, then rebinds the grid to ActiveLanguages so the new
    ''' check states show, and updates the Export button.
    ''' </summary>
    Private Sub InitLanguageListForExport()
        For Each MyCulture As MyCultureInfo In ActiveLanguages
            MyCulture.Selected = True
        Next

        ' The binding source is detached and cleared before the list is assigned again, so the
        ' grid reads the list afresh instead of keeping old rows.
        bsMyCultureInfo.DataSource = Nothing
        bsMyCultureInfo.Clear()
        bsMyCultureInfo.DataSource = ActiveLanguages
        dgvLanguages.AutoGenerateColumns = False
        dgvLanguages.DataSource = bsMyCultureInfo
        dgvLanguages.Refresh()
        CheckSelectedLanguages()
    End Sub

    ''' <summary>
    ''' Writes one text cell at (Row, Col) of mTable with the given cell style. With no text style
    ''' the text is added unformatted; otherwise it is wrapped in formatted text that uses TStyle.
    ''' </summary>
    Private Sub TextInCell(Text As String, Row As Integer, Col As Integer, CStyle As CellStyle, TStyle As TextStyle)
        Dim cell As AODL.Content.Tables.Cell = mTable.CreateCell
        Dim para As AODL.Content.Text.Paragraph
        Dim simpletext As AODL.Content.Text.SimpleText
        Dim formatedtext As AODL.Content.Text.FormatedText

        cell.CellStyle = CStyle
        para = AODL.Content.Text.ParagraphBuilder.CreateSpreadsheetParagraph(mDoc)
        If TStyle Is Nothing Then
            simpletext = New AODL.Content.Text.SimpleText(mDoc, Text)
            para.TextContent.Add(simpletext)
        Else
            formatedtext = New AODL.Content.Text.FormatedText(mDoc, TStyle, Text)
            para.TextContent.Add(formatedtext)
        End If
        cell.Content.Add(para)
        mTable.InsertCellAt(Row, Col, cell)
    End Sub

    ''' <summary>
    ''' Runs the whole export: it stores changed options, copies the language selection into each
    ''' project, builds styles and header rows, lets ExportSingleProject fill the data rows, and
    ''' saves the file. When no language is selected nothing is written and Response stays Cancel.
    ''' </summary>
    Private Sub DoExport()
        Dim Count As Integer
        Dim Filename As String
        Dim Line As Integer
        Dim Col As Integer
        Dim CommentColumn As Integer
        Dim ResourceID As Integer
        Dim ResourceString As String
        Dim TranslationschangedDirectory As Boolean

        Try
            Cursor = Cursors.WaitCursor

            ' Inputs stay locked while the export runs; the Finally block unlocks them again,
            ' whether the export succeeds or fails.
            btCancel.Enabled = False
            btHelp.Enabled = False
            btExport.Enabled = False

            cbResourceFallback.Enabled = False
            cbOnlyForStatus.Enabled = False
            cbBackgroundColours.Enabled = False
            cbEscapeSequences.Enabled = False

            fnSpreadsheetFile.Enabled = False
            dgvLanguages.Enabled = False
            ' The status filter settings are stored before export when filtering is on.
            If cbOnlyForStatus.Checked Then
                StatusSelection.StoreSettings()
            End If

            ' The flag tracks whether any stored setting changed, so the registry is written only
            ' once and only when needed.
            TranslationschangedDirectory = False
            ExportFallback = cbResourceFallback.Checked
            If AddInSettings.ExportWithResourceFallback <> ExportFallback Then
                AddInSettings.ExportWithResourceFallback = ExportFallback
                TranslationschangedDirectory = True
            End If

            ' Filename holds just the directory here, for the recent-directory setting; it gets
            ' the full path again before saving.
            Filename = Path.GetDirectoryName(fnSpreadsheetFile.FileName)
            If AddInSettings.ExcelRecentDirectory <> Filename Then
                AddInSettings.ExcelRecentDirectory = Filename
                TranslationschangedDirectory = True
            End If
            If (TranslationschangedDirectory) Then
                AddInSettings.SaveToRegistry()
            End If

            ' Selection and filter flags are copied by IETF tag from ActiveLanguages into each
            ' project's own language list, because ExportSingleProject checks that per-project
            ' list for AnySelected and Filtered.
            For Each Proj As ProjectInfoEx In ActiveProjects
                For Each MyCulture As MyCultureInfo In ProjectInfoExtensions.Languages(Proj)
                    Dim mc As MyCultureInfo = ActiveLanguages.GetByIetfTag(MyCulture.IetfTag)
                    MyCulture.Selected = mc.Selected
                    MyCulture.Filtered = mc.Filtered
                Next
            Next

            Log("OpenDocument export started")

            ' Count the total number of selected pages
            Count = 0
            For Each MyCulture As MyCultureInfo In ActiveLanguages
                If MyCulture.Selected Then
                    Count += 1
                End If
            Next

            ' Count only decides whether any export happens at all; its exact value is not used
            ' beyond this test.
            If Count > 0 Then
                Filename = fnSpreadsheetFile.FileName

                ' Start with a blank sheet.
                mDoc = New AODL.SpreadsheetDocuments.SpreadsheetDocument()
                mDoc.[New]()
                ' Each style is created with a name, added to the document's style collection, and
                ' then given its properties below.
                HeaderStyle = New CellStyle(mDoc, "HeaderCell")
                IdStyle = New CellStyle(mDoc, "IdCell")
                TransStyle = New CellStyle(mDoc, "TranslationCell")
                CmntStyle = New CellStyle(mDoc, "Comment")
                HeaderText = New AODL.Styles.TextStyle(mDoc, "HeaderText")
                IdText = New AODL.Styles.TextStyle(mDoc, "IdText")
                TransText = New AODL.Styles.TextStyle(mDoc, "TransText")
                CmntText = New AODL.Styles.TextStyle(mDoc, "Comment")
                TransStyle_tsUnknown = New CellStyle(mDoc, "TranslationCell_tsUnknown")
                TransStyle_tsOriginalText = New CellStyle(mDoc, "TranslationCell_tsOriginalText")
                TransStyle_tsEdited = New CellStyle(mDoc, "TranslationCell_tsEdited")
                TransStyle_tsGlobalDatabase = New CellStyle(mDoc, "TranslationCell_tsGlobalDatabase")
                TransStyle_tsExcelImport = New CellStyle(mDoc, "TranslationCell_tsExcelImport")
                TransStyle_tsOnlineTranslation = New CellStyle(mDoc, "TranslationCell_tsOnlineTranslation")
                TransStyle_tsImportedLocalization = New CellStyle(mDoc, "TranslationCell_tsImportedLocalization")
                TransStyle_tsOutOfDate = New CellStyle(mDoc, "TranslationCell_tsOutOfDate")

                mDoc.Styles.Add(HeaderStyle)
                mDoc.Styles.Add(IdStyle)
                mDoc.Styles.Add(TransStyle)
                mDoc.Styles.Add(CmntStyle)
                mDoc.Styles.Add(HeaderText)
                mDoc.Styles.Add(IdText)
                mDoc.Styles.Add(TransText)
                mDoc.Styles.Add(CmntText)
                mDoc.Styles.Add(TransStyle_tsUnknown)
                mDoc.Styles.Add(TransStyle_tsOriginalText)
                mDoc.Styles.Add(TransStyle_tsEdited)
                mDoc.Styles.Add(TransStyle_tsGlobalDatabase)
                mDoc.Styles.Add(TransStyle_tsExcelImport)
                mDoc.Styles.Add(TransStyle_tsOnlineTranslation)
                mDoc.Styles.Add(TransStyle_tsImportedLocalization)
                mDoc.Styles.Add(TransStyle_tsOutOfDate)

                HeaderStyle.CellProperties.BackgroundColor = "#c0c0c0"
                HeaderStyle.CellProperties.BorderLeft = "0.002cm solid #000000"
                HeaderStyle.CellProperties.BorderRight = "0.002cm solid #000000"
                HeaderStyle.CellProperties.Padding = "0.075cm"
                IdStyle.CellProperties.Padding = "0.075cm"
                TransStyle.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle.CellProperties.Padding = "0.075cm"
                CmntStyle.CellProperties.BackgroundColor = "#FFFFE1"
                CmntStyle.CellProperties.BorderLeft = "0.002cm solid #000000"
                CmntStyle.CellProperties.BorderRight = "0.002cm solid #000000"
                CmntStyle.CellProperties.Padding = "0.075cm"

                HeaderText.TextProperties.FontSize = "18pt"
                IdText.TextProperties.FontSize = "10pt"
                IdText.TextProperties.Italic = "italic"
                TransText.TextProperties.FontSize = "10pt"
                CmntText.TextProperties.FontSize = "10pt"
                CmntText.TextProperties.Italic = "italic"

                ' Status styles share the same borders and padding and differ only in background
                ' colour; several statuses use the same colour.
                TransStyle_tsUnknown.CellProperties.BackgroundColor = "#FFFFFF"
                TransStyle_tsUnknown.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsUnknown.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsUnknown.CellProperties.Padding = "0.075cm"

                TransStyle_tsOriginalText.CellProperties.BackgroundColor = "#AAD8E6"
                TransStyle_tsOriginalText.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsOriginalText.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsOriginalText.CellProperties.Padding = "0.075cm"

                TransStyle_tsEdited.CellProperties.BackgroundColor = "#FFFFFF"
                TransStyle_tsEdited.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsEdited.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsEdited.CellProperties.Padding = "0.075cm"

                TransStyle_tsGlobalDatabase.CellProperties.BackgroundColor = "#F0E68C"
                TransStyle_tsGlobalDatabase.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsGlobalDatabase.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsGlobalDatabase.CellProperties.Padding = "0.075cm"

                TransStyle_tsExcelImport.CellProperties.BackgroundColor = "#98FB98"
                TransStyle_tsExcelImport.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsExcelImport.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsExcelImport.CellProperties.Padding = "0.075cm"

                TransStyle_tsOnlineTranslation.CellProperties.BackgroundColor = "#F08080"
                TransStyle_tsOnlineTranslation.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsOnlineTranslation.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsOnlineTranslation.CellProperties.Padding = "0.075cm"

                TransStyle_tsImportedLocalization.CellProperties.BackgroundColor = "#FFFFFF"
                TransStyle_tsImportedLocalization.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsImportedLocalization.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsImportedLocalization.CellProperties.Padding = "0.075cm"

                TransStyle_tsOutOfDate.CellProperties.BackgroundColor = "#FFFFFF"
                TransStyle_tsOutOfDate.CellProperties.BorderLeft = "0.002cm solid #000000"
                TransStyle_tsOutOfDate.CellProperties.BorderRight = "0.002cm solid #000000"
                TransStyle_tsOutOfDate.CellProperties.Padding = "0.075cm"

                ' Using the document class to add a table.
                '     Param 1: your document object
                '     Param 2: the name of table (is needed to save the table)
                '     Param 3: table style name 
                mTable = New AODL.Content.Tables.Table(mDoc, "Texts", "MultiLangTable")

                ' Add table header
                Col = 1
                ' With two selected languages, an all-projects export puts Project in column 1,
                ' the languages in columns 2 and 3, and the comment in column 4. A single-project
                ' export puts the languages in columns 1 and 2 and the comment in column 3.
                If rbAllProjects.Checked Then
                    TextInCell("Project", 0, Col, HeaderStyle, HeaderText)
                    ' The width is set after TextInCell has placed a cell in this column.
                    mTable.ColumnCollection.Item(Col).ColumnStyle.ColumnProperties.Width = "6cm"
                    Col += 1
                End If
                For Each Lang As MyCultureInfo In ActiveLanguages
                    If Lang.Selected Then
                        ResourceID = Lang.ProjLanguageId
                        ResourceString = Lang.VisibleName
                        TextInCell(ResourceString, 0, Col, HeaderStyle, HeaderText)
                        TextInCell(ResourceID, 1, Col, TransStyle, TransText)
                        mTable.ColumnCollection.Item(Col).ColumnStyle.ColumnProperties.Width = "6cm"
                        ' The language's column is stored on the culture object so that
                        ' ExportSingleProject can place its translations without recomputing the
                        ' layout.
                        Lang.ExcelColumn = Col
                        Col += 1
                    End If
                Next
                CommentColumn = Col

                TextInCell(ml_string(1103, "Comment"), 0, Col, HeaderStyle, HeaderText)
                TextInCell("", 1, Col, CmntStyle, CmntText)
                mTable.ColumnCollection.Item(Col).ColumnStyle.ColumnProperties.Width = "12cm"
                ' Line is passed by reference, so each project continues at the row after the
                ' previous project's last row instead of overwriting it.
                Line = 2
                If rbAllProjects.Checked Then
                    For Each Proj As ProjectInfoEx In ActiveProjects
                        ExportSingleProject(Proj, True, cbResourceFallback.Checked, cbOnlyForStatus.Checked, cbBackgroundColours.Checked, cbEscapeSequences.Checked, CommentColumn, Line)
                    Next
                Else
                    ExportSingleProject(mMLProject, False, cbResourceFallback.Checked, cbOnlyForStatus.Checked, cbBackgroundColours.Checked, cbEscapeSequences.Checked, CommentColumn, Line)
                End If

                ' The table is added to the document only after all rows are filled, and then the
                ' file is written to the full path chosen in the dialog.
                mDoc.TableCollection.Add(mTable)
                mDoc.SaveTo(Filename)
                Response = DialogResult.OK
            End If ' Count > 0
        Catch ex As Exception
            ' Any failure while building or saving is shown in a dialog, so Response stays Cancel
            ' and the caller sees no success.
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error performing Excel Export")
        Finally
            ' mTable can still be Nothing if the export stopped before the table was created, or
            ' if no language was selected.
            If Not (mTable Is Nothing) Then
                mTable.Dispose()
            End If

            btCancel.Enabled = True
            btHelp.Enabled = True
            btExport.Enabled = True

            cbResourceFallback.Enabled = True
            cbOnlyForStatus.Enabled = True
            cbBackgroundColours.Enabled = True
            cbEscapeSequences.Enabled = True

            fnSpreadsheetFile.Enabled = True
            dgvLanguages.Enabled = True

            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per resource ID of MLProject, starting at Line, and leaves Line on the next
    ''' free row. Nothing is written when none of the project's own languages is selected. Each
    ''' language cell takes the first translation found: the exact language, then (with fallback on)
    ''' the tag Lang(MLProject) gives, then the project's original language.
    ''' </summary>
    Private Sub ExportSingleProject(MLProject As ProjectInfoEx, IncludeProjectName As Boolean, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, CommentColumn As Integer, ByRef Line As Integer)
        If MLProject.Languages.AnySelected Then
            Dim ResourceID As Integer
            Dim ResourceString As String
            Dim ProjectName As String
            Dim OriginalIetfTag As String
            Dim UsedIDs As List(Of Integer)
            Dim UntranslatedIDs As List(Of Integer)

            Dim Filtered As List(Of String)
            ProjectName = MLProject.ProjectName
            OriginalIetfTag = MLProject.OriginalIetfTag
            UsedIDs = ListOfUsedIDs(MLProject)
            ' With status filtering on, the tags of languages that are both selected and flagged
            ' Filtered go to ListOfUntranslatedIds together with the used IDs. Without filtering,
            ' every used ID is exported.
            If OnlySelectedStatus Then
                Filtered = New List(Of String)
                For Each MyCulture As MyCultureInfo In MLProject.Languages
                    If MyCulture.Selected AndAlso MyCulture.Filtered Then Filtered.Add(MyCulture.IetfTag)
                Next
                UntranslatedIDs = ListOfUntranslatedIds(MLProject.TranslationStore, UsedIDs, Filtered)
            Else
                UntranslatedIDs = UsedIDs
            End If

            ' The progress bar is reset for each project and counts one step per exported row.
            With spProgress
                .Text = ProjectName
                .Value = 0
                .Maximum = UntranslatedIDs.Count
                .Minimum = 0
            End With

            For Each ResourceID In UntranslatedIDs
                TextInCell(ResourceID, Line, 0, IdStyle, IdText)
                ' The project name goes into column 1, which DoExport reserved as the Project
                ' column in all-projects mode.
                If IncludeProjectName Then TextInCell(ProjectName, Line, 1, TransStyle, TransText)
                ' Only selected languages are written, each into the column DoExport stored in
                ' ExcelColumn.
                For Each Lang As MyCultureInfo In ActiveLanguages
                    If Lang.Selected Then
                        Dim Col As Integer = Lang.ExcelColumn
                        Dim Trans As ITranslation
                        Dim HasTranslation As Boolean

                        Trans = MLProject.TranslationStore.TranslationForIDAndLang(ResourceID, Lang.IetfTag)
                        ' HasTranslation records whether the text exists for this exact language,
                        ' before any fallback is tried.
                        HasTranslation = (Trans IsNot Nothing)
                        If Trans Is Nothing Then
                            If UseResourceFallback Then
                                ' An empty string from Lang(MLProject) skips this fallback step
                                ' and moves on to the original language.
                                ResourceString = Lang(MLProject)
                                If ResourceString.Length > 0 Then
                                    Trans = MLProject.TranslationStore.TranslationForIDAndLang(ResourceID, ResourceString)
                                End If
                            End If
                        End If
                        If Trans Is Nothing Then
                            If UseResourceFallback Then
                                Trans = MLProject.TranslationStore.TranslationForIDAndLang(ResourceID, OriginalIetfTag)
                            End If
                        End If

                        ' When no step finds a text, the cell is not written, so the spreadsheet
                        ' shows an empty cell for that language.
                        If Trans IsNot Nothing Then
                            ResourceString = Trans.Text

                            ' Escaping uses the C# convention, so characters that cannot be
                            ' printed are written as escape sequences in the cell text.
                            If UseEscapeSequences Then
                                ResourceString = Escape(ResourceString, enumProgrammingLanguage.clCSharp, False)
                            End If
                            Dim Style = TransStyle
                            If UseBackgroundColour Then
                                ' Status colours apply only to texts found for the exact language;
                                ' a text reached through fallback keeps the plain translation
                                ' style, so it does not show the status of another language.
                                If HasTranslation Then
                                    Style = GetCellStyleForStatus(Trans.Status)
                                End If
                            End If
                            TextInCell(ResourceString, Line, Col, Style, TransText)
                        End If
                    End If
                Next
                Dim Stid As IStringID = MLProject.TranslationStore.GetStringID(ResourceID)
                ' The comment cell is written only when the store has a string ID entry for this
                ' resource.
                If Stid IsNot Nothing Then TextInCell(Stid.Comment, Line, CommentColumn, CmntStyle, CmntText)
                spProgress.Value += 1
                Line += 1
            Next
        End If
    End Sub

    Private Sub btExport_Click(sender As Object, e As EventArgs) Handles btExport.Click
        ' DoExport handles its own errors, so the dialog closes after every export attempt and the
        ' caller reads the result from Response.
        DoExport()
        Me.Close()
    End Sub

    Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
        Try
            ' Help opens the help file named in AddInSettings at this form's keyword; a failure is
            ' shown in a dialog rather than passed on.
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub frmOpenDocumentExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
    End Sub

    ''' <summary>
    ''' Sets all captions, tooltips and the file filter through ml_string, giving each an ID and a
    ''' default text. The constructor calls it once and also registers it for LanguageChanged, so
    ''' the captions follow later language changes.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(966, "OpenDocument Export")
        btCancel.Text = ml_string(43, "Cancel")
        btExport.Text = ml_string(108, "Export")
        btHelp.Text = ml_string(44, "Help")
        btLangAll.Text = ml_string(123, "All")
        tt.SetToolTip(btLangAll, ml_string(1666, "Select all languages"))
        btLangInvert.Text = ml_string(125, "Invert")
        tt.SetToolTip(btLangInvert, ml_string(1664, "Toggle language selection"))
        btLangNone.Text = ml_string(124, "None")
        tt.SetToolTip(btLangNone, ml_string(1665, "Deselect all languages"))
        cbBackgroundColours.Text = ml_string(1256, "Indicate translation status with background colour")
        cbEscapeSequences.Text = ml_string(1717, "Use escape sequences")
        tt.SetToolTip(cbEscapeSequences, ml_string(1718, "Convert non printable characters to "))
        cbOnlyForStatus.Text = ml_string(1506, "Only translations with the status shown below:")
        tt.SetToolTip(cbOnlyForStatus, ml_string(1507, "The exported texts can be filtered on a"))
        tt.SetToolTip(cbProjectDirectory, ml_string(3843, "Use project directory or recent directory."))
        cbResourceFallback.Text = ml_string(1016, "Use resource fallback")

        colIetfTag.HeaderText = ml_string(1236, "IETF Tag")
        colVisibleName.HeaderText = ml_string(396, "Language")

        fnSpreadsheetFile.DialogTitle = ml_string(972, "OpenDocument Spreadsheet Export")
        fnSpreadsheetFile.Filter = ml_string(971, "OpenDocument spreadsheet files (*.ods)|*.ods|All files (*.*)|*.*")

        gbProjects.Text = ml_string(1606, "Projects")
        lblOpenSource.Text = ml_string(970, "This function uses the AODL Library from the ODF Toolkit under the GNU Lesser General Public License")
        lblSelectLanguages.Text = ml_string(115, "Select Languages")
        lblSpreadsheetFile.Text = ml_string(969, "Spreadsheet File")
        lblSubtitle.Text = ml_string(968, "in the OpenOffice Spreadsheet format (.ods)")
        lblTitle.Text = ml_string(966, "OpenDocument Export")
        rbAllProjects.Text = ml_string(1515, "All projects")
        rbSingleProject.Text = ml_string(1608, "Single project")
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The handler attached here is removed again in the Disposed handler, so the closed form
        ' is not called on later language changes.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmOpenDocumentExport_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Try
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Grid data errors are logged and not shown, so binding problems in the language grid never
    ''' interrupt the user.
    ''' </summary>
    Private Sub dgvLanguages_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvLanguages.DataError
        Log("dgvLanguages_DataError")
    End Sub

    ''' <summary>
    ''' Export is enabled only while at least one active language is selected.
    ''' </summary>
    Private Sub CheckSelectedLanguages()
        btExport.Enabled = ActiveLanguages.AnySelected
    End Sub

    ''' <summary>
    ''' The status selection control is usable, and the filter area is visible, only while status
    ''' filtering is checked.
    ''' </summary>
    Private Sub cbOnlyForStatus_CheckedChanged(sender As Object, e As EventArgs) Handles cbOnlyForStatus.CheckedChanged
        Try
            StatusSelection.Enabled = cbOnlyForStatus.Checked
            Filter.Visible = cbOnlyForStatus.Checked
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub rbSingleProject_Click(sender As Object, e As EventArgs) Handles rbSingleProject.Click
        Try
            lbProjects.Enabled = True
            ' The file name is built from the recent directory and the project name, whatever the
            ' state of cbProjectDirectory.
            fnSpreadsheetFile.FileName = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub rbAllProjects_Click(sender As Object, e As EventArgs) Handles rbAllProjects.Click
        Try
            lbProjects.Enabled = False
            ' In all-projects mode the file is named after the solution file: a solution App.sln
            ' gives App.ods in the recent directory.
            fnSpreadsheetFile.FileName = AddInSettings.ExcelRecentDirectory & "\" & Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    ''' <summary>
    ''' Every active language's selection is flipped; the grid is then refreshed, because the values
    ''' were changed directly on the bound objects.
    ''' </summary>
    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            For Each MyCulture As MyCultureInfo In ActiveLanguages
                MyCulture.Selected = Not MyCulture.Selected
            Next

            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every active language to the given selection state, refreshes the grid and updates the
    ''' Export button.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)
        Try
            For Each MyCulture As MyCultureInfo In ActiveLanguages
                MyCulture.Selected = Value
            Next

            dgvLanguages.Refresh()
            CheckSelectedLanguages()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub lbProjects_SelectedValueChanged(sender As Object, e As EventArgs) Handles lbProjects.SelectedValueChanged
        Try
            ' The chosen list entry becomes the project for a single-project export, and the file
            ' name is rebuilt from the recent directory.
            mMLProject = lbProjects.SelectedItem
            fnSpreadsheetFile.FileName = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a translation status to its cell style. Conflicted texts share the original-text style,
    ''' and any status not listed here gets the plain translation style.
    ''' </summary>
    Private Function GetCellStyleForStatus(Status As ITranslation.enumTranslationStatus) As CellStyle
        Select Case Status
            Case ITranslation.enumTranslationStatus.tsUnknown
                Return TransStyle_tsUnknown
            Case ITranslation.enumTranslationStatus.tsOriginalText
                Return TransStyle_tsOriginalText
            Case ITranslation.enumTranslationStatus.tsEdited
                Return TransStyle_tsEdited
            Case ITranslation.enumTranslationStatus.tsGlobalDatabase
                Return TransStyle_tsGlobalDatabase
            Case ITranslation.enumTranslationStatus.tsExcelImport
                Return TransStyle_tsExcelImport
            Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                Return TransStyle_tsOnlineTranslation
            Case ITranslation.enumTranslationStatus.tsImportedLocalization
                Return TransStyle_tsImportedLocalization
            Case ITranslation.enumTranslationStatus.tsOutOfDate
                Return TransStyle_tsOutOfDate
            Case ITranslation.enumTranslationStatus.tsConflicted
                Return TransStyle_tsOriginalText
        End Select
        Return TransStyle
    End Function

    ''' <summary>
    ''' Rebuilds the target path when the project-directory option is toggled. A single project uses
    ''' its data directory or the recent directory; all projects use the solution's folder or the
    ''' recent directory, named after the solution file.
    ''' </summary>
    Private Sub cbProjectDirectory_CheckedChanged(sender As Object, e As EventArgs) Handles cbProjectDirectory.CheckedChanged
        Try
            If Not InternalChange Then
                Dim Path As String

                If rbSingleProject.Checked Then
                    If cbProjectDirectory.Checked Then
                        Path = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".ods"
                    Else
                        Path = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
                    End If
                Else
                    If cbProjectDirectory.Checked Then
                        Path = System.IO.Path.GetDirectoryName(oDte.Solution.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
                    Else
                        Path = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
                    End If
                End If

                fnSpreadsheetFile.FileName = Path
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares and shows the dialog for MLProject, and returns OK only when a file was saved. With
    ''' exactly one active project, all-projects mode is disabled. Otherwise all-projects mode is
    ''' preselected. The default path follows GeneralSettings.ExcelDirectoryMode.
    ''' </summary>
    Public Async Function ShowOpenDocumentExportAsync(MLProject As ProjectInfoEx, IsLicensed As Boolean, UsedIDs As List(Of Integer)) As Task(Of DialogResult)
        ' Cancel is set first so that closing the dialog without exporting returns Cancel.
        Response = DialogResult.Cancel

        mMLProject = MLProject
        mIsLicensed = IsLicensed
        mUsedIDs = UsedIDs

        lbProjects.DataSource = ActiveProjects
        If ActiveProjects.Count = 1 Then
            rbSingleProject.Checked = True
            rbAllProjects.Enabled = False
            lbProjects.Enabled = True
            Dim Path As String
            If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                Path = mMLProject.DataDirectory & "\" & mMLProject.ProjectName & ".ods"
            Else
                Path = AddInSettings.ExcelRecentDirectory & "\" & mMLProject.ProjectName & ".ods"
            End If
            fnSpreadsheetFile.FileName = Path
        Else
            rbSingleProject.Checked = False
            rbAllProjects.Checked = True
            lbProjects.Enabled = False
            Dim Path As String
            If GeneralSettings.ExcelDirectoryMode = MultiLangBase.ExportPathMode.UseProjectDirectory Then
                Path = System.IO.Path.GetDirectoryName(oDte.Solution.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
            Else
                Path = AddInSettings.ExcelRecentDirectory & "\" & System.IO.Path.GetFileNameWithoutExtension(oDte.Solution.FileName) & ".ods"
            End If
            fnSpreadsheetFile.FileName = Path
        End If

        ' Checkbox states are loaded from the stored settings; DoExport writes the fallback choice
        ' back when it has changed.
        ExportFallback = AddInSettings.ExportWithResourceFallback
        cbResourceFallback.Checked = ExportFallback
        cbOnlyForStatus.Checked = AddInSettings.ExcelExportByStatus
        Filter.Visible = cbOnlyForStatus.Checked
        StatusSelection.LoadSettings()
        StatusSelection.Enabled = cbOnlyForStatus.Checked
        ' The project's original language gets its Filtered flag cleared before the language list
        ' is set up.
        Dim lng As MyCultureInfo = Await ProjectInfoExtensions.OriginalLanguageAsync(MLProject)
        lng.Filtered = False

        cbBackgroundColours.Checked = AddInSettings.TranslationStatusColours
        cbEscapeSequences.Checked = ProjectInfoExtensions.ReallyShowEscapeSequences(MLProject)

        ' The language list is set up last, which selects all active languages and enables Export
        ' before the dialog opens.
        InitLanguageListForExport()

        ' ShowDialog blocks until the form closes, and Response holds whatever DoExport set during
        ' that time.
        ShowDialog(controlToolWindow)
        Return Response
    End Function
End Class
