' Reads and writes a one-sheet spreadsheet layout that holds strings for several projects at once:
' column A holds the string ID, column B the project name, and each later column holds one
' language IETF tag or a Comment column. CheckWorksheetFormat decides whether a sheet has this
' layout, and GetLanguagesFromWorksheet turns its language headers into import choices, each
' keeping its column index. ExportToWorksheet opens the file through the mUtil helper and hands
' the sheet to ExportToOpenWorkbook. That method writes every active project below one shared
' header row and stores each selected language's column in its ExcelColumn. ImportFromWorksheet
' groups the rows by project name and reads each selected column back through ExcelColumn into
' that project's translation store, raising the three progress events once per project.
Imports System.Globalization
Imports MultiLangBase
Imports Wintellect.PowerCollections

Partial Friend Class clsOpenXmlMultipleProjectSimple
    Implements ifSpreadsheet
    ''' <summary>
    ''' A single helper does all the cell reading and writing, the sizing of the data table and the
    ''' cell formats, and every method here shares it.
    ''' </summary>
    Private mUtil As New clsOpenXmlUtil

    ''' <summary>
    ''' ProgressText names the current project or phase, ProgressInit resets the range for each
    ''' project, and ProgressValue reports the rows done within that project.
    ''' </summary>
    Public Event ProgressText(Text As String) Implements ifSpreadsheet.ProgressText
    Public Event ProgressInit(Value As Integer, Max As Integer) Implements ifSpreadsheet.ProgressInit
    Public Event ProgressValue(Value As Integer) Implements ifSpreadsheet.ProgressValue

    Public ReadOnly Property MultipleWorksheet As Boolean Implements ifSpreadsheet.MultipleWorksheet
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property MultipleProject As Boolean Implements ifSpreadsheet.MultipleProject
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ifSpreadsheet.Name
        Get
            ' The display name comes from ml_string entry 2184, with the English text as the
            ' fallback.
            Return MLString.ml_string(2184, "Multiple Project")
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when A1 is "ID" and B1 is "Project", each header from column C to the last
    ''' used column is "Comment" or a tag GetCultureInfo accepts, and each non-empty ID cell below
    ''' row 1 parses as an Integer.
    ''' </summary>
    Public Function CheckWorksheetFormat(ExlBookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart, ExlSheetPart As DocumentFormat.OpenXml.Packaging.WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorksheetFormat
        Dim CellValue As String
        Dim Ws As DocumentFormat.OpenXml.Spreadsheet.Worksheet = ExlSheetPart?.Worksheet
        Dim sheetData As DocumentFormat.OpenXml.Spreadsheet.SheetData = Ws?.GetFirstChild(Of DocumentFormat.OpenXml.Spreadsheet.SheetData)()

        Dim MaxColIndex As Integer
        Dim MaxRowIndex As Integer
        mUtil.CalculateDataTableSize(Ws, MaxColIndex, MaxRowIndex)

        ' The header row is found by its stored RowIndex rather than by position, so a sheet whose
        ' first row element is row 3 has no row 1 and is rejected.
        Dim R1 As DocumentFormat.OpenXml.Spreadsheet.Row = sheetData?.Elements(Of DocumentFormat.OpenXml.Spreadsheet.Row)().FirstOrDefault(Function(x As DocumentFormat.OpenXml.Spreadsheet.Row) x.RowIndex.Value = 1)


        If R1 Is Nothing Then Return False

        ' Check first line with headers
        CellValue = mUtil.GetStringFromCell("A1", ExlBookPart, R1)
        ' The third argument True makes the comparison ignore case, so "id" and "Id" also pass.
        If String.Compare(CellValue, "ID", True) <> 0 Then Return False
        CellValue = mUtil.GetStringFromCell("B1", ExlBookPart, R1)
        If String.Compare(CellValue, "Project", True) <> 0 Then Return False

        ' Check if all language IETF tags exist on line 1
        For i As Integer = 3 To MaxColIndex
            CellValue = mUtil.GetStringFromCell(i, 1, ExlBookPart, R1)
            ' A Comment header is accepted in any position among the language columns, not only in
            ' the last one.
            If String.Compare(CellValue, "Comment", True) = 0 Then Continue For
            Dim MLCI As System.Globalization.CultureInfo
            ' GetCultureInfo throws on a tag it does not recognize. The catch turns that into
            ' Nothing, so a bad header rejects the sheet instead of raising an error.
            Try
                MLCI = System.Globalization.CultureInfo.GetCultureInfo(CellValue)
            Catch ex As Exception
                MLCI = Nothing
            End Try
            If MLCI Is Nothing Then Return False
        Next

        ' Check string ID values for all language lines
        For i As Integer = 2 To MaxRowIndex
            CellValue = mUtil.GetStringFromCell(1, i, ExlBookPart, ExlSheetPart)
            Dim StringValue As Integer
            If _
                Not String.IsNullOrEmpty(CellValue) _
                AndAlso
                Not Integer.TryParse(CellValue, StringValue) _
            Then
                ' If the ID cell is not empty but is not a number
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds one list item per language header from column C onward, skipping empty and Comment
    ''' headers. Headers that the CultureInfo constructor rejects are dropped by the empty catch, so
    ''' the list can be shorter than the number of columns.
    ''' </summary>
    Public Function GetLanguagesFromWorksheet(MLProject As MultiLangProject.ProjectInfoEx, ExlBookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart, ExlSheetPart As DocumentFormat.OpenXml.Packaging.WorksheetPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorksheet
        Dim Ws As DocumentFormat.OpenXml.Spreadsheet.Worksheet = ExlSheetPart?.Worksheet
        Dim RetVal As New List(Of clsImportLangListItem)
        Dim MaxColIndex As Integer
        Dim MaxRowIndex As Integer

        mUtil.CalculateDataTableSize(Ws, MaxColIndex, MaxRowIndex)

        For i As Integer = 3 To MaxColIndex

            Dim IetfTag As String = mUtil.GetStringFromCell(i, 1, ExlBookPart, ExlSheetPart)

            If Not IetfTag.HasContent() Then Continue For

            If String.Compare(IetfTag, "Comment", True) = 0 Then Continue For


            ' Records whether the tag is already among the active languages, so the item can show
            ' that state.
            Dim IsOnLanguageList As Boolean = ActiveLanguages.ExistsByIetfTag(IetfTag)

            Try
                Dim ci As New CultureInfo(IetfTag)

                ' The column index i travels with the item, and ImportFromWorksheet later copies
                ' it into the language's ExcelColumn to know which cells to read.
                Dim CurrentItem As New clsImportLangListItem(ci, IsOnLanguageList, i)

                ' The project's original language starts deselected, and ImportFromWorksheet only
                ' imports the items that are Selected.
                If MLProject.IsOriginalLanguage(ci) Then
                    CurrentItem.Selected = False
                End If

                RetVal.Add(CurrentItem)
            Catch ex As Exception
            End Try

        Next
        Return RetVal

    End Function

    ''' <summary>
    ''' Writes the sheet WorksheetName of DestinationFile through ExportToOpenWorkbook, creating the
    ''' file or the sheet when missing. False when the file is open in another application.
    ''' </summary>
    Public Async Function ExportToWorksheet(ByVal MLProject As ProjectInfoEx, ByVal DestinationFile As String, ByVal WorksheetName As String, ByVal UseResourceFallback As Boolean, ByVal OnlySelectedStatus As Boolean, ByVal UseBackgroundColour As Boolean, ByVal UseEscapeSequences As Boolean, ByVal ExportNonSelectedTexts As Boolean) As Task(Of Boolean) Implements ifSpreadsheet.ExportToWorksheet
        ' The flag carries the failure out of the Catch block because Visual Basic does not allow
        ' Await inside a Catch, and the message has to be awaited.
        Dim FileInUse As Boolean = False
        Try
            ' mUtil opens or creates the file and sheet and passes the sheet part to the lambda.
            ' Any IOException raised in this call is reported with the same "file in use" message.
            mUtil.ExportToWorkbookFile(DestinationFile, WorksheetName, Sub(SheetPart) ExportToOpenWorkbook(MLProject, SheetPart, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences))
        Catch ex As IO.IOException
            FileInUse = True
        End Try
        If FileInUse Then
            Dim strMessage As SystemString
            strMessage.Value = ml_string(240, "The file is already open in another application. You may retry after it is closed.")
            Await ShowUserMsgAsync(enumMessageType.OK, strMessage)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the sheet's rows and column definitions, then writes the header row and one row per
    ''' exported string ID for each active project. The language columns come from the selected
    ''' active languages, not from each project's own language list.
    ''' </summary>
    Public Sub ExportToOpenWorkbook(ByVal NotUsedProjectParam As MultiLangProject.ProjectInfoEx,
                            ByVal ExlSheet As DocumentFormat.OpenXml.Packaging.WorksheetPart,
                            ByVal UseResourceFallback As Boolean,
                            ByVal OnlySelectedStatus As Boolean,
                            ByVal UseBackgroundColour As Boolean,
                            ByVal UseEscapeSequences As Boolean) Implements ifSpreadsheet.ExportToOpenWorkbook

        Log("Excel multiple project simple format export started (OpenXML)")

        Dim r, c, commentColumn As Integer
        Dim Ws As DocumentFormat.OpenXml.Spreadsheet.Worksheet = ExlSheet.Worksheet
        Dim Cols As DocumentFormat.OpenXml.Spreadsheet.Columns = Nothing

        ' Fix sheet metadata

        Ws.GetFirstChild(Of DocumentFormat.OpenXml.Spreadsheet.SheetData).RemoveAllChildren()
        Cols = Ws.GetFirstChild(Of DocumentFormat.OpenXml.Spreadsheet.Columns)()
        ' The worksheet schema requires Columns to appear before SheetData, which is why a new
        ' element is inserted at that position.
        If Cols Is Nothing Then
            Cols = New DocumentFormat.OpenXml.Spreadsheet.Columns
            ' The Columns element is inserted directly ahead of SheetData in the worksheet.
            Ws.InsertBefore(Cols, Ws.GetFirstChild(Of DocumentFormat.OpenXml.Spreadsheet.SheetData))
        End If
        ' Old column definitions are removed so that repeated exports do not pile up overlapping
        ' width entries.
        Cols.RemoveAllChildren()

        ' Write header line

        mUtil.InsertHeaderCellInWorksheet(1, Ws, "ID")
        mUtil.InsertHeaderCellInWorksheet(2, Ws, "Project")

        ' Fixed widths are set for the first two columns: 10 for ID and 30 for Project.
        Cols.Append({New DocumentFormat.OpenXml.Spreadsheet.Column With {
            .Min = 1,
            .Max = 1,
            .Width = 10,
            .CustomWidth = True}})

        Cols.Append({New DocumentFormat.OpenXml.Spreadsheet.Column With {
            .Min = 2,
            .Max = 2,
            .Width = 30,
            .CustomWidth = True}})

        c = 3
        ' Selected languages take columns in list order, starting at 3. For example, three
        ' selected languages get columns 3, 4 and 5, and the Comment column becomes 6. ExcelColumn
        ' is written on the shared language object and read back at the cell-writing step below.
        For Each L As MyCultureInfo In ActiveLanguages.Where(Function(x) x.Selected())

            Log("Language {0},{1},{2} Excel Column {3}",
                L.VisibleName, L.CultureInfo.LCID, L.IetfTag, c)
            L.ExcelColumn = c
            mUtil.InsertHeaderCellInWorksheet(c, Ws, L.IetfTag)
            c += 1

        Next

        ' A single Column element gives width 25 to the whole language range, from column 3 to the
        ' last language column.
        Cols.Append({New DocumentFormat.OpenXml.Spreadsheet.Column With {
            .Min = 3,
            .Max = CUInt(c - 1),
            .Width = 25,
            .CustomWidth = True}})

        ' The comment column sits directly after the last language column.
        commentColumn = c

        ' Write comment header
        mUtil.InsertHeaderCellInWorksheet(commentColumn, Ws, MLString.ml_string(1103, "Comment"))

        Cols.Append({New DocumentFormat.OpenXml.Spreadsheet.Column With {
            .Min = CUInt(commentColumn),
            .Max = CUInt(commentColumn),
            .Width = 50,
            .CustomWidth = True}})


        ' The row counter is not reset per project, so each project's rows continue below the
        ' previous project's rows.
        r = 2
        For Each MLP As MultiLangProject.ProjectInfoEx In ActiveProjects

            Dim VSProjectName As String = MLP.ProjectName
            Dim OriginalIetfTag As String = MLP.OriginalIetfTag

            Dim IDList As List(Of Integer) = ListOfUsedIDs(MLP)

            Dim ListToWrite As List(Of Integer)  ' List with the IDs that will be written to Excel

            ' When only the selected status is wanted, the tags of project languages that are both
            ' Selected and Filtered are passed to ListOfUntranslatedIds, which narrows the IDs
            ' that get written.
            If OnlySelectedStatus Then
                Dim NotUsedLangTags As New List(Of String)(
                    From TempLang In MLP.Languages
                    Where TempLang.Selected AndAlso TempLang.Filtered
                    Select TempLang.IetfTag)

                ListToWrite = ListOfUntranslatedIds(MLP.TranslationStore, IDList, NotUsedLangTags)
            Else
                ' No additional filtering on language IetfTag
                ListToWrite = IDList
            End If

            ' Initialize progress bar
            Dim RowCounter As Integer = 0
            RaiseEvent ProgressText(VSProjectName)
            ' The progress range restarts for every project and equals the number of rows that
            ' project will write.
            RaiseEvent ProgressInit(0, ListToWrite.Count)

            For Each iStringId As Integer In ListToWrite
                mUtil.InsertNumericCellInWorksheet(1, r, Ws, iStringId)
                mUtil.InsertTextCellInWorksheet(2, r, Ws, VSProjectName)

                For Each IT As MyCultureInfo In ActiveLanguages.Where(Function(x) x.Selected)

                    c = IT.ExcelColumn
                    ' Lookup order: first the language itself, then, only with
                    ' UseResourceFallback, the tag from FallbackIetfTagInProject (an empty tag
                    ' skips this step), then the project's original language. When all three miss,
                    ' the cell stays unwritten.
                    Dim TD As MultiLangProjectDatabase.ITranslation = MLP.TranslationStore.TranslationForIDAndLang(iStringId, IT.IetfTag)
                    If TD Is Nothing AndAlso UseResourceFallback Then

                        Dim RFL As String = IT.FallbackIetfTagInProject(MLP)
                        If RFL.Length > 0 Then
                            TD = MLP.TranslationStore.TranslationForIDAndLang(iStringId, RFL)
                        End If

                    End If

                    If TD Is Nothing AndAlso UseResourceFallback Then
                        TD = MLP.TranslationStore.TranslationForIDAndLang(iStringId, OriginalIetfTag)
                    End If

                    If TD IsNot Nothing Then
                        Dim StringToWrite As String = TD.Text
                        ' Cells use the plain language-text format unless UseBackgroundColour
                        ' switches to a format chosen by the translation status.
                        Dim Fmt As Integer = mUtil.CellFormat_LanguageText
                        If UseEscapeSequences Then

                            ' Escaping uses the clExcelExport mode, and ImportFromWorksheet
                            ' unescapes with the same mode. A round trip therefore needs the same
                            ' UseEscapeSequences setting on both sides.
                            StringToWrite = MultiLangCommon.EscapeUtil.Escape(StringToWrite, MultiLangCommon.enumProgrammingLanguage.clExcelExport, False)
                        End If

                        If UseBackgroundColour Then
                            Fmt = mUtil.GetCellFormatForStatus(TD.Status)
                        End If

                        Log("Cell ({0},{1}) = {2}", r, c, StringToWrite)
                        mUtil.InsertTextCellInWorksheetWithFormat(c, r, Ws, StringToWrite, Fmt)
                    End If
                Next

                ' Write comment
                Dim S As MultiLangProjectDatabase.IStringID = MLP.TranslationStore.GetStringID(iStringId)
                ' The comment cell is written only when the store has a record for this string ID.
                If S IsNot Nothing Then
                    mUtil.InsertTextCellInWorksheetWithFormat(commentColumn, r, Ws, S.Comment, mUtil.CellFormat_CommentText)
                End If

                RowCounter += 1
                ' The progress value counts rows within the current project only, in line with the
                ' range set by ProgressInit.
                RaiseEvent ProgressValue(RowCounter)
                r += 1
            Next

        Next

        ' Update progress bar
        RaiseEvent ProgressText(MLString.ml_string(1541, "Export complete"))

    End Sub

    ''' <summary>
    ''' The workbook-level check returns False, so this layout is recognized only through
    ''' CheckWorksheetFormat.
    ''' </summary>
    Public Function CheckWorkbookFormat(
        Book As DocumentFormat.OpenXml.Packaging.WorkbookPart,
        Sheet As DocumentFormat.OpenXml.Packaging.WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorkbookFormat

        Return False
    End Function
    Public Function GetLanguagesFromWorkbook(
        MLProject As MultiLangProject.ProjectInfoEx,
        Book As DocumentFormat.OpenXml.Packaging.WorkbookPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorkbook
        Return Nothing
    End Function

    ''' <summary>
    ''' Groups the data rows by project name, matches each group to an active project, and collects
    ''' the selected languages (adding missing ones that have data). It then stores or drops each
    ''' cell's text inside a bulk update. LangAdded reports whether any language was added.
    ''' OrigIDsForProject collects project-name and string-ID pairs for new IDs and for changes to
    ''' the original language.
    ''' </summary>
    Public Async Function ImportFromWorksheet(NotUsedProjectParam As MultiLangProject.ProjectInfoEx, ExlBookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart, ExlSheetPart As DocumentFormat.OpenXml.Packaging.WorksheetPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As MultiLangCommon.Ref(Of Boolean), OrigIDsForProject As Wintellect.PowerCollections.OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorksheet
        Log("Multiple project simple excel import started")

        ' Introduce asynchronious behaviour
        Await WaitABit()

        Dim Ws As DocumentFormat.OpenXml.Spreadsheet.Worksheet = ExlSheetPart?.Worksheet
        Dim MaxRowIndex As Integer
        Dim MaxColIndex As Integer

        ' LangAdded is reset first, so it ends True only when this run added a language.
        LangAdded.Value = False

        ' The status option is saved to the settings store before any row is read.
        AddInSettings.ImportSetStatusOfAllTexts = UpdateStatusOfAllTexts
        AddInSettings.SaveToRegistry()

        mUtil.CalculateDataTableSize(Ws, MaxColIndex, MaxRowIndex)

        ' The False argument forbids duplicate values under a key, and keys are kept ordered. Rows
        ' with the same name gather under one key in ascending row order. For example, rows 2 and
        ' 5 named "App" and row 3 named "Lib" give App {2,5} and Lib {3}.
        Dim MD1 As New OrderedMultiDictionary(Of String, Integer)(False)

        For RowIndex As Integer = 2 To MaxRowIndex
            Dim ProjectName As String = mUtil.GetStringFromCell(2, RowIndex, ExlBookPart, ExlSheetPart)
            MD1.Add(ProjectName, RowIndex)
        Next

        For Each CurrentProject As KeyValuePair(Of String, ICollection(Of Integer)) In MD1

            Dim CurrentProjectName As String = CurrentProject.Key

            Dim UpperProjectName As String = CurrentProjectName.ToUpper()
            ' Names are matched without regard to case by comparing upper-case forms, and the
            ' first matching active project is used. Rows whose name matches no project are
            ' reported and skipped.
            Dim MLP As MultiLangProject.ProjectInfoEx = ActiveProjects.Find(Function(Prj As MultiLangProject.ProjectInfoEx) Prj.ProjectName.ToUpper() = UpperProjectName)

            If MLP Is Nothing Then
                ' Project with that name not found
                Log("Not importing project {0}", CurrentProjectName)
                Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(MLString.ml_string(2185, "Not importing project {0}"), CurrentProjectName))
                Continue For
            End If

            Log("Importing project {0}", CurrentProjectName)


            ' Each project that gets this far has its bulk update closed by
            ' DecrementBulkUpdateAsync at the end of the loop body.
            MLP.TranslationStore.IncrementBulkUpdate()

            ' List of language objects representing the languages
            ' to import from the sheet for the current project
            Dim NewLanguages As New List(Of MyCultureInfo)

            ' The selection and the column of each language come from the items built by
            ' GetLanguagesFromWorksheet.
            For Each ItemToImport As clsImportLangListItem In LanguageList.Where(
                Function(x As clsImportLangListItem)
                    Return x.Selected
                End Function)


                ' If language satisfying the conditions exists in the project - use it.
                Dim ImportLanguage As MyCultureInfo = MLP.Languages.GetByIetfTag(ItemToImport.IetfTag)

                ' A language missing from the project is added only if at least one of this
                ' project's rows has text in its column. A column filled only for "Lib" therefore
                ' does not add its language to "App".
                If ImportLanguage Is Nothing Then
                    ' Language does not exist for project.

                    ' If it has no data for the current project then
                    ' skip it
                    Dim HasData As Boolean = False
                    For Each RowIndex As Integer In CurrentProject.Value
                        Dim TextToImport As String = mUtil.GetStringFromCell(ItemToImport.ExcelColumn, RowIndex, ExlBookPart, ExlSheetPart)
                        If TextToImport.HasContent Then
                            HasData = True
                            Exit For
                        End If
                    Next
                    If HasData Then
                        ' Check if language exists in main multi-language database
                        Dim CI As CultureInfo
                        ' If the tag cannot become a CultureInfo, that language is skipped for
                        ' this project only.
                        Try
                            CI = New CultureInfo(ItemToImport.IetfTag)
                        Catch ex As Exception
                            Log("Failed to create CultureInfo object for {0}", ItemToImport.IetfTag)
                            Continue For

                        End Try

                        Log("Adding language {0} to project {1}", ItemToImport.IetfTag, CurrentProjectName)

                        ImportLanguage = New MyCultureInfo(CI)

                        ' Add language to project.

                        Await MLP.Languages.AddToPdbAsync(ImportLanguage, MLP.TranslationStore)

                        ' Tells the caller that the project's language set changed.
                        LangAdded.Value = True

                    End If
                End If

                If ImportLanguage IsNot Nothing Then
                    ' This will be needed if an existing language is imported
                    ImportLanguage.ExcelColumn = ItemToImport.ExcelColumn
                    NewLanguages.Add(ImportLanguage)
                End If

            Next

            Log("{0} lines and {1} languages to import", CurrentProject.Value.Count, NewLanguages.Count)

            ' If no new languages could be added to the Multi Language database
            ' then skip the whole project
            If NewLanguages.Count > 0 Then

                Dim ProgressCounter As Integer = 0

                ' Initialize progress bar
                RaiseEvent ProgressText(CurrentProjectName)
                RaiseEvent ProgressInit(0, CurrentProject.Value.Count)


                ' Maps each string ID to the forms or controls that use it, built from enabled
                ' grid rows with a real ID, where -1 marks rows without a string. It is used to
                ' mark those components dirty when a text changes.
                Dim FormsAndControlsSS As New OrderedMultiDictionary(Of Integer, clsFormOrControl)(False)


                Dim AllNodesInProjectForm As List(Of clsLanguageGridRow) = GetEnabledNodesForProjectAllGrids(MLP, True)

                For Each TempNode As clsLanguageGridRow In AllNodesInProjectForm
                    If TempNode.StringId <> -1 Then
                        Dim FoundComponent As clsFormOrControl = MLP.FormsAndControls.FindByInternalName(TempNode.ComponentName)
                        If FoundComponent IsNot Nothing Then
                            FormsAndControlsSS.Add(TempNode.StringId, FoundComponent)
                        End If
                    End If
                Next

                For Each RowIndex As Integer In CurrentProject.Value

                    Dim StringId As Integer

                    ' An empty or non-numeric ID cell skips the row. CheckWorksheetFormat
                    ' accepts empty ID cells.
                    If Not Integer.TryParse(mUtil.GetStringFromCell(1, RowIndex, ExlBookPart, ExlSheetPart), StringId) Then
                        ' Skipped rows still advance the progress counter, so the bar reaches the
                        ' count set by ProgressInit.
                        ProgressCounter += 1
                        RaiseEvent ProgressValue(ProgressCounter)
                        Continue For
                    End If

                    For Each Language As MyCultureInfo In NewLanguages

                        Dim IsOriginalLanguage As Boolean = MLP.IsOriginalLanguage(Language)

                        ' Get the text to save
                        Dim NewText As String = mUtil.GetStringFromCell(Language.ExcelColumn, RowIndex, ExlBookPart, ExlSheetPart)

                        If NewText.HasContent Then
                            Log("StringID {0}: {1}", StringId, NewText)
                        Else
                            Log("StringID {0}: <empty>", StringId)
                        End If

                        ' An empty cell removes the stored text for that language. When
                        ' DropTextAsync reports success for the original language, the ID is
                        ' recorded for the caller.
                        If NewText.IsNullOrEmpty Then
                            If Await MLP.DropTextAsync(StringId, Language) Then
                                If IsOriginalLanguage Then
                                    ' Cannot remove original text
                                    OrigIDsForProject.Add(CurrentProjectName, StringId)
                                End If
                            End If
                        Else
                            ' Don't bother with empty strings.

                            ' Make ID/CommentID available in PDB2.0 string table
                            If MLP.TranslationStore.GetStringID(StringId) Is Nothing Then
                                ' Create the IDComment ID in the multi language pdb
                                Log("Adding new StringID {0} to project database", StringId)
                                ' An ID unknown to the store is created first, and the same row's
                                ' texts for the unselected languages that the project already has
                                ' are stored with the Excel-import status. The ID is then recorded
                                ' in OrigIDsForProject.
                                Await MLP.TranslationStore.NewStringIDAsync(StringId)

                                ' Store the texts of the languages that are not selected for import
                                For Each OtherItem As clsImportLangListItem In LanguageList
                                    If OtherItem.Selected Then Continue For
                                    Dim OtherLanguage As MyCultureInfo = MLP.Languages.GetByIetfTag(OtherItem.IetfTag)
                                    ' Unselected columns whose language is not in the project are
                                    ' ignored rather than added.
                                    If OtherLanguage Is Nothing Then Continue For
                                    Dim OtherColumn As Integer = OtherItem.ExcelColumn
                                    Dim OtherText As String = mUtil.GetStringFromCell(OtherColumn, RowIndex, ExlBookPart, ExlSheetPart)
                                    Await MLP.StoreTextAsync(StringId, OtherLanguage, OtherText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsExcelImport)
                                Next

                                OrigIDsForProject.Add(CurrentProjectName, StringId)
                            End If

                            If UseEscapeSequences Then
                                ' Reverses the escaping done on export, using the same
                                ' clExcelExport mode.
                                NewText = MultiLangCommon.EscapeUtil.UnEscape(NewText, MultiLangCommon.enumProgrammingLanguage.clExcelExport, False)
                            End If


                            ' Add translated text to PDB2.0
                            Dim ImportResult As MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus = Await MLP.StoreTextAsync(StringId, Language, NewText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsExcelImport)

                            ' A Cancelled result stops the whole import at once, so later rows and
                            ' projects are not processed, and the shown message cites the
                            ' 100-string limit.
                            If ImportResult = MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus.Cancelled Then
                                RaiseEvent ProgressText(String.Format(MLString.ml_string(800, "Limited to {0} strings in the unlicensed version"), 100))
                                Log("Aborting excel import. Limit reached in unlicensed version")
                                Return
                            End If

                            ' Only stored texts that differ from the existing ones mark the
                            ' components that use this ID dirty for the language, and, for the
                            ' original language, record the ID.
                            If ImportResult <> MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus.IdenticalText Then
                                For Each FC As clsFormOrControl In FormsAndControlsSS(StringId)
                                    FC.SetDirtyLanguage(Language.IetfTag)
                                Next
                                If IsOriginalLanguage Then
                                    OrigIDsForProject.Add(CurrentProjectName, StringId)
                                End If
                            End If

                        End If

                    Next

                    ProgressCounter += 1
                    RaiseEvent ProgressValue(ProgressCounter)

                Next

            End If

            ' Ends the bulk update opened for this project, including when no language columns
            ' applied.
            Await MLP.TranslationStore.DecrementBulkUpdateAsync()

        Next


        ' Update progress bar
        RaiseEvent ProgressText(MLString.ml_string(337, "Import complete"))

    End Function

    ''' <summary>
    ''' The workbook-level import only yields through WaitABit and reads nothing from the workbook.
    ''' </summary>
    Public Async Function ImportFromWorkbook(MLProject As MultiLangProject.ProjectInfoEx, ExlBookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As MultiLangCommon.Ref(Of Boolean), OrigIDsForProject As Wintellect.PowerCollections.OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorkbook
        Await WaitABit()
    End Function

End Class
