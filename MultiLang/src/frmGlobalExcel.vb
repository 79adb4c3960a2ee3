' Runs a five-step wizard that moves the global translation database to and from an .xlsx workbook
' through the Open XML SDK. Each step has its own panel, and SetStepAsync shows it, loads what the
' step needs (first the workbook's sheets, then the language list) and sets Next, Back and Finish
' from OkToGotoNextStep. The open SpreadsheetDocument and its workbook part are kept in fields
' from the worksheet step until DoExport closes them or ShowExcelDialogAsync cleans up after the
' modal dialog. The language list mLangs is bound to the grid and read by both DoImport and
' DoExport. The sheet layout has one language per column, with IETF tags in row 1 and one string
' per row below.
Imports System.ComponentModel
Imports System.Windows
Imports System.IO
Imports System.Globalization
Imports MultiLangOnline
Imports MultiLangServices
Imports MultiLangCommon
Imports MultiLangBase
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic.ApplicationServices
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Friend Class frmGlobalExcel
    Inherits System.Windows.Forms.Form
    Private Const xlWorkbookNormal As Integer = -4143
    Private Const xlExcel8 As Integer = 56
    Private Const DefaultSheetName As String = "Global Translations"

    ''' <summary>
    ''' Step shown now. SetStepAsync sets it, and GetNextStep, GetPrevStep and OkToGotoNextStep all
    ''' decide from it.
    ''' </summary>
    Private CurrentStep As enumSteps
    ''' <summary>
    ''' Result returned by ShowExcelDialogAsync. It starts as Cancel and becomes OK only after an
    ''' import has run, so an export still returns Cancel.
    ''' </summary>
    Private mResponse As System.Windows.Forms.DialogResult
    ''' <summary>
    ''' Workbook opened at the worksheet step. It stays open while the wizard moves on so that
    ''' import can read it and export can write to it, and it is closed by DoExport, by a re-read of
    ''' another file, or after the dialog ends.
    ''' </summary>
    Private ExlDocument As SpreadsheetDocument = Nothing
    Private ExlBookPart As WorkbookPart = Nothing
    Private ExlBook As Workbook = Nothing
    Private mUtil As New clsOpenXmlUtil
    ''' <summary>
    ''' True when the chosen file did not exist at the worksheet step; no sheets are listed then.
    ''' </summary>
    Private NewFile As Boolean
    ''' <summary>
    ''' Path whose sheets are in cboWorksheet now. A different path, or an empty value, makes the
    ''' worksheet step read the file again.
    ''' </summary>
    Private WorksheetsReadFromFile As String
    ''' <summary>
    ''' Set once the language grid has been built for the current worksheet, so stepping back and
    ''' forth keeps the user's ticks; cleared whenever the sheet or the file changes.
    ''' </summary>
    Private InitLanguageDone As Boolean
    ''' <summary>
    ''' Languages shown in the grid; their Selected flags are what the import and export act on.
    ''' </summary>
    Private mLangs As List(Of clsImportLangListItem)
    ''' <summary>
    ''' Copied from the check box when Start is pressed, and read by both DoImport and DoExport.
    ''' </summary>
    Private mUseEscapeSequences As Boolean = False

    ''' <summary>
    ''' Wizard steps in display order; stepFirst and stepLast share their values with the first and
    ''' last steps, so comparisons against the ends keep working.
    ''' </summary>
    Private Enum enumSteps
        stepFirst = 0
        stepDirection = 0
        stepFile = 1
        stepWorksheet = 2
        stepLanguages = 3
        stepProgress = 4
        stepLast = 4
    End Enum

    Private Enum enumImages
        imUnchecked = 0
        imChecked = 1
    End Enum

    ''' <summary>
    ''' The language list is applied before AdjustFormSize, and the constructor subscribes to
    ''' language changes so that the captions follow the UI language; the Disposed handler removes
    ''' that subscription again.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ml_UpdateControls()
        AdjustFormSize()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Lays Panel2 to Panel5 exactly over Panel1 so that only the panel brought to the front is
    ''' visible. The client area then reaches the Finish button plus a margin equal to Panel1's left
    ''' offset.
    ''' </summary>
    Private Sub AdjustFormSize()
        Dim iAdd As Integer = Me.Panel1.Left

        Me.Panel2.SetBounds(iAdd, iAdd, Me.Panel1.Width, Me.Panel1.Height)
        Me.Panel3.SetBounds(iAdd, iAdd, Me.Panel1.Width, Me.Panel1.Height)
        Me.Panel4.SetBounds(iAdd, iAdd, Me.Panel1.Width, Me.Panel1.Height)
        Me.Panel5.SetBounds(iAdd, iAdd, Me.Panel1.Width, Me.Panel1.Height)

        Me.SetClientSizeCore(Me.btFinish.Left + Me.btFinish.Width + iAdd, Me.btFinish.Top + Me.btFinish.Height + iAdd)
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Finish only closes the form; the result was already set in mResponse by btStart_Click.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFinish.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        Try
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, Me.HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Linear forward order. The progress step is terminal and returns itself, and any value
    ''' outside the enum falls back to the first step.
    ''' </summary>
    Private Function GetNextStep() As enumSteps
        Select Case CurrentStep
            Case enumSteps.stepDirection
                GetNextStep = enumSteps.stepFile
            Case enumSteps.stepFile
                GetNextStep = enumSteps.stepWorksheet
            Case enumSteps.stepWorksheet
                GetNextStep = enumSteps.stepLanguages
            Case enumSteps.stepLanguages
                GetNextStep = enumSteps.stepProgress
            Case enumSteps.stepProgress
                GetNextStep = enumSteps.stepProgress
            Case Else
                GetNextStep = enumSteps.stepDirection
        End Select
    End Function

    ''' <summary>
    ''' Mirror of GetNextStep; the first step returns itself, so Back there has no effect.
    ''' </summary>
    Private Function GetPrevStep() As enumSteps
        Select Case CurrentStep
            Case enumSteps.stepDirection
                GetPrevStep = enumSteps.stepDirection
            Case enumSteps.stepFile
                GetPrevStep = enumSteps.stepDirection
            Case enumSteps.stepWorksheet
                GetPrevStep = enumSteps.stepFile
            Case enumSteps.stepLanguages
                GetPrevStep = enumSteps.stepWorksheet
            Case enumSteps.stepProgress
                GetPrevStep = enumSteps.stepLanguages
            Case Else
                GetPrevStep = enumSteps.stepDirection
        End Select
    End Function

    ''' <summary>
    ''' Validates only the current step's input. On the file step an export accepts any non-empty
    ''' name because the file may be created later, while an import needs the file to exist. On the
    ''' languages step at least one item must be ticked. The progress step always returns False,
    ''' which is why Finish stays disabled there until btStart_Click enables it.
    ''' </summary>
    Private Function OkToGotoNextStep() As Boolean
        Dim Response As Boolean = False

        Select Case CurrentStep
            Case enumSteps.stepDirection
                If Me.optExport.Checked Or Me.optImport.Checked Then
                    Response = True
                End If
            Case enumSteps.stepFile
                If Me.txtFilename.Text = "" Then
                    ' Nope
                Else
                    If Me.optImport.Checked Then
                        If System.IO.File.Exists(Me.txtFilename.Text) Then
                            Response = True
                        Else
                            ' File does not exist
                        End If
                    Else
                        Response = True
                    End If
                End If
            Case enumSteps.stepWorksheet
                If Me.cboWorksheet.Text = "" Then
                    ' Nope
                Else
                    Response = True
                End If
            Case enumSteps.stepLanguages
                If Me.mLangs Is Nothing Then
                    ' Nope
                Else
                    For Each LangItem As clsImportLangListItem In Me.mLangs
                        If LangItem.Selected Then
                            Response = True
                            Exit For
                        End If
                    Next
                End If
            Case enumSteps.stepProgress
                ' Nothing
        End Select

        OkToGotoNextStep = Response
    End Function

    ''' <summary>
    ''' Clearing WorksheetsReadFromFile forces the worksheet step to re-read the file, because
    ''' import and export fill the sheet combo differently (a fixed list versus an editable one with
    ''' a default entry).
    ''' </summary>
    Private Sub optExport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optExport.CheckedChanged
        Try
            If Me.optExport.Checked Then
                Me.btNext.Enabled = OkToGotoNextStep()
                Me.lblTitle2.Text = ml_string(329, "Excel Export")
                Me.lblTitle3.Text = ml_string(329, "Excel Export")
                Me.lblTitle4.Text = ml_string(329, "Excel Export")
                Me.lblTitle5.Text = ml_string(329, "Excel Export")
                Me.WorksheetsReadFromFile = ""
                Me.btStart.Text = ml_string(330, "Start Export")
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub optImport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optImport.CheckedChanged
        Try
            If Me.optImport.Checked Then
                Me.btNext.Enabled = OkToGotoNextStep()
                Me.lblTitle2.Text = ml_string(331, "Excel Import")
                Me.lblTitle3.Text = ml_string(331, "Excel Import")
                Me.lblTitle4.Text = ml_string(331, "Excel Import")
                Me.lblTitle5.Text = ml_string(331, "Excel Import")
                Me.WorksheetsReadFromFile = ""
                Me.btStart.Text = ml_string(332, "Start Import")
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' The dialog insists on an existing file only for import; for export the user may name a new
    ''' file.
    ''' </summary>
    Private Sub btBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBrowse.Click
        Try
            With Me.dlgExcelFile
                .FileName = Me.txtFilename.Text
                If Me.optImport.Checked Then
                    .CheckFileExists = True
                Else
                    .CheckFileExists = False
                End If
                ' The file dialog is owned by controlToolWindow rather than by this form, as is
                ' the wizard itself in ShowExcelDialogAsync.
                If .ShowDialog(controlToolWindow) = System.Windows.Forms.DialogResult.OK Then
                    Me.txtFilename.Text = .FileName
                    Me.btNext.Enabled = OkToGotoNextStep()
                End If
            End With
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Offers every language of the global database for export. Items have no sheet column (-1) and
    ''' are not marked as in the project, so that column is hidden. A tag that CultureInfo rejects
    ''' still yields an item, with a null culture.
    ''' </summary>
    Private Sub InitLanguageListForExport()

        ' First build up the complete list of languages
        Me.mLangs = New List(Of clsImportLangListItem)
        For Each gdbRow As IGdbLanguagesRow In gdb.Languages
            ' Make an item for it
            Dim CultureInfo As CultureInfo
            Try
                CultureInfo = New CultureInfo(gdbRow.IetfLanguageTag)
            Catch ex As System.Exception
                CultureInfo = Nothing
            End Try
            Dim LangItem As New clsImportLangListItem(CultureInfo, False, -1)

            ' Append it to the list
            Me.mLangs.Add(LangItem)
        Next

        Me.colInProject.Visible = False
        Me.dgvLanguages.AutoGenerateColumns = False
        ' The grid shows only the columns defined at design time, bound to mLangs, so ticks in the
        ' grid write straight into the items' Selected flags.
        Me.dgvLanguages.DataSource = Me.mLangs
    End Sub

    ''' <summary>
    ''' Builds the import choices from the header row of the chosen sheet, one item per column whose
    ''' row-1 text is either a tag that CultureInfo accepts or a tag already in the global database.
    ''' A column that matches neither gets no item and cannot be imported. Each item remembers its
    ''' 1-based column, which DoImport uses to read cells.
    ''' </summary>
    Private Sub InitLanguageListForImport()
        ' Figure out the last column in the spreadsheet
        Dim ExlColumn As Integer
        Dim ExlRow As Integer
        Dim Col As Integer
        Dim ExlSheet As Sheet
        Dim ExlWorksheet As Worksheet
        Dim ExlWorksheetPart As WorksheetPart
        Dim sCol As String

        Me.mLangs = New List(Of clsImportLangListItem)
        ' The combo holds SheetWrapper objects here, because for import the worksheet step lists
        ' only sheets that exist in the file.
        ExlSheet = TryCast(Me.cboWorksheet.SelectedItem, SheetWrapper).Sheet
        ExlWorksheetPart = CType(ExlBookPart.GetPartById(ExlSheet.Id), WorksheetPart)
        ExlWorksheet = ExlWorksheetPart.Worksheet

        ' The column extent found here is how far the header row is scanned.
        mUtil.CalculateDataTableSize(ExlWorksheet, ExlColumn, ExlRow)
        For Col = 1 To ExlColumn
            ' Get the language tag from the header of this column
            sCol = mUtil.GetStringFromCell(Col, 1, ExlBookPart, ExlWorksheetPart)

            ' Try to find a language for this column
            Dim GdbLang As IGdbLanguagesRow = gdb.Languages.FindByIetfTag(sCol)

            ' Make an item for it
            Dim CultureInfo As CultureInfo = Nothing
            Dim InProject As Boolean = Not GdbLang Is Nothing
            Try
                CultureInfo = New CultureInfo(sCol)
            Catch ex As System.Exception
                CultureInfo = Nothing
            End Try

            ' A valid culture wins even when the database also knows the tag; the database name is
            ' used only when CultureInfo rejects the tag.
            If Not CultureInfo Is Nothing Then
                Dim LangItem As New clsImportLangListItem(CultureInfo, InProject, Col)

                ' Append it to the list
                Me.mLangs.Add(LangItem)
            ElseIf InProject Then
                Dim LangItem As New clsImportLangListItem(GdbLang.LanguageName, sCol, True, Col)

                ' Append it to the list
                Me.mLangs.Add(LangItem)
            End If
        Next

        Me.colInProject.Visible = True
        Me.dgvLanguages.AutoGenerateColumns = False
        Me.dgvLanguages.DataSource = Me.mLangs
    End Sub

    ''' <summary>
    ''' Both actions run on the UI thread and disable the buttons themselves; Finish is switched on
    ''' afterwards even when the action threw, since the error dialog replaces the outcome.
    ''' </summary>
    Private Sub btStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btStart.Click
        Try
            mUseEscapeSequences = cbUseEscapeSequences.Checked
            If Me.optImport.Checked Then
                DoImport()
                Me.mResponse = System.Windows.Forms.DialogResult.OK
            Else
                DoExport()
            End If

            Me.btFinish.Enabled = True
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the chosen sheet row by row. Column 1 is the reference language: its text finds the
    ''' existing string ID, or creates a new one, and every ticked language column then adds its
    ''' text under that ID. A text that already exists for that ID and language only has its
    ''' accelerator position updated. Any failure leaves the rows already written in place, and the
    ''' Finally block restores the buttons.
    ''' </summary>
    Private Sub DoImport()
        Dim Dict As New Dictionary(Of Integer, IGdbLanguagesRow)
        Dim RowCount, DataColumn As Integer
        Dim LangID, TextID, DataRow As Integer
        Dim RepString As String
        Dim Lang As IGdbLanguagesRow
        Dim AlreadyExisted As Boolean
        Dim GdbText As IGdbGeneralTextsRow
        Dim ExlSheet As Sheet
        Dim ExlWorksheet As Worksheet
        Dim ExlWorksheetPart As WorksheetPart
        Dim gttRow As IGdbGeneralIdsRow

        Me.Cursor = Cursors.WaitCursor
        Me.btCancel.Enabled = False
        Me.btHelp.Enabled = False
        Me.btNext.Enabled = False
        Me.btBack.Enabled = False
        Me.btFinish.Enabled = False
        Me.btStart.Enabled = False
        Try
            ' First, look up all of the languages that were referenced by the columns that we will be 
            ' importing.
            gdb.GeneralIds_Fill()
            ExlSheet = TryCast(Me.cboWorksheet.SelectedItem, SheetWrapper).Sheet
            ExlWorksheetPart = CType(ExlBookPart.GetPartById(ExlSheet.Id), WorksheetPart)
            ExlWorksheet = ExlWorksheetPart.Worksheet
            ' RowCount becomes the last data row; DataColumn is only scratch here and is
            ' reassigned per language below.
            mUtil.CalculateDataTableSize(ExlWorksheet, DataColumn, RowCount)

            ' Make sure there is at least one column selected
            Dim Count As Integer = 0
            For Each LangItem As clsImportLangListItem In Me.mLangs
                If LangItem.Selected Then Count += 1
            Next

            ' With nothing ticked, no row is read, yet the status text still reports completion.
            If Count > 0 Then
                ' Find the strings and languages in the list
                For Each LangItem As clsImportLangListItem In Me.mLangs
                    ' Calculate the column number and string
                    DataColumn = LangItem.ExcelColumn
                    ' Column 1 is registered even when not ticked, because every row reads Dict(1)
                    ' to resolve its string ID. Each column yields at most one item, so the column
                    ' numbers used as dictionary keys do not repeat.
                    If LangItem.Selected OrElse DataColumn = 1 Then
                        ' Make sure that the language is in the project, and if not, add it
                        If Not LangItem.InProject Then
                            Dim NewCultureInfo As CultureInfo = New CultureInfo(LangItem.IetfTag)
                            gdb.AddCultureInfoToGlobalDb(NewCultureInfo)
                        End If
                        ' Find this language in our database
                        Lang = gdb.Languages.FindByIetfTag(LangItem.IetfTag)
                        Dict.Add(DataColumn, Lang)
                    End If
                Next

                With Me.spProgress
                    .Text = ml_string(333, "Importing")
                    .Value = 0
                    ' Rows 2 through RowCount are one step each, so RowCount - 1 steps fill the
                    ' bar exactly; for example, a sheet with 10 rows gives 9 steps and a maximum
                    ' of 9.
                    .Maximum = RowCount - 1
                    .Minimum = 0

                    ' Loop through all of the rows
                    For DataRow = 2 To RowCount
                        LangID = -1
                        ' Get the string
                        RepString = mUtil.GetStringFromCell(1, DataRow, ExlBookPart, ExlWorksheetPart)
                        ' Figure out the language
                        Lang = Dict(1)
                        ' A row whose column 1 is empty is skipped entirely, including its other
                        ' columns, since there is no reference text to attach them to.
                        If RepString.HasContent Then
                            LangID = Lang.LanguageID

                            ' Make escape sequences from \t, \n, \\ etc 
                            If mUseEscapeSequences Then
                                ' The reference text is unescaped exactly as the translations are,
                                ' so that it matches the stored texts.
                                RepString = EscapeUtil.UnEscape(RepString, enumProgrammingLanguage.clVisualBasic, False)
                            End If

                            ' See if this string already exists in the database. 
                            gdb.GeneralTexts_FillByLanguageIDAndText(LangID, RepString)
                            ' The first matching text's StringID is reused, so a row whose
                            ' reference text is already stored only adds translations to that
                            ' existing string.
                            If gdb.GeneralTexts.Count > 0 Then
                                ' Get the string ID for this string
                                TextID = gdb.GeneralTexts(0).StringID
                            Else
                                ' Obtain a new string ID
                                TextID = gdb.NewStringId(LangID)
                                ' Re-filled because NewStringId adds an ID row that the cached
                                ' GeneralIds table would otherwise not contain when FindByStringID
                                ' runs next.
                                gdb.GeneralIds_Fill()
                            End If

                            gttRow = gdb.GeneralIds.FindByStringID(TextID)

                            ' Now, for each language, see if we are to import a string
                            For Each LangItem As clsImportLangListItem In Me.mLangs
                                If LangItem.Selected Then
                                    ' Get the column number
                                    DataColumn = LangItem.ExcelColumn

                                    ' Get the string
                                    RepString = mUtil.GetStringFromCell(DataColumn, DataRow, ExlBookPart, ExlWorksheetPart)
                                    ' Figure out the language
                                    Lang = Dict(DataColumn)
                                    If RepString.HasContent Then
                                        ' Make escape sequences from \t, \n, \\ etc 
                                        If mUseEscapeSequences Then
                                            RepString = EscapeUtil.UnEscape(RepString, enumProgrammingLanguage.clVisualBasic, False)
                                        End If

                                        ' The first '&' marks the keyboard accelerator. Its index
                                        ' is kept as the accelerator position and only that one
                                        ' '&' is removed. For example, "&File" gives 0 and "File",
                                        ' and "Save && Exit" gives 5 and "Save & Exit".
                                        Dim NewI As Integer = RepString.IndexOf("&"c)
                                        If NewI >= 0 Then RepString = Replace(RepString, "&", "", 1, 1)

                                        ' See if this string already exists in the database. 

                                        gdb.GeneralTexts_FillByStringIDAndLanguageIDAndText(TextID, Lang.LanguageID, RepString)

                                        If gdb.GeneralTexts.Count = 0 Then
                                            ' The string ID is looked up in Lang alone: the new text becomes the preferred
                                            ' translation only when Lang has no text yet for it, as when a translation is stored.
                                            gdb.GeneralTexts_FillByStringIDAndLanguageID(TextID, Lang.LanguageID)
                                            If gdb.GeneralTexts.Count = 0 Then
                                                AlreadyExisted = True
                                            Else
                                                AlreadyExisted = False
                                            End If
                                            ' NewI is stored as the position, and a missing
                                            ' accelerator (-1) is turned into a database null just
                                            ' below.
                                            GdbText = gdb.GeneralTexts.AddGeneralTextsRow(gttRow, Lang, RepString, NewI, AlreadyExisted)
                                            If NewI < 0 Then
                                                GdbText.SetAcceleratorPositionNull()
                                            End If
                                            ' Saved before the word index is built, because the
                                            ' index entry uses the highest text ID read back from
                                            ' the database.
                                            gdb.GeneralTexts_Update(GdbText)

                                            ' Add to word index
                                            Dim TextID2 As Integer
                                            ' The index entry is keyed by the largest text ID
                                            ' present once the row is saved.
                                            TextID2 = gdb.GeneralTexts_GetMaxTextID()
                                            gdb.AddWordIndex(RepString, Lang.NeutralID, LangItem.CultureInfo, TextID2)
                                        Else
                                            ' This string already exists. All we need to do at this point is update the
                                            ' accelerator location
                                            GdbText = gdb.GeneralTexts(0)
                                            If NewI < 0 Then
                                                GdbText.SetAcceleratorPositionNull()
                                            Else
                                                GdbText.AcceleratorPosition = NewI
                                            End If
                                            gdb.GeneralTexts_Update(GdbText)
                                        End If
                                    End If
                                End If
                            Next LangItem
                        End If
                        ' Counts skipped rows too, so the bar always reaches its maximum.
                        .Value += 1
                    Next DataRow
                End With
            End If

            Me.spProgress.Text = ml_string(337, "Import complete")
        Finally
            Me.btCancel.Enabled = True
            Me.btHelp.Enabled = True
            Me.btNext.Enabled = False
            Me.btBack.Enabled = True
            Me.btFinish.Enabled = True
            Me.btStart.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exports the global database to the selected worksheet in the layout DoImport reads: row 1
    ''' holds the IETF tags of the selected languages, one column each, and every further row one
    ''' string ID with its text in each of them. Where a language holds several texts for a string,
    ''' the preferred translation is written. Strings without a text in any selected language are
    ''' left out. The sheet is created, or its old content replaced, and the file is saved and
    ''' closed.
    ''' </summary>
    Private Sub DoExport()
        ' Stays Nothing until a sheet of the chosen name is found, and otherwise a new sheet is
        ' created.
        Dim ExlSheet As Sheet = Nothing
        Dim ExlWorksheet As Worksheet
        Dim ExlWorksheetPart As WorksheetPart
        ' The combo text is used rather than the selected item, so a name typed in export mode, or
        ' the default entry, is matched or created by name.
        Dim SheetName As String = Me.cboWorksheet.Text
        Dim Langs As New List(Of IGdbLanguagesRow)
        ' Maps string ID to language ID to the single text chosen for export.
        Dim Texts As New Dictionary(Of Integer, Dictionary(Of Integer, IGdbGeneralTextsRow))
        Dim Col, DataRow As Integer
        Dim RepString As String

        Me.Cursor = Cursors.WaitCursor
        Me.btCancel.Enabled = False
        Me.btHelp.Enabled = False
        Me.btNext.Enabled = False
        Me.btBack.Enabled = False
        Me.btFinish.Enabled = False
        Me.btStart.Enabled = False
        Try
            ' Langs keeps the grid's order, and that order becomes the column order of the sheet;
            ' ticked items whose tag the database does not know are left out.
            For Each LangItem As clsImportLangListItem In Me.mLangs
                If LangItem.Selected Then
                    Dim Lang As IGdbLanguagesRow = gdb.Languages.FindByIetfTag(LangItem.IetfTag)
                    If Lang IsNot Nothing Then Langs.Add(Lang)
                End If
            Next

            If Langs.Count > 0 Then
                ' The workbook read at the worksheet step stays open; a new file is created here.
                If ExlDocument Is Nothing Then
                    ExlDocument = mUtil.OpenWorkbookFile(Me.txtFilename.Text, True)
                    ExlBookPart = ExlDocument.WorkbookPart
                    ExlBook = ExlBookPart.Workbook
                End If

                ' Looks the sheet up by name, because an export may target a sheet that already
                ' exists in a workbook read earlier.
                For Each S As Sheet In ExlBook.Descendants(Of Sheet)()
                    If S.Name.Value = SheetName Then
                        ExlSheet = S
                        Exit For
                    End If
                Next
                If ExlSheet Is Nothing Then
                    ExlWorksheetPart = ExlBookPart.AddNewPart(Of WorksheetPart)()
                    ExlWorksheetPart.Worksheet = New Worksheet(New SheetData())
                    Dim ExlSheets As Sheets = ExlBook.GetFirstChild(Of Sheets)()
                    If ExlSheets Is Nothing Then ExlSheets = ExlBook.AppendChild(New Sheets())
                    ' The relationship ID links the sheet entry to its new part. The new SheetId
                    ' is one more than the largest in use, for example 4 when sheets 1 and 3
                    ' exist, or 1 when there are none.
                    ExlSheet = New Sheet With {
                        .Name = SheetName,
                        .Id = ExlBookPart.GetIdOfPart(ExlWorksheetPart),
                        .SheetId = ExlSheets.Elements(Of Sheet)().Select(Function(sh) sh.SheetId.Value).DefaultIfEmpty(0UI).Max() + 1UI}
                    ExlSheets.Append(ExlSheet)
                Else
                    ' An existing sheet of that name gets the new content in place of the old.
                    ExlWorksheetPart = CType(ExlBookPart.GetPartById(ExlSheet.Id), WorksheetPart)
                    ExlWorksheetPart.Worksheet = New Worksheet(New SheetData())
                End If
                ExlWorksheet = ExlWorksheetPart.Worksheet
                ' The style sheet is created before any cell is written, since text cells refer to
                ' the CellFormat_LanguageText format it provides.
                mUtil.CreateStyleSheet(ExlBookPart)

                ' Row 1 gets each language's IETF tag, the same header that
                ' InitLanguageListForImport reads back.
                For Col = 1 To Langs.Count
                    mUtil.InsertHeaderCellInWorksheet(Col, ExlWorksheet, Langs(Col - 1).IetfLanguageTag)
                Next

                ' Collect the texts by string ID and language ID
                gdb.GeneralIds_Fill()
                gdb.GeneralTexts_Fill()
                For Each GdbText As IGdbGeneralTextsRow In gdb.GeneralTexts
                    Dim ByLang As Dictionary(Of Integer, IGdbGeneralTextsRow) = Nothing
                    If Not Texts.TryGetValue(GdbText.StringID, ByLang) Then
                        ByLang = New Dictionary(Of Integer, IGdbGeneralTextsRow)
                        Texts.Add(GdbText.StringID, ByLang)
                    End If
                    ' The first text seen for a language is kept until a text marked as preferred
                    ' replaces it. If several are marked, the last one read wins; for example, the
                    ' texts A, B (preferred) and C give B.
                    If Not ByLang.ContainsKey(GdbText.LanguageID) OrElse GdbText.PreferredTranslation Then
                        ByLang(GdbText.LanguageID) = GdbText
                    End If
                Next

                With Me.spProgress
                    .Text = ml_string(338, "Exporting")
                    .Value = 0
                    ' One step per string ID, whether it is written or skipped.
                    .Maximum = gdb.GeneralIds.Count
                    .Minimum = 0

                    DataRow = 2
                    For Each gttRow As IGdbGeneralIdsRow In gdb.GeneralIds
                        Dim ByLang As Dictionary(Of Integer, IGdbGeneralTextsRow) = Nothing
                        ' Strings with a text in at least one exported language get a row, and
                        ' DataRow only advances for them, so the sheet has no empty rows. A
                        ' language without a text for that string leaves its cell empty.
                        If Texts.TryGetValue(gttRow.StringID, ByLang) AndAlso Langs.Any(Function(l) ByLang.ContainsKey(l.LanguageID)) Then
                            For Col = 1 To Langs.Count
                                Dim GdbText As IGdbGeneralTextsRow = Nothing
                                If ByLang.TryGetValue(Langs(Col - 1).LanguageID, GdbText) Then
                                    ' The accelerator goes back in as '&', which the import removes again
                                    RepString = GdbText.TextWithAccelerator
                                    ' Make \t, \n, \\ etc from the special characters
                                    If mUseEscapeSequences Then
                                        RepString = EscapeUtil.Escape(RepString, enumProgrammingLanguage.clVisualBasic, False)
                                    End If
                                    mUtil.InsertTextCellInWorksheetWithFormat(Col, DataRow, ExlWorksheet, RepString, mUtil.CellFormat_LanguageText)
                                End If
                            Next
                            DataRow += 1
                        End If
                        .Value += 1
                    Next gttRow
                End With

                ' The worksheet and the workbook are saved before the package is closed. The
                ' fields are then cleared so that the cleanup after the dialog does not close the
                ' document a second time.
                ExlWorksheet.Save()
                ExlBook.Save()
                ExlDocument.Close()
                ExlDocument = Nothing
                ExlBookPart = Nothing
                ExlBook = Nothing
                ' The worksheets are read again if the user steps back to the worksheet step.
                Me.WorksheetsReadFromFile = ""
            End If

            Me.spProgress.Text = ml_string(1541, "Export complete")
        Finally
            Me.btCancel.Enabled = True
            Me.btHelp.Enabled = True
            Me.btNext.Enabled = False
            Me.btBack.Enabled = True
            Me.btFinish.Enabled = True
            Me.btStart.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the combo text; for import the drop-down list accepts it only if a sheet of that
    ''' name exists, which is why the worksheet step enables this button in that case alone.
    ''' </summary>
    Private Sub btUseProjectName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUseProjectName.Click
        Try
            Me.cboWorksheet.Text = DefaultSheetName
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub txtFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilename.TextChanged
        Try
            Me.btNext.Enabled = OkToGotoNextStep()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies every caption in the current UI language, both at construction and on each
    ''' language change; the per-direction titles set by the option handlers are overwritten here
    ''' until an option changes again.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(536, "Global Translations - Excel Import/Export")
        Me.btAll.Text = ml_string(123, "All")
        Me.btBack.Text = ml_string(107, "<< Back")
        Me.btBrowse.Text = ml_string(113, "Browse")
        Me.btCancel.Text = ml_string(43, "Cancel")
        Me.btFinish.Text = ml_string(112, "Finish")
        Me.btHelp.Text = ml_string(44, "Help")
        Me.btInvert.Text = ml_string(125, "Invert")
        Me.btNext.Text = ml_string(106, "Next >>")
        Me.btNone.Text = ml_string(124, "None")
        Me.btStart.Text = ml_string(119, "Start ??port")
        Me.btUseProjectName.Text = ml_string(537, "Use Default Name")
        Me.cbUseEscapeSequences.Text = ml_string(1717, "Use escape sequences")
        Me.colIetfTag.HeaderText = ml_string(1236, "IETF Tag")
        Me.colInProject.HeaderText = ml_string(978, "In Project")
        Me.colVisibleName.HeaderText = ml_string(396, "Language")
        Me.dlgExcelFile.Filter = ml_string(538, "Excel Files (*.xlsx)|*.xlsx|All Files (*.*)|*.*")
        Me.lblSubTitle1.Text = ml_string(111, "Select Import or Export")
        Me.lblSubTitle2.Text = ml_string(114, "Enter Filename")
        Me.lblSubTitle3.Text = ml_string(117, "Select Worksheet")
        Me.lblSubTitle4.Text = ml_string(115, "Select Languages")
        Me.lblTitle1.Text = ml_string(110, "Excel Import/Export")
        Me.lblTitle2.Text = ml_string(110, "Excel Import/Export")
        Me.lblTitle3.Text = ml_string(110, "Excel Import/Export")
        Me.lblTitle4.Text = ml_string(110, "Excel Import/Export")
        Me.lblTitle5.Text = ml_string(110, "Excel Import/Export")
        Me.optExport.Text = ml_string(108, "Export")
        Me.optImport.Text = ml_string(109, "Import")
    End Sub

    ''' <summary>
    ''' Keeps Next in step with the ticks; the handler runs once the grid commits the cell value.
    ''' </summary>
    Private Sub dgvLanguages_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Me.btNext.Enabled = OkToGotoNextStep()
    End Sub

    ''' <summary>
    ''' The grid does not notice changes made to the list items in code, so it is refreshed to show
    ''' them; Next is not re-evaluated here.
    ''' </summary>
    Private Sub btAll_Click(sender As Object, e As EventArgs) Handles btAll.Click
        Try
            For Each LangItem In Me.mLangs
                LangItem.Selected = True
            Next
            Me.dgvLanguages.Refresh()
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btNone_Click(sender As Object, e As EventArgs) Handles btNone.Click
        Try
            For Each LangItem In Me.mLangs
                LangItem.Selected = False
            Next
            Me.dgvLanguages.Refresh()
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub btInvert_Click(sender As Object, e As EventArgs) Handles btInvert.Click
        Try
            For Each LangItem In Me.mLangs
                LangItem.Selected = Not LangItem.Selected
            Next
            Me.dgvLanguages.Refresh()
        Catch ex As System.Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Pairs with the AddHandler in the constructor, so the language-change event no longer holds
    ''' or calls this form once it is disposed.
    ''' </summary>
    Private Sub frmGlobalExcel_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    ''' <summary>
    ''' A different sheet means the language columns may differ, so the list is rebuilt on the next
    ''' visit to the languages step.
    ''' </summary>
    Private Sub cboWorksheet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboWorksheet.SelectedIndexChanged
        InitLanguageDone = False
    End Sub

    ''' <summary>
    ''' Resets the wizard state, proposes GlobalTranslations.xlsx in a MultiLang folder under the
    ''' common documents folder, and shows the dialog modally. CreateDirectory does nothing when the
    ''' folder already exists. The returned result is OK only after an import ran.
    ''' </summary>
    Public Async Function ShowExcelDialogAsync(IsLicensed As Boolean) As Task(Of System.Windows.Forms.DialogResult)
        Me.mResponse = System.Windows.Forms.DialogResult.Cancel

        Dim c As Integer = gdb.Languages.Count
        Me.NewFile = True
        Me.WorksheetsReadFromFile = ""
        Me.InitLanguageDone = False

        ' Initialize the default filename in the common documents folder
        Dim CatFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\MultiLang"
        Dim dir As DirectoryInfo = IO.Directory.CreateDirectory(CatFolder)
        Me.txtFilename.Text = CatFolder & "\GlobalTranslations.xlsx"

        Await SetStepAsync(enumSteps.stepDirection)

        Me.ShowDialog(controlToolWindow)

        ' Do some cleanup
        If Not ExlDocument Is Nothing Then
            ' Spreadsheet file is still open, close it 
            ExlDocument.Close()
            ExlDocument = Nothing
            ExlBookPart = Nothing
            ExlBook = Nothing
        End If

        Return mResponse
    End Function


    ''' <summary>
    ''' Async Sub because it is an event handler; the Try covers the awaited step change too, since
    ''' errors after the Await come back on the UI thread inside it.
    ''' </summary>
    Private Async Sub btNext_Click(sender As Object, e As EventArgs) Handles btNext.Click
        Try
            If Not Me.OkToGotoNextStep() Then
                Exit Sub
            End If
            Await Me.SetStepAsync(Me.GetNextStep())
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Async Sub btBack_Click(sender As Object, e As EventArgs) Handles btBack.Click
        Try
            Await Me.SetStepAsync(Me.GetPrevStep())
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the panel for NewStep, then does that step's loading, then sets the buttons. The
    ''' worksheet and language loads run only when their inputs changed, tracked by
    ''' WorksheetsReadFromFile and InitLanguageDone.
    ''' </summary>
    Private Async Function SetStepAsync(NewStep As enumSteps) As Task
        Me.CurrentStep = NewStep
        Select Case Me.CurrentStep
            Case enumSteps.stepDirection
                Panel1.BringToFront()
            Case enumSteps.stepFile
                Panel2.BringToFront()
            Case enumSteps.stepWorksheet
                Panel3.BringToFront()
            Case enumSteps.stepLanguages
                Panel4.BringToFront()
            Case enumSteps.stepProgress
                Panel5.BringToFront()
        End Select
        btBack.Enabled = Me.CurrentStep > enumSteps.stepFirst

        Select Case Me.CurrentStep
            Case enumSteps.stepDirection

            Case enumSteps.stepFile

            Case enumSteps.stepWorksheet
                ' That means we are done with the file step. Read the worksheets
                If System.IO.Path.GetExtension(Me.txtFilename.Text).ToLower = ".xls" Then
                    ' Change the extension to xlsx
                    Me.txtFilename.Text = System.IO.Path.ChangeExtension(Me.txtFilename.Text, ".xlsx")
                End If

                Dim I As Integer
                Dim bHasDefaultSheet As Boolean
                Dim SelIndex As Integer
                Dim ExlSheet As Sheet
                ' The same path as last time keeps the listed sheets and the open document, so
                ' going Back and Next again does not reopen the file.
                If Me.WorksheetsReadFromFile <> Me.txtFilename.Text Then
                    If System.IO.File.Exists(Me.txtFilename.Text) Then
                        Me.NewFile = False
                    Else
                        Me.NewFile = True
                    End If

                    SelIndex = -1
                    If Not Me.ExlDocument Is Nothing Then
                        ' Close the existing spreadsheet
                        ExlDocument.Close()
                        Me.ExlDocument = Nothing
                        Me.ExlBookPart = Nothing
                        Me.ExlBook = Nothing
                    End If

                    Me.InitLanguageDone = False
                    ' Import may only pick an existing sheet, while export may type a new sheet
                    ' name.
                    If Me.optImport.Checked Then
                        Me.cboWorksheet.DropDownStyle = ComboBoxStyle.DropDownList
                    Else
                        Me.cboWorksheet.DropDownStyle = ComboBoxStyle.DropDown
                    End If
                    Me.cboWorksheet.Items.Clear()

                    If Not Me.NewFile Then
                        ' Read all worksheets
                        ExlDocument = SpreadsheetDocument.Open(txtFilename.Text, True, New OpenSettings() With {
                                .RelationshipErrorHandlerFactory = Function(package) New UriRelationshipErrorHandler()})

                        ExlBookPart = Me.ExlDocument.WorkbookPart
                        ExlBook = Me.ExlBookPart.Workbook

                        bHasDefaultSheet = False
                        For Each ExlSheet In Me.ExlBook.Descendants(Of Sheet)()
                            I = Me.cboWorksheet.Items.Add(New SheetWrapper(ExlSheet))
                            If ExlSheet.Name.Value = DefaultSheetName Then
                                SelIndex = I
                                bHasDefaultSheet = True
                            End If
                        Next
                    End If

                    ' A missing file only raises a warning on import; the combo stays empty, so
                    ' Next stays disabled.
                    If Me.optImport.Checked Then
                        If Me.NewFile Then
                            Await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml_string(326, "File does not exist."), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        End If
                        Me.btUseProjectName.Enabled = bHasDefaultSheet
                    Else
                        If Not bHasDefaultSheet Then
                            ' When the workbook has no sheet with the default name, export gets an
                            ' entry without a sheet, which shows the default name and is
                            ' preselected.
                            SelIndex = Me.cboWorksheet.Items.Add(New SheetWrapper(Nothing))
                        End If
                        Me.btUseProjectName.Enabled = True
                    End If

                    ' The default-name entry is preferred, then the first sheet; an empty combo
                    ' leaves nothing selected.
                    If SelIndex = -1 Then
                        If Me.cboWorksheet.Items.Count > 0 Then
                            Me.cboWorksheet.SelectedIndex = 0
                        End If
                    Else
                        Me.cboWorksheet.SelectedIndex = SelIndex
                    End If

                    Me.WorksheetsReadFromFile = Me.txtFilename.Text
                End If
            Case enumSteps.stepLanguages
                ' That means we are done with step 3. Build up the next steps
                If Not Me.InitLanguageDone Then
                    If Me.optImport.Checked Then
                        Me.InitLanguageListForImport()
                    Else
                        Me.InitLanguageListForExport()
                    End If
                    Me.InitLanguageDone = True
                End If

            Case enumSteps.stepProgress
        End Select
        ' Next works on every step but the last; on the progress step Finish depends on
        ' OkToGotoNextStep, which is False there, so only a completed Start enables it.
        If Me.CurrentStep <> enumSteps.stepProgress Then
            Me.btNext.Enabled = OkToGotoNextStep()
            Me.btFinish.Enabled = False
        Else
            Me.btNext.Enabled = False
            Me.btFinish.Enabled = OkToGotoNextStep()
        End If
    End Function

    ''' <summary>
    ''' Combo item for one sheet. A null sheet stands for the default sheet name in export mode, and
    ''' DoExport then creates that sheet.
    ''' </summary>
    Private Class SheetWrapper
        Public Property Sheet As Sheet

        Public Sub New(ExlSheet As Sheet)
            Me.Sheet = ExlSheet
        End Sub

        ''' <summary>
        ''' Falls back to the default sheet name for the entry without a sheet.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                If Me.Sheet Is Nothing Then
                    Return DefaultSheetName
                Else
                    Return Me.Sheet.Name.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the string that should appear in the display combo for this sheet
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Class
