Imports System.Globalization
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLang.modGlobal
Imports Wintellect.PowerCollections

''' <summary>
''' Handle the top 3 rows of columns A, B and C in the spreadsheet to store language information
''' </summary>
''' <remarks></remarks>
Friend Class clsOpenXmlStandardFormat
    Implements ifSpreadsheet

    Private mUtil As New clsOpenXmlUtil
    ''' <summary>
    ''' Visual Basic string literals have no escape character, so the backslash is a delimiter
    ''' too. The set is comma, space, '#', backslash and '+', and it is used to split the
    ''' location column on import.
    ''' </summary>
    Private DelimCommaSpaceHashPlus As Char() = ", #\+".ToCharArray

    Public Event ProgressText(Text As String) Implements ifSpreadsheet.ProgressText
    Public Event ProgressInit(Min As Integer, Max As Integer) Implements ifSpreadsheet.ProgressInit
    Public Event ProgressValue(Value As Integer) Implements ifSpreadsheet.ProgressValue

    ''' <summary>
    ''' Spreadsheet may contain more than one worksheet
    ''' </summary>
    ''' <returns>Indicating status of multiple worksheet support</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MultipleWorksheet As Boolean Implements ifSpreadsheet.MultipleWorksheet
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Spreadsheet may contain more than one project
    ''' </summary>
    ''' <returns>Indicating status of multiple project support</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MultipleProject As Boolean Implements ifSpreadsheet.MultipleProject
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ifSpreadsheet.Name
        Get
            Return ml_string(1542, "With location and multiple occurrences")
        End Get
    End Property

    ''' <summary>
    ''' These are 1-based Excel column numbers. The import code reads columns 1, 3 and 5 by
    ''' literal number, so those literals must follow any change to this layout.
    ''' </summary>
    Private Enum enumWorksheetColumns
        wcLocation = 1
        wcComment = 2
        wcStringId = 3
        wcMultiple = 4
        wcFirstLanguage = 5
    End Enum

    ''' <summary>
    ''' Check whether the worksheet is in the appropriate format for import
    ''' </summary>
    ''' <param name="ExlBookPart"></param>
    ''' <param name="ExlSheetPart"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function CheckWorksheetFormat(ExlBookPart As WorkbookPart, ExlSheetPart As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorksheetFormat
        Dim ExlWorksheet As Worksheet = ExlSheetPart?.Worksheet
        Dim ExlSheetData = ExlWorksheet?.GetFirstChild(Of SheetData)
        Dim NumColumns As Integer
        Dim NumRows As Integer
        Dim LanguageString As String
        Dim CultureInfo As CultureInfo = Nothing
        Dim CultureInfoAssigned As Boolean = False
        Dim CultureInfoCount As Integer = 0
        Dim CheckOK As Boolean

        ' Find out the used part of the worksheet
        mUtil.CalculateDataTableSize(ExlWorksheet, NumColumns, NumRows)

        ' Is there a first row with language names (IETF tag expected here)
        Dim HeaderRow = ExlSheetData?.Elements(Of Row)?.FirstOrDefault(Function(x) x.RowIndex.Value = 1)
        ' Row index 1 is the header row with the IETF tags. Without it the sheet is rejected
        ' at once.
        If HeaderRow Is Nothing Then
            Return False
        End If

        ' Language columns start at 5. Empty header cells are skipped, so a gap between
        ' language columns does not reject the sheet.
        For Column As Integer = 5 To NumColumns
            LanguageString = mUtil.GetStringFromCell(Column, 1, ExlBookPart, HeaderRow)

            If LanguageString.HasContent Then
                Try
                    ' GetCultureInfo throws for a tag it does not know. The Catch turns that
                    ' into Nothing, so an unknown tag rejects the sheet instead of raising an
                    ' error.
                    CultureInfo = CultureInfo.GetCultureInfo(LanguageString)
                Catch ex As Exception
                    CultureInfo = Nothing
                End Try

                ' The first unknown tag ends the scan with False, even if valid tags came
                ' before it. A sheet with no non-empty tag also stays False.
                If CultureInfo Is Nothing Then
                    CultureInfoAssigned = False
                    Exit For
                Else
                    CultureInfoAssigned = True
                    CultureInfoCount += 1
                End If
            End If
        Next

        ' All languages globalisation codes are assigned

        ' Are the string IDs in column 3 numeric in every line?
        If CultureInfoAssigned Then
            ' Data rows start at 2. Empty ID cells are allowed, but any other content must
            ' parse as Integer.
            For Row As Integer = 2 To NumRows
                LanguageString = mUtil.GetStringFromCell(3, Row, ExlBookPart, ExlSheetPart)

                If LanguageString.HasContent Then
                    Dim myInt As Integer

                    ' TryParse also fails on values outside the Integer range, on decimals and
                    ' on text. Any of these rejects the whole sheet.
                    If Not Integer.TryParse(LanguageString, myInt) Then
                        CultureInfoAssigned = False
                        Exit For
                    End If
                End If
            Next
        End If

        ' True only if at least one tag was valid, no tag was invalid and every non-empty ID
        ' cell is an integer.
        CheckOK = CultureInfoAssigned
        Return CheckOK
    End Function

    ''' <summary>
    ''' Retrieve the languages from the first worksheet
    ''' </summary>
    ''' <param name="ExlBookPart"></param>
    ''' <param name="ExlSheetPart"></param>
    ''' <returns>List of language list item class</returns>
    ''' <remarks></remarks>
    Public Function GetLanguagesFromWorksheet(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart, ExlSheetPart As WorksheetPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorksheet
        Dim ExlWorksheet As Worksheet = ExlSheetPart?.Worksheet
        Dim ExlSheetData = ExlWorksheet?.GetFirstChild(Of SheetData)
        Dim LangListItem As clsImportLangListItem
        Dim NumColumns As Integer
        Dim NumRows As Integer
        Dim LanguageString As String

        GetLanguagesFromWorksheet = New List(Of clsImportLangListItem)

        ' Find out the used part of the worksheet
        mUtil.CalculateDataTableSize(ExlWorksheet, NumColumns, NumRows)

        For Column As Integer = 5 To NumColumns
            LanguageString = mUtil.GetStringFromCell(Column, 1, ExlBookPart, ExlSheetPart)

            If LanguageString.HasContent Then
                ' InProject decides later whether the import has to add the language to the
                ' project database first.
                Dim InProject = MLProject.Languages.ExistsByIetfTag(LanguageString)

                ' A tag the CultureInfo constructor rejects is dropped silently, so that
                ' column never shows up in the import language list.
                Try
                    Dim NewCultureInfo As New CultureInfo(LanguageString)

                    LangListItem = New clsImportLangListItem(NewCultureInfo, InProject, Column)

                    ' The original language column is listed but starts deselected, so it is
                    ' not overwritten unless it is selected explicitly.
                    If MLProject.IsOriginalLanguage(NewCultureInfo) Then LangListItem.Selected = False

                    GetLanguagesFromWorksheet.Add(LangListItem)

                Catch ex As Exception
                End Try
            End If
        Next
    End Function

    ''' <summary>
    ''' Export into a worksheet
    ''' </summary>
    ''' <param name="ExlSheet"></param>
    ''' <param name="UseResourceFallback"></param>
    ''' <param name="OnlySelectedStatus"></param>
    ''' <param name="UseBackgroundColour"></param>
    ''' <param name="UseEscapeSequences"></param>
    ''' <remarks></remarks>
    Public Sub ExportToOpenWorkbook(MLProject As ProjectInfoEx, ExlSheet As WorksheetPart, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean) Implements ifSpreadsheet.ExportToOpenWorkbook
    End Sub

    ''' <summary>
    ''' Check whether the workbook is in the appropriate format for import
    ''' </summary>
    ''' <param name="Book">Open workbook object</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Function CheckWorkbookFormat(Book As WorkbookPart, Sheet As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorkbookFormat
        Return False
    End Function

    ''' <summary>
    ''' Retrieve the languages from the workbook
    ''' </summary>
    ''' <param name="Book">Open workbook object</param>
    ''' <returns>List of language list item class</returns>
    ''' <remarks></remarks>
    Public Function GetLanguagesFromWorkbook(MLProject As ProjectInfoEx, Book As WorkbookPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorkbook
        Return Nothing
    End Function

    ''' <summary>
    ''' StringIdInfo describes one string ID from column 3. Row is its first row. Lines stays
    ''' Nothing until a second row with the same ID turns up.
    ''' </summary>
    Private Class StringIdInfo
        Public Row As Integer
        Public OldId As Integer
        Public Multiple As Boolean
        Public Lines As List(Of ExcelLineInfo)

        Public Sub New(r As Integer, o As Integer)
            Row = r
            OldId = o
            Multiple = False
            Lines = Nothing
        End Sub

        ''' <summary>
        ''' The first row is put into Lines as well, so Lines holds every occurrence, with the
        ''' first one first.
        ''' </summary>
        Public Sub SetMultiple()
            Multiple = True
            Lines = New List(Of ExcelLineInfo)
            Lines.Add(New ExcelLineInfo(Row, OldId))
        End Sub
    End Class

    ''' <summary>
    ''' ExcelLineInfo describes one worksheet row of an ID used more than once. NewId starts
    ''' equal to OldId, and only rows whose NewId ends up different are rewired in the project
    ''' afterwards.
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

    Private mImportLangs As List(Of MyCultureInfo)

    ''' <summary>
    ''' These fields are only valid during ImportFromWorksheet. The component map lets
    ''' ImportLineAsync mark every control that uses a changed ID.
    ''' </summary>
    Private mStringIdComponentMap As OrderedMultiDictionary(Of Integer, clsFormOrControl)
    Private mUsageMap As SortedDictionary(Of Integer, Integer)
    Private mUntranslatedIds As List(Of Integer)
    ''' <summary>
    ''' This dictionary is owned by the caller and is filled by ImportLineAsync, keyed by
    ''' project name, with IDs whose original-language text was stored or dropped.
    ''' </summary>
    Private mOrigIDsForProject As OrderedMultiDictionary(Of String, Integer)

    ''' <summary>
    ''' Import from a worksheet
    ''' </summary>
    ''' <param name="LangAdded">Set to true if language successfully added</param>
    ''' <remarks></remarks>
    Public Async Function ImportFromWorksheet(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart, ExlSheetPart As WorksheetPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean), OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorksheet
        ' The import has three steps in a fixed order. First it collects the language columns,
        ' then imports the texts once per string ID, and last it rewires the project elements
        ' of rows that received a new ID. The last step depends on the NewId values set by the
        ' second.
        Log("Excel standard format import started")

        Dim ExlWorksheet As Worksheet = ExlSheetPart?.Worksheet
        Dim TopRow, EndRow As Integer
        Dim NewCultureInfo As CultureInfo
        Dim StringIDs As New SortedList(Of Integer, StringIdInfo)
        Dim RowsWithMultipleUsage As New Ref(Of Boolean)(False)
        Dim LineNumber As Integer
        Dim ElementName As String
        Dim ExportNonSelectedTexts As Boolean

        mOrigIDsForProject = OrigIDsForProject

        LangAdded.Value = False

        ' Increment bulk database updates
        MLProject.TranslationStore.IncrementBulkUpdate()

        ' Ensure relevant settings are used for import operation
        AddInSettings.ImportSetStatusOfAllTexts = UpdateStatusOfAllTexts
        ' Saved before the import, so the setting for updating the status of all texts is
        ' already persisted while the texts are stored.
        AddInSettings.SaveToRegistry()

        ' Find out the used part of the worksheet
        mUtil.CalculateDataTableSize(ExlWorksheet, TopRow, EndRow)

        ' TopRow receives the column count, in the same out order as in CheckWorksheetFormat,
        ' and is not used further. EndRow is the last used row.
        mImportLangs = New List(Of MyCultureInfo)

        Try
            ' Get the languages for each selected column
            For Each LangItem In LanguageList.Where(Function(x) x.Selected)
                Dim LangCulture As MyCultureInfo

                ' Only items marked Selected are imported. Unselected columns are neither read
                ' nor deleted.
                If LangItem.InProject Then
                    ' The language must be updated with CultureInfo data from the registry via
                    ' TranslationStore UpdateLanguage event
                    LangCulture = MLProject.Languages.GetByIetfTag(LangItem.IetfTag)
                Else
                    Try
                        NewCultureInfo = New CultureInfo(LangItem.IetfTag)
                    Catch ex As Exception
                        Log("Failed to create CultureInfo object for {0}", LangItem.IetfTag)
                        Continue For
                    End Try

                    Log("Adding language {0} to project database", LangItem.IetfTag)

                    ' Add new language
                    LangCulture = New MyCultureInfo(NewCultureInfo)
                    ' A language not yet in the project is added before any text for it is
                    ' stored.
                    Await MLProject.Languages.AddToPdbAsync(LangCulture, MLProject.TranslationStore)
                    LangAdded.Value = True
                End If

                ' Connect the MyCultureInfo to the correct column number in the imported spreadsheet data
                LangCulture.ExcelColumn = LangItem.ExcelColumn
                ' mImportLangs follows the order of LanguageList. Its first entry is the
                ' matching key for shared IDs further down.
                mImportLangs.Add(LangCulture)
            Next

            ' Get the string IDs in the spreadsheet and remember the first or the only row of occurence
            ' In case of multiple occurences discard the multiple occurences after the first one
            For iLine As Integer = 2 To EndRow
                Dim StringIDline As String = mUtil.GetStringFromCell(3, iLine, ExlBookPart, ExlSheetPart)
                Dim OldStringId As Integer

                ' Rows whose column 3 does not parse as Integer are not imported at all. This
                ' includes empty ID cells.
                If Integer.TryParse(StringIDline, OldStringId) Then
                    ' Rows with the same ID are grouped. Example: ID 42 in rows 5, 9 and 12
                    ' gives one entry with Row 5 and Lines holding rows 5, 9 and 12.
                    If StringIDs.ContainsKey(OldStringId) Then
                        ' Further occurrence of a string ID already found
                        Dim ExistingInfo As StringIdInfo = StringIDs(OldStringId)

                        If Not ExistingInfo.Multiple Then ExistingInfo.SetMultiple()

                        ExistingInfo.Lines.Add(New ExcelLineInfo(iLine, OldStringId))
                        ExistingInfo = Nothing
                    Else
                        ' First occurrence of this string ID
                        StringIDs.Add(OldStringId, New StringIdInfo(iLine, OldStringId))
                    End If
                End If
            Next

            RowsWithMultipleUsage.Value = False

            ' Map the components and controls to the string ID's
            mStringIdComponentMap = New OrderedMultiDictionary(Of Integer, clsFormOrControl)(False)

            ' Grid lines whose StringId is -1 are skipped, and so are lines whose component is
            ' not found. Texts with such IDs then mark no control as changed.
            For Each GridLine In modNewGridsUtil.GetEnabledNodesForProjectAllGrids(MLProject, True)
                If GridLine.StringId <> -1 Then
                    Dim Control As clsFormOrControl = MLProject.FormsAndControls.FindByInternalName(GridLine.ComponentName)

                    If Control IsNot Nothing Then
                        mStringIdComponentMap.Add(GridLine.StringId, Control)
                    End If
                End If
            Next

            Dim Cnt As Integer = 0
            ' StringIDs is a SortedList, so the IDs are imported in ascending ID order, not in
            ' row order. Progress counts distinct IDs, not rows.
            RaiseEvent ProgressInit(0, StringIDs.Count)

            ' Any control or source line text?
            For Each IdInfo In StringIDs.Values
                RaiseEvent ProgressText(String.Format("String ID {0}", IdInfo.OldId))

                ' These texts not having multiple usage are only assigned to translatable texts
                If Not IdInfo.Multiple Then
                    LineNumber = IdInfo.Row
                    ' An ID that occurs in one row only keeps its ID and is written straight
                    ' to the store.
                    Await ImportLineAsync(MLProject, ExlBookPart, ExlSheetPart, LineNumber, IdInfo.OldId, UseEscapeSequences, RowsWithMultipleUsage)

                    ' RowsWithMultipleUsage is passed to ImportLineAsync as its LimitReached
                    ' flag. Once it is set, the whole import stops.
                    If RowsWithMultipleUsage.Value Then Exit For

                    ' This item is finished. Proceed with next
                    Cnt += 1
                    RaiseEvent ProgressValue(Cnt)
                    Continue For
                End If

                ' Import items with multiple usage

                ' Include all multiple usages of this text ID not only for leading usage once
                ExportNonSelectedTexts = True

                ' List of string ids with common translation
                Dim AssignedIDs As New List(Of Integer)

                ' Example for ID 42 in rows 5, 9 and 12. Row 5 is imported as 42. If row 9
                ' differs from 42 and from every stored ID, 42 is cloned (say into 57) and row
                ' 9 is stored as 57. Row 12, equal to row 9, then reuses 57.
                For Each ExcelLine In IdInfo.Lines
                    LineNumber = ExcelLine.Row

                    ' Get details of this export line
                    ' In case of multiple string IDs
                    If ExportNonSelectedTexts Then
                        ' Only import text once per string ID in primary language
                        ExportNonSelectedTexts = False

                        ' The first row of a group overwrites the translations of the existing
                        ' ID. Later rows are then compared against what this call stored.
                        Await ImportLineAsync(MLProject, ExlBookPart, ExlSheetPart, LineNumber, ExcelLine.OldId, UseEscapeSequences, RowsWithMultipleUsage)
                        ' This item is finished. Proceed with next
                        AssignedIDs.Add(ExcelLine.OldId)

                        If RowsWithMultipleUsage.Value Then Exit For
                        Continue For
                    End If

                    Dim TranslationFound As Boolean = False

                    For Each AssignedStringId In AssignedIDs
                        ' Try if the stringID line contains the same transaltions
                        TranslationFound = True

                        ' Check whether it really is the same
                        For Each ImportLanguage In mImportLangs
                            ' AssignedIDs hold IDs already written in this group, so the
                            ' comparison reads the store after the import of the earlier rows,
                            ' not the state before the import.
                            Dim ExcelString As String = mUtil.GetStringFromCell(ImportLanguage.ExcelColumn, LineNumber, ExlBookPart, ExlSheetPart)
                            Dim Translation = MLProject.TranslationStore.TranslationForIDAndLang(AssignedStringId, ImportLanguage.IetfTag)

                            ' An empty cell matches only a language with no stored
                            ' translation. A non-empty cell must equal the stored text
                            ' exactly.
                            If String.IsNullOrEmpty(ExcelString) Then
                                If Translation IsNot Nothing Then
                                    TranslationFound = False
                                    Exit For
                                End If
                            Else
                                If Translation Is Nothing OrElse ExcelString <> Translation.Text Then
                                    TranslationFound = False
                                    Exit For
                                End If
                            End If
                        Next

                        ' The first assigned ID that matches in every import language wins,
                        ' and the row is not written again.
                        If TranslationFound Then
                            ' Assign the common string ID
                            ExcelLine.NewId = AssignedStringId
                            Exit For
                        End If
                    Next

                    If Not TranslationFound Then
                        ' No matching ID has been found - check in database
                        Dim OriginalLanguage = mImportLangs(0)
                        Dim IetfTag = OriginalLanguage.IetfTag
                        Dim iColumn As Integer = OriginalLanguage.ExcelColumn

                        ' Match the original language translation
                        Dim OriginalText = mUtil.GetStringFromCell(iColumn, LineNumber, ExlBookPart, ExlSheetPart)

                        ' get all the translations in that language
                        For Each TIL As ITranslation In MLProject.TranslationStore.TranslationsForLang(IetfTag, ITranslationStore.SortTranslations.stNone)
                            ' Every stored text in that language that equals this cell is a
                            ' candidate. The first candidate whose other import languages all
                            ' match is reused, so the result follows the order
                            ' TranslationsForLang returns with NoSort.
                            If TIL.Text = OriginalText Then

                                ' These are all the language texts
                                Dim TranslationMap As Dictionary(Of String, ITranslation) = MLProject.TranslationStore.TranslationsMapForID(TIL.ID)

                                ' Check all translation of this string ID againt the ones in the Excel file
                                TranslationFound = True

                                ' All import languages must agree, using the same empty and
                                ' present rules as above. The candidate is checked through its
                                ' full translation map.
                                For Each ImportLanguage In mImportLangs
                                    Dim ExcelString As String = mUtil.GetStringFromCell(ImportLanguage.ExcelColumn, LineNumber, ExlBookPart, ExlSheetPart)

                                    If String.IsNullOrEmpty(ExcelString) Then
                                        If TranslationMap.ContainsKey(ImportLanguage.IetfTag) Then
                                            ' If the Excel line has no content for this language - break if a translation exists for this language
                                            TranslationFound = False
                                            Exit For
                                        End If
                                    Else
                                        If Not TranslationMap.ContainsKey(ImportLanguage.IetfTag) Then
                                            ' If the Excel line has content for this language - break if no translation exists for this language
                                            TranslationFound = False
                                            Exit For
                                        ElseIf ExcelString <> TranslationMap(ImportLanguage.IetfTag).Text Then
                                            ' If the Excel line has and the project has a translation for this language - break if they are different
                                            TranslationFound = False
                                            Exit For
                                        End If
                                    End If
                                Next

                                If TranslationFound Then
                                    ' Assign the common string ID
                                    ExcelLine.NewId = TIL.ID
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' Reuse the matching string ID
                    If TranslationFound Then Continue For

                    ' Create new string id
                    Dim NewStringId As Integer = Await MLProject.CloneStringIdAsync(ExcelLine.OldId)

                    ' Import new line to database
                    Await ImportLineAsync(MLProject, ExlBookPart, ExlSheetPart, LineNumber, NewStringId, UseEscapeSequences, RowsWithMultipleUsage)

                    ' Added so that later rows in the same group with identical texts reuse
                    ' this new ID instead of cloning again.
                    AssignedIDs.Add(NewStringId)
                    ' Remember the new Id for replacement in objects
                    ExcelLine.NewId = NewStringId

                    ' When the limit is reached during a row, NewId has already been set, so
                    ' that row is still rewired by the update pass below.
                    If RowsWithMultipleUsage.Value Then Exit For
                Next

                If RowsWithMultipleUsage.Value Then Exit For

                Cnt += 1
                RaiseEvent ProgressValue(Cnt)
            Next

            ' Update the string IDs of the elements whose line received a different string ID
            For Each IdInfo In StringIDs.Values
                ' Rows of IDs used only once always keep their ID and need no rewiring.
                If Not IdInfo.Multiple Then Continue For

                For Each ExcelLine In IdInfo.Lines
                    Dim NewStringID As Integer = ExcelLine.NewId
                    Dim ExportDataWithId As String()

                    ' String ID has not been changed - nothing to do
                    If NewStringID = ExcelLine.OldId Then Continue For

                    ' The location in column 1 identifies the element
                    Dim LineText As String = mUtil.GetStringFromCell(1, ExcelLine.Row, ExlBookPart, ExlSheetPart)
                    ' The location is parsed in the format the export routines write. Example:
                    ' "Form1, Property Label1.Text" gives Form1, Property and Label1.Text.
                    ' "Module1, Source DoWork+005" gives Module1, Source, DoWork and 005.
                    ExportDataWithId = LineText.Split(DelimCommaSpaceHashPlus, StringSplitOptions.RemoveEmptyEntries)

                    ' Unexpected content in Excel line - not from exporter
                    If ExportDataWithId.Length < 3 Then Continue For

                    ' The element name is the first token. A component name that contains a
                    ' comma, space, '#', backslash or '+' splits into other tokens and does
                    ' not match.
                    ElementName = ExportDataWithId(0)  ' Component/form name

                    ' The keyword is compared in lower case, matching the capitalised words
                    ' the export writes. Unknown keywords leave the row unchanged.
                    Select Case ExportDataWithId(1).ToLower
                        Case "property"
                            ' Update controls
                            Dim PropertyName As String = ExportDataWithId(2)
                            Await UpdateStringIdForControl(NewStringID, MLProject, ElementName, PropertyName)

                        Case "script"
                            ' CInt throws on a non-numeric token. The outer Catch then ends
                            ' all remaining updates.
                            Dim iLine As Integer = CInt(ExportDataWithId(2))

                            Await UpdateStringIdForScript(MLProject, ExcelLine.OldId, ExcelLine.NewId, ElementName, iLine, False, False)

                        Case "line"
                            Dim iLine As Integer = CInt(ExportDataWithId(2))

                            Await UpdateStringIdForSource(MLProject, ExcelLine.OldId, ExcelLine.NewId, ElementName, iLine, False, False)

                        Case "source"
                            ' Get data from source 
                            If IsNumeric(ExportDataWithId(2)) Then
                                ' A numeric third token is a plain line number written with
                                ' three digits, for example 012 becomes 12.
                                Dim iLine As Integer = CInt(ExportDataWithId(2))

                                Await UpdateStringIdForSource(MLProject, ExcelLine.OldId, ExcelLine.NewId, ElementName, iLine, False, False)
                            Else
                                ' A non-numeric third token is a function name. An optional
                                ' fourth numeric token is the line offset from the "+" form.
                                ' Without it the offset is 0.
                                Dim strElementName As String = ExportDataWithId(2)
                                Dim iOuterLine As Integer = 0

                                If ExportDataWithId.Length >= 4 AndAlso IsNumeric(ExportDataWithId(3)) Then iOuterLine = CInt(ExportDataWithId(3))

                                Await UpdateStringIdForSourceElement(MLProject, ExcelLine.OldId, ExcelLine.NewId, ElementName, strElementName, iOuterLine, False, False)
                            End If

                        Case "resource"
                            ' Get data from resource
                            Dim PropertyName As String = ExportDataWithId(2)

                            ' Property rows and resource rows go to different trees. A
                            ' resource name is looked up only in the resources tree.
                            Await UpdateStringIdForResourceAsync(ExcelLine.NewId, MLProject, ElementName, PropertyName)

                    End Select
                Next
            Next
        Catch ex As Exception
            ' All errors end here and are not rethrown, so the caller continues as after a
            ' finished import.
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error performing Excel Import")
        Finally
            ' The bulk-update decrement follows after End Try because Visual Basic does not
            ' allow Await inside a Finally block. Since the Catch swallows errors, that
            ' decrement is still reached after a failed import.
            mImportLangs = Nothing
            mStringIdComponentMap = Nothing
            mOrigIDsForProject = Nothing
        End Try

        ' Decrement bulk database updates
        Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
    End Function

    ''' <summary>
    ''' Count how often each string ID is used in the grids
    ''' </summary>
    ''' <returns>Map of string ID to number of usages</returns>
    Private Function CreateUsageMap(MLProject As ProjectInfoEx) As SortedDictionary(Of Integer, Integer)
        ' The export routines index this map directly, so every string ID they write must be
        ' present in it. A count of 1 prints "No", anything else prints "Yes".
        Log("Generating map of string usage")

        Dim UsageMap As New SortedDictionary(Of Integer, Integer)
        Dim GridRows As List(Of clsLanguageGridRow) = modNewGridsUtil.GetEnabledNodesForProjectAllGrids(MLProject, False)

        For Each GridRow In GridRows
            Dim StringId As Integer = GridRow.StringId

            ' Example: ID 42 used by a label caption and by one source line gives a count of
            ' 2, so both rows show "Yes".
            If UsageMap.ContainsKey(StringId) Then
                UsageMap(StringId) += 1
            Else
                UsageMap.Add(StringId, 1)
            End If
        Next

        Return UsageMap
    End Function

    ''' <summary>
    ''' Write the column headers
    ''' </summary>
    ''' <param name="ExlWorksheet"></param>
    ''' <remarks></remarks>
    Private Sub WriteColumnHeaders(MLProject As ProjectInfoEx, ExlWorksheet As Worksheet, ExlColumns As Columns)
        ' Row 1 gets the headers. The import reads the language tags back from this row,
        ' starting at column 5.
        Log("Writing column headers to worksheet")
        mUtil.InsertHeaderCellInWorksheet(enumWorksheetColumns.wcLocation, ExlWorksheet, ml_string(1156, "Location"))
        mUtil.InsertHeaderCellInWorksheet(enumWorksheetColumns.wcComment, ExlWorksheet, ml_string(1103, "Comment"))
        mUtil.InsertHeaderCellInWorksheet(enumWorksheetColumns.wcStringId, ExlWorksheet, "ID")
        mUtil.InserrHeaderCellInWorksheetWithFormat(enumWorksheetColumns.wcMultiple, ExlWorksheet, ml_string(1212, "Multiple usage"), mUtil.CellFormat_ColumnHeaderSmall)

        ' Set the column width
        ExlColumns.Append({New Column() With {.Min = 1, .Max = 1, .Width = 50, .CustomWidth = True}})
        ExlColumns.Append({New Column() With {.Min = 2, .Max = 2, .Width = 25, .CustomWidth = True}})
        ExlColumns.Append({New Column() With {.Min = 3, .Max = 3, .Width = 10, .CustomWidth = True}})
        ExlColumns.Append({New Column() With {.Min = 4, .Max = 4, .Width = 10, .CustomWidth = True}})

        ' Only the selected languages are exported, in the order of their column number in the project database
        Dim LanguagesToExport = MLProject.Languages.Where(Function(x) x.Selected).OrderBy(Function(y) MLProject.TranslationStore.GetLanguage(y.IetfTag).ColumnNumber)
        ' Example: three selected languages get columns 5, 6 and 7, and the width entry below
        ' covers Min 5 to Max 7.
        Dim iColNum As Integer = enumWorksheetColumns.wcFirstLanguage

        For Each Language In LanguagesToExport
            Log("Language {0},{1},{2} Excel Column {3}", Language.VisibleName, Language.CultureInfo.LCID, Language.IetfTag, iColNum)

            ' Remember column number for this language for the data export
            Language.ExcelColumn = iColNum
            ' Write to spreadsheet
            mUtil.InsertHeaderCellInWorksheet(iColNum, ExlWorksheet, Language.IetfTag)
            ' The ExcelColumn set here is the column the export routines write each language
            ' into. This method must therefore run before them.
            iColNum += 1
        Next

        ' Set the column width for the language columns
        ExlColumns.Append({New Column() With {.Min = enumWorksheetColumns.wcFirstLanguage, .Max = iColNum - 1, .Width = 25, .CustomWidth = True}})
    End Sub


    Private Sub ExportControls(MLProject As ProjectInfoEx, ExlWorksheet As Worksheet, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ByRef Line As Integer)
        ' Writes one row per control text. The location is "component, Property full name", or
        ' for ASP script nodes "component, Script outer line", so the import can find the
        ' element again.
        Log("Exporting controls texts")

        Dim ControlParts As New List(Of clsLanguageGridRow)
        Dim Index As Integer
        Dim ExlCell As Cell

        ' Export controls texts
        GetEnabledNodesForProject(MLProject, tgvControlsGlobal.Nodes, ControlParts)

        If ControlParts.Count > 0 Then
            Index = 0
            RaiseEvent ProgressInit(0, ControlParts.Count)
            RaiseEvent ProgressText(ml_string(1391, "Exporting controls texts"))

            For Each ControlLine In ControlParts
                ' With OnlySelectedStatus, only IDs in mUntranslatedIds are written. Skipped
                ' rows leave no gap because Line is not advanced for them.
                If Not OnlySelectedStatus OrElse mUntranslatedIds.Contains(ControlLine.StringId) Then
                    Dim ReferenceString As String
                    Dim SourceLine As SourceStringInfo

                    If IsAspScript(ControlLine.NodeType) Then
                        ' For ASP script nodes, AssociatedObject must be a SourceStringInfo,
                        ' or CType throws.
                        SourceLine = CType(ControlLine.AssociatedObject, SourceStringInfo)
                        ReferenceString = $"{ControlLine.RelativeComponentName}, Script {SourceLine.OuterLine}"
                    Else
                        ReferenceString = $"{ControlLine.RelativeComponentName}, Property {ControlLine.FullName}"
                    End If

                    Log("Property {0} at line number {1}", ControlLine.FullName, Line)

                    ' A string ID without a database entry gets no comment cell.
                    Dim Comment = MLProject.TranslationStore.GetStringID(ControlLine.StringId)

                    ' Write location in column 1
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcLocation, Line, ExlWorksheet)
                    ExlCell.CellValue = New CellValue(ReferenceString)
                    ExlCell.DataType = CellValues.String
                    ExlCell.StyleIndex = mUtil.CellFormat_Location_UI

                    ' Write comment from project database to worksheet
                    If Comment IsNot Nothing Then
                        mUtil.InsertTextCellInWorksheetWithFormat(enumWorksheetColumns.wcComment, Line, ExlWorksheet, Comment.Comment, mUtil.CellFormat_CommentText)
                    End If

                    ' Write string id
                    mUtil.InsertNumericCellInWorksheet(enumWorksheetColumns.wcStringId, Line, ExlWorksheet, ControlLine.StringId)

                    ' Check whether the string ID is used more than once
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcMultiple, Line, ExlWorksheet)
                    ' The same ID can appear in controls, source and resources. The flag
                    ' reflects the count over all grids, not within this section.
                    If mUsageMap(ControlLine.StringId) = 1 Then
                        ' Id not shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(146, "No"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_DefaultLeftAligned
                    Else
                        ' Id is shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(145, "Yes"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_MultipleUsageTrue
                    End If

                    For Each iLanguage In MLProject.Languages.Where(Function(x) x.Selected)
                        Dim Translation = MLProject.TranslationStore.TranslationForIDAndLang(ControlLine.StringId, iLanguage.IetfTag)

                        If Translation Is Nothing Then
                            ' The fallback language comes from the language's default member.
                            ' An empty result means there is no fallback.
                            If UseResourceFallback Then
                                Dim FallbackLanguage As String = iLanguage(MLProject)

                                If FallbackLanguage.Length > 0 Then
                                    Translation = MLProject.TranslationStore.TranslationForIDAndLang(ControlLine.StringId, FallbackLanguage)
                                End If
                            End If
                        End If

                        ' Without fallback, a missing translation leaves the cell out. On
                        ' import an empty cell means that no translation is stored for that
                        ' language.
                        If Translation IsNot Nothing OrElse UseResourceFallback Then
                            ' A language is not necessarily in every line of the datagrid
                            ' Could be null if only exporting translated texts
                            Dim iColumn As Integer = iLanguage.ExcelColumn
                            Dim iStyle As Integer = mUtil.CellFormat_LanguageText
                            Dim CellText As String

                            If Translation IsNot Nothing Then
                                CellText = Translation.Text
                            Else
                                ' With fallback on and still no translation, the original text
                                ' is written in the plain language style, since there is no
                                ' status to colour.
                                CellText = ControlLine.OriginalText
                            End If

                            ' Escaping is applied only to non-empty text. The import must use
                            ' the same UseEscapeSequences setting to turn it back.
                            If CellText.HasContent Then
                                If UseEscapeSequences Then CellText = EscapeUtil.Escape(CellText, enumProgrammingLanguage.clVisualBasic, False)
                            End If

                            Log("Cell ({0},{1}) = {2}", Line, iColumn, CellText)

                            ' Status colours apply only to real translations, including ones
                            ' taken from the fallback language.
                            If UseBackgroundColour AndAlso Translation IsNot Nothing Then
                                iStyle = mUtil.GetCellFormatForStatus(Translation.Status)
                            End If

                            ExlCell = mUtil.InsertCellInWorksheet(iColumn, Line, ExlWorksheet)
                            ExlCell.CellValue = New CellValue(CellText)
                            ExlCell.DataType = CellValues.String
                            ExlCell.StyleIndex = iStyle

                        End If
                    Next

                    ' Line advances only for rows written, while Index below counts every grid
                    ' row for progress.
                    Line += 1
                End If

                Index += 1
                RaiseEvent ProgressValue(Index)
            Next
        End If
    End Sub

    Private Sub ExportSource(MLProject As ProjectInfoEx, ExlWorksheet As Worksheet, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ByRef Line As Integer)
        ' Writes one row per source text. The location format depends on whether the node is a
        ' clsSourceNode and whether it has a function name.
        Log("Exporting source code texts")

        ' Export source code texts
        Dim SourcelineParts As New List(Of clsLanguageGridRow)
        Dim Index As Integer
        Dim ExlCell As Cell

        GetEnabledNodesForProject(MLProject, tgvSourceGlobal.Nodes, SourcelineParts)
        If SourcelineParts.Count > 0 Then
            Index = 0
            RaiseEvent ProgressInit(0, SourcelineParts.Count)
            RaiseEvent ProgressText(ml_string(1392, "Exporting source code texts"))

            For Each SourcelineLine In SourcelineParts
                If Not OnlySelectedStatus OrElse mUntranslatedIds.Contains(SourcelineLine.StringId) Then
                    Dim ReferenceString As String
                    Dim Comment = MLProject.TranslationStore.GetStringID(SourcelineLine.StringId)

                    Dim nodeSource = TryCast(SourcelineLine, clsSourceNode)
                    If nodeSource Is Nothing Then
                        ' A row that is not a clsSourceNode is written with its plain name. If
                        ' that name splits into fewer than three tokens, the import does not
                        ' rewire it.
                        ReferenceString = SourcelineLine.Name
                    Else
                        If String.IsNullOrEmpty(nodeSource.FunctionName) Then
                            ReferenceString = $"{SourcelineLine.RelativeComponentName}, Source {nodeSource.LineNumber:D3}"
                        Else
                            ' A function without a positive relative line is written by name
                            ' only. On import this gives an outer line of 0.
                            If nodeSource.RelativeLineNumber <= 0 Then
                                ReferenceString = $"{SourcelineLine.RelativeComponentName}, Source {nodeSource.FunctionName}"
                            Else
                                ReferenceString = $"{SourcelineLine.RelativeComponentName}, Source {nodeSource.FunctionName}+{nodeSource.RelativeLineNumber:D3}"
                            End If
                        End If
                    End If

                    ' Write location in column 1
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcLocation, Line, ExlWorksheet)
                    ExlCell.CellValue = New CellValue(ReferenceString)
                    ExlCell.DataType = CellValues.String
                    ExlCell.StyleIndex = mUtil.CellFormat_Location_Code

                    ' Write comment from project database to worksheet
                    If Comment IsNot Nothing Then
                        mUtil.InsertTextCellInWorksheetWithFormat(enumWorksheetColumns.wcComment, Line, ExlWorksheet, Comment.Comment, mUtil.CellFormat_CommentText)
                    End If

                    ' Write string id
                    mUtil.InsertNumericCellInWorksheet(enumWorksheetColumns.wcStringId, Line, ExlWorksheet, SourcelineLine.StringId)

                    ' Check whether the string ID is used more than once
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcMultiple, Line, ExlWorksheet)
                    If mUsageMap(SourcelineLine.StringId) = 1 Then
                        ' Id not shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(146, "No"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_DefaultLeftAligned
                    Else
                        ' Id is shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(145, "Yes"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_MultipleUsageTrue
                    End If

                    ' Retrieve translations from database in order to avoid undesired change triggers
                    Log("Text from {0} at excel line number {1}", ReferenceString, Line)

                    For Each iLanguage In MLProject.Languages.Where(Function(x) x.Selected)
                        Dim Translation = MLProject.TranslationStore.TranslationForIDAndLang(SourcelineLine.StringId, iLanguage.IetfTag)

                        If Translation Is Nothing Then
                            If UseResourceFallback Then
                                Dim FallbackLanguage As String = iLanguage(MLProject)

                                If FallbackLanguage.HasContent Then
                                    Translation = MLProject.TranslationStore.TranslationForIDAndLang(SourcelineLine.StringId, FallbackLanguage)
                                End If
                            End If
                        End If

                        If Translation IsNot Nothing OrElse UseResourceFallback Then
                            ' A language is not necessarily in every line of the datagrid
                            ' Could be null if only exporting translated texts
                            Dim iColumn As Integer = iLanguage.ExcelColumn
                            Dim iStyle As Integer = mUtil.CellFormat_LanguageText
                            Dim CellText As String

                            If Translation IsNot Nothing Then
                                CellText = Translation.Text
                            Else
                                CellText = SourcelineLine.OriginalText
                            End If

                            If CellText.HasContent Then
                                If UseEscapeSequences Then CellText = EscapeUtil.Escape(CellText, enumProgrammingLanguage.clVisualBasic, False)
                            End If

                            Log("Cell ({0},{1}) = {2}", Line, iColumn, CellText)

                            If UseBackgroundColour AndAlso Translation IsNot Nothing Then
                                iStyle = mUtil.GetCellFormatForStatus(Translation.Status)
                            End If

                            ExlCell = mUtil.InsertCellInWorksheet(iColumn, Line, ExlWorksheet)
                            ExlCell.CellValue = New CellValue(CellText)
                            ExlCell.DataType = CellValues.String
                            ExlCell.StyleIndex = iStyle

                        End If
                    Next

                    Line += 1
                End If

                Index += 1
                RaiseEvent ProgressValue(Index)
            Next
        End If
    End Sub


    Private Sub ExportAdditionalResources(MLProject As ProjectInfoEx, ExlWorksheet As Worksheet, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ByRef Line As Integer)
        ' Writes one row per resource text as "component, Resource full name". The import
        ' looks this name up in the resources tree.
        Log("Exporting additional resource texts")

        ' Export additional resources texts
        Dim ResourcelineParts As New List(Of clsLanguageGridRow)
        Dim Index As Integer
        Dim ExlCell As Cell

        GetEnabledOptionalNodesForProject(MLProject, tgvResourcesGlobal.Nodes, ResourcelineParts)
        If ResourcelineParts.Count > 0 Then
            Index = 0
            RaiseEvent ProgressInit(0, ResourcelineParts.Count)
            RaiseEvent ProgressText(ml_string(1393, "Exporting additional resources"))

            For Each ResourcelineLine In ResourcelineParts
                If Not OnlySelectedStatus OrElse mUntranslatedIds.Contains(ResourcelineLine.StringId) Then
                    Log("Resource {0} at line number {1}", ResourcelineLine.FullName, Line)
                    Dim Comment = MLProject.TranslationStore.GetStringID(ResourcelineLine.StringId)
                    Dim ReferenceString As String = $"{ResourcelineLine.RelativeComponentName}, Resource {ResourcelineLine.FullName}"

                    ' Write location in column 1
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcLocation, Line, ExlWorksheet)
                    ExlCell.CellValue = New CellValue(ReferenceString)
                    ExlCell.DataType = CellValues.String
                    ExlCell.StyleIndex = mUtil.CellFormat_Location_Resource

                    ' Write comment from project database to worksheet
                    If Comment IsNot Nothing Then
                        mUtil.InsertTextCellInWorksheetWithFormat(enumWorksheetColumns.wcComment, Line, ExlWorksheet, Comment.Comment, mUtil.CellFormat_CommentText)
                    End If

                    ' Write string id
                    mUtil.InsertNumericCellInWorksheet(enumWorksheetColumns.wcStringId, Line, ExlWorksheet, ResourcelineLine.StringId)

                    ' Check whether the string ID is used more than once
                    ExlCell = mUtil.InsertCellInWorksheet(enumWorksheetColumns.wcMultiple, Line, ExlWorksheet)
                    If mUsageMap(ResourcelineLine.StringId) = 1 Then
                        ' Id not shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(146, "No"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_DefaultLeftAligned
                    Else
                        ' Id is shared by multiple items
                        ExlCell.CellValue = New CellValue(ml_string(145, "Yes"))
                        ExlCell.DataType = CellValues.String
                        ExlCell.StyleIndex = mUtil.CellFormat_MultipleUsageTrue
                    End If

                    ' Retrieve translations from database in order to avoid undesired change triggers
                    For Each iLanguage In MLProject.Languages.Where(Function(x) x.Selected)
                        Dim Translation = MLProject.TranslationStore.TranslationForIDAndLang(ResourcelineLine.StringId, iLanguage.IetfTag)

                        If Translation Is Nothing Then
                            If UseResourceFallback Then
                                Dim FallbackLanguage As String = iLanguage(MLProject)

                                If FallbackLanguage.HasContent Then
                                    Translation = MLProject.TranslationStore.TranslationForIDAndLang(ResourcelineLine.StringId, FallbackLanguage)
                                End If
                            End If
                        End If

                        If Translation IsNot Nothing OrElse UseResourceFallback Then
                            ' A language is not necessarily in every line of the datagrid
                            ' Could be null if only exporting translated texts
                            Dim iColumn As Integer = iLanguage.ExcelColumn
                            Dim iStyle As Integer = mUtil.CellFormat_LanguageText
                            Dim CellText As String

                            If Translation IsNot Nothing Then
                                CellText = Translation.Text
                            Else
                                CellText = ResourcelineLine.OriginalText
                            End If

                            If CellText.HasContent Then
                                If UseEscapeSequences Then CellText = EscapeUtil.Escape(CellText, enumProgrammingLanguage.clVisualBasic, False)
                            End If

                            Log("Cell ({0},{1}) = {2}", Line, iColumn, CellText)

                            If UseBackgroundColour AndAlso Translation IsNot Nothing Then
                                iStyle = mUtil.GetCellFormatForStatus(Translation.Status)
                            End If

                            ExlCell = mUtil.InsertCellInWorksheet(iColumn, Line, ExlWorksheet)
                            ExlCell.CellValue = New CellValue(CellText)
                            ExlCell.DataType = CellValues.String
                            ExlCell.StyleIndex = iStyle

                        End If
                    Next

                    Line += 1
                End If

                Index += 1
                RaiseEvent ProgressValue(Index)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Export into a worksheet
    ''' </summary>
    ''' <param name="DestinationFile"></param>
    ''' <param name="WorksheetName"></param>
    ''' <param name="UseResourceFallback"></param>
    ''' <param name="OnlySelectedStatus"></param>
    ''' <param name="UseBackgroundColour"></param>
    ''' <remarks></remarks>
    Public Async Function ExportToWorksheet(MLProject As ProjectInfoEx, DestinationFile As String, WorksheetName As String, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ExportNonSelectedTexts As Boolean) As Task(Of Boolean) Implements ifSpreadsheet.ExportToWorksheet
        Dim strMessage As SystemString
        Dim ExlBookPart As WorkbookPart = Nothing
        Dim ExlSheetPart As WorksheetPart = Nothing
        Dim ExlExcelSheet As Sheet = Nothing
        Dim ExlWorksheet As Worksheet = Nothing
        Dim Line As Integer
        Dim blnNewFile As Boolean
        Dim FileInUse As Boolean = False
        Dim SaveFailed As Boolean = False

        ' Every early Exit Function below returns False. Only a save without error
        ' reaches the Return True at the end.

        ' Retrieve usage map for string IDs used in source or controls
        mUsageMap = CreateUsageMap(MLProject)

        ' open the file
        Try
            ' An existing file keeps its other sheets. Only the sheet named WorksheetName is
            ' used or added.
            blnNewFile = Not File.Exists(DestinationFile)

            Dim Doc = mUtil.OpenWorkbookFile(DestinationFile, (Not blnNewFile))

            If (Not blnNewFile) Then
                ExlBookPart = Doc.WorkbookPart

                ExlExcelSheet = ExlBookPart.Workbook.Descendants(Of Sheet)().Where(Function(s) s.Name = WorksheetName).FirstOrDefault()

                ' An existing file without that sheet takes the new-file path below.
                If ExlExcelSheet Is Nothing Then
                    ' Sheet not found in the file, create a new one
                    blnNewFile = True
                Else
                    ExlSheetPart = ExlBookPart.GetPartById(ExlExcelSheet.Id)
                    ExlWorksheet = ExlSheetPart.Worksheet
                End If
            End If

            ' The new-file path opens the workbook again below
            If blnNewFile Then Doc?.Dispose()
        Catch ex As IOException
            ' File is open in Excel - the user has to close it first
            FileInUse = True
        Catch ex As Exception
            ' Show error message
            ErrorMessageService.ShowErrorDialog(ex)
            ExlBookPart?.OpenXmlPackage.Dispose()
            ' Any failure other than an IOException while opening is shown as an error and
            ' ends the export with False.
            Exit Function
        End Try

        ' The message is shown here and not in the Catch because Visual Basic does not allow
        ' Await inside a Catch block.
        If FileInUse Then
            strMessage.Value = ml_string(240, "The file is already open in another application. You may retry after it is closed.")

            Await ShowUserMsgAsync(enumMessageType.OK, strMessage)
            Exit Function
        End If

        Try
            ' Build a list of untranslated strings information
            mUntranslatedIds = modNewGridsUtil.GetStringIDListForProject(MLProject, OnlySelectedStatus, True)

            ' A new worksheet part is needed either for a new file or for a sheet that has no
            ' worksheet.
            If blnNewFile OrElse (ExlWorksheet Is Nothing) Then
                If blnNewFile Then
                    Log("Writing new workbook part to worksheet")
                    Dim Doc = mUtil.OpenWorkbookFile(DestinationFile, True)

                    ExlBookPart = Doc.WorkbookPart

                    'Add a WorksheetPart to the WorkbookPart.
                    ExlSheetPart = ExlBookPart.AddNewPart(Of WorksheetPart)()
                Else
                    Log("Writing new sheet part to existing workbook part")

                    'Add a WorksheetPart to the existing WorkbookPart.
                    ExlSheetPart = ExlBookPart.AddNewPart(Of WorksheetPart)()
                End If

                ' Write the worksheet including styles if not existing
                ExlWorksheet = New Worksheet(New SheetData())
                ExlSheetPart.Worksheet = ExlWorksheet

                ' Delete the stylesheet part if it already exists
                If ExlBookPart.GetPartsOfType(Of WorkbookStylesPart).Any Then
                    ExlBookPart.DeletePart(ExlBookPart.WorkbookStylesPart)
                End If
            End If

            ' Create empty columns object
            Dim ExlColumns = New Columns()
            ' The headers fill row 1 and assign each language its ExcelColumn. Data rows start
            ' at 2, matching the import's first data row.
            WriteColumnHeaders(MLProject, ExlWorksheet, ExlColumns)

            ' Export control texts first
            Line = 2

            ' With OnlySelectedStatus only the texts of the untranslated string IDs are exported
            ExportControls(MLProject, ExlWorksheet, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences, Line)
            ' Line is passed ByRef, so the source rows follow the control rows and the
            ' resource rows follow those, without gaps or overlaps.
            ExportSource(MLProject, ExlWorksheet, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences, Line)
            ExportAdditionalResources(MLProject, ExlWorksheet, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences, Line)

            ' A Sheet entry is appended only for a new sheet. Its Id links the workbook entry
            ' to the worksheet part.
            If ExlExcelSheet Is Nothing Then
                ExlExcelSheet = ExlBookPart.Workbook.Sheets.AppendChild(Of Sheet)(New Sheet)
                ExlExcelSheet.SheetId = ExlBookPart.Workbook.Sheets.Elements(Of Sheet)().Max(Function(s) If(s.SheetId?.Value, 0UI)) + 1UI

                ExlExcelSheet.Name = WorksheetName
                ExlExcelSheet.Id = ExlBookPart.GetIdOfPart(ExlSheetPart)
            End If

            Using ExlSheetWriter As OpenXmlWriter = OpenXmlWriter.Create(ExlSheetPart)
                ' Write the Worksheet object to the WorksheetPart
                ExlSheetWriter.WriteStartElement(ExlWorksheet)

                ' Add the Columns object to the worksheet
                ExlSheetWriter.WriteElement(ExlColumns.CloneNode(True))

                Dim ExlSheetData As SheetData = ExlWorksheet.GetFirstChild(Of SheetData)()

                ' Write the SheetData object (containing SheetRows objects) to the Worksheet
                ExlSheetWriter.WriteElement(ExlSheetData)

                ExlSheetWriter.WriteEndElement()
            End Using

            RaiseEvent ProgressText("Saving spreadsheet")

            Try
                ExlBookPart.Workbook.Save()
                ExlBookPart.OpenXmlPackage.Close()
            Catch ex As Exception
                ' Show error message
                strMessage.Value = ml_string(150, "An error has occured trying to save the file '{0}'.{1}The export process cannot be completed.{1}{1}The error message is: '{2}'")

                strMessage.AddParameter(DestinationFile)
                strMessage.AddParameter(vbNewLine)
                strMessage.AddParameter(ex.Message)

                ' The message is shown after End Try because Visual Basic does not allow Await
                ' inside a Catch block.
                SaveFailed = True
            End Try

            If SaveFailed Then
                Await ShowUserMsgAsync(enumMessageType.OK, strMessage)
                Exit Function
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error performing Excel Export")
            Exit Function

        Finally
            ExlBookPart?.OpenXmlPackage.Dispose()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Update a control or a resource property
    ''' </summary>
    ''' <param name="NewId"></param>
    ''' <param name="InternalName"></param>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Private Async Function UpdateStringIdForControl(NewId As Integer, MLProject As ProjectInfoEx, InternalName As String, PropertyName As String) As Task
        ' Rewires one control property to the new ID. A component or property that is not
        ' found is ignored without notice.
        Dim Component As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, InternalName)

        If Component IsNot Nothing Then
            Dim Property1 As clsLanguageGridRow = FindNodeWithFullNameRecursive(Component.Nodes, PropertyName)

            If Property1 IsNot Nothing Then
                Log("Property located in controls grid at index {0}", Property1.VirtualIndex)

                ' If the property already carries the new ID, nothing is changed. Importing
                ' the same file twice therefore has no further effect here.
                If Property1.StringId = NewId Then
                    ' Property refers to new range of translations
                    Log("New ID already used. Excel file probably imported twice.")
                    Exit Function
                End If

                ' Update the string id for the property
                Dim arsList As New List(Of clsLanguageGridRow)

                arsList.Add(Property1)
                Await controlToolWindow.UpdateStringIdsInPropertiesForNodesAsync(arsList, NewId)
            End If
        End If
    End Function

    ''' <summary>
    ''' Update a control or a resource property
    ''' </summary>
    ''' <param name="NewId"></param>
    ''' <param name="InternalName"></param>
    ''' <param name="ResourceName"></param>
    ''' <remarks></remarks>
    Private Async Function UpdateStringIdForResourceAsync(NewId As Integer, MLProject As ProjectInfoEx, InternalName As String, ResourceName As String) As Task
        ' Same as for controls, but searched in the resources tree and updated through the
        ' resources update.
        Dim Component As clsLanguageGridRow = FindComponentInResourcesTreeByInternalName(MLProject, InternalName)

        If Component IsNot Nothing Then
            Dim Property1 As clsLanguageGridRow = FindNodeWithFullNameRecursive(Component.Nodes, ResourceName)

            If Property1 IsNot Nothing Then
                Log("Property located in resources grid at index {0}", Property1.VirtualIndex)

                ' A resource already carrying the new ID is left as it is, so a repeated
                ' import changes nothing.
                If Property1.StringId = NewId Then
                    ' Property refers to new range of translations
                    Log("New ID already used. Excel file probably imported twice.")
                    Exit Function
                End If

                ' Update the string id for the property
                Dim arsList As New List(Of clsLanguageGridRow)

                arsList.Add(Property1)
                Await controlToolWindow.UpdateStringIdsInResourcesForNodesAsync(arsList, NewId)
            End If
        End If
    End Function

    ''' <summary>
    ''' Import from a workbook
    ''' </summary>
    ''' <param name="ExlBookPart"></param>
    ''' <param name="UpdateStatusOfAllTexts"></param>
    ''' <param name="UseEscapeSequences"></param>
    ''' <remarks></remarks>
    Public Async Function ImportFromWorkbook(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean), OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorkbook
        Await WaitABit()
    End Function

    ''' <summary>
    ''' Import the line onto the database
    ''' </summary>
    ''' <param name="Row">Row number in the Excel worksheet</param>
    ''' <param name="StringID">The ID of the MultiLang StringId table</param>
    ''' <remarks></remarks>
    Private Async Function ImportLineAsync(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart, ExlSheetPart As WorksheetPart, Row As Integer, StringID As Integer, UseEscapeSequences As Boolean, LimitReached As Ref(Of Boolean)) As Task
        ' Writes one worksheet row into the store under StringID, one import language at a
        ' time. An empty cell deletes that language's translation for the ID.
        Dim ExcelString As String
        Dim TranslationText As String
        Dim OriginalLanguage As Boolean

        ' Each file may have different languages 
        For Each MultiLangCi In mImportLangs
            OriginalLanguage = MLProject.IsOriginalLanguage(MultiLangCi)
            ExcelString = mUtil.GetStringFromCell(MultiLangCi.ExcelColumn, Row, ExlBookPart, ExlSheetPart)

            If String.IsNullOrEmpty(ExcelString) Then
                Log("StringID {0}: <empty>", StringID)
            Else
                Log("StringID {0}: {1}", StringID, ExcelString)
            End If

            ' When the dropped text belongs to the original language and DropTextAsync reports
            ' True, the ID is also recorded for the project.
            If String.IsNullOrEmpty(ExcelString) Then
                ' Delete translation
                If Await MLProject.DropTextAsync(StringID, MultiLangCi) AndAlso OriginalLanguage Then
                    ' Replace the string ID for the original language if a new ID had to be created
                    mOrigIDsForProject.Add(MLProject.ProjectName, StringID)
                End If
            Else
                ' Format doesn't accept LF without CR
                ' When writing the MultiLang output, the escape sequence is output for a CR.
                ' Upon import those are preserved. Non escaped CRLF in CULTURE.TXT files are
                ' therefor converted to the escape sequence decoded lateron.
                ' CRLF would be written as escape sequence.
                If UseEscapeSequences Then
                    ' Unescaping comes first so that NormalizeCRLF also sees line breaks that
                    ' were written as escape sequences.
                    ExcelString = EscapeUtil.UnEscape(ExcelString, enumProgrammingLanguage.clVisualBasic, False)
                End If

                ' Change possible CRLF if used in another non escape sequence oriented language to VB
                ' Saved translations shall have CRLF, not only CR
                ExcelString = NormalizeCRLF(ExcelString)

                TranslationText = ExcelString

                ' Imported texts are always stored with status Reviewed.
                Select Case Await MLProject.StoreTextAsync(StringID, MultiLangCi, TranslationText, ITranslation.enumTranslationStatus.tsExcelImport)
                    Case ITranslationStore.AddTranslationStatus.Cancelled
                        RaiseEvent ProgressText(String.Format(ml_string(266, "Unlicensed version is limited to {0} translations."), 100))
                        ' Setting the flag makes the caller stop the whole import, not just
                        ' this row.
                        LimitReached.Value = True

                        ' The languages after this one in the same row are not written.
                        Exit For

                    ' An identical text marks no control as changed.
                    Case ITranslationStore.AddTranslationStatus.IdenticalText
                        ' The translation existed identically before - nothing to do

                    Case Else
                        ' Mark this language as changed for all controls using this text ID
                        For Each FormOrControl In mStringIdComponentMap(StringID)
                            ' Every control mapped to this ID is marked as changed for this
                            ' language. An ID with no mapped controls marks nothing.
                            FormOrControl.SetDirtyLanguage(MultiLangCi.IetfTag)
                        Next

                        ' Only texts in the project's original language add the ID to the
                        ' caller's list.
                        If OriginalLanguage Then
                            ' Replace the string ID for the original language if a new ID had to be created
                            mOrigIDsForProject.Add(MLProject.ProjectName, StringID)
                        End If
                End Select
            End If
        Next
    End Function

End Class
