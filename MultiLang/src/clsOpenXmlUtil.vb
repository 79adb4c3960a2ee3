' Creates and reads Open XML spreadsheet workbooks. It converts between 1-based column numbers and
' letter-based cell references, finds or inserts rows and cells in sorted position, writes text
' and number cells with a style index, and reads text back, following the shared string table when
' a cell points into it. Text is escaped on write, so characters not valid in XML become _xHHHH_
' sequences, and it is unescaped on read. CreateStyleSheet fills the CellFormat_ properties that
' the insert helpers write as StyleIndex, so it has to run first; until then each of those
' properties is 0. ExportToWorkbookFile opens a file, finds or adds a named sheet, passes its part
' to a callback and saves the workbook.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports MultiLangProjectDatabase

Partial Class clsOpenXmlUtil

#Region "Excel Styles Property Settings"

	'Stylesheet type properties
	Property CellFormat_ColumnHeader As Integer
	Property CellFormat_LanguageText As Integer
	Property CellFormat_DefaultLeftAligned As Integer
	Property CellFormat_CommentText As Integer
	Property CellFormat_ColumnSubHeader As Integer
	Property CellFormat_ColumnHeaderSmall As Integer
	Property CellFormat_Location_UI As Integer
	Property CellFormat_Location_Code As Integer
	Property CellFormat_Location_Resource As Integer
	Property CellFormat_MultipleUsageTrue As Integer
	Property CellFormat_ComponentHeader As Integer
	Property CellFormat_Status_Unknown As Integer
	Property CellFormat_Status_OriginalText As Integer
	Property CellFormat_Status_Edited As Integer
	Property CellFormat_Status_GlobalDatabase As Integer
	Property CellFormat_Status_ExcelImport As Integer
	Property CellFormat_Status_OnlineTranslation As Integer
	Property CellFormat_Status_ImportedLocalization As Integer
	Property CellFormat_Status_OutOfDate As Integer

#End Region

#Region "Cell Based Methods"

	''' <summary>
	''' Matches an underscore, "x", one or more hex digits and an underscore, such as "_x000A_", and
	''' captures the digits as hexval. It is used both to spot a literal underscore that would be
	''' misread on reading and to find the sequences to unescape.
	''' </summary>
	Dim RegExHexCharacter As New Regex("_x(?<hexval>[0-9a-fA-F]+)_")

	''' <summary>
	''' Returns the cell at a 1-based column and row, creating the row and cell when they are
	''' missing. For example, column 3 and row 5 give "C5". Rows stay in ascending RowIndex order
	''' and cells in column order. Every existing row must carry a RowIndex and every cell a
	''' CellReference, because both are read through .Value.
	''' </summary>
	Function InsertCellInWorksheet(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal worksheet As Worksheet) As Cell
		Dim currentRowIndex As Integer = rowIndex
		Dim currentColumnCellReference As String = GetExcelColumnName(columnIndex)
		Dim currentCellReference As String = currentColumnCellReference + currentRowIndex.ToString()

		' If the worksheet does not contain a row with the specified row index, insert one.
		Dim sheetData As SheetData = worksheet.GetFirstChild(Of SheetData)
		Dim currentRow As Row = sheetData.Elements(Of Row).FirstOrDefault(Function(x) x.RowIndex.Value = currentRowIndex)
		If currentRow Is Nothing Then
			currentRow = New Row() With {.RowIndex = CUInt(currentRowIndex)}
			' A new row goes before the first row with a higher index. It is appended when no
			' later row exists.
			Dim refRow As Row = sheetData.Elements(Of Row).FirstOrDefault(Function(x) x.RowIndex.Value > currentRowIndex)
			If refRow Is Nothing Then
				sheetData.Append(currentRow)
			Else
				sheetData.InsertBefore(currentRow, refRow)
			End If
		End If

		' If there is not a cell with the specified column index, insert one.  
		Dim cell As Cell = currentRow.Elements(Of Cell)().FirstOrDefault(Function(x) x.CellReference.Value = currentCellReference)
		If cell Is Nothing Then
			' Cells must stay in column order: insert before the first cell of a higher column.
			Dim refCell As Cell = Nothing
			For Each c As Cell In currentRow.Elements(Of Cell)()
				' GetColumnNumberByName drops the row digits, so "D5" compares as column 4.
				If GetColumnNumberByName(c.CellReference.Value) > columnIndex Then
					refCell = c
					Exit For
				End If
			Next c

			cell = New Cell With {.CellReference = currentCellReference}
			' A Nothing refCell means no cell lies to the right, so the new cell is added at the
			' end of the row.
			currentRow.InsertBefore(cell, refCell)
		End If
		Return cell
	End Function

	''' <summary>
	''' Writes the text as an inline string (CellValues.String), not as a shared string entry. It
	''' overwrites any value, type and style an existing cell had.
	''' </summary>
	Sub InsertTextCellInWorksheetWithFormat(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal worksheet As Worksheet, ByVal value As String, ByVal FormatIndex As Integer)
		Dim cell As Cell = InsertCellInWorksheet(columnIndex, rowIndex, worksheet)

		' Set the value of cell
		Dim EscapedValue As String = EscapeForOpenXml(value)
		cell.CellValue = New CellValue(EscapedValue)
		cell.DataType = CellValues.String
		cell.StyleIndex = CUInt(FormatIndex)
	End Sub

	''' <summary>
	''' Writes content into row 1 with whatever format index the caller passes.
	''' </summary>
	Sub InserrHeaderCellInWorksheetWithFormat(ByVal columnIndex As Integer, ByVal worksheet As Worksheet, ByVal content As String, ByVal FormatIndex As Integer)
		InsertTextCellInWorksheetWithFormat(columnIndex, 1, worksheet, content, FormatIndex)
	End Sub

	''' <summary>
	''' Header cells always go in row 1 and subheader cells in row 2, so data rows start at row 3 or
	''' later.
	''' </summary>
	Sub InsertHeaderCellInWorksheet(ByVal columnIndex As Integer, ByVal worksheet As Worksheet, ByVal content As String)
		InsertTextCellInWorksheetWithFormat(columnIndex, 1, worksheet, content, Me.CellFormat_ColumnHeader)
	End Sub

	Sub InsertSubHeaderCellInWorksheet(ByVal columnIndex As Integer, ByVal worksheet As Worksheet, ByVal content As String)
		InsertTextCellInWorksheetWithFormat(columnIndex, 2, worksheet, content, Me.CellFormat_ColumnSubHeader)
	End Sub

	Sub InsertTextCellInWorksheet(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal worksheet As Worksheet, ByVal content As String)
		InsertTextCellInWorksheetWithFormat(columnIndex, rowIndex, worksheet, content, Me.CellFormat_DefaultLeftAligned)
	End Sub

	''' <summary>
	''' Stores the integer as a Number cell, using the same left-aligned format as plain text.
	''' </summary>
	Sub InsertNumericCellInWorksheet(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal worksheet As Worksheet, ByVal value As Integer)
		Dim cell As Cell = InsertCellInWorksheet(columnIndex, rowIndex, worksheet)
		cell.CellValue = New CellValue(value)
		cell.DataType = CellValues.Number
		cell.StyleIndex = CUInt(Me.CellFormat_DefaultLeftAligned)
	End Sub

#End Region

#Region "Worksheet based Methods"

	''' <summary>
	''' Returns Nothing when the row is Nothing or has no cell with this reference. An inline or
	''' plain value comes back as the cell's inner text. For a SharedString cell, that inner text is
	''' an index into the workbook's shared string table. If the workbook has no table part, the
	''' index text itself is returned.
	''' </summary>
	Function GetStringFromCell(ByVal cellReference As String, ByVal BookPart As WorkbookPart, ByVal r As Row) As String

		' Get the cell object.
		Dim c As Cell = r?.Elements(Of Cell)()?.FirstOrDefault(Function(x) x.CellReference.Value = cellReference)

		' Get the text.
		Dim CellText As String = c?.InnerText

		' It is text if the dataType attribute is SharedString.
		If c?.DataType?.Value = CellValues.SharedString Then
			' Retrieve the Shared String Table Part.
			Dim stringTable As SharedStringTablePart = BookPart.GetPartsOfType(Of SharedStringTablePart)().FirstOrDefault()
			' A SharedString cell whose text is not a whole number makes Integer.Parse throw.
			Dim ix As Integer = Integer.Parse(CellText)

			If stringTable IsNot Nothing Then
				' ElementAt counts child elements of the table, so index 0 is the first entry.
				Dim SharedStringData As DocumentFormat.OpenXml.Spreadsheet.SharedStringItem = CType(stringTable.SharedStringTable.ElementAt(ix), DocumentFormat.OpenXml.Spreadsheet.SharedStringItem)

				If SharedStringData.Text IsNot Nothing Then
					' Get string from first child 
					' "shared string item" = "shared string table entry".
					CellText = SharedStringData.Text.Text
				Else
					' Rich text has no single Text element:
					' use the concatenated text of its runs.
					CellText = SharedStringData.InnerText
				End If
			End If
		End If

		' Unescaping applies to both inline and shared text, undoing the escapes that
		' EscapeForOpenXml writes.
		If CellText IsNot Nothing Then
			CellText = UnescapeForOpenXml(CellText)
		End If

		Return CellText
	End Function

	''' <summary>
	''' Builds the reference from a 1-based column and a row, then looks it up in the given row.
	''' </summary>
	Function GetStringFromCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal BookPart As WorkbookPart, ByVal r As Row) As String
		Dim currentCellReference As String = GetExcelColumnName(columnIndex) + rowIndex.ToString()
		Return GetStringFromCell(currentCellReference, BookPart, r)
	End Function

	Function GetStringFromCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal BookPart As WorkbookPart, SheetPart As WorksheetPart) As String

		Dim currentRowIndex As Integer = rowIndex

		' Get the row object.
		Dim sheetData As SheetData = SheetPart?.Worksheet?.GetFirstChild(Of SheetData)
		' A missing worksheet or SheetData gives a Nothing row, which makes the lookup return
		' Nothing instead of throwing.
		Dim currentRow As Row = If(sheetData Is Nothing, Nothing, sheetData.Elements(Of Row).FirstOrDefault(Function(x) x.RowIndex.Value = currentRowIndex))

		Return GetStringFromCell(columnIndex, currentRowIndex, BookPart, currentRow)
	End Function

	''' <summary>
	''' Converts a 1-based column number to letters in bijective base 26. For 28: (27 Mod 26) = 1
	''' gives "B", and dividend becomes CInt(27 / 26) = 1. Then (0 Mod 26) = 0 gives "A", so the
	''' result is "AB". A value of 0 or below gives an empty string.
	''' </summary>
	Public Function GetExcelColumnName(ByVal columnNumber As Integer) As String
		Dim dividend As Integer = columnNumber
		Dim columnName As String = String.Empty
		Dim modulo As Integer

		While dividend > 0
			modulo = (dividend - 1) Mod 26
			columnName = Convert.ToChar(65 + modulo).ToString() & columnName
			' dividend - modulo is always 26k + 1, so the division leaves k + 1/26, and CInt
			' rounds that down to k.
			dividend = CInt((dividend - modulo) / 26)
		End While

		Return columnName
	End Function

	''' <summary>
	''' Reverses GetExcelColumnName. For "AB12", the digits are stripped to leave "AB", and B = 2 ×
	''' 1 plus A = 1 × 26 gives 28. Lowercase letters are removed by the filter, and an address with
	''' no letters gives 0.
	''' </summary>
	Public Function GetColumnNumberByName(cellAddress As String) As Integer
		' Keep only the column letters of cellAddress.
		Dim cellReference As String = Regex.Replace(cellAddress, "[^A-Z_]", "")

		Dim alpha As Integer = 0
		Dim letterBase As Integer = 1
		Dim digit As Integer

		Dim ConversionBase As Integer = Convert.ToInt32("A"c) - 1

		For i As Integer = cellReference.Length - 1 To 0 Step -1
			digit = Convert.ToInt32(cellReference(i)) - ConversionBase
			alpha += digit * letterBase
			letterBase *= 26

		Next

		Return alpha
	End Function

	''' <summary>
	''' Keeps only digits, spaces and underscores before parsing, so "C5" gives 5. An address with
	''' no digits makes Integer.Parse throw.
	''' </summary>
	Public Function GetRowIndexFromCellAddress(ByVal cellAddress As String) As Integer
		Return Integer.Parse(Regex.Replace(cellAddress, "[^0-9 _]", ""))
	End Function

	''' <summary>
	''' Zero-based form of the column number: "A1" gives 0 and "AB3" gives 27.
	''' </summary>
	Public Function GetColumnIndexByName(ByVal cellAddress As String) As Integer
		Return GetColumnNumberByName(cellAddress) - 1
	End Function

	''' <summary>
	''' Reads the column from the end of the sheet's dimension reference, so "A1:D20" gives 4. A
	''' single-cell dimension such as "A1" has no colon and gives 0. The worksheet must have a
	''' SheetDimension element.
	''' </summary>
	Public Function GetMaxColumnNumber(ByVal worksheet As Worksheet) As Integer
		Dim CellAddressRange As String() = worksheet.SheetDimension.Reference.InnerText.Split(":"c)
		If CellAddressRange.Length <> 2 Then Return 0
		Dim MaximumColumnName As String = CellAddressRange(1)
		Dim MaximumColumnNumber As Integer = GetColumnNumberByName(MaximumColumnName)
		Return MaximumColumnNumber
	End Function

	''' <summary>
	''' Reports the highest RowIndex and the highest column number used, not counts of filled rows
	''' or cells, so gaps are included. Max throws when SheetData has no rows or when any row has no
	''' cells.
	''' </summary>
	Public Sub CalculateDataTableSize(ByVal worksheet As Worksheet, ByRef numOfColumns As Integer, ByRef numOfRows As Integer)
		Dim sheetData As OpenXmlElement = worksheet.GetFirstChild(Of SheetData)
		Dim rows As IEnumerable(Of Row) = sheetData.Elements(Of Row)
		Dim maxRow As UInteger = rows.Max(Function(x) x.RowIndex.Value)
		Dim maxColumn As Integer = sheetData.Elements(Of Row).Max(Function(x) (x.Elements(Of Cell).Max(Function(c) GetColumnNumberByName(c.CellReference.Value))))
		numOfColumns = maxColumn
		numOfRows = CInt(maxRow)
	End Sub

#End Region

#Region "Stylesheet Methods"

	''' <summary>
	''' When the workbook has no styles part, adds a minimal stylesheet first: one 11-point font,
	''' the none and gray125 fills that spreadsheet programs expect at fill positions 0 and 1, one
	''' empty border and a default cell format at index 0. It then looks up or builds every format
	''' the insert helpers use, in both new and existing stylesheets.
	''' </summary>
	Sub CreateStyleSheet(ByVal ExlBookPart As WorkbookPart)
		'  If no work books styles part exists then create one
		Dim RequireAssignment As Boolean = (ExlBookPart.GetPartsOfType(Of WorkbookStylesPart)().Count() = 0)

		If RequireAssignment = True Then
			Dim workbookstylesheet As Stylesheet = New Stylesheet()
			Dim fonts As Fonts = New Fonts()

			'add font
			fonts.Append({New Font() With {.FontSize = New FontSize() With {.Val = 11}}})
			Dim fills As Fills = New Fills()

			'add empty fill
			fills.Append({New Fill() With {.PatternFill = New PatternFill() With {.PatternType = PatternValues.None}}})

			'add gray 12.5% fill
			fills.Append({New Fill() With {.PatternFill = New PatternFill() With {.PatternType = PatternValues.Gray125}}})

			Dim borders As Borders = New Borders

			Dim CellFormats As CellFormats = New CellFormats

			borders.Append(New Border())
			' This empty CellFormat is format index 0, the one cells use when no StyleIndex is
			' set.
			CellFormats.Append(New CellFormat())

			' append to the style sheet
			workbookstylesheet.Append(fonts)
			workbookstylesheet.Append(fills)
			workbookstylesheet.Append(borders)
			workbookstylesheet.Append(CellFormats)

			'attach to workbook
			ExlBookPart.AddNewPart(Of WorkbookStylesPart)().Stylesheet = workbookstylesheet
		End If

		' Get a reference to the stylesheet in the workbook
		Dim WorkBookstylesheet1 As Stylesheet = ExlBookPart.WorkbookStylesPart.Stylesheet

		' Each call receives a font size, two flags, the fill and font colours as six-digit hex
		' RGB (empty when not set), five border styles, the two alignments and two more flags. The
		' returned number is stored and later written as StyleIndex.
		CellFormat_ColumnHeader = FindCellFormat(WorkBookstylesheet1, 18, False, False, "C0C0C0", "", BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_LanguageText = FindCellFormat(WorkBookstylesheet1, 11, False, False, "", "", BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, True)
		CellFormat_DefaultLeftAligned = FindCellFormat(WorkBookstylesheet1, 11, False, False, "", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_CommentText = FindCellFormat(WorkBookstylesheet1, 11, True, False, "", "", BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, True)
		CellFormat_ColumnSubHeader = FindCellFormat(WorkBookstylesheet1, 18, False, False, "DCDCDC", "", BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_ColumnHeaderSmall = FindCellFormat(WorkBookstylesheet1, 11, False, False, "C0C0C0", "", BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_Location_UI = FindCellFormat(WorkBookstylesheet1, 11, False, False, "CCFFCC", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_Location_Code = FindCellFormat(WorkBookstylesheet1, 11, False, False, "FFFF99", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_Location_Resource = FindCellFormat(WorkBookstylesheet1, 11, False, False, "CC99FF", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_MultipleUsageTrue = FindCellFormat(WorkBookstylesheet1, 11, False, False, "CCFFFF", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		CellFormat_ComponentHeader = FindCellFormat(WorkBookstylesheet1, 18, False, False, "FFFF99", "", BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, False)
		' The status formats take their colours from GeneralSettings, so changing those settings
		' changes the formats built or found for later workbooks.
		CellFormat_Status_Unknown = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_Unknown, GeneralSettings.ExcelForeground_Unknown)
		CellFormat_Status_OriginalText = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_OriginalText, GeneralSettings.ExcelForeground_OriginalText)
		CellFormat_Status_Edited = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_Edited, GeneralSettings.ExcelForeground_Edited)
		CellFormat_Status_GlobalDatabase = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_GlobalDatabase, GeneralSettings.ExcelForeground_GlobalDatabase)
		CellFormat_Status_ExcelImport = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_ExcelImport, GeneralSettings.ExcelForeground_ExcelImport)
		CellFormat_Status_OnlineTranslation = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_OnlineTranslation, GeneralSettings.ExcelForeground_OnlineTranslation)
		CellFormat_Status_ImportedLocalization = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_ImportedLocalization, GeneralSettings.ExcelForeground_ImportedLocalization)
		CellFormat_Status_OutOfDate = FindCellFormatForStatus(WorkBookstylesheet1, GeneralSettings.ExcelBackground_OutOfDate, GeneralSettings.ExcelForeground_OutOfDate)
	End Sub

	''' <summary>
	''' Turns each colour into uppercase six-digit RGB hex, dropping alpha. For example, R 255, G
	''' 128, B 0 gives "FF8000". Every status format shares the same size, borders, alignment and
	''' flags, and only the two colours differ.
	''' </summary>
	Function FindCellFormatForStatus(ByVal ExlStyleSheet As Stylesheet, _
ByVal FillColour As System.Drawing.Color, ByVal FontColour As System.Drawing.Color) As Integer
		Dim strFillHexColour As String = String.Format("{0:X2}{1:X2}{2:X2}", FillColour.R, FillColour.G, FillColour.B)
		Dim strFontHexColour As String = String.Format("{0:X2}{1:X2}{2:X2}", FontColour.R, FontColour.G, FontColour.B)
		Return FindCellFormat(ExlStyleSheet, 11, False, False, strFillHexColour, strFontHexColour, BorderStyleValues.Thin, BorderStyleValues.Thin, BorderStyleValues.None, BorderStyleValues.None, BorderStyleValues.None, HorizontalAlignmentValues.Left, VerticalAlignmentValues.Top, True, True)
	End Function

	''' <summary>
	''' Picks the stored format for a translation status. tsConflicted shares the OriginalText
	''' format, and any value not listed falls back to the LanguageText format.
	''' </summary>
	Function GetCellFormatForStatus(ByVal Status As ITranslation.enumTranslationStatus) As Integer

		Select Case Status
			Case Is = ITranslation.enumTranslationStatus.tsUnknown
				Return CellFormat_Status_Unknown
			Case Is = ITranslation.enumTranslationStatus.tsOriginalText
				Return CellFormat_Status_OriginalText
			Case Is = ITranslation.enumTranslationStatus.tsEdited
				Return CellFormat_Status_Edited
			Case Is = ITranslation.enumTranslationStatus.tsGlobalDatabase
				Return CellFormat_Status_GlobalDatabase
			Case Is = ITranslation.enumTranslationStatus.tsExcelImport
				Return CellFormat_Status_ExcelImport
			Case Is = ITranslation.enumTranslationStatus.tsOnlineTranslation
				Return CellFormat_Status_OnlineTranslation
			Case Is = ITranslation.enumTranslationStatus.tsImportedLocalization
				Return CellFormat_Status_ImportedLocalization
			Case Is = ITranslation.enumTranslationStatus.tsOutOfDate
				Return CellFormat_Status_OutOfDate
			Case Is = ITranslation.enumTranslationStatus.tsConflicted
				Return CellFormat_Status_OriginalText
			Case Else
				Return CellFormat_LanguageText
		End Select
	End Function

#End Region

#Region "Escape Characters"

	''' <summary>
	''' Works per UTF-16 character. For example, character 1 becomes "_x0001_". Each half of a
	''' surrogate pair fails IsXmlChar and is written as its own escape, which UnescapeForOpenXml
	''' joins back character by character. A literal "_x0041_" is written as "_x005F_x0041_". On
	''' reading, the leftmost match is "_x005F_", and the rest no longer starts with an underscore,
	''' so the text round-trips unchanged.
	''' </summary>
	Private Function EscapeForOpenXml(ByVal InputString As String) As String
		Dim sbESCAPE As System.Text.StringBuilder = New System.Text.StringBuilder

		For i = 0 To InputString.Length - 1
			Dim currentchar As Char = InputString(i)
			' If this character is not valid for XmlDocument Append it Hex escaped e.g. _x0000_
			If currentchar = "_"c AndAlso StartsHexEscape(InputString, i) Then
				' A literal underscore that would read back as an escape is written as _x005F_.
				sbESCAPE.Append("_x005F_")
			ElseIf XmlConvert.IsXmlChar(currentchar) Then
				sbESCAPE.Append(currentchar)
			Else
				sbESCAPE.Append(String.Format("_x{0:X4}_", Convert.ToInt32(currentchar)))
			End If
		Next

		Return sbESCAPE.ToString
	End Function

	''' <summary>
	''' Regex.Match searches forward from index, so a match only counts when it starts exactly at
	''' index and not at a later underscore.
	''' </summary>
	Private Function StartsHexEscape(ByVal text As String, ByVal index As Integer) As Boolean
		Dim m As Match = RegExHexCharacter.Match(text, index)
		Return m.Success AndAlso m.Index = index
	End Function

	''' <summary>
	''' Nothing, or text without escape sequences, is returned unchanged.
	''' </summary>
	Private Function UnescapeForOpenXml(ByVal InputString As String) As String
		If InputString Is Nothing Then Return InputString

		Dim matches As MatchCollection = RegExHexCharacter.Matches(InputString)
		If matches.Count = 0 Then Return InputString

		Dim sb As New System.Text.StringBuilder(InputString)
		' Works from the last match to the first, so each replacement shrinks the text only after
		' the positions that are still to be used.
		For i As Integer = matches.Count - 1 To 0 Step -1
			' Replace hex sequences with appropriate characters
			Dim match As Match = matches.Item(i)
			Dim dec As Long
			' Leaves a sequence untouched when its digits do not fit a Long, parse to a negative
			' value (16 digits with the top bit set) or exceed FFFF, which does not fit in a
			' single Char.
			If Not Long.TryParse(match.Groups("hexval").Value, NumberStyles.HexNumber, CultureInfo.InvariantCulture, dec) OrElse dec < 0 OrElse dec > &HFFFF Then Continue For
			Dim unesc As Char = Convert.ToChar(CInt(dec))
			sb.Remove(match.Index, match.Length)
			sb.Insert(match.Index, unesc)
		Next

		Return sb.ToString
	End Function

#End Region


	''' <summary>
	''' Opens (or creates) the workbook file, finds or adds the sheet WorksheetName, lets Export fill
	''' it and saves the workbook. An IOException (the file is open elsewhere) reaches the caller.
	''' </summary>
	Sub ExportToWorkbookFile(ByVal FileName As String, ByVal WorksheetName As String, ByVal Export As Action(Of WorksheetPart))
		Using Doc As SpreadsheetDocument = OpenWorkbookFile(FileName, True)
			Dim BookPart As WorkbookPart = Doc.WorkbookPart
			' Sheets are matched by exact name.
			Dim ExlSheet As Sheet = BookPart.Workbook.Descendants(Of Sheet)().FirstOrDefault(Function(s) s.Name = WorksheetName)
			Dim SheetPart As WorksheetPart
			If ExlSheet Is Nothing Then
				SheetPart = BookPart.AddNewPart(Of WorksheetPart)()
				SheetPart.Worksheet = New Worksheet(New SheetData())
				' Creates the Sheets element when the workbook has none.
				Dim BookSheets As Sheets = If(BookPart.Workbook.Sheets, BookPart.Workbook.AppendChild(New Sheets()))
				' The new SheetId is one more than the largest existing id, or 1 when there are
				' none. Existing ids 1 and 3 give 4.
				BookSheets.Append(New Sheet With {.Name = WorksheetName, .Id = BookPart.GetIdOfPart(SheetPart),
					.SheetId = BookSheets.Elements(Of Sheet)().Select(Function(s) s.SheetId.Value).DefaultIfEmpty(0UI).Max() + 1UI})
			Else
				' An existing sheet is reused through its relationship id, so the callback writes
				' into the cells already there.
				SheetPart = CType(BookPart.GetPartById(ExlSheet.Id), WorksheetPart)
			End If
			Export(SheetPart)
			' Saving the workbook part stores a newly appended sheet entry along with whatever the
			' callback changed. The document is closed when the Using block ends.
			BookPart.Workbook.Save()
		End Using
	End Sub
End Class
